<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkHojinNumberSelect
    Inherits FormBase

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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim SheetToolTipDataCollection1 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkHojinNumberSelect))
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.lblCompanyName = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.gpbSearchCondition = New Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
        Me.lblCaution3 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.lblCaution2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.lblCaution1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.btnSearch = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.txtAddress = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
        Me.txtCompanyName = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
        Me.lblAddress = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnOk = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.shtHojinNumberList = New Jalnorex.Pap05.Framework.UI.JalnorexSheetEx
        Me.lblTitleCount = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.lblCount = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        CType(Me.gpbSearchCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbSearchCondition.SuspendLayout()
        CType(Me.txtAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCompanyName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.shtHojinNumberList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCompanyName
        '
        Appearance9.TextVAlignAsString = "Middle"
        Me.lblCompanyName.Appearance = Appearance9
        Me.lblCompanyName.Location = New System.Drawing.Point(31, 22)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(52, 21)
        Me.lblCompanyName.TabIndex = 1
        Me.lblCompanyName.Text = "会社名"
        '
        'gpbSearchCondition
        '
        Me.gpbSearchCondition.Controls.Add(Me.lblCaution3)
        Me.gpbSearchCondition.Controls.Add(Me.lblCaution2)
        Me.gpbSearchCondition.Controls.Add(Me.lblCaution1)
        Me.gpbSearchCondition.Controls.Add(Me.btnSearch)
        Me.gpbSearchCondition.Controls.Add(Me.txtAddress)
        Me.gpbSearchCondition.Controls.Add(Me.txtCompanyName)
        Me.gpbSearchCondition.Controls.Add(Me.lblAddress)
        Me.gpbSearchCondition.Controls.Add(Me.lblCompanyName)
        Me.gpbSearchCondition.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance3.ForeColor = System.Drawing.Color.Blue
        Me.gpbSearchCondition.HeaderAppearance = Appearance3
        Me.gpbSearchCondition.Location = New System.Drawing.Point(12, 11)
        Me.gpbSearchCondition.Name = "gpbSearchCondition"
        Me.gpbSearchCondition.Size = New System.Drawing.Size(627, 96)
        Me.gpbSearchCondition.TabIndex = 0
        Me.gpbSearchCondition.Text = "絞り込み"
        '
        'lblCaution3
        '
        Appearance6.ForeColor = System.Drawing.Color.Red
        Appearance6.TextVAlignAsString = "Middle"
        Me.lblCaution3.Appearance = Appearance6
        Appearance8.ForeColor = System.Drawing.Color.Red
        Me.lblCaution3.HotTrackAppearance = Appearance8
        Me.lblCaution3.Location = New System.Drawing.Point(86, 72)
        Me.lblCaution3.Name = "lblCaution3"
        Me.lblCaution3.Size = New System.Drawing.Size(492, 21)
        Me.lblCaution3.TabIndex = 7
        Me.lblCaution3.Text = "番地は消して検索してください。検索できなかった場合は、短いキーワードで検索してください。"
        '
        'lblCaution2
        '
        Appearance11.ForeColor = System.Drawing.Color.Red
        Appearance11.TextVAlignAsString = "Middle"
        Me.lblCaution2.Appearance = Appearance11
        Appearance13.ForeColor = System.Drawing.Color.Red
        Me.lblCaution2.HotTrackAppearance = Appearance13
        Me.lblCaution2.Location = New System.Drawing.Point(472, 22)
        Me.lblCaution2.Name = "lblCaution2"
        Me.lblCaution2.Size = New System.Drawing.Size(147, 21)
        Me.lblCaution2.TabIndex = 3
        Me.lblCaution2.Text = "※は入力必須項目です。"
        '
        'lblCaution1
        '
        Appearance14.ForeColor = System.Drawing.Color.Red
        Appearance14.TextVAlignAsString = "Middle"
        Me.lblCaution1.Appearance = Appearance14
        Appearance17.ForeColor = System.Drawing.Color.Red
        Me.lblCaution1.HotTrackAppearance = Appearance17
        Me.lblCaution1.Location = New System.Drawing.Point(13, 22)
        Me.lblCaution1.Name = "lblCaution1"
        Me.lblCaution1.Size = New System.Drawing.Size(16, 21)
        Me.lblCaution1.TabIndex = 0
        Me.lblCaution1.Text = "※"
        '
        'btnSearch
        '
        Me.btnSearch.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnSearch.Location = New System.Drawing.Point(474, 46)
        Me.btnSearch.MoveShiftEnter = True
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 25)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'txtAddress
        '
        Me.txtAddress.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.NotShown, System.Windows.Forms.FlatStyle.System)
        Me.txtAddress.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtAddress.Location = New System.Drawing.Point(84, 49)
        Me.txtAddress.MaxLength = 80
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions), CType(GrapeCity.Win.Input.KeyActions.PreviousControl, GrapeCity.Win.Input.KeyActions)})
        Me.txtAddress.Size = New System.Drawing.Size(377, 20)
        Me.txtAddress.TabIndex = 5
        Me.txtAddress.TextMargins = New GrapeCity.Win.Input.Margins(3, 1, 1, 1)
        Me.txtAddress.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        '
        'txtCompanyName
        '
        Me.txtCompanyName.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.NotShown, System.Windows.Forms.FlatStyle.System)
        Me.txtCompanyName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCompanyName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtCompanyName.Location = New System.Drawing.Point(84, 22)
        Me.txtCompanyName.MaxLength = 40
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions), CType(GrapeCity.Win.Input.KeyActions.PreviousControl, GrapeCity.Win.Input.KeyActions)})
        Me.txtCompanyName.Size = New System.Drawing.Size(377, 20)
        Me.txtCompanyName.TabIndex = 2
        Me.txtCompanyName.TextMargins = New GrapeCity.Win.Input.Margins(3, 1, 1, 1)
        Me.txtCompanyName.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        '
        'lblAddress
        '
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblAddress.Appearance = Appearance1
        Me.lblAddress.Location = New System.Drawing.Point(31, 49)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(52, 21)
        Me.lblAddress.TabIndex = 4
        Me.lblAddress.Text = "所在地"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(564, 458)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOk.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOk.Location = New System.Drawing.Point(484, 458)
        Me.btnOk.MoveShiftEnter = True
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'shtHojinNumberList
        '
        Me.shtHojinNumberList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.shtHojinNumberList.CustomToolTipInfo = SheetToolTipDataCollection1
        Me.shtHojinNumberList.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"法人番号", "商号又は名称", "所在地", "国外所在地"}, New Integer() {110, 200, 170, 120})
        Me.shtHojinNumberList.EnterMoveDirection = Jalnorex.Pap05.Framework.UI.JalnorexSheetEx.Direction.Vertical
        Me.shtHojinNumberList.HoldBackColor = System.Drawing.Color.Empty
        Me.shtHojinNumberList.HoldForeColor = System.Drawing.Color.Empty
        Me.shtHojinNumberList.Location = New System.Drawing.Point(13, 138)
        Me.shtHojinNumberList.Name = "shtHojinNumberList"
        Me.shtHojinNumberList.Size = New System.Drawing.Size(626, 312)
        Me.shtHojinNumberList.TabIndex = 3
        Me.shtHojinNumberList.TabStop = False
        Me.shtHojinNumberList.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblTitleCount
        '
        Appearance4.TextHAlignAsString = "Right"
        Appearance4.TextVAlignAsString = "Middle"
        Me.lblTitleCount.Appearance = Appearance4
        Me.lblTitleCount.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.lblTitleCount.Location = New System.Drawing.Point(12, 113)
        Me.lblTitleCount.Name = "lblTitleCount"
        Me.lblTitleCount.Size = New System.Drawing.Size(52, 21)
        Me.lblTitleCount.TabIndex = 1
        Me.lblTitleCount.Text = "総件数："
        '
        'lblCount
        '
        Appearance15.TextVAlignAsString = "Middle"
        Me.lblCount.Appearance = Appearance15
        Me.lblCount.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.lblCount.Location = New System.Drawing.Point(64, 113)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(152, 21)
        Me.lblCount.TabIndex = 2
        Me.lblCount.Text = "0件"
        '
        'frmFwkHojinNumberSelect
        '
        Me.ClientSize = New System.Drawing.Size(649, 497)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.lblTitleCount)
        Me.Controls.Add(Me.shtHojinNumberList)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gpbSearchCondition)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkHojinNumberSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "法人番号選択"
        CType(Me.gpbSearchCondition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbSearchCondition.ResumeLayout(False)
        CType(Me.txtAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCompanyName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.shtHojinNumberList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCompanyName As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents gpbSearchCondition As Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
    Friend WithEvents btnSearch As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents txtAddress As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents txtCompanyName As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents lblAddress As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents btnCancel As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnOk As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents shtHojinNumberList As Jalnorex.Pap05.Framework.UI.JalnorexSheetEx
    Friend WithEvents lblCaution2 As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblCaution1 As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblCaution3 As JalnorexLabel
    Friend WithEvents lblTitleCount As JalnorexLabel
    Friend WithEvents lblCount As JalnorexLabel
End Class
