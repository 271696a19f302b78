<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkGraphBase
#Region " Windows フォーム デザイナで生成されたコード "

    'フォームをオーバーライドしてコンポーネントの一覧をクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    '
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.JalnorexStatusBar1 = New Framework.UI.JalnorexStatusBar()
        Me.JalnorexFunctionControl1 = New Framework.UI.JalnorexFunctionControl()
        Me.JalnorexHeaderControl1 = New Framework.UI.JalnorexHeaderControl()
        Me.pnlBase = New Framework.UI.JalnorexPanel()
        Me.pnlChartArea = New Framework.UI.JalnorexPanel()
        Me.pnlEditArea = New Framework.UI.JalnorexPanel()
        Me.pnlBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'JalnorexStatusBar1
        '
        Me.JalnorexStatusBar1.Location = New System.Drawing.Point(0, 674)
        Me.JalnorexStatusBar1.Name = "JalnorexStatusBar1"
        Me.JalnorexStatusBar1.Size = New System.Drawing.Size(1016, 22)
        Me.JalnorexStatusBar1.StatusPanelLoad = ""
        Me.JalnorexStatusBar1.TabIndex = 0
        '
        'JalnorexFunctionControl1
        '
        Me.JalnorexFunctionControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.JalnorexFunctionControl1.F10KeyText = "保存"
        Me.JalnorexFunctionControl1.F11KeyText = "呼出し"
        Me.JalnorexFunctionControl1.F12KeyText = "終了"
        Me.JalnorexFunctionControl1.F5KeyText = "編集"
        Me.JalnorexFunctionControl1.F9KeyText = "出力指示"
        Me.JalnorexFunctionControl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JalnorexFunctionControl1.Location = New System.Drawing.Point(0, 636)
        Me.JalnorexFunctionControl1.Name = "JalnorexFunctionControl1"
        Me.JalnorexFunctionControl1.Size = New System.Drawing.Size(1016, 38)
        Me.JalnorexFunctionControl1.TabIndex = 1
        Me.JalnorexFunctionControl1.TabStop = False
        '
        'JalnorexHeaderControl1
        '
        Me.JalnorexHeaderControl1.ActiveSubSystem = ""
        Me.JalnorexHeaderControl1.BackColor = System.Drawing.Color.White
        Me.JalnorexHeaderControl1.ColumnColor = System.Drawing.Color.White
        Me.JalnorexHeaderControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.JalnorexHeaderControl1.IsKanendo = False
        Me.JalnorexHeaderControl1.KanendoImage = Nothing
        Me.JalnorexHeaderControl1.KomonKubun = 1
        Me.JalnorexHeaderControl1.KomonName = ""
        Me.JalnorexHeaderControl1.KomonNumber = ""
        Me.JalnorexHeaderControl1.KubunColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.JalnorexHeaderControl1.Location = New System.Drawing.Point(0, 0)
        Me.JalnorexHeaderControl1.Name = "JalnorexHeaderControl1"
        Me.JalnorexHeaderControl1.NendoFrom = ""
        Me.JalnorexHeaderControl1.NendoTo = ""
        Me.JalnorexHeaderControl1.Size = New System.Drawing.Size(1016, 36)
        Me.JalnorexHeaderControl1.SubSystemColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.JalnorexHeaderControl1.TabIndex = 2
        Me.JalnorexHeaderControl1.TabStop = False
        '
        'pnlBase
        '
        Me.pnlBase.BackColor = System.Drawing.Color.White
        Me.pnlBase.Controls.Add(Me.pnlChartArea)
        Me.pnlBase.Controls.Add(Me.pnlEditArea)
        Me.pnlBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBase.Location = New System.Drawing.Point(0, 36)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.Size = New System.Drawing.Size(1016, 600)
        Me.pnlBase.TabIndex = 3
        '
        'pnlChartArea
        '
        Me.pnlChartArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChartArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlChartArea.Name = "pnlChartArea"
        Me.pnlChartArea.Size = New System.Drawing.Size(1016, 450)
        Me.pnlChartArea.TabIndex = 1
        '
        'pnlEditArea
        '
        Me.pnlEditArea.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlEditArea.Location = New System.Drawing.Point(0, 450)
        Me.pnlEditArea.Name = "pnlEditArea"
        Me.pnlEditArea.Size = New System.Drawing.Size(1016, 150)
        Me.pnlEditArea.TabIndex = 0
        '
        'frmFwkGraphBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(1016, 696)
        Me.Controls.Add(Me.pnlBase)
        Me.Controls.Add(Me.JalnorexHeaderControl1)
        Me.Controls.Add(Me.JalnorexFunctionControl1)
        Me.Controls.Add(Me.JalnorexStatusBar1)
        Me.Name = "frmFwkGraphBase"
        Me.pnlBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Protected WithEvents JalnorexStatusBar1 As JalnorexStatusBar

    Protected WithEvents JalnorexFunctionControl1 As JalnorexFunctionControl

    Protected WithEvents JalnorexHeaderControl1 As JalnorexHeaderControl

    Friend WithEvents pnlBase As JalnorexPanel

    Protected WithEvents pnlChartArea As JalnorexPanel

    Protected WithEvents pnlEditArea As JalnorexPanel

End Class
