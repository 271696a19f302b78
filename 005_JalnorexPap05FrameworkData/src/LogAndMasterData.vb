''' <summary>個人情報操作ログの入力1件（Shoribi・ShoriNendo 未設定は NULL で記録）</summary>
Public Class CmmPersonalInfoLogInfoInputData
    ''' <summary>
    ''' Date is a value type, so an unset Shoribi or ShoriNendo holds Date's default value rather
    ''' than a null reference.
    ''' </summary>
    Public Property Shoribi As Date
    Public Property ShoriNendo As Date
    Public Property KomonsakiID As String
    Public Property KomonsakiName As String
    Public Property Shori As String
    Public Property Naiyo As String
    Public Property AccountName As String
End Class

Public Class CmmPersonalInfoLogInfoCollection
    Inherits List(Of CmmPersonalInfoLogInfoInputData)

    ''' <summary>
    ''' Returns the item at index through the List indexer, so an index outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetKomonsakiGroupListData(ByVal index As Integer) As CmmPersonalInfoLogInfoInputData
        Return Me(index)
    End Function
End Class

''' <summary>マイナンバー操作ログの入力1件（Biko は備考コードの配列）</summary>
Public Class CmmNumberLogInfoInputData
    Public Property Shoribi As Date
    Public Property Shori As String
    Public Property Naiyo As String
    ''' <summary>
    ''' Biko is an array reference and stays Nothing until assigned.
    ''' </summary>
    Public Property Biko As String()
    Public Property AccountName As String
    Public Property KomonsakiID As String
    Public Property KomonsakiName As String
    ''' <summary>
    ''' FromJigyoNendo and ToJigyoNendo give the fiscal-year range; nothing here checks that From is
    ''' not after To.
    ''' </summary>
    Public Property FromJigyoNendo As Date
    Public Property ToJigyoNendo As Date
End Class

Public Class CmmNumberLogInfoCollection
    Inherits List(Of CmmNumberLogInfoInputData)

    Public Function GetKomonsakiGroupListData(ByVal index As Integer) As CmmNumberLogInfoInputData
        Return Me(index)
    End Function
End Class

''' <summary>郵便番号検索結果。表 "M_CmmZipCode" の列 0:郵便番号 1:住所 2:住所カナ</summary>
Public Class FwkCmmZipCodeData
    ''' <summary>
    ''' Each new instance builds its own DataSet holding one empty table, with its string columns in
    ''' the order shown in the summary.
    ''' </summary>
    Public Property CmmZipCodeDs As DataSet = CreateDataSet("M_CmmZipCode", "ZipCode", "Address", "AddressKana")
End Class

''' <summary>都道府県。表 "M_CmmTodofukenCode"</summary>
Public Class FwkCmmTodofukenCodeData
    Public Property CmmTodofukenCodeDs As DataSet = CreateDataSet("M_CmmTodofukenCode", "TodofukenCode", "TodofukenName")
End Class

''' <summary>銀行。表 "M_CmmBank"</summary>
Public Class FwkCmmBankData
    Public Property CmmBankDs As DataSet = CreateDataSet("M_CmmBank", "BankKyodoCode", "BankName")
End Class

''' <summary>銀行業態。表 "M_CmmBankCategory"（共同コードの範囲 From～To）</summary>
Public Class FwkCmmBankCategoryData
    ''' <summary>
    ''' The From and To codes are kept as strings, so any range comparison must handle text order.
    ''' </summary>
    Public Property CmmBankCategoryDs As DataSet = CreateDataSet("M_CmmBankCategory", "BankCategory", "BankKyodoCodeFrom", "BankKyodoCodeTo")
End Class

''' <summary>事務所情報。表0: JimushoName, ZeirishiName, ZeirishiHoujinKbn など</summary>
Public Class FwkCmmJimushoInfoData
    ''' <summary>
    ''' This property has no initializer, unlike the other master data types, so it is Nothing until
    ''' a caller sets it.
    ''' </summary>
    Public Property CmmJimushoInfoDs As DataSet
End Class

''' <summary>税務署。表 "M_CmmZeimusho"</summary>
Public Class FwkCmmZeimushoData
    Inherits DataSet

    ''' <summary>
    ''' The initializer runs before the constructor body, so the table exists when New adds it, and
    ''' the property and Tables refer to the same table.
    ''' </summary>
    Public ReadOnly Property M_CmmZeimusho As DataTable = CreateTable("M_CmmZeimusho", "ZeimushoName", "ZeimushoNumber")

    Public Sub New()
        Me.Tables.Add(M_CmmZeimusho)
    End Sub
End Class

Friend Module MasterDataSet
    ''' <summary>文字列列だけの表</summary>
    Friend Function CreateTable(ByVal tableName As String, ByVal ParamArray columnNames() As String) As DataTable
        ' Every column is String typed; a repeated column name makes Columns.Add throw
        ' DuplicateNameException, and an empty list gives a table with no columns.
        Dim table As New DataTable(tableName)
        For Each name As String In columnNames
            table.Columns.Add(name, GetType(String))
        Next
        Return table
    End Function

    ''' <summary>文字列列だけの表を1つ持つ DataSet</summary>
    Friend Function CreateDataSet(ByVal tableName As String, ByVal ParamArray columnNames() As String) As DataSet
        ' The DataSet holds only the one table created by CreateTable.
        Dim ds As New DataSet
        ds.Tables.Add(CreateTable(tableName, columnNames))
        Return ds
    End Function
End Module
