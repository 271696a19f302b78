<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblUserID = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblPassword = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.txtUserID = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.txtPassword = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.lblOperationChange = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.btnLogin = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        CType(Me.txtUserID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUserID
        '
        Me.lblUserID.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserID.Location = New System.Drawing.Point(24, 20)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(80, 20)
        Me.lblUserID.TabIndex = 0
        Me.lblUserID.Text = "ユーザID"
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(24, 52)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(80, 20)
        Me.lblPassword.TabIndex = 2
        Me.lblPassword.Text = "パスワード"
        '
        'txtUserID
        '
        Me.txtUserID.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserID.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserID.Location = New System.Drawing.Point(110, 18)
        Me.txtUserID.MaxLength = 20
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(200, 22)
        Me.txtUserID.TabIndex = 1
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(110, 50)
        Me.txtPassword.MaxLength = 50
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 22)
        Me.txtPassword.TabIndex = 3
        '
        'lblOperationChange
        '
        Me.lblOperationChange.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOperationChange.ForeColor = System.Drawing.Color.Red
        Me.lblOperationChange.Location = New System.Drawing.Point(24, 82)
        Me.lblOperationChange.Name = "lblOperationChange"
        Me.lblOperationChange.Size = New System.Drawing.Size(300, 20)
        Me.lblOperationChange.TabIndex = 4
        Me.lblOperationChange.Visible = False
        '
        'btnLogin
        '
        Me.btnLogin.ExecuteEnterClick = False
        Me.btnLogin.Location = New System.Drawing.Point(126, 108)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(88, 26)
        Me.btnLogin.TabIndex = 5
        Me.btnLogin.Text = "ログイン"
        '
        'btnCancel
        '
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Location = New System.Drawing.Point(222, 108)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 26)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        '
        'frmLogin
        '
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(336, 148)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.lblOperationChange)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.lblUserID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "e-PAP ログイン"
        CType(Me.txtUserID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblUserID As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblPassword As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents txtUserID As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents txtPassword As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents lblOperationChange As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents btnLogin As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnCancel As Jalnorex.Pap05.Framework.UI.JalnorexButton
End Class
