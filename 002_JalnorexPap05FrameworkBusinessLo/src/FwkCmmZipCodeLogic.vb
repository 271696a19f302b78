' Looks up postal-code data through FwkCmmZipCodeDac. SearchData passes a prefecture and a search
' word straight through. GetZipCodeToShikuchosonCode converts one postal code into a
' ShikuchosonCode in two reads: the first read fetches the code's ShikuchosonKbn, and that value
' decides which of two DAC lookups supplies the code in the second read.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

''-------------------------------------------------------------------------------
'' <summary>
'' <para>クラス説明  : 郵便番号 検索ロジック。</para>
'' </summary>
''------------------------------------------------------------------------------- 
<ClassVersionAttribute("10.0.0")> _
Public Class FwkCmmZipCodeLogic
    Inherits BusinessLogicBase

#Region "[ 公開メソッド ]"
    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     テーブルに存在する郵便コードを検索する</summary>
    '' <returns>
    ''     検索条件にあったデータを返す</returns>
    ''-------------------------------------------------------------------------------
    Public Function SearchData(ByVal userContext As UserContextData, ByVal prefecture As String, ByVal searchWord As String) As FwkCmmZipCodeData


        Dim dao As New FwkCmmZipCodeDac
        Return dao.SearchData(userContext, prefecture, searchWord)

    End Function
    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     郵便コード→市区町村コードへの変換 </summary>
    '' <returns>
    ''     検索条件にあったデータを返す</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetZipCodeToShikuchosonCode(ByVal userContext As UserContextData _
                                        , ByVal zipCd As String _
                                        , ByVal shikuchosonKb As String) As String

        Dim dac As New FwkCmmZipCodeDac
        Dim Data As New DataSet

        Dim result As String = ""

        Try
            'データを取得する
            Data = dac.GetShikuchosonKbn(zipCd)
            ' Anything other than exactly one table holding exactly one row stops the conversion
            ' with Nothing, so an unknown or ambiguous postal code yields Nothing rather than an
            ' empty string.
            If Data.Tables.Count = 1 Then

                If Data.Tables("M_CmmZipCode").Rows.Count = 1 Then
                    'Kbnに応じたシークエンス＆テーブル結合
                    If Data.Tables("M_CmmZipCode").Rows(0)("ShikuchosonKbn").ToString = "2" Then
                        ' The incoming shikuchosonKb is always overwritten at this point. A
                        ' ShikuchosonKbn of "2" leads to GetShichosonCode, and any other value
                        ' leads to GetShikuchosonCode.
                        shikuchosonKb = "1" '政令市
                    Else
                        shikuchosonKb = "2" '市区町村
                    End If
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

            If shikuchosonKb = "1" Then
                Data = dac.GetShichosonCode(zipCd)
            ElseIf shikuchosonKb = "2" Then
                Data = dac.GetShikuchosonCode(zipCd)
            End If

            ' The second read follows the same rule of one table with one row, and a found code is
            ' returned as text through ToString.
            If Data.Tables.Count = 1 Then
                If Data.Tables("M_CmmZipCode").Rows.Count = 1 Then
                    result = Data.Tables("M_CmmZipCode").Rows(0)("ShikuchosonCode").ToString
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Finally
            ' The Finally block disposes the DataSet last assigned to Data, and it also runs on
            ' the early returns of Nothing.
            Data.Dispose()
        End Try
        Return result

    End Function


#End Region

End Class
