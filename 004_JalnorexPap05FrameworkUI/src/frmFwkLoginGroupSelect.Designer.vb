<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkLoginGroupSelect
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkLoginGroupSelect))
        Dim SheetToolTipDataCollection2 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection()
        Me.cboKessan = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditor()
        Me.JalnorexPanel1 = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.optKojin = New Jalnorex.Pap05.Framework.UI.JalnorexRadioButton()
        Me.optHojin = New Jalnorex.Pap05.Framework.UI.JalnorexRadioButton()
        Me.optAll = New Jalnorex.Pap05.Framework.UI.JalnorexRadioButton()
        Me.txtSearch = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.JalnorexLabel3 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.JalnorexLabel2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.btnOK = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.JalnorexLabel1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.shtLoginGroup = New Jalnorex.Pap05.Framework.UI.JalnorexSheetEx()
        CType(Me.cboKessan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.JalnorexPanel1.SuspendLayout()
        CType(Me.txtSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.shtLoginGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboKessan
        '
        Me.cboKessan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKessan.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboKessan.Items.AddRange(New GrapeCity.Win.Input.ComboItem() {New GrapeCity.Win.Input.ComboItem(0, Nothing, Nothing, Nothing, "0", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "1月", Nothing, "1", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "2月", Nothing, "2", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "3月", Nothing, "3", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "4月", Nothing, "4", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "5月", Nothing, "5", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "6月", Nothing, "6", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "7月", Nothing, "7", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "8月", Nothing, "8", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "9月", Nothing, "9", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "10月", Nothing, "10", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "11月", Nothing, "11", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True), New GrapeCity.Win.Input.ComboItem(0, Nothing, "12月", Nothing, "12", System.Drawing.Color.Transparent, True, System.Drawing.Color.Empty, Nothing, True)})
        Me.cboKessan.Location = New System.Drawing.Point(519, 48)
        Me.cboKessan.MaxDropDownItems = 13
        Me.cboKessan.Name = "cboKessan"
        Me.cboKessan.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.PreviousControl})
        Me.cboKessan.Size = New System.Drawing.Size(75, 20)
        Me.cboKessan.TabIndex = 5
        Me.cboKessan.Value = ""
        '
        'JalnorexPanel1
        '
        Me.JalnorexPanel1.Controls.Add(Me.optKojin)
        Me.JalnorexPanel1.Controls.Add(Me.optHojin)
        Me.JalnorexPanel1.Controls.Add(Me.optAll)
        Me.JalnorexPanel1.Location = New System.Drawing.Point(260, 44)
        Me.JalnorexPanel1.Name = "JalnorexPanel1"
        Me.JalnorexPanel1.Size = New System.Drawing.Size(206, 25)
        Me.JalnorexPanel1.TabIndex = 3
        '
        'optKojin
        '
        Me.optKojin.AutoSize = True
        Me.optKojin.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optKojin.Location = New System.Drawing.Point(142, 4)
        Me.optKojin.Name = "optKojin"
        Me.optKojin.Size = New System.Drawing.Size(57, 19)
        Me.optKojin.TabIndex = 2
        Me.optKojin.Text = "個人"
        Me.optKojin.UseVisualStyleBackColor = True
        '
        'optHojin
        '
        Me.optHojin.AutoSize = True
        Me.optHojin.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optHojin.Location = New System.Drawing.Point(79, 4)
        Me.optHojin.Name = "optHojin"
        Me.optHojin.Size = New System.Drawing.Size(57, 19)
        Me.optHojin.TabIndex = 1
        Me.optHojin.Text = "法人"
        Me.optHojin.UseVisualStyleBackColor = True
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Checked = True
        Me.optAll.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optAll.Location = New System.Drawing.Point(3, 4)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(73, 19)
        Me.optAll.TabIndex = 0
        Me.optAll.TabStop = True
        Me.optAll.Text = "すべて"
        Me.optAll.UseVisualStyleBackColor = True
        '
        'txtSearch
        '
        Me.txtSearch.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.None, False, GrapeCity.Win.Input.Visibility.Default, System.Windows.Forms.FlatStyle.System)
        Me.txtSearch.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSearch.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSearch.Location = New System.Drawing.Point(79, 48)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.PreviousControl})
        Me.txtSearch.Size = New System.Drawing.Size(170, 20)
        Me.txtSearch.TabIndex = 2
        '
        'JalnorexLabel3
        '
        Me.JalnorexLabel3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JalnorexLabel3.Location = New System.Drawing.Point(466, 50)
        Me.JalnorexLabel3.Name = "JalnorexLabel3"
        Me.JalnorexLabel3.Size = New System.Drawing.Size(55, 23)
        Me.JalnorexLabel3.TabIndex = 4
        Me.JalnorexLabel3.Text = "決算月"
        '
        'JalnorexLabel2
        '
        Me.JalnorexLabel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JalnorexLabel2.Location = New System.Drawing.Point(27, 50)
        Me.JalnorexLabel2.Name = "JalnorexLabel2"
        Me.JalnorexLabel2.Size = New System.Drawing.Size(52, 23)
        Me.JalnorexLabel2.TabIndex = 1
        Me.JalnorexLabel2.Text = "検索："
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.Location = New System.Drawing.Point(501, 310)
        Me.btnOK.MoveShiftEnter = True
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 31)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "ＯＫ"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'JalnorexLabel1
        '
        Appearance18.TextVAlignAsString = "Middle"
        Me.JalnorexLabel1.Appearance = Appearance18
        Me.JalnorexLabel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JalnorexLabel1.Location = New System.Drawing.Point(27, 13)
        Me.JalnorexLabel1.Name = "JalnorexLabel1"
        Me.JalnorexLabel1.Size = New System.Drawing.Size(355, 25)
        Me.JalnorexLabel1.TabIndex = 0
        Me.JalnorexLabel1.Text = "ログインするe-PAPデータを選択してください。"
        '
        'shtLoginGroup
        '
        Me.shtLoginGroup.CustomToolTipInfo = SheetToolTipDataCollection2
        Me.shtLoginGroup.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"グループID", "グループ名", "フリガナ"}, New Integer() {110, 260, 190})
        Me.shtLoginGroup.FocusBackColor = System.Drawing.SystemColors.Window
        Me.shtLoginGroup.HoldBackColor = System.Drawing.Color.Empty
        Me.shtLoginGroup.HoldForeColor = System.Drawing.Color.Empty
        Me.shtLoginGroup.Location = New System.Drawing.Point(27, 76)
        Me.shtLoginGroup.Name = "shtLoginGroup"
        Me.shtLoginGroup.Size = New System.Drawing.Size(586, 222)
        Me.shtLoginGroup.TabIndex = 6
        Me.shtLoginGroup.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'frmFwkLoginGroupSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(644, 353)
        Me.Controls.Add(Me.cboKessan)
        Me.Controls.Add(Me.JalnorexPanel1)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.JalnorexLabel3)
        Me.Controls.Add(Me.JalnorexLabel2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.JalnorexLabel1)
        Me.Controls.Add(Me.shtLoginGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkLoginGroupSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "e-PAPデータ選択画面"
        CType(Me.cboKessan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.JalnorexPanel1.ResumeLayout(False)
        Me.JalnorexPanel1.PerformLayout()
        CType(Me.txtSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.shtLoginGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents shtLoginGroup As JalnorexSheetEx
    Friend WithEvents JalnorexLabel1 As JalnorexLabel
    Friend WithEvents btnOK As JalnorexButton
    Friend WithEvents JalnorexLabel2 As JalnorexLabel
    Friend WithEvents txtSearch As JalnorexTextEditor
    Friend WithEvents JalnorexPanel1 As JalnorexPanel
    Friend WithEvents optKojin As JalnorexRadioButton
    Friend WithEvents optHojin As JalnorexRadioButton
    Friend WithEvents optAll As JalnorexRadioButton
    Friend WithEvents JalnorexLabel3 As JalnorexLabel
    Friend WithEvents cboKessan As JalnorexComboEditor
End Class
