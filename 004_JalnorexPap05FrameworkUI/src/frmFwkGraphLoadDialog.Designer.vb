Partial Class frmFwkGraphLoadDialog
    Inherits FormBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As Jalnorex.Pap05.Framework.UI.JalnorexButton

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    Friend WithEvents WorkBook1 As GrapeCity.Win.ElTabelle.WorkBook
    Friend WithEvents JalnorexStatusBar1 As Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
    Friend WithEvents btnLoad As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnDelete As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents shtMain As Jalnorex.Pap05.Framework.UI.JalnorexSheetEx
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim CustomToolTipInfo1 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkGraphLoadDialog))
        Me.btnLoad = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.WorkBook1 = New GrapeCity.Win.ElTabelle.WorkBook
        Me.shtMain = New Jalnorex.Pap05.Framework.UI.JalnorexSheetEx
        Me.JalnorexStatusBar1 = New Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
        Me.btnDelete = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.WorkBook1.SuspendLayout()
        CType(Me.shtMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnLoad
        '
        Me.btnLoad.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnLoad.ExecuteEnterClick = False
        Me.btnLoad.Location = New System.Drawing.Point(364, 288)
        Me.btnLoad.MoveShiftEnter = True
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(75, 28)
        Me.btnLoad.TabIndex = 1
        Me.btnLoad.Text = "開く"
        Me.btnLoad.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Location = New System.Drawing.Point(444, 288)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'WorkBook1
        '
        Me.WorkBook1.Controls.Add(Me.shtMain)
        Me.WorkBook1.Location = New System.Drawing.Point(32, 28)
        Me.WorkBook1.Name = "WorkBook1"
        Me.WorkBook1.ProcessTabKey = False
        Me.WorkBook1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.WorkBook1.ShowTabs = False
        Me.WorkBook1.Size = New System.Drawing.Size(488, 236)
        Me.WorkBook1.TabFont = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WorkBook1.TabIndex = 0
        '
        'shtMain
        '
        Me.shtMain.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.shtMain.CustomToolTipInfo = CustomToolTipInfo1
        Me.shtMain.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"名称", "バージョン", "保存日", "ステータス"}, New Integer() {200, 70, 110, 70})
        Me.shtMain.EnterMoveDirection = Jalnorex.Pap05.Framework.UI.JalnorexSheetEx.Direction.Vertical
        Me.shtMain.FocusBackColor = System.Drawing.Color.White
        Me.shtMain.HoldBackColor = System.Drawing.Color.Empty
        Me.shtMain.HoldForeColor = System.Drawing.Color.Empty
        Me.shtMain.Location = New System.Drawing.Point(2, 2)
        Me.shtMain.Name = "shtMain"
        Me.shtMain.Size = New System.Drawing.Size(467, 232)
        Me.shtMain.TabIndex = 0
        Me.shtMain.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'JalnorexStatusBar1
        '
        Me.JalnorexStatusBar1.Location = New System.Drawing.Point(0, 330)
        Me.JalnorexStatusBar1.Name = "JalnorexStatusBar1"
        Me.JalnorexStatusBar1.Size = New System.Drawing.Size(548, 22)
        Me.JalnorexStatusBar1.StatusPanelLoad = ""
        Me.JalnorexStatusBar1.TabIndex = 7
        '
        'btnDelete
        '
        Me.btnDelete.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnDelete.Location = New System.Drawing.Point(32, 288)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 28)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'frmFwkGraphLoadDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.ClientSize = New System.Drawing.Size(548, 352)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.WorkBook1)
        Me.Controls.Add(Me.JalnorexStatusBar1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFwkGraphLoadDialog"
        Me.Text = "グラフ呼出し"
        Me.WorkBook1.ResumeLayout(False)
        CType(Me.shtMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
