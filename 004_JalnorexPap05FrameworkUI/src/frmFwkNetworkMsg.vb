' Shows a blocking notice while the network is unavailable. The form subscribes to availability
' changes on Load and unsubscribes on FormClosed. It refuses to close while offline and closes
' itself when the connection returns. The end button always exits the process with code 99.
' Calling closeMsg switches to a final disconnect message, and from then on a returning connection
' no longer closes the form.
Imports System.Windows.Forms
Public Class frmFwkNetworkMsg

#Region "システムイベントProc"

    Private Sub frmFwkNetworkMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler My.Computer.Network.NetworkAvailabilityChanged, AddressOf Network_NetworkAvailabilityChanged
        ' If the network is already up when the form loads, it closes at once.
        If My.Computer.Network.IsAvailable Then Me.Close()
        Me.Focus()
    End Sub

    Private Sub frmFwkNetworkMsg_FormClosing(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If My.Computer.Network.IsAvailable = False Then
            ' Closing is cancelled while offline, so the end button's process exit is the only way
            ' out.
            e.Cancel = True
        End If
    End Sub

    Private Sub frmFwkNetworkMsg_FormClosed(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler My.Computer.Network.NetworkAvailabilityChanged, AddressOf Network_NetworkAvailabilityChanged
    End Sub

    Private Sub Network_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs)
        ' The "OK" caption, set only by closeMsg, marks the final-message mode, in which a
        ' returning connection is ignored.
        If btnEnd.Text = "OK" Then Exit Sub
        If e.IsNetworkAvailable Then
            Me.Close()
        End If
    End Sub

    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Environment.Exit(99)
    End Sub

#End Region

#Region "公開メソッド"

    Public Sub closeMsg()
        lblMessage.Text = "e-PAPクラウドから切断しました。プログラムを終了します。" & vbCrLf & _
                          "入力中のデータは保存されない場合があります。" & vbCrLf & _
                          "再ログイン後、ご確認ください。"
        btnEnd.Text = "OK"
    End Sub

#End Region

End Class
