<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCmmTopMenu
    Inherits Jalnorex.Pap05.Framework.UI.MenuBase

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
        Me.btnMessageBoard = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnZipcode = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnBank = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnHojinNumber = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnTodofuken = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnLibSelect = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnFolder = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnOpenFile = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnSaveFile = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnInvitationList = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnGraph = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.btnKomonsakiSelect = New Jalnorex.Pap05.Framework.UI.JalnorexMenuButton()
        Me.lblResult = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.txtResult = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.lblBank = New Jalnorex.Pap05.Framework.UI.JalnorexLabel()
        Me.txtBankCode = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        Me.txtBankName = New Jalnorex.Pap05.Framework.UI.JalnorexTextEditor()
        CType(Me.txtResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBankCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBankName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnMessageBoard
        '
        Me.btnMessageBoard.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMessageBoard.Location = New System.Drawing.Point(40, 56)
        Me.btnMessageBoard.MenuNumber = "01"
        Me.btnMessageBoard.FormID = "frmFwkMessageBoard"
        Me.btnMessageBoard.Name = "btnMessageBoard"
        Me.btnMessageBoard.Size = New System.Drawing.Size(440, 48)
        Me.btnMessageBoard.TabIndex = 1
        Me.btnMessageBoard.Text = "01  伝言板"
        '
        'btnZipcode
        '
        Me.btnZipcode.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnZipcode.Location = New System.Drawing.Point(40, 120)
        Me.btnZipcode.MenuNumber = "02"
        Me.btnZipcode.Name = "btnZipcode"
        Me.btnZipcode.Size = New System.Drawing.Size(440, 48)
        Me.btnZipcode.TabIndex = 2
        Me.btnZipcode.Text = "02  郵便番号検索"
        '
        'btnBank
        '
        Me.btnBank.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBank.Location = New System.Drawing.Point(40, 184)
        Me.btnBank.MenuNumber = "03"
        Me.btnBank.Name = "btnBank"
        Me.btnBank.Size = New System.Drawing.Size(440, 48)
        Me.btnBank.TabIndex = 3
        Me.btnBank.Text = "03  銀行検索"
        '
        'btnHojinNumber
        '
        Me.btnHojinNumber.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHojinNumber.Location = New System.Drawing.Point(40, 248)
        Me.btnHojinNumber.MenuNumber = "04"
        Me.btnHojinNumber.Name = "btnHojinNumber"
        Me.btnHojinNumber.Size = New System.Drawing.Size(440, 48)
        Me.btnHojinNumber.TabIndex = 4
        Me.btnHojinNumber.Text = "04  法人番号検索"
        '
        'btnTodofuken
        '
        Me.btnTodofuken.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTodofuken.Location = New System.Drawing.Point(40, 312)
        Me.btnTodofuken.MenuNumber = "05"
        Me.btnTodofuken.Name = "btnTodofuken"
        Me.btnTodofuken.Size = New System.Drawing.Size(440, 48)
        Me.btnTodofuken.TabIndex = 5
        Me.btnTodofuken.Text = "05  都道府県ガイド"
        '
        'btnLibSelect
        '
        Me.btnLibSelect.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLibSelect.Location = New System.Drawing.Point(40, 376)
        Me.btnLibSelect.MenuNumber = "06"
        Me.btnLibSelect.Name = "btnLibSelect"
        Me.btnLibSelect.Size = New System.Drawing.Size(440, 48)
        Me.btnLibSelect.TabIndex = 6
        Me.btnLibSelect.Text = "06  顧問先ライブラリ選択"
        '
        'btnFolder
        '
        Me.btnFolder.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFolder.Location = New System.Drawing.Point(520, 56)
        Me.btnFolder.MenuNumber = "07"
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Size = New System.Drawing.Size(440, 48)
        Me.btnFolder.TabIndex = 7
        Me.btnFolder.Text = "07  フォルダ選択"
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(520, 120)
        Me.btnOpenFile.MenuNumber = "08"
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(440, 48)
        Me.btnOpenFile.TabIndex = 8
        Me.btnOpenFile.Text = "08  ファイルを開く"
        '
        'btnSaveFile
        '
        Me.btnSaveFile.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSaveFile.Location = New System.Drawing.Point(520, 184)
        Me.btnSaveFile.MenuNumber = "09"
        Me.btnSaveFile.Name = "btnSaveFile"
        Me.btnSaveFile.Size = New System.Drawing.Size(440, 48)
        Me.btnSaveFile.TabIndex = 9
        Me.btnSaveFile.Text = "09  ファイルを保存"
        '
        'btnInvitationList
        '
        Me.btnInvitationList.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnInvitationList.Location = New System.Drawing.Point(520, 248)
        Me.btnInvitationList.MenuNumber = "10"
        Me.btnInvitationList.FormID = "frmFwkInvitationList"
        Me.btnInvitationList.UseKomonsakiUser = False
        Me.btnInvitationList.Name = "btnInvitationList"
        Me.btnInvitationList.Size = New System.Drawing.Size(440, 48)
        Me.btnInvitationList.TabIndex = 10
        Me.btnInvitationList.Text = "10  招待一覧"
        '
        'btnGraph
        '
        Me.btnGraph.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGraph.Location = New System.Drawing.Point(520, 312)
        Me.btnGraph.MenuNumber = "11"
        Me.btnGraph.FormID = "frmCmmShainGraph"
        Me.btnGraph.Name = "btnGraph"
        Me.btnGraph.Size = New System.Drawing.Size(440, 48)
        Me.btnGraph.TabIndex = 11
        Me.btnGraph.Text = "11  グラフ"
        '
        'btnKomonsakiSelect
        '
        Me.btnKomonsakiSelect.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKomonsakiSelect.Location = New System.Drawing.Point(520, 376)
        Me.btnKomonsakiSelect.MenuNumber = "12"
        Me.btnKomonsakiSelect.Name = "btnKomonsakiSelect"
        Me.btnKomonsakiSelect.Size = New System.Drawing.Size(440, 48)
        Me.btnKomonsakiSelect.TabIndex = 12
        Me.btnKomonsakiSelect.Text = "12  顧問先選択"
        '
        'lblResult
        '
        Me.lblResult.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblResult.Location = New System.Drawing.Point(40, 450)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(100, 24)
        Me.lblResult.TabIndex = 20
        Me.lblResult.Text = "選択結果"
        '
        'txtResult
        '
        Me.txtResult.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResult.Location = New System.Drawing.Point(140, 448)
        Me.txtResult.MaxLength = 200
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(820, 24)
        Me.txtResult.TabIndex = 21
        '
        'lblBank
        '
        Me.lblBank.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBank.Location = New System.Drawing.Point(40, 490)
        Me.lblBank.Name = "lblBank"
        Me.lblBank.Size = New System.Drawing.Size(100, 24)
        Me.lblBank.TabIndex = 22
        Me.lblBank.Text = "銀行"
        '
        'txtBankCode
        '
        Me.txtBankCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBankCode.Location = New System.Drawing.Point(140, 488)
        Me.txtBankCode.MaxLength = 4
        Me.txtBankCode.Name = "txtBankCode"
        Me.txtBankCode.Size = New System.Drawing.Size(60, 24)
        Me.txtBankCode.TabIndex = 23
        '
        'txtBankName
        '
        Me.txtBankName.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBankName.Location = New System.Drawing.Point(210, 488)
        Me.txtBankName.MaxLength = 50
        Me.txtBankName.Name = "txtBankName"
        Me.txtBankName.Size = New System.Drawing.Size(400, 24)
        Me.txtBankName.TabIndex = 24
        '
        'frmCmmTopMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(1016, 696)
        Me.Controls.Add(Me.txtBankName)
        Me.Controls.Add(Me.txtBankCode)
        Me.Controls.Add(Me.lblBank)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.btnMessageBoard)
        Me.Controls.Add(Me.btnZipcode)
        Me.Controls.Add(Me.btnBank)
        Me.Controls.Add(Me.btnHojinNumber)
        Me.Controls.Add(Me.btnTodofuken)
        Me.Controls.Add(Me.btnLibSelect)
        Me.Controls.Add(Me.btnFolder)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.btnSaveFile)
        Me.Controls.Add(Me.btnInvitationList)
        Me.Controls.Add(Me.btnGraph)
        Me.Controls.Add(Me.btnKomonsakiSelect)
        Me.Name = "frmCmmTopMenu"
        Me.Text = "e-PAP トップメニュー"
        CType(Me.txtResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBankCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBankName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnMessageBoard As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnZipcode As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnBank As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnHojinNumber As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnTodofuken As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnLibSelect As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnFolder As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnOpenFile As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnSaveFile As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnInvitationList As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnGraph As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents btnKomonsakiSelect As Jalnorex.Pap05.Framework.UI.JalnorexMenuButton
    Friend WithEvents lblResult As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents txtResult As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents lblBank As Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Friend WithEvents txtBankCode As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
    Friend WithEvents txtBankName As Jalnorex.Pap05.Framework.UI.JalnorexTextEditor
End Class
