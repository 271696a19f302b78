Imports Infragistics.Win.Misc

Partial Public Class JalnorexDateTimeEditor3
    Inherits System.Windows.Forms.UserControl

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

    ''' <summary>年号文字用コンボボックスコントロール</summary>
    Public WithEvents cmbEra As JalnorexComboEditorForUserControl

    ''' <summary>年度用コンボボックスコントロール</summary>
    Public WithEvents cmbYear As JalnorexComboEditorForUserControl

    ''' <summary>月数用コンボボックスコントロール</summary>
    Public WithEvents cmbMonth As JalnorexComboEditorForUserControl

    ''' <summary>年度用表示ラベル</summary>
    Public WithEvents lblYear As JalnorexLabelForUserControl

    ''' <summary>月数用表示ラベル</summary>
    Public WithEvents lblMonth As JalnorexLabelForUserControl

    ''' <summary>日数用コンボボックスコントロール</summary>
    Public WithEvents cmbDay As JalnorexComboEditorForUserControl

    ''' <summary>日数用表示ラベル</summary>
    Public WithEvents lblDay As JalnorexLabelForUserControl

    ''' <summary>年号文字用スピンボタン</summary>
    Public WithEvents btnEra As JalnorexButtonForUserControl

    ''' <summary>月数用スピンボタン</summary>
    Public WithEvents btnMonth As JalnorexButtonForUserControl

    ''' <summary>年度用スピンボタン</summary>
    Public WithEvents btnYear As JalnorexButtonForUserControl

    ''' <summary>日数用スピンボタン</summary>
    Public WithEvents btnDay As JalnorexButtonForUserControl

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexDateTimeEditor3))
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblYear = New JalnorexLabelForUserControl()
        Me.cmbYear = New JalnorexComboEditorForUserControl()
        Me.cmbEra = New JalnorexComboEditorForUserControl()
        Me.cmbMonth = New JalnorexComboEditorForUserControl()
        Me.lblMonth = New JalnorexLabelForUserControl()
        Me.cmbDay = New JalnorexComboEditorForUserControl()
        Me.lblDay = New JalnorexLabelForUserControl()
        Me.btnEra = New JalnorexButtonForUserControl()
        Me.btnYear = New JalnorexButtonForUserControl()
        Me.btnMonth = New JalnorexButtonForUserControl()
        Me.btnDay = New JalnorexButtonForUserControl()
        CType(Me.cmbYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblYear
        '
        Appearance1.TextHAlignAsString = "Center"
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblYear.Appearance = Appearance1
        Me.lblYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblYear.Location = New System.Drawing.Point(48, 0)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(8, 9)
        Me.lblYear.TabIndex = 7
        Me.lblYear.Text = "年"
        '
        'cmbYear
        '
        Me.cmbYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbYear.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.cmbYear.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.cmbYear.HighlightText = CType(2, GrapeCity.Win.Input.HighlightText)
        Me.cmbYear.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbYear.Location = New System.Drawing.Point(30, 0)
        Me.cmbYear.MaxDropDownItems = 15
        Me.cmbYear.MaxLength = 2
        Me.cmbYear.MenuCenterEnabled = True
        Me.cmbYear.MenuLeftEnabled = True
        Me.cmbYear.MenuRightEnabled = True
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1, GrapeCity.Win.Input.KeyActions), CType(2, GrapeCity.Win.Input.KeyActions)})
        Me.cmbYear.SingleBorderColor = System.Drawing.Color.SteelBlue
        Me.cmbYear.Size = New System.Drawing.Size(18, 20)
        Me.cmbYear.TabIndex = 1
        Me.cmbYear.TextHAlign = CType(1, GrapeCity.Win.Input.AlignHorizontal)
        Me.cmbYear.TextVAlign = CType(2, GrapeCity.Win.Input.AlignVertical)
        Me.cmbYear.Value = ""
        '
        'cmbEra
        '
        Me.cmbEra.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbEra.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.cmbEra.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.cmbEra.HighlightText = CType(2, GrapeCity.Win.Input.HighlightText)
        Me.cmbEra.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbEra.Location = New System.Drawing.Point(0, 0)
        Me.cmbEra.MaxLength = 2
        Me.cmbEra.Name = "cmbEra"
        Me.cmbEra.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1, GrapeCity.Win.Input.KeyActions), CType(2, GrapeCity.Win.Input.KeyActions)})
        Me.cmbEra.SingleBorderColor = System.Drawing.Color.SteelBlue
        Me.cmbEra.Size = New System.Drawing.Size(18, 20)
        Me.cmbEra.TabIndex = 0
        Me.cmbEra.TextHAlign = CType(1, GrapeCity.Win.Input.AlignHorizontal)
        Me.cmbEra.TextVAlign = CType(2, GrapeCity.Win.Input.AlignVertical)
        Me.cmbEra.Value = ""
        '
        'cmbMonth
        '
        Me.cmbMonth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbMonth.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.cmbMonth.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.cmbMonth.HighlightText = CType(2, GrapeCity.Win.Input.HighlightText)
        Me.cmbMonth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbMonth.Location = New System.Drawing.Point(58, 0)
        Me.cmbMonth.MaxDropDownItems = 12
        Me.cmbMonth.MaxLength = 2
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1, GrapeCity.Win.Input.KeyActions), CType(2, GrapeCity.Win.Input.KeyActions)})
        Me.cmbMonth.SingleBorderColor = System.Drawing.Color.SteelBlue
        Me.cmbMonth.Size = New System.Drawing.Size(18, 20)
        Me.cmbMonth.TabIndex = 2
        Me.cmbMonth.TextHAlign = CType(1, GrapeCity.Win.Input.AlignHorizontal)
        Me.cmbMonth.TextVAlign = CType(2, GrapeCity.Win.Input.AlignVertical)
        Me.cmbMonth.Value = ""
        '
        'lblMonth
        '
        Appearance2.TextHAlignAsString = "Center"
        Appearance2.TextVAlignAsString = "Middle"
        Me.lblMonth.Appearance = Appearance2
        Me.lblMonth.Font = New System.Drawing.Font("ＭＳ ゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMonth.Location = New System.Drawing.Point(72, 0)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(18, 9)
        Me.lblMonth.TabIndex = 14
        Me.lblMonth.Text = "月"
        '
        'cmbDay
        '
        Me.cmbDay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbDay.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.cmbDay.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.cmbDay.HighlightText = CType(2, GrapeCity.Win.Input.HighlightText)
        Me.cmbDay.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbDay.Location = New System.Drawing.Point(88, 0)
        Me.cmbDay.MaxDropDownItems = 15
        Me.cmbDay.MaxLength = 2
        Me.cmbDay.Name = "cmbDay"
        Me.cmbDay.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1, GrapeCity.Win.Input.KeyActions), CType(2, GrapeCity.Win.Input.KeyActions)})
        Me.cmbDay.SingleBorderColor = System.Drawing.Color.SteelBlue
        Me.cmbDay.Size = New System.Drawing.Size(18, 20)
        Me.cmbDay.TabIndex = 3
        Me.cmbDay.TextHAlign = CType(1, GrapeCity.Win.Input.AlignHorizontal)
        Me.cmbDay.TextVAlign = CType(2, GrapeCity.Win.Input.AlignVertical)
        Me.cmbDay.Value = ""
        '
        'lblDay
        '
        Appearance3.TextHAlignAsString = "Center"
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblDay.Appearance = Appearance3
        Me.lblDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDay.Location = New System.Drawing.Point(102, 0)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(18, 9)
        Me.lblDay.TabIndex = 17
        Me.lblDay.Text = "日"
        '
        'btnEra
        '
        Appearance4.Image = New System.Drawing.Bitmap(4, 4)
        Appearance4.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance4.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance4.TextHAlignAsString = "Center"
        Appearance4.TextVAlignAsString = "Middle"
        Me.btnEra.Appearance = Appearance4
        Me.btnEra.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnEra.ExecuteEnterClick = False
        Me.btnEra.Font = New System.Drawing.Font("ＭＳ ゴシック", 3.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance5.TextHAlignAsString = "Center"
        Appearance5.TextVAlignAsString = "Middle"
        Me.btnEra.HotTrackAppearance = Appearance5
        Me.btnEra.ImageSize = New System.Drawing.Size(4, 4)
        Me.btnEra.Location = New System.Drawing.Point(18, 0)
        Me.btnEra.Name = "btnEra"
        Appearance6.TextHAlignAsString = "Center"
        Appearance6.TextVAlignAsString = "Middle"
        Me.btnEra.PressedAppearance = Appearance6
        Me.btnEra.ShowFocusRect = False
        Me.btnEra.Size = New System.Drawing.Size(12, 24)
        Me.btnEra.TabIndex = 19
        Me.btnEra.TabStop = False
        Me.btnEra.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        '
        'btnYear
        '
        Appearance7.Image = New System.Drawing.Bitmap(4, 4)
        Appearance7.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance7.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance7.TextHAlignAsString = "Center"
        Appearance7.TextVAlignAsString = "Middle"
        Me.btnYear.Appearance = Appearance7
        Me.btnYear.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnYear.ExecuteEnterClick = False
        Me.btnYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 3.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance8.TextHAlignAsString = "Center"
        Appearance8.TextVAlignAsString = "Middle"
        Me.btnYear.HotTrackAppearance = Appearance8
        Me.btnYear.ImageSize = New System.Drawing.Size(4, 4)
        Me.btnYear.Location = New System.Drawing.Point(47, 8)
        Me.btnYear.Name = "btnYear"
        Appearance9.TextHAlignAsString = "Center"
        Appearance9.TextVAlignAsString = "Middle"
        Me.btnYear.PressedAppearance = Appearance9
        Me.btnYear.ShowFocusRect = False
        Me.btnYear.Size = New System.Drawing.Size(12, 16)
        Me.btnYear.TabIndex = 20
        Me.btnYear.TabStop = False
        Me.btnYear.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        '
        'btnMonth
        '
        Appearance10.Image = New System.Drawing.Bitmap(4, 4)
        Appearance10.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance10.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance10.TextHAlignAsString = "Center"
        Appearance10.TextVAlignAsString = "Middle"
        Me.btnMonth.Appearance = Appearance10
        Me.btnMonth.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnMonth.ExecuteEnterClick = False
        Me.btnMonth.Font = New System.Drawing.Font("ＭＳ ゴシック", 3.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance11.TextHAlignAsString = "Center"
        Appearance11.TextVAlignAsString = "Middle"
        Me.btnMonth.HotTrackAppearance = Appearance11
        Me.btnMonth.ImageSize = New System.Drawing.Size(4, 4)
        Me.btnMonth.Location = New System.Drawing.Point(76, 8)
        Me.btnMonth.Name = "btnMonth"
        Appearance12.TextHAlignAsString = "Center"
        Appearance12.TextVAlignAsString = "Middle"
        Me.btnMonth.PressedAppearance = Appearance12
        Me.btnMonth.ShowFocusRect = False
        Me.btnMonth.Size = New System.Drawing.Size(12, 14)
        Me.btnMonth.TabIndex = 21
        Me.btnMonth.TabStop = False
        Me.btnMonth.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        '
        'btnDay
        '
        Appearance13.Image = New System.Drawing.Bitmap(4, 4)
        Appearance13.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance13.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance13.TextHAlignAsString = "Center"
        Appearance13.TextVAlignAsString = "Middle"
        Me.btnDay.Appearance = Appearance13
        Me.btnDay.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnDay.ExecuteEnterClick = False
        Me.btnDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 3.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance14.TextHAlignAsString = "Center"
        Appearance14.TextVAlignAsString = "Middle"
        Me.btnDay.HotTrackAppearance = Appearance14
        Me.btnDay.ImageSize = New System.Drawing.Size(4, 4)
        Me.btnDay.ImageTransparentColor = System.Drawing.Color.Turquoise
        Me.btnDay.Location = New System.Drawing.Point(105, 8)
        Me.btnDay.Name = "btnDay"
        Appearance15.TextHAlignAsString = "Left"
        Appearance15.TextVAlignAsString = "Middle"
        Me.btnDay.PressedAppearance = Appearance15
        Me.btnDay.ShowFocusRect = False
        Me.btnDay.Size = New System.Drawing.Size(12, 16)
        Me.btnDay.TabIndex = 22
        Me.btnDay.TabStop = False
        Me.btnDay.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        '
        'JalnorexDateTimeEditor3
        '
        Me.Controls.Add(Me.cmbDay)
        Me.Controls.Add(Me.cmbMonth)
        Me.Controls.Add(Me.btnYear)
        Me.Controls.Add(Me.btnDay)
        Me.Controls.Add(Me.btnMonth)
        Me.Controls.Add(Me.btnEra)
        Me.Controls.Add(Me.lblDay)
        Me.Controls.Add(Me.lblMonth)
        Me.Controls.Add(Me.cmbEra)
        Me.Controls.Add(Me.cmbYear)
        Me.Controls.Add(Me.lblYear)
        Me.Name = "JalnorexDateTimeEditor3"
        Me.Size = New System.Drawing.Size(117, 20)
        CType(Me.cmbYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
