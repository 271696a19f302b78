' Window that closes itself when the user clicks its close button.
Option Explicit On

Imports System.Windows.Forms

<Global.Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("13.0.0")> _
Public Class frmFwkUserNotPermission


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closing returns control to the caller if the form was opened with ShowDialog.
        Close()
    End Sub
End Class
