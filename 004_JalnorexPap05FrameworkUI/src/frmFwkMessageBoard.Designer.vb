<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkMessageBoard
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer


    Friend WithEvents WorkBook1 As GrapeCity.Win.ElTabelle.WorkBook
    Friend WithEvents btnRegistry As JalnorexButton
    Friend WithEvents btnUpdate As JalnorexButton
    Friend WithEvents btnDelete As JalnorexButton
    Friend WithEvents btnClose As JalnorexButton
    Friend WithEvents chkAllMessage As JalnorexCheckEditor
    Friend WithEvents lblHelp As JalnorexLinkLabel
    Friend WithEvents shtMessageBoard As JalnorexSheetEx

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkMessageBoard))
        Dim SheetToolTipData1 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection
        Me.WorkBook1 = New GrapeCity.Win.ElTabelle.WorkBook
        Me.shtMessageBoard = New JalnorexSheetEx
        Me.chkAllMessage = New JalnorexCheckEditor
        Me.btnRegistry = New JalnorexButton
        Me.btnUpdate = New JalnorexButton
        Me.btnDelete = New JalnorexButton
        Me.btnClose = New JalnorexButton
        Me.lblHelp = New JalnorexLinkLabel
        Me.WorkBook1.SuspendLayout()
        CType(Me.shtMessageBoard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAllMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WorkBook1
        '
        Me.WorkBook1.AllowTabsResize = False
        Me.WorkBook1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.WorkBook1.Controls.Add(Me.shtMessageBoard)
        Me.WorkBook1.Location = New System.Drawing.Point(16, 16)
        Me.WorkBook1.Name = "WorkBook1"
        Me.WorkBook1.ProcessTabKey = False
        Me.WorkBook1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.WorkBook1.ShowTabs = False
        Me.WorkBook1.Size = New System.Drawing.Size(547, 202)
        Me.WorkBook1.TabFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WorkBook1.TabIndex = 0
        '
        'shtMessageBoard
        '
        Me.shtMessageBoard.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.shtMessageBoard.CustomToolTipInfo = SheetToolTipData1
        Me.shtMessageBoard.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"既読", "新着", "日付", "タイトル", "内容", ""}, New Integer() {25, 40, 45, 160, 250, 0}, New GrapeCity.Win.ElTabelle.Editors.GridEditor() {New GrapeCity.Win.ElTabelle.Editors.CheckBoxEditor})
        Me.shtMessageBoard.HoldBackColor = System.Drawing.Color.Empty
        Me.shtMessageBoard.HoldForeColor = System.Drawing.Color.Empty
        Me.shtMessageBoard.IsUseCustomToolTipInfo = True
        Me.shtMessageBoard.Location = New System.Drawing.Point(2, 2)
        Me.shtMessageBoard.Name = "shtMessageBoard"
        Me.shtMessageBoard.Size = New System.Drawing.Size(526, 198)
        Me.shtMessageBoard.TabIndex = 0
        Me.shtMessageBoard.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {7, 0, 0, 65536})
        Me.shtMessageBoard.UseToolTip = True
        '
        'chkAllMessage
        '
        Me.chkAllMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllMessage.Location = New System.Drawing.Point(16, 240)
        Me.chkAllMessage.Name = "chkAllMessage"
        Me.chkAllMessage.Size = New System.Drawing.Size(120, 16)
        Me.chkAllMessage.TabIndex = 5
        Me.chkAllMessage.Text = "全ての伝言を表示"
        '
        'btnRegistry
        '
        Me.btnRegistry.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegistry.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnRegistry.ExecuteEnterClick = False
        Me.btnRegistry.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRegistry.Location = New System.Drawing.Point(192, 232)
        Me.btnRegistry.MoveShiftEnter = True
        Me.btnRegistry.Name = "btnRegistry"
        Me.btnRegistry.Size = New System.Drawing.Size(80, 32)
        Me.btnRegistry.TabIndex = 1
        Me.btnRegistry.Text = "登録"
        Me.btnRegistry.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnUpdate.ExecuteEnterClick = False
        Me.btnUpdate.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUpdate.Location = New System.Drawing.Point(288, 232)
        Me.btnUpdate.MoveShiftEnter = True
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(80, 32)
        Me.btnUpdate.TabIndex = 2
        Me.btnUpdate.Text = "訂正"
        Me.btnUpdate.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnDelete.ExecuteEnterClick = False
        Me.btnDelete.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(384, 232)
        Me.btnDelete.MoveShiftEnter = True
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 32)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnClose.ExecuteEnterClick = False
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(480, 232)
        Me.btnClose.MoveShiftEnter = True
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 32)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblHelp
        '
        Me.lblHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHelp.AutoSize = True
        Me.lblHelp.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(16, 264)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(117, 14)
        Me.lblHelp.TabIndex = 6
        Me.lblHelp.TabStop = True
        Me.lblHelp.Text = "【ヘルプ】伝言板とは"
        '
        'frmFwkMessageBoard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.AutoScroll = False
        Me.ClientSize = New System.Drawing.Size(576, 294)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.btnRegistry)
        Me.Controls.Add(Me.chkAllMessage)
        Me.Controls.Add(Me.WorkBook1)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.MinimumSize = New System.Drawing.Size(584, 328)
        Me.Name = "frmFwkMessageBoard"
        Me.Text = "伝言一覧"
        Me.WorkBook1.ResumeLayout(False)
        CType(Me.shtMessageBoard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAllMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
