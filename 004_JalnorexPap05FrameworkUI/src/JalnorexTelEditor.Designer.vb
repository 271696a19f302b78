<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexTelEditor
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

    'コンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャはコンポーネント デザイナで必要です。
    'コンポーネント デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.txtTel3 = New Jalnorex.Pap05.Framework.UI.JalnorexResultTextEditorForUserControl
        Me.lblTelKigo2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabelForUserControl
        Me.txtTel2 = New Jalnorex.Pap05.Framework.UI.JalnorexResultTextEditorForUserControl
        Me.lblTelKigo1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabelForUserControl
        Me.txtTel1 = New Jalnorex.Pap05.Framework.UI.JalnorexResultTextEditorForUserControl
        CType(Me.txtTel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtTel3
        '
        Me.txtTel3.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.txtTel3.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.None, False, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.txtTel3.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTel3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTel3.Location = New System.Drawing.Point(115, 0)
        Me.txtTel3.MaxLength = 4
        Me.txtTel3.Name = "txtTel3"
        Me.txtTel3.ReadOnly = True
        Me.txtTel3.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.TabNext, GrapeCity.Win.Input.KeyActions.TabPrev})
        Me.txtTel3.Size = New System.Drawing.Size(37, 20)
        Me.txtTel3.TabIndex = 4
        Me.txtTel3.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
        Me.txtTel3.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        '
        'lblTelKigo2
        '
        Appearance8.TextHAlignAsString = "Center"
        Appearance8.TextVAlignAsString = "Middle"
        Me.lblTelKigo2.Appearance = Appearance8
        Me.lblTelKigo2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTelKigo2.Location = New System.Drawing.Point(98, 0)
        Me.lblTelKigo2.Name = "lblTelKigo2"
        Me.lblTelKigo2.Size = New System.Drawing.Size(18, 20)
        Me.lblTelKigo2.TabIndex = 3
        Me.lblTelKigo2.Text = "-"
        '
        'txtTel2
        '
        Me.txtTel2.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.txtTel2.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.None, False, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.txtTel2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTel2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTel2.Location = New System.Drawing.Point(62, 0)
        Me.txtTel2.MaxLength = 4
        Me.txtTel2.Name = "txtTel2"
        Me.txtTel2.ReadOnly = True
        Me.txtTel2.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.TabNext, GrapeCity.Win.Input.KeyActions.TabPrev})
        Me.txtTel2.Size = New System.Drawing.Size(36, 20)
        Me.txtTel2.TabIndex = 2
        Me.txtTel2.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
        Me.txtTel2.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        '
        'lblTelKigo1
        '
        Appearance3.TextHAlignAsString = "Center"
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblTelKigo1.Appearance = Appearance3
        Me.lblTelKigo1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTelKigo1.Location = New System.Drawing.Point(45, 0)
        Me.lblTelKigo1.Name = "lblTelKigo1"
        Me.lblTelKigo1.Size = New System.Drawing.Size(18, 20)
        Me.lblTelKigo1.TabIndex = 1
        Me.lblTelKigo1.Text = "-"
        '
        'txtTel1
        '
        Me.txtTel1.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.txtTel1.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.None, False, GrapeCity.Win.Input.Visibility.Never, System.Windows.Forms.FlatStyle.System)
        Me.txtTel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTel1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTel1.Location = New System.Drawing.Point(0, 0)
        Me.txtTel1.MaxLength = 5
        Me.txtTel1.Name = "txtTel1"
        Me.txtTel1.ReadOnly = True
        Me.txtTel1.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.TabNext, GrapeCity.Win.Input.KeyActions.TabPrev})
        Me.txtTel1.Size = New System.Drawing.Size(45, 20)
        Me.txtTel1.TabIndex = 0
        Me.txtTel1.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
        Me.txtTel1.TextVAlign = GrapeCity.Win.Input.AlignVertical.Middle
        '
        'JalnorexTelEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.txtTel3)
        Me.Controls.Add(Me.lblTelKigo2)
        Me.Controls.Add(Me.txtTel2)
        Me.Controls.Add(Me.lblTelKigo1)
        Me.Controls.Add(Me.txtTel1)
        Me.Name = "JalnorexTelEditor"
        Me.Size = New System.Drawing.Size(153, 20)
        CType(Me.txtTel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents txtTel1 As JalnorexResultTextEditorForUserControl
    Public WithEvents lblTelKigo1 As JalnorexLabelForUserControl
    Public WithEvents txtTel2 As JalnorexResultTextEditorForUserControl
    Public WithEvents txtTel3 As JalnorexResultTextEditorForUserControl
    Public WithEvents lblTelKigo2 As JalnorexLabelForUserControl
End Class
