Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class JalnorexProgressForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents lblMaxPage As System.Windows.Forms.Label
    Friend WithEvents prgProgress As JalnorexProgressBar
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。    
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblProgress = New System.Windows.Forms.Label
        Me.prgProgress = New Jalnorex.Pap05.Framework.UI.JalnorexProgressBar
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.lblMaxPage = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblProgress
        '
        Me.lblProgress.Location = New System.Drawing.Point(8, 8)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProgress.Size = New System.Drawing.Size(296, 48)
        Me.lblProgress.TabIndex = 0
        '
        'prgProgress
        '
        Me.prgProgress.Location = New System.Drawing.Point(8, 56)
        Me.prgProgress.Name = "prgProgress"
        Me.prgProgress.Size = New System.Drawing.Size(296, 23)
        Me.prgProgress.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
        Me.prgProgress.TabIndex = 3
        Me.prgProgress.Text = "[Formatted]"
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Location = New System.Drawing.Point(239, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(65, 25)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnCancel.Visible = False
        '
        'lblMaxPage
        '
        Me.lblMaxPage.Location = New System.Drawing.Point(157, 43)
        Me.lblMaxPage.Name = "lblMaxPage"
        Me.lblMaxPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxPage.Size = New System.Drawing.Size(143, 13)
        Me.lblMaxPage.TabIndex = 18
        Me.lblMaxPage.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblMaxPage.Visible = False
        '
        'JalnorexProgressForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(312, 88)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMaxPage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.prgProgress)
        Me.Controls.Add(Me.lblProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JalnorexProgressForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ProgressForm"
        Me.ResumeLayout(False)

    End Sub

End Class
