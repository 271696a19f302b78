Imports Infragistics.Win.Misc
Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' Asks for a sub-system password and sets the form's DialogResult to OK only when the typed text
''' matches the stored password. Load fills in the heading and, for users who are not Komonsaki
''' users, the name of the last person who set the password; both reads use the same gateway as the
''' OK check. The field ReDlg starts as Cancel, is changed by the buttons, and is copied to
''' DialogResult when the form closes. While the form is open it is registered as an
''' application-wide message filter, which sends Tab and Enter on its four controls into its own
''' KeyDown handler to give a fixed focus cycle.
''' </summary>
<ClassVersionAttribute("11.0.0")> _
Public Class frmFwkSubSystemPassword
    Implements IMessageFilter

#Region "メンバ定義"
    'アクセスコントローラGW変数 
    Dim InstAcessCtrlGW As New ServiceGateway.FwkAccessControllerLogicGW
    '終了時DialogResult
    Dim ReDlg As DialogResult = DialogResult.Cancel
#End Region

    ''' <summary>
    ''' Form Load
    ''' </summary>
    Private Sub frmFwkSubSystemPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The filter is registered for the whole application, so HaveControl is what limits it
            ' to this form; Closing removes it again.
            Application.AddMessageFilter(Me)

            'パスワード
            txtPassword.Text = ""
            chkPassword.Checked = False

            '前回パスワード設定者の表示
            Me.gpbPasswordLastUser.Visible = True
            Me.lblUserID.Text = ""
            Me.lblUserName.Text = ""

            'パスワード設定者情報を取得
            Dim fwkUserDs As DataSet
            Dim MidashiMei As String
            '見出し
            MidashiMei = "システムを利用するためのパスワードを入力してください。"
            ' UserContext.SubSystemID only picks the heading prefix. Any ID other than "Nky" or
            ' "Nen" gets the plain sentence with no prefix.
            Select Case UserContext.SubSystemID
                Case "Nky"
                    lblMidashi.Text = "給与計算" + MidashiMei
                Case "Nen"
                    lblMidashi.Text = "年末調整" + MidashiMei
                Case Else
                    lblMidashi.Text = MidashiMei
            End Select

            '顧問先ユーザの場合、「前回パスワード設定者」は表示しない。
            If AccessController.Instance.IsKomonsakiUser(UserContext, UserContext.User.UserID) Then
                ' Komonsaki users skip the gateway call, so the labels stay empty and the group is
                ' hidden.
                Me.gpbPasswordLastUser.Visible = False

            Else

                'パスワードとユーザIDを取得
                fwkUserDs = Me.InstAcessCtrlGW.GetSubSystemPassword(UserContext, UserContext.Komonsaki.KomonsakiID, UserContext.SubSystemID)
                ' Only the first row is read. If the result is Nothing or has no rows, both labels
                ' stay empty but the group stays visible.
                If Not fwkUserDs Is Nothing Then
                    If fwkUserDs.Tables(0).Rows.Count > 0 Then
                        Me.lblUserID.Text = NullReplace.NStr(fwkUserDs.Tables(0).Rows(0).Item("UserID"))
                        Me.lblUserName.Text = NullReplace.NStr(fwkUserDs.Tables(0).Rows(0).Item("UserName"))
                    End If
                End If
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            Logger.Instance.WriteLine(LogLevel.ERROR_LEVEL, ex.ToString)
            UIUtil.ShowErrorMessage("起動中にシステムエラーが発生しました。" + vbCrLf + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            CloseMe()
        End Try
    End Sub

    ''' <summary>
    ''' Form Closed
    ''' </summary>
    Private Sub frmFwkSubSystemPassword_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.DialogResult = ReDlg
    End Sub
    Private Sub frmFwkSubSystemPassword_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Application.RemoveMessageFilter(Me)
    End Sub

    ''' <summary>
    ''' パスワード内容表示の切替
    ''' </summary>
    Private Sub chkPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPassword.CheckedChanged
        If chkPassword.Checked Then
            txtPassword.PasswordChar = ""
        Else
            txtPassword.PasswordChar = "*"
        End If
    End Sub
    ''' <summary>
    ''' OKボタンをクリックしたとき
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Starts empty and stays empty when no row comes back, so in that case the comparison uses
        ' the empty value.
        Dim DBPassword As String = ""
        Try
            'パスワードチェック
            Dim fwkUserDs As DataSet = Me.InstAcessCtrlGW.GetSubSystemPassword(UserContext, UserContext.Komonsaki.KomonsakiID, UserContext.SubSystemID)
            If Not fwkUserDs Is Nothing Then
                If fwkUserDs.Tables(0).Rows.Count > 0 Then
                    DBPassword = NullReplace.NStr(fwkUserDs.Tables(0).Rows(0).Item("Password"))
                End If
            End If
            ' String.Equals is an ordinal comparison that is case-sensitive, so "Abc" and "abc" do
            ' not match.
            If DBPassword.Equals(txtPassword.Text) Then
                'パスワードチェックOK
                ReDlg = System.Windows.Forms.DialogResult.OK
                ' ReDlg must be set before Close, because the Closed handler copies it into
                ' DialogResult.
                Me.Close()
            Else
                'パスワードが異なる
                UIUtil.ShowMessage(UserContext, "Fwk_Err_PwdInput001", "", "", "", "", "", "")
                ' After a mismatch the form stays open and the user can try again.
                txtPassword.SetError()
                txtPassword.Focus()
            End If
        Catch ex As Exception
            '例外が発生した時の処理
            Logger.Instance.WriteLine(LogLevel.ERROR_LEVEL, ex.ToString)
            UIUtil.ShowErrorMessage("OKボタンの処理中にシステムエラーが発生しました。" + vbCrLf + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            ' ReDlg is not changed here, so a failure closes the form with Cancel.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタンをクリックしたとき
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '画面を閉じる
        ReDlg = System.Windows.Forms.DialogResult.Cancel
        ' Setting Cancel again covers the case where an earlier path left ReDlg set to something
        ' else.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs before Windows dispatches each message. If it returns True, the message is not
    ''' delivered to its control. If no Return runs, the function returns False, and every other
    ''' message passes through unchanged.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        Select Case m.Msg
            Case &H100 'WM_KEYDOWN
                Dim enmKeyDown As New Keys
                ' For key messages WParam holds the virtual-key code, so it maps straight onto
                ' Keys without modifiers.
                enmKeyDown = CType(m.WParam.ToInt32, Keys)
                'どのコントロールが押されたか確認する
                If ((enmKeyDown = Keys.Tab) Or (enmKeyDown = Keys.Enter)) _
                                    And HaveControl(m.HWnd) Then
                    ' The current Control.ModifierKeys are added here so that e.Shift and
                    ' e.Control are set in the KeyDown handler. For example, Shift+Tab arrives as
                    ' Keys.Tab Or Keys.Shift.
                    Me.OnKeyDown(New KeyEventArgs(enmKeyDown Or Control.ModifierKeys))
                    Return True '他のコントロールへメッセージが行かないようにする。
                End If
            Case &H101 'WM_KEYUP
                Dim enmKeyDown As New Keys
                enmKeyDown = CType(m.WParam.ToInt32, Keys)
                'どのコントロールが押されたか確認する
                If ((enmKeyDown = Keys.Tab) Or (enmKeyDown = Keys.Enter)) _
                                    And HaveControl(m.HWnd) Then
                    ' KeyUp is swallowed the same way so the control never sees half of a
                    ' keystroke. The form has no KeyUp handler here, so nothing else happens.
                    Me.OnKeyUp(New KeyEventArgs(enmKeyDown Or Control.ModifierKeys))
                    Return True '他のコントロールへメッセージが行かないようにする。
                End If
        End Select
    End Function

    ''' <summary>
    ''' コントロールが存在するか？
    ''' </summary>
    Private Function HaveControl(ByVal Arghandle As IntPtr) As Boolean
        ' The check compares window handles, so it matches only when the message's HWnd is one of
        ' these four controls, and not a child window inside one of them.
        If Arghandle.Equals(txtPassword.Handle) Or Arghandle.Equals(chkPassword.Handle) _
            Or Arghandle.Equals(btnOK.Handle) Or Arghandle.Equals(btnCancel.Handle) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Key Down
    ''' </summary>
    Private Sub frmFwkSubSystemPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            'Tab,Enter 順方向移動
            If ((e.KeyCode = Keys.Tab) Or (e.KeyCode = Keys.Enter)) AndAlso Not e.Control Then
                'Shiftキー未入力時
                If Not e.Shift Then
                    ' Forward cycle on Tab: txtPassword → chkPassword → btnOK → btnCancel →
                    ' txtPassword. Enter follows the same path, except that it moves from
                    ' txtPassword straight to btnOK and clicks the buttons.
                    Select Case Me.ActiveControl.Name

                        Case txtPassword.Name
                            If e.KeyCode = Keys.Enter Then              'Enter：OKボタンへ移動
                                ' Enter in the password box moves focus only; the user presses
                                ' Enter again on btnOK to submit.
                                btnOK.Focus()
                            ElseIf e.KeyCode = Keys.Tab Then
                                chkPassword.Focus()
                            End If

                        Case chkPassword.Name
                            btnOK.Focus()

                        Case btnOK.Name
                            If e.KeyCode = Keys.Tab Then                'Tab
                                btnCancel.Focus()
                            ElseIf e.KeyCode = Keys.Enter Then          'Enter：OK実行
                                ' PerformClick runs btnOK_Click, which either closes the form or
                                ' keeps focus on txtPassword.
                                btnOK.PerformClick()
                            End If

                        Case btnCancel.Name
                            If e.KeyCode = Keys.Tab Then
                                txtPassword.Focus()
                            ElseIf e.KeyCode = Keys.Enter Then          'Enter：Cancel実行
                                btnCancel.PerformClick()
                            End If

                    End Select
                End If

                'Shift + Tab, EnterKey 逆方向移動
                If e.Shift Then
                    ' Reverse cycle on Shift+Tab: txtPassword → btnCancel → btnOK → chkPassword →
                    ' txtPassword. For example, Shift+Tab on btnOK goes to chkPassword, but
                    ' Shift+Enter there goes back to txtPassword.
                    Select Case Me.ActiveControl.Name

                        Case txtPassword.Name
                            If e.KeyCode = Keys.Enter Then              'Enter：Cancelボタンへ移動
                                btnCancel.Focus()
                            ElseIf e.KeyCode = Keys.Tab Then
                                btnCancel.Focus()
                            End If

                        ' Both keys act the same here, because Shift+Enter and Shift+Tab both go
                        ' back to the password box.
                        Case chkPassword.Name
                            txtPassword.Focus()

                        Case btnOK.Name
                            If e.KeyCode = Keys.Enter Then
                                txtPassword.Focus()
                            ElseIf e.KeyCode = Keys.Tab Then
                                chkPassword.Focus()
                            End If

                        ' Shift with either key moves focus from btnCancel to btnOK and never
                        ' clicks a button.
                        Case btnCancel.Name
                            If e.KeyCode = Keys.Enter Then
                                btnOK.Focus()
                            ElseIf e.KeyCode = Keys.Tab Then
                                btnOK.Focus()
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.ERROR_LEVEL, ex.ToString)
            ' Errors are shown but the form is not closed, unlike in the Load and OK handlers.
            UIUtil.ShowErrorMessage(ex.Message.ToString, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

End Class
