Partial Class JalnorexChart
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

    Public WithEvents chtControl As C1.Win.C1Chart.C1Chart
    Public WithEvents pnlChartParent As JalnorexPanel

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexChart))
        Me.chtControl = New C1.Win.C1Chart.C1Chart
        Me.pnlChartParent = New Jalnorex.Pap05.Framework.UI.JalnorexPanel
        CType(Me.chtControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlChartParent.SuspendLayout()
        Me.SuspendLayout()
        '
        'chtControl
        '
        Me.chtControl.BackColor = System.Drawing.Color.White
        Me.chtControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chtControl.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!)
        Me.chtControl.Location = New System.Drawing.Point(0, 0)
        Me.chtControl.Name = "chtControl"
        Me.chtControl.Size = New System.Drawing.Size(960, 600)
        Me.chtControl.TabIndex = 0
        '
        'pnlChartParent
        '
        Me.pnlChartParent.Controls.Add(Me.chtControl)
        Me.pnlChartParent.Location = New System.Drawing.Point(0, 0)
        Me.pnlChartParent.Name = "pnlChartParent"
        Me.pnlChartParent.Size = New System.Drawing.Size(960, 600)
        Me.pnlChartParent.TabIndex = 1
        '
        'JalnorexChart
        '
        Me.Controls.Add(Me.pnlChartParent)
        Me.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "JalnorexChart"
        Me.Size = New System.Drawing.Size(960, 600)
        CType(Me.chtControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlChartParent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
