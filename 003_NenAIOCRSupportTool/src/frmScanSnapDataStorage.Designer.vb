<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanSnapDataStorage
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
        Me.gpbScanSnap = New System.Windows.Forms.GroupBox()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.chkCreateFolOpen = New System.Windows.Forms.CheckBox()
        Me.chkKomonsakiSelect = New System.Windows.Forms.CheckBox()
        Me.btnCreateDataStorage = New System.Windows.Forms.Button()
        Me.lblePAPNenFol = New System.Windows.Forms.Label()
        Me.lblePAPNenFolNote = New System.Windows.Forms.Label()
        Me.lblDatalibPath = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblScanSnapCaution = New System.Windows.Forms.Label()
        Me.lbnScanSnapCautionTitle = New System.Windows.Forms.Label()
        Me.chkScanDataFolOpen = New System.Windows.Forms.CheckBox()
        Me.btnReference = New System.Windows.Forms.Button()
        Me.txtScanDataPath = New System.Windows.Forms.TextBox()
        Me.lblScan = New System.Windows.Forms.Label()
        Me.btnScanExcecution = New System.Windows.Forms.Button()
        Me.gpbScanningSide = New System.Windows.Forms.GroupBox()
        Me.rdbSingle = New System.Windows.Forms.RadioButton()
        Me.rdbMulti = New System.Windows.Forms.RadioButton()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.gpbDefalutProfile = New System.Windows.Forms.GroupBox()
        Me.lblProfile = New System.Windows.Forms.Label()
        Me.btnDefalutProfile = New System.Windows.Forms.Button()
        Me.lblScanSnapErr = New System.Windows.Forms.Label()
        Me.gpbScanSnap.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gpbScanningSide.SuspendLayout()
        Me.gpbDefalutProfile.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbScanSnap
        '
        Me.gpbScanSnap.Controls.Add(Me.lblProgress)
        Me.gpbScanSnap.Controls.Add(Me.chkCreateFolOpen)
        Me.gpbScanSnap.Controls.Add(Me.chkKomonsakiSelect)
        Me.gpbScanSnap.Controls.Add(Me.btnCreateDataStorage)
        Me.gpbScanSnap.Controls.Add(Me.lblePAPNenFol)
        Me.gpbScanSnap.Controls.Add(Me.lblePAPNenFolNote)
        Me.gpbScanSnap.Controls.Add(Me.lblDatalibPath)
        Me.gpbScanSnap.Location = New System.Drawing.Point(15, 22)
        Me.gpbScanSnap.Name = "gpbScanSnap"
        Me.gpbScanSnap.Size = New System.Drawing.Size(591, 182)
        Me.gpbScanSnap.TabIndex = 1
        Me.gpbScanSnap.TabStop = False
        Me.gpbScanSnap.Text = "年末調整AI-OCRデータ保存先の作成"
        '
        'lblProgress
        '
        Me.lblProgress.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(17, 155)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(547, 24)
        Me.lblProgress.TabIndex = 39
        '
        'chkCreateFolOpen
        '
        Me.chkCreateFolOpen.AutoSize = True
        Me.chkCreateFolOpen.Checked = True
        Me.chkCreateFolOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateFolOpen.Location = New System.Drawing.Point(202, 97)
        Me.chkCreateFolOpen.Name = "chkCreateFolOpen"
        Me.chkCreateFolOpen.Size = New System.Drawing.Size(234, 16)
        Me.chkCreateFolOpen.TabIndex = 2
        Me.chkCreateFolOpen.Text = "作成後に保存場所をエクスプローラーで開く。"
        Me.chkCreateFolOpen.UseVisualStyleBackColor = True
        '
        'chkKomonsakiSelect
        '
        Me.chkKomonsakiSelect.AutoSize = True
        Me.chkKomonsakiSelect.Location = New System.Drawing.Point(12, 97)
        Me.chkKomonsakiSelect.Name = "chkKomonsakiSelect"
        Me.chkKomonsakiSelect.Size = New System.Drawing.Size(162, 16)
        Me.chkKomonsakiSelect.TabIndex = 1
        Me.chkKomonsakiSelect.Text = "顧問先を指定して作成する。"
        Me.chkKomonsakiSelect.UseVisualStyleBackColor = True
        '
        'btnCreateDataStorage
        '
        Me.btnCreateDataStorage.Location = New System.Drawing.Point(10, 122)
        Me.btnCreateDataStorage.Name = "btnCreateDataStorage"
        Me.btnCreateDataStorage.Size = New System.Drawing.Size(570, 30)
        Me.btnCreateDataStorage.TabIndex = 3
        Me.btnCreateDataStorage.Text = "社員別フォルダ作成"
        '
        'lblePAPNenFol
        '
        Me.lblePAPNenFol.AutoSize = True
        Me.lblePAPNenFol.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblePAPNenFol.Location = New System.Drawing.Point(14, 43)
        Me.lblePAPNenFol.Name = "lblePAPNenFol"
        Me.lblePAPNenFol.Size = New System.Drawing.Size(342, 12)
        Me.lblePAPNenFol.TabIndex = 38
        Me.lblePAPNenFol.Text = "に「e-PAP顧問先番号_顧問先名\社員番号_社員名」フォルダを作成。"
        '
        'lblePAPNenFolNote
        '
        Me.lblePAPNenFolNote.AutoSize = True
        Me.lblePAPNenFolNote.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblePAPNenFolNote.ForeColor = System.Drawing.Color.Blue
        Me.lblePAPNenFolNote.Location = New System.Drawing.Point(16, 62)
        Me.lblePAPNenFolNote.Name = "lblePAPNenFolNote"
        Me.lblePAPNenFolNote.Size = New System.Drawing.Size(241, 12)
        Me.lblePAPNenFolNote.TabIndex = 35
        Me.lblePAPNenFolNote.Text = "※社員番号・社員名はe-PAP年末調整から取得"
        '
        'lblDatalibPath
        '
        Me.lblDatalibPath.AutoSize = True
        Me.lblDatalibPath.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDatalibPath.Location = New System.Drawing.Point(14, 25)
        Me.lblDatalibPath.Name = "lblDatalibPath"
        Me.lblDatalibPath.Size = New System.Drawing.Size(440, 12)
        Me.lblDatalibPath.TabIndex = 33
        Me.lblDatalibPath.Text = "データライブラリ：C:JalnorexSoftware\ePAP\Datalib\年末調整AI-OCR読取書類"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblScanSnapCaution)
        Me.GroupBox1.Controls.Add(Me.lbnScanSnapCautionTitle)
        Me.GroupBox1.Controls.Add(Me.chkScanDataFolOpen)
        Me.GroupBox1.Controls.Add(Me.btnReference)
        Me.GroupBox1.Controls.Add(Me.txtScanDataPath)
        Me.GroupBox1.Controls.Add(Me.lblScan)
        Me.GroupBox1.Controls.Add(Me.btnScanExcecution)
        Me.GroupBox1.Controls.Add(Me.gpbScanningSide)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 342)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(593, 216)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "「ScanSnap　スキャン実行」"
        '
        'lblScanSnapCaution
        '
        Me.lblScanSnapCaution.AutoSize = True
        Me.lblScanSnapCaution.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblScanSnapCaution.ForeColor = System.Drawing.Color.Blue
        Me.lblScanSnapCaution.Location = New System.Drawing.Point(24, 173)
        Me.lblScanSnapCaution.Name = "lblScanSnapCaution"
        Me.lblScanSnapCaution.Size = New System.Drawing.Size(341, 24)
        Me.lblScanSnapCaution.TabIndex = 47
        Me.lblScanSnapCaution.Text = "e-PAP RS環境での「スキャン実行」はおこなえません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e-PAP RSを実行するクライアント機で「スキャン実行」おこなって" & _
    "ください。"
        '
        'lbnScanSnapCautionTitle
        '
        Me.lbnScanSnapCautionTitle.AutoSize = True
        Me.lbnScanSnapCautionTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbnScanSnapCautionTitle.ForeColor = System.Drawing.Color.Blue
        Me.lbnScanSnapCautionTitle.Location = New System.Drawing.Point(9, 154)
        Me.lbnScanSnapCautionTitle.Name = "lbnScanSnapCautionTitle"
        Me.lbnScanSnapCautionTitle.Size = New System.Drawing.Size(178, 13)
        Me.lbnScanSnapCautionTitle.TabIndex = 48
        Me.lbnScanSnapCautionTitle.Text = "※e-PAP RS環境での注意事項"
        '
        'chkScanDataFolOpen
        '
        Me.chkScanDataFolOpen.AutoSize = True
        Me.chkScanDataFolOpen.Checked = True
        Me.chkScanDataFolOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkScanDataFolOpen.Location = New System.Drawing.Point(17, 88)
        Me.chkScanDataFolOpen.Name = "chkScanDataFolOpen"
        Me.chkScanDataFolOpen.Size = New System.Drawing.Size(308, 16)
        Me.chkScanDataFolOpen.TabIndex = 7
        Me.chkScanDataFolOpen.Text = "スキャン実行後にデータの保存場所をエクスプローラーで開く。"
        Me.chkScanDataFolOpen.UseVisualStyleBackColor = True
        '
        'btnReference
        '
        Me.btnReference.Location = New System.Drawing.Point(523, 46)
        Me.btnReference.Name = "btnReference"
        Me.btnReference.Size = New System.Drawing.Size(55, 28)
        Me.btnReference.TabIndex = 6
        Me.btnReference.Text = "参 照"
        '
        'txtScanDataPath
        '
        Me.txtScanDataPath.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtScanDataPath.Location = New System.Drawing.Point(18, 49)
        Me.txtScanDataPath.Name = "txtScanDataPath"
        Me.txtScanDataPath.Size = New System.Drawing.Size(505, 22)
        Me.txtScanDataPath.TabIndex = 5
        '
        'lblScan
        '
        Me.lblScan.AutoSize = True
        Me.lblScan.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblScan.Location = New System.Drawing.Point(16, 28)
        Me.lblScan.Name = "lblScan"
        Me.lblScan.Size = New System.Drawing.Size(500, 12)
        Me.lblScan.TabIndex = 40
        Me.lblScan.Text = "指定のフォルダを選択し、「スキャン実行」を押下してください。指定フォルダにスキャンデータが保存されます。"
        '
        'btnScanExcecution
        '
        Me.btnScanExcecution.Location = New System.Drawing.Point(14, 110)
        Me.btnScanExcecution.Name = "btnScanExcecution"
        Me.btnScanExcecution.Size = New System.Drawing.Size(564, 30)
        Me.btnScanExcecution.TabIndex = 8
        Me.btnScanExcecution.Text = "スキャン実行"
        '
        'gpbScanningSide
        '
        Me.gpbScanningSide.Controls.Add(Me.rdbSingle)
        Me.gpbScanningSide.Controls.Add(Me.rdbMulti)
        Me.gpbScanningSide.Location = New System.Drawing.Point(330, 14)
        Me.gpbScanningSide.Name = "gpbScanningSide"
        Me.gpbScanningSide.Size = New System.Drawing.Size(181, 45)
        Me.gpbScanningSide.TabIndex = 46
        Me.gpbScanningSide.TabStop = False
        Me.gpbScanningSide.Text = "読み取り面"
        Me.gpbScanningSide.Visible = False
        '
        'rdbSingle
        '
        Me.rdbSingle.AutoSize = True
        Me.rdbSingle.Checked = True
        Me.rdbSingle.Location = New System.Drawing.Point(91, 18)
        Me.rdbSingle.Name = "rdbSingle"
        Me.rdbSingle.Size = New System.Drawing.Size(47, 16)
        Me.rdbSingle.TabIndex = 4
        Me.rdbSingle.TabStop = True
        Me.rdbSingle.Text = "片面"
        Me.rdbSingle.UseVisualStyleBackColor = True
        '
        'rdbMulti
        '
        Me.rdbMulti.AutoSize = True
        Me.rdbMulti.Location = New System.Drawing.Point(18, 18)
        Me.rdbMulti.Name = "rdbMulti"
        Me.rdbMulti.Size = New System.Drawing.Size(47, 16)
        Me.rdbMulti.TabIndex = 3
        Me.rdbMulti.TabStop = True
        Me.rdbMulti.Text = "両面"
        Me.rdbMulti.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(486, 571)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(123, 31)
        Me.btnEnd.TabIndex = 9
        Me.btnEnd.Text = "終了"
        '
        'gpbDefalutProfile
        '
        Me.gpbDefalutProfile.Controls.Add(Me.lblProfile)
        Me.gpbDefalutProfile.Controls.Add(Me.btnDefalutProfile)
        Me.gpbDefalutProfile.Location = New System.Drawing.Point(16, 220)
        Me.gpbDefalutProfile.Name = "gpbDefalutProfile"
        Me.gpbDefalutProfile.Size = New System.Drawing.Size(590, 105)
        Me.gpbDefalutProfile.TabIndex = 2
        Me.gpbDefalutProfile.TabStop = False
        Me.gpbDefalutProfile.Text = "年末調整AI-OCR用　ScanSnap設定"
        '
        'lblProfile
        '
        Me.lblProfile.AutoSize = True
        Me.lblProfile.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProfile.Location = New System.Drawing.Point(13, 26)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(450, 24)
        Me.lblProfile.TabIndex = 41
        Me.lblProfile.Text = "「設定実行」押下によりScanSnapに年末調整AI-OCRのスキャンに最適な設定をおこないます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "一度設定いただ" & _
    "ければ以降の設定は不要です。"
        '
        'btnDefalutProfile
        '
        Me.btnDefalutProfile.Location = New System.Drawing.Point(9, 61)
        Me.btnDefalutProfile.Name = "btnDefalutProfile"
        Me.btnDefalutProfile.Size = New System.Drawing.Size(570, 30)
        Me.btnDefalutProfile.TabIndex = 4
        Me.btnDefalutProfile.Text = "設定実行"
        '
        'lblScanSnapErr
        '
        Me.lblScanSnapErr.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblScanSnapErr.ForeColor = System.Drawing.Color.Red
        Me.lblScanSnapErr.Location = New System.Drawing.Point(14, 568)
        Me.lblScanSnapErr.Name = "lblScanSnapErr"
        Me.lblScanSnapErr.Size = New System.Drawing.Size(455, 38)
        Me.lblScanSnapErr.TabIndex = 46
        Me.lblScanSnapErr.Text = "以下の理由から、ScanSnapの設定とスキャンは実行できません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "・バージョンが2.5以後のScanSnap Home" & _
    "がインストールされていません。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "・ScanSnap Managerがインストールされています。"
        '
        'frmScanSnapDataStorage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(622, 614)
        Me.Controls.Add(Me.lblScanSnapErr)
        Me.Controls.Add(Me.gpbDefalutProfile)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gpbScanSnap)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmScanSnapDataStorage"
        Me.Text = "年末調整AI－OCR補助ツール"
        Me.gpbScanSnap.ResumeLayout(False)
        Me.gpbScanSnap.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gpbScanningSide.ResumeLayout(False)
        Me.gpbScanningSide.PerformLayout()
        Me.gpbDefalutProfile.ResumeLayout(False)
        Me.gpbDefalutProfile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbScanSnap As System.Windows.Forms.GroupBox
    Friend WithEvents lblePAPNenFol As System.Windows.Forms.Label
    Friend WithEvents lblePAPNenFolNote As System.Windows.Forms.Label
    Friend WithEvents lblDatalibPath As System.Windows.Forms.Label
    Friend WithEvents chkKomonsakiSelect As System.Windows.Forms.CheckBox
    Friend WithEvents btnCreateDataStorage As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents btnScanExcecution As System.Windows.Forms.Button
    Friend WithEvents btnReference As System.Windows.Forms.Button
    Friend WithEvents txtScanDataPath As System.Windows.Forms.TextBox
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents chkCreateFolOpen As System.Windows.Forms.CheckBox
    Friend WithEvents chkScanDataFolOpen As System.Windows.Forms.CheckBox
    Friend WithEvents gpbDefalutProfile As System.Windows.Forms.GroupBox
    Friend WithEvents btnDefalutProfile As System.Windows.Forms.Button
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents gpbScanningSide As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSingle As System.Windows.Forms.RadioButton
    Friend WithEvents rdbMulti As System.Windows.Forms.RadioButton
    Friend WithEvents lblScanSnapCaution As System.Windows.Forms.Label
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents lbnScanSnapCautionTitle As System.Windows.Forms.Label
    Friend WithEvents lblScanSnapErr As System.Windows.Forms.Label

End Class
