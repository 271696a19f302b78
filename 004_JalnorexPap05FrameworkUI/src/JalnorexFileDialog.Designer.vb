<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexFileDialog
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents columnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents columnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents columnHeader3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents columnHeader4 As System.Windows.Forms.ColumnHeader

	' 注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
	' Windows フォーム デザイナを使用して変更できます。  
	' コード エディタを使って変更しないでください。
	Friend WithEvents imageList1 As System.Windows.Forms.ImageList
	Friend WithEvents imageList2 As System.Windows.Forms.ImageList
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	Friend WithEvents lstFile As System.Windows.Forms.ListView
	Friend WithEvents gpbSave As System.Windows.Forms.GroupBox
	Friend WithEvents rdoMyDocument As System.Windows.Forms.RadioButton
	Friend WithEvents txtFile As System.Windows.Forms.TextBox
	Friend WithEvents lblFile As System.Windows.Forms.Label
	Friend WithEvents lblType As System.Windows.Forms.Label
	Friend WithEvents btnParent As System.Windows.Forms.Button
	Friend WithEvents btnNew As System.Windows.Forms.Button
	Friend WithEvents rdoLocalDrive As System.Windows.Forms.RadioButton
	Friend WithEvents cboType As System.Windows.Forms.ComboBox
	Friend WithEvents lblFolder As System.Windows.Forms.Label
	Friend WithEvents txtFolder As System.Windows.Forms.TextBox
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
	Friend WithEvents mnuNameChange As System.Windows.Forms.MenuItem
	Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使用して変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexFileDialog))
		Me.lstFile = New System.Windows.Forms.ListView
		Me.columnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.columnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.columnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.columnHeader4 = New System.Windows.Forms.ColumnHeader
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.mnuPaste = New System.Windows.Forms.MenuItem
		Me.mnuCut = New System.Windows.Forms.MenuItem
		Me.mnuCopy = New System.Windows.Forms.MenuItem
		Me.MenuItem4 = New System.Windows.Forms.MenuItem
		Me.mnuDelete = New System.Windows.Forms.MenuItem
		Me.MenuItem6 = New System.Windows.Forms.MenuItem
		Me.mnuNewFolder = New System.Windows.Forms.MenuItem
		Me.mnuNameChange = New System.Windows.Forms.MenuItem
		Me.imageList2 = New System.Windows.Forms.ImageList(Me.components)
		Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.gpbSave = New System.Windows.Forms.GroupBox
		Me.rdoLocalDrive = New System.Windows.Forms.RadioButton
		Me.rdoMyDocument = New System.Windows.Forms.RadioButton
		Me.txtFile = New System.Windows.Forms.TextBox
		Me.btnOk = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.lblFile = New System.Windows.Forms.Label
		Me.lblType = New System.Windows.Forms.Label
		Me.btnParent = New System.Windows.Forms.Button
		Me.btnNew = New System.Windows.Forms.Button
		Me.cboType = New System.Windows.Forms.ComboBox
		Me.lblFolder = New System.Windows.Forms.Label
		Me.txtFolder = New System.Windows.Forms.TextBox
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher
		Me.gpbSave.SuspendLayout()
		CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'lstFile
		'
		Me.lstFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.lstFile.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lstFile.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeader1, Me.columnHeader2, Me.columnHeader3, Me.columnHeader4})
		Me.lstFile.ContextMenu = Me.ContextMenu1
		Me.lstFile.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.lstFile.LargeImageList = Me.imageList2
		Me.lstFile.Location = New System.Drawing.Point(10, 56)
		Me.lstFile.Name = "lstFile"
		Me.lstFile.Size = New System.Drawing.Size(600, 224)
		Me.lstFile.SmallImageList = Me.imageList1
		Me.lstFile.TabIndex = 4
		Me.lstFile.UseCompatibleStateImageBehavior = False
		Me.lstFile.View = System.Windows.Forms.View.Details
		'
		'columnHeader1
		'
		Me.columnHeader1.Text = "名前"
		Me.columnHeader1.Width = 275
		'
		'columnHeader2
		'
		Me.columnHeader2.Text = "サイズ"
		Me.columnHeader2.Width = 90
		'
		'columnHeader3
		'
		Me.columnHeader3.Text = "種類"
		Me.columnHeader3.Width = 120
		'
		'columnHeader4
		'
		Me.columnHeader4.Text = "更新日時"
		Me.columnHeader4.Width = 115
		'
		'ContextMenu1
		'
		Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPaste, Me.mnuCut, Me.mnuCopy, Me.MenuItem4, Me.mnuDelete, Me.MenuItem6, Me.mnuNewFolder, Me.mnuNameChange})
		'
		'mnuPaste
		'
		Me.mnuPaste.Enabled = False
		Me.mnuPaste.Index = 0
		Me.mnuPaste.Text = "貼り付け"
		'
		'mnuCut
		'
		Me.mnuCut.Index = 1
		Me.mnuCut.Text = "切り取り"
		'
		'mnuCopy
		'
		Me.mnuCopy.Index = 2
		Me.mnuCopy.Text = "コピー"
		'
		'MenuItem4
		'
		Me.MenuItem4.Index = 3
		Me.MenuItem4.Text = "-"
		'
		'mnuDelete
		'
		Me.mnuDelete.Index = 4
		Me.mnuDelete.Text = "削除"
		'
		'MenuItem6
		'
		Me.MenuItem6.Index = 5
		Me.MenuItem6.Text = "-"
		'
		'mnuNewFolder
		'
		Me.mnuNewFolder.Index = 6
		Me.mnuNewFolder.Text = "新しいフォルダの作成"
		'
		'mnuNameChange
		'
		Me.mnuNameChange.Index = 7
		Me.mnuNameChange.Text = "名前の変更"
		'
		'imageList2
		'
		Me.imageList2.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
		Me.imageList2.TransparentColor = System.Drawing.Color.Transparent
		Me.imageList2.Images.SetKeyName(0, "")
		Me.imageList2.Images.SetKeyName(1, "")
		'
		'imageList1
		'
		Me.imageList1.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
		Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.imageList1.Images.SetKeyName(0, "")
		Me.imageList1.Images.SetKeyName(1, "")
		Me.imageList1.Images.SetKeyName(2, "")
		Me.imageList1.Images.SetKeyName(3, "")
		Me.imageList1.Images.SetKeyName(4, "")
		Me.imageList1.Images.SetKeyName(5, "")
		'
		'gpbSave
		'
		Me.gpbSave.Controls.Add(Me.rdoLocalDrive)
		Me.gpbSave.Controls.Add(Me.rdoMyDocument)
		Me.gpbSave.Location = New System.Drawing.Point(10, 11)
		Me.gpbSave.Name = "gpbSave"
		Me.gpbSave.Size = New System.Drawing.Size(334, 40)
		Me.gpbSave.TabIndex = 1
		Me.gpbSave.TabStop = False
		Me.gpbSave.Text = "保存先"
		'
		'rdoLocalDrive
		'
		Me.rdoLocalDrive.Location = New System.Drawing.Point(176, 14)
		Me.rdoLocalDrive.Name = "rdoLocalDrive"
		Me.rdoLocalDrive.Size = New System.Drawing.Size(136, 24)
		Me.rdoLocalDrive.TabIndex = 2
		Me.rdoLocalDrive.Text = "ローカルＰＣのドライブ"
		'
		'rdoMyDocument
		'
		Me.rdoMyDocument.Location = New System.Drawing.Point(24, 14)
		Me.rdoMyDocument.Name = "rdoMyDocument"
		Me.rdoMyDocument.Size = New System.Drawing.Size(144, 24)
		Me.rdoMyDocument.TabIndex = 1
		Me.rdoMyDocument.Text = "サーバのマイドキュメント"
		'
		'txtFile
		'
		Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFile.Location = New System.Drawing.Point(116, 311)
		Me.txtFile.Name = "txtFile"
		Me.txtFile.Size = New System.Drawing.Size(385, 19)
		Me.txtFile.TabIndex = 6
		'
		'btnOk
		'
		Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOk.Location = New System.Drawing.Point(531, 288)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(80, 23)
		Me.btnOk.TabIndex = 8
		Me.btnOk.Text = "開く"
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(531, 320)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 23)
		Me.btnCancel.TabIndex = 9
		Me.btnCancel.Text = "キャンセル"
		'
		'lblFile
		'
		Me.lblFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblFile.Location = New System.Drawing.Point(28, 311)
		Me.lblFile.Name = "lblFile"
		Me.lblFile.Size = New System.Drawing.Size(64, 23)
		Me.lblFile.TabIndex = 14
		Me.lblFile.Text = "ファイル名"
		'
		'lblType
		'
		Me.lblType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblType.Location = New System.Drawing.Point(28, 335)
		Me.lblType.Name = "lblType"
		Me.lblType.Size = New System.Drawing.Size(76, 23)
		Me.lblType.TabIndex = 15
		Me.lblType.Text = "ファイルの種類"
		'
		'btnParent
		'
		Me.btnParent.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.btnParent.Image = New System.Drawing.Bitmap(16, 16)
		Me.btnParent.Location = New System.Drawing.Point(355, 30)
		Me.btnParent.Name = "btnParent"
		Me.btnParent.Size = New System.Drawing.Size(26, 20)
		Me.btnParent.TabIndex = 2
		Me.ToolTip1.SetToolTip(Me.btnParent, "１つ上のフォルダへ")
		'
		'btnNew
		'
		Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.btnNew.Image = New System.Drawing.Bitmap(16, 16)
		Me.btnNew.Location = New System.Drawing.Point(385, 30)
		Me.btnNew.Name = "btnNew"
		Me.btnNew.Size = New System.Drawing.Size(26, 20)
		Me.btnNew.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.btnNew, "新しいフォルダの作成")
		'
		'cboType
		'
		Me.cboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboType.Location = New System.Drawing.Point(116, 335)
		Me.cboType.Name = "cboType"
		Me.cboType.Size = New System.Drawing.Size(385, 20)
		Me.cboType.TabIndex = 7
		'
		'lblFolder
		'
		Me.lblFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblFolder.Location = New System.Drawing.Point(28, 288)
		Me.lblFolder.Name = "lblFolder"
		Me.lblFolder.Size = New System.Drawing.Size(76, 23)
		Me.lblFolder.TabIndex = 20
		Me.lblFolder.Text = "ファイルの場所"
		'
		'txtFolder
		'
		Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFolder.Location = New System.Drawing.Point(116, 288)
		Me.txtFolder.Name = "txtFolder"
		Me.txtFolder.ReadOnly = True
		Me.txtFolder.Size = New System.Drawing.Size(385, 19)
		Me.txtFolder.TabIndex = 5
		'
		'ToolTip1
		'
		Me.ToolTip1.AutoPopDelay = 5000
		Me.ToolTip1.InitialDelay = 300
		Me.ToolTip1.ReshowDelay = 100
		'
		'FileSystemWatcher1
		'
		Me.FileSystemWatcher1.EnableRaisingEvents = True
		Me.FileSystemWatcher1.SynchronizingObject = Me
		'
		'JalnorexFileDialog
		'
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(622, 366)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.txtFolder)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnParent)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.gpbSave)
        Me.Controls.Add(Me.lstFile)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(630, 400)
        Me.Name = "JalnorexFileDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ファイルダイアログ"
        Me.gpbSave.ResumeLayout(False)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Protected WithEvents btnOk As System.Windows.Forms.Button

	Protected WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents mnuNewFolder As System.Windows.Forms.MenuItem
End Class
