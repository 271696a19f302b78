<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KomonsakiSelectBase
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Protected Friend WithEvents dgdKomonsakiList As GrapeCity.Win.ElTabelle.WorkBook
    Protected Friend WithEvents shtKomonsakiList As Jalnorex.Pap05.Framework.UI.JalnorexSheet
    Protected Friend WithEvents txtKomonsakiSelect As Jalnorex.Pap05.Framework.UI.JalnorexNumericEditor
    Protected Friend WithEvents lblKomonsakiSelect As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Protected Friend WithEvents gpbSearch As Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
    Protected Friend WithEvents btnAllSelect As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Protected Friend WithEvents uclFunction As Jalnorex.Pap05.Framework.UI.JalnorexFunctionControl
    Protected Friend WithEvents staKomonsakiSelect As Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
    Protected Friend WithEvents uclHeader As Jalnorex.Pap05.Framework.UI.JalnorexHeaderControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KomonsakiSelectBase))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.dgdKomonsakiList = New GrapeCity.Win.ElTabelle.WorkBook
        Me.shtKomonsakiList = New Jalnorex.Pap05.Framework.UI.JalnorexSheet
        Me.btnAllSelect = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.uclFunction = New Jalnorex.Pap05.Framework.UI.JalnorexFunctionControl
        Me.staKomonsakiSelect = New Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
        Me.txtKomonsakiSelect = New Jalnorex.Pap05.Framework.UI.JalnorexNumericEditor
        Me.lblKomonsakiSelect = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.gpbSearch = New Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
        Me.uclHeader = New Jalnorex.Pap05.Framework.UI.JalnorexHeaderControl
        Me.dgdKomonsakiList.SuspendLayout()
        CType(Me.shtKomonsakiList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtKomonsakiSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gpbSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgdKomonsakiList
        '
        Me.dgdKomonsakiList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgdKomonsakiList.Controls.Add(Me.shtKomonsakiList)
        Me.dgdKomonsakiList.Location = New System.Drawing.Point(20, 152)
        Me.dgdKomonsakiList.Name = "dgdKomonsakiList"
        Me.dgdKomonsakiList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgdKomonsakiList.ShowTabs = False
        Me.dgdKomonsakiList.Size = New System.Drawing.Size(828, 356)
        Me.dgdKomonsakiList.TabFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dgdKomonsakiList.TabIndex = 0
        '
        'shtKomonsakiList
        '
        Me.shtKomonsakiList.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.shtKomonsakiList.AutoScroll = True
        Me.shtKomonsakiList.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"コード", "顧問先名"}, New Integer() {80, 400})
        Me.shtKomonsakiList.FocusBackColor = System.Drawing.Color.Transparent
        Me.shtKomonsakiList.HoldBackColor = System.Drawing.Color.Empty
        Me.shtKomonsakiList.HoldForeColor = System.Drawing.Color.Empty
        Me.shtKomonsakiList.Location = New System.Drawing.Point(2, 2)
        Me.shtKomonsakiList.Name = "shtKomonsakiList"
        Me.shtKomonsakiList.Size = New System.Drawing.Size(807, 352)
        Me.shtKomonsakiList.TabIndex = 0
        Me.shtKomonsakiList.TabStop = False
        '
        'btnAllSelect
        '
        Me.btnAllSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAllSelect.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnAllSelect.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAllSelect.Location = New System.Drawing.Point(20, 516)
        Me.btnAllSelect.Name = "btnAllSelect"
        Me.btnAllSelect.Size = New System.Drawing.Size(88, 28)
        Me.btnAllSelect.TabIndex = 1
        Me.btnAllSelect.TabStop = False
        Me.btnAllSelect.Text = "全て選択"
        Me.btnAllSelect.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'uclFunction
        '
        Me.uclFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uclFunction.F10KeyText = "開始"
        Me.uclFunction.F12KeyText = "閉じる"
        Me.uclFunction.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uclFunction.Location = New System.Drawing.Point(0, 560)
        Me.uclFunction.Name = "uclFunction"
        Me.uclFunction.Size = New System.Drawing.Size(866, 38)
        Me.uclFunction.TabIndex = 2
        Me.uclFunction.TabStop = False
        '
        'staKomonsakiSelect
        '
        Me.staKomonsakiSelect.Location = New System.Drawing.Point(0, 598)
        Me.staKomonsakiSelect.Name = "staKomonsakiSelect"
        Me.staKomonsakiSelect.Size = New System.Drawing.Size(866, 22)
        Me.staKomonsakiSelect.StatusPanelLoad = ""
        Me.staKomonsakiSelect.TabIndex = 3
        '
        'txtKomonsakiSelect
        '
        Me.txtKomonsakiSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKomonsakiSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKomonsakiSelect.CalculateValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtKomonsakiSelect.ClearAction = GrapeCity.Win.Input.ClearAction.EmptyString
        Me.txtKomonsakiSelect.DisplayFormat = New GrapeCity.Win.Input.NumberDisplayFormat("#####", "", "", "-", "", "0", "")
        Me.txtKomonsakiSelect.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.Auto, System.Windows.Forms.FlatStyle.System)
        Me.txtKomonsakiSelect.Font = New System.Drawing.Font("MS UI Gothic", 11.25!)
        Me.txtKomonsakiSelect.Format = New GrapeCity.Win.Input.NumberFormat("####0", "", "", "-", "", "0", "")
        Me.txtKomonsakiSelect.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKomonsakiSelect.Location = New System.Drawing.Point(776, 520)
        Me.txtKomonsakiSelect.MaxValue = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.txtKomonsakiSelect.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtKomonsakiSelect.Name = "txtKomonsakiSelect"
        Me.txtKomonsakiSelect.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Ctrl+Add", "Ctrl+Subtract", "Ctrl+Multiply", "Ctrl+Divide", "Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1024, GrapeCity.Win.Input.KeyActions), CType(1024, GrapeCity.Win.Input.KeyActions), CType(1024, GrapeCity.Win.Input.KeyActions), CType(1024, GrapeCity.Win.Input.KeyActions), GrapeCity.Win.Input.KeyActions.Increase, GrapeCity.Win.Input.KeyActions.Decrease})
        Me.txtKomonsakiSelect.Size = New System.Drawing.Size(72, 24)
        Me.txtKomonsakiSelect.Spin = New GrapeCity.Win.Input.Spin(0, 1, True, True, GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.Auto, System.Windows.Forms.FlatStyle.System)
        Me.txtKomonsakiSelect.TabIndex = 7
        Me.txtKomonsakiSelect.Value = Nothing
        '
        'lblKomonsakiSelect
        '
        Me.lblKomonsakiSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.TextHAlignAsString = "Center"
        Appearance2.TextVAlignAsString = "Middle"
        Me.lblKomonsakiSelect.Appearance = Appearance2
        Me.lblKomonsakiSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomonsakiSelect.Location = New System.Drawing.Point(652, 520)
        Me.lblKomonsakiSelect.Name = "lblKomonsakiSelect"
        Me.lblKomonsakiSelect.Size = New System.Drawing.Size(120, 24)
        Me.lblKomonsakiSelect.TabIndex = 8
        Me.lblKomonsakiSelect.Text = "処理顧問先選択"
        '
        'gpbSearch
        '
        Me.gpbSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbSearch.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance4.ForeColor = System.Drawing.Color.Blue
        Me.gpbSearch.HeaderAppearance = Appearance4
        Me.gpbSearch.Location = New System.Drawing.Point(20, 44)
        Me.gpbSearch.Name = "gpbSearch"
        Me.gpbSearch.Size = New System.Drawing.Size(828, 96)
        Me.gpbSearch.TabIndex = 9
        Me.gpbSearch.Text = "絞込検索"
        '
        'uclHeader
        '
        Me.uclHeader.ActiveSubSystem = ""
        Me.uclHeader.BackColor = System.Drawing.Color.White
        Me.uclHeader.ColumnColor = System.Drawing.Color.White
        Me.uclHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.uclHeader.IsDisplayKomonInfo = False
        Me.uclHeader.IsKanendo = False
        Me.uclHeader.KanendoImage = Nothing
        Me.uclHeader.KomonKubun = 1
        Me.uclHeader.KomonName = ""
        Me.uclHeader.KomonNumber = ""
        Me.uclHeader.KubunColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.uclHeader.Location = New System.Drawing.Point(0, 0)
        Me.uclHeader.Name = "uclHeader"
        Me.uclHeader.NendoFrom = ""
        Me.uclHeader.NendoTo = ""
        Me.uclHeader.Size = New System.Drawing.Size(866, 36)
        Me.uclHeader.SubSystemColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.uclHeader.TabIndex = 0
        Me.uclHeader.TabStop = False
        '
        'KomonsakiSelectBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(866, 620)
        Me.Controls.Add(Me.gpbSearch)
        Me.Controls.Add(Me.txtKomonsakiSelect)
        Me.Controls.Add(Me.lblKomonsakiSelect)
        Me.Controls.Add(Me.uclFunction)
        Me.Controls.Add(Me.btnAllSelect)
        Me.Controls.Add(Me.dgdKomonsakiList)
        Me.Controls.Add(Me.staKomonsakiSelect)
        Me.Controls.Add(Me.uclHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "KomonsakiSelectBase"
        Me.Text = ""
        Me.dgdKomonsakiList.ResumeLayout(False)
        CType(Me.shtKomonsakiList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtKomonsakiSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gpbSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
