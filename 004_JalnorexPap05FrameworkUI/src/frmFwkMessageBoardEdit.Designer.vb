Partial Class frmFwkMessageBoardEdit
    Inherits FormBase

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTitle As JalnorexLabel
    Friend WithEvents txtTitle As JalnorexTextEditor
    Friend WithEvents txtContents As JalnorexTextEditor
    Friend WithEvents lblContents As JalnorexLabel
    Friend WithEvents btnOK As JalnorexButton
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents chkJimushoName As JalnorexCheckEditor

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New JalnorexLabel
        Me.txtTitle = New JalnorexTextEditor
        Me.txtContents = New JalnorexTextEditor
        Me.lblContents = New JalnorexLabel
        Me.btnOK = New JalnorexButton
        Me.btnCancel = New JalnorexButton
        Me.chkJimushoName = New JalnorexCheckEditor
        CType(Me.txtTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtContents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkJimushoName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(16, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(50, 17)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "タイトル"
        '
        'txtTitle
        '
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitle.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.txtTitle.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), False, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTitle.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtTitle.Location = New System.Drawing.Point(16, 32)
        Me.txtTitle.MaxLength = 100
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.ScrollBarMode = CType(1, GrapeCity.Win.Input.ScrollBarMode)
        Me.txtTitle.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1, GrapeCity.Win.Input.KeyActions), CType(2, GrapeCity.Win.Input.KeyActions)})
        Me.txtTitle.Size = New System.Drawing.Size(328, 24)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.Text = "サーバ停止連絡"
        '
        'txtContents
        '
        Me.txtContents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContents.ControlEffect = CType(2, GrapeCity.Win.Input.ControlEffect)
        Me.txtContents.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), False, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtContents.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtContents.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtContents.Location = New System.Drawing.Point(16, 96)
        Me.txtContents.MaxLength = 334
        Me.txtContents.Multiline = True
        Me.txtContents.Name = "txtContents"
        Me.txtContents.ScrollBarMode = CType(1, GrapeCity.Win.Input.ScrollBarMode)
        Me.txtContents.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {CType(1, GrapeCity.Win.Input.KeyActions), CType(2, GrapeCity.Win.Input.KeyActions)})
        Me.txtContents.Size = New System.Drawing.Size(328, 128)
        Me.txtContents.TabIndex = 3
        Me.txtContents.Text = "８８８８８８８８８８９９９９９９９９９９1/20（土）終日　サーバの電源を落としますので、e-PAPは使用しないようにお願いいたします。８８８８８８８８８８９９９９９９９９９９８８８８８８８８８８９９９９９９９９９９８８８８８８８８８８９９９９９９９９９９８８８８８８８８８８９９９９９９９９９９１２３４５６７８９１２３４５６７"
        '
        'lblContents
        '
        Me.lblContents.AutoSize = True
        Me.lblContents.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblContents.Location = New System.Drawing.Point(16, 80)
        Me.lblContents.Name = "lblContents"
        Me.lblContents.Size = New System.Drawing.Size(36, 17)
        Me.lblContents.TabIndex = 2
        Me.lblContents.Text = "内容"
        '
        'btnOK
        '
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.Location = New System.Drawing.Point(152, 264)
        Me.btnOK.MoveShiftEnter = True
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 32)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(256, 264)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 32)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'chkJimushoName
        '
        Me.chkJimushoName.Location = New System.Drawing.Point(16, 240)
        Me.chkJimushoName.Name = "chkJimushoName"
        Me.chkJimushoName.Size = New System.Drawing.Size(192, 16)
        Me.chkJimushoName.TabIndex = 4
        Me.chkJimushoName.Text = "伝言内容に事務所名称を付ける"
        '
        'frmFwkMessageBoardEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(360, 310)
        Me.Controls.Add(Me.chkJimushoName)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtContents)
        Me.Controls.Add(Me.lblContents)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmFwkMessageBoardEdit"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "伝言登録"
        CType(Me.txtTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtContents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkJimushoName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
