Imports System.ServiceProcess

Partial Class frmFwkLibSelect
    Inherits FormBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblShiji As JalnorexLabel
    Friend WithEvents btnKomonsakiBox As JalnorexButton
    Friend WithEvents btnHardDisk As JalnorexButton
    Friend WithEvents llbHelp As JalnorexLinkLabel
    Friend WithEvents lblBunshoName As JalnorexLabel
    Friend WithEvents btnEnd As JalnorexButton
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    ''' <summary>
    ''' Windows フォーム デザイナーで必要なメソッドです。
    ''' このメソッドの内容をコード エディターで変更しないでください。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeComponent()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFwkLibSelect))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.btnEnd = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.llbHelp = New Jalnorex.Pap05.Framework.UI.JalnorexLinkLabel
        Me.btnHardDisk = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.btnKomonsakiBox = New Jalnorex.Pap05.Framework.UI.JalnorexButton
        Me.lblShiji = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.lblBunshoName = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
        Me.SuspendLayout()
        '
        'btnEnd
        '
        Me.btnEnd.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnEnd.ExecuteEnterClick = False
        Me.btnEnd.Location = New System.Drawing.Point(315, 223)
        Me.btnEnd.MoveShiftEnter = True
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(104, 41)
        Me.btnEnd.TabIndex = 9
        Me.btnEnd.Text = "閉じる"
        Me.btnEnd.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'llbHelp
        '
        Me.llbHelp.AutoSize = True
        Me.llbHelp.Location = New System.Drawing.Point(37, 223)
        Me.llbHelp.Name = "llbHelp"
        Me.llbHelp.Size = New System.Drawing.Size(141, 12)
        Me.llbHelp.TabIndex = 8
        Me.llbHelp.TabStop = True
        Me.llbHelp.Text = "【ヘルプ】顧問先ライブラリとは"
        '
        'btnHardDisk
        '
        Appearance3.ImageBackground = New System.Drawing.Bitmap(16, 16)
        Appearance3.TextVAlignAsString = "Bottom"
        Me.btnHardDisk.Appearance = Appearance3
        Me.btnHardDisk.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnHardDisk.ExecuteEnterClick = False
        Me.btnHardDisk.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHardDisk.Location = New System.Drawing.Point(254, 76)
        Me.btnHardDisk.MoveShiftEnter = True
        Me.btnHardDisk.Name = "btnHardDisk"
        Me.btnHardDisk.Size = New System.Drawing.Size(165, 111)
        Me.btnHardDisk.TabIndex = 7
        Me.btnHardDisk.Text = "ハードディスク"
        Me.btnHardDisk.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnHardDisk.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnKomonsakiBox
        '
        Appearance1.ImageBackground = New System.Drawing.Bitmap(16, 16)
        Appearance1.TextVAlignAsString = "Bottom"
        Me.btnKomonsakiBox.Appearance = Appearance1
        Me.btnKomonsakiBox.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnKomonsakiBox.ExecuteEnterClick = False
        Me.btnKomonsakiBox.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKomonsakiBox.Location = New System.Drawing.Point(39, 75)
        Me.btnKomonsakiBox.MoveShiftEnter = True
        Me.btnKomonsakiBox.Name = "btnKomonsakiBox"
        Me.btnKomonsakiBox.Size = New System.Drawing.Size(168, 112)
        Me.btnKomonsakiBox.TabIndex = 6
        Me.btnKomonsakiBox.Text = "顧問先BOX"
        Me.btnKomonsakiBox.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.btnKomonsakiBox.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'lblShiji
        '
        Me.lblShiji.Location = New System.Drawing.Point(39, 45)
        Me.lblShiji.Name = "lblShiji"
        Me.lblShiji.Size = New System.Drawing.Size(375, 18)
        Me.lblShiji.TabIndex = 5
        Me.lblShiji.Text = "利用する顧問先ライブラリを選択してください。"
        '
        'lblBunshoName
        '
        Me.lblBunshoName.Location = New System.Drawing.Point(15, 16)
        Me.lblBunshoName.Name = "lblBunshoName"
        Me.lblBunshoName.Size = New System.Drawing.Size(404, 25)
        Me.lblBunshoName.TabIndex = 5
        '
        'frmFwkLibSelect
        '
        Me.ClientSize = New System.Drawing.Size(457, 289)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.llbHelp)
        Me.Controls.Add(Me.btnHardDisk)
        Me.Controls.Add(Me.btnKomonsakiBox)
        Me.Controls.Add(Me.lblBunshoName)
        Me.Controls.Add(Me.lblShiji)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmFwkLibSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "顧問先ライブラリ選択"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
