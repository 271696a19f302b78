' Keeps one shared controller that drives context help and the placement of info buttons on
' WinForms screens. SetItemHelpMode switches a FormBase and every IJalnorexHelpControl under it to
' a help cursor. A later click goes through ShowItemHelp, ShowQuickHelp or ShowItemHelpForGrid,
' which look up HelpData through FwkHelpLogicGW, open the help file with ShowHelp and then leave
' help mode. ShowHelp downloads the file to a local cache first when running in cloud mode. The
' KinoKyoka part stores permission and version data in shared fields, so SetKinoKyokaInfo must run
' before GetFormKinoKyokaInfo or SetKinokyokaButton can return anything.
Imports System.Windows.Forms
Imports System.Data
Imports System.IO
Imports System.Drawing
Imports Jalnorex.Pap05.Framework.Data
Imports System.Net
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' Only one instance exists, so the item-help flag and DisposeControls are shared by every form
''' that calls it.
''' </summary>
Public Class HelpController

#Region "シングルトン化"

    ''' <summary>
    ''' Returns the instance built by the shared field initializer; the constructor is private, so
    ''' callers cannot create another one.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As HelpController
        Get
            Return singletonHelpController
        End Get
    End Property

    Private Shared singletonHelpController As HelpController = New HelpController

    ''' <summary>
    ''' True from a successful SetItemHelpMode until ClearItemHelpMode; the guards in both methods
    ''' read it so that repeated calls do nothing.
    ''' </summary>
    Public ReadOnly Property IsItemHelp() As Boolean
        Get
            Return m_IsItemHelp
        End Get
    End Property

    Private m_IsItemHelp As Boolean = False

    Private holdCursor As Cursor

    '2011/02/17追加start
    Public DisposeControls As List(Of Windows.Forms.Control)
    '2011/02/17追加end
    'プライベートコンストラクタ
    Private Sub New()
        ' Filled by GetAllControlsAndDelete with info buttons found on a form, then disposed and
        ' emptied by SetKinokyokaButton; it is empty between those calls.
        DisposeControls = New List(Of Control)
    End Sub
#End Region

#Region "ItemHelp"

    '******************************************************************
    'メソッド名：項目毎ヘルプモード設定
    '機能：Form上のすべてヘルプカーソル設定する
    '返り値：なし
    '作成日:
    '更新日:
    '******************************************************************
    Public Sub SetItemHelpMode(ByVal TargetForm As Jalnorex.Pap05.Framework.UI.FormBase)
        ' Already in help mode: return without applying the cursors a second time.
        If IsItemHelp Then Exit Sub

        ' The form gets its own cursor first, then every help-capable descendant does.
        TargetForm.SetHelpCursor()
        SetHelpCursorAll(TargetForm)

        ' The flag is set only after all cursors are applied, so an exception part-way leaves the
        ' mode recorded as off.
        Me.m_IsItemHelp = True
    End Sub

    ''' <summary>
    ''' Walks depth-first and reaches every descendant, including children of containers that are
    ''' not help controls themselves. The interface test matches by name string.
    ''' </summary>
    Private Sub SetHelpCursorAll(ByVal TargetControl As System.Windows.Forms.Control)
        For Each c As Windows.Forms.Control In TargetControl.Controls
            If c.GetType.GetInterface("IJalnorexHelpControl") IsNot Nothing Then
                Dim HelpControl As IJalnorexHelpControl = DirectCast(c, IJalnorexHelpControl)
                HelpControl.SetHelpCursor()
            End If

            ' Recursion covers nested containers such as panels inside group boxes.
            If c.HasChildren Then
                SetHelpCursorAll(c)
            End If
        Next
    End Sub

    '******************************************************************
    'メソッド名：項目毎ヘルプモードクリア
    '機能：Form上のすべてヘルプカーソルクリア
    '返り値：なし
    '作成日:
    '更新日:
    '******************************************************************
    Public Sub ClearItemHelpMode(ByVal TargetForm As Jalnorex.Pap05.Framework.UI.FormBase)
        ' Not in help mode: return so that the cursors are not cleared twice.
        If Not IsItemHelp Then Exit Sub

        TargetForm.ClearHelpCursor()
        ClearHelpCursorAll(TargetForm)

        Me.m_IsItemHelp = False
    End Sub

    ''' <summary>
    ''' Mirror of SetHelpCursorAll, with the same traversal order and the same interface-name test.
    ''' </summary>
    Private Sub ClearHelpCursorAll(ByVal TargetControl As System.Windows.Forms.Control)
        For Each c As Windows.Forms.Control In TargetControl.Controls
            If c.GetType.GetInterface("IJalnorexHelpControl") IsNot Nothing Then
                Dim HelpControl As IJalnorexHelpControl = DirectCast(c, IJalnorexHelpControl)
                HelpControl.ClearHelpCursor()
            End If

            If c.HasChildren Then
                ClearHelpCursorAll(c)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing outside help mode; otherwise the control's Name becomes the help key through
    ''' ShowQuickHelp.
    ''' </summary>
    Public Sub ShowItemHelp(ByVal TargetControl As Windows.Forms.Control)

        If Not IsItemHelp Then Exit Sub
        ShowQuickHelp(TargetControl)

    End Sub

    ''' <summary>
    ''' For targets whose help key is not a control name, such as grid items. The control must sit
    ''' on a FormBase, because FindForm is cast directly.
    ''' </summary>
    Public Sub ShowItemHelp(ByVal TargetControl As Windows.Forms.Control, ByVal TargetName As String)
        If Not IsItemHelp Then Exit Sub

        ShowItemHelpForGrid(DirectCast(TargetControl.FindForm, FormBase), TargetName)

    End Sub

    ''' <summary>
    ''' Does not check IsItemHelp itself, so it shows help whenever it is called. The item key is
    ''' always TargetControl.Name.
    ''' </summary>
    Public Sub ShowQuickHelp(ByVal TargetControl As Windows.Forms.Control)
        Dim demo As Boolean = False

        ' The HelpDemo registry setting turns on a mode that only reports keys and never opens
        ' help.
        If RegUtil.GetSettingString("HelpDemo", Nothing) = "Y" Then
            demo = True
        End If

        ' A control on no form, or on a form that is not a FormBase, is ignored. FindForm returns
        ' Nothing in the first case, and TypeOf Nothing Is FormBase is False.
        If Not TypeOf TargetControl.FindForm() Is FormBase Then Exit Sub
        Dim TargetForm As FormBase = DirectCast(TargetControl.FindForm, FormBase)

        Dim helpSvc As ServiceGateway.FwkHelpLogicGW = New ServiceGateway.FwkHelpLogicGW()

        ' Demo example: HelpID "A01" and control "txtName" give the title "[A01] txtName" and put
        ' "A01★txtName" on the clipboard. Help mode stays on, so further controls can be clicked.
        If demo Then
            TargetForm.Text = "[" & TargetForm.HelpID & "] " & TargetControl.Name
            Clipboard.SetText(TargetForm.HelpID & "★" & TargetControl.Name)
            Return
        End If

        ' Help is looked up by user context, the form's HelpID and the control name.
        Dim data As HelpData = helpSvc.GetHelpContext(TargetForm.UserContext, TargetForm.HelpID, TargetControl.Name)

        ' No help is registered for this item: leave help mode so the normal cursor comes back.
        If data Is Nothing Then
            ClearItemHelpMode(DirectCast(TargetControl.FindForm, FormBase))
            Exit Sub
        End If

        ' A hidden, temporary FormBase is the parent passed to Help.ShowHelp, and it is disposed
        ' once that call returns.
        Dim frm As FormBase = New FormBase
        frm.Hide()
        ' The file path is the help folder chosen by data.IsSystem joined directly to
        ' HelpNamespace, so the folder path is expected to end in a separator.
        Me.ShowHelp(frm, PathInfo.GetHelpChmPath(data.IsSystem) & data.HelpNamespace, data.Helpcontext)
        frm.Dispose()
        frm = Nothing
        ' Help mode ends after each shown topic, so the user must re-enter it for the next item.
        ClearItemHelpMode(DirectCast(TargetControl.FindForm, FormBase))

    End Sub

    ''' <summary>
    ''' Same flow as ShowQuickHelp, but keyed by TargetName, and it checks IsItemHelp itself.
    ''' </summary>
    Public Sub ShowItemHelpForGrid(ByVal TargetForm As Jalnorex.Pap05.Framework.UI.FormBase, ByVal TargetName As String)

        Dim helpSvc As ServiceGateway.FwkHelpLogicGW = New ServiceGateway.FwkHelpLogicGW()

        If Not IsItemHelp Then Exit Sub

        ' Demo mode behaves as in ShowQuickHelp, with TargetName in place of the control name.
        If RegUtil.GetSettingString("HelpDemo", Nothing) = "Y" Then
            TargetForm.Text = "[" & TargetForm.HelpID & "] " & TargetName
            Clipboard.SetText(TargetForm.HelpID & "★" & TargetName)
            Return
        End If

        Dim data As HelpData = helpSvc.GetHelpContext(TargetForm.UserContext, TargetForm.HelpID, TargetName)

        ' Nothing found: leave help mode, just as when help is shown.
        If data Is Nothing Then
            ClearItemHelpMode(TargetForm)
            Exit Sub
        End If

        Dim frm As FormBase = New FormBase
        frm.Hide()
        Me.ShowHelp(frm, PathInfo.GetHelpChmPath(data.IsSystem) & data.HelpNamespace, data.Helpcontext)
        frm.Dispose()
        frm = Nothing
        ClearItemHelpMode(TargetForm)

    End Sub

    ''' <summary>
    ''' Form-level help passes HelpID as both the form key and the item key. It neither reads nor
    ''' changes help mode, and it does nothing when no data is found.
    ''' </summary>
    Public Sub ShowFormHelp(ByVal TargetForm As Jalnorex.Pap05.Framework.UI.FormBase)

        Dim helpSvc As ServiceGateway.FwkHelpLogicGW = New ServiceGateway.FwkHelpLogicGW()
        Dim data As HelpData = helpSvc.GetHelpContext(TargetForm.UserContext, TargetForm.HelpID, TargetForm.HelpID)

        If data Is Nothing Then Exit Sub

        Dim frm As FormBase = New FormBase
        frm.Hide()
        Me.ShowHelp(frm, PathInfo.GetHelpChmPath(data.IsSystem) & data.HelpNamespace, data.Helpcontext)
        frm.Dispose()
        frm = Nothing

    End Sub


    ''' <summary>
    ''' ヘルプファイルを開きます。
    ''' </summary>
    ''' <param name="parent">ヘルプを開く親コントロール</param>
    ''' <param name="url">ヘルプファイルのパス</param>
    ''' <param name="helpcontext">オープンするヘルプのコンテキストID</param>
    ''' <remarks></remarks>
    Public Sub ShowHelp(ByVal parent As Windows.Forms.Control, ByVal url As String, ByVal helpcontext As String)
        ' Outside cloud mode, url is passed to Help.ShowHelp unchanged. In cloud mode it is
        ' treated as a remote address and replaced by a local cached copy.
        Dim filename As String = Path.GetFileName(url)
        Dim helpfile As Jalnorex.Pap05.Framework.Library.HelpFiles.HelpFile
        Dim mutex As System.Threading.Mutex
        Dim isCloudMode As Boolean = False
        Dim useCache As Boolean = False
        Dim cachePath As String

        ' Cloud mode applies when the running executable, taken from the first command-line
        ' argument and compared upper-cased, matches the fixed cloud executable name, or when
        ' CloudUtil.ForceCloud is set.
        If Path.GetFileName(Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" OrElse CloudUtil.ForceCloud Then

            ' The registered HelpFile entry supplies the TimeStamp used to decide whether the
            ' cached copy is current; an unknown file name is an error.
            helpfile = Library.HelpFiles.Instance.GetHelpFileByName(Path.GetFileName(url))

            If IsNothing(helpfile) Then
                Throw New Jalnorex.Pap05.Framework.Library.Pap05InvalidOperationException("ヘルプファイルが見つかりませんでした。")
            End If

            ' The cache folder sits under the InstallPosition setting; CreateDirectory also
            ' creates any missing parent folders.
            cachePath = Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud\Cache\Help\")
            If Not Directory.Exists(cachePath) Then
                Directory.CreateDirectory(cachePath)
            End If

            ' Double-checked locking: the first test avoids the mutex when the cache is already
            ' current. The named mutex is keyed by file name, so parallel callers wait for one
            ' download. The second test inside the lock skips the download when another caller has
            ' just refreshed the file.
            If IsNeedCache(cachePath & filename, helpfile) Then
                mutex = New System.Threading.Mutex(False, "Download:" & filename)
                ' Waits with no timeout until the mutex is free.
                mutex.WaitOne(-1, False)

                Try
                    If (IsNeedCache(cachePath & filename, helpfile)) Then
                        ' The stale copy is removed before the new download writes to the same
                        ' path.
                        If System.IO.File.Exists(cachePath & filename) Then
                            System.IO.File.Delete(cachePath & filename)
                        End If

                        Dim cred As NetworkCredential = New NetworkCredential("<user>", "<password>")
                        Using wc As New System.Net.WebClient
                            wc.Credentials = cred
                            wc.DownloadFile(url, cachePath & filename)
                        End Using

                        ' Stamping the file with the server TimeStamp makes IsNeedCache return
                        ' False next time. Without it the write time would be the download time,
                        ' and every call would download again.
                        File.SetLastWriteTime(cachePath & filename, helpfile.TimeStamp)
                    End If
                Catch ex As Exception
                    ' Failures in delete, download or stamping are wrapped with the original as
                    ' inner exception. The Finally block still releases the mutex, so waiting
                    ' callers continue and re-check for themselves.
                    Throw New Jalnorex.Pap05.Framework.Library.Pap05ArgumentException("ヘルプファイルのキャッシュに失敗しました。", ex)
                Finally
                    mutex.ReleaseMutex()
                    mutex.Close()
                End Try

            End If

            ' The local path is used whether or not a download just happened.
            url = cachePath & filename

        End If


        ' With no context the file opens at its default page; otherwise the context string is the
        ' topic to show.
        If IsNothing(helpcontext) Then
            Help.ShowHelp(parent, url)
        Else
            Help.ShowHelp(parent, url, HelpNavigator.Topic, helpcontext)
        End If


    End Sub

    ''' <summary>
    ''' True when the file is missing or its write time differs from TimeStamp in either direction.
    ''' An older copy and a newer copy both count as stale, and only an exact match keeps the cache.
    ''' </summary>
    Private Function IsNeedCache(path As String, helpFile As Library.HelpFiles.HelpFile) As Boolean
        Return Not System.IO.File.Exists(path) _
            OrElse File.GetLastWriteTime(path) <> helpFile.TimeStamp

    End Function

#End Region


#Region "機能許可"
    ''' <summary>
    ''' Icon info passed in from the permission screen; Nothing until SetKinoKyokaInfo runs. Being
    ''' Shared, it outlives any single form.
    ''' </summary>
    Private Shared m_KinoKyokaInfo As List(Of Jalnorex.Pap05.Framework.Library.IconInfo) = Nothing
    ''' <summary>
    ''' Server version data whose T_FwkVersionControl rows map SubSystemID and DataVersion to a
    ''' dotted Revision string.
    ''' </summary>
    Private Shared m_VersionControlDS As DataSet = Nothing
    '機能許可画面から利用可能機能情報を受け取る
    Public Sub SetKinoKyokaInfo(ByVal UserContext As Jalnorex.Pap05.Framework.Data.UserContextData, ByVal KinoKyokaInfo As List(Of Jalnorex.Pap05.Framework.Library.IconInfo))
        '取得した機能許可情報をセットする
        m_KinoKyokaInfo = KinoKyokaInfo
        Dim helpSvc As ServiceGateway.FwkHelpLogicGW = New ServiceGateway.FwkHelpLogicGW
        ' Replaces any earlier version DataSet, so a Dss row from a previous call is dropped
        ' before it is added again.
        m_VersionControlDS = helpSvc.GetVersion(UserContext)

        Dim DssRevision As String
        ' The Dss revision comes from a local ini file rather than the server, and it is added as
        ' an extra version row.
        DssRevision = GetDssRevision()

        ' An empty result covers a missing file, a blank value or a read error; in each case no
        ' Dss row is added.
        If DssRevision <> "" Then
            Dim row As DataRow = m_VersionControlDS.Tables("T_FwkVersionControl").NewRow
            '2011/03/07追加 start
            '--------------------------------------------
            row("SubSystemID") = "Dss"
            ' DataVersion 0 lets GetFormKinoKyokaInfo find this row when it is asked for "Dss"
            ' with version 0.
            row("DataVersion") = 0
            row("Revision") = DssRevision
            '--------------------------------------------
            '2011/03/07追加 end
            m_VersionControlDS.Tables("T_FwkVersionControl").Rows.Add(row)

        End If


    End Sub
    ''' <summary>
    ''' Reads Revision from the VersionInfo section of VersionInfo.ini under the Dss server root. A
    ''' blank value or any logged exception yields ""; a non-blank value is returned untrimmed.
    ''' </summary>
    Private Function GetDssRevision() As String
        Dim Revision As String
        Try
            Dim FileName As String = PathInfo.GetDssServerRootPath & "VersionInfo.ini"

            Revision = IniFileUtil.GetIni("VersionInfo", "Revision", "", FileName)
            If Revision.Trim = "" Then
                Return ""
            Else
                Return Revision
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.ErrorLevel, ex.ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the shared list itself, or Nothing before SetKinoKyokaInfo has run.
    ''' </summary>
    Public Function getKinoKyokaInfo() As List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
        Return m_KinoKyokaInfo
    End Function
    '機能許可画面でセットされた利用可能機能情報からフォーム単位の情報を取得する。
    Public Function GetFormKinoKyokaInfo(ByVal SubSystemID As String, ByVal FormID As String, ByVal DataVersion As Integer) As List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
        '2011/02/14追加start
        '------------------------------
        Try
            ' Without version data nothing can be filtered, so callers get Nothing and place no
            ' buttons.
            If m_VersionControlDS Is Nothing Then Return Nothing

            ' Uses the first version row for this subsystem and DataVersion, and splits its
            ' Revision on "."; for example, "3.2" gives Revision1 3 and Revision2 2. With no row
            ' or fewer than two numeric parts, an exception is raised, logged and rethrown.
            Dim versionrows() As DataRow = m_VersionControlDS.Tables("T_FwkVersionControl").Select("SubsystemID = '" & SubSystemID & "' AND DataVersion = " & DataVersion)
            Dim revision() As String = Split(versionrows(0)("Revision").ToString, ".")
            Dim Revision1 As Integer = CInt(revision(0))
            Dim Revision2 As Integer = CInt(revision(1))
            Dim kinokyoka As List(Of Library.IconInfo)
            '共通・全体機能の場合
            If SubSystemID.ToUpper = "FWK" Or SubSystemID.ToUpper = "CMM" Then

                Dim kinokyokaNow As List(Of Jalnorex.Pap05.Framework.Library.IconInfo) = _
                    (From Icon As Jalnorex.Pap05.Framework.Library.IconInfo In m_KinoKyokaInfo _
                        Where Icon.SubSystemID.ToUpper = SubSystemID.ToUpper).ToList
                Dim kinokyokaNow2 As List(Of Jalnorex.Pap05.Framework.Library.IconInfo) = _
                    (From Icon As Jalnorex.Pap05.Framework.Library.IconInfo In kinokyokaNow _
                        Where Icon.Revision1 < Revision1 Or _
                        (Icon.Revision1 = Revision1 And Icon.Revision2 <= Revision2)).ToList

                ' Form IDs are compared upper-cased, like subsystem IDs, so case differences do
                ' not matter.
                kinokyoka = (From Icon As Jalnorex.Pap05.Framework.Library.IconInfo In kinokyokaNow2 _
                    Where Icon.FormID.ToUpper = FormID.ToUpper).ToList
            Else
                'アプリフォームの場合

                Dim KinoKyokaNow As List(Of Jalnorex.Pap05.Framework.Library.IconInfo) = _
                    (From Icon As Jalnorex.Pap05.Framework.Library.IconInfo In m_KinoKyokaInfo _
                        Where Icon.SubSystemID.ToUpper = SubSystemID.ToUpper And Icon.Revision1 = Revision1 And Icon.Revision2 <= Revision2).ToList

                kinokyoka = (From Icon As Jalnorex.Pap05.Framework.Library.IconInfo In KinoKyokaNow _
                    Where Icon.FormID.ToUpper = FormID.ToUpper).ToList
            End If
            ' Can be an empty list when nothing matches this form.
            Return kinokyoka

        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.ErrorLevel, ex.ToString)
            Throw ex
        End Try
        '------------------------------
        '2011/02/14追加end
    End Function


    '機能許可表示マスタからデータを取得
    Public Function GetKinoKyokaDispManageInfo(ByVal UserContext As Jalnorex.Pap05.Framework.Data.UserContextData) As DataSet
        ' Creates a new gateway on each call and returns the server DataSet as is.
        Dim helpSvc As ServiceGateway.FwkHelpLogicGW = New ServiceGateway.FwkHelpLogicGW
        Return helpSvc.GetKinoKyokaDispManageInfo(UserContext)
    End Function
    '機能許可適用情報をフォームに貼り付ける
    '2011/02/14旧バージョン残しておく
    Public Sub SetKinokyokaButton(ByVal formObject As Form, ByVal UserContext As Jalnorex.Pap05.Framework.Data.UserContextData)
        formObject.ResumeLayout(False)
        Dim ctls As Dictionary(Of String, Control)
        Dim KinoKyokaDispManageInfo As DataSet
        Dim KinoKyokaInfo As List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
        Dim subsystem As String
        Dim n As Integer
        Dim m As Control
        Dim button As JalnorexKinokyokaInfoButton
        Dim location1 As Point
        Dim parenttmp As Control
        Dim rows() As DataRow
        Try
            formObject.ResumeLayout(True)
            'OKインフォメーションをサーバー登録した時のサブシステム対策はむずかしいよ!!
            If UserContext.SubSystemID = "" _
                        Or (UserContext.SubSystemID.ToUpper = "NMB") _
                        Or (((UserContext.SubSystemID.ToUpper = "HTS" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "KKT" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "KOJ" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "NEN" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "HCS" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "SHZ" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "SZK" And UserContext.SubSystemVersion = 0))) Then
                subsystem = "Cmm"
            Else
                subsystem = UserContext.SubSystemID
            End If
            '2011/02/18変更start
            KinoKyokaInfo = New List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
            '2011/02/14変更start
            '-----------------------------------------------------
            KinoKyokaInfo = GetFormKinoKyokaInfo(subsystem, formObject.Name, UserContext.SubSystemVersion)
            '2011/02/18変更end
            If KinoKyokaInfo Is Nothing OrElse KinoKyokaInfo.Count = 0 Then Exit Sub
            ' Rows in this table act as suppressions: a control with a matching row gets no
            ' button.
            KinoKyokaDispManageInfo = GetKinoKyokaDispManageInfo(UserContext)
            ctls = New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
            '2011/02/17変更start
            '-----------------------------------------------------
            'コントロールの削除
            ctls = GetAllControlsAndDelete(formObject, ctls)
            For Each c As Control In DisposeControls
                c.Dispose()
            Next
            DisposeControls.Clear()
            '-----------------------------------------------------
            '2011/02/17変更end
            If KinoKyokaInfo.Count <> 0 Then
                For n = 0 To KinoKyokaInfo.Count - 1
                    ' A ControlID without a control of that name on the form is skipped.
                    If ctls.ContainsKey(KinoKyokaInfo.Item(n).ControlID) Then
                        m = ctls.Item(KinoKyokaInfo.Item(n).ControlID)

                        Dim sql As String = _
                                "SubSystemID = '" & subsystem & "'" _
                                & " And Revision1 = " & KinoKyokaInfo.Item(n).Revision1 _
                                & " And Revision2 = " & KinoKyokaInfo.Item(n).Revision2 _
                                & " And FormNodeID = '" & KinoKyokaInfo.Item(n).FormID & "'" _
                                & " And ControlName = '" & KinoKyokaInfo.Item(n).ControlID & "'"
                        ' A non-empty result means display is turned off for this exact subsystem,
                        ' revision, form and control.
                        rows = KinoKyokaDispManageInfo.Tables("M_FwkKinoKyokaDispManageInfo").Select(sql)
                        If rows.Length = 0 Then
                            ' Hidden controls get no button.
                            If m.Visible = False Then
                                Continue For
                            End If
                            button = New JalnorexKinokyokaInfoButton

                            button.Usercontext = UserContext
                            button.SubSystemID = subsystem
                            button.Revision1 = KinoKyokaInfo.Item(n).Revision1
                            button.Revision2 = KinoKyokaInfo.Item(n).Revision2
                            button.Revision3 = KinoKyokaInfo.Item(n).Revision3
                            button.FormID = KinoKyokaInfo.Item(n).FormID
                            button.ControlID = KinoKyokaInfo.Item(n).ControlID
                            button.InfoKbn = KinoKyokaInfo.Item(n).InfoKbn
                            button.LinkURL = KinoKyokaInfo.Item(n).LinkURL
                            button.LocationX = KinoKyokaInfo.Item(n).LocationX
                            button.LocationY = KinoKyokaInfo.Item(n).LocationY
                            'NMBK_3-524_その他_まだKOJがきてしまう(透明に移ってない！！)
                            'ループ文で全部の親を調べる
                            parenttmp = m
                            Dim parent As Control = m
                            Dim headerX As Integer = 0
                            Dim headerY As Integer = 0
                            Dim locationpoint As Point
                            ' Sums the Location of every ancestor up to the top-level control.
                            ' Subtracting the form's screen Location leaves only the offsets of
                            ' the containers between m and the form.
                            Do While parenttmp.Parent IsNot Nothing
                                headerX = headerX + parenttmp.Parent.Location.X
                                headerY = headerY + parenttmp.Parent.Location.Y
                                parenttmp = parenttmp.Parent
                            Loop
                            headerX = headerX - formObject.Location.X
                            headerY = headerY - formObject.Location.Y
                            ' Finds m's origin in the top-level client area. Subtracting the
                            ' container offsets below turns it into coordinates within m's parent,
                            ' before the control's width and the icon offsets are added.
                            locationpoint = parenttmp.PointToClient(parent.PointToScreen(New Point(0, 0)))
                            ' Example: a panel at (10,20) on the form holds m at (5,5), 100 wide,
                            ' with LocationX 3 and LocationY 0. The result is (15-10+100+3,
                            ' 25-20+0) = (108,5): just right of m, in the panel's coordinates.
                            location1.X = locationpoint.X - headerX + parent.Size.Width + NullReplace.NInt(KinoKyokaInfo.Item(n).LocationX)
                            location1.Y = locationpoint.Y - headerY + NullReplace.NInt(KinoKyokaInfo.Item(n).LocationY)

                            ' Cleanup finds earlier buttons by their type, not by this name
                            ' prefix.
                            button.Name = "btnKinoAppeal" + m.Name
                            button.Location = location1
                            button.Anchor = m.Anchor
                            ' The button joins m's own container and copies m's Anchor, so it
                            ' keeps its place beside m when the container resizes.
                            button.Parent = m.Parent
                            button.ToolTipSetting(button, KinoKyokaInfo.Item(n).ToolTip)
                            ' When AccessController reports remote access and the user's
                            ' IsKomonsakiUser is set, the menu item ToolStripMenuItem1 is hidden
                            ' on this button.
                            If AccessController.Instance.isRemote() And UserContext.User.IsKomonsakiUser Then
                                button.ContextMenuStrip1.Items("ToolStripMenuItem1").Visible = False
                            End If
                            m.Parent.Controls.Add(button)
                            ' Brings the button in front of siblings that overlap it.
                            button.BringToFront()
                        End If
                    End If
                Next
            End If
            formObject.ResumeLayout(False)
            '2011/02/14変更end
            '-----------------------------------------------------
        Catch ex As Exception
            ' Errors are logged and swallowed; buttons already added stay on the form.
            Logger.Instance.WriteLine(LogLevel.ErrorLevel, ex.ToString)
        End Try
    End Sub
    '2011/02/18追加start
    Public Sub SetKinokyokaButton(ByVal formObject As Form, ByVal ControlObject As Control, ByVal UserContext As Jalnorex.Pap05.Framework.Data.UserContextData)
        formObject.ResumeLayout(False)
        Dim ctls As Dictionary(Of String, Control)
        Dim KinoKyokaDispManageInfo As DataSet
        Dim KinoKyokaInfo As List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
        Dim subsystem As String
        Dim n As Integer
        Dim m As Control
        Dim button As JalnorexKinokyokaInfoButton
        Dim location1 As Point
        Dim parenttmp As Control
        Dim rows() As DataRow
        Try
            formObject.ResumeLayout(True)
            'OKインフォメーションをサーバー登録した時のサブシステム対策はむずかしいよ!!
            If UserContext.SubSystemID = "" _
                        Or (UserContext.SubSystemID.ToUpper = "NMB") _
                        Or (((UserContext.SubSystemID.ToUpper = "HTS" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "KKT" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "KOJ" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "NEN" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "HCS" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "SHZ" And UserContext.SubSystemVersion = 0) _
                        Or (UserContext.SubSystemID.ToUpper = "SZK" And UserContext.SubSystemVersion = 0))) Then
                ' Same subsystem mapping as the form overload, so both overloads choose the same
                ' revision filter.
                subsystem = "Cmm"

            Else
                subsystem = UserContext.SubSystemID
            End If
            '2011/02/18変更start
            KinoKyokaInfo = New List(Of Jalnorex.Pap05.Framework.Library.IconInfo)
            '2011/02/14変更start
            '-----------------------------------------------------
            KinoKyokaInfo = GetFormKinoKyokaInfo(subsystem, ControlObject.Name, UserContext.SubSystemVersion)
            '2011/02/18変更end
            If KinoKyokaInfo Is Nothing OrElse KinoKyokaInfo.Count = 0 Then Exit Sub
            KinoKyokaDispManageInfo = GetKinoKyokaDispManageInfo(UserContext)
            ctls = New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
            '2011/02/17変更start
            '-----------------------------------------------------
            'コントロールの削除
            ctls = GetAllControlsAndDelete(ControlObject, ctls)
            For Each c As Control In DisposeControls
                c.Dispose()
            Next
            DisposeControls.Clear()
            '-----------------------------------------------------
            '2011/02/17変更end
            If KinoKyokaInfo.Count <> 0 Then
                For n = 0 To KinoKyokaInfo.Count - 1
                    If ctls.ContainsKey(KinoKyokaInfo.Item(n).ControlID) Then
                        m = ctls.Item(KinoKyokaInfo.Item(n).ControlID)

                        Dim sql As String = _
                                "SubSystemID = '" & subsystem & "'" _
                                & " And Revision1 = " & KinoKyokaInfo.Item(n).Revision1 _
                                & " And Revision2 = " & KinoKyokaInfo.Item(n).Revision2 _
                                & " And FormNodeID = '" & KinoKyokaInfo.Item(n).FormID & "'" _
                                & " And ControlName = '" & KinoKyokaInfo.Item(n).ControlID & "'"
                        rows = KinoKyokaDispManageInfo.Tables("M_FwkKinoKyokaDispManageInfo").Select(sql)
                        If rows.Length = 0 Then
                            If m.Visible = False Then
                                Continue For
                            End If
                            button = New JalnorexKinokyokaInfoButton

                            button.Usercontext = UserContext
                            button.SubSystemID = subsystem
                            button.Revision1 = KinoKyokaInfo.Item(n).Revision1
                            button.Revision2 = KinoKyokaInfo.Item(n).Revision2
                            button.Revision3 = KinoKyokaInfo.Item(n).Revision3
                            button.FormID = KinoKyokaInfo.Item(n).FormID
                            button.ControlID = KinoKyokaInfo.Item(n).ControlID
                            button.InfoKbn = KinoKyokaInfo.Item(n).InfoKbn
                            button.LinkURL = KinoKyokaInfo.Item(n).LinkURL
                            button.LocationX = KinoKyokaInfo.Item(n).LocationX
                            button.LocationY = KinoKyokaInfo.Item(n).LocationY
                            'NMBK_3-524_その他_まだKOJがきてしまう(透明に移ってない！！)
                            'ループ文で全部の親を調べる
                            parenttmp = m
                            Dim parent As Control = m
                            Dim headerX As Integer = 0
                            Dim headerY As Integer = 0
                            Dim locationpoint As Point
                            Do While parenttmp.Parent IsNot Nothing
                                headerX = headerX + parenttmp.Parent.Location.X
                                headerY = headerY + parenttmp.Parent.Location.Y
                                parenttmp = parenttmp.Parent
                            Loop
                            headerX = headerX - formObject.Location.X
                            headerY = headerY - formObject.Location.Y
                            ' Same placement arithmetic as the form overload; the result is
                            ' relative to m's parent.
                            locationpoint = parenttmp.PointToClient(parent.PointToScreen(New Point(0, 0)))
                            location1.X = locationpoint.X - headerX + parent.Size.Width + NullReplace.NInt(KinoKyokaInfo.Item(n).LocationX)
                            location1.Y = locationpoint.Y - headerY + NullReplace.NInt(KinoKyokaInfo.Item(n).LocationY)

                            button.Name = "btnKinoAppeal" + m.Name
                            button.Location = location1
                            button.Anchor = m.Anchor
                            button.Parent = m.Parent
                            button.ToolTipSetting(button, KinoKyokaInfo.Item(n).ToolTip)
                            If AccessController.Instance.isRemote() And UserContext.User.IsKomonsakiUser Then
                                button.ContextMenuStrip1.Items("ToolStripMenuItem1").Visible = False
                            End If
                            m.Parent.Controls.Add(button)
                            button.BringToFront()
                        End If
                    End If
                Next
            End If
            formObject.ResumeLayout(False)
            '2011/02/14変更end
            '-----------------------------------------------------
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.ErrorLevel, ex.ToString)
        End Try
    End Sub


    '2011/02/18追加end
    Public Function GetAllControls(ByVal top As Control, ByVal ctls As Dictionary(Of String, Control)) As Dictionary(Of String, Control)
        For Each c As Control In top.Controls
            GetAllControls(c, ctls)
            If Not ctls.ContainsKey(c.Name) Then
                ctls.Add(c.Name, c)
            End If
        Next
        Return ctls
    End Function
    '2011/02/17追加start
    Public Function GetAllControlsAndVisible(ByVal top As Control, ByVal ctls As Dictionary(Of String, Control)) As Dictionary(Of String, Control)
        For Each c As Control In top.Controls
            GetAllControlsAndVisible(c, ctls)
            If Not ctls.ContainsKey(c.Name) Then
                If TypeOf c Is JalnorexKinokyokaInfoButton Then
                    c.Visible = False
                Else
                    ctls.Add(c.Name, c)
                End If
            End If
        Next
        Return ctls
    End Function
    ''' <summary>
    ''' Info buttons are queued in DisposeControls instead of being disposed here, because disposing
    ''' would change the Controls collection while it is being iterated. The name check comes first,
    ''' so a control whose name is already present is skipped, even if it is an info button.
    ''' </summary>
    Public Function GetAllControlsAndDelete(ByVal top As Control, ByVal ctls As Dictionary(Of String, Control)) As Dictionary(Of String, Control)

        For Each c As Control In top.Controls
            GetAllControlsAndDelete(c, ctls)
            If Not ctls.ContainsKey(c.Name) Then
                If TypeOf c Is JalnorexKinokyokaInfoButton Then
                    DisposeControls.Add(c)
                Else
                    ctls.Add(c.Name, c)
                End If
            End If

        Next

        Return ctls
    End Function
    '2011/02/17追加end
#End Region

End Class
