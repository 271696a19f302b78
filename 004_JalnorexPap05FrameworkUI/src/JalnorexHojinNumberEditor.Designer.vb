<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexHojinNumberEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.txt3rdDigit = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl()
        Me.txt2ndDigit = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl()
        Me.txt1stDigit = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl()
        Me.txtCheckDigit = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl()
        Me.txtGuide = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl()
        CType(Me.txt3rdDigit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txt2ndDigit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txt1stDigit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCheckDigit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGuide, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt3rdDigit
        '
        Me.txt3rdDigit.ControlEffect = GrapeCity.Win.Input.ControlEffect.Default
        Me.txt3rdDigit.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.[Default], System.Windows.Forms.FlatStyle.System)
        Me.txt3rdDigit.Format = "9"
        Me.txt3rdDigit.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txt3rdDigit.Location = New System.Drawing.Point(105, 1)
        Me.txt3rdDigit.Margin = New System.Windows.Forms.Padding(4)
        Me.txt3rdDigit.MaxLength = 4
        Me.txt3rdDigit.Name = "txt3rdDigit"
        Me.txt3rdDigit.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.NextCell})
        Me.txt3rdDigit.Size = New System.Drawing.Size(37, 25)
        Me.txt3rdDigit.TabIndex = 4
        Me.txt3rdDigit.TextVAlign = GrapeCity.Win.Input.AlignVertical.Far
        '
        'txt2ndDigit
        '
        Me.txt2ndDigit.ControlEffect = GrapeCity.Win.Input.ControlEffect.Default
        Me.txt2ndDigit.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.[Default], System.Windows.Forms.FlatStyle.System)
        Me.txt2ndDigit.Format = "9"
        Me.txt2ndDigit.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txt2ndDigit.Location = New System.Drawing.Point(69, 1)
        Me.txt2ndDigit.Margin = New System.Windows.Forms.Padding(4)
        Me.txt2ndDigit.MaxLength = 4
        Me.txt2ndDigit.Name = "txt2ndDigit"
        Me.txt2ndDigit.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.NextCell})
        Me.txt2ndDigit.Size = New System.Drawing.Size(37, 25)
        Me.txt2ndDigit.TabIndex = 3
        Me.txt2ndDigit.TextVAlign = GrapeCity.Win.Input.AlignVertical.Far
        '
        'txt1stDigit
        '
        Me.txt1stDigit.ControlEffect = GrapeCity.Win.Input.ControlEffect.Default
        Me.txt1stDigit.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.[Default], System.Windows.Forms.FlatStyle.System)
        Me.txt1stDigit.Format = "9"
        Me.txt1stDigit.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txt1stDigit.Location = New System.Drawing.Point(33, 1)
        Me.txt1stDigit.Margin = New System.Windows.Forms.Padding(4)
        Me.txt1stDigit.MaxLength = 4
        Me.txt1stDigit.Name = "txt1stDigit"
        Me.txt1stDigit.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.NextCell})
        Me.txt1stDigit.Size = New System.Drawing.Size(37, 25)
        Me.txt1stDigit.TabIndex = 2
        Me.txt1stDigit.TextVAlign = GrapeCity.Win.Input.AlignVertical.Far
        '
        'txtCheckDigit
        '
        Me.txtCheckDigit.ControlEffect = GrapeCity.Win.Input.ControlEffect.Default
        Me.txtCheckDigit.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.[Default], System.Windows.Forms.FlatStyle.System)
        Me.txtCheckDigit.Format = "9"
        Me.txtCheckDigit.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCheckDigit.Location = New System.Drawing.Point(17, 1)
        Me.txtCheckDigit.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCheckDigit.MaxLength = 1
        Me.txtCheckDigit.Name = "txtCheckDigit"
        Me.txtCheckDigit.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.NextCell})
        Me.txtCheckDigit.Size = New System.Drawing.Size(17, 25)
        Me.txtCheckDigit.TabIndex = 1
        Me.txtCheckDigit.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Far
        Me.txtCheckDigit.TextVAlign = GrapeCity.Win.Input.AlignVertical.Far
        '
        'txtGuide
        '
        Me.txtGuide.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtGuide.ControlEffect = GrapeCity.Win.Input.ControlEffect.Default
        Me.txtGuide.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.[Default], False, GrapeCity.Win.Input.Visibility.[Default], System.Windows.Forms.FlatStyle.System)
        Me.txtGuide.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtGuide.Location = New System.Drawing.Point(1, 1)
        Me.txtGuide.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGuide.MaxLength = 1
        Me.txtGuide.Name = "txtGuide"
        Me.txtGuide.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.NextCell})
        Me.txtGuide.Size = New System.Drawing.Size(17, 25)
        Me.txtGuide.TabIndex = 0
        Me.txtGuide.TabStop = False
        '
        'JalnorexHojinNumberEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txt3rdDigit)
        Me.Controls.Add(Me.txt2ndDigit)
        Me.Controls.Add(Me.txt1stDigit)
        Me.Controls.Add(Me.txtCheckDigit)
        Me.Controls.Add(Me.txtGuide)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "JalnorexHojinNumberEditor"
        Me.Size = New System.Drawing.Size(143, 27)
        CType(Me.txt3rdDigit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txt2ndDigit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txt1stDigit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCheckDigit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGuide, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtGuide As Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl
    Friend WithEvents txtCheckDigit As Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl
    Friend WithEvents txt1stDigit As Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl
    Friend WithEvents txt2ndDigit As Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl
    Friend WithEvents txt3rdDigit As Jalnorex.Pap05.Framework.UI.JalnorexTextEditorForUserControl

End Class
