Option Strict Off
Option Explicit On

Partial Class frmFwkInvitationList
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()>  _
	Public Sub New()
		MyBase.New()
		'この呼び出しはWindows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()>  _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
#End Region 
    Friend WithEvents btnOK As JalnorexButton
    Friend WithEvents btnCancel As JalnorexButton
	Friend WithEvents picInfoIcon As JalnorexPictureBox
	Friend WithEvents lblInfo As JalnorexLabel
    Friend WithEvents shtStandByPerson As JalnorexMultiRowSheetEx
    Friend WithEvents lblHelp As JalnorexLinkLabel
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkInvitationList))
        Dim SheetToolTipDataCollection1 As Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection = New Jalnorex.Pap05.Framework.Data.SheetToolTipDataCollection
        Me.btnOK = New JalnorexButton
        Me.btnCancel = New JalnorexButton
        Me.picInfoIcon = New JalnorexPictureBox
        Me.lblInfo = New JalnorexLabel
        Me.shtStandByPerson = New JalnorexMultiRowSheetEx
        Me.lblHelp = New JalnorexLinkLabel
        CType(Me.shtStandByPerson, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.Location = New System.Drawing.Point(256, 224)
        Me.btnOK.MoveShiftEnter = True
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(352, 224)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'picInfoIcon
        '
        Me.picInfoIcon.BorderShadowColor = System.Drawing.Color.Empty
        Me.picInfoIcon.Image = New System.Drawing.Bitmap(32, 32)
        Me.picInfoIcon.Location = New System.Drawing.Point(14, 13)
        Me.picInfoIcon.Name = "picInfoIcon"
        Me.picInfoIcon.Size = New System.Drawing.Size(32, 32)
        Me.picInfoIcon.TabIndex = 0
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(50, 22)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(390, 24)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "接続するユーザを選択してください。"
        '
        'shtStandByPerson
        '
        Me.shtStandByPerson.ActiveBorder = New GrapeCity.Win.ElTabelle.BorderLine(System.Drawing.Color.SteelBlue, GrapeCity.Win.ElTabelle.BorderLineStyle.Thin)
        Me.shtStandByPerson.CustomToolTipInfo = SheetToolTipDataCollection1
        Me.shtStandByPerson.Data = StandByPersonTemplate()
        Me.shtStandByPerson.EditType = GrapeCity.Win.ElTabelle.EditType.[ReadOnly]
        Me.shtStandByPerson.ExitOnArrows = True
        Me.shtStandByPerson.GrayAreaColor = System.Drawing.Color.White
        Me.shtStandByPerson.Location = New System.Drawing.Point(20, 56)
        Me.shtStandByPerson.Name = "shtStandByPerson"
        Me.shtStandByPerson.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.shtStandByPerson.SelectionType = GrapeCity.Win.ElTabelle.SelectionType.[Single]
        Me.shtStandByPerson.Size = New System.Drawing.Size(414, 152)
        Me.shtStandByPerson.TabIndex = 0
        Me.shtStandByPerson.ToolTipDisplayPositionLowerRate = New Decimal(New Integer() {0, 0, 0, 0})
        Me.shtStandByPerson.ViewMode = GrapeCity.Win.ElTabelle.MViewMode.Normal
        '
        'lblHelp
        '
        Me.lblHelp.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(9, 226)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(191, 22)
        Me.lblHelp.TabIndex = 3
        Me.lblHelp.TabStop = True
        Me.lblHelp.Text = "【ヘルプ】リモートコントロールとは"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmFwkInvitationList
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(450, 272)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.shtStandByPerson)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.picInfoIcon)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkInvitationList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "リモートコントロールユーザ一覧"
        CType(Me.shtStandByPerson, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
