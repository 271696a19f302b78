<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexFixGuide
    Inherits System.Windows.Forms.UserControl

    'UserControl1 はコンポーネント コンストラクション用のフォーム コードをクリーン アップするために
    'Dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlConfirmArea As System.Windows.Forms.Panel
    Friend WithEvents GpbKoteiGuide As Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
    Friend WithEvents lblKoteiGuide As Jalnorex.Pap05.Framework.UI.JalnorexLabel

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.pnlConfirmArea = New System.Windows.Forms.Panel
        Me.GpbKoteiGuide = New Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
        Me.lblKoteiGuide = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        CType(Me.GpbKoteiGuide, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GpbKoteiGuide.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlConfirmArea
        '
        Me.pnlConfirmArea.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlConfirmArea.Location = New System.Drawing.Point(893, 1)
        Me.pnlConfirmArea.Name = "pnlConfirmArea"
        Me.pnlConfirmArea.Size = New System.Drawing.Size(130, 73)
        Me.pnlConfirmArea.TabIndex = 1
        '
        'GpbKoteiGuide
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.GpbKoteiGuide.ContentAreaAppearance = Appearance1
        Me.GpbKoteiGuide.ContentPadding.Bottom = 2
        Me.GpbKoteiGuide.ContentPadding.Left = 5
        Me.GpbKoteiGuide.ContentPadding.Right = 5
        Me.GpbKoteiGuide.ContentPadding.Top = 2
        Me.GpbKoteiGuide.Controls.Add(Me.lblKoteiGuide)
        Me.GpbKoteiGuide.Dock = System.Windows.Forms.DockStyle.Fill
        Appearance2.ForeColor = System.Drawing.Color.Blue
        Me.GpbKoteiGuide.HeaderAppearance = Appearance2
        Me.GpbKoteiGuide.Location = New System.Drawing.Point(1, 1)
        Me.GpbKoteiGuide.Name = "GpbKoteiGuide"
        Me.GpbKoteiGuide.Size = New System.Drawing.Size(892, 73)
        Me.GpbKoteiGuide.TabIndex = 2
        '
        'lblKoteiGuide
        '
        Me.lblKoteiGuide.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblKoteiGuide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblKoteiGuide.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKoteiGuide.Location = New System.Drawing.Point(8, 5)
        Me.lblKoteiGuide.Name = "lblKoteiGuide"
        Me.lblKoteiGuide.Size = New System.Drawing.Size(876, 63)
        Me.lblKoteiGuide.TabIndex = 0
        '
        'JalnorexFixGuide
        '
        Me.Controls.Add(GpbKoteiGuide)
        Me.Controls.Add(pnlConfirmArea)
        Me.Name = "JalnorexFixGuide"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(1024, 75)
        CType(Me.GpbKoteiGuide, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GpbKoteiGuide.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
