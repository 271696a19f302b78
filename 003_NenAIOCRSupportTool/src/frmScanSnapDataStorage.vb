' Builds the folder tree that receives scanned year-end adjustment documents and drives the
' scanner through ScanSnapControl. On load, the root folder is resolved from the database or
' registry and the scanner check enables or disables the buttons. Folder creation runs
' GetSctKmnInfo, then GetNenShainInfo, then CreateScanSnapDataFolder; they share kmnDS, shainDS
' and shaineErrList, so the order must hold. Profile setup and scanning both rewrite the ini file
' and then unregister and re-register before using the device.
Imports NenAIOCRSupportTool.ScanSnapCommonUtil

Public Class frmScanSnapDataStorage

#Region "プロパティ"
    ''' <summary>
    ''' Passed unchanged to every ScanSnapDataLogic query; the caller must set it before the form
    ''' loads, since Load already queries through GetDatalibPath.
    ''' </summary>
    Public Property cloudInfo As strcCloudInfo
#End Region

#Region "クラス変数"
    ''' <summary>
    ''' Set once in Load to the data library path plus a fixed subfolder; every client folder is
    ''' created directly beneath it.
    ''' </summary>
    Private rootFolPath As String       '事務所年末調整スキャンデータのルートフォルダQパス

    Private scanSnapDL As New ScanSnapDataLogic            '年末調整スキャンSnap　データアクセス用
    Private scanSnapCtrl As New ScanSnapControl            'ScanSnapコントロール用

    ''' <summary>
    ''' Client rows, one per client, from GetSctKmnInfo; possibly narrowed by the selection dialog
    ''' and read by both later steps.
    ''' </summary>
    Private kmnDS As DataSet
    ''' <summary>
    ''' Holds one employee table per distinct DataVersionNen value, each table named after that
    ''' version so CreateScanSnapDataFolder can look it up by the client's version.
    ''' </summary>
    Private shainDS As DataSet
    ''' <summary>
    ''' Cleared at the start of each folder run and filled only by employee folders that failed to
    ''' be created; shown afterwards in frmMessageList.
    ''' </summary>
    Private shaineErrList As New List(Of strcErrList)

#End Region

#Region "フォームロード"
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmScanSnapDataStorage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Resolved before the install check so the path label is filled even when the scanner
            ' is unavailable.
            rootFolPath = GetDatalibPath() & "\年末調整AI-OCR読取書類"

            lblDatalibPath.Text = "データライブラリ：" & rootFolPath

            '[ScanSnap Home]インストールチェック
            Call CheckScanSnapInstall()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region

#Region "イベント"

