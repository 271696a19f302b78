Partial Class JalnorexDateTimeEditor4
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblSeparator1 As JalnorexLabelForUserControl
    Friend WithEvents cmbYear As JalnorexComboEditorForUserControl
    Friend WithEvents cmbEra As JalnorexComboEditorForUserControl
    Friend WithEvents cmbMonth As JalnorexComboEditorForUserControl
    Friend WithEvents lblSeparator2 As JalnorexLabelForUserControl
    Friend WithEvents cmbDay As Jalnorex.Pap05.Framework.UI.JalnorexComboEditorForUserControl
    Friend WithEvents btnEra As JalnorexButtonForUserControl

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexDateTimeEditor4))
        Appearance2 = New Infragistics.Win.Appearance()
        Appearance3 = New Infragistics.Win.Appearance()
        Appearance5 = New Infragistics.Win.Appearance()
        Appearance6 = New Infragistics.Win.Appearance()
        Me.cmbDay = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditorForUserControl()
        Me.cmbMonth = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditorForUserControl()
        Me.btnEra = New Jalnorex.Pap05.Framework.UI.JalnorexButtonForUserControl()
        Me.lblSeparator2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabelForUserControl()
        Me.cmbEra = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditorForUserControl()
        Me.cmbYear = New Jalnorex.Pap05.Framework.UI.JalnorexComboEditorForUserControl()
        Me.lblSeparator1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabelForUserControl()
        CType(Me.cmbDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbDay
        '
        Me.cmbDay.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.cmbDay.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, True, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.cmbDay.HighlightText = GrapeCity.Win.Input.HighlightText.SelectedItem
        Me.cmbDay.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbDay.Location = New System.Drawing.Point(80, 0)
        Me.cmbDay.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.cmbDay.MaxDropDownItems = 15
        Me.cmbDay.MaxLength = 2
        Me.cmbDay.Name = "cmbDay"
        Me.cmbDay.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.Next, GrapeCity.Win.Input.KeyActions.Previous})
        Me.cmbDay.Size = New System.Drawing.Size(20, 20)
        Me.cmbDay.TabIndex = 3
        Me.cmbDay.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
        Me.cmbDay.TextMargins = New GrapeCity.Win.Input.Margins(0, 0, 0, 0)
        Me.cmbDay.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        Me.cmbDay.Value = ""
        '
        'cmbMonth
        '
        Me.cmbMonth.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.cmbMonth.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, True, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.cmbMonth.HighlightText = GrapeCity.Win.Input.HighlightText.SelectedItem
        Me.cmbMonth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbMonth.Location = New System.Drawing.Point(55, 0)
        Me.cmbMonth.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.cmbMonth.MaxDropDownItems = 12
        Me.cmbMonth.MaxLength = 2
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.Next, GrapeCity.Win.Input.KeyActions.Previous})
        Me.cmbMonth.Size = New System.Drawing.Size(20, 20)
        Me.cmbMonth.TabIndex = 2
        Me.cmbMonth.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
        Me.cmbMonth.TextMargins = New GrapeCity.Win.Input.Margins(0, 0, 0, 0)
        Me.cmbMonth.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        Me.cmbMonth.Value = ""
        '
        'btnEra
        '
        Appearance1.Image = New System.Drawing.Bitmap(4, 4)
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        Appearance1.TextHAlignAsString = "Center"
        Appearance1.TextVAlignAsString = "Middle"
        Me.btnEra.Appearance = Appearance1
        Me.btnEra.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnEra.ExecuteEnterClick = False
        Me.btnEra.Font = New System.Drawing.Font("ＭＳ ゴシック", 3.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance2.TextHAlignAsString = "Center"
        Appearance2.TextVAlignAsString = "Middle"
        Me.btnEra.HotTrackAppearance = Appearance2
        Me.btnEra.ImageSize = New System.Drawing.Size(4, 4)
        Me.btnEra.Location = New System.Drawing.Point(20, 0)
        Me.btnEra.Name = "btnEra"
        Appearance3.TextHAlignAsString = "Center"
        Appearance3.TextVAlignAsString = "Middle"
        Me.btnEra.PressedAppearance = Appearance3
        Me.btnEra.ShowFocusRect = False
        Me.btnEra.Size = New System.Drawing.Size(10, 20)
        Me.btnEra.TabIndex = 0
        Me.btnEra.TabStop = False
        Me.btnEra.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblSeparator2
        '
        Me.lblSeparator2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance5.TextHAlignAsString = "Center"
        Appearance5.TextVAlignAsString = "Middle"
        Me.lblSeparator2.Appearance = Appearance5
        Me.lblSeparator2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSeparator2.Location = New System.Drawing.Point(75, 10)
        Me.lblSeparator2.Name = "lblSeparator2"
        Me.lblSeparator2.Size = New System.Drawing.Size(5, 10)
        Me.lblSeparator2.TabIndex = 0
        Me.lblSeparator2.Text = "."
        '
        'cmbEra
        '
        Me.cmbEra.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.cmbEra.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, True, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.cmbEra.HighlightText = GrapeCity.Win.Input.HighlightText.SelectedItem
        Me.cmbEra.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbEra.Location = New System.Drawing.Point(0, 0)
        Me.cmbEra.MaxLength = 2
        Me.cmbEra.Name = "cmbEra"
        Me.cmbEra.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.Next, GrapeCity.Win.Input.KeyActions.Previous})
        Me.cmbEra.Size = New System.Drawing.Size(20, 20)
        Me.cmbEra.TabIndex = 0
        Me.cmbEra.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
        Me.cmbEra.TextMargins = New GrapeCity.Win.Input.Margins(0, 0, 0, 0)
        Me.cmbEra.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        Me.cmbEra.Value = ""
        '
        'cmbYear
        '
        Me.cmbYear.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.cmbYear.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, True, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.cmbYear.HighlightText = GrapeCity.Win.Input.HighlightText.SelectedItem
        Me.cmbYear.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbYear.Location = New System.Drawing.Point(30, 0)
        Me.cmbYear.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.cmbYear.MaxDropDownItems = 15
        Me.cmbYear.MaxLength = 2
        Me.cmbYear.MenuCenterEnabled = True
        Me.cmbYear.MenuLeftEnabled = True
        Me.cmbYear.MenuRightEnabled = True
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.Next, GrapeCity.Win.Input.KeyActions.Previous})
        Me.cmbYear.Size = New System.Drawing.Size(20, 20)
        Me.cmbYear.TabIndex = 1
        Me.cmbYear.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
        Me.cmbYear.TextMargins = New GrapeCity.Win.Input.Margins(0, 0, 0, 0)
        Me.cmbYear.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        Me.cmbYear.Value = ""
        '
        'lblSeparator1
        '
        Me.lblSeparator1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance6.TextHAlignAsString = "Center"
        Appearance6.TextVAlignAsString = "Middle"
        Me.lblSeparator1.Appearance = Appearance6
        Me.lblSeparator1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSeparator1.Location = New System.Drawing.Point(50, 10)
        Me.lblSeparator1.Name = "lblSeparator1"
        Me.lblSeparator1.Size = New System.Drawing.Size(5, 10)
        Me.lblSeparator1.TabIndex = 0
        Me.lblSeparator1.Text = "."
        '
        'JalnorexDateTimeEditor4
        '
        Me.Controls.Add(Me.cmbDay)
        Me.Controls.Add(Me.cmbMonth)
        Me.Controls.Add(Me.btnEra)
        Me.Controls.Add(Me.lblSeparator2)
        Me.Controls.Add(Me.cmbEra)
        Me.Controls.Add(Me.cmbYear)
        Me.Controls.Add(Me.lblSeparator1)
        Me.Name = "JalnorexDateTimeEditor4"
        Me.Size = New System.Drawing.Size(100, 20)
        CType(Me.cmbDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
