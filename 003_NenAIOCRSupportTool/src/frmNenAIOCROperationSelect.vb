' Lets the user pick ePAP or ePAP cloud as the product to work with, enabling each choice only
' when that product's InstallInfo registry value reads OK. On load, both installs are checked and
' one enabled option is preselected. The Next button stores the choice in selectKubun (0 for ePAP,
' 1 for cloud) and returns OK. The End button stores -1 and returns Cancel. The caller reads
' selectKubun after the dialog closes.
Imports Microsoft.Win32

Public Class frmNenAIOCROperationSelect

    '===============================================================================
    '   クラス変数
    '===============================================================================

    ''' <summary>画面遷移区分</summary>
    Public Property selectKubun As Integer

    ''' <summary>
    ''' 画面初期化処理
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    Private Sub frmNenAIOCROperationSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The registry check runs twice, once for the cloud product and once for ePAP; a missing
        ' key or any value other than OK disables that radio button.
        Try
            'ePAPクラウドがインストールされている場合に有効
            rdbePAPCloud.Enabled = CheckePAPePAPCloudInstall(True)
            'ePAPがインストールされている場合に有効
            rdbePAP.Enabled = CheckePAPePAPCloudInstall(False)

            'ePAPクラウド、ePAPともにインストールされていない場合(開発マシン用)
            If rdbePAPCloud.Enabled = False AndAlso rdbePAP.Enabled = False Then
                MessageBox.Show("ePAP、ePAPクラウドがともにインストールされていません。", "例外エラー",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Close does not end this handler, so the statements after this If still run.
                Me.Close()
            End If

            'ePAPがインストールされていない場合
            If rdbePAP.Enabled = False Then
                ' ePAP is preselected whenever it is installed; the cloud button is checked only
                ' when ePAP is disabled.
                rdbePAPCloud.Checked = True
            Else
                rdbePAP.Checked = True
            End If
        Catch ex As Exception
            'エラー時メッセージを表示する
            MessageBox.Show(ex.Message, "例外エラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 「次へ」ボタン押下
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Dim radioButtonName As String

            ' 選択したラジオボタンを取得
            radioButtonName = ScanSnapCommonUtil.GetRadioButtonSelectCtrl(gpbOperation).Name

            ' 選択したラジオボタン処理
            If radioButtonName = rdbePAP.Name Then
                ' If the selected name matches neither button, selectKubun keeps whatever value it
                ' already held.
                selectKubun = 0
            ElseIf radioButtonName = rdbePAPCloud.Name Then
                selectKubun = 1
            End If
            ' Setting DialogResult lets a ShowDialog caller tell Next (OK) apart from End
            ' (Cancel).
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            'エラー時メッセージを表示する
            MessageBox.Show(ex.Message, "例外エラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' 「終了」ボタン押下
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        Try
            ' -1 marks that no operation was chosen.
            selectKubun = -1
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            'エラー時メッセージを表示する
            MessageBox.Show(ex.Message, "例外エラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' ePAPクラウドインストールチェック関数
    ''' 「レジストリ「HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\ePAPCloud\InstallInfo」の
    '''   Install」の値が「OK」の場合にTrue、値が設定されていない場合はFalse返却
    ''' </summary>
    ''' <param name="isCloud">ePAPクラウド判定フラグ</param>
    ''' <returns>True/False</returns>
    Private Function CheckePAPePAPCloudInstall(isCloud As Boolean) As Boolean
        ' Starting from an empty string makes a missing key end in False.
        Dim value As String = ""

        '「レジストリ「HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\ePAP (またはePAPCloud)\InstallInfo」
        Dim regInstallInfoKey As RegistryKey = ScanSnapCommonUtil.GetRegistryKeyLocalMachine(isCloud, 0, "\InstallInfo")
        If regInstallInfoKey IsNot Nothing Then
            Using regInstallInfoKey
                ' Using disposes the key after the read; the "" default covers a key that exists
                ' but has no Install value.
                value = CStr(regInstallInfoKey.GetValue("Install", ""))
            End Using
        End If

        ' インストール情報がある場合
        If value.ToUpper.Trim.Equals("OK") Then
            ' The value is upper-cased and trimmed before comparing, so " ok " also counts as
            ' installed.
            Return True
        Else
            Return False
        End If
    End Function

End Class
