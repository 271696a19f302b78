' Stand-in for TechnicalSupport.UI.frmTechnicalSupport, the technical-support dialog of another
' product: the message dialogs hand it the exception they show (setException) and open it modally.
' This one shows that exception's type, message and stack trace, inner exceptions included.
Namespace TechnicalSupport.UI

    Public Class frmTechnicalSupport
        Inherits Form

        Private ReadOnly txtDetail As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .Name = "txtDetail"}
        Private ReadOnly btnClose As New Button With {.Text = "閉じる", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK, .Name = "btnClose"}

        Public Sub New()
            Text = "テクニカルサポート"
            ClientSize = New Size(560, 360)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(txtDetail)
            Controls.Add(btnClose)
            AcceptButton = btnClose
            CancelButton = btnClose
        End Sub

        ''' <summary>The exception to show; Nothing shows an empty box.</summary>
        Public Sub setException(ByVal ex As Exception)
            txtDetail.Text = If(ex Is Nothing, "", ex.ToString().Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
        End Sub
    End Class

End Namespace
