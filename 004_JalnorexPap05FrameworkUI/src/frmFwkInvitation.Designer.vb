Imports Jalnorex.Pap05.Framework.Library
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkInvitation
    Inherits FormBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents picInfo As JalnorexPictureBox
    Friend WithEvents txtPassWord As JalnorexTextEditor
    Friend WithEvents btnOK As JalnorexButton
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents JalnorexGroupBox1 As JalnorexGroupBox
    Friend WithEvents lblHelp As JalnorexLinkLabel
    Friend WithEvents lblGuide2 As JalnorexLabel
    Friend WithEvents lblInfo As JalnorexLabel
    Friend WithEvents lblGuide1 As JalnorexLabel

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkInvitation))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.picInfo = New JalnorexPictureBox()
        Me.txtPassWord = New JalnorexTextEditor()
        Me.lblGuide2 = New JalnorexLabel()
        Me.btnOK = New JalnorexButton()
        Me.btnCancel = New JalnorexButton()
        Me.lblInfo = New JalnorexLabel()
        Me.lblHelp = New JalnorexLinkLabel()
        Me.lblGuide1 = New JalnorexLabel()
        Me.JalnorexGroupBox1 = New JalnorexGroupBox()
        CType(Me.txtPassWord, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JalnorexGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.JalnorexGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picInfo
        '
        Me.picInfo.BorderShadowColor = System.Drawing.Color.Empty
        Me.picInfo.Image = New System.Drawing.Bitmap(32, 32)
        Me.picInfo.Location = New System.Drawing.Point(14, 15)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(32, 32)
        Me.picInfo.TabIndex = 0
        '
        'txtPassWord
        '
        Me.txtPassWord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassWord.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Left, False, GrapeCity.Win.Input.Visibility.Auto, System.Windows.Forms.FlatStyle.System)
        Me.txtPassWord.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassWord.Location = New System.Drawing.Point(56, 88)
        Me.txtPassWord.MaxHistoryCount = 15
        Me.txtPassWord.MaxLength = 15
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.Submit, GrapeCity.Win.Input.KeyActions.FocusPreviousControl})
        Me.txtPassWord.Size = New System.Drawing.Size(312, 20)
        Me.txtPassWord.TabIndex = 2
        '
        'lblGuide2
        '
        Me.lblGuide2.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuide2.Location = New System.Drawing.Point(8, 8)
        Me.lblGuide2.Name = "lblGuide2"
        Me.lblGuide2.Size = New System.Drawing.Size(312, 48)
        Me.lblGuide2.TabIndex = 0
        Me.lblGuide2.Text = "OKを選択後、しばらくするとWindowsリモートアシス" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "タンスの画面が表示されますので、そ" &
            "の画面を表示" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "したままお待ちください。"
        Me.lblGuide2.WrapText = False
        '
        'btnOK
        '
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.Location = New System.Drawing.Point(216, 200)
        Me.btnOK.MoveShiftEnter = True
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(304, 200)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(56, 22)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(336, 64)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = "リモートコントロールを受けるために、今回の接続で利用" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "するパスワードを設定し、接続相手に" &
            "連絡してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（パスワードは接続する度に設定しますので、管理する" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "必要" &
            "はありません。）"
        Me.lblInfo.WrapText = False
        '
        'lblHelp
        '
        Me.lblHelp.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(7, 200)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(192, 22)
        Me.lblHelp.TabIndex = 3
        Me.lblHelp.TabStop = True
        Me.lblHelp.Text = "【ヘルプ】リモートコントロールとは"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGuide1
        '
        Me.lblGuide1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGuide1.Location = New System.Drawing.Point(54, 114)
        Me.lblGuide1.Name = "lblGuide1"
        Me.lblGuide1.Size = New System.Drawing.Size(328, 16)
        Me.lblGuide1.TabIndex = 9
        Me.lblGuide1.Text = "※変更する場合は、6文字以上15文字以下で入力してください。"
        Me.lblGuide1.WrapText = False
        '
        'JalnorexGroupBox1
        '
        Me.JalnorexGroupBox1.BorderStyle = CType((Infragistics.Win.Misc.GroupBoxBorderStyle.Raised Or Infragistics.Win.Misc.GroupBoxBorderStyle.ThemedNonClientArea), Infragistics.Win.Misc.GroupBoxBorderStyle)
        Appearance1.BorderColor = System.Drawing.Color.Blue
        Me.JalnorexGroupBox1.ContentAreaAppearance = Appearance1
        Me.JalnorexGroupBox1.Controls.Add(Me.lblGuide2)
        Appearance2.ForeColor = System.Drawing.Color.Blue
        Me.JalnorexGroupBox1.HeaderAppearance = Appearance2
        Me.JalnorexGroupBox1.Location = New System.Drawing.Point(48, 128)
        Me.JalnorexGroupBox1.Name = "JalnorexGroupBox1"
        Me.JalnorexGroupBox1.Size = New System.Drawing.Size(328, 64)
        Me.JalnorexGroupBox1.TabIndex = 10
        '
        'frmFwkInvitation
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(410, 240)
        Me.Controls.Add(Me.JalnorexGroupBox1)
        Me.Controls.Add(Me.lblGuide1)
        Me.Controls.Add(Me.txtPassWord)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.picInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkInvitation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "パスワード設定"
        CType(Me.txtPassWord, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JalnorexGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.JalnorexGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
