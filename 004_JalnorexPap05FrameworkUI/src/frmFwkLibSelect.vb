' Shows a modal choice between the client library box and the local disk, and hands the result
' back to the caller through properties. Before showing the form, the caller sets LoadMode, the
' InLib dialog settings and, if wanted, BunshoName; both button handlers read these on every
' click. A finished choice is reported in ShijiInfo, OutLibFilePath and OutCorporateID, and
' DialogResult is set to OK when the form closes itself after a choice. Load clears ShijiInfo and
' the path. FormClosing clears both outputs while ShijiInfo is still empty, so closing without a
' choice leaves no path or ID from an earlier use.
Imports System.Diagnostics
Imports System.IO
Imports System.ServiceProcess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
''' 顧問先ライブラリ選択画面クラス
''' </summary>
''' <remarks></remarks>
<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersion("11.1.1")>
Partial Public Class frmFwkLibSelect

    '画面表示モード(表示)
    Public Const con_LoadModeDisplay As String = "1"
    '画面表示モード(出力)
    Public Const con_LoadModeOutput As String = "2"
    '画面表示モード(「ハードディスク」クリック処理のみ機能)
    Public Const con_LoadModeMinimumOutput As String = "3"

    '指示情報(顧問先ライブラリから選択)
    Public Const con_ShijiInfoKomonsakiBox As String = "1"
    '指示情報(ハードディスクから選択)
    Public Const con_ShijiInfoHardDisk As String = "2"
    '指示情報(ボタン押下なし)
    Public Const con_ShijiInfoClose As String = ""

    '画面表示モード
    Private m_LoadMode As String = ""

    '入力情報(「ハードディスク」ボタンクリック時のタイトル)
    Private m_InLibTitle As String = ""
    '入力情報(「ハードディスク」ボタンクリック時のパス)
    Private m_InLibPath As String = ""
    '入力情報(「ハードディスク」ボタンクリック時の初期表示ファイル名)
    Private m_InLibFileName As String = ""
    '入力情報(「ハードディスク」ボタンクリック時の拡張子)
    Private m_InLibDefaultExt As String = ""
    '入力情報(「ハードディスク」ボタンクリック時のフィルター)
    Private m_InLibFilter As String = ""
    '入力情報(「ハードディスク」ボタンクリック時のフィルターインデックス)
    Private m_InLibFilterIndex As Integer = 0

    '指示情報
    Private m_ShijiInfo As String = ""

    '出力情報(処理対象法人ID)
    Private m_OutCorporateID As String = ""
    '出力情報(処理対象ライブラリ)
    Private m_OutLibFilePath As String = ""

    '文書名
    Private m_BunshoName As String = ""

    '顧問先ライブラリグループLG
    Dim KmnUtilLogic As New FwkKomonsakiUtilLogicGW

    '呼び鐘データアクセスクラス
    Private YurikagoUtl As New YurikagoUtil

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 画面表示モードプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LoadMode() As String
        Get
            ' LoadMode is expected to hold one of the con_LoadMode constants. With the default
            ' empty string, no Case matches in either button handler: the client box button still
            ' fetches the client data, but neither button sets outputs or closes the form.
            Return Me.m_LoadMode
        End Get
        Set(ByVal value As String)
            Me.m_LoadMode = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]「ハードディスク」ボタンクリック時のタイトル　プロパティ
    ''' </summary>
    ''' <value>タイトル</value>
    ''' <returns>タイトル</returns>
    ''' <remarks></remarks>
    Public Property InLibTitle() As String
        Get
            Return Me.m_InLibTitle
        End Get
        Set(ByVal value As String)
            Me.m_InLibTitle = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]「ハードディスク」ボタンクリック時のパス　プロパティ
    ''' </summary>
    ''' <value>文書フォルダ</value>
    ''' <returns>文書フォルダ</returns>
    ''' <remarks></remarks>
    Public Property InLibPath() As String
        Get
            Return Me.m_InLibPath
        End Get
        Set(ByVal value As String)
            Me.m_InLibPath = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]「ハードディスク」ボタンクリック時の初期表示ファイル名　プロパティ
    ''' </summary>
    ''' <value>ファイル名</value>
    ''' <returns>ファイル名</returns>
    ''' <remarks></remarks>
    Public Property InLibFileName() As String
        Get
            Return Me.m_InLibFileName
        End Get
        Set(ByVal value As String)
            Me.m_InLibFileName = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]「ハードディスク」ボタンクリック時の拡張子　プロパティ
    ''' </summary>
    ''' <value>拡張子</value>
    ''' <returns>拡張子</returns>
    ''' <remarks></remarks>
    Public Property InLibDefaultExt() As String
        Get
            Return Me.m_InLibDefaultExt
        End Get
        Set(ByVal value As String)
            Me.m_InLibDefaultExt = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]「ハードディスク」ボタンクリック時のフィルター　プロパティ
    ''' </summary>
    ''' <value>フィルター</value>
    ''' <returns>フィルター</returns>
    ''' <remarks></remarks>
    Public Property InLibFilter() As String
        Get
            Return Me.m_InLibFilter
        End Get
        Set(ByVal value As String)
            Me.m_InLibFilter = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]「ハードディスク」ボタンクリック時のフィルターインデックス　プロパティ
    ''' </summary>
    ''' <value>フィルターインデックス</value>
    ''' <returns>フィルターインデックス</returns>
    ''' <remarks></remarks>
    Public Property InLibFilterIndex() As Integer
        Get
            Return Me.m_InLibFilterIndex
        End Get
        Set(ByVal value As Integer)
            Me.m_InLibFilterIndex = value
        End Set
    End Property

    ''' <summary>
    ''' [指示情報](指示情報) プロパティ
    ''' </summary>
    ''' <value>指示情報</value>
    ''' <returns>指示情報</returns>
    ''' <remarks></remarks>
    Public Property ShijiInfo() As String
        Get
            ' Empty (con_ShijiInfoClose) means no button has recorded a choice yet. FormClosing
            ' relies on this to decide whether to clear the outputs.
            Return Me.m_ShijiInfo
        End Get
        Set(ByVal value As String)
            Me.m_ShijiInfo = value
        End Set
    End Property

    ''' <summary>
    ''' [出力情報]処理対象法人ID　プロパティ
    ''' </summary>
    ''' <value>処理対象法人ID</value>
    ''' <returns>処理対象法人ID</returns>
    ''' <remarks></remarks>
    Public Property OutCorporateID() As String
        Get
            Return Me.m_OutCorporateID
        End Get
        Set(ByVal value As String)
            Me.m_OutCorporateID = value
        End Set
    End Property

    ''' <summary>
    ''' [出力情報]処理対象ライブラリ　プロパティ
    ''' </summary>
    ''' <value>処理対象ライブラリ</value>
    ''' <returns>処理対象ライブラリ</returns>
    ''' <remarks></remarks>
    Public Property OutLibFilePath() As String
        Get
            ' Gets a disk path only after OK in a file dialog. In every client box path and in
            ' minimum output mode it is set to an empty string.
            Return Me.m_OutLibFilePath
        End Get
        Set(ByVal value As String)
            Me.m_OutLibFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' [入力情報]文書名　プロパティ
    ''' </summary>
    ''' <value>文書名</value>
    ''' <returns>文書名</returns>
    ''' <remarks></remarks>
    Public Property BunshoName() As String
        Get
            Return Me.m_BunshoName
        End Get
        Set(ByVal value As String)
            Me.m_BunshoName = value
        End Set
    End Property

    ''' <summary>
    ''' 顧問先ライブラリ選択の起動時処理を行います。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkLibSelect_Load( _
                                    ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles Me.Load

        '指示情報を初期化します。
        Me.ShijiInfo = ""

        'パスを初期化します。
        Me.OutLibFilePath = ""

        '出力情報を初期化します。
        Me.OutLibFilePath = ""

        ' Without a document name the label keeps its designer text. For example, BunshoName
        ' "Report" shows 「Report」を出力します。 Load does not reset OutCorporateID; it keeps whatever
        ' value it already had.
        If Me.m_BunshoName <> "" Then
            Me.lblBunshoName.Text = "「" + Me.m_BunshoName + "」を出力します。"
        End If

    End Sub

    ''' <summary>
    ''' 顧問先BOXクリック時の処理を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnKomonsakiBox_Click( _
                                    ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles btnKomonsakiBox.Click

        ' Declared outside the Try so the Finally block can dispose it on every exit, including
        ' the early Exit Sub when no corporate ID is found.
        Dim ds As DataSet = Nothing

        Try

            '顧問先情報取得
            ds = Me.KmnUtilLogic.GetKomonsakiValue(Me.UserContext)

            ' Only the three LoadMode constants are handled. With any other value the data is
            ' fetched and disposed, and the form stays open with the outputs unchanged.
            Select Case Me.LoadMode
                Case con_LoadModeOutput, con_LoadModeMinimumOutput
                    With ds.Tables(0)
                        ' Rows.Count is checked first, and OrElse short-circuits, so Rows(0) is
                        ' never read on an empty table. Only the first row is used, even if more
                        ' are returned.
                        If .Rows.Count = 0 OrElse NStr(.Rows(0).Item("CorporateID")) = "" Then
                            '顧問先ライブラリIDが取得できない旨、エラーメッセージ(Cmm.Err.ShareBoxNotID01)を表示します。
                            UIUtil.ShowMessage(Me.UserContext, "Cmm_Err_ShareBoxNotID01", "", "", "", "", "", "")
                            ' The form stays open so the user can pick the hard disk instead.
                            ' ShijiInfo has not been set, so a later close still clears the
                            ' outputs.
                            Exit Sub
                        End If
                        '顧問先IDを設定する
                        Me.ShijiInfo = con_ShijiInfoKomonsakiBox
                        Me.OutLibFilePath = ""
                        Me.OutCorporateID = NStr(.Rows(0).Item("CorporateID"))
                        ' DialogResult is set before CloseMe so the caller of ShowDialog sees OK.
                        ' ShijiInfo is already non-empty, so FormClosing keeps OutCorporateID.
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        CloseMe()

                    End With
                Case con_LoadModeDisplay
                    With ds.Tables(0)
                        '顧問先がレコード取得した場合、その法人IDを第1引数に設定する。
                        Dim sCorporateID As String
                        ' In display mode a missing ID does not stop the flow: the share box is
                        ' opened with an empty ID instead of showing the error used by the output
                        ' modes.
                        If .Rows.Count = 0 OrElse NStr(.Rows(0).Item("CorporateID")) = "" Then
                            sCorporateID = ""
                        Else
                            sCorporateID = NStr(.Rows(0).Item("CorporateID"))
                        End If
                        '呼び鐘クラスの顧問先BOXを開く処理を呼び、これに処理を委譲する
                        YurikagoUtl.ShowShareBox(UserContext, UserContext.User.UserID, sCorporateID)
                        ' Display mode reports only which button was chosen. OutCorporateID is
                        ' cleared because the share box has already been opened here.
                        Me.ShijiInfo = con_ShijiInfoKomonsakiBox
                        Me.OutLibFilePath = ""
                        Me.OutCorporateID = ""
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        CloseMe()
                    End With
            End Select

        Catch ex As Exception

            'エラーメッセージを表示します。
            Logger.Instance.WriteLine(LogLevel.Error, "顧問先BOX押下処理でエラーが発生しました。" + ex.ToString())
            ' Any failure is logged with the full exception text and shown to the user with only
            ' the message, and the form stays open. This includes a Nothing DataSet from
            ' GetKomonsakiValue, since ds.Tables then throws.
            UIUtil.ShowErrorMessage("顧問先BOX押下処理でエラーが発生しました。" + vbCrLf + vbCrLf + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
            Exit Sub

        Finally
            ' Runs after Exit Sub and after the Catch too, so the DataSet is disposed on every
            ' path through the handler.
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' ハードディスククリック時の処理を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHardDisk_Click( _
                                ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles btnHardDisk.Click

        Try

            ' Nothing is fetched here, unlike the client box button. Each mode decides which
            ' dialog, if any, to show.
            Select Case Me.LoadMode
                Case con_LoadModeOutput
                    ' Client users in a remote session get JalnorexSaveFileDialog; everyone else
                    ' gets the standard SaveFileDialog. Both receive the same six InLib settings
                    ' and handle the result the same way, so a change to one branch needs the same
                    ' change in the other.
                    If AccessController.Instance.isRemote AndAlso UserContext.User.IsKomonsakiUser Then
                        Dim dlgSaveFolder As JalnorexSaveFileDialog = New JalnorexSaveFileDialog()
                        With dlgSaveFolder
                            .Title = Me.InLibTitle
                            .DefaultExt = Me.InLibDefaultExt
                            .InitialDirectory = Me.InLibPath
                            .FileName = Me.InLibFileName
                            .Filter = Me.InLibFilter
                            .FilterIndex = Me.InLibFilterIndex

                        End With

                        'フォルダ選択ダイアログ表示
                        If dlgSaveFolder.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' On OK the chosen full path is returned and the form closes with OK.
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = dlgSaveFolder.FileName
                            Me.OutCorporateID = ""
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            CloseMe()
                        Else
                            ' On cancel ShijiInfo still becomes con_ShijiInfoHardDisk while the
                            ' path stays empty, and the form stays open. If the form is closed
                            ' later, FormClosing clears nothing, so callers have to check
                            ' OutLibFilePath as well as ShijiInfo.
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = ""
                            Me.OutCorporateID = ""
                        End If
                    Else
                        Dim dlgSaveFolder As SaveFileDialog = New SaveFileDialog()
                        With dlgSaveFolder
                            .Title = Me.InLibTitle
                            .DefaultExt = Me.InLibDefaultExt
                            .InitialDirectory = Me.InLibPath
                            .FileName = Me.InLibFileName
                            .Filter = Me.InLibFilter
                            .FilterIndex = Me.InLibFilterIndex
                        End With
                        If dlgSaveFolder.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = dlgSaveFolder.FileName
                            Me.OutCorporateID = ""
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            CloseMe()
                        Else
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = ""
                            Me.OutCorporateID = ""
                        End If
                    End If

                ' Display mode opens an existing file instead of saving one. Only Title,
                ' InitialDirectory and Filter are passed, so InLibFileName, InLibDefaultExt and
                ' InLibFilterIndex have no effect in this mode.
                Case con_LoadModeDisplay
                    If AccessController.Instance.isRemote AndAlso UserContext.User.IsKomonsakiUser Then
                        ' Same client-user remote test as the output branch, here choosing
                        ' JalnorexOpenFileDialog over the standard dialog.
                        Dim dlgOpenFolder = New JalnorexOpenFileDialog()

                        With dlgOpenFolder
                            .Title = Me.InLibTitle
                            .InitialDirectory = Me.InLibPath
                            .Filter = Me.InLibFilter
                        End With

                        'フォルダ選択ダイアログ表示
                        If dlgOpenFolder.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' After OK the file is opened with Process.Start, which uses the
                            ' shell's program for its extension. The form stays open because
                            ' neither DialogResult nor CloseMe is used here, so the user can open
                            ' more files or leave with the end button.
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = dlgOpenFolder.FileName
                            Me.OutCorporateID = ""
                            'ファイルを開く
                            Process.Start(dlgOpenFolder.FileName)
                        Else
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = ""
                            Me.OutCorporateID = ""
                        End If
                    Else
                        ' Same flow as the remote branch above, using the standard OpenFileDialog.
                        Dim dlgOpenFolder As New OpenFileDialog()
                        With dlgOpenFolder
                            .Title = Me.InLibTitle
                            .InitialDirectory = Me.InLibPath
                            .Filter = Me.InLibFilter
                        End With

                        'フォルダ選択ダイアログ表示
                        If dlgOpenFolder.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            ' As in the remote branch, the path is recorded and the file opened
                            ' while the form stays open.
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = dlgOpenFolder.FileName
                            Me.OutCorporateID = ""
                            'ファイルを開く
                            Process.Start(dlgOpenFolder.FileName)
                        Else
                            Me.ShijiInfo = con_ShijiInfoHardDisk
                            Me.OutLibFilePath = ""
                            Me.OutCorporateID = ""
                        End If
                    End If
                ' Minimum output mode shows no dialog. It closes at once with ShijiInfo set to
                ' con_ShijiInfoHardDisk and an empty path, so the caller receives only the choice
                ' of hard disk.
                Case con_LoadModeMinimumOutput
                    Me.ShijiInfo = con_ShijiInfoHardDisk
                    Me.OutLibFilePath = ""
                    Me.OutCorporateID = ""
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    CloseMe()


            End Select

        Catch ex As Exception
            'エラーメッセージを表示します。
            Logger.Instance.WriteLine(LogLevel.Error, "ハードディスク押下処理でエラーが発生しました。" + ex.ToString())
            ' Errors from the dialogs or from Process.Start are logged and shown, and the form
            ' stays open; Process.Start throws, for example, for a file type with no associated
            ' program.
            UIUtil.ShowErrorMessage("ハードディスク押下処理でエラーが発生しました。" + vbCrLf + vbCrLf + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
            Exit Sub

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' ヘルプボタンクリック時の処理を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub llbHelp_LinkClicked( _
                                ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbHelp.LinkClicked

        ' CloudUtil is created up front but used only when AccessController reports a cloud
        ' environment.
        Dim cu As New CloudUtil
        Try
            Dim helpfile As String = PathInfo.GetHelpChmPath(False) + "Cmm.chm"
            ' AndAlso binds tighter than OrElse, so this reads as (not cloud and local file
            ' missing) or (cloud and cloud file missing). Each environment checks for the help
            ' file only in its own store.
            If Not AccessController.Instance.isCloud AndAlso Not File.Exists(helpfile) _
                OrElse AccessController.Instance.isCloud AndAlso Not cu.CloudFileExists(helpfile) Then
                UIUtil.ShowErrorMessage("ヘルプファイルが存在しないため、処理を中断しました。", MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                ' Exit Try skips ShowHelp and leaves through the empty Finally, without logging
                ' anything.
                Exit Try
            End If
            ' Opens the Cmm.chm help file at the topic page for this screen.
            HelpController.Instance.ShowHelp(Me, helpfile, "Cmm_KomonsakiLibSetsumei.htm")
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, "ヘルプの呼び出し処理でエラーが発生しました。" + ex.ToString())
            UIUtil.ShowErrorMessage("ヘルプの呼び出し処理でエラーが発生しました。" + vbCrLf + vbCrLf + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 終了ボタンクリック時の処理を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnEnd_Click( _
                            ByVal sender As Object, _
                            ByVal e As System.EventArgs) Handles btnEnd.Click
        ' The end button sets neither ShijiInfo nor DialogResult here. Unless a choice was already
        ' recorded, FormClosing then clears both outputs.
        Me.CloseMe()
    End Sub

    ''' <summary>
    ''' フォームクロージング時の処理を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmFwkLibSelect_FormClosing( _
                                            ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'ボタンが押下されていない(Xボタン押下の場合)場合、パスを初期化する
        If Me.ShijiInfo = frmFwkLibSelect.con_ShijiInfoClose Then
            ' Applies to the X button and to any other close that raises FormClosing. The
            ' ShijiInfo test is what keeps the outputs of a finished choice: after the client box
            ' choice in output mode ShijiInfo is "1", so OutCorporateID survives the close.
            Me.OutLibFilePath = ""
            '出力情報を初期化します。
            Me.OutCorporateID = ""
        End If

    End Sub

End Class
