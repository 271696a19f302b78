' Runs the tool's startup sequence: an operation-select dialog chooses between a local login path
' and a cloud login path, and both paths end in the ScanSnap data storage dialog. The chosen path
' first sets the process-wide isCloud flag in ScanSnapCommonUtil.strcCloudInfo. On the cloud path,
' login details go from the cloud login form's shared cloudInfo to the storage dialog. Cancelling
' the selector or the login, or any other selection, returns without opening the storage dialog.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.BusinessLogic

Public Class Main

    <STAThread()>
    Public Shared Sub Main()
        Dim ret As DialogResult
        Dim selectDialog As New frmNenAIOCROperationSelect()
        ' This dialog's StartPosition is never set below, so it opens at the form's own default
        ' position.
        Dim ePAPLoginDialog As New frmePAPLogin()
        Dim ePAPCloudLoginDialog As New frmePAPCloudLogin()
        Dim scanSnapDataStorageDialog As New frmScanSnapDataStorage()

        'ログイン画面をスタートを画面中央へ設定
        '*** 変更(2017/11/13)：請求連携クラウド対応 ***
        selectDialog.StartPosition = FormStartPosition.CenterScreen
        ePAPCloudLoginDialog.StartPosition = FormStartPosition.CenterScreen
        scanSnapDataStorageDialog.StartPosition = FormStartPosition.CenterScreen
        '*** 変更（ここまで）***

        If selectDialog.ShowDialog() <> DialogResult.Cancel Then
            ' A selectKubun of 0 takes the local login path and 1 takes the cloud path. Any other
            ' value, including 2, leaves without opening another dialog.
            Select Case selectDialog.selectKubun
                Case 0
                    ret = ePAPLoginDialog.ShowDialog()
                    ' The local path goes on after any result except Cancel. The cloud path below
                    ' goes on only on OK.
                    If ret = DialogResult.Cancel Then
                        Exit Sub
                    End If
                    '*** 変更(2017/11/01)：クラウド対応 ***
                    ScanSnapCommonUtil.strcCloudInfo.isCloud = False
                    '*** 変更（ここまで）***
                    scanSnapDataStorageDialog.ShowDialog()
                ' The shared login info is replaced and isCloud is set to True before the cloud
                ' login dialog opens.
                Case 1
                    'ログイン情報初期化
                    frmePAPCloudLogin.cloudInfo = New ScanSnapCommonUtil.strcCloudInfo
                    '*** 変更(2017/11/01)：クラウド対応 ***
                    ScanSnapCommonUtil.strcCloudInfo.isCloud = True
                    '*** 変更（ここまで）***
                    ret = ePAPCloudLoginDialog.ShowDialog()
                    If ret <> DialogResult.OK Then
                        Exit Sub
                    End If
                    ' This copy must come after the cloud login dialog closes, so the storage
                    ' dialog gets whatever that form stored in its shared cloudInfo.
                    scanSnapDataStorageDialog.cloudInfo = frmePAPCloudLogin.cloudInfo
                    scanSnapDataStorageDialog.ShowDialog()
                Case 2
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        End If
    End Sub
End Class
