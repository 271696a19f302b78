<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexWebMenuButton
    Inherits System.Windows.Forms.UserControl

    'Control をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.components = New System.ComponentModel.Container
        Me.btnWebMenu = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.mnuWeb = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuItemSideMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.sepTodokedeOver = New System.Windows.Forms.ToolStripSeparator
        Me.mnuItemTodokede = New System.Windows.Forms.ToolStripMenuItem
        Me.sepLoungeOver = New System.Windows.Forms.ToolStripSeparator
        Me.mnuItemLounge = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeFAQ = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeOnePoint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeVideo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeVideoKihon = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeVideoKaisei = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeVideoBenri = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeVideoEtc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItemLoungeTecNews = New System.Windows.Forms.ToolStripMenuItem
        Me.sepRemoteChousaOver = New System.Windows.Forms.ToolStripSeparator
        Me.mnuItemRemoteChousa = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWeb.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnWebMenu
        '
        Me.btnWebMenu.AcceptsFocus = False
        Me.btnWebMenu.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnWebMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWebMenu.Location = New System.Drawing.Point(0, 0)
        Me.btnWebMenu.Name = "btnWebMenu"
        Me.btnWebMenu.Size = New System.Drawing.Size(78, 24)
        Me.btnWebMenu.TabIndex = 0
        Me.btnWebMenu.Text = "Webメニュー"
        Me.btnWebMenu.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'mnuWeb
        '
        Me.mnuWeb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemSideMenu, Me.sepTodokedeOver, Me.mnuItemTodokede, Me.sepLoungeOver, Me.mnuItemLounge, Me.mnuItemLoungeFAQ, Me.mnuItemLoungeOnePoint, Me.mnuItemLoungeVideo, Me.mnuItemLoungeTecNews, Me.sepRemoteChousaOver, Me.mnuItemRemoteChousa})
        Me.mnuWeb.Name = "mnuWeb"
        Me.mnuWeb.Size = New System.Drawing.Size(266, 220)
        '
        'mnuItemSideMenu
        '
        Me.mnuItemSideMenu.Name = "mnuItemSideMenu"
        Me.mnuItemSideMenu.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemSideMenu.Text = "サイドメニュー表示"
        '
        'sepTodokedeOver
        '
        Me.sepTodokedeOver.Name = "sepTodokedeOver"
        Me.sepTodokedeOver.Size = New System.Drawing.Size(262, 6)
        '
        'mnuItemTodokede
        '
        Me.mnuItemTodokede.Name = "mnuItemTodokede"
        Me.mnuItemTodokede.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemTodokede.Text = "届出フォーム"
        '
        'sepLoungeOver
        '
        Me.sepLoungeOver.Name = "sepLoungeOver"
        Me.sepLoungeOver.Size = New System.Drawing.Size(262, 6)
        '
        'mnuItemLounge
        '
        Me.mnuItemLounge.Name = "mnuItemLounge"
        Me.mnuItemLounge.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemLounge.Text = "ユーザーラウンジ"
        '
        'mnuItemLoungeFAQ
        '
        Me.mnuItemLoungeFAQ.Name = "mnuItemLoungeFAQ"
        Me.mnuItemLoungeFAQ.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemLoungeFAQ.Text = "ユーザーラウンジ よくある質問"
        '
        'mnuItemLoungeOnePoint
        '
        Me.mnuItemLoungeOnePoint.Name = "mnuItemLoungeOnePoint"
        Me.mnuItemLoungeOnePoint.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemLoungeOnePoint.Text = "ユーザーラウンジ ワンポイントアドバイス"
        '
        'mnuItemLoungeVideo
        '
        Me.mnuItemLoungeVideo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemLoungeVideoKihon, Me.mnuItemLoungeVideoKaisei, Me.mnuItemLoungeVideoBenri, Me.mnuItemLoungeVideoEtc})
        Me.mnuItemLoungeVideo.Name = "mnuItemLoungeVideo"
        Me.mnuItemLoungeVideo.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemLoungeVideo.Text = "ユーザーラウンジ 動画マニュアル"
        '
        'mnuItemLoungeVideoKihon
        '
        Me.mnuItemLoungeVideoKihon.Name = "mnuItemLoungeVideoKihon"
        Me.mnuItemLoungeVideoKihon.Size = New System.Drawing.Size(164, 22)
        Me.mnuItemLoungeVideoKihon.Text = "基本操作編"
        '
        'mnuItemLoungeVideoKaisei
        '
        Me.mnuItemLoungeVideoKaisei.Name = "mnuItemLoungeVideoKaisei"
        Me.mnuItemLoungeVideoKaisei.Size = New System.Drawing.Size(164, 22)
        Me.mnuItemLoungeVideoKaisei.Text = "改正・リリース編"
        '
        'mnuItemLoungeVideoBenri
        '
        Me.mnuItemLoungeVideoBenri.Name = "mnuItemLoungeVideoBenri"
        Me.mnuItemLoungeVideoBenri.Size = New System.Drawing.Size(164, 22)
        Me.mnuItemLoungeVideoBenri.Text = "便利機能・活用編"
        '
        'mnuItemLoungeVideoEtc
        '
        Me.mnuItemLoungeVideoEtc.Name = "mnuItemLoungeVideoEtc"
        Me.mnuItemLoungeVideoEtc.Size = New System.Drawing.Size(164, 22)
        Me.mnuItemLoungeVideoEtc.Text = "その他編"
        '
        'mnuItemLoungeTecNews
        '
        Me.mnuItemLoungeTecNews.Name = "mnuItemLoungeTecNews"
        Me.mnuItemLoungeTecNews.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemLoungeTecNews.Text = "ユーザーラウンジ テクニカルセンターニュース"
        '
        'sepRemoteChousaOver
        '
        Me.sepRemoteChousaOver.Name = "sepRemoteChousaOver"
        Me.sepRemoteChousaOver.Size = New System.Drawing.Size(262, 6)
        '
        'mnuItemRemoteChousa
        '
        Me.mnuItemRemoteChousa.Name = "mnuItemRemoteChousa"
        Me.mnuItemRemoteChousa.Size = New System.Drawing.Size(265, 22)
        Me.mnuItemRemoteChousa.Text = "リモート調査について"
        '
        'JalnorexWebMenuButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnWebMenu)
        Me.Name = "JalnorexWebMenuButton"
        Me.Size = New System.Drawing.Size(78, 24)
        Me.mnuWeb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnWebMenu As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents mnuWeb As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuItemSideMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepTodokedeOver As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuItemTodokede As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepLoungeOver As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuItemLounge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeFAQ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeOnePoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeVideoKihon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeVideoKaisei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeVideoBenri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeVideoEtc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemLoungeTecNews As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemRemoteChousa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepRemoteChousaOver As System.Windows.Forms.ToolStripSeparator

End Class
