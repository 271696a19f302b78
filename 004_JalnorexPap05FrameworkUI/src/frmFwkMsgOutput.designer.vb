<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkMsgOutput
    Inherits FormBase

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
        Me.txtBrowserText = New Jalnorex.Pap05.Framework.UI.JalnorexBrowser
        Me.txtText = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
        CType(Me.txtText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBrowserText
        '
        Me.txtBrowserText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBrowserText.Location = New System.Drawing.Point(0, 0)
        Me.txtBrowserText.MinimumSize = New System.Drawing.Size(20, 20)
        Me.txtBrowserText.Name = "txtBrowserText"
        Me.txtBrowserText.Size = New System.Drawing.Size(575, 441)
        Me.txtBrowserText.TabIndex = 1
        '
        'txtText
        '
        Me.txtText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtText.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.NotShown, System.Windows.Forms.FlatStyle.System)
        Me.txtText.FocusBackColor = System.Drawing.Color.White
        Me.txtText.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtText.Location = New System.Drawing.Point(0, 0)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ReadOnly = True
        Me.txtText.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.PreviousControl})
        Me.txtText.Size = New System.Drawing.Size(575, 441)
        Me.txtText.TabIndex = 3
        '
        'frmFwkMsgOutput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(575, 441)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.txtBrowserText)
        Me.Name = "frmFwkMsgOutput"
        Me.Text = "メッセージ"
        CType(Me.txtText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtBrowserText As Jalnorex.Pap05.Framework.UI.JalnorexBrowser
    Friend WithEvents txtText As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
End Class
