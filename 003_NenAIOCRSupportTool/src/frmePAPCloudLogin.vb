' Runs a cloud login: it prefills the user ID from the registry, requires both ID and password,
' then checks server maintenance, authenticates, picks a group and fetches database settings. Each
' value gathered along the way is written into the shared cloudInfo property, so it can be read
' after the dialog closes. ePAPCloudLogin shows its own error messages and returns 1 or 0 instead
' of throwing. btnLogin_Click sets a DialogResult and closes the form only when it gets 1. Every
' failure after a successful authentication logs the user out again.
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.Pap05.Framework.UI
Imports Microsoft.Win32

''' <summary>
''' cloudInfo is Shared, so its values outlive each form instance; a failed attempt still leaves the
''' typed ID and password in it, and may leave the auth key and group as well.
''' </summary>
Public Class frmePAPCloudLogin

    ''' <summary>
    ''' e-PapユーザID
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property cloudInfo As New strcCloudInfo

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub frmePAPCloudLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A registry read that throws, for example a UserID value that is not a string and makes
        ' DirectCast fail, is only reported; the form still opens with an empty ID box.
        Try
            '前回起動時のIDを初期表示
            txtUserID.Text = GetePAPCludUserID()

        Catch ex As Exception
            '例外エラー
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' ログインボタンクリック
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try
            'IDとパスワード両方入っていない場合、処理終了
            If txtUserID.Text.Trim.Length <= 0 OrElse txtPassWord.Text.Trim.Length <= 0 Then
                MessageBox.Show("ユーザIDとパスワードをともに入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The untrimmed text is stored; Trim serves only the blank check above, so "   " gives
            ' length 0 and is rejected.
            cloudInfo.userID = txtUserID.Text
            cloudInfo.passWord = txtPassWord.Text
            'ログイン処理
            If ePAPCloudLogin() = 0 Then
                'ログイン失敗の場合、終了
                Exit Sub
            End If
            ' This point is reached only after ePAPCloudLogin returns 1; when CheckKomonsakiUserID
            ' is True the form closes with Cancel, although cloudInfo already holds the session
            ' values.
            If (CheckKomonsakiUserID(txtUserID.Text)) Then
                DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            Else
                'ログイン成功の場合、次画面に遷移
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            '例外エラー
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' キャンセルボタンクリック
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            '前画面に戻る
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            '例外エラー
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' e-Papユーザ情報IDを取得
    ''' </summary>
    ''' <returns>e-Papユーザ情報ID</returns>
    ''' <remarks></remarks>
    Private Function GetePAPCludUserID() As String
        ' The cloud flag in cloudInfo is passed when opening the current-user key; a missing key
        ' or an empty UserID gives "", and Finally closes the key on every return path.
        Dim key As RegistryKey = ScanSnapCommonUtil.GetRegistryKeyCurrentUser(cloudInfo.isCloud, Nothing, "\LoginInfo")
        Try
            If key Is Nothing Then
                Return ""
            End If
            Dim value As String = DirectCast(key.GetValue("UserID"), String)
            If value Is Nothing OrElse value.Equals(String.Empty) Then
                Return ""
            End If
            Return value
        Finally
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' e-Pap05クラウドサーバーログイン処理
    ''' </summary>
    ''' <returns>ログイン結果</returns>
    ''' <remarks></remarks>
    Private Function ePAPCloudLogin() As Integer

        ' _result is declared outside the Try so that the Catch can tell whether Login had already
        ' succeeded and a logout is owed.
        Dim _cloudUril As New CloudUtil
        Dim _result As New LoginModel

        Try
            ' Both force flags are set before any server call and are not reset anywhere in this
            ' method.
            RegUtil.ForceCloud = True
            CloudUtil.ForceCloud = True
            'スキャン中連続取込み処理をサーバーメンテナンスを確認します。
            If Not ePAPCloudMaintenance() Then
                Return 0
            End If
            'eーPAPクラウドログイン処理
            _result = _cloudUril.Login(cloudInfo.userID, cloudInfo.passWord)
            'ログイン成功の場合
            If _result.ReturnCode.Equals("00") Then
                ' A single group is taken as is, even if its GroupID differs; with several groups
                ' the first whose GroupID equals _result.GroupID wins. For example, groups 10, 20
                ' and 30 with GroupID 20 select the second, and an empty list leaves macthGroup
                ' Nothing.
                Dim macthGroup As GroupModel = Nothing
                If _result.Groups.Count = 1 Then
                    macthGroup = _result.Groups.Item(0)
                Else

                    For Each group As GroupModel In _result.Groups
                        If group.GroupID = _result.GroupID Then
                            macthGroup = group
                            Exit For
                        End If
                    Next
                End If

                ' The user is authenticated but has no usable group, so the session is ended
                ' before returning 0.
                If macthGroup Is Nothing Then
                    MessageBox.Show("このユーザIDでは取込処理をおこなうことができません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _cloudUril.Logout(cloudInfo.userID)
                    Return 0
                End If

                'eーPAPユーザ情報を保存
                cloudInfo.authKey = _result.AuthKey
                cloudInfo.groupID = macthGroup.GroupID
                cloudInfo.groupKbn = macthGroup.GroupKbn
                cloudInfo.groupName = macthGroup.GroupName
            Else
                '各処理が異常終了した場合メッセージを表示して終了
                MessageBox.Show(_result.ReturnMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return 0
            End If

            'DB設定ファイルを取得する
            Dim _cloudUtil As New CloudUtil()
            ' This second step uses the auth key and group ID saved just above, so group selection
            ' must finish first.
            Dim _resultDBInfo As LoginGroupModel = _cloudUtil.LoginGroup(cloudInfo.authKey, cloudInfo.groupID)               '取得したDBユーザー情報でログインする

            If _resultDBInfo.ReturnCode.Equals("00") Then
                cloudInfo.dbServer = _resultDBInfo.DbServer
                cloudInfo.pap05DBName = _resultDBInfo.Pap05dbName
                cloudInfo.pap05LogDBName = _resultDBInfo.Pap05logdbName
                cloudInfo.nMDBName = _resultDBInfo.NMDBName
                cloudInfo.nMLogDBName = _resultDBInfo.NMLogDBName
                cloudInfo.shareDBName = _resultDBInfo.ShareDBName
                cloudInfo.dbUserID = _resultDBInfo.DbUserID
                cloudInfo.dbPassWord = _resultDBInfo.DbPassword
                Dim logic As New Jalnorex.Pap05.Framework.BusinessLogic.FwkLoginLogic()
                ' The framework's cloud configuration is set from the same cloudInfo values, so
                ' the two stay in step.
                logic.SetCloudServerConfiguration(New Jalnorex.Pap05.Framework.Data.UserContextData, cloudInfo.dbServer, cloudInfo.pap05DBName, cloudInfo.pap05LogDBName, cloudInfo.nMDBName, cloudInfo.nMLogDBName, cloudInfo.shareDBName, cloudInfo.dbUserID, cloudInfo.dbPassWord, 0)
            Else
                MessageBox.Show(_resultDBInfo.ReturnMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                _cloudUril.Logout(cloudInfo.userID)
                Return 0
            End If

            Return 1

        Catch ex As Exception
            ' Every exception, whether from the maintenance check, the login or the database
            ' setup, ends in this one message; logout runs only if Login had returned "00".
            MessageBox.Show("e-PAPクラウドのサーバが現在利用できません。申し訳ありませんが、しばらく待ってから再度、e-PAPクラウドを起動してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If _result.ReturnCode.Equals("00") Then
                _cloudUril.Logout(cloudInfo.userID)
            End If
            '遅延エラー対応
            Return 0
        End Try

    End Function

    ''' <summary>
    '''       メンテナンスの処理を行われる場合、電子文書の表示は制限されます。
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ePAPCloudMaintenance() As Boolean
        '電子文書・発行済取込み明細へのアクセスを禁止する
        Dim _cloudUtil As New CloudUtil
        ' Login continues (True) when no maintenance is reported or when the maintenance dialog
        ' closes with OK; any other close, or a failed request, gives False.
        Dim _result As MaintenanceModel = _cloudUtil.GetMaintenanceInfo()

        If _result.ReturnCode.Equals("00") Then
            Select Case _result.Status
                Case MaintenanceModel.MaintenanceStatus.RealTimeMaintenance, MaintenanceModel.MaintenanceStatus.ForecastMaintenance
                    Dim frmMaintenance As New frmFwkMaintenance
                    frmMaintenance.MaintenanceInfo = _result
                    frmMaintenance.UseForceClose = False
                    frmMaintenance.Caller = frmFwkMaintenance.CallerType.ScanSnapCloudCooperation
                    Try
                        If frmMaintenance.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Return True
                        Else
                            Return False
                        End If
                    Finally
                        ' Finally disposes the dialog whichever branch returns.
                        frmMaintenance.Dispose()
                    End Try

                Case Else
                    Return True
            End Select
        Else
            '各処理が異常終了した場合メッセージを表示して終了
            MessageBox.Show(_result.ReturnMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

    End Function

End Class
