' Shows a modal splash with supplementary revision notes for the current subsystem, suppressing it
' once the user opts out for a revision. ShowDialog reads the current revision string (from the
' Dss VersionInfo.ini or from the gateway dataset) and compares it with the revision recorded in a
' per-user flag ini. From that comparison and the stored CHK flag it decides whether to display.
' It then resolves the notes file (HTML preferred over TXT, downloaded first in cloud mode) and
' the PDF link before showing the form. The Closing handler writes the checkbox state to the ini
' path ShowDialog set, so ShowDialog must run first.
Imports System.IO.File
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Infragistics.Win

<ClassVersionAttribute("11.0.0")> _
Public Class frmKaiseiSplash
    Inherits FormBase

    Private m_DataVersion As Integer
    Private hozonDataVersion As Integer = 0

    ''' <summary>
    ''' Section, key and value names shared by ShowDialog, CreateSprFlagIniFile and the Closing
    ''' handler; the CHK key holds the ON or OFF value.
    ''' </summary>
    Private SprFlagSectionName As String = "ｽﾌﾟﾗｯｼｭﾌﾗｸﾞ"
    Private SprFlagRevName As String = "REV"
    Private SprFlagChkName As String = "CHK"
    Private SprFlagChkOff As String = "OFF"
    Private SprFlagChkOn As String = "ON"
    Private SprIniFilePath As String = ""

    ''' <summary>
    ''' フォーム表示
    ''' </summary>
    ''' <param name="DataVersion">改訂時点バージョン</param>
    ''' <param name="TextPath">キチョウ補足説明テキストパス</param>
    ''' <param name="PdfPath">キチョウ補足説明ＰＤＦパス</param>
    ''' <param name="Owner">呼び出し元フォーム</param>
    ''' <remarks></remarks>
    Public Overloads Sub ShowDialog(ByVal DataVersion As Integer, ByVal TextPath As String, ByVal PdfPath As String, ByVal Owner As FormBase)
        ' This exit happens before SubSystemVersion is touched, so nothing needs restoring.
        If RegUtil.GetSettingString("LocalType", "SystemInfo") = "3" AndAlso RegUtil.GetSettingString("IsGetHelp", "MobileInfo") = "0" Then Exit Sub

        Dim Gw As New FwkKaiseiSplashLogicGW
        Dim uri As String

        Dim Version As String
        Dim ds As DataSet

        hozonDataVersion = Owner.UserContext.SubSystemVersion
        ' SubSystemVersion stays 0 while the splash info is fetched and the dialog is shown.
        Owner.UserContext.SubSystemVersion = 0

        If Owner.UserContext.SubSystemID = "Dss" Then
            '旧ePAPへのリンク
            Dim DssVFilePath As String = RegUtil.GetSettingString("ePAPFolder", "SystemInfo") + "Dss\VersionInfo.ini"
            If Not System.IO.File.Exists(DssVFilePath) Then
                Owner.UserContext.SubSystemVersion = hozonDataVersion
                Exit Sub
            End If
            'バージョン番号を取得
            Version = IniFileUtil.GetIni("VersionInfo", "Revision", "", DssVFilePath)
        Else
            ' Called while the context's SubSystemVersion is 0; the Revision column of the first
            ' row is used.
            ds = Gw.GetSplashInfo(Owner.UserContext, DataVersion)
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                Owner.UserContext.SubSystemVersion = hozonDataVersion
                Exit Sub
            End If
            Version = CStr(ds.Tables(0).Rows(0).Item("Revision"))
        End If

        ' There is one flag file per subsystem and saved version. For example, ID "Abc" with
        ' version 3 gives ...\JalnorexSoftware\ePAP\SprAbc3.ini.
        SprIniFilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Spr" & Owner.UserContext.SubSystemID & hozonDataVersion & ".ini"
        ' A new file records the current revision with CHK OFF, so a first run always goes on to
        ' show the form.
        If Not System.IO.File.Exists(SprIniFilePath) Then
            '初回起動の場合、Ini新規
            CreateSprFlagIniFile(SprIniFilePath, Version)
        Else
            'バージョン情報を参照
            Dim SprRev As String = IniFileUtil.GetIni(SprFlagSectionName, SprFlagRevName, "", SprIniFilePath)
            ' Both revisions must contain a "."; otherwise Left gets -1 and throws. Everything
            ' after the last "." is dropped, so "2.1.3" gives 2.1. A failure restores the saved
            ' version and propagates to the caller.
            Dim SprRevValue As Decimal
            Dim VersionValue As Decimal
            Try
                SprRevValue = CDec(Strings.Left(SprRev, SprRev.LastIndexOf(".")))
                VersionValue = CDec(Strings.Left(Version, Version.LastIndexOf(".")))
            Catch
                Owner.UserContext.SubSystemVersion = hozonDataVersion
                Throw
            End Try
            ' Compared as numbers between the dots, so "1.10" is newer than "1.9".
            If Strings.CompareRevision(SprRev, Version) < 0 Then
                'バージョン額大きいの場合、CHKフラグを判断せず
                IniFileUtil.SetIni(SprFlagSectionName, SprFlagRevName, Version, SprIniFilePath)
                'レベル値は同じで、小数が異なる場合
                If SprRevValue = VersionValue Then
                    'フラグチェック
                    If IniFileUtil.GetIni(SprFlagSectionName, SprFlagChkName, SprFlagChkOff, SprIniFilePath) = SprFlagChkOn Then
                        Owner.UserContext.SubSystemVersion = hozonDataVersion
                        Exit Sub
                    End If
                End If
            Else
                'フラグチェック
                If IniFileUtil.GetIni(SprFlagSectionName, SprFlagChkName, SprFlagChkOff, SprIniFilePath) = SprFlagChkOn Then
                    Owner.UserContext.SubSystemVersion = hozonDataVersion
                    Exit Sub
                End If
            End If
        End If
        m_DataVersion = DataVersion

        'テキストパスを作成する(TextPathがPDFのため）
        'ファイル名のフルパスを設定
        TextPath = System.IO.Path.ChangeExtension(TextPath, "txt")

        'キチョウ追加情報　2015/11/10
        'HTML化したキチョウが場合、txtを上書き
        uri = System.IO.Path.ChangeExtension(TextPath, "html")

        Try
            'キチョウ追加情報　2015/11/10
            'クラウド環境の場合、クラウドから持ってくる。それ以外はPACに持ってくる
            If AccessController.Instance.isCloud() Then
                Dim cu As New CloudUtil
                If cu.CloudFileExists(uri) Then
                    ' The path returned by the download replaces the original, so later existence
                    ' checks and the URI use the downloaded copy.
                    TextPath = cu.FileDownload(uri)
                ElseIf cu.CloudFileExists(TextPath) Then
                    TextPath = cu.FileDownload(TextPath)
                End If

                If cu.CloudFileExists(PdfPath) Then
                    '*.pdfもダウンロード
                    PdfPath = cu.FileDownload(PdfPath)
                End If
            Else
                If System.IO.File.Exists(uri) Then
                    '*.htmlを使用
                    TextPath = uri
                End If
            End If

            ' If no notes file exists the form is never shown; Finally still restores
            ' SubSystemVersion.
            If System.IO.File.Exists(TextPath) = False Then Exit Sub
            'パスからWEBpageののURIを生成する。
            Me.txtGaiyo.Url = New System.Uri(TextPath)
            ShowFileTextInstead(Me.txtGaiyo, TextPath)

            If System.IO.File.Exists(PdfPath) Then
                'ポインタを合わせてクリックされたらファイルを開く
                lblShowPDF.Links.Clear()
                ' Clearing first leaves this as the only link, so the picture click handler can
                ' read it as Links item 0. Its LinkData carries the PDF path.
                lblShowPDF.Links.Add(0, lblShowPDF.Text.Length, PdfPath)
            Else
                'PDFが無ければリンクを無効にする
                lblShowPDF.Enabled = False
                picShowPDF.Cursor = Cursors.Arrow
            End If

            If IniFileUtil.GetIni(SprFlagSectionName, SprFlagChkName, SprFlagChkOff, SprIniFilePath) = SprFlagChkOn Then
                chkNextOff.Checked = True
            Else
                chkNextOff.Checked = False
            End If

            'フォームを表示する
            FormController.Instance.ShowDialog(Me, Owner, Nothing)

        Catch ex As System.IO.FileNotFoundException

        Catch ex As Exception
            ' A missing file is silently ignored by the previous Catch; any other failure is
            ' rethrown wrapped with the notes path.
            Throw New Pap05ArgumentException("指定されたファイル" & TextPath & "が読み取れませんでした。", ex)
        Finally
            Owner.UserContext.SubSystemVersion = hozonDataVersion
        End Try
    End Sub

    Private Sub lblShowPDF_LinkClicked(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
    Handles lblShowPDF.LinkClicked

        ' The file is checked again at click time because it may have been removed since the form
        ' opened.
        If System.IO.File.Exists(e.Link.LinkData) Then
            Try
                ' Opens the PDF with its associated application; any failure is reported to the
                ' user instead of propagating.
                Process.Start(e.Link.LinkData)
            Catch ex As Exception
                UIUtil.ShowWarningMessage("改正強化情報PDFを開くことができませんでした。" & vbNewLine & "Adobe Readerがセットアップされているか確認してください。", ex, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, False)
            End Try
        End If
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Spr.iniファイルを作る
    ''' </summary>
    ''' <param name="FilePath"></param>
    ''' <param name="Rev"></param>
    ''' <remarks></remarks>
    Private Sub CreateSprFlagIniFile(ByVal FilePath As String, ByVal Rev As String)

        IniFileUtil.SetIni(SprFlagSectionName, SprFlagRevName, Rev, FilePath)
        IniFileUtil.SetIni(SprFlagSectionName, SprFlagChkName, SprFlagChkOff, FilePath)

    End Sub

    ''' <summary>
    ''' フォームが閉じる時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmKaiseiSplash_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Persists the opt-out for the subsystem and version file chosen in ShowDialog. Any close
        ' path, including the Close button, reaches here.
        If chkNextOff.Checked = True Then
            IniFileUtil.SetIni(SprFlagSectionName, SprFlagChkName, SprFlagChkOn, SprIniFilePath)
        Else
            IniFileUtil.SetIni(SprFlagSectionName, SprFlagChkName, SprFlagChkOff, SprIniFilePath)
        End If

    End Sub

    Private Sub picShowPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picShowPDF.Click
        ' The label is disabled only when no PDF was found, so an enabled label implies the link
        ' added in ShowDialog exists.
        If lblShowPDF.Enabled Then
            If System.IO.File.Exists(lblShowPDF.Links.Item(0).LinkData) Then
                Try
                    Process.Start(lblShowPDF.Links.Item(0).LinkData)
                Catch ex As Exception
                    UIUtil.ShowWarningMessage("改正強化情報PDFを開くことができませんでした。" & vbNewLine & "Adobe Readerがセットアップされているか確認してください。", ex, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, False)
                End Try
            End If
        End If
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Inside the notes control, Enter moves focus forward and Shift+Enter moves it backward,
        ' like Tab.
        If Me.ActiveControl Is txtGaiyo Then
            Select Case keyData
                Case Keys.Enter, Keys.Shift Or Keys.Enter
                    ' The argument is True when Shift is absent, meaning move forward.
                    Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
                    ' Returning True consumes the key so the base dialog handling does not also
                    ' act on Enter.
                    Return True   'キーに対応する処理をした場合

                Case Else
                    Return MyBase.ProcessDialogKey(keyData) 'それ以外のキーの時
            End Select
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

End Class
