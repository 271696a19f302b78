' Lists message board entries in a grid sheet. By default it shows only unread rows (KidokuKbn=0)
' plus any message confirmed in the edit dialog during this session; with the check box ticked it
' shows every row. brdDS holds the data fetched through the gateway. Before each reload,
' BackupData copies it into tmpDS with the grid's read ticks applied, and ShowData merges those
' ticks back into the newly fetched brdDS through UpdateCheckData. Registering, correcting and
' deleting go through the gateway and then refetch and redraw. Closing the form writes the read
' flags back through UpdateUser.
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
''' 伝言一覧フォーム
''' </summary>
''' <remarks></remarks>
<ClassVersionAttribute("11.0.0")> _
Public Class frmFwkMessageBoard
    Inherits FormBase

    ''' <summary>
    ''' シートのカラム番号を定義する列挙型
    ''' </summary>
    '''
    Private Enum ColType
        ''' <summary>
        ''' Column indexes for the sheet, which is addressed as shtMessageBoard(column, row), so
        ''' these values are always the first index.
        ''' </summary>
        Kidoku = 0
        NewKbn = 1
        EntryDate = 2
        Title = 3
        Contents = 4
        MessageBoardGUID = 5
    End Enum

    ''' <summary>
    ''' 戻りデータセット
    ''' </summary>
    Private tmpDS As DataSet = Nothing
    ''' <summary>
    ''' Current data from the gateway, with table "MessageBoard". It is replaced on every refetch,
    ''' and SaveData renames its table before sending it.
    ''' </summary>
    Private brdDS As DataSet = Nothing
    ''' <summary>
    ''' GUIDs of messages confirmed with OK in the edit dialog. ShowData(False) ORs them into its
    ''' filter, so these rows stay listed after they become read. Entries are only added here, and
    ''' each GUID is added once.
    ''' </summary>
    Private guidList As New ArrayList

    Public Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
    End Sub

    ''' <summary>
    ''' 伝言一覧フォームLoadイベントです。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkMessageBoard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim gw As New FwkMessageBoardLogicGW
        Try
            ' Order matters here: the sheet is initialised, the data is fetched, the unread view
            ' is drawn and then button visibility is set. Because tmpDS is still Nothing at this
            ' point, no read flags are merged on first load.
            shtMessageBoard.Controller.InitCell()
            brdDS = gw.GetData(UserContext)
            ShowData(False)
            ButtonsVisible()

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "伝言一覧ロード時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try
    End Sub

    ''' <summary>伝言一覧データ取得</summary>
    ''' <remarks></remarks>
    Private Sub ShowData(ByVal isAll As Boolean)
        Dim list() As DataRow = Nothing
        Dim select_string As String = ""

        ' tmpDS is Nothing only until the first BackupData call. After that, every redraw first
        ' copies the snapshot's read flags into brdDS, so ticks made before a refetch are not
        ' lost.
        If Not tmpDS Is Nothing Then
            UpdateCheckData()
        End If

        If isAll Then
            list = brdDS.Tables("MessageBoard").Select("", "EntryDate desc")
        Else
            ' With guidList holding "A" and "B", the filter becomes "KidokuKbn=0 or
            ' MessageBoardGUID='A' or MessageBoardGUID='B'". Both branches sort the rows newest
            ' first by EntryDate.
            select_string = "KidokuKbn=0"
            If guidList.Count > 0 Then
                For Each msg_guid As String In guidList
                    select_string = select_string + " or MessageBoardGUID='" + msg_guid + "'"
                Next
            End If
            list = brdDS.Tables("MessageBoard").Select(select_string, "EntryDate desc")
        End If

        ' Redraw is suspended while cells are filled. MaxRows follows the number of matched rows,
        ' so an empty match leaves zero rows, and ButtonsEnabled then disables update and delete.
        shtMessageBoard.Redraw = False
        shtMessageBoard.MaxRows = list.Length

        For i As Integer = 0 To list.Length - 1
            shtMessageBoard(ColType.Kidoku, i).Value = NullReplace.NBool(list(i)("KidokuKbn"))

            shtMessageBoard(ColType.NewKbn, i).Value = NullReplace.NStr(list(i)("New"))
            shtMessageBoard(ColType.NewKbn, i).ForeColor = Color.Red
            ' A null EntryDate shows as an empty cell. Otherwise the "M/d" format shows month and
            ' day only, with no zero padding of single digits.
            If list(i)("EntryDate") Is System.DBNull.Value Then
                shtMessageBoard(ColType.EntryDate, i).Value = ""
            Else
                shtMessageBoard(ColType.EntryDate, i).Value = CDate(list(i)("EntryDate")).ToString("M/d")
            End If
            shtMessageBoard(ColType.Title, i).Value = NullReplace.NStr(list(i)("Title"))

            ' IsKomonsakiUser chooses which contents column is shown. ShowEditForm later reads the
            ' Contents cell, so the dialog receives the same variant.
            If UserContext.User.IsKomonsakiUser Then
                shtMessageBoard(ColType.Contents, i).Value = NullReplace.NStr(list(i)("KomonsakiUserContents"))
            Else
                shtMessageBoard(ColType.Contents, i).Value = NullReplace.NStr(list(i)("JimushoUserContents"))
            End If

            shtMessageBoard(ColType.MessageBoardGUID, i).Value = NullReplace.NStr(list(i)("MessageBoardGUID"))
        Next

        ' Tooltips are built from the sheet cells, so this must run after the loop has filled
        ' them.
        SetCustomToolTipInfo()

        shtMessageBoard.Controller.InitCell()
        shtMessageBoard.Redraw = True
        ButtonsEnabled()
        list = Nothing
    End Sub

    ''' <summary>全ての伝言を表示のチェックをＯＮに時の同時に戻データの更新を行います。</summary>
    ''' <remarks></remarks>
    Private Sub UpdateCheckData()
        Dim list() As DataRow = Nothing

        ' Each snapshot row is matched in brdDS by JimushoID and GUID, and its KidokuKbn is copied
        ' across. Snapshot rows with no match, such as deleted messages, are skipped. brdDS rows
        ' missing from the snapshot keep the value the gateway returned.
        For Each tmp_row As DataRow In tmpDS.Tables("MessageBoard").Rows
            list = brdDS.Tables("MessageBoard").Select("JimushoID='" & UserContext.JimushoID & "' and MessageBoardGUID='" & NullReplace.NStr(tmp_row("MessageBoardGUID")) & "'")

            If list.Length > 0 Then
                list(0)("KidokuKbn") = tmp_row("KidokuKbn")
            End If
        Next
        list = Nothing
    End Sub

    Private Sub SetCustomToolTipInfo()
        Dim ttip As SheetToolTipDataCollection = New SheetToolTipDataCollection
        Dim d As SheetToolTipData

        ' Two entries are added per row, the title first and then the contents, so 3 rows give 6
        ' entries. The search text and display text are the same.
        For i As Integer = 0 To shtMessageBoard.MaxRows - 1
            d = New SheetToolTipData
            d.SearchData = NStrEx(shtMessageBoard(ColType.Title, i).Value)
            d.DisplayData = NStrEx(shtMessageBoard(ColType.Title, i).Value)
            ttip.Add(d)

            d = New SheetToolTipData
            d.SearchData = NStrEx(shtMessageBoard(ColType.Contents, i).Value)
            d.DisplayData = NStrEx(shtMessageBoard(ColType.Contents, i).Value)
            ttip.Add(d)
        Next

        shtMessageBoard.CustomToolTipInfo = ttip
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing without calling NStr; any other value goes through NullReplace.NStr.
    ''' </summary>
    Private Function NStrEx(ByVal obj As Object) As String
        Dim st As String = ""
        If Not obj Is Nothing Then
            st = NullReplace.NStr(obj)
        End If
        Return st
    End Function

    ''' <summary>
    ''' Komonsaki users get no register, update or delete buttons, so only the update reached by
    ''' double-click can open the dialog for them.
    ''' </summary>
    Private Sub ButtonsVisible()
        If UserContext.User.IsKomonsakiUser Then
            btnRegistry.Visible = False
            btnUpdate.Visible = False
            btnDelete.Visible = False
        Else
            btnRegistry.Visible = True
            btnUpdate.Visible = True
            btnDelete.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Depends on the row count left by ShowData. The register button is not affected here.
    ''' </summary>
    Private Sub ButtonsEnabled()
        If Me.shtMessageBoard.Rows.Count = 0 Then
            btnUpdate.Enabled = False
            btnDelete.Enabled = False
        Else
            btnUpdate.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' 伝言一覧フォームClosingイベントです。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkMessageBoard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' SaveData runs on every close. A failure is logged and shown, but e.Cancel is not set, so
        ' the form still closes.
        Try
            SaveData()

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "伝言一覧終了時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try
    End Sub

    ''' <summary>フォームデータ更新</summary>
    ''' <remarks></remarks>
    Private Sub SaveData()

        Dim gw As New FwkMessageBoardLogicGW
        Dim msg_guid As String = ""
        Dim list() As DataRow = Nothing

        ' Writes each listed row's tick into the matching brdDS row. Rows not currently listed
        ' keep the flag that ShowData merged earlier.
        For r As Integer = 0 To shtMessageBoard.MaxRows - 1
            msg_guid = NullReplace.NStr(shtMessageBoard(ColType.MessageBoardGUID, r).Value)
            list = brdDS.Tables("MessageBoard").Select("JimushoID='" & UserContext.JimushoID & "' and MessageBoardGUID='" & msg_guid & "'")
            If list.Length > 0 Then
                list(0)("KidokuKbn") = NullReplace.NBool(shtMessageBoard(ColType.Kidoku, r).Value)
            End If
        Next

        ' After the rename, brdDS has no "MessageBoard" table, so Select calls on it would fail.
        ' This method is only called from the Closing handler.
        brdDS.Tables("MessageBoard").TableName = "MessageBoardUser"
        ' Marks every row Unchanged before the data set is handed to UpdateUser.
        brdDS.AcceptChanges()

        gw.UpdateUser(UserContext, brdDS)

    End Sub


    ''' <summary>メッセージ一覧KeyDownイベント</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtMessageBoard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles shtMessageBoard.KeyDown
        ' Backspace and Delete are marked handled so they do not reach the sheet's own key
        ' handling.
        If e.KeyCode = Keys.Back Then
            e.Handled = True
        End If
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>メッセージ一覧更新</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtMessageBoard_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles shtMessageBoard.CellDoubleClick
        ' A double-click opens the correction dialog for the active row. Afterwards the active
        ' cell's back colour is reset, but only when rows remain after any redraw.
        Try
            UpdateData()

            If shtMessageBoard.Rows.Count > 0 Then
                shtMessageBoard.Controller.SetCellBackColor(shtMessageBoard.ActivePosition, Color.Empty)
            End If

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "伝言一覧シートのダブルクリック時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try

    End Sub

    ''' <summary>伝言登録訂正画面の表示を行います。</summary>
    ''' <param name="isRegister">True:伝言登録 False:伝言訂正</param>
    ''' <remarks></remarks>
    Private Function ShowEditForm(ByVal isRegister As Boolean) As Boolean
        Dim dialog As frmFwkMessageBoardEdit = New frmFwkMessageBoardEdit
        ' The active row supplies GUID, title and contents in correction mode. In register mode
        ' only IsRegister is set.
        Dim index As Integer = shtMessageBoard.ActivePosition.Row
        Dim list() As DataRow = Nothing

        dialog.Owner = Me
        dialog.StartPosition = FormStartPosition.CenterParent

        If isRegister Then
            dialog.Text = "伝言登録"
            dialog.IsRegister = True
        Else
            dialog.Text = "伝言訂正"
            dialog.MessageBoardGUID = NullReplace.NStr(shtMessageBoard(ColType.MessageBoardGUID, index).Value)
            dialog.Title = NullReplace.NStr(shtMessageBoard(ColType.Title, index).Value)
            dialog.Contents = NullReplace.NStr(shtMessageBoard(ColType.Contents, index).Value)

            ' JimushoNameAddKbn comes from the brdDS row that matches the GUID, and is False when
            ' no row matches.
            list = brdDS.Tables("MessageBoard").Select("JimushoID='" & UserContext.JimushoID & "' and MessageBoardGUID='" & dialog.MessageBoardGUID & "'")
            If list.Length = 0 Then
                dialog.JimushoNameAddKbn = False
            Else
                dialog.JimushoNameAddKbn = NullReplace.NBool(list(0)("JimushoNameAddKbn"))
            End If
        End If

        ' For Komonsaki users this replaces the caption set above in either mode.
        If UserContext.User.IsKomonsakiUser Then
            dialog.Text = "伝言内容"
            dialog.IsKomonsakiUser = True
        End If

        ' On OK, the dialog's MessageBoardGUID is read before disposal and added to guidList once.
        ' In register mode this is whatever GUID the dialog holds after closing. Any other result
        ' returns False, and the dialog is disposed on both paths.
        If FormController.Instance.ShowDialog(dialog, Me, Nothing) = System.Windows.Forms.DialogResult.OK Then
            If Not guidList.Contains(dialog.MessageBoardGUID) Then
                guidList.Add(dialog.MessageBoardGUID)
            End If

            dialog.Dispose()
            list = Nothing

            Return True
        End If

        dialog.Dispose()

        list = Nothing

        Return False
    End Function


    ''' <summary>フォームデータ退避</summary>
    ''' <remarks></remarks>
    Private Sub BackupData()
        Dim col As String = ""
        Dim read As Boolean = False
        Dim list() As DataRow = Nothing

        ' The snapshot starts as a full copy of brdDS. Each listed row's KidokuKbn is then
        ' overwritten from the sheet's tick, so tmpDS holds the server data plus the user's
        ' current ticks.
        tmpDS = brdDS.Copy

        For r As Integer = 0 To shtMessageBoard.MaxRows - 1
            col = NullReplace.NStr(shtMessageBoard(ColType.MessageBoardGUID, r).Value)
            read = NullReplace.NBool(shtMessageBoard(ColType.Kidoku, r).Value)

            list = tmpDS.Tables("MessageBoard").Select("JimushoID='" & UserContext.JimushoID & "' and MessageBoardGUID='" & col & "'")

            ' Expects every sheet row to have a matching row in the copy, which holds while the
            ' sheet was drawn from brdDS.
            list(0)("KidokuKbn") = read
        Next
        list = Nothing
    End Sub

    ''' <summary>全ての伝言を表示クリック</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkAllMessage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllMessage.CheckedChanged
        Try
            ' The backup runs before switching views so that ticks made in the current view carry
            ' into the new one.
            BackupData()
            shtMessageBoard.Controller.guideTipClose()

            If chkAllMessage.Checked Then
                ShowData(True)
            Else
                ShowData(False)
            End If

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "全ての伝言を表示のチェック切り替え時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try
    End Sub

    ''' <summary>登録クリック</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRegistry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistry.Click
        Dim isAdd As Boolean = False
        Dim gw As New FwkMessageBoardLogicGW

        Try
            isAdd = ShowEditForm(True)

            ' Nothing is refetched for Komonsaki users. For others, BackupData must run before
            ' GetData, because it reads the old brdDS and the sheet to build the snapshot that
            ' ShowData merges.
            If Not UserContext.User.IsKomonsakiUser Then
                If isAdd Then
                    '登録されて、新しく覚えてもらいたい
                    BackupData()
                    brdDS = gw.GetData(UserContext)
                    If chkAllMessage.Checked Then
                        ShowData(True)
                    Else
                        ShowData(False)
                    End If
                End If
            End If

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "登録ボタン押下時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            UpdateData()

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "訂正ボタン押下時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try
    End Sub

    Private Sub UpdateData()
        Dim isUpdate As Boolean = False
        Dim gw As New FwkMessageBoardLogicGW
        Me.shtMessageBoard.Controller.guideTipClose()

        isUpdate = ShowEditForm(False)

        If Not UserContext.User.IsKomonsakiUser AndAlso isUpdate Then
            '画面に反映するため、更新行を１にする。
            shtMessageBoard(ColType.Kidoku, shtMessageBoard.ActivePosition.Row).Value = 1

            BackupData()
            brdDS = gw.GetData(UserContext)
            If chkAllMessage.Checked Then
                ShowData(True)
            Else
                ShowData(False)
            End If
        Else
            ' On cancel, or for Komonsaki users, the active row is ticked without a refetch. The
            ' flag is only stored when SaveData runs at closing.
            shtMessageBoard(ColType.Kidoku, shtMessageBoard.ActivePosition.Row).Value = 1
        End If
    End Sub

    ''' <summary>削除クリック</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            shtMessageBoard.Controller.guideTipClose()
            DeleteData()

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())

            UIUtil.ShowErrorMessage( _
                "削除ボタン押下時にエラー発生しました。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try
    End Sub

    ''' <summary>フォームデータ削除</summary>
    ''' <remarks></remarks>
    Private Sub DeleteData()
        Dim row_list As New ArrayList
        Dim delGuidList As New ArrayList
        Dim gw As New FwkMessageBoardLogicGW
        Dim msg_guid As String = ""
        Dim tmp As Range
        Dim range_array() As Range
        Dim index As Integer

        ' Asks for confirmation using a message key, and answering No exits without deleting.
        If UIUtil.ShowMessage(UserContext, "FWK_Con_DeleteMessageBoard", "", "", "", "", "", "") = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        row_list.Clear()

        ' Each selected block is walked from bottom to top, and rows already collected from
        ' overlapping blocks are skipped. The list is then sorted ascending. For example, blocks
        ' 2–4 and 3–5 give 4,3,2,5, which sorts to 2,3,4,5 and yields four GUIDs.
        range_array = shtMessageBoard.GetBlocks(BlocksType.Selects)
        For Each tmp In range_array
            For index = tmp.BottomRow To tmp.TopRow Step -1
                If row_list.Contains(index) Then
                    '何もしない。
                Else
                    row_list.Add(index)
                End If
            Next
        Next

        row_list.Sort()

        For index = 0 To row_list.Count - 1
            msg_guid = NullReplace.NStr(shtMessageBoard(ColType.MessageBoardGUID, NullReplace.NInt(row_list(index))).Value)
            delGuidList.Add(msg_guid)
        Next

        ' Deletion is by GUID list. The backup then runs against the sheet and brdDS as they were
        ' before the delete, and UpdateCheckData skips the deleted rows once brdDS is refetched.
        gw.DeleteData(UserContext, delGuidList)

        BackupData()
        brdDS = gw.GetData(UserContext)
        If chkAllMessage.Checked Then
            ShowData(True)
        Else
            ShowData(False)
        End If

        tmp = Nothing
        range_array = Nothing
        row_list = Nothing
        gw = Nothing
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        CloseMe()

    End Sub

    Private Sub lblHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelp.LinkClicked
        Dim file_path As String = ""

        Try
            ' The file name is appended directly, so the returned path must already end with a
            ' separator. Any exception here shows the missing-help-file message.
            file_path = PathInfo.GetHelpChmPath(False) & "CmmMessageBoard.chm"

            HelpController.Instance.ShowHelp(lblHelp, file_path, Nothing)

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Fatal, ex.ToString())


            UIUtil.ShowErrorMessage( _
                "伝言板のヘルプファイルがありませんでした。", _
                System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error, _
                False)

        End Try

    End Sub


    ''' <summary>シート変更</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtMessageBoard_ColumnWidthChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ResizedEventArgs) Handles shtMessageBoard.ColumnWidthChanged
        ' Pins column 0, the read check column, at width 25 whatever width the user drags it to.
        If NullReplace.NInt(shtMessageBoard.Columns.Item(0).Width) <> 25 Then
            shtMessageBoard.Columns.Item(0).Width = 25
        End If
    End Sub


End Class
