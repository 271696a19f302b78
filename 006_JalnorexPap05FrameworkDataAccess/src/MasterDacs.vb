''' <summary>郵便番号 (M_CmmZipCode)。ShikuchosonKbn "2" は政令指定都市の区で、市のコードは ShichosonCode。</summary>
Public Class FwkCmmZipCodeDac

    ''' <summary>都道府県 ("すべて" は全国) の中で、郵便番号か住所か住所カナに検索語を含むもの</summary>
    Public Function SearchData(ByVal uc As UserContextData, ByVal todofukenName As String, ByVal searchWord As String) As FwkCmmZipCodeData
        Dim data As New FwkCmmZipCodeData
        ' @P equal to すべて turns the prefecture filter off. The search word is wrapped in % so it
        ' matches anywhere in the zip code, address or kana. An empty word becomes "%%" and
        ' returns every row in the chosen area.
        FillTo(data.CmmZipCodeDs, "Pap05DB", "M_CmmZipCode",
               "SELECT ZipCode, Address, AddressKana FROM M_CmmZipCode WHERE (@P = N'すべて' OR TodofukenName = @P)" &
               " AND (ZipCode LIKE @W OR Address LIKE @W OR AddressKana LIKE @W) ORDER BY ZipCode", Nothing, Nothing, "@P", todofukenName, "@W", "%" & searchWord & "%")
        Return data
    End Function

    Private Shared Function ByZip(ByVal column As String, ByVal zipCode As String) As DataSet
        ' The column text is joined into the SQL directly. Only the fixed column lists of the
        ' three methods below are passed in.
        Return Fill("Pap05DB", "M_CmmZipCode", "SELECT " & column & " FROM M_CmmZipCode WHERE ZipCode = @Z", Nothing, Nothing, "@Z", zipCode)
    End Function

    Public Function GetShikuchosonKbn(ByVal zipCode As String) As DataSet
        Return ByZip("ShikuchosonKbn", zipCode)
    End Function

    ''' <summary>政令指定都市の市のコード</summary>
    Public Function GetShichosonCode(ByVal zipCode As String) As DataSet
        ' The alias gives the result the same column name as GetShikuchosonCode, so callers read
        ' both results the same way.
        Return ByZip("ShichosonCode AS ShikuchosonCode", zipCode)
    End Function

    Public Function GetShikuchosonCode(ByVal zipCode As String) As DataSet
        Return ByZip("ShikuchosonCode", zipCode)
    End Function

End Class

''' <summary>都道府県 (M_CmmTodofukenCode)</summary>
Public Class FwkCmmTodofukenCodeDac

    Public Function GetData(ByVal uc As UserContextData) As FwkCmmTodofukenCodeData
        Dim data As New FwkCmmTodofukenCodeData
        ' Every prefecture, sorted by code.
        FillTo(data.CmmTodofukenCodeDs, "Pap05DB", "M_CmmTodofukenCode", "SELECT TodofukenCode, TodofukenName FROM M_CmmTodofukenCode ORDER BY TodofukenCode", Nothing, Nothing)
        Return data
    End Function

End Class

''' <summary>事務所情報 (M_CmmJimushoInfo)</summary>
Public Class FwkCmmJimushoInfoDac

    Public Function GetData(ByVal uc As UserContextData) As FwkCmmJimushoInfoData
        ' Wraps the office's row in the data object.
        Return New FwkCmmJimushoInfoData With {.CmmJimushoInfoDs = Fill("Pap05DB", "M_CmmJimushoInfo", "SELECT * FROM M_CmmJimushoInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", uc.JimushoID)}
    End Function

    ''' <summary>事務所の都道府県名</summary>
    Public Function GetTodofuken(ByVal uc As UserContextData) As String
        Return NStr(Scalar("Pap05DB", "SELECT TodofukenName FROM M_CmmJimushoInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", uc.JimushoID))
    End Function

End Class

''' <summary>銀行 (M_CmmBank)</summary>
Public Class FwkCmmBankDac

    Public Function GetData(ByVal uc As UserContextData) As FwkCmmBankData
        Dim data As New FwkCmmBankData
        FillTo(data.CmmBankDs, "Pap05DB", "M_CmmBank", "SELECT BankKyodoCode, BankName FROM M_CmmBank ORDER BY BankKyodoCode", Nothing, Nothing)
        Return data
    End Function

End Class

''' <summary>銀行の業態 (M_CmmBankCategory。共同コードの範囲 From～To)</summary>
Public Class FwkCmmBankCategoryDac

    Public Function GetData(ByVal uc As UserContextData) As FwkCmmBankCategoryData
        Dim data As New FwkCmmBankCategoryData
        ' Sorted by SortNumber, not by the code range.
        FillTo(data.CmmBankCategoryDs, "Pap05DB", "M_CmmBankCategory", "SELECT BankCategory, BankKyodoCodeFrom, BankKyodoCodeTo FROM M_CmmBankCategory ORDER BY SortNumber", Nothing, Nothing)
        Return data
    End Function

End Class

''' <summary>税務署 (M_CmmZeimusho)</summary>
Public Class FwkCmmZeimushoDac

    Public Function SelectInfo(ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Object
        ' Every tax office, sorted by ZeimushoNumber, and returned as Object.
        Return FillTo(New FwkCmmZeimushoData, "Pap05DB", "M_CmmZeimusho", "SELECT ZeimushoName, ZeimushoNumber FROM M_CmmZeimusho ORDER BY ZeimushoNumber", con, tran)
    End Function

End Class
