<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkUserNotPermission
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

    Friend WithEvents lblKengenkakunin1 As JalnorexLabel
    Friend WithEvents lblKengenkakunin2 As JalnorexLabel
    Friend WithEvents lblKengenkakunin3 As JalnorexLabel
    Friend WithEvents lblKengenkakunin4 As JalnorexLabel
    Friend WithEvents btnClose As JalnorexButton
    '定義
    '操作説明   : このメソッドを変更しないでください。
    '           :  コード エディターを使用して変更すると、
    '           :  エラーが発生する恐れがあります。
    '定義
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnClose = New JalnorexButton
        Me.lblKengenkakunin1 = New JalnorexLabel
        Me.lblKengenkakunin2 = New JalnorexLabel
        Me.lblKengenkakunin3 = New JalnorexLabel
        Me.lblKengenkakunin4 = New JalnorexLabel
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.ExecuteEnterClick = False
        Me.btnClose.Location = New System.Drawing.Point(161, 122)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(122, 32)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblKengenkakunin1
        '
        Me.lblKengenkakunin1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKengenkakunin1.Location = New System.Drawing.Point(39, 16)
        Me.lblKengenkakunin1.Name = "lblKengenkakunin1"
        Me.lblKengenkakunin1.Size = New System.Drawing.Size(352, 24)
        Me.lblKengenkakunin1.TabIndex = 6
        Me.lblKengenkakunin1.Text = "ご利用のために各種権限設定が必要になります。"
        '
        'lblKengenkakunin2
        '
        Me.lblKengenkakunin2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKengenkakunin2.Location = New System.Drawing.Point(39, 41)
        Me.lblKengenkakunin2.Name = "lblKengenkakunin2"
        Me.lblKengenkakunin2.Size = New System.Drawing.Size(384, 24)
        Me.lblKengenkakunin2.TabIndex = 7
        Me.lblKengenkakunin2.Text = "事務所、または会社のe-PAPクラウド管理者に連絡して"
        '
        'lblKengenkakunin3
        '
        Me.lblKengenkakunin3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKengenkakunin3.Location = New System.Drawing.Point(39, 66)
        Me.lblKengenkakunin3.Name = "lblKengenkakunin3"
        Me.lblKengenkakunin3.Size = New System.Drawing.Size(384, 24)
        Me.lblKengenkakunin3.TabIndex = 8
        Me.lblKengenkakunin3.Text = "権限設定をおこなってください。"
        '
        'lblKengenkakunin4
        '
        Me.lblKengenkakunin4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKengenkakunin4.Location = New System.Drawing.Point(39, 91)
        Me.lblKengenkakunin4.Name = "lblKengenkakunin4"
        Me.lblKengenkakunin4.Size = New System.Drawing.Size(384, 24)
        Me.lblKengenkakunin4.TabIndex = 9
        Me.lblKengenkakunin4.Text = "｢閉じる｣を押すとログイン画面に戻ります。"
        '
        'frmFwkUserNotPermission
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(444, 166)
        Me.Controls.Add(Me.lblKengenkakunin4)
        Me.Controls.Add(Me.lblKengenkakunin3)
        Me.Controls.Add(Me.lblKengenkakunin2)
        Me.Controls.Add(Me.lblKengenkakunin1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkUserNotPermission"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "権限設定確認"
        Me.ResumeLayout(False)

    End Sub
End Class
