<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkSubSystemPassword
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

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

    Friend WithEvents lblMidashi As Jalnorex.Pap05.Framework.UI.JalnorexLabel

    Public WithEvents txtPassword As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents btnOK As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnCancel As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents lblPassword As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents chkPassword As Jalnorex.Pap05.Framework.UI.JalnorexCheckEditor
    Friend WithEvents gpbPasswordLastUser As Jalnorex.Pap05.Framework.UI.JalnorexGroupBox
    Friend WithEvents lblUserIDMidashi As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblUserID As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblUserNameMidashi As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblUserName As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    '変更するには、Windows フォーム デザイナを使用してください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.lblMidashi = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.txtPassword = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.btnOK = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.lblPassword = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.chkPassword = New Jalnorex.Pap05.Framework.UI.JalnorexCheckEditor()
        Me.gpbPasswordLastUser = New Jalnorex.Pap05.Framework.UI.JalnorexGroupBox()
        Me.lblUserIDMidashi = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblUserID = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblUserNameMidashi = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblUserName = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gpbPasswordLastUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpbPasswordLastUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMidashi
        '
        Me.lblMidashi.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMidashi.Location = New System.Drawing.Point(8, 12)
        Me.lblMidashi.Name = "lblMidashi"
        Me.lblMidashi.Size = New System.Drawing.Size(380, 16)
        Me.lblMidashi.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.ControlEffect = GrapeCity.Win.Input.ControlEffect.Flat
        Me.txtPassword.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.Automatic, System.Windows.Forms.FlatStyle.System)
        Me.txtPassword.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.Format = "aA9"
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(96, 36)
        Me.txtPassword.MaxLength = 15
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.MoveToNextControl, GrapeCity.Win.Input.KeyActions.MoveToPreviousControl})
        Me.txtPassword.Size = New System.Drawing.Size(152, 20)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.TextHAlign = GrapeCity.Win.Input.AlignHorizontal.Left
        Me.txtPassword.TextVAlign = GrapeCity.Win.Input.AlignVertical.Center
        '
        'btnOK
        '
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Location = New System.Drawing.Point(108, 172)
        Me.btnOK.MoveShiftEnter = True
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Location = New System.Drawing.Point(210, 172)
        Me.btnCancel.MoveShiftEnter = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblPassword
        '
        Appearance1.TextHAlignAsString = "Right"
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblPassword.Appearance = Appearance1
        Me.lblPassword.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(28, 36)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(64, 20)
        Me.lblPassword.TabIndex = 4
        Me.lblPassword.Text = "パスワード："
        '
        'chkPassword
        '
        Me.chkPassword.Location = New System.Drawing.Point(96, 60)
        Me.chkPassword.Name = "chkPassword"
        Me.chkPassword.Size = New System.Drawing.Size(164, 16)
        Me.chkPassword.TabIndex = 2
        Me.chkPassword.Text = "パスワード内容を表示する"
        '
        'gpbPasswordLastUser
        '
        Me.gpbPasswordLastUser.Controls.Add(Me.lblUserIDMidashi)
        Me.gpbPasswordLastUser.Controls.Add(Me.lblUserID)
        Me.gpbPasswordLastUser.Controls.Add(Me.lblUserNameMidashi)
        Me.gpbPasswordLastUser.Controls.Add(Me.lblUserName)
        Appearance2.ForeColor = System.Drawing.Color.Blue
        Me.gpbPasswordLastUser.HeaderAppearance = Appearance2
        Me.gpbPasswordLastUser.Location = New System.Drawing.Point(16, 88)
        Me.gpbPasswordLastUser.Name = "gpbPasswordLastUser"
        Me.gpbPasswordLastUser.Size = New System.Drawing.Size(376, 73)
        Me.gpbPasswordLastUser.TabIndex = 9
        Me.gpbPasswordLastUser.Text = "最終パスワード設定者"
        '
        'lblUserIDMidashi
        '
        Appearance3.TextHAlignAsString = "Right"
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblUserIDMidashi.Appearance = Appearance3
        Me.lblUserIDMidashi.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserIDMidashi.JustifyFull = True
        Me.lblUserIDMidashi.Location = New System.Drawing.Point(8, 21)
        Me.lblUserIDMidashi.Name = "lblUserIDMidashi"
        Me.lblUserIDMidashi.Size = New System.Drawing.Size(60, 21)
        Me.lblUserIDMidashi.TabIndex = 0
        Me.lblUserIDMidashi.Text = "ユーザID："
        '
        'lblUserID
        '
        Appearance4.TextVAlignAsString = "Middle"
        Me.lblUserID.Appearance = Appearance4
        Me.lblUserID.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserID.Location = New System.Drawing.Point(67, 21)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(303, 20)
        Me.lblUserID.TabIndex = 0
        Me.lblUserID.Text = "taro001"
        Me.lblUserID.WrapText = False
        '
        'lblUserNameMidashi
        '
        Appearance5.TextHAlignAsString = "Right"
        Appearance5.TextVAlignAsString = "Middle"
        Me.lblUserNameMidashi.Appearance = Appearance5
        Me.lblUserNameMidashi.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserNameMidashi.JustifyFull = True
        Me.lblUserNameMidashi.Location = New System.Drawing.Point(8, 43)
        Me.lblUserNameMidashi.Name = "lblUserNameMidashi"
        Me.lblUserNameMidashi.Size = New System.Drawing.Size(60, 20)
        Me.lblUserNameMidashi.TabIndex = 0
        Me.lblUserNameMidashi.Text = "ユーザ名："
        '
        'lblUserName
        '
        Appearance6.TextVAlignAsString = "Middle"
        Me.lblUserName.Appearance = Appearance6
        Me.lblUserName.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(67, 43)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(303, 20)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "税理士太郎"
        Me.lblUserName.WrapText = False
        '
        'frmFwkSubSystemPassword
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(406, 213)
        Me.Controls.Add(Me.gpbPasswordLastUser)
        Me.Controls.Add(Me.chkPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblMidashi)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmFwkSubSystemPassword"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "パスワード入力"
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gpbPasswordLastUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpbPasswordLastUser.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
