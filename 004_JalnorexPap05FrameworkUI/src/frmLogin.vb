Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.EpapCloud.EpapWebapi.Model

''' <summary>
''' e-PAPのログイン画面。Pap05Main から渡された UserContext にログインしたユーザの情報を書き込み、OK で閉じます。
''' クラウド版ではクラウドで認証し、選んだグループのデータベースに接続してからログインします。
''' </summary>
<ClassVersionAttribute("13.0.0")> _
Public Class frmLogin

    ''' <summary>ログインするユーザの情報 (呼び出し元のオブジェクトにそのまま書き込みます)</summary>
    Public Property UserContext As UserContextData
    ''' <summary>コンピュータ名</summary>
    Public Property TerminalName As String
    ''' <summary>端末ID</summary>
    Public Property TerminalGuid As String
    ''' <summary>スタンドアロン運用での変更期限 (yyyy/MM/dd、期限がなければ空)</summary>
    Public Property OperationChangeEnd As String
    ''' <summary>ログインユーザの応答がこの秒数ないとき、そのログインを無効とみなします。</summary>
    Public Property TimeOut As Integer

    ''' <summary>
    ''' The title changes only for the cloud edition, and the stand-alone deadline label appears
    ''' only when OperationChangeEnd is non-empty.
    ''' </summary>
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If AccessController.Instance.isCloud() Then
            Me.Text = "e-PAPクラウド ログイン"
        End If
        If Not String.IsNullOrEmpty(OperationChangeEnd) Then
            lblOperationChange.Text = "スタンドアロン運用での変更期限は " & OperationChangeEnd & " です。"
            lblOperationChange.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The order is: check the ID, write the credentials into UserContext, run the cloud login if
    ''' this is the cloud edition, then run the framework login, and close with OK only when Code is
    ''' 1.
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        ' Only the user ID is required; an empty password passes on to authentication.
        If txtUserID.Text.Trim() = "" Then
            UIUtil.ShowErrorMessage("ユーザIDを入力してください。")
            txtUserID.Focus()
            Return
        End If
        ' The ID and password are written into the caller's UserContext before authenticating, so
        ' a failed attempt leaves them there.
        UserContext.User.UserID = txtUserID.Text.Trim()
        UserContext.User.Password = txtPassword.Text
        Try
            ' In the cloud edition, CloudLogin must succeed first because it sets the group
            ' database configuration, and it clears the password that Login then receives.
            If AccessController.Instance.isCloud() AndAlso Not CloudLogin() Then
                Return
            End If
            ' The LocalType registry integer is cast to FwkConst.LocalType without a range check.
            Dim result As LoginResultData = New FwkLoginLogicGW().Login(UserContext, TerminalGuid, TerminalName, TimeOut,
                                                                      CType(RegUtil.GetSettingInteger("LocalType", "SystemInfo"), FwkConst.LocalType), 0)
            ' Code 1 is the only success; any other code in the cloud edition also ends the cloud
            ' session that CloudLogin opened.
            If result.Code <> 1 Then
                If AccessController.Instance.isCloud() Then
                    Call New CloudUtil().Logout(UserContext.User.UserID)
                End If
                UIUtil.ShowErrorMessage(result.Message)
                txtPassword.Focus()
                Return
            End If
            ' This reads row 0 of table "User", so the success result must contain at least one
            ' row there.
            With result.UserInfo.Tables("User").Rows(0)
                UserContext.User.IsAdminiPermission = NullReplace.NBool(.Item("AdminiPermission"))
                UserContext.User.IsKomonsakiUser = NullReplace.NBool(.Item("KomonsakiUserKbn"))
            End With
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            UIUtil.ShowErrorMessage("ログイン時にエラーが発生しました。" & ControlChars.CrLf & ex.Message, ex, MessageBoxButtons.OK, MessageBoxIcon.Error, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' クラウドで認証し、ログインするグループを選んでそのデータベースに接続します。
    ''' そのユーザに e-PAP を使う権限があれば True です。
    ''' </summary>
    Private Function CloudLogin() As Boolean
        ' ReturnCode "00" is the only success for both cloud calls; on failure the service's own
        ' message is shown.
        Dim cloud As New CloudUtil
        Dim login As LoginModel = cloud.Login(UserContext.User.UserID, UserContext.User.Password)
        If login.ReturnCode <> "00" Then
            UIUtil.ShowErrorMessage(login.ReturnMessage)
            Return False
        End If
        Try
            Dim group As GroupModel = Nothing
            ' One group is taken without asking; several open a picker preset to login.GroupID;
            ' zero groups, or a cancelled picker, leave group as Nothing.
            If login.Groups.Count = 1 Then
                group = login.Groups(0)
            ElseIf login.Groups.Count > 1 Then
                Using groupSelect As New frmFwkLoginGroupSelect
                    groupSelect.LoginGroupList = login.Groups
                    groupSelect.DefaultGroupID = login.GroupID
                    If groupSelect.ShowDialog(Me) = DialogResult.OK Then
                        group = groupSelect.SelectedLoginGroup
                    End If
                End Using
            End If
            ' Every False return after a successful cloud Login calls Logout first, so no cloud
            ' session is left open.
            If group Is Nothing Then
                cloud.Logout(UserContext.User.UserID)
                Return False
            End If

            ' The group login needs the AuthKey from the first login, and it returns the
            ' connection data for that group's databases.
            Dim groupInfo As LoginGroupModel = cloud.LoginGroup(login.AuthKey, group.GroupID)
            If groupInfo.ReturnCode <> "00" Then
                cloud.Logout(UserContext.User.UserID)
                UIUtil.ShowErrorMessage(groupInfo.ReturnMessage)
                Return False
            End If
            ' GroupID keeps the group the cloud login returned, while LoginGroupID keeps the group
            ' actually chosen; these differ when the user picked a different group.
            UserContext.AuthKey = login.AuthKey
            UserContext.GroupID = login.GroupID
            UserContext.LoginGroupID = group.GroupID
            UserContext.User.GroupKbn = group.GroupKbn
            JalnorexStatusBar.LoginGroupName = group.GroupName

            Dim loginGW As New FwkLoginLogicGW
            ' The framework's database connection is switched to the chosen group's server before
            ' the permission check, which runs against it.
            loginGW.SetCloudServerConfiguration(UserContext, groupInfo.DbServer, groupInfo.Pap05dbName, groupInfo.Pap05logdbName,
                                                groupInfo.NMDBName, groupInfo.NMLogDBName, groupInfo.ShareDBName, groupInfo.DbUserID, groupInfo.DbPassword, 0)
            AccessController.Instance.SetCloudFreeLicence(groupInfo.License.SystemControls)

            If Not AccessController.Instance.HasPermissionCloud(UserContext, UserContext.User.UserID) Then
                cloud.Logout(UserContext.User.UserID)
                Using notPermission As New frmFwkUserNotPermission
                    notPermission.ShowDialog(Me)
                End Using
                Return False
            End If
            ' パスワードはクラウドが確かめました。グループのデータベースのクラウドユーザの行はパスワードを持ちません。
            UserContext.User.Password = String.Empty
            Return True
        Catch
            cloud.Logout(UserContext.User.UserID)
            Throw
        End Try
    End Function

End Class
