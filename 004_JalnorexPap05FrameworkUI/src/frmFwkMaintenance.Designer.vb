<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkMaintenance
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblMessage = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblMessageImportExport3 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblMessageImportExport2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblMessageImportExport1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.btnContinue = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.lblCountDown = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.picMaintenanceIcon = New Jalnorex.Pap05.Framework.UI.JalnorexPictureBox()
        Me.btnClose = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(167, 23)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(500, 81)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "あと5分でサーバのメンテナンス時間となります。5分以内にe-PAPを" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "終了してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "5分後にe-PAPが終了されていない場合、自動終了を実施します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "自動終了の場合、入力中のデータは保存されません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "メン" &
    "テナンス期間 2016年12月31日(水) 23:59 ～ 2016年12月31日(水) 23:59" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblMessageImportExport3
        '
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.lblMessageImportExport3.Appearance = Appearance1
        Me.lblMessageImportExport3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessageImportExport3.Location = New System.Drawing.Point(167, 77)
        Me.lblMessageImportExport3.Name = "lblMessageImportExport3"
        Me.lblMessageImportExport3.Size = New System.Drawing.Size(500, 20)
        Me.lblMessageImportExport3.TabIndex = 0
        Me.lblMessageImportExport3.Text = "データの出力・取込が正しくおこなわれない可能性があります。"
        Me.lblMessageImportExport3.Visible = False
        '
        'lblMessageImportExport2
        '
        Appearance2.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.lblMessageImportExport2.Appearance = Appearance2
        Me.lblMessageImportExport2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessageImportExport2.Location = New System.Drawing.Point(167, 50)
        Me.lblMessageImportExport2.Name = "lblMessageImportExport2"
        Me.lblMessageImportExport2.Size = New System.Drawing.Size(500, 20)
        Me.lblMessageImportExport2.TabIndex = 0
        Me.lblMessageImportExport2.Text = "メンテナンス時間を迎えるとe-PAPが自動で終了しますが、この場合は"
        Me.lblMessageImportExport2.Visible = False
        '
        'lblMessageImportExport1
        '
        Appearance3.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.lblMessageImportExport1.Appearance = Appearance3
        Me.lblMessageImportExport1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessageImportExport1.Location = New System.Drawing.Point(167, 23)
        Me.lblMessageImportExport1.Name = "lblMessageImportExport1"
        Me.lblMessageImportExport1.Size = New System.Drawing.Size(500, 20)
        Me.lblMessageImportExport1.TabIndex = 0
        Me.lblMessageImportExport1.Text = "あと2時間59分でサーバのメンテナンス時間となります。"
        Me.lblMessageImportExport1.Visible = False
        '
        'btnContinue
        '
        Me.btnContinue.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnContinue.ExecuteEnterClick = False
        Me.btnContinue.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnContinue.Location = New System.Drawing.Point(221, 110)
        Me.btnContinue.MoveShiftEnter = True
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(140, 35)
        Me.btnContinue.TabIndex = 1
        Me.btnContinue.Text = "ログイン画面へ"
        Me.btnContinue.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblCountDown
        '
        Appearance4.TextHAlignAsString = "Left"
        Appearance4.TextVAlignAsString = "Middle"
        Me.lblCountDown.Appearance = Appearance4
        Me.lblCountDown.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCountDown.Location = New System.Drawing.Point(434, 116)
        Me.lblCountDown.Name = "lblCountDown"
        Me.lblCountDown.Size = New System.Drawing.Size(163, 23)
        Me.lblCountDown.TabIndex = 0
        Me.lblCountDown.Text = "自動終了まで：4分59秒"
        '
        'picMaintenanceIcon
        '
        Me.picMaintenanceIcon.BorderShadowColor = System.Drawing.Color.Empty
        Me.picMaintenanceIcon.Location = New System.Drawing.Point(19, 15)
        Me.picMaintenanceIcon.Name = "picMaintenanceIcon"
        Me.picMaintenanceIcon.Size = New System.Drawing.Size(136, 136)
        Me.picMaintenanceIcon.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnClose.ExecuteEnterClick = False
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(414, 110)
        Me.btnClose.MoveShiftEnter = True
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(140, 35)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'frmFwkMaintenance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(669, 167)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblMessageImportExport3)
        Me.Controls.Add(Me.lblMessageImportExport2)
        Me.Controls.Add(Me.lblMessageImportExport1)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.lblCountDown)
        Me.Controls.Add(Me.picMaintenanceIcon)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkMaintenance"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "e-PAPクラウド メンテナンス情報"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As JalnorexButton
    Friend WithEvents lblCountDown As JalnorexLabel
    Friend WithEvents lblMessage As JalnorexLabel
    Friend WithEvents btnContinue As JalnorexButton
    Friend WithEvents picMaintenanceIcon As JalnorexPictureBox
    Friend WithEvents lblMessageImportExport1 As JalnorexLabel
    Friend WithEvents lblMessageImportExport2 As JalnorexLabel
    Friend WithEvents lblMessageImportExport3 As JalnorexLabel
End Class