#Region "社員別フォルダ作成"
    ''' <summary>
    ''' 社員別フォルダ作成
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCreateDataStorage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDataStorage.Click
        Try

            '【保存先】フォルダ配下に[e-PAP顧問先番号_顧問先名]フォルダを作成する。
            If Not GetSctKmnInfo() Then
                Exit Sub
            End If

            ' Must run after GetSctKmnInfo, because it reads kmnDS to decide which version tables
            ' to load.
            Call GetNenShainInfo()

            'その配下に[社員番号_社員名]フォルダを作成する。
            Call CreateScanSnapDataFolder()

            MessageBox.Show("データ保存先の作成処理が終了しました。", "終了", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' A failure on a single employee folder does not stop the run; it is listed here after
            ' the completion message. A failure on a client folder is not caught per row and ends
            ' the run in the outer handler instead.
            If shaineErrList.Count > 0 Then
                Dim shaineErrListFrm As New frmMessageList
                shaineErrListFrm.errList = shaineErrList
                shaineErrListFrm.ShowDialog()
            End If


            If chkCreateFolOpen.Checked = True Then
                System.Diagnostics.Process.Start("explorer.exe", """" & rootFolPath.Replace("\"c, IO.Path.DirectorySeparatorChar) & """")
            End If

            lblProgress.Text = ""

        Catch ex As Exception

            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
#End Region

#Region "年末調整スキャンプロファイル　作成"
    ''' <summary>
    ''' ScanSnapプロファイルの作成 ボタンより実行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDefalutProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefalutProfile.Click
        Try
            ' True here and False in the scan handler are the only difference from the scan path
            ' in how the ini file is written; the flag's meaning lies inside ScanSnapControl.
            Call scanSnapCtrl.CreateScanSnapIniFile(txtScanDataPath.Text, True)

            ' Unregistering before registering makes the freshly written ini take effect even if a
            ' registration already exists.
            Call scanSnapCtrl.UnRegist()

            Call scanSnapCtrl.Regist()

            Dim rslt As ScanSnapControl.ResultData
            ' Reserving and then releasing at once checks that the device can be taken, without
            ' scanning.
            rslt = scanSnapCtrl.Reserve
            If Not rslt.IsSuccess Then
                MessageBox.Show(rslt.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If


            Dim rslt2 As ScanSnapControl.ResultData
            ' Release is called even when Reserve failed. Its error is shown only when Reserve
            ' succeeded, so the user sees at most one error, and the completion message still
            ' follows either way.
            rslt2 = scanSnapCtrl.Release()
            If rslt.IsSuccess AndAlso Not rslt2.IsSuccess Then
                MessageBox.Show(rslt2.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            MessageBox.Show("プロファイルの設定が終了しました。", "終了メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "参照"
    ''' <summary>
    ''' スキャンデータの保存先として使用するフォルダを選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReference.Click
        Dim fwFolderSelect As New FolderBrowserDialog

        Try

            fwFolderSelect.Description = "スキャンを実行するデータの保存場所となるフォルダを指定してください。"

            ' Starting folder falls back in order: the typed path, then the year-end root, then
            ' the bare data library path.
            If System.IO.Directory.Exists(Me.txtScanDataPath.Text) Then
                fwFolderSelect.SelectedPath = Me.txtScanDataPath.Text
            ElseIf System.IO.Directory.Exists(rootFolPath) Then
                fwFolderSelect.SelectedPath = rootFolPath
            Else
                fwFolderSelect.SelectedPath = GetDatalibPath()
            End If

            fwFolderSelect.ShowNewFolderButton = False

            If fwFolderSelect.ShowDialog() = Windows.Forms.DialogResult.OK Then

                txtScanDataPath.Text = fwFolderSelect.SelectedPath

                '文字列が長い場合は左に寄せる
                Me.txtScanDataPath.Select(txtScanDataPath.Text.Length, 0)

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region

#Region "スキャン実行"
    ''' <summary>
    ''' ScanSnapからスキャンを実行する。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnScanExcecution_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanExcecution.Click
        Try

            ' Blank or whitespace-only paths are rejected before the directory check, so the user
            ' gets the more specific message.
            If Me.txtScanDataPath.Text.Trim.Length <= 0 Then
                MessageBox.Show("パスが指定されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If Not System.IO.Directory.Exists(txtScanDataPath.Text) Then
                MessageBox.Show("存在しないフォルダ、あるいは不正なパスが指定されています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Rewrites the profile with the chosen output folder on every scan, so scans go where
            ' the text box currently points.
            Call scanSnapCtrl.CreateScanSnapIniFile(Me.txtScanDataPath.Text, False)

            Call scanSnapCtrl.UnRegist()

            Call scanSnapCtrl.Regist()

            Call scanSnapCtrl.GetInfo()

            ' The flag is False when the selected radio button in gpbScanningSide is rdbMulti and
            ' True for any other choice. For example, choosing rdbMulti calls
            ' ReserveAndScan(False).
            Dim rslt As ScanSnapControl.ResultData = scanSnapCtrl.ReserveAndScan(IIf(ScanSnapCommonUtil.GetRadioButtonSelectCtrl(gpbScanningSide).Name.Equals(rdbMulti.Name), False, True))

            ' On failure the handler returns before the completion message and before opening the
            ' folder.
            If Not rslt.IsSuccess Then
                MessageBox.Show(rslt.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            MessageBox.Show("スキャン処理が終了しました。", "終了メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)

            If chkScanDataFolOpen.Checked = True Then
                System.Diagnostics.Process.Start("explorer.exe", """" & txtScanDataPath.Text.Replace("\"c, IO.Path.DirectorySeparatorChar) & """")
            End If

            lblProgress.Text = ""

        Catch ex As Exception

            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region

#Region "戻る"
    ''' <summary>
    ''' 戻る ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Try

            Me.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region

#Region "テキストフォーカス外れ"
    ''' <summary>
    ''' 文字列が長い場合は左に寄せる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtScanDataPath_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScanDataPath.Leave
        Try
            ' Placing the caret at the end scrolls a long path so that its last folder stays
            ' visible.
            Me.txtScanDataPath.Select(txtScanDataPath.Text.Length, 0)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#End Region

#Region "サブルーチン"

#Region "[ScanSnap Home]インストールチェック"
    ''' <summary>
    ''' [ScanSnap Home]インストールチェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckScanSnapInstall()
        'エラー表示初期化
        lblScanSnapErr.Visible = False
        ' Folder creation is re-enabled here and is left enabled even when the check fails,
        ' because it does not use the scanner. Only the profile and scan buttons are disabled on
        ' failure.
        btnDefalutProfile.Enabled = True
        btnCreateDataStorage.Enabled = True

        Dim rslt As ScanSnapControl.ResultData
        rslt = scanSnapCtrl.CheckCanScanSnap

        If rslt.IsSuccess() = False Then
            'チェックNG
            lblScanSnapErr.Visible = True
            ' Chr(13) & Chr(10) puts the reason returned by CheckCanScanSnap on its own line under
            ' the fixed sentence.
            lblScanSnapErr.Text = "次の原因によりScanSnapの設定とスキャンは実行できません。" & Chr(13) & Chr(10) & rslt.Message
            btnDefalutProfile.Enabled = False
            btnScanExcecution.Enabled = False
        End If
    End Sub
#End Region

#Region "顧問先情報データセット取得"
    ''' <summary>
    ''' 顧問先情報データセット取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetSctKmnInfo() As Boolean
        '顧問先取得
        kmnDS = scanSnapDL.SelectKomonsaki(cloudInfo)

        ' When checked, the full client list is handed to frmKomonsakiSelect, and whatever DataSet
        ' it hands back replaces kmnDS.
        If chkKomonsakiSelect.Checked = True Then

            '指定顧問先処理
            Dim frmWk As New frmKomonsakiSelect

            frmWk.StartPosition = FormStartPosition.CenterScreen

            frmWk.kmnDS = kmnDS

            If frmWk.ShowDialog = DialogResult.Cancel Then
                Return False
            End If
            kmnDS = frmWk.kmnDS

        End If

        ' OrElse keeps Tables(0) from being read when the dialog or the query returned Nothing.
        If kmnDS Is Nothing OrElse kmnDS.Tables(0).Rows.Count <= 0 Then
            MessageBox.Show("処理対象となる顧問先が存在しないため処理を中断します。", "中断", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Return True
    End Function
#End Region

#Region "e-PAP年末調整社員情報取得"
    ''' <summary>
    ''' e-PAP年末調整社員情報取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetNenShainInfo()

        Dim shainInfoDT As New DataTable

        shainDS = New DataSet

        Dim versionWk As String

        ' Queries once per distinct version. For example, clients with versions A, A and B cause
        ' two queries, because the second A is skipped by Tables.Contains.
        For Each kmnInfDR As DataRow In kmnDS.Tables(0).Select()
            versionWk = kmnInfDR.Item("DataVersionNen")

            If shainDS Is Nothing OrElse Not shainDS.Tables.Contains(versionWk) Then
                ' Copy is needed because a DataTable cannot be added to a second DataSet while it
                ' still belongs to the one returned by the query. The returned set must contain a
                ' table named exactly as the version, or Tables(versionWk) yields Nothing.
                shainDS.Tables.Add(scanSnapDL.SelectNenShainInfo(cloudInfo, versionWk).Tables(versionWk).Copy())
            End If
        Next

    End Sub
#End Region

#Region "社員別フォルダ作成処理"
    ''' <summary>
    '''【保存先】フォルダ配下に[e-PAP顧問先番号_顧問先名]フォルダを作成する。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateScanSnapDataFolder()
        Dim shainCodeName As String     '顧問先フォルダ名
        Dim nenVer As String            '年バージョン

        Dim shainDR() As DataRow
        Dim shainInfoDR As DataRow

        Dim errListWK As New strcErrList

        Dim currCnt As Integer = 1
        ' Used only for the progress text. With 3 clients the label reads 3件中、現在1件目, then 2, then
        ' 3.
        Dim allCnt As Integer = kmnDS.Tables(0).Rows.Count

        Dim outInfo As String

        shaineErrList.Clear()

        For Each kmnInfDR As DataRow In kmnDS.Tables(0).Select()
            ' Lets the label repaint, because this loop runs on the UI thread.
            Application.DoEvents()

            outInfo = "顧問先総数 ： " & allCnt.ToString & "件中、" & "現在" & currCnt.ToString & "件目の顧問先の保存用フォルダを作成中"
            lblProgress.Text = outInfo

            currCnt += 1

            ' Any client row with a null version, internal ID, client ID or name is skipped
            ' entirely: no folder is made and no error is recorded.
            If Not kmnInfDR("DataVersionNen") Is DBNull.Value AndAlso Not kmnInfDR("NaibuID") Is DBNull.Value AndAlso Not kmnInfDR("komonsakiID") Is DBNull.Value AndAlso Not kmnInfDR("KomonsakiName") Is DBNull.Value Then
                '顧問先フォルダ作成
                'PGコメント：e-PAP顧問先番号_顧問先名
                shainCodeName = rootFolPath & "\" & kmnInfDR("komonsakiID") & "_" & kmnInfDR("KomonsakiName")
                ' CreateDirectory does nothing if the folder already exists, so rerunning the
                ' button only adds what is missing.
                System.IO.Directory.CreateDirectory(shainCodeName)

                nenVer = kmnInfDR("DataVersionNen")

                ' Clients whose version table was not loaded get only their client folder.
                If shainDS.Tables.Contains(nenVer) Then

                    'e-PAP社員フォルダ作成
                    'PGコメント：社員番号_社員名
                    shainDR = shainDS.Tables(nenVer).Select("NaibuID = '" & GetNenNaibuID(kmnInfDR) & "'", "ShainCode ASC")
                    If Not shainDR Is Nothing AndAlso shainDR.Length > 0 Then
                        For Each shainInfoDR In shainDR
                            If Not shainInfoDR("ShainCode") Is DBNull.Value AndAlso Not shainInfoDR("ShainName") Is DBNull.Value Then

                                Try
                                    System.IO.Directory.CreateDirectory(shainCodeName & "\" & shainInfoDR("ShainCode") & "_" & shainInfoDR("ShainName"))

                                Catch ex As Exception
                                    ' A new structure is built for each failure so every list
                                    ' entry keeps its own values.
                                    errListWK = New strcErrList
                                    errListWK.komonsakiID = kmnInfDR("komonsakiID")
                                    errListWK.komonsakiName = kmnInfDR("KomonsakiName")
                                    errListWK.shainCode = shainInfoDR("ShainCode")
                                    errListWK.shainName = shainInfoDR("ShainName")
                                    errListWK.exError = ex.Message

                                    shaineErrList.Add(errListWK)
                                End Try
                            End If
                        Next

                    End If
                End If
            End If
        Next
    End Sub
#End Region

#Region "内部ID取得（data.sctKmn）"
    ''' <summary>
    ''' 顧問先情報より、年の内部IDを取得
    ''' </summary>
    ''' <param name="kmnInfDR">顧問先情報データロウ</param>
    ''' <returns>年内部ID</returns>
    ''' <remarks></remarks>
    Private Function GetNenNaibuID(ByVal kmnInfDR As DataRow) As Integer
        Dim userCntDR As New Jalnorex.Pap05.Framework.Data.UserContextData
        Dim fwKomonUtil As New Jalnorex.Pap05.Framework.BusinessLogic.FwkKomonsakiUtilLogic

        '年内部IDを取得
        'PGコメント：複合内部IDから年内部IDを取得
        userCntDR.JimushoID = "Jalnorex00"
        ' The row's NaibuID is treated as a composite ID; GetValidNaibuID turns it into the ID
        ' used in the version's employee table, under the fixed office and subsystem settings set
        ' here.
        userCntDR.Komonsaki.NaibuID = kmnInfDR("NaibuID")
        userCntDR.Komonsaki.Name = kmnInfDR("KomonsakiName")

        userCntDR.SubSystemID = "Nen"
        userCntDR.SubSystemVersion = kmnInfDR("DataVersionNen")

        Return fwKomonUtil.GetValidNaibuID(userCntDR, userCntDR.Komonsaki.NaibuID)
    End Function
#End Region

#Region "e-PAPデータライブラリフォルダ取得"
    ''' <summary>
    ''' e-PAPデータライブラリフォルダ取得
    ''' </summary>
    ''' <returns>e-PAPデータライブラリフォルダパス</returns>
    ''' <remarks></remarks>
    Private Function GetDatalibPath() As String

        Dim regKeySystemInfo As Microsoft.Win32.RegistryKey
        Dim regSectionName As String
        Dim defultPath As String

        ' Reads the shared isCloud flag on the strcCloudInfo type, not on the cloudInfo instance.
        ' Cloud mode reads ExportPath from the current-user key with no suffix.
        If strcCloudInfo.isCloud Then
            regKeySystemInfo = GetRegistryKeyCurrentUser(True, 0, "\SystemInfo")
            regSectionName = "ExportPath"
            defultPath = String.Empty
        Else

            Dim dtWK As DataSet = scanSnapDL.SelectJimushoInfo(Me.cloudInfo)
            ' Outside cloud mode, a non-blank ExportFolderPath in the first office row wins
            ' outright, and the registry is not opened.
            If Not dtWK Is Nothing AndAlso dtWK.Tables(0).Rows.Count >= 1 AndAlso Not dtWK.Tables(0).Rows(0).Item("ExportFolderPath") Is DBNull.Value AndAlso dtWK.Tables(0).Rows(0).Item("ExportFolderPath").ToString().Trim.Length > 0 Then
                Return dtWK.Tables(0).Rows(0).Item("ExportFolderPath")
            End If

            regKeySystemInfo = GetRegistryKeyLocalMachine(False, 0, "\SystemInfo")
            regSectionName = "ePAPFolder"
            defultPath = "DataLib"
        End If

        Try
            If regKeySystemInfo Is Nothing Then
                ' A missing key yields the startup folder itself, without the DataLib suffix.
                Return Application.StartupPath
            End If

            Dim folderPath As String = DirectCast(regKeySystemInfo.GetValue(regSectionName), String)
            If folderPath Is Nothing OrElse folderPath.Equals(String.Empty) Then
                ' An empty value falls back to the startup folder. Outside cloud mode this gives
                ' the startup folder plus \DataLib; in cloud mode it gives the startup folder
                ' alone.
                folderPath = Application.StartupPath & If(defultPath.Length > 0, "\", String.Empty)
            End If

            ' A stored value is joined to DataLib with no separator added, so any backslash
            ' between them must come from the registry value itself.
            Return folderPath & defultPath
        Finally
            ' The Finally block closes the key on every return path after it was opened, including
            ' the early return for a missing key.
            If regKeySystemInfo IsNot Nothing Then
                regKeySystemInfo.Close()
            End If
        End Try

    End Function
#End Region

#End Region
End Class
