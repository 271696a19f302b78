Partial Class TreeInputBase
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

    ' Overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' クローズ時にプログレスバーを破棄する。
        If Me.prgWaitMsg IsNot Nothing Then
            Me.prgWaitMsg.Dispose()
        End If
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents JalnorexPanel1 As Jalnorex.Pap05.Framework.UI.JalnorexPanel
    Protected WithEvents pnlBaseFixedArea As Jalnorex.Pap05.Framework.UI.JalnorexPanel
    Protected WithEvents JalnorexGroupBox1 As Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
    Protected Friend WithEvents chkBaseMoveItem As Jalnorex.Pap05.Framework.UI.JalnorexCheckEditor
    Protected WithEvents pnlBaseTree As Jalnorex.Pap05.Framework.UI.JalnorexPanel
    Protected Friend WithEvents pnlBaseApp As Jalnorex.Pap05.Framework.UI.JalnorexPanel
    Protected Friend WithEvents uclBaseHeader As Jalnorex.Pap05.Framework.UI.JalnorexHeaderControl
    Protected Friend WithEvents uclBaseFunction As Jalnorex.Pap05.Framework.UI.JalnorexFunctionControl
    Protected Friend WithEvents treBase As Jalnorex.Pap05.Framework.UI.JalnorexTree
    Protected Friend WithEvents btnBaseMovePrevious As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Protected Friend WithEvents btnBaseMoveNext As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Protected Friend WithEvents treBaseSplitter As Jalnorex.Pap05.Framework.UI.JalnorexSplitter
    Protected Friend WithEvents JalnorexStatusBar1 As Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim override As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.uclBaseHeader = New Jalnorex.Pap05.Framework.UI.JalnorexHeaderControl()
        Me.uclBaseFunction = New Jalnorex.Pap05.Framework.UI.JalnorexFunctionControl()
        Me.JalnorexStatusBar1 = New Jalnorex.Pap05.Framework.UI.JalnorexStatusBar()
        Me.pnlBaseTree = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.treBase = New Jalnorex.Pap05.Framework.UI.JalnorexTree()
        Me.JalnorexPanel1 = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.btnBaseMovePrevious = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.chkBaseMoveItem = New Jalnorex.Pap05.Framework.UI.JalnorexCheckEditor()
        Me.btnBaseMoveNext = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.treBaseSplitter = New Jalnorex.Pap05.Framework.UI.JalnorexSplitter()
        Me.pnlBaseApp = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.pnlBaseFixedArea = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.JalnorexGroupBox1 = New Jalnorex.Pap05.Framework.UI.JalnorexGroupBox()
        Me.pnlBaseTree.SuspendLayout()
        CType(Me.treBase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.JalnorexPanel1.SuspendLayout()
        CType(Me.chkBaseMoveItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBaseFixedArea.SuspendLayout()
        CType(Me.JalnorexGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'uclBaseHeader
        '
        Me.uclBaseHeader.ActiveSubSystem = ""
        Me.uclBaseHeader.BackColor = System.Drawing.Color.White
        Me.uclBaseHeader.ColumnColor = System.Drawing.Color.White
        Me.uclBaseHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.uclBaseHeader.IsKanendo = False
        Me.uclBaseHeader.KanendoImage = Nothing
        Me.uclBaseHeader.KomonKubun = 1
        Me.uclBaseHeader.KomonName = ""
        Me.uclBaseHeader.KomonNumber = ""
        Me.uclBaseHeader.KubunColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.uclBaseHeader.Location = New System.Drawing.Point(0, 0)
        Me.uclBaseHeader.Name = "uclBaseHeader"
        Me.uclBaseHeader.NendoFrom = ""
        Me.uclBaseHeader.NendoTo = ""
        Me.uclBaseHeader.Size = New System.Drawing.Size(1016, 36)
        Me.uclBaseHeader.SubSystemColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.uclBaseHeader.TabIndex = 0
        Me.uclBaseHeader.TabStop = False
        '
        'uclBaseFunction
        '
        Me.uclBaseFunction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.uclBaseFunction.F10KeyText = "確認へ"
        Me.uclBaseFunction.F12KeyText = "終了"
        Me.uclBaseFunction.F2KeyText = "前へ"
        Me.uclBaseFunction.F3KeyText = "次へ"
        Me.uclBaseFunction.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.uclBaseFunction.Location = New System.Drawing.Point(0, 635)
        Me.uclBaseFunction.Name = "uclBaseFunction"
        Me.uclBaseFunction.SF12KeyText = "全終了"
        Me.uclBaseFunction.Size = New System.Drawing.Size(1016, 38)
        Me.uclBaseFunction.TabIndex = 2
        Me.uclBaseFunction.TabStop = False
        '
        'JalnorexStatusBar1
        '
        Me.JalnorexStatusBar1.Location = New System.Drawing.Point(0, 673)
        Me.JalnorexStatusBar1.Name = "JalnorexStatusBar1"
        Me.JalnorexStatusBar1.Size = New System.Drawing.Size(1016, 23)
        Me.JalnorexStatusBar1.StatusPanelLoad = ""
        Me.JalnorexStatusBar1.TabIndex = 3
        '
        'pnlBaseTree
        '
        Me.pnlBaseTree.Controls.Add(Me.treBase)
        Me.pnlBaseTree.Controls.Add(Me.JalnorexPanel1)
        Me.pnlBaseTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBaseTree.Location = New System.Drawing.Point(0, 36)
        Me.pnlBaseTree.Name = "pnlBaseTree"
        Me.pnlBaseTree.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlBaseTree.Size = New System.Drawing.Size(140, 599)
        Me.pnlBaseTree.TabIndex = 4
        '
        'treBase
        '
        Me.treBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treBase.HideSelection = False
        Me.treBase.Location = New System.Drawing.Point(3, 3)
        Me.treBase.Name = "treBase"
        override.SelectionType = CType(1, Infragistics.Win.UltraWinTree.SelectType)
        Me.treBase.Override = override
        Me.treBase.Size = New System.Drawing.Size(134, 489)
        Me.treBase.TabIndex = 0
        Me.treBase.TabStop = False
        Me.treBase.ViewStyle = CType(3, Infragistics.Win.UltraWinTree.ViewStyle)
        '
        'JalnorexPanel1
        '
        Me.JalnorexPanel1.Controls.Add(Me.btnBaseMovePrevious)
        Me.JalnorexPanel1.Controls.Add(Me.chkBaseMoveItem)
        Me.JalnorexPanel1.Controls.Add(Me.btnBaseMoveNext)
        Me.JalnorexPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.JalnorexPanel1.Location = New System.Drawing.Point(3, 492)
        Me.JalnorexPanel1.Name = "JalnorexPanel1"
        Me.JalnorexPanel1.Size = New System.Drawing.Size(134, 104)
        Me.JalnorexPanel1.TabIndex = 4
        '
        'btnBaseMovePrevious
        '
        Me.btnBaseMovePrevious.AcceptsFocus = False
        Me.btnBaseMovePrevious.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnBaseMovePrevious.Location = New System.Drawing.Point(20, 8)
        Me.btnBaseMovePrevious.Name = "btnBaseMovePrevious"
        Me.btnBaseMovePrevious.Size = New System.Drawing.Size(48, 23)
        Me.btnBaseMovePrevious.TabIndex = 2
        Me.btnBaseMovePrevious.TabStop = False
        Me.btnBaseMovePrevious.Text = "前へ"
        Me.btnBaseMovePrevious.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'chkBaseMoveItem
        '
        Me.chkBaseMoveItem.Enabled = False
        Me.chkBaseMoveItem.Location = New System.Drawing.Point(4, 40)
        Me.chkBaseMoveItem.Name = "chkBaseMoveItem"
        Me.chkBaseMoveItem.Size = New System.Drawing.Size(128, 24)
        Me.chkBaseMoveItem.TabIndex = 3
        Me.chkBaseMoveItem.TabStop = False
        Me.chkBaseMoveItem.Text = "チェックされている項目のみ移動する"
        Me.chkBaseMoveItem.Visible = False
        '
        'btnBaseMoveNext
        '
        Me.btnBaseMoveNext.AcceptsFocus = False
        Me.btnBaseMoveNext.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnBaseMoveNext.Location = New System.Drawing.Point(67, 8)
        Me.btnBaseMoveNext.Name = "btnBaseMoveNext"
        Me.btnBaseMoveNext.Size = New System.Drawing.Size(48, 23)
        Me.btnBaseMoveNext.TabIndex = 1
        Me.btnBaseMoveNext.TabStop = False
        Me.btnBaseMoveNext.Text = "次へ"
        Me.btnBaseMoveNext.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'treBaseSplitter
        '
        Me.treBaseSplitter.BackColor = System.Drawing.Color.Gray
        Me.treBaseSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.treBaseSplitter.Location = New System.Drawing.Point(140, 36)
        Me.treBaseSplitter.MinExtra = 400
        Me.treBaseSplitter.MinSize = 140
        Me.treBaseSplitter.Name = "treBaseSplitter"
        Me.treBaseSplitter.Size = New System.Drawing.Size(2, 599)
        Me.treBaseSplitter.TabIndex = 0
        Me.treBaseSplitter.TabStop = False
        '
        'pnlBaseApp
        '
        Me.pnlBaseApp.AutoScroll = True
        Me.pnlBaseApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBaseApp.Location = New System.Drawing.Point(142, 36)
        Me.pnlBaseApp.Name = "pnlBaseApp"
        Me.pnlBaseApp.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlBaseApp.Size = New System.Drawing.Size(874, 599)
        Me.pnlBaseApp.TabIndex = 6
        '
        'pnlBaseFixedArea
        '
        Me.pnlBaseFixedArea.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.pnlBaseFixedArea.Controls.Add(Me.JalnorexGroupBox1)
        Me.pnlBaseFixedArea.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBaseFixedArea.Location = New System.Drawing.Point(142, 635)
        Me.pnlBaseFixedArea.Name = "pnlBaseFixedArea"
        Me.pnlBaseFixedArea.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlBaseFixedArea.Size = New System.Drawing.Size(874, 0)
        Me.pnlBaseFixedArea.TabIndex = 7
        '
        'JalnorexGroupBox1
        '
        Me.JalnorexGroupBox1.ContentPadding.Bottom = 3
        Me.JalnorexGroupBox1.ContentPadding.Left = 3
        Me.JalnorexGroupBox1.ContentPadding.Right = 3
        Me.JalnorexGroupBox1.ContentPadding.Top = 3
        Me.JalnorexGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        appearance2.ForeColor = System.Drawing.Color.Blue
        Me.JalnorexGroupBox1.HeaderAppearance = appearance2
        Me.JalnorexGroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.JalnorexGroupBox1.Name = "JalnorexGroupBox1"
        Me.JalnorexGroupBox1.Size = New System.Drawing.Size(868, 0)
        Me.JalnorexGroupBox1.TabIndex = 0
        '
        'TreeInputBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(1016, 696)
        Me.Controls.Add(Me.pnlBaseApp)
        Me.Controls.Add(Me.pnlBaseFixedArea)
        Me.Controls.Add(Me.treBaseSplitter)
        Me.Controls.Add(Me.pnlBaseTree)
        Me.Controls.Add(Me.uclBaseHeader)
        Me.Controls.Add(Me.uclBaseFunction)
        Me.Controls.Add(Me.JalnorexStatusBar1)
        Me.Name = "TreeInputBase"
        Me.pnlBaseTree.ResumeLayout(False)
        CType(Me.treBase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.JalnorexPanel1.ResumeLayout(False)
        CType(Me.chkBaseMoveItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBaseFixedArea.ResumeLayout(False)
        CType(Me.JalnorexGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
