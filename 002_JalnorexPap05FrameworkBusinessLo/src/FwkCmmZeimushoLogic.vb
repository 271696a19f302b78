' Resolves a Zeimusho number from a Zeimusho name by matching against the full master, and decides
' whether a number typed by the user counts as entered. Both public methods go through
' GetZeimushoData, which loads every master row and matches the space-stripped name in memory.
' GetZeimushoNumberKbn may first replace the name with the one stored in the Komonsaki's
' current-year settings.
Imports System.Linq
Imports System.Data
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library

Public Class FwkCmmZeimushoLogic

    Inherits BusinessLogicBase

    ''' <summary>
    ''' 税務署名から税務署番号を取得します。
    ''' </summary>
    ''' <param name="UserContext">処理中のユーザコンテキスト</param>
    ''' <returns>税務署番号</returns>
    Public Function GetZeimushoNumber(ByVal UserContext As UserContextData, ByVal zeimushoName As String, ByVal zeimushoNumber As String, ByVal isZeimushoNumberKbn As Boolean, _
                                      Optional ByVal isNumberEditKbn As Boolean = False) As String

        ' When the number was flagged as entered directly, the passed number is returned
        ' unchanged, with no lookup and no trimming.
        If isZeimushoNumberKbn Then
            Return zeimushoNumber
        End If

        zeimushoNumber = GetZeimushoData(zeimushoName)

        ' In VB, comparing a String with = Nothing is also True for an empty string, so both a
        ' failed match and an empty stored number return String.Empty.
        If zeimushoNumber = Nothing Then
            Return String.Empty
        End If

        'スペース削除
        zeimushoNumber = Library.Strings.RemoveSpace(zeimushoNumber)
        If zeimushoNumber.Equals(String.Empty) Then
            Return zeimushoNumber
        End If

        '左3桁を削除します
        If isNumberEditKbn Then
            ' With the edit flag set, the number is left-padded with zeros to eight characters and
            ' its first three characters are dropped. For example, 12345 becomes 00012345 and then
            ' 12345, while a nine-character 123456789 keeps characters four to eight, which gives
            ' 45678.
            If zeimushoNumber.Length < 8 Then
                zeimushoNumber = zeimushoNumber.PadLeft(8, "0"c)
            End If
            zeimushoNumber = zeimushoNumber.Substring(3, 5)
        End If

        Return zeimushoNumber

    End Function

    ''' <summary>
    ''' 税務署番号入力区分取得.
    ''' </summary>
    ''' <param name="UserContext">処理中のユーザコンテキスト</param>
    ''' <param name="zeimushoName">税務署名</param>
    ''' <param name="zeimushoNumber">税務署番号</param>
    ''' <param name="isZeimushoNameKbn">税務署名入力区分</param>
    ''' <returns>税務署番号入力区分</returns>
    Public Function GetZeimushoNumberKbn(ByVal UserContext As UserContextData, ByVal zeimushoName As String, ByVal zeimushoNumber As String, ByVal isZeimushoNameKbn As Boolean _
                                         ) As Boolean

        Dim zeimusyoNumber As String
        ' When no name was entered, the name is replaced by TeishutsusakiZeimushoName from the
        ' first row of the current-year settings, so those settings must contain at least one row.
        If Not isZeimushoNameKbn Then

            '経年対応対応 20151117
            Dim MyKomonsakiConn As New KomonsakiUtilDac
            Dim MySetteiData As DataSet = MyKomonsakiConn.GetKomonsakiCurrentYearData(UserContext, UserContext.Komonsaki.KomonsakiID, Nothing, Nothing)

            zeimushoName = NullReplace.NStr(MySetteiData.Tables(0).Rows(0)("TeishutsusakiZeimushoName"))
            MySetteiData.Dispose()
        End If
        zeimusyoNumber = GetZeimushoData(zeimushoName)

        ' A name that resolves in the master gives False. Only an unresolved name together with a
        ' non-empty typed number gives True, and an unresolved name with nothing typed gives
        ' False.
        Dim result As Boolean
        'データ存在確認
        If zeimusyoNumber IsNot Nothing Then
            result = False
        Else
            '入力されている場合入力区分をON
            If 0 < zeimushoNumber.Length Then
                result = True
            Else
                'デフォルトはOFFとする
                result = False
            End If
        End If


        Return result
    End Function

    ''' <summary>
    ''' 該当する税務所コードをリターンする
    ''' </summary>
    ''' <param name="zeimushoName">入力税務所</param>
    ''' <returns>該当する税務所コード</returns>
    Private Function GetZeimushoData(ByVal zeimushoName As String) As String

        'Daoをインスタンス化する()
        Dim MyZeimushoDao As New FwkCmmZeimushoDac

        Dim MyFwkCmmZeimushoData As FwkCmmZeimushoData = DirectCast(MyZeimushoDao.SelectInfo(Nothing, Nothing, 0), FwkCmmZeimushoData)

        ' Every master row is read, because no key is passed to SelectInfo. The input name has its
        ' spaces removed and its quotes escaped before it goes into the quoted filter, so only
        ' stored names equal to the space-free input match.
        Dim matchData() As System.Data.DataRow = MyFwkCmmZeimushoData.M_CmmZeimusho.Select(String.Format("ZeimushoName = '{0}' ", Library.Strings.EscapeQ(Library.Strings.RemoveSpace(zeimushoName), False)))
        Dim result As String
        ' If several rows share the name, the first row returned by Select is used. No match gives
        ' Nothing, which the callers treat as not found.
        If 0 < matchData.Length Then
            result = NullReplace.NStr(matchData(0)("ZeimushoNumber"))
        Else
            result = Nothing
        End If
        MyFwkCmmZeimushoData.Dispose()
        matchData = Nothing
        Return result
    End Function


End Class
