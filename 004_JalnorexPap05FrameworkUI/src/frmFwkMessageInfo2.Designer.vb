<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwkMessageInfo2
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
        Me.components = New System.ComponentModel.Container()
        Dim appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkMessageInfo2))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMsg = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.txtMessageShow = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.txtBrowserMessageShow = New Jalnorex.Pap05.Framework.UI.JalnorexBrowser()
        Me.pnlMessageInfoCustom = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.btn1 = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btn2 = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btn3 = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btn4 = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnMessageShow = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.pnlMessageInfo = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.btnYes = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnNo = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnOK = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnAbort = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnRetry = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnIgnore = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnTechnicalSupport = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.picIconShow = New Jalnorex.Pap05.Framework.UI.JalnorexPictureBox()
        Me.UltraFlowLayoutManager1 = New Infragistics.Win.Misc.UltraFlowLayoutManager(Me.components)
        Me.JalnorexFlowLayoutManager1 = New Jalnorex.Pap05.Framework.UI.JalnorexFlowLayoutManager()
        Me.JalnorexFlowLayoutManager2 = New Jalnorex.Pap05.Framework.UI.JalnorexFlowLayoutManager()
        Me.pnlMsg.SuspendLayout()
        CType(Me.txtMessageShow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMessageInfoCustom.SuspendLayout()
        Me.pnlMessageInfo.SuspendLayout()
        CType(Me.UltraFlowLayoutManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JalnorexFlowLayoutManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JalnorexFlowLayoutManager2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.Images.AddRange(New System.Drawing.Image() {System.Drawing.SystemIcons.Error.ToBitmap, System.Drawing.SystemIcons.Exclamation.ToBitmap, System.Drawing.SystemIcons.Question.ToBitmap, System.Drawing.SystemIcons.Asterisk.ToBitmap})
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'pnlMsg
        '
        Me.pnlMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMsg.Controls.Add(Me.txtMessageShow)
        Me.pnlMsg.Controls.Add(Me.txtBrowserMessageShow)
        Me.pnlMsg.Location = New System.Drawing.Point(44, 55)
        Me.pnlMsg.Name = "pnlMsg"
        Me.pnlMsg.Size = New System.Drawing.Size(548, 328)
        Me.pnlMsg.TabIndex = 101
        '
        'txtMessageShow
        '
        Me.txtMessageShow.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessageShow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMessageShow.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Inside, False, GrapeCity.Win.Input.Visibility.NotShown, System.Windows.Forms.FlatStyle.System)
        Me.txtMessageShow.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMessageShow.Location = New System.Drawing.Point(0, 0)
        Me.txtMessageShow.Multiline = True
        Me.txtMessageShow.Name = "txtMessageShow"
        Me.txtMessageShow.ReadOnly = True
        Me.txtMessageShow.ScrollBarMode = GrapeCity.Win.Input.ScrollBarMode.Fixed
        Me.txtMessageShow.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMessageShow.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.NextControl, GrapeCity.Win.Input.KeyActions.PreviousControl})
        Me.txtMessageShow.SingleBorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.txtMessageShow.Size = New System.Drawing.Size(546, 326)
        Me.txtMessageShow.TabIndex = 5
        Me.txtMessageShow.TabStop = False
        '
        'txtBrowserMessageShow
        '
        Me.txtBrowserMessageShow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBrowserMessageShow.Location = New System.Drawing.Point(0, 0)
        Me.txtBrowserMessageShow.MinimumSize = New System.Drawing.Size(20, 20)
        Me.txtBrowserMessageShow.Name = "txtBrowserMessageShow"
        Me.txtBrowserMessageShow.Size = New System.Drawing.Size(546, 326)
        Me.txtBrowserMessageShow.TabIndex = 100
        Me.txtBrowserMessageShow.WebBrowserShortcutsEnabled = False
        '
        'pnlMessageInfoCustom
        '
        Me.pnlMessageInfoCustom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMessageInfoCustom.Controls.Add(Me.btn1)
        Me.pnlMessageInfoCustom.Controls.Add(Me.btn2)
        Me.pnlMessageInfoCustom.Controls.Add(Me.btn3)
        Me.pnlMessageInfoCustom.Controls.Add(Me.btn4)
        Me.pnlMessageInfoCustom.Location = New System.Drawing.Point(67, 386)
        Me.pnlMessageInfoCustom.Name = "pnlMessageInfoCustom"
        Me.pnlMessageInfoCustom.Size = New System.Drawing.Size(522, 100)
        Me.pnlMessageInfoCustom.TabIndex = 1
        Me.pnlMessageInfoCustom.Visible = False
        '
        'btn1
        '
        Me.btn1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn1.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btn1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.btn1.ExecuteEnterClick = False
        Me.btn1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance16.AlphaLevel = CType(86, Short)
        Appearance16.BorderAlpha = Infragistics.Win.Alpha.Transparent
        Appearance16.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.btn1.HotTrackAppearance = Appearance16
        Me.btn1.Location = New System.Drawing.Point(8, 5)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(252, 42)
        Me.btn1.TabIndex = 1
        Me.btn1.Text = "ボタン1"
        Me.btn1.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btn1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btn1.Visible = False
        '
        'btn2
        '
        Me.btn2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn2.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btn2.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.btn2.ExecuteEnterClick = False
        Me.btn2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance17.AlphaLevel = CType(86, Short)
        Appearance17.BorderAlpha = Infragistics.Win.Alpha.Transparent
        Appearance17.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.btn2.HotTrackAppearance = Appearance17
        Me.btn2.Location = New System.Drawing.Point(265, 5)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(252, 42)
        Me.btn2.TabIndex = 2
        Me.btn2.Text = "ボタン2"
        Me.btn2.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btn2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btn2.Visible = False
        '
        'btn3
        '
        Me.btn3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn3.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btn3.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.btn3.ExecuteEnterClick = False
        Me.btn3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance18.AlphaLevel = CType(86, Short)
        Appearance18.BorderAlpha = Infragistics.Win.Alpha.Transparent
        Appearance18.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.btn3.HotTrackAppearance = Appearance18
        Me.btn3.Location = New System.Drawing.Point(8, 52)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(252, 42)
        Me.btn3.TabIndex = 3
        Me.btn3.Text = "ボタン3"
        Me.btn3.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btn3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btn3.Visible = False
        '
        'btn4
        '
        Me.btn4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn4.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btn4.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
        Me.btn4.ExecuteEnterClick = False
        Me.btn4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Appearance19.AlphaLevel = CType(86, Short)
        Appearance19.BorderAlpha = Infragistics.Win.Alpha.Transparent
        Appearance19.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.btn4.HotTrackAppearance = Appearance19
        Me.btn4.Location = New System.Drawing.Point(265, 52)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(252, 42)
        Me.btn4.TabIndex = 4
        Me.btn4.Text = "ボタン4"
        Me.btn4.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btn4.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.btn4.Visible = False
        '
        'btnMessageShow
        '
        Me.btnMessageShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMessageShow.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnMessageShow.Font = New System.Drawing.Font("MS UI Gothic", 12.0!)
        Me.btnMessageShow.Location = New System.Drawing.Point(433, 7)
        Me.btnMessageShow.Name = "btnMessageShow"
        Me.btnMessageShow.Size = New System.Drawing.Size(153, 42)
        Me.btnMessageShow.TabIndex = 8
        Me.btnMessageShow.Text = "メッセージを別画面に表示し作業する"
        Me.btnMessageShow.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        '
        'pnlMessageInfo
        '
        Me.pnlMessageInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMessageInfo.Controls.Add(Me.btnYes)
        Me.pnlMessageInfo.Controls.Add(Me.btnNo)
        Me.pnlMessageInfo.Controls.Add(Me.btnOK)
        Me.pnlMessageInfo.Controls.Add(Me.btnAbort)
        Me.pnlMessageInfo.Controls.Add(Me.btnRetry)
        Me.pnlMessageInfo.Controls.Add(Me.btnCancel)
        Me.pnlMessageInfo.Controls.Add(Me.btnIgnore)
        Me.pnlMessageInfo.Location = New System.Drawing.Point(277, 386)
        Me.pnlMessageInfo.Name = "pnlMessageInfo"
        Me.pnlMessageInfo.Size = New System.Drawing.Size(312, 237)
        Me.pnlMessageInfo.TabIndex = 1
        '
        'btnYes
        '
        Me.btnYes.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnYes.ExecuteEnterClick = False
        Me.btnYes.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.btnYes.Location = New System.Drawing.Point(39, 5)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(88, 42)
        Me.btnYes.TabIndex = 3
        Me.btnYes.Text = "はい"
        Me.btnYes.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnYes.Visible = False
        '
        'btnNo
        '
        Me.btnNo.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnNo.ExecuteEnterClick = False
        Me.btnNo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.btnNo.Location = New System.Drawing.Point(130, 5)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(88, 42)
        Me.btnNo.TabIndex = 4
        Me.btnNo.Text = "いいえ"
        Me.btnNo.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnNo.Visible = False
        '
        'btnOK
        '
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.btnOK.Location = New System.Drawing.Point(221, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 42)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnOK.Visible = False
        '
        'btnAbort
        '
        Me.btnAbort.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnAbort.ExecuteEnterClick = False
        Me.btnAbort.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.btnAbort.Location = New System.Drawing.Point(39, 52)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(88, 42)
        Me.btnAbort.TabIndex = 6
        Me.btnAbort.Text = "中止"
        Me.btnAbort.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnAbort.Visible = False
        '
        'btnRetry
        '
        Me.btnRetry.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnRetry.ExecuteEnterClick = False
        Me.btnRetry.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.btnRetry.Location = New System.Drawing.Point(130, 52)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(88, 42)
        Me.btnRetry.TabIndex = 7
        Me.btnRetry.Text = "再試行"
        Me.btnRetry.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnRetry.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.btnCancel.Location = New System.Drawing.Point(221, 52)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 42)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnCancel.Visible = False
        '
        'btnIgnore
        '
        Me.btnIgnore.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnIgnore.ExecuteEnterClick = False
        Me.btnIgnore.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnIgnore.Location = New System.Drawing.Point(221, 99)
        Me.btnIgnore.Name = "btnIgnore"
        Me.btnIgnore.Size = New System.Drawing.Size(88, 42)
        Me.btnIgnore.TabIndex = 9
        Me.btnIgnore.Text = "無視"
        Me.btnIgnore.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnIgnore.Visible = False
        '
        'btnTechnicalSupport
        '
        Me.btnTechnicalSupport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTechnicalSupport.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnTechnicalSupport.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTechnicalSupport.Location = New System.Drawing.Point(295, 7)
        Me.btnTechnicalSupport.Name = "btnTechnicalSupport"
        Me.btnTechnicalSupport.Size = New System.Drawing.Size(130, 42)
        Me.btnTechnicalSupport.TabIndex = 7
        Me.btnTechnicalSupport.Text = "テクニカルサポート"
        Me.btnTechnicalSupport.UseHotTracking = Infragistics.Win.DefaultableBoolean.True
        Me.btnTechnicalSupport.Visible = False
        '
        'picIconShow
        '
        Me.picIconShow.BorderShadowColor = System.Drawing.Color.Empty
        Me.picIconShow.ImageTransparentColor = System.Drawing.Color.White
        Me.picIconShow.Location = New System.Drawing.Point(6, 55)
        Me.picIconShow.Name = "picIconShow"
        Me.picIconShow.ScaleImage = Infragistics.Win.ScaleImage.Never
        Me.picIconShow.Size = New System.Drawing.Size(32, 32)
        Me.picIconShow.TabIndex = 4
        '
        'UltraFlowLayoutManager1
        '
        Me.UltraFlowLayoutManager1.ContainerControl = Me.pnlMessageInfo
        Me.UltraFlowLayoutManager1.HorizontalAlignment = Infragistics.Win.Layout.DefaultableFlowLayoutAlignment.Far
        Me.UltraFlowLayoutManager1.HorizontalGap = 3
        '
        'JalnorexFlowLayoutManager1
        '
        '
        'JalnorexFlowLayoutManager2
        '
        Me.JalnorexFlowLayoutManager2.ContainerControl = Me.pnlMessageInfoCustom
        Me.JalnorexFlowLayoutManager2.HorizontalAlignment = Infragistics.Win.Layout.DefaultableFlowLayoutAlignment.Far
        '
        'frmFwkMessageInfo2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 438)
        Me.Controls.Add(Me.pnlMsg)
        Me.Controls.Add(Me.pnlMessageInfoCustom)
        Me.Controls.Add(Me.btnMessageShow)
        Me.Controls.Add(Me.pnlMessageInfo)
        Me.Controls.Add(Me.btnTechnicalSupport)
        Me.Controls.Add(Me.picIconShow)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkMessageInfo2"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmFwkMessageInfo2"
        Me.pnlMsg.ResumeLayout(False)
        CType(Me.txtMessageShow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMessageInfoCustom.ResumeLayout(False)
        Me.pnlMessageInfo.ResumeLayout(False)
        CType(Me.UltraFlowLayoutManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JalnorexFlowLayoutManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JalnorexFlowLayoutManager2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMessageInfo As JalnorexPanel
    Friend WithEvents btnYes As JalnorexButton
    Friend WithEvents btnNo As JalnorexButton
    Friend WithEvents btnOK As JalnorexButton
    Friend WithEvents btnAbort As JalnorexButton
    Friend WithEvents btnRetry As JalnorexButton
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents btnIgnore As JalnorexButton
    Friend WithEvents picIconShow As JalnorexPictureBox
    Friend WithEvents txtMessageShow As JalnorexTextEditor
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents UltraFlowLayoutManager1 As Infragistics.Win.Misc.UltraFlowLayoutManager
    Friend WithEvents txtBrowserMessageShow As JalnorexBrowser
    Friend WithEvents btnMessageShow As JalnorexButton
    Friend WithEvents btn1 As JalnorexButton
    Friend WithEvents btn2 As JalnorexButton
    Friend WithEvents btn3 As JalnorexButton
    Friend WithEvents btn4 As JalnorexButton
    Friend WithEvents pnlMessageInfoCustom As JalnorexPanel
    Friend WithEvents JalnorexFlowLayoutManager1 As JalnorexFlowLayoutManager
    Friend WithEvents JalnorexFlowLayoutManager2 As JalnorexFlowLayoutManager
    Friend WithEvents btnTechnicalSupport As JalnorexButton
    Friend WithEvents pnlMsg As JalnorexPanel
End Class
