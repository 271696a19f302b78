<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexGuideForm2
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Protected Friend WithEvents cmbNarrow As Jalnorex.Pap05.Framework.UI.JalnorexComboEditor
    Protected Friend WithEvents btnAddGuide As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Protected Friend WithEvents btnOK As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Protected Friend WithEvents btnCancel As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Protected Friend WithEvents dgdBook As Grapecity.Win.ElTabelle.WorkBook
    Protected Friend WithEvents lblReset As Jalnorex.Pap05.Framework.UI.JalnorexLinkLabel
    Protected Friend WithEvents guideTipLabel As Jalnorex.Pap05.Framework.UI.JalnorexLabel

    Protected Friend WithEvents dgdGuide As Grapecity.Win.ElTabelle.Sheet

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexGuideForm2))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.cmbNarrow = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditor()
        Me.btnAddGuide = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.dgdBook = New Grapecity.Win.ElTabelle.WorkBook()
        Me.dgdGuide = New Grapecity.Win.ElTabelle.Sheet()
        Me.btnOK = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.lblReset = New Jalnorex.Pap05.Framework.UI.JalnorexLinkLabel()
        Me.guideTipLabel = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        CType(Me.cmbNarrow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dgdBook.SuspendLayout()
        CType(Me.dgdGuide, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbNarrow
        '
        Me.cmbNarrow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbNarrow.ControlEffect = Grapecity.Win.Input.ControlEffect.[Single]
        Me.cmbNarrow.Location = New System.Drawing.Point(8, 8)
        Me.cmbNarrow.Name = "cmbNarrow"
        Me.cmbNarrow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbNarrow.Shortcuts = New Grapecity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New Grapecity.Win.Input.KeyActions() {Grapecity.Win.Input.KeyActions.NextControl, Grapecity.Win.Input.KeyActions.PreviousControl})
        Me.cmbNarrow.Size = New System.Drawing.Size(152, 24)
        Me.cmbNarrow.TabIndex = 2
        Me.cmbNarrow.Value = ""
        '
        'btnAddGuide
        '
        Me.btnAddGuide.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddGuide.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnAddGuide.Location = New System.Drawing.Point(184, 8)
        Me.btnAddGuide.Name = "btnAddGuide"
        Me.btnAddGuide.Size = New System.Drawing.Size(88, 24)
        Me.btnAddGuide.TabIndex = 3
        Me.btnAddGuide.Text = "ガイド登録"
        Me.btnAddGuide.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'dgdBook
        '
        Me.dgdBook.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgdBook.Controls.Add(Me.dgdGuide)
        Me.dgdBook.Location = New System.Drawing.Point(16, 56)
        Me.dgdBook.Name = "dgdBook"
        Me.dgdBook.ShowTabs = False
        Me.dgdBook.Size = New System.Drawing.Size(264, 255)
        Me.dgdBook.TabFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgdBook.TabIndex = 4
        '
        'dgdGuide
        '
        Me.dgdGuide.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dgdGuide.Data = New Grapecity.Win.ElTabelle.SheetData()
        Me.dgdGuide.Location = New System.Drawing.Point(2, 2)
        Me.dgdGuide.Name = "dgdGuide"
        Me.dgdGuide.Size = New System.Drawing.Size(243, 234)
        Me.dgdGuide.TabIndex = 0
        Me.dgdGuide.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.TextVAlignAsString = "Top"
        Me.btnOK.Appearance = Appearance1
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.Location = New System.Drawing.Point(155, 319)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.TextVAlignAsString = "Top"
        Me.btnCancel.Appearance = Appearance2
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Location = New System.Drawing.Point(219, 319)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblReset
        '
        Me.lblReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblReset.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReset.Location = New System.Drawing.Point(4, 343)
        Me.lblReset.Name = "lblReset"
        Me.lblReset.Size = New System.Drawing.Size(142, 22)
        Me.lblReset.TabIndex = 8
        Me.lblReset.TabStop = True
        Me.lblReset.Text = "表示位置を初期値に戻す"
        Me.lblReset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'guideTipLabel
        '
        Me.guideTipLabel.AutoSize = True
        Me.guideTipLabel.BackColorInternal = System.Drawing.SystemColors.Info
        Me.guideTipLabel.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.guideTipLabel.Location = New System.Drawing.Point(8, 64)
        Me.guideTipLabel.Name = "guideTipLabel"
        Me.guideTipLabel.Size = New System.Drawing.Size(2, 2)
        Me.guideTipLabel.TabIndex = 1
        Me.guideTipLabel.Visible = False
        '
        'JalnorexGuideForm2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(296, 366)
        Me.Controls.Add(Me.guideTipLabel)
        Me.Controls.Add(Me.lblReset)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dgdBook)
        Me.Controls.Add(Me.btnAddGuide)
        Me.Controls.Add(Me.cmbNarrow)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JalnorexGuideForm2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "入力ガイド"
        CType(Me.cmbNarrow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dgdBook.ResumeLayout(False)
        CType(Me.dgdGuide, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
