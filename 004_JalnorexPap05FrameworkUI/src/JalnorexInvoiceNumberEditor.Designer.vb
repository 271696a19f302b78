<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexInvoiceNumberEditor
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.txtInvoiceJigyosha = New JalnorexTextEditorForUserControl()
        Me.txtDigit = New JalnorexTextEditorForUserControl2()
        Me.linDigit1 = New JalnorexLine()
        Me.linDigit2 = New JalnorexLine()
        Me.linDigit3 = New JalnorexLine()
        Me.chkInvoiceJigyosha = New JalnorexCheckEditorForUserControl()
        CType(Me.txtInvoiceJigyosha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDigit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkInvoiceJigyosha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtInvoiceJigyosha
        '
        Me.txtInvoiceJigyosha.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtInvoiceJigyosha.ControlEffect = GrapeCity.Win.Input.ControlEffect.ZeroOpacity
        Me.txtInvoiceJigyosha.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.Auto, System.Windows.Forms.FlatStyle.System)
        Me.txtInvoiceJigyosha.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtInvoiceJigyosha.Location = New System.Drawing.Point(1, 19)
        Me.txtInvoiceJigyosha.Margin = New System.Windows.Forms.Padding(4)
        Me.txtInvoiceJigyosha.MaxLength = 1
        Me.txtInvoiceJigyosha.Name = "txtInvoiceJigyosha"
        Me.txtInvoiceJigyosha.ReadOnly = True
        Me.txtInvoiceJigyosha.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.FocusToNextControl, GrapeCity.Win.Input.KeyActions.FocusToPreviousControl})
        Me.txtInvoiceJigyosha.Size = New System.Drawing.Size(13, 20)
        Me.txtInvoiceJigyosha.TabIndex = 1
        Me.txtInvoiceJigyosha.TabStop = False
        Me.txtInvoiceJigyosha.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Center
        Me.txtInvoiceJigyosha.TextMargins = New GrapeCity.Win.Input.Margins(0, 1, 1, 1)
        Me.txtInvoiceJigyosha.TextVAlign = GrapeCity.Win.Input.AlignVertical.Center
        '
        'txtDigit
        '
        Me.txtDigit.ControlEffect = GrapeCity.Win.Input.ControlEffect.ZeroOpacity
        Me.txtDigit.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.Auto, System.Windows.Forms.FlatStyle.System)
        Me.txtDigit.Format = "9"
        Me.txtDigit.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDigit.Location = New System.Drawing.Point(12, 19)
        Me.txtDigit.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDigit.MaxLength = 13
        Me.txtDigit.Name = "txtDigit"
        Me.txtDigit.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.FocusToNextControl, GrapeCity.Win.Input.KeyActions.FocusToPreviousControl})
        Me.txtDigit.Size = New System.Drawing.Size(108, 20)
        Me.txtDigit.TabIndex = 2
        Me.txtDigit.TextMargins = New GrapeCity.Win.Input.Margins(0, 1, 1, 1)
        Me.txtDigit.TextVAlign = GrapeCity.Win.Input.AlignVertical.Center
        '
        'linDigit1
        '
        Me.linDigit1.LineColor = System.Drawing.Color.SteelBlue
        Me.linDigit1.LineType = JalnorexLine.LineTypes.Vertical
        Me.linDigit1.Location = New System.Drawing.Point(20, 19)
        Me.linDigit1.Name = "linDigit1"
        Me.linDigit1.Size = New System.Drawing.Size(1, 20)
        Me.linDigit1.TabIndex = 6
        Me.linDigit1.TabStop = False
        '
        'linDigit2
        '
        Me.linDigit2.LineColor = System.Drawing.Color.SteelBlue
        Me.linDigit2.LineType = JalnorexLine.LineTypes.Vertical
        Me.linDigit2.Location = New System.Drawing.Point(52, 19)
        Me.linDigit2.Name = "linDigit2"
        Me.linDigit2.Size = New System.Drawing.Size(1, 20)
        Me.linDigit2.TabIndex = 7
        Me.linDigit2.TabStop = False
        '
        'linDigit3
        '
        Me.linDigit3.LineColor = System.Drawing.Color.SteelBlue
        Me.linDigit3.LineType = JalnorexLine.LineTypes.Vertical
        Me.linDigit3.Location = New System.Drawing.Point(84, 19)
        Me.linDigit3.Name = "linDigit3"
        Me.linDigit3.Size = New System.Drawing.Size(1, 20)
        Me.linDigit3.TabIndex = 8
        Me.linDigit3.TabStop = False
        '
        'chkInvoiceJigyosha
        '
        appearance2.FontData.SizeInPoints = 9.0!
        Me.chkInvoiceJigyosha.Appearance = appearance2
        Me.chkInvoiceJigyosha.Location = New System.Drawing.Point(1, 1)
        Me.chkInvoiceJigyosha.Name = "chkInvoiceJigyosha"
        Me.chkInvoiceJigyosha.Size = New System.Drawing.Size(148, 22)
        Me.chkInvoiceJigyosha.TabIndex = 0
        Me.chkInvoiceJigyosha.Text = "適格請求書発行事業者"
        '
        'JalnorexInvoiceNumberEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.linDigit3)
        Me.Controls.Add(Me.linDigit2)
        Me.Controls.Add(Me.linDigit1)
        Me.Controls.Add(Me.txtDigit)
        Me.Controls.Add(Me.txtInvoiceJigyosha)
        Me.Controls.Add(Me.chkInvoiceJigyosha)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "JalnorexInvoiceNumberEditor"
        Me.Size = New System.Drawing.Size(149, 40)
        CType(Me.txtInvoiceJigyosha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDigit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkInvoiceJigyosha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents linDigit1 As JalnorexLine
    Public WithEvents linDigit2 As JalnorexLine
    Public WithEvents linDigit3 As JalnorexLine
    Public WithEvents txtInvoiceJigyosha As JalnorexTextEditorForUserControl
    Public WithEvents txtDigit As JalnorexTextEditorForUserControl2
    Public WithEvents chkInvoiceJigyosha As JalnorexCheckEditorForUserControl

End Class
