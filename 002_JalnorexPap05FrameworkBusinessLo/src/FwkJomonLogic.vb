Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library.NullReplace
''' <summary>
''' 電子消印偽造防止ソフト用ロジック
''' </summary>
Public Class FwkJomonLogic
    Inherits Jalnorex.Pap05.Framework.BusinessLogic.BusinessLogicBase

    ''' <summary>
    ''' 事務所の電子消印リストを取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <returns>事務所の電子消印リスト</returns>
    Public Function GetJomonList(ByVal UserContext As UserContextData) As DataSet
        ' UserContext is never read here. The DAC call below receives no office ID, so any
        ' filtering of the list is up to the DAC.
        Dim Dac As UserInfoDac = New UserInfoDac
        Dim ResultSet As DataSet
        Dim ResultDT As DataTable
        Dim ReturnDataSet As DataSet

        ' Only Tables(0) of the DAC result is read, so the result must contain at least one table.
        ' Any further tables are ignored.
        ReturnDataSet = Dac.GetJomonList(Nothing, Nothing, 0)
        ResultSet = New DataSet()
        ResultDT = New DataTable()

        ' The output table always has these four string columns. It holds one row for each
        ' non-empty vein slot, not one row per source row.
        ResultDT.TableName = "FingerInfo"
        ResultDT.Columns.Add("JimushoID", GetType(String))
        ResultDT.Columns.Add("UserID", GetType(String))
        ResultDT.Columns.Add("Password", GetType(String))
        ResultDT.Columns.Add("Informationfingerveins", GetType(String))

        ' This flattens each source row into up to ten output rows. For example, a source row with
        ' Informationfingerveins and Informationfingerveins3 filled and the other slots blank
        ' gives two output rows. Both rows carry the same JimushoID, UserID and Password but a
        ' different vein value. A row with all ten slots blank gives no output row. No source rows
        ' gives an empty table.
        For i As Integer = 0 To ReturnDataSet.Tables(0).Rows.Count - 1
            ' The value passes through NStr before the comparison with the empty string. A slot
            ' counts as present only when that result is non-empty.
            If NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins")) <> "" Then
                Dim row As DataRow = ResultDT.NewRow()
                row("JimushoID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("JimushoID"))
                row("UserID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("UserID"))
                row("Password") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Password"))
                row("Informationfingerveins") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins"))
                ResultDT.Rows.Add(row)
            End If
            ' Slots 2 to 10 are found by building the column name, so j = 2 gives
            ' "Informationfingerveins2". The first slot has no numeric suffix, which is why it is
            ' handled separately above. Every one of these nine columns must exist in the source
            ' table, or Item fails.
            For j As Integer = 2 To 10
                If NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins" & j)) <> "" Then
                    Dim row As DataRow = ResultDT.NewRow()
                    row("JimushoID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("JimushoID"))
                    row("UserID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("UserID"))
                    row("Password") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Password"))
                    ' Only the vein value comes from the numbered column. The identity columns are
                    ' copied again from the same source row, and the slot number itself is not
                    ' kept in the output.
                    row("Informationfingerveins") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins" & j))
                    ResultDT.Rows.Add(row)
                End If
            Next
        Next
        ' The table is added even when it has no rows, so callers always receive a DataSet
        ' containing a FingerInfo table.
        ResultSet.Tables.Add(ResultDT)
        Return ResultSet
    End Function

    ''' <summary>
    ''' 事務所毎の電子消印情報を取得する
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="JimushoID">事務所ID</param>
    ''' <param name="UserID">ユーザーID</param>
    ''' <returns>該当資格者の電子消印情報</returns>
    Public Function GetJomonInfo(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal UserID As String) As DataSet
        ' UserContext is not read here. Unlike the methods that take the office from the context,
        ' this method uses the JimushoID parameter as the office key.
        Dim Dac As UserInfoDac = New UserInfoDac
        Dim ResultSet As DataSet
        Dim ResultDT As DataTable
        Dim ReturnDataSet As DataSet

        ' As in GetJomonList, only Tables(0) of the result is read, and it must have the ID,
        ' Password and all ten vein columns.
        ReturnDataSet = Dac.GetJomonInfo(JimushoID, UserID, Nothing, Nothing, 0)
        ResultSet = New DataSet()
        ResultDT = New DataTable()

        ResultDT.TableName = "FingerInfo"
        ResultDT.Columns.Add("JimushoID", GetType(String))
        ResultDT.Columns.Add("UserID", GetType(String))
        ResultDT.Columns.Add("Password", GetType(String))
        ResultDT.Columns.Add("Informationfingerveins", GetType(String))

        ' This repeats the flattening in GetJomonList line for line. A change to the output
        ' columns or the slot range must be made in both methods to keep their shapes alike.
        For i As Integer = 0 To ReturnDataSet.Tables(0).Rows.Count - 1
            If NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins")) <> "" Then
                Dim row As DataRow = ResultDT.NewRow()
                row("JimushoID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("JimushoID"))
                row("UserID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("UserID"))
                row("Password") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Password"))
                row("Informationfingerveins") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins"))
                ResultDT.Rows.Add(row)
            End If
            For j As Integer = 2 To 10
                If NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins" & j)) <> "" Then
                    Dim row As DataRow = ResultDT.NewRow()
                    row("JimushoID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("JimushoID"))
                    row("UserID") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("UserID"))
                    row("Password") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Password"))
                    row("Informationfingerveins") = NStr(ReturnDataSet.Tables(0).Rows(i).Item("Informationfingerveins" & j))
                    ResultDT.Rows.Add(row)
                End If
            Next
        Next
        ResultSet.Tables.Add(ResultDT)
        Return ResultSet
    End Function

    ''' <summary>
    ''' 事務所毎の電子消印情報を選択する
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="JimushoID">事務所ID</param>
    ''' <param name="UserID">ユーザーID</param>
    ''' <returns>該当資格者の電子消印情報</returns>
    Public Function SelectJomonInfo(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal UserID As String) As DataSet
        Dim Dac As UserInfoDac = New UserInfoDac
        ' The DAC's DataSet is returned as-is, without the FingerInfo reshaping that GetJomonInfo
        ' applies. Callers therefore get whatever column layout the DAC produces.
        SelectJomonInfo = Dac.SelectJomonInfo(JimushoID, UserID, Nothing, Nothing, 0)

        Return SelectJomonInfo
    End Function

    ''' <summary>
    ''' 事務所毎の電子消印 &amp; その他情報を設定する
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="JimushoID">事務所ID</param>
    ''' <param name="UserID">ユーザーID</param>
    ''' <param name="Informationfingerveins">指紋・指静脈情報</param>
    ''' <param name="Informationfingerveins2">指紋・指静脈情報2</param>
    ''' <param name="Informationfingerveins3">指紋・指静脈情報3</param>
    ''' <param name="Informationfingerveins4">指紋・指静脈情報4</param>
    ''' <param name="Informationfingerveins5">指紋・指静脈情報5</param>
    ''' <param name="Informationfingerveins6">指紋・指静脈情報6</param>
    ''' <param name="Informationfingerveins7">指紋・指静脈情報7</param>
    ''' <param name="Informationfingerveins8">指紋・指静脈情報8</param>
    ''' <param name="Informationfingerveins9">指紋・指静脈情報9</param>
    ''' <param name="Informationfingerveins10">指紋・指静脈情報10</param>
    ''' <param name="Comments">備考(全角で50文字まで表示可能)</param>
    ''' <param name="Comments2">備考(全角で50文字まで表示可能)2</param>
    ''' <param name="Comments3">備考(全角で50文字まで表示可能)3</param>
    ''' <param name="Comments4">備考(全角で50文字まで表示可能)4</param>
    ''' <param name="Comments5">備考(全角で50文字まで表示可能)5</param>
    ''' <param name="Comments6">備考(全角で50文字まで表示可能)6</param>
    ''' <param name="Comments7">備考(全角で50文字まで表示可能)7</param>
    ''' <param name="Comments8">備考(全角で50文字まで表示可能)8</param>
    ''' <param name="Comments9">備考(全角で50文字まで表示可能)9</param>
    ''' <param name="Comments10">備考(全角で50文字まで表示可能)10</param>
    Public Sub SetJomonInfo(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal UserID As String, _
                         ByVal Informationfingerveins As String, ByVal Informationfingerveins2 As String, ByVal Informationfingerveins3 As String, _
                         ByVal Informationfingerveins4 As String, ByVal Informationfingerveins5 As String, ByVal Informationfingerveins6 As String, _
                         ByVal Informationfingerveins7 As String, ByVal Informationfingerveins8 As String, ByVal Informationfingerveins9 As String, _
                         ByVal Informationfingerveins10 As String, _
                         ByVal Comments As String, ByVal Comments2 As String, ByVal Comments3 As String, _
                         ByVal Comments4 As String, ByVal Comments5 As String, ByVal Comments6 As String, _
                         ByVal Comments7 As String, ByVal Comments8 As String, ByVal Comments9 As String, _
                         ByVal Comments10 As String)
        ' UserContext is not read. The office and user keys come from the JimushoID and UserID
        ' parameters.
        Dim Dac As UserInfoDac = New UserInfoDac
        ' The twenty strings are passed by position, ten vein values and then ten comments.
        ' Swapping two of them would still compile, so this order must match the DAC's parameter
        ' order exactly.
        Dac.SetJomonInfo(JimushoID, UserID, _
                       Informationfingerveins, Informationfingerveins2, _
                       Informationfingerveins3, Informationfingerveins4, Informationfingerveins5, Informationfingerveins6, Informationfingerveins7, _
                       Informationfingerveins8, Informationfingerveins9, Informationfingerveins10, _
                       Comments, Comments2, Comments3, _
                       Comments4, Comments5, Comments6, _
                       Comments7, Comments8, Comments9, Comments10, _
                       Nothing, Nothing, 0)

    End Sub

End Class
