<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexQuickHelp
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント デザイナーをサポートします
    'このメソッドは、コンポーネント デザイナーが必要とするもので、削除しないでください。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    '   Windows フォーム デザイナーを使用して変更可能です。
    'コード エデイターを使って変更しないでください。

    Friend WithEvents JalnorexGroupBox1 As Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
    Friend WithEvents btnQuickHelp3 As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnQuickHelp4 As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnQuickHelp2 As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnQuickHelp1 As Jalnorex.Pap05.Framework.UI.JalnorexButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexQuickHelp))
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.JalnorexGroupBox1 = New Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
        Me.btnQuickHelp3 = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnQuickHelp4 = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnQuickHelp2 = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnQuickHelp1 = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        CType(Me.JalnorexGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.JalnorexGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'JalnorexGroupBox1
        '
        Me.JalnorexGroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(226, Byte), Integer))
        Appearance1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(161, Byte), Integer))
        Me.JalnorexGroupBox1.ContentAreaAppearance = Appearance1
        Me.JalnorexGroupBox1.Controls.Add(Me.btnQuickHelp3)
        Me.JalnorexGroupBox1.Controls.Add(Me.btnQuickHelp4)
        Me.JalnorexGroupBox1.Controls.Add(Me.btnQuickHelp2)
        Me.JalnorexGroupBox1.Controls.Add(Me.btnQuickHelp1)
        Me.JalnorexGroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance6.ForeColor = System.Drawing.Color.Blue
        Me.JalnorexGroupBox1.HeaderAppearance = Appearance6
        Me.JalnorexGroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.JalnorexGroupBox1.Name = "JalnorexGroupBox1"
        Me.JalnorexGroupBox1.Size = New System.Drawing.Size(652, 68)
        Me.JalnorexGroupBox1.TabIndex = 19
        Me.JalnorexGroupBox1.Text = "クイックヘルプ"
        '
        'btnQuickHelp3
        '
        Appearance2.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnQuickHelp3.Appearance = Appearance2
        Me.btnQuickHelp3.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnQuickHelp3.ExecuteEnterClick = False
        Me.btnQuickHelp3.Location = New System.Drawing.Point(331, 25)
        Me.btnQuickHelp3.Name = "btnQuickHelp3"
        Me.btnQuickHelp3.Size = New System.Drawing.Size(151, 28)
        Me.btnQuickHelp3.TabIndex = 2
        Me.btnQuickHelp3.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnQuickHelp4
        '
        Appearance3.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnQuickHelp4.Appearance = Appearance3
        Me.btnQuickHelp4.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnQuickHelp4.ExecuteEnterClick = False
        Me.btnQuickHelp4.Location = New System.Drawing.Point(489, 25)
        Me.btnQuickHelp4.Name = "btnQuickHelp4"
        Me.btnQuickHelp4.Size = New System.Drawing.Size(151, 28)
        Me.btnQuickHelp4.TabIndex = 3
        Me.btnQuickHelp4.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnQuickHelp2
        '
        Appearance4.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnQuickHelp2.Appearance = Appearance4
        Me.btnQuickHelp2.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnQuickHelp2.ExecuteEnterClick = False
        Me.btnQuickHelp2.Location = New System.Drawing.Point(173, 25)
        Me.btnQuickHelp2.Name = "btnQuickHelp2"
        Me.btnQuickHelp2.Size = New System.Drawing.Size(151, 28)
        Me.btnQuickHelp2.TabIndex = 1
        Me.btnQuickHelp2.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnQuickHelp1
        '
        Appearance5.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnQuickHelp1.Appearance = Appearance5
        Me.btnQuickHelp1.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnQuickHelp1.ExecuteEnterClick = False
        Me.btnQuickHelp1.Location = New System.Drawing.Point(15, 25)
        Me.btnQuickHelp1.Name = "btnQuickHelp1"
        Me.btnQuickHelp1.Size = New System.Drawing.Size(151, 28)
        Me.btnQuickHelp1.TabIndex = 0
        Me.btnQuickHelp1.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'JalnorexQuickHelp
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Controls.Add(Me.JalnorexGroupBox1)
        Me.Name = "JalnorexQuickHelp"
        Me.Size = New System.Drawing.Size(658, 72)
        CType(Me.JalnorexGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.JalnorexGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
