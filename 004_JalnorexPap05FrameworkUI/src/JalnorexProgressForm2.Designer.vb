<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexProgressForm2
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents lblProgressValue As JalnorexLabel
    Friend WithEvents prgProgress As JalnorexProgressBar

    '注意:以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください  
  
    <System.Diagnostics.DebuggerStepThrough()> _  
    Private Sub InitializeComponent()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblProgress = New System.Windows.Forms.Label
        Me.prgProgress = New Jalnorex.Pap05.Framework.UI.JalnorexProgressBar
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.lblProgressValue = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.SuspendLayout()
        '
        'lblProgress
        '
        Me.lblProgress.Font = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.lblProgress.Location = New System.Drawing.Point(12, 8)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(328, 33)
        Me.lblProgress.TabIndex = 0
        '
        'prgProgress
        '
        Me.prgProgress.Location = New System.Drawing.Point(8, 70)
        Me.prgProgress.Name = "prgProgress"
        Me.prgProgress.Size = New System.Drawing.Size(336, 24)
        Me.prgProgress.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
        Me.prgProgress.TabIndex = 3
        Me.prgProgress.Text = "[Formatted]"
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Location = New System.Drawing.Point(144, 99)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 28)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "中断"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblProgressValue
        '
        Appearance2.TextHAlignAsString = "Right"
        Appearance2.TextVAlignAsString = "Middle"
        Me.lblProgressValue.Appearance = Appearance2
        Me.lblProgressValue.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProgressValue.Location = New System.Drawing.Point(9, 44)
        Me.lblProgressValue.Name = "lblProgressValue"
        Me.lblProgressValue.Size = New System.Drawing.Size(335, 23)
        Me.lblProgressValue.TabIndex = 5
        '
        'JalnorexProgressForm2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(354, 131)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblProgressValue)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.prgProgress)
        Me.Controls.Add(Me.lblProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JalnorexProgressForm2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ProgressForm"
        Me.ResumeLayout(False)

    End Sub

End Class
