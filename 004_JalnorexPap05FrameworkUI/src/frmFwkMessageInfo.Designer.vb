Partial Class frmFwkMessageInfo
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents picIconShow As JalnorexPictureBox
    Friend WithEvents btnTechnicalSupport As JalnorexButton
    Friend WithEvents txtMessageShow As JalnorexTextEditor
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnClose As JalnorexButton
    Friend WithEvents btnNo As JalnorexButton
    Friend WithEvents btnYes As JalnorexButton
    Friend WithEvents btnCancel As JalnorexButton
    Friend WithEvents btnOK As JalnorexButton
    Friend WithEvents btnNext As JalnorexButton
    Friend WithEvents btnPrevious As JalnorexButton
    Friend WithEvents btnRetry As JalnorexButton
    Friend WithEvents btnIgnore As JalnorexButton
    Friend WithEvents btnAbort As JalnorexButton
    Friend WithEvents pnlMessageInfo As JalnorexPanel
    Friend WithEvents UltraFlowLayoutManager1 As Infragistics.Win.Misc.UltraFlowLayoutManager
    Friend WithEvents chkNextNotDisplay As JalnorexCheckEditor
    '注意 : 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkMessageInfo))
        Me.btnNext = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.txtMessageShow = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.picIconShow = New Jalnorex.Pap05.Framework.UI.JalnorexPictureBox()
        Me.btnPrevious = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnClose = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnTechnicalSupport = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnNo = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnYes = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnCancel = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnOK = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnRetry = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnIgnore = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.btnAbort = New Jalnorex.Pap05.Framework.UI.JalnorexButton()
        Me.pnlMessageInfo = New Jalnorex.Pap05.Framework.UI.JalnorexPanel()
        Me.UltraFlowLayoutManager1 = New Infragistics.Win.Misc.UltraFlowLayoutManager(Me.components)
        Me.chkNextNotDisplay = New Jalnorex.Pap05.Framework.UI.JalnorexCheckEditor()
        CType(Me.txtMessageShow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMessageInfo.SuspendLayout()
        CType(Me.UltraFlowLayoutManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkNextNotDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnNext.ExecuteEnterClick = False
        Me.btnNext.Location = New System.Drawing.Point(138, 5)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(71, 23)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "次へ"
        Me.btnNext.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnNext.Visible = False
        '
        'txtMessageShow
        '
        Me.txtMessageShow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMessageShow.DropDown = New GrapeCity.Win.Input.DropDown(GrapeCity.Win.Input.ButtonPosition.Right, False, GrapeCity.Win.Input.Visibility.Default, System.Windows.Forms.FlatStyle.System)
        Me.txtMessageShow.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMessageShow.Location = New System.Drawing.Point(44, 10)
        Me.txtMessageShow.Multiline = True
        Me.txtMessageShow.Name = "txtMessageShow"
        Me.txtMessageShow.ReadOnly = True
        Me.txtMessageShow.ScrollBarMode = GrapeCity.Win.Input.ScrollBarMode.Both
        Me.txtMessageShow.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMessageShow.Shortcuts = New GrapeCity.Win.Input.ShortcutCollection(New String() {"Enter", "Shift+Enter"}, New GrapeCity.Win.Input.KeyActions() {GrapeCity.Win.Input.KeyActions.EndEdit, GrapeCity.Win.Input.KeyActions.Newline})
        Me.txtMessageShow.SingleBorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.txtMessageShow.Size = New System.Drawing.Size(280, 90)
        Me.txtMessageShow.TabIndex = 1
        Me.txtMessageShow.TabStop = False
        '
        'picIconShow
        '
        Me.picIconShow.BorderShadowColor = System.Drawing.Color.Empty
        Me.picIconShow.ImageTransparentColor = System.Drawing.Color.White
        Me.picIconShow.Location = New System.Drawing.Point(8, 14)
        Me.picIconShow.Name = "picIconShow"
        Me.picIconShow.ScaleImage = Infragistics.Win.ScaleImage.Always
        Me.picIconShow.Size = New System.Drawing.Size(32, 32)
        Me.picIconShow.TabIndex = 0
        '
        'btnPrevious
        '
        Me.btnPrevious.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnPrevious.ExecuteEnterClick = False
        Me.btnPrevious.Location = New System.Drawing.Point(63, 5)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(72, 23)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.Text = "前へ"
        Me.btnPrevious.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnPrevious.Visible = False
        '
        'btnClose
        '
        Me.btnClose.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnClose.ExecuteEnterClick = False
        Me.btnClose.Location = New System.Drawing.Point(12, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(48, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnClose.Visible = False
        '
        'btnTechnicalSupport
        '
        Me.btnTechnicalSupport.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnTechnicalSupport.Location = New System.Drawing.Point(12, 109)
        Me.btnTechnicalSupport.Name = "btnTechnicalSupport"
        Me.btnTechnicalSupport.Size = New System.Drawing.Size(100, 23)
        Me.btnTechnicalSupport.TabIndex = 2
        Me.btnTechnicalSupport.TabStop = False
        Me.btnTechnicalSupport.Text = "テクニカルサポート"
        Me.btnTechnicalSupport.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnTechnicalSupport.Visible = False
        '
        'btnNo
        '
        Me.btnNo.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnNo.ExecuteEnterClick = False
        Me.btnNo.Location = New System.Drawing.Point(86, 33)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(60, 23)
        Me.btnNo.TabIndex = 4
        Me.btnNo.Text = "いいえ"
        Me.btnNo.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnNo.Visible = False
        '
        'btnYes
        '
        Me.btnYes.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnYes.ExecuteEnterClick = False
        Me.btnYes.Location = New System.Drawing.Point(23, 33)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(60, 23)
        Me.btnYes.TabIndex = 3
        Me.btnYes.Text = "はい"
        Me.btnYes.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnYes.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.ExecuteEnterClick = False
        Me.btnCancel.Location = New System.Drawing.Point(149, 61)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        Me.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnOK.ExecuteEnterClick = False
        Me.btnOK.Location = New System.Drawing.Point(149, 33)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(60, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnOK.Visible = False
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
        'btnRetry
        '
        Me.btnRetry.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnRetry.ExecuteEnterClick = False
        Me.btnRetry.Location = New System.Drawing.Point(86, 61)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(60, 23)
        Me.btnRetry.TabIndex = 7
        Me.btnRetry.Text = "再試行"
        Me.btnRetry.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnRetry.Visible = False
        '
        'btnIgnore
        '
        Me.btnIgnore.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnIgnore.ExecuteEnterClick = False
        Me.btnIgnore.Location = New System.Drawing.Point(149, 89)
        Me.btnIgnore.Name = "btnIgnore"
        Me.btnIgnore.Size = New System.Drawing.Size(60, 23)
        Me.btnIgnore.TabIndex = 9
        Me.btnIgnore.Text = "無視"
        Me.btnIgnore.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnIgnore.Visible = False
        '
        'btnAbort
        '
        Me.btnAbort.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnAbort.ExecuteEnterClick = False
        Me.btnAbort.Location = New System.Drawing.Point(23, 61)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(60, 23)
        Me.btnAbort.TabIndex = 6
        Me.btnAbort.Text = "中止"
        Me.btnAbort.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnAbort.Visible = False
        '
        'pnlMessageInfo
        '
        Me.pnlMessageInfo.Controls.Add(Me.btnClose)
        Me.pnlMessageInfo.Controls.Add(Me.btnPrevious)
        Me.pnlMessageInfo.Controls.Add(Me.btnNext)
        Me.pnlMessageInfo.Controls.Add(Me.btnYes)
        Me.pnlMessageInfo.Controls.Add(Me.btnNo)
        Me.pnlMessageInfo.Controls.Add(Me.btnOK)
        Me.pnlMessageInfo.Controls.Add(Me.btnAbort)
        Me.pnlMessageInfo.Controls.Add(Me.btnRetry)
        Me.pnlMessageInfo.Controls.Add(Me.btnCancel)
        Me.pnlMessageInfo.Controls.Add(Me.btnIgnore)
        Me.pnlMessageInfo.Location = New System.Drawing.Point(112, 104)
        Me.pnlMessageInfo.Name = "pnlMessageInfo"
        Me.pnlMessageInfo.Size = New System.Drawing.Size(212, 28)
        Me.pnlMessageInfo.TabIndex = 3
        '
        'UltraFlowLayoutManager1
        '
        Me.UltraFlowLayoutManager1.ContainerControl = Me.pnlMessageInfo
        Me.UltraFlowLayoutManager1.HorizontalAlignment = Infragistics.Win.Layout.DefaultableFlowLayoutAlignment.Far
        Me.UltraFlowLayoutManager1.HorizontalGap = 3
        '
        'chkNextNotDisplay
        '
        Me.chkNextNotDisplay.Location = New System.Drawing.Point(8, 111)
        Me.chkNextNotDisplay.Name = "chkNextNotDisplay"
        Me.chkNextNotDisplay.Size = New System.Drawing.Size(127, 20)
        Me.chkNextNotDisplay.TabIndex = 2
        Me.chkNextNotDisplay.Text = "次回から表示しない"
        Me.chkNextNotDisplay.Visible = False
        '
        'frmFwkMessageInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(336, 138)
        Me.Controls.Add(Me.chkNextNotDisplay)
        Me.Controls.Add(Me.pnlMessageInfo)
        Me.Controls.Add(Me.btnTechnicalSupport)
        Me.Controls.Add(Me.picIconShow)
        Me.Controls.Add(Me.txtMessageShow)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFwkMessageInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.txtMessageShow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMessageInfo.ResumeLayout(False)
        CType(Me.UltraFlowLayoutManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkNextNotDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
