<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexHeaderControl
    Inherits System.Windows.Forms.UserControl

    'UserControl は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexHeaderControl))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton()
        Me.btnSearch = New Infragistics.Win.Misc.UltraButton()
        Me.lblAllNendo = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.btnTodokede = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnWebMenu = New Jalnorex.Pap05.Framework.UI.JalnorexWebMenuButton()
        Me.btnKomonInfo = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnChangeKomon = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.lblNendoTo = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblNendoKara = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblNendoFrom = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblNendo = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblKomonKubun = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblKomonName = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblKomonNo = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblKomon = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.lblGyomu = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.picSystemColor = New Jalnorex.Pap05.Framework.UI.JalnorexPictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnHelp
        '
        Me.btnHelp.AcceptsFocus = False
        Appearance1.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnHelp.Appearance = Appearance1
        Me.btnHelp.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(756, 6)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(57, 24)
        Me.btnHelp.TabIndex = 21
        Me.btnHelp.Text = "項目ヘルプ"
        Me.btnHelp.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnSearch
        '
        Me.btnSearch.AcceptsFocus = False
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnSearch.Appearance = Appearance2
        Me.btnSearch.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnSearch.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(804, 6)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(50, 24)
        Me.btnSearch.TabIndex = 26
        Me.btnSearch.Text = "FAQ"
        Me.ToolTip1.SetToolTip(Me.btnSearch, "e-PAPユーザーラウンジのFAQを検索します。")
        Me.btnSearch.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'lblAllNendo
        '
        Appearance3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(6, Byte), Integer))
        Appearance3.TextHAlignAsString = "Center"
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblAllNendo.Appearance = Appearance3
        Me.lblAllNendo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAllNendo.Location = New System.Drawing.Point(390, 9)
        Me.lblAllNendo.Name = "lblAllNendo"
        Me.lblAllNendo.Size = New System.Drawing.Size(208, 18)
        Me.lblAllNendo.TabIndex = 25
        Me.lblAllNendo.Text = "【全年度共通】"
        Me.lblAllNendo.Visible = False
        Me.lblAllNendo.WrapText = False
        '
        'btnTodokede
        '
        Me.btnTodokede.AcceptsFocus = False
        Appearance4.Image = New System.Drawing.Bitmap(16, 16)
        Me.btnTodokede.Appearance = Appearance4
        Me.btnTodokede.BackColorInternal = System.Drawing.SystemColors.Control
        Me.btnTodokede.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTodokede.Location = New System.Drawing.Point(708, 6)
        Me.btnTodokede.Name = "btnTodokede"
        Me.btnTodokede.Size = New System.Drawing.Size(44, 24)
        Me.btnTodokede.TabIndex = 20
        Me.btnTodokede.Text = "届出フォーム"
        Me.btnTodokede.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnWebMenu
        '
        Me.btnWebMenu.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnWebMenu.Location = New System.Drawing.Point(708, 6)
        Me.btnWebMenu.Name = "btnWebMenu"
        Me.btnWebMenu.Size = New System.Drawing.Size(44, 24)
        Me.btnWebMenu.TabIndex = 24
        '
        'btnKomonInfo
        '
        Me.btnKomonInfo.AcceptsFocus = False
        Me.btnKomonInfo.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnKomonInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKomonInfo.Location = New System.Drawing.Point(604, 6)
        Me.btnKomonInfo.Name = "btnKomonInfo"
        Me.btnKomonInfo.Size = New System.Drawing.Size(50, 24)
        Me.btnKomonInfo.TabIndex = 23
        Me.btnKomonInfo.Text = "顧問先基本情報"
        Me.btnKomonInfo.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnKomonInfo.Visible = False
        '
        'btnChangeKomon
        '
        Me.btnChangeKomon.AcceptsFocus = False
        Me.btnChangeKomon.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnChangeKomon.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChangeKomon.Location = New System.Drawing.Point(656, 6)
        Me.btnChangeKomon.Name = "btnChangeKomon"
        Me.btnChangeKomon.Size = New System.Drawing.Size(50, 24)
        Me.btnChangeKomon.TabIndex = 19
        Me.btnChangeKomon.Text = "顧問先切替"
        Me.btnChangeKomon.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnChangeKomon.Visible = False
        '
        'lblNendoTo
        '
        Appearance5.TextHAlignAsString = "Center"
        Appearance5.TextVAlignAsString = "Middle"
        Me.lblNendoTo.Appearance = Appearance5
        Me.lblNendoTo.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblNendoTo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNendoTo.Location = New System.Drawing.Point(516, 8)
        Me.lblNendoTo.Name = "lblNendoTo"
        Me.lblNendoTo.Size = New System.Drawing.Size(76, 20)
        Me.lblNendoTo.TabIndex = 17
        Me.lblNendoTo.Text = "H18.03.31"
        Me.lblNendoTo.WrapText = False
        '
        'lblNendoKara
        '
        Appearance6.TextHAlignAsString = "Center"
        Appearance6.TextVAlignAsString = "Middle"
        Me.lblNendoKara.Appearance = Appearance6
        Me.lblNendoKara.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblNendoKara.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNendoKara.Location = New System.Drawing.Point(472, 8)
        Me.lblNendoKara.Name = "lblNendoKara"
        Me.lblNendoKara.Size = New System.Drawing.Size(40, 20)
        Me.lblNendoKara.TabIndex = 16
        Me.lblNendoKara.Text = "～"
        Me.lblNendoKara.WrapText = False
        '
        'lblNendoFrom
        '
        Appearance7.TextHAlignAsString = "Center"
        Appearance7.TextVAlignAsString = "Middle"
        Me.lblNendoFrom.Appearance = Appearance7
        Me.lblNendoFrom.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblNendoFrom.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNendoFrom.Location = New System.Drawing.Point(392, 8)
        Me.lblNendoFrom.Name = "lblNendoFrom"
        Me.lblNendoFrom.Size = New System.Drawing.Size(76, 20)
        Me.lblNendoFrom.TabIndex = 15
        Me.lblNendoFrom.Text = "H17.04.01"
        Me.lblNendoFrom.WrapText = False
        '
        'lblNendo
        '
        Me.lblNendo.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblNendo.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.lblNendo.Location = New System.Drawing.Point(388, 4)
        Me.lblNendo.Name = "lblNendo"
        Me.lblNendo.Size = New System.Drawing.Size(212, 28)
        Me.lblNendo.TabIndex = 14
        '
        'lblKomonKubun
        '
        Appearance8.TextHAlignAsString = "Center"
        Appearance8.TextVAlignAsString = "Middle"
        Me.lblKomonKubun.Appearance = Appearance8
        Me.lblKomonKubun.BackColorInternal = System.Drawing.Color.Lime
        Me.lblKomonKubun.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.lblKomonKubun.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomonKubun.Location = New System.Drawing.Point(344, 8)
        Me.lblKomonKubun.Name = "lblKomonKubun"
        Me.lblKomonKubun.Size = New System.Drawing.Size(36, 20)
        Me.lblKomonKubun.TabIndex = 13
        Me.lblKomonKubun.Text = "法人"
        Me.lblKomonKubun.WrapText = False
        '
        'lblKomonName
        '
        Appearance9.TextVAlignAsString = "Middle"
        Me.lblKomonName.Appearance = Appearance9
        Me.lblKomonName.BackColorInternal = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.lblKomonName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomonName.Location = New System.Drawing.Point(176, 8)
        Me.lblKomonName.Name = "lblKomonName"
        Me.lblKomonName.Size = New System.Drawing.Size(156, 20)
        Me.lblKomonName.TabIndex = 12
        Me.lblKomonName.Text = "顧問先名称"
        Me.lblKomonName.WrapText = False
        '
        'lblKomonNo
        '
        Appearance10.TextVAlignAsString = "Middle"
        Me.lblKomonNo.Appearance = Appearance10
        Me.lblKomonNo.BackColorInternal = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.lblKomonNo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomonNo.Location = New System.Drawing.Point(52, 8)
        Me.lblKomonNo.Name = "lblKomonNo"
        Me.lblKomonNo.Size = New System.Drawing.Size(120, 20)
        Me.lblKomonNo.TabIndex = 11
        Me.lblKomonNo.Text = "00000000"
        Me.lblKomonNo.WrapText = False
        '
        'lblKomon
        '
        Me.lblKomon.BackColorInternal = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.lblKomon.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.None
        Me.lblKomon.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.lblKomon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKomon.Location = New System.Drawing.Point(48, 4)
        Me.lblKomon.Name = "lblKomon"
        Me.lblKomon.Size = New System.Drawing.Size(336, 28)
        Me.lblKomon.TabIndex = 10
        '
        'lblGyomu
        '
        Appearance11.TextVAlignAsString = "Middle"
        Me.lblGyomu.Appearance = Appearance11
        Me.lblGyomu.BackColorInternal = System.Drawing.Color.Transparent
        Me.lblGyomu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblGyomu.Location = New System.Drawing.Point(4, 4)
        Me.lblGyomu.Name = "lblGyomu"
        Me.lblGyomu.Size = New System.Drawing.Size(748, 28)
        Me.lblGyomu.TabIndex = 22
        '
        'picSystemColor
        '
        Me.picSystemColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picSystemColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.picSystemColor.BorderShadowColor = System.Drawing.Color.Empty
        Me.picSystemColor.Location = New System.Drawing.Point(0, 0)
        Me.picSystemColor.Name = "picSystemColor"
        Me.picSystemColor.Size = New System.Drawing.Size(876, 40)
        Me.picSystemColor.TabIndex = 7
        '
        'JalnorexHeaderControl
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.lblAllNendo)
        Me.Controls.Add(Me.btnTodokede)
        Me.Controls.Add(Me.btnWebMenu)
        Me.Controls.Add(Me.btnKomonInfo)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnChangeKomon)
        Me.Controls.Add(Me.lblNendoTo)
        Me.Controls.Add(Me.lblNendoKara)
        Me.Controls.Add(Me.lblNendoFrom)
        Me.Controls.Add(Me.lblNendo)
        Me.Controls.Add(Me.lblKomonKubun)
        Me.Controls.Add(Me.lblKomonName)
        Me.Controls.Add(Me.lblKomonNo)
        Me.Controls.Add(Me.lblKomon)
        Me.Controls.Add(Me.lblGyomu)
        Me.Controls.Add(Me.picSystemColor)
        Me.Name = "JalnorexHeaderControl"
        Me.Size = New System.Drawing.Size(856, 36)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents picSystemColor As Jalnorex.Pap05.Framework.UI.JalnorexPictureBox
    Friend WithEvents lblKomon As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblKomonNo As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblNendoFrom As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblNendoKara As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblNendoTo As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblKomonKubun As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblKomonName As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents lblNendo As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblGyomu As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents btnChangeKomon As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnTodokede As Jalnorex.Pap05.Framework.UI.JalnorexButton
    Friend WithEvents btnWebMenu As Jalnorex.Pap05.Framework.UI.JalnorexWebMenuButton
    Friend WithEvents lblAllNendo As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents btnSearch As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnKomonInfo As Jalnorex.Pap05.Framework.UI.JalnorexButton
End Class
