' Gathers notice entries for a user and returns only the ones the user has not read yet.
' CheckDwldInfo takes notices either from the cloud through DownloadLibrary or from
' FwkDwldNoticeControlLogicGW, and puts both into one six-column table. It then marks rows already
' recorded in DwldNoticeCancelSubData as read and returns the remaining rows in
' NewsInfoResultData.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.UI.SmartUpdate
Imports Jalnorex.Pap05.Framework.Data

Public Class DwldUtil

    ''' <summary>
    ''' データダウンロードサービスよりお知らせ情報の取得。
    ''' </summary>
    Public Shared Function CheckDwldInfo(ByVal usercontext As UserContextData, ByVal isCloud As Boolean) As NewsInfoResultData

        ' With hideMessagebox False, a failure on the non-cloud path shows the error dialog.
        Return CheckDwldInfo(usercontext, isCloud, False)

    End Function

    ''' <summary>
    ''' データダウンロードサービスよりお知らせ情報の取得。
    ''' </summary>
    Public Shared Function CheckDwldInfo(ByVal usercontext As UserContextData, ByVal isCloud As Boolean, ByVal hideMessagebox As Boolean) As NewsInfoResultData

        Dim dwldctlKbn As String = Nothing
        Dim retDefault As New NewsInfoResultData
        retDefault.NewInfo = False
        Try
            Dim dwldReadUserTable As DataTable
            dwldReadUserTable = New DataTable
            ' Read-state rows come from the shared DwldNoticeCancelSubData instance; if its first
            ' table cannot be read, the Catch returns NewInfo False.
            dwldReadUserTable = DwldNoticeCancelSubData.Instance.DwldNoticeCancelDs.Tables(0)

            If Not isCloud Then
                'データダウンロードサービスよりお知らせ情報の取得
                Dim fwkDwldServ As New FwkDwldControlLogicGW
                dwldctlKbn = fwkDwldServ.GetDwldControlInfo(usercontext)
                ' A control value of "9" ends the check early, with NewInfo False and no DwldInfo
                ' table assigned.
                If dwldctlKbn = "9" Then
                    retDefault.NewInfo = False
                    Return retDefault
                End If
            End If

            Dim dwldService As New FwkDwldNoticeControlLogicGW
            '新着情報の取得
            Dim DwldTable As DataTable
            DwldTable = New DataTable
            ' Both sources are mapped into this one shape, with dates stored as yyyy/MM/dd text so
            ' the matching and sorting below work on strings.
            DwldTable.Columns.Add("ReadKbn", GetType(Boolean))
            DwldTable.Columns.Add("NoticeKbn", GetType(String))
            DwldTable.Columns.Add("NoticeID", GetType(String))
            DwldTable.Columns.Add("Contents", GetType(String))
            DwldTable.Columns.Add("UpdateTime", GetType(String))
            DwldTable.Columns.Add("PublicDate", GetType(String))
            Dim row As DataRow
            Dim i As Integer
            If isCloud Then
                Dim down As New DownloadLibrary
                Dim ds As DataSet = down.GetePAPInfo(usercontext)
                ' Passes "50" as the count and True for isGetTsuchi, then orders the returned news
                ' by UpdateTime, newest first.
                Dim res As ResultDataSetCloud = down.GetNewsInfo(usercontext, ds, "50", True)
                Dim rows As DataRow() = res.Ds.Tables("C_DwldNewsShow").Select("", "UpdateTime DESC")
                For Each tempRow As DataRow In rows
                    row = DwldTable.NewRow
                    row("ReadKbn") = False
                    ' Every cloud item gets NoticeKbn "01" and a generated message built from
                    ' NewsName, so its read state depends only on NewsID and the update date.
                    row("NoticeKbn") = "01"
                    row("NoticeID") = tempRow("NewsID")
                    row("Contents") = "新しいお知らせ情報があります。" & vbCrLf & "『" & NullReplace.NStr(tempRow("NewsName")) & "』"
                    row("UpdateTime") = NullReplace.NStr(Format(tempRow("UpdateTime"), "yyyy/MM/dd"))
                    row("PublicDate") = NullReplace.NStr(Format(tempRow("PublicDate"), "yyyy/MM/dd"))
                    DwldTable.Rows.Add(row)
                Next
            Else
                Dim dwldNews As DataSet
                ' dwldctlKbn is still Nothing on the cloud path, but that path never reaches this
                ' branch.
                If dwldctlKbn = "2" Then '(サーバからの情報のみ表示する)
                    dwldNews = dwldService.DwldNoticeControlInfo(usercontext, "TRUE", True)
                Else
                    dwldNews = dwldService.DwldNoticeControlInfo(usercontext, "TRUE", False)
                End If

                For i = 0 To dwldNews.Tables("M_FwkDwldNoticeControl").Rows.Count - 1
                    row = DwldTable.NewRow
                    row("ReadKbn") = False
                    row("NoticeKbn") = NullReplace.NStr(dwldNews.Tables("M_FwkDwldNoticeControl").Rows(i)("NoticeKbn"))
                    row("NoticeID") = NullReplace.NStr(dwldNews.Tables("M_FwkDwldNoticeControl").Rows(i)("NoticeID"))
                    row("Contents") = NullReplace.NStr(dwldNews.Tables("M_FwkDwldNoticeControl").Rows(i)("Contents"))
                    row("UpdateTime") = NullReplace.NStr(Format(dwldNews.Tables("M_FwkDwldNoticeControl").Rows(i)("UpdateTime"), "yyyy/MM/dd"))
                    row("PublicDate") = NullReplace.NStr(Format(dwldNews.Tables("M_FwkDwldNoticeControl").Rows(i)("PublicDate"), "yyyy/MM/dd"))
                    DwldTable.Rows.Add(row)
                Next
            End If

            ' A row counts as read when a read-state row has the same NoticeKbn, NoticeID and
            ' formatted UpdateTime. Because dates are compared by day, a notice updated again on a
            ' later day shows as unread, while a second update on the same day stays read.
            For i = 0 To DwldTable.Rows.Count - 1
                Dim rowDwld As DataRow
                rowDwld = DwldTable.Rows(i)
                For Each rowReadUser As DataRow In dwldReadUserTable.Rows
                    If NullReplace.NStr(rowDwld("NoticeKbn")) = NullReplace.NStr(rowReadUser("NoticeKbn")) And _
                    NullReplace.NStr(rowDwld("NoticeID")) = NullReplace.NStr(rowReadUser("NoticeID")) And _
                    NullReplace.NStr(rowDwld("UpdateTime")) = NullReplace.NStr(rowReadUser("UpdateTime")) Then
                        rowDwld("ReadKbn") = True
                        Exit For
                    End If
                Next
            Next

            '「新着情報」テーブルから未読（「既読区分」が「0」であるレコード）を取り出す処理
            Dim rowsunread() As DataRow = DwldTable.Select("ReadKbn=False", "UpdateTime desc, NoticeKbn, NoticeID")
            ' Clone copies only the schema, so dwldtable2 ends up holding just the imported unread
            ' rows.
            Dim dwldtable2 As DataTable = DwldTable.Clone
            Dim rowunread As DataRow
            For Each rowunread In rowsunread
                dwldtable2.ImportRow(rowunread)
            Next
            If dwldtable2.Rows.Count > 0 Then
                retDefault.NewInfo = True
            End If

            retDefault.DwldInfo = dwldtable2
            Return retDefault

        Catch ex As Exception
            Framework.Library.Logger.Instance.WriteLine(LogLevel.Error, "新着情報取得失敗" & ex.ToString)
            ' Only the non-cloud path can show a dialog, and hideMessagebox suppresses it; in
            ' every case the result carries NewInfo False.
            If Not isCloud Then
                If Not hideMessagebox Then
                    'クラウドでない場合、メッセージを表示
                    UIUtil.ShowErrorMessage(ex.Message & vbCrLf & "新着情報の取得に失敗しました。", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, False)
                End If
            End If
            retDefault.NewInfo = False
            Return retDefault
        End Try

    End Function

End Class
