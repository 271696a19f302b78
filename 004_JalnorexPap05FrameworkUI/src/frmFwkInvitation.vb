' Starts a remote-assistance invitation for the logged-on user. On load, the password box is
' filled with the Windows logon name. OK rejects passwords shorter than six characters, then looks
' up the user's name through FwkUserInfoLogicGW. It reads the install folder from the registry and
' launches an executable under it, passing user ID, user name and password as escaped arguments,
' and then closes. Cancel only closes the form. The help link opens a help file found under the
' same install folder. Both paths are built by plain concatenation, so the registry value needs a
' trailing separator.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.UI.BaseCommonService
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

<ClassVersionAttribute("3.40.4")> _
Public Class frmFwkInvitation
    Inherits FormBase

    '''-----コンストラクタ-----------------------------------------------------------
    '''<summary>
    '''コンストラクタ
    '''</summary>
    '''-----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' --- フォーム → ロード処理 ---------------------------------------------'
    ''' <summary>
    ''' ログオンユーザー名をパスワードの初期値として設定します。
    ''' </summary>
    '''  
    ''' <param name="sender">     起動元オブジェクト </param>
    ''' <param name="e">          イベント内容       </param>
    '''
    ''' --- 
    ''' <History>
    ''' 2011/09/22 1.リモートアシスタンス起動処理追加
    ''' </History>
    ''' --- 
    Private Sub frmFwkInvitation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim UserName As String

        UserName = System.Windows.Forms.SystemInformation.UserName
        ' The default password is only accepted by the OK check when the logon name has six or
        ' more characters. A five-letter name is rejected until the user types more.
        txtPassWord.Text = UserName
    End Sub

    ''' --- ボタンキャンセル→ クリック 処理 -----------------------------------'
    ''' <summary>
    ''' キャンセルボタンのClickイベントを処理します。
    ''' （画面を閉じる）
    ''' </summary>
    '''
    ''' <param name="sender">     起動元オブジェクト </param>
    ''' <param name="e">          イベント内容       </param>
    '''
    ''' --- 
    ''' <History>
    ''' 2011/09/22 1.新規作成
    ''' </History>
    ''' --- 
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' --- ボタンOK→ クリック 処理 -----------------------------------'
    ''' <summary>
    ''' OKボタンのClickイベントを処理します。
    ''' （リモートアシスタンス実行）
    ''' </summary>
    '''
    ''' <param name="sender">     起動元オブジェクト </param>
    ''' <param name="e">          イベント内容       </param>
    '''
    ''' --- 
    ''' <History>
    ''' 2011/09/22 1.新規作成
    ''' </History>
    ''' --- 
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Example: a five-character entry shows the message keyed Fwk_Err_InvitationPassWord, puts
        ' focus back in the box and returns. Nothing is launched and the form stays open.
        If txtPassWord.Text.Length < 6 Then
            '1.新規作成、パスワード6文字以上メッセージ表示
            UIUtil.ShowMessage(UserContext, _
                               "Fwk_Err_InvitationPassWord", _
                               "", _
                               "", _
                               "", _
                               "", _
                               "", _
                               "")
            txtPassWord.Focus()
            Return
        End If

        Dim Fwk00008GW As New FwkUserInfoLogicGW

        Try
            Dim strpassword As String
            Dim struserID As String
            Dim strusername As String

            strpassword = txtPassWord.Text
            struserID = UserContext.User.UserID
            ' The lookup is inside the Try block. An exception here, from the registry read or
            ' from Process.Start ends in the error dialog, and the form stays open.
            strusername = Fwk00008GW.GetUserInfo(UserContext, UserContext.User.UserID).UserName.ToString

            Dim strInstallPosthon As String

            ' This is the same setting (InstallPosition in InstallInfo) that lblHelp_LinkClicked
            ' reads for the help file.
            strInstallPosthon = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString( _
                                     "InstallPosition", "InstallInfo")

            'リモートアシスタンスファイル例 C:\ePAP\System\startInvitation.exe パスワード
            Dim strfileName As String
            strfileName = strInstallPosthon & "ePAP\System\startInvitation.exe"
            ' The arguments are the fixed word saveAsfile, then user ID, user name and password,
            ' in that order. Each value passes through UIUtil.EscapeArg before being joined with
            ' single spaces.
            System.Diagnostics.Process.Start _
                            (strfileName, "saveAsfile " & UIUtil.EscapeArg(struserID) & " " & UIUtil.EscapeArg(strusername) & " " & UIUtil.EscapeArg(strpassword))
            ' This close is reached only when Process.Start returns without an exception.
            ' Process.Start does not wait for the launched program to finish.
            Me.Close()
        Catch ex As Exception
            ' The error is shown with an OK button and a Hand icon. The form is not closed, so the
            ' user can correct the input and retry.
            UIUtil.ShowErrorMessage("リモートアシスタンス起動中にエラーが発生しました。", ex, _
                                    System.Windows.Forms.MessageBoxButtons.OK, _
                                    System.Windows.Forms.MessageBoxIcon.Hand, _
                                    False)
        End Try

    End Sub

    ''' --- リンクラベルのクリックイベント処理 -----------------------------------------'
    '''<summary>
    ''' リンクラベルのイベント処理です。
    '''</summary>
    '''
    ''' <param name="sender"> イベントが発生した際のオブジェクト </param>
    ''' <param name="e">      イベント情報（.LinkChild：リンクコレクションのインデックス（添字）） </param>
    '''
    '''--- 履歴 ------------------------------------------------------------------------
    ''' <History>
    ''' 2011/09/22 1.新規作成（リモートアシスタンスヘルプ処理）
    ''' </History>
    ''' ---------------------------------------------------------------------------------
    Private Sub lblHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelp.LinkClicked
        Dim fileName As String
        Dim strInstallPosthon As String

        strInstallPosthon = RegUtil.GetSettingString( _
                                     "InstallPosition", "InstallInfo")

        'リモートアシスタンスヘルプファイル例 C:\ePAP\Help\CmmRemote.chm
        fileName = strInstallPosthon & "ePAP\Help\CmmRemote.chm"

        ' lblHelp is passed as the parent control for the help window. The file path is not
        ' checked before it is opened.
        Help.ShowHelp(lblHelp, fileName)
    End Sub

End Class
