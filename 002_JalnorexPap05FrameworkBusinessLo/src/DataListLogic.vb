' Builds lists of table names from the DataList rows returned by DataListDac and maps those rows
' into DataListResultData. GetDataList hands off to GetDataListWithConnection, and
' GetDataListUsingTransfer and GetNaibuIDPKCheckDataList repeat the same three steps: fetch the
' rows, append dataVersion to the names flagged by NendoKbn, then filter by TableAttribute.
' GetMyNumberDataList opens its own "NMDB" connection and transaction, and keeps only the names
' for which DataListDac reports an existing table.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.DataAccess
Imports System.Data.SqlClient

Public Class DataListLogic
    Inherits BusinessLogicBase

    Public Function GetDataList(ByVal user As UserContextData, _
                ByVal systemID As String, ByVal dataVersion As Integer, ByVal tableAttribute As String) As String()
        ' Passes Nothing for both connection and transaction, so connection handling is left to
        ' DataListDac.
        Return GetDataListWithConnection(user, systemID, dataVersion, tableAttribute, Nothing, Nothing)
    End Function

    Public Function GetDataListWithConnection(ByVal user As UserContextData, _
    ByVal systemID As String, ByVal dataVersion As Integer, ByVal tableAttribute As String, _
    con As SqlConnection, tran As SqlTransaction) As String()
        Dim dataListDac As New DataListDac
        Dim dt As DataTable = dataListDac.GetDataList(systemID, con, tran).DataList.Tables("DataList")
        Dim retLists As String()
        Dim dr As DataRow
        ' Versioning changes only the in-memory DataTable. For example, with dataVersion 3, a
        ' flagged row named "Kyufu" becomes "Kyufu3", and both filtering branches below then
        ' return the suffixed name.
        If dataVersion > 0 Then
            For Each dr In dt.Rows
                ' The NendoKbn value is converted to Boolean late-bound, so every row is expected
                ' to hold a non-null flag.
                If dr("NendoKbn") Then
                    dr("TableName") = CStr(dr("TableName")) + dataVersion.ToString
                End If
            Next
        End If

        Dim i As Integer = -1
        ' CInt throws on a non-numeric tableAttribute. When the value is positive, rows are
        ' matched by string equality, so "01" passes this test but matches no row stored as "1".
        If CInt(tableAttribute) > 0 Then
            For Each dr In dt.Rows
                Dim readTableAttribute As String = dr("TableAttribute")
                If readTableAttribute = tableAttribute Then
                    i = i + 1
                    ' The array grows by one slot per match. If no row matches, retLists is never
                    ' dimensioned and Nothing is returned rather than an empty array.
                    ReDim Preserve retLists(i)
                    retLists(i) = CStr(dr("TableName"))
                End If
            Next
        Else
            ' With zero or a negative attribute, every row is returned unfiltered. An empty table
            ' gives ReDim retLists(-1), which is a zero-length array.
            Dim iMax As Integer = dt.Rows.Count
            ReDim retLists(iMax - 1)
            For j As Integer = 0 To iMax - 1
                retLists(j) = dt.Rows(j)("TableName")
            Next
        End If
        Return retLists
    End Function

    Public Function GetDataListUsingTransfer(ByVal connect As SqlConnection,
                ByVal trans As SqlTransaction, ByVal user As UserContextData,
                ByVal systemID As String, ByVal dataVersion As Integer, ByVal tableAttribute As String) As String()
        ' Runs the same steps as GetDataListWithConnection, with the connection and transaction
        ' taken as the first arguments.
        Dim dataListDac As New DataListDac
        Dim dt As DataTable = dataListDac.GetDataList(systemID, connect, trans).DataList.Tables("DataList")
        Dim retLists As String()
        Dim dr As DataRow
        If dataVersion > 0 Then
            For Each dr In dt.Rows
                If dr("NendoKbn") Then
                    dr("TableName") = CStr(dr("TableName")) + dataVersion.ToString
                End If
            Next
        End If

        Dim i As Integer = -1
        If CInt(tableAttribute) > 0 Then
            For Each dr In dt.Rows
                Dim readTableAttribute As String = dr("TableAttribute")
                If readTableAttribute = tableAttribute Then
                    i = i + 1
                    ReDim Preserve retLists(i)
                    retLists(i) = CStr(dr("TableName"))
                End If
            Next
        Else
            Dim iMax As Integer = dt.Rows.Count
            ReDim retLists(iMax - 1)
            For j As Integer = 0 To iMax - 1
                retLists(j) = dt.Rows(j)("TableName")
            Next
        End If
        Return retLists
    End Function

    ''' <summary>
    ''' 内部IDとPKの比較チェック対象テーブル一覧取得
    ''' </summary>
    Public Function GetNaibuIDPKCheckDataList(ByVal user As UserContextData, _
                ByVal systemID As String, ByVal dataVersion As Integer, ByVal tableAttribute As String, ByVal naibuIDCheck As String) As String()
        Dim dataListDac As New DataListDac
        ' Reads through GetDataListColAll, which takes no connection or transaction.
        Dim dt As DataTable = dataListDac.GetDataListColAll(systemID).DataList.Tables("DataList")
        Dim retLists As String()
        'データバージョンの設定
        Dim dr As DataRow
        If dataVersion > 0 Then
            For Each dr In dt.Rows
                If dr("NendoKbn") Then
                    dr("TableName") = CStr(dr("TableName")) + dataVersion.ToString
                End If
            Next
        End If
        '対象テーブル抽出
        Dim i As Integer = -1
        ' When filtering, a row must match both tableAttribute and the Option2 value passed as
        ' naibuIDCheck. In the else branch naibuIDCheck has no effect.
        If CInt(tableAttribute) > 0 Then
            For Each dr In dt.Rows
                Dim readTableAttribute As String = dr("TableAttribute") '抽出用テーブル区分
                Dim readNaibuIDCheck As String = dr("Option2") 'チェック実施対象かどうか  1:実施  0:未実施
                'テーブル区分とチェック実施条件を比較
                If readTableAttribute = tableAttribute And readNaibuIDCheck = naibuIDCheck Then
                    i = i + 1
                    ReDim Preserve retLists(i)
                    retLists(i) = CStr(dr("TableName"))
                End If
            Next
        Else 'すべてのテーブル区分のリストを返す場合
            Dim iMax As Integer = dt.Rows.Count
            ReDim retLists(iMax - 1)
            For j As Integer = 0 To iMax - 1
                retLists(j) = dt.Rows(j)("TableName")
            Next
        End If
        Return retLists
    End Function

    Public Function GetDataListDatas(ByVal user As UserContextData, _
        ByVal params As DataListResultData.DataListData) As DataListResultData
        Dim result As New DataListResultData
        Dim rowIdx As Integer = 0
        Dim dataListDac As New DataListDac
        ' Maps each row field by field without any filtering or version suffixing.
        Dim dt As DataTable = dataListDac.GetDataListDatas(params).DataList.Tables("DataList")
        '全てのレコードを処理
        Dim dr As DataRow
        For Each dr In dt.Rows
            ' The DataListDatas array is extended by one element before each row is written, so
            ' its length always equals the number of rows processed so far.
            ReDim Preserve result.DataListDatas(rowIdx)

            With result.DataListDatas(rowIdx)
                If dr("SubSystemID") Is DBNull.Value Then .SubSystemID = Nothing Else .SubSystemID = CStr(dr("SubSystemID"))
                If dr("TableName") Is DBNull.Value Then .TableName = Nothing Else .TableName = CStr(dr("TableName"))
                ' NendoKbn is stored as three states: -1 for DBNull, 1 for true and 0 for false.
                If dr("NendoKbn") Is DBNull.Value Then
                    .NendoKbn = -1
                Else
                    If CBool(dr("NendoKbn")) Then .NendoKbn = 1 Else .NendoKbn = 0
                End If
                If dr("TableAttribute") Is DBNull.Value Then .TableAttribute = Nothing Else .TableAttribute = CStr(dr("TableAttribute"))
                If dr("Option2") Is DBNull.Value Then .Option2 = Nothing Else .Option2 = CStr(dr("Option2"))
                If dr("Option3") Is DBNull.Value Then .Option3 = Nothing Else .Option3 = CStr(dr("Option3"))
                If dr("Option4") Is DBNull.Value Then .Option4 = Nothing Else .Option4 = CStr(dr("Option4"))
                If dr("Option5") Is DBNull.Value Then .Option5 = Nothing Else .Option5 = CStr(dr("Option5"))

            End With
            rowIdx = rowIdx + 1
        Next
        Return result
    End Function

    ''' <summary>
    ''' Get MynumberTable list
    ''' </summary>
    Public Function GetMyNumberDataList(ByVal user As UserContextData, tableAttribute As String) As String()
        Dim retLists As String()
        Dim dac As New DataListDac
        Dim con As SqlConnection = Nothing
        Dim tran As SqlTransaction = Nothing
        Try
            ' Opens its own connection and transaction, so it does not join any transaction the
            ' caller holds.
            con = DataAccess.Connection.Create("NMDB")
            con.Open()
            tran = con.BeginTransaction
            Dim dsMyNumberTable As dataset
            ' Only the exact string "2" selects GetMyNumberTableList. Any other value, including
            ' Nothing, uses the _Kyotsu list.
            If tableAttribute = "2" Then
                dsMyNumberTable = dac.GetMyNumberTableList(con, tran)
            Else
                dsMyNumberTable = dac.GetMyNumberTableList_Kyotsu(con, tran)
            End If

            Dim j As Integer = -1
            For Each dr As DataRow In dsMyNumberTable.Tables("DataList").Rows
                Dim tableName As String
                tableName = NullReplace.NStr(dr("TableName"))

                ' A listed name is returned only when ExistMynumberTable confirms it. As in the
                ' other methods, Nothing is returned if none qualify.
                Dim bRetExistTable As Boolean = dac.ExistMynumberTable(tableName, con, tran)
                If bRetExistTable = True Then
                    j = j + 1
                    ReDim Preserve retLists(j)
                    retLists(j) = tableName
                End If
            Next
            Return retLists
        Catch ex As Exception
            Throw ex
        Finally
            dac = Nothing
            ' This block runs on every path, including the successful Return, so the transaction
            ' is always rolled back and the connection closed. No change made through it is ever
            ' committed.
            If Not tran Is Nothing Then
                tran.Rollback()
            End If
            If Not con Is Nothing Then
                con.Close()
            End If
        End Try

    End Function


End Class
