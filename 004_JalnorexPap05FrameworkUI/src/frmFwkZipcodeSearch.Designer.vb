<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkZipcodeSearch
    Inherits FormBase


    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(
            ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim SheetToolTipDataCollection1 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkZipcodeSearch))
        Dim appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblSearchName = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.txtSearchName = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.btnSearch = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.lblChui1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblChui2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.dgdZipcode = New Jalnorex.Pap05.Framework.UI.JalnorexSheetEx()
        Me.btnZipcodeAddress = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnZipcodeOnly = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.lblPrefecture = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.cboPrefecture = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditor()
        CType(Me.txtSearchName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgdZipcode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPrefecture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSearchName
        '
        appearance1.TextVAlignAsString = "Middle"
        Me.lblSearchName.Appearance = appearance1
        Me.lblSearchName.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSearchName.Location = New System.Drawing.Point(12, 57)
        Me.lblSearchName.Name = "lblSearchName"
        Me.lblSearchName.Size = New System.Drawing.Size(68, 18)
        Me.lblSearchName.TabIndex = 2
        Me.lblSearchName.Text = "検索文字："
        '
        'txtSearchName
        '
        Me.txtSearchName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchName.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.txtSearchName.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), False, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtSearchName.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSearchName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtSearchName.Location = New System.Drawing.Point(86, 55)
        Me.txtSearchName.MaxLength = 80
        Me.txtSearchName.Name = "txtSearchName"
        Me.txtSearchName.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.PreviousControl})
        Me.txtSearchName.Size = New System.Drawing.Size(310, 24)
        Me.txtSearchName.TabIndex = 3
        Me.txtSearchName.Text = "あああ"
        Me.txtSearchName.TextVAlign = CType(2, GrapeCity.Win.Input.AlignVertical)
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnSearch.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(402, 52)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(88, 30)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblChui1
        '
        appearance2.ForeColor = System.Drawing.Color.Red
        Me.lblChui1.Appearance = appearance2
        Me.lblChui1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblChui1.Location = New System.Drawing.Point(105, 85)
        Me.lblChui1.Name = "lblChui1"
        Me.lblChui1.Size = New System.Drawing.Size(187, 19)
        Me.lblChui1.TabIndex = 5
        Me.lblChui1.Text = "※番地は消して検索してください。"
        '
        'lblChui2
        '
        appearance3.ForeColor = System.Drawing.Color.Red
        Me.lblChui2.Appearance = appearance3
        Me.lblChui2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblChui2.Location = New System.Drawing.Point(105, 103)
        Me.lblChui2.Name = "lblChui2"
        Me.lblChui2.Size = New System.Drawing.Size(357, 19)
        Me.lblChui2.TabIndex = 6
        Me.lblChui2.Text = "※検索できなかった場合は、短いキーワードで検索してください。"
        '
        'dgdZipcode
        '
        Me.dgdZipcode.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgdZipcode.CustomToolTipInfo = SheetToolTipDataCollection1
        Me.dgdZipcode.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"郵便番号", "住所", "フリガナ"}, New Integer() {70, 200, 130})
        Me.dgdZipcode.EnterMoveDirection = Jalnorex.Pap05.Framework.UI.JalnorexSheetEx.Direction.Vertical
        Me.dgdZipcode.HoldBackColor = System.Drawing.Color.Empty
        Me.dgdZipcode.HoldForeColor = System.Drawing.Color.Empty
        Me.dgdZipcode.Location = New System.Drawing.Point(40, 128)
        Me.dgdZipcode.Name = "dgdZipcode"
        Me.dgdZipcode.Size = New System.Drawing.Size(419, 354)
        Me.dgdZipcode.TabIndex = 8
        Me.dgdZipcode.TabStop = False
        Me.dgdZipcode.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'btnZipcodeAddress
        '
        Me.btnZipcodeAddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZipcodeAddress.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnZipcodeAddress.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnZipcodeAddress.Location = New System.Drawing.Point(122, 494)
        Me.btnZipcodeAddress.Name = "btnZipcodeAddress"
        Me.btnZipcodeAddress.Size = New System.Drawing.Size(123, 32)
        Me.btnZipcodeAddress.TabIndex = 9
        Me.btnZipcodeAddress.Text = "郵便番号と住所"
        Me.btnZipcodeAddress.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnZipcodeOnly
        '
        Me.btnZipcodeOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZipcodeOnly.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnZipcodeOnly.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnZipcodeOnly.Location = New System.Drawing.Point(251, 494)
        Me.btnZipcodeOnly.Name = "btnZipcodeOnly"
        Me.btnZipcodeOnly.Size = New System.Drawing.Size(123, 32)
        Me.btnZipcodeOnly.TabIndex = 10
        Me.btnZipcodeOnly.Text = "郵便番号のみ"
        Me.btnZipcodeOnly.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(380, 494)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 32)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblPrefecture
        '
        appearance4.TextVAlignAsString = "Middle"
        Me.lblPrefecture.Appearance = appearance4
        Me.lblPrefecture.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrefecture.Location = New System.Drawing.Point(12, 27)
        Me.lblPrefecture.Name = "lblPrefecture"
        Me.lblPrefecture.Size = New System.Drawing.Size(68, 18)
        Me.lblPrefecture.TabIndex = 0
        Me.lblPrefecture.Text = "都道府県："
        '
        'cboPrefecture
        '
        Me.cboPrefecture.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.cboPrefecture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrefecture.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPrefecture.Location = New System.Drawing.Point(86, 25)
        Me.cboPrefecture.Name = "cboPrefecture"
        Me.cboPrefecture.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.PreviousControl})
        Me.cboPrefecture.Size = New System.Drawing.Size(181, 24)
        Me.cboPrefecture.TabIndex = 1
        Me.cboPrefecture.Value = ""
        '
        'frmFwkZipcodeSearch
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoScroll = False
        Me.ClientSize = New System.Drawing.Size(508, 538)
        Me.Controls.Add(Me.cboPrefecture)
        Me.Controls.Add(Me.lblPrefecture)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnZipcodeOnly)
        Me.Controls.Add(Me.btnZipcodeAddress)
        Me.Controls.Add(Me.dgdZipcode)
        Me.Controls.Add(Me.lblChui2)
        Me.Controls.Add(Me.lblChui1)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtSearchName)
        Me.Controls.Add(Me.lblSearchName)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkZipcodeSearch"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "郵便番号の選択"
        CType(Me.txtSearchName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgdZipcode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPrefecture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSearchName As JalnorexLabel
    Friend WithEvents txtSearchName As JalnorexTextEditor
    Friend WithEvents btnSearch As JalnorexButton
    Friend WithEvents lblChui1 As JalnorexLabel
    Friend WithEvents lblChui2 As JalnorexLabel
    Friend WithEvents dgdZipcode As JalnorexSheetEx
    Friend WithEvents btnZipcodeAddress As JalnorexButton
    Friend WithEvents btnZipcodeOnly As JalnorexButton
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents lblPrefecture As JalnorexLabel
    Friend WithEvents cboPrefecture As JalnorexComboEditor
End Class
