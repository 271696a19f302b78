Partial Class JalnorexMultiLineTextBox
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'JalnorexMultiLineTextBox
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Name = "JalnorexMultiLineTextBox"
        Me.Size = New System.Drawing.Size(176, 96)
        Me.ResumeLayout(False)

    End Sub

End Class
