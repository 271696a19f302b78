Partial Class JalnorexOpenFileDialog
    Inherits Jalnorex.Pap05.Framework.UI.JalnorexFileDialog

    Private Sub InitializeComponent()
        SuspendLayout()
        '
        'JalnorexOpenFileDialog
        '
        AutoScaleBaseSize = New Size(5, 12)
        ClientSize = New Size(622, 366)
        Name = "JalnorexOpenFileDialog"
        Text = "ファイルを開く"
        Title = "ファイルを開く"
        ResumeLayout(False)
        PerformLayout()

    End Sub

End Class
