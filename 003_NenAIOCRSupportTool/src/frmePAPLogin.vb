' Handles login in non-cloud mode: it prefills the last user ID from the local-machine registry
' and accepts the ID only if it appears in the user table returned by SelectUserInfo. No password
' is asked for, so the checks are just a non-blank ID and that table lookup. The form closes with
' OK or Cancel, and CheckKomonsakiUserID decides the result in the same way as in the cloud form.
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.UI
Imports Microsoft.Win32

Public Class frmePAPLogin

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub frmePAPLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
            'ユーザが入っていない場合、処理終了
            If txtUserID.Text.Trim.Length <= 0 Then
                MessageBox.Show("ユーザIDを入力してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The shared cloud flag is cleared before the data access, so any code that reads it
            ' from here on sees False.
            ScanSnapCommonUtil.strcCloudInfo.isCloud = False
            Dim dtUser As DataSet = New ScanSnapDataLogic().SelectUserInfo(Nothing, "Jalnorex00")
            ' OrElse stops at the first failing test, so Tables(0) is read only when a DataSet
            ' came back. Doubling each single quote keeps an ID such as ab'c inside the filter's
            ' quoted literal.
            If dtUser Is Nothing OrElse dtUser.Tables(0).Rows.Count <= 0 OrElse dtUser.Tables(0).Select("UserID = '" & txtUserID.Text.Replace("'", "''") & "'").Count <= 0 Then
                MessageBox.Show("指定したユーザIDは登録されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' A registered ID for which CheckKomonsakiUserID returns True closes the form with
            ' Cancel instead of OK.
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
    ''' e-Papユーザ情報のユーザーIDを取得
    ''' </summary>
    ''' <returns>e-Papユーザ情報ID</returns>
    ''' <remarks></remarks>
    Private Function GetePAPCludUserID() As String
        ' This form reads the local-machine key with a fixed False flag; a missing key or an empty
        ' UserID gives "", and Finally closes the key on every path.
        Dim key As RegistryKey = ScanSnapCommonUtil.GetRegistryKeyLocalMachine(False, Nothing, "\LoginInfo")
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

End Class
