' Shows update information with a button that launches the update-check tool, enabled only when
' the registry marks this machine as a client or RS installation, and a second button that closes
' the form.
Option Strict Off
Option Explicit On

Imports Infragistics.Win
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

Public Class frmUpdateInfo

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub frmUpdateInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' With Option Strict Off, the integer from the registry converts implicitly to the enum.
        Dim enuLocalType As FwkConst.LocalType = RegUtil.GetSettingInteger("LocalType", "SystemInfo")

        If enuLocalType = FwkConst.LocalType.Client Or enuLocalType = FwkConst.LocalType.RS Then
            btnUpdateOpen.Enabled = True
        Else
            btnUpdateOpen.Enabled = False
        End If
    End Sub

    Private Sub btnUpdateOpen_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnUpdateOpen.Click
        Try
            Dim strInstallPos As String = RegUtil.GetSettingString("InstallPosition", "InstallInfo")

            ' The install position is concatenated directly, so it must already end with a path
            ' separator.
            Process.Start(strInstallPos & "ePAP\Tools\ePAPUpdateTools\ePAPUpdate.Check.exe")

        Catch ex As Exception
            ' Any failure, such as a missing executable or registry value, is reported instead of
            ' propagating.
            UIUtil.ShowErrorMessage("アップデート確認画面を開くことができません。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnLogin.Click
        Me.Close()
    End Sub
End Class
