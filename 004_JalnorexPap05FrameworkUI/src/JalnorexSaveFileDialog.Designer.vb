Partial Public Class JalnorexSaveFileDialog

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Text = "保存"
        '
        'JalnorexSaveFileDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(622, 366)
        Me.Name = "JalnorexSaveFileDialog"
        Me.Text = "名前を付けて保存"
        Me.Title = "名前を付けて保存"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
