<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKaiseiSplash
    Inherits FormBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnClose As JalnorexButton

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpKaisei As JalnorexGroupBox
    Friend WithEvents chkNextOff As JalnorexCheckEditor
    Friend WithEvents txtGaiyo As System.Windows.Forms.WebBrowser
    Friend WithEvents JalnorexLine1 As JalnorexLine
    Friend WithEvents picShowPDF As JalnorexPictureBox
    Friend WithEvents lblShowPDF As JalnorexLinkLabel

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKaiseiSplash))
        Me.grpKaisei = New JalnorexGroupBox
        Me.picShowPDF = New JalnorexPictureBox
        Me.txtGaiyo = New System.Windows.Forms.WebBrowser
        Me.lblShowPDF = New JalnorexLinkLabel
        Me.JalnorexLine1 = New Jalnorex.Pap05.Framework.UI.JalnorexLine
        Me.chkNextOff = New JalnorexCheckEditor
        Me.btnClose = New JalnorexButton
        CType(Me.grpKaisei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpKaisei.SuspendLayout()
        CType(Me.chkNextOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpKaisei
        '
        Me.grpKaisei.Controls.Add(Me.picShowPDF)
        Me.grpKaisei.Controls.Add(Me.txtGaiyo)
        Me.grpKaisei.Controls.Add(Me.lblShowPDF)
        Me.grpKaisei.Controls.Add(Me.JalnorexLine1)
        Me.grpKaisei.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance26.ForeColor = System.Drawing.Color.Blue
        Me.grpKaisei.HeaderAppearance = Appearance26
        Me.grpKaisei.Location = New System.Drawing.Point(4, 4)
        Me.grpKaisei.Name = "grpKaisei"
        Me.grpKaisei.Size = New System.Drawing.Size(596, 383)
        Me.grpKaisei.TabIndex = 1
        Me.grpKaisei.Text = "対応内容"
        '
        'picShowPDF
        '
        Me.picShowPDF.BorderShadowColor = System.Drawing.Color.Empty
        Me.picShowPDF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picShowPDF.Image = New System.Drawing.Bitmap(30, 30)
        Me.picShowPDF.Location = New System.Drawing.Point(393, 348)
        Me.picShowPDF.Name = "picShowPDF"
        Me.picShowPDF.Size = New System.Drawing.Size(30, 30)
        Me.picShowPDF.TabIndex = 4
        '
        'txtGaiyo
        '
        Me.txtGaiyo.Location = New System.Drawing.Point(12, 24)
        Me.txtGaiyo.MinimumSize = New System.Drawing.Size(20, 20)
        Me.txtGaiyo.Name = "txtGaiyo"
        Me.txtGaiyo.Size = New System.Drawing.Size(570, 318)
        Me.txtGaiyo.TabIndex = 1
        Me.txtGaiyo.WebBrowserShortcutsEnabled = False
        '
        'lblShowPDF
        '
        Me.lblShowPDF.Location = New System.Drawing.Point(424, 353)
        Me.lblShowPDF.Name = "lblShowPDF"
        Me.lblShowPDF.Size = New System.Drawing.Size(160, 20)
        Me.lblShowPDF.TabIndex = 2
        Me.lblShowPDF.TabStop = True
        Me.lblShowPDF.Text = "詳細をPDFで表示する"
        '
        'JalnorexLine1
        '
        Me.JalnorexLine1.LineType = Jalnorex.Pap05.Framework.UI.JalnorexLine.LineTypes.Box
        Me.JalnorexLine1.Location = New System.Drawing.Point(11, 23)
        Me.JalnorexLine1.Name = "JalnorexLine1"
        Me.JalnorexLine1.Size = New System.Drawing.Size(573, 321)
        Me.JalnorexLine1.TabIndex = 3
        Me.JalnorexLine1.TabStop = False
        '
        'chkNextOff
        '
        Me.chkNextOff.Location = New System.Drawing.Point(12, 397)
        Me.chkNextOff.Name = "chkNextOff"
        Me.chkNextOff.Size = New System.Drawing.Size(140, 20)
        Me.chkNextOff.TabIndex = 0
        Me.chkNextOff.Text = "次回から表示しない"
        '
        'btnClose
        '
        Me.btnClose.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnClose.ExecuteEnterClick = False
        Me.btnClose.Location = New System.Drawing.Point(504, 397)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(84, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'frmKaiseiSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(604, 430)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpKaisei)
        Me.Controls.Add(Me.chkNextOff)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmKaiseiSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "お知らせ"
        CType(Me.grpKaisei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpKaisei.ResumeLayout(False)
        CType(Me.chkNextOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
