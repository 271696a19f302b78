Partial Class frmFwkGraphSaveDialog
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents JalnorexStatusBar1 As Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
    Friend WithEvents WorkBook1 As GrapeCity.Win.ElTabelle.WorkBook
    Friend WithEvents btnSave As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnCancel As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents JalnorexLabel1 As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents txtFileName As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents JalnorexLabel2 As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents shtMain As Jalnorex.Pap05.Framework.UI.JalnorexSheetEx
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim sheettooltipdatacollection1 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkGraphSaveDialog))
        Me.JalnorexStatusBar1 = New Jalnorex.Pap05.Framework.UI.JalnorexStatusBar
        Me.WorkBook1 = New GrapeCity.Win.ElTabelle.WorkBook
        Me.shtMain = New Jalnorex.Pap05.Framework.UI.JalnorexSheetEx
        Me.btnSave = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.JalnorexLabel1 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.txtFileName = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
        Me.JalnorexLabel2 = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.WorkBook1.SuspendLayout()
        CType(Me.shtMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'JalnorexStatusBar1
        '
        Me.JalnorexStatusBar1.Location = New System.Drawing.Point(0, 370)
        Me.JalnorexStatusBar1.Name = "JalnorexStatusBar1"
        Me.JalnorexStatusBar1.Size = New System.Drawing.Size(548, 22)
        Me.JalnorexStatusBar1.StatusPanelLoad = ""
        Me.JalnorexStatusBar1.TabIndex = 1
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
        Me.WorkBook1.TabIndex = 2
        '
        'shtMain
        '
        Me.shtMain.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.shtMain.CustomToolTipInfo = sheettooltipdatacollection1
        Me.shtMain.Data = New GrapeCity.Win.ElTabelle.SheetData(New String() {"名称", "バージョン", "保存日"}, New Integer() {220, 90, 130})
        Me.shtMain.EnterMoveDirection = Jalnorex.Pap05.Framework.UI.JalnorexSheetEx.Direction.Vertical
        Me.shtMain.FocusBackColor = System.Drawing.Color.White
        Me.shtMain.HoldBackColor = System.Drawing.Color.Empty
        Me.shtMain.HoldForeColor = System.Drawing.Color.Empty
        Me.shtMain.Location = New System.Drawing.Point(2, 2)
        Me.shtMain.Name = "shtMain"
        Me.shtMain.Size = New System.Drawing.Size(467, 232)
        Me.shtMain.TabIndex = 0
        Me.shtMain.TabStop = False
        Me.shtMain.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'btnSave
        '
        Me.btnSave.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnSave.ExecuteEnterClick = False
        Me.btnSave.Location = New System.Drawing.Point(364, 332)
        Me.btnSave.MoveShiftEnter = True
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 28)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "保存"
        Me.btnSave.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Location = New System.Drawing.Point(444, 332)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'JalnorexLabel1
        '
        Me.JalnorexLabel1.Location = New System.Drawing.Point(56, 280)
        Me.JalnorexLabel1.Name = "JalnorexLabel1"
        Me.JalnorexLabel1.Size = New System.Drawing.Size(128, 20)
        Me.JalnorexLabel1.TabIndex = 5
        Me.JalnorexLabel1.Text = "保存するファイル名"
        '
        'txtFileName
        '
        Me.txtFileName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFileName.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), False, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtFileName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtFileName.Location = New System.Drawing.Point(188, 276)
        Me.txtFileName.MaxLength = 40
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {Global.GrapeCity.Win.Input.KeyActions.MoveToNextControl, Global.GrapeCity.Win.Input.KeyActions.MoveToPreviousControl})
        Me.txtFileName.Size = New System.Drawing.Size(328, 24)
        Me.txtFileName.TabIndex = 0
        '
        'JalnorexLabel2
        '
        Me.JalnorexLabel2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JalnorexLabel2.Location = New System.Drawing.Point(240, 304)
        Me.JalnorexLabel2.Name = "JalnorexLabel2"
        Me.JalnorexLabel2.Size = New System.Drawing.Size(280, 16)
        Me.JalnorexLabel2.TabIndex = 7
        Me.JalnorexLabel2.Text = "※カッコ内の文字は入力できません。（ \ / : * ? "" < > | ）"
        '
        'frmFwkGraphSaveDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.ClientSize = New System.Drawing.Size(548, 392)
        Me.Controls.Add(Me.JalnorexLabel2)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.JalnorexLabel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.WorkBook1)
        Me.Controls.Add(Me.JalnorexStatusBar1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFwkGraphSaveDialog"
        Me.Text = "グラフの保存"
        Me.WorkBook1.ResumeLayout(False)
        CType(Me.shtMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFileName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
