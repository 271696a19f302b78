<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexFolderDialog
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexFolderDialog))
        Me.gpbSave = New System.Windows.Forms.GroupBox
        Me.rdoLocalDrive = New System.Windows.Forms.RadioButton
        Me.rdoMyDocument = New System.Windows.Forms.RadioButton
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuPaste = New System.Windows.Forms.MenuItem
        Me.mnuCut = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuNewFolder = New System.Windows.Forms.MenuItem
        Me.mnuNameChange = New System.Windows.Forms.MenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.treFolderList = New Jalnorex.Pap05.Framework.UI.JalnorexTree
        Me.gpbSave.SuspendLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.treFolderList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gpbSave
        '
        Me.gpbSave.Controls.Add(Me.rdoLocalDrive)
        Me.gpbSave.Controls.Add(Me.rdoMyDocument)
        Me.gpbSave.Location = New System.Drawing.Point(12, 12)
        Me.gpbSave.Name = "gpbSave"
        Me.gpbSave.Size = New System.Drawing.Size(334, 40)
        Me.gpbSave.TabIndex = 3
        Me.gpbSave.TabStop = False
        Me.gpbSave.Text = "フォルダを指定してください。"
        '
        'rdoLocalDrive
        '
        Me.rdoLocalDrive.Location = New System.Drawing.Point(176, 14)
        Me.rdoLocalDrive.Name = "rdoLocalDrive"
        Me.rdoLocalDrive.Size = New System.Drawing.Size(136, 24)
        Me.rdoLocalDrive.TabIndex = 1
        Me.rdoLocalDrive.Text = "ローカルＰＣのドライブ"
        '
        'rdoMyDocument
        '
        Me.rdoMyDocument.Checked = True
        Me.rdoMyDocument.Location = New System.Drawing.Point(24, 14)
        Me.rdoMyDocument.Name = "rdoMyDocument"
        Me.rdoMyDocument.Size = New System.Drawing.Size(144, 24)
        Me.rdoMyDocument.TabIndex = 0
        Me.rdoMyDocument.TabStop = True
        Me.rdoMyDocument.Text = "サーバのマイドキュメント"
        '
        'btnNew
        '
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnNew.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnNew.Location = New System.Drawing.Point(352, 30)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(26, 20)
        Me.btnNew.TabIndex = 4
        Me.btnNew.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnNew, "新しいフォルダの作成")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(317, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "キャンセル"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(231, 336)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(80, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "OK"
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
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 300
        Me.ToolTip1.ReshowDelay = 100
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.NotifyFilter = System.IO.NotifyFilters.DirectoryName
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'imageList1
        '
        Me.imageList1.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "Folder")
        Me.imageList1.Images.SetKeyName(1, "DataFile")
        Me.imageList1.Images.SetKeyName(2, "MyComputer")
        Me.imageList1.Images.SetKeyName(3, "FloppyDisk")
        Me.imageList1.Images.SetKeyName(4, "HDD/SSD")
        Me.imageList1.Images.SetKeyName(5, "ODD")
        '
        'treFolderList
        '
        Me.treFolderList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treFolderList.FullRowSelect = True
        Me.treFolderList.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.treFolderList.Location = New System.Drawing.Point(12, 58)
        Me.treFolderList.Name = "treFolderList"
        Me.treFolderList.Size = New System.Drawing.Size(385, 272)
        Me.treFolderList.TabIndex = 0
        '
        'JalnorexFolderDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(409, 377)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.treFolderList)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.gpbSave)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JalnorexFolderDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "フォルダダイアログ"
        Me.gpbSave.ResumeLayout(False)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.treFolderList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNameChange As System.Windows.Forms.MenuItem
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Protected WithEvents gpbSave As System.Windows.Forms.GroupBox
    Protected WithEvents rdoLocalDrive As System.Windows.Forms.RadioButton
    Protected WithEvents rdoMyDocument As System.Windows.Forms.RadioButton
    Protected WithEvents btnNew As System.Windows.Forms.Button
    Protected WithEvents treFolderList As JalnorexTree
    Protected WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Protected WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents imageList1 As System.Windows.Forms.ImageList
End Class
