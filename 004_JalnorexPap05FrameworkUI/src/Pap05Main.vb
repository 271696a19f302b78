Imports System.Threading
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Data.FwkConst
Imports Microsoft.Win32
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.CommonWebapi.Model
''' <summary>
''' e-pap05.UIの起点となるクラスです。
''' </summary>
''' <remarks></remarks>
<ClassVersion("13.0.2")> _
Public Class Pap05Main

    ''' <summary>
    ''' Registry subkey that the remote-client path reads under HKEY_LOCAL_MACHINE. The same path
    ''' under HKEY_CURRENT_USER is the target that regCopy fills and regSync refreshes before login.
    ''' </summary>
    Private Const ePAPReg As String = "SOFTWARE\JalnorexSoftware\ePap\SystemInfo"
    ''' <summary>
    ''' Main raises this just before the message loop starts. By then the top menu form and the side
    ''' menu are already open, so subscribers can rely on them existing.
    ''' </summary>
    Public Shared Event ShowTopMenu()

    ''' <summary>
    ''' Set on the worker thread by GetDwldInfo_DoWork and read on the UI thread by the timer tick.
    ''' DoWork finishes before GetDwldInfo_Completed stores a non-Nothing backGWk_ResultValue, so
    ''' the tick only reads this after it has been assigned.
    ''' </summary>
    Private Shared myInfoResultModel As InfoResultModel

#Region " クラス内変数宣言 "

    ''' <summary>起動時に実行のタイマー</summary>
    Private Shared WithEvents backGWk_timer As System.Windows.Forms.Timer
    ''' <summary>起動時実行のバックグラウンドワーカー</summary>
    Private Shared backGWk As New System.ComponentModel.BackgroundWorker
    ''' <summary>バックグラウンド処理の結果値を保持</summary>
    Private Shared backGWk_ResultValue As Object = Nothing
    ''' <summary>バックグラウンド処理実行時のパラメータ</summary>
    Private Structure backGWk_Args
        ''' <summary>
        ''' User context handed to the background notice fetch; Main passes the same instance the
        ''' login form was given.
        ''' </summary>
        Public usercontext As UserContextData
        ''' <summary>
        ''' Copied from the cloud flag in Main and forwarded to DwldUtil.CheckDwldInfo on the worker
        ''' thread.
        ''' </summary>
        Public isCloud As Boolean
    End Structure
    ''' <summary>バックグラウンド処理の結果クラス</summary>
    Private Structure backGWk_Result
        ''' <summary>
        ''' Download notice table taken from NewsInfoResultData.DwldInfo, later assigned to the
        ''' notice form by the timer tick.
        ''' </summary>
        Public dwldinfo As System.Data.DataTable
        Public userid As String
    End Structure

    ''' <summary>
    ''' Set to True in Main right after the top menu form is opened. Until then both exception
    ''' handlers force the process to end with exit code 99, because Application.Run has not started
    ''' yet.
    ''' </summary>
    Public Shared LoadFlg As Boolean = False
#End Region

#Region " クラス内定数宣言 "
    'http://pinvoke.net/default.aspx/user32.FlashWindowEx
    Private Const FLASHW_CAPTION As Int32 = 1
    Private Const FLASHW_TRAY As Int32 = 2
    ''' <summary>
    ''' FLASHW_ALL is the value the timer tick passes, so both the caption and the taskbar button
    ''' flash (1 Or 2 = 3).
    ''' </summary>
    Private Const FLASHW_ALL As Int32 = 3
    Private Const FLASHW_TIMER As Int32 = 4
    Private Const FLASHW_TIMERNOFG As Int32 = 12
    '
    'http://www.vbforums.com/showthread.php?t=420904
    '  行動 	  値 	  定数 	
    '停止 	0 	FLASHW_STOP 	
    ' タイトルバーの点滅 	1 	FLASHW_CAPTION 	
    ' タスクバーの点滅 	2 	FLASHW_TRAY 	
    ' 　タスクバーとタイトルバーの両方点滅 	3 	FLASHW_ALL 	
    '　キャプションが点滅し、元に戻ります 4 FLASHW_TIMER 	
    ' フォアグランド・ウィンドウになり,元に戻ります 	12 	FLASHW_TIMERNOFG 	
    Private Const FLASHW_STOP As Int32 = 0
    ''' <summary>
    ''' FlashWindowEx
    ''' </summary>
    ''' <param name="FWInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.DllImportAttribute("User32",
      EntryPoint:="FlashWindowEx", CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
      ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function FlashWindowEx(ByRef FWInfo As FLASHWINFO) As Integer
    End Function
    ''' <summary>
    ''' Sequential layout keeps the fields in declared order for the native FlashWindowEx call.
    ''' cbSize must hold the marshalled size of the structure itself, which the tick fills in with
    ''' Marshal.SizeOf.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure FLASHWINFO
        Public cbSize As Int32
        Public hwnd As IntPtr
        Public dwFlags As Int32
        Public uCount As Int32
        Public dwTimeout As Int32
    End Structure
    ''' <summary>
    ''' Value passed to the IsOS export by IsWindowsServer; with it the call reports whether the
    ''' running system is any server edition.
    ''' </summary>
    Private Const OS_ANYSERVER As Integer = 29
    'http://msdn.microsoft.com/en-us/library/windows/desktop/ms724833(v=vs.85).aspx
    <DllImport("shlwapi.dll", EntryPoint:="#437", SetLastError:=True)> _
    Private Shared Function IsOS(ByVal os As Integer) As Boolean
    End Function
#End Region


    'フレームワークアップデート情報画面
    Private Shared frmUpdateInfo As frmFwkUpdateInfo = Nothing

    ''' <summary>
    ''' スレッド例外のハンドラ
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub ExceptionHandler(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        ' Registered in Main on Application.ThreadException, so it receives exceptions thrown on
        ' the UI thread once that registration has been made. It logs the exception chain, reports
        ' it to the user, then shuts down.
        Logger.Instance.WriteLine(LogLevel.Error, _
                                  "Pap05Main.ExceptionHandlerの例外発生。")
        ExceptionLogger(e.Exception)
        UIUtil.ShowErrorMessage("システムエラーが発生しました。" & ControlChars.CrLf _
                                & e.Exception.Message, _
                                 e.Exception, MessageBoxButtons.OK, MessageBoxIcon.Error, True)
        ' Application.Exit closes open forms and ends Application.Run once it is running. While
        ' LoadFlg is still False there is no message loop started from Main yet, so the process is
        ' ended directly.
        Application.Exit()
        If LoadFlg = False Then
            System.Environment.Exit(99)
        End If
    End Sub
    ''' <summary>
    ''' Registered on the AppDomain's UnhandledException event, so it also sees exceptions from
    ''' non-UI threads.
    ''' </summary>
    Public Shared Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim ex As Exception = e.ExceptionObject
        Logger.Instance.WriteLine(LogLevel.Error, _
                                  "Pap05Main.UnhandledExceptionHandlerの例外発生。")
        ' Logs the same exception chain as ExceptionHandler.
        ExceptionLogger(ex)
        UIUtil.ShowErrorMessage("システムエラーが発生しました。" & ControlChars.CrLf _
                                & ex.Message, _
                                 ex, MessageBoxButtons.OK, MessageBoxIcon.Error, True)

        ' Unlike ExceptionHandler, there is no Application.Exit here. After the top menu has
        ' loaded, this handler only logs and shows the message.
        If LoadFlg = False Then
            System.Environment.Exit(99)
        End If
    End Sub
    ''' <summary>
    ''' Writes one log entry per exception and then follows InnerException. nest starts at 0 and is
    ''' incremented before logging, so the outermost exception is logged at nest 1. Recursion stops
    ''' when nest reaches 6. That means at most six entries: the exception plus five inner
    ''' exceptions.
    ''' </summary>
    Private Shared Sub ExceptionLogger(ByVal ex As Exception, Optional ByVal nest As Integer = 0)
        nest += 1
        ' Format item {0} is CrLf, so message, source, stack trace, "module:method" and help link
        ' each land on their own line.
        Logger.Instance.WriteLine(LogLevel.Error, _
                                  String.Format("{1}{0}{2}{0}{3}{0}{4}:{5}{0}{6}", _
                                   ControlChars.CrLf, _
                                   ex.Message, _
                                   ex.Source, _
                                   ex.StackTrace, _
                                   ex.TargetSite.Module, _
                                   ex.TargetSite.Name, _
                                   ex.HelpLink))
        If (Not ex.InnerException Is Nothing AndAlso nest < 6) Then
            ExceptionLogger(ex.InnerException, nest)
        End If
    End Sub

    ''' <summary>
    ''' メインのエントリーポイント
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Main(ByVal args() As String)

        ' Must run before any form or message box is created so that controls pick up visual
        ' styles.
        Application.EnableVisualStyles()
        'ログレベルををトランザクション管理のクラス変数にセット
        Logger.Instance.LogLevel = ClientConfiguration.Instance.LogLevel

        ' The executable file name, compared in upper case, selects the log file. The cloud
        ' executable logs to its own file; any other name uses the standard one.
        If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper = "EPAPCLOUD.EXE" Then
            Logger.Instance.LogFileName = ClientConfiguration.Instance.LogFileNameCloud
        Else
            Logger.Instance.LogFileName = ClientConfiguration.Instance.LogFileName
        End If


        '最初にログファイルを削除
        Logger.Instance.DeleteLogFile()
        ' Uses the executable file name so the log shows which of the builds started.
        Logger.Instance.WriteLine(LogLevel.Normal, (System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0))) + "アプリケーション起動")
        Logger.Instance.WriteTrace(LogLevel.Detail, "in")

        'クラウド版の判定
        Dim _Cloud_ePAP As Boolean = False
        ' The cloud flag comes from the same file-name test. It later selects the maintenance
        ' check, the update paths, the login timeout, polling intervals and how notices are
        ' fetched.
        If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper = "EPAPCLOUD.EXE" Then
            _Cloud_ePAP = True
        End If

        'e-papアップデート逆スマートアップデートチェック
        Try
            ' If the installer left SetupFlg as "True" and the setup message script exists, the
            ' script is launched and startup stops. This happens before the handlers and mutex
            ' exist, so there is nothing to release. Any registry or launch error is swallowed and
            ' startup continues.
            Dim setupFlg As String = RegUtil.GetSettingString("SetupFlg", "InstallInfo")
            Dim swk_str1 As String = (RegUtil.GetSettingString("InstallPosition", "InstallInfo"))
            Dim pp1 As String = "ePAP"
            If _Cloud_ePAP Then
                pp1 = "ePAPCloud"
            End If
            ' The path is built by plain concatenation, so InstallPosition must end with a
            ' separator. For example, "C:\X\" plus the cloud folder gives
            ' "C:\X\ePAPCloud\System\SetupMsg.vbs".
            If setupFlg = "True" AndAlso System.IO.File.Exists(swk_str1 + pp1 + "\System\SetupMsg.vbs") Then
                Dim swkProcess1 As New System.Diagnostics.Process
                swkProcess1.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                swkProcess1.StartInfo.FileName = swk_str1 + pp1 + "\System\SetupMsg.vbs"
                swkProcess1.Start()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ''* 和暦！ 
        If TypeOf Application.CurrentCulture.Calendar Is System.Globalization.JapaneseCalendar Then
            ' A Japanese era calendar in the user's culture would format years by era. Startup
            ' refuses to continue rather than run with it. The Else branch pins the thread to
            ' ja-JP with user overrides disabled, so the default Gregorian calendar is used
            ' regardless of regional settings.
            MsgBox("地域と言語のオプション設定が『和暦』になっています。『西暦(日本語)』に設定を変更してください。", MsgBoxStyle.OkOnly, "ログイン")
            Exit Sub
        Else
            '西暦への置き換え（条件付元号を西暦に）
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("ja-JP", False)
        End If
        '-----------------------------------------------
        'IMEを起動する
        '-----------------------------------------------
        Try
            ' Launches the IME console helper hidden and waits until it is idle. Any failure, such
            ' as the file being absent, is ignored so startup continues.
            Dim objProcess As New System.Diagnostics.Process()
            With objProcess
                .StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                .StartInfo.FileName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) + "\conime.exe"
                .Start()
                .WaitForInputIdle()
                .Dispose()
            End With
        Catch ex As Exception
        End Try

        ' Exceptions raised in the steps above are not routed to these handlers because they are
        ' only attached here.
        AddHandler Application.ThreadException, New ThreadExceptionEventHandler(AddressOf ExceptionHandler)
        AddHandler Thread.GetDomain.UnhandledException, New UnhandledExceptionEventHandler(AddressOf UnhandledExceptionHandler)

        ' The named mutex is the single-instance guard across processes. WaitOne(0) tests
        ' ownership without waiting. The name does not depend on which executable is running, so
        ' the standard, cloud and remote builds also block each other.
        Dim appMutex As New Mutex(False, "Jalnorex.Pap05.{213EF2D3-2967-46aa-991B-4AC0CEBC3267}")
        If appMutex.WaitOne(0, False) = False Then
            MsgBox("e-PAPが起動中です。", MsgBoxStyle.OkOnly, "ログイン")
            Exit Sub
        End If

        Dim ePAPRFlg As Boolean = False
        ' The remote build is detected by its executable file name, just like the cloud build.
        If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0)).ToUpper = "EPAPR.EXE" Then
            ePAPRFlg = True
        End If

        'Windowsサーバ・NGOSの制限
        '運用中止
        '1)	Windows Me, 98, 95
        '2)	NT 4.0
        '3)	Windows 2000
        Dim ngStr As String = NGOSCheck()
        ' NGOSCheck returns an OS name only for blocked systems. The remote build skips this block
        ' and carries on even on such a system.
        If ngStr <> "" Then
            If ePAPRFlg = False Then
                ngStr = ngStr & "のサポートは終了しました。" & vbCrLf
                ngStr = ngStr & "ご利用いただくには Windows Vista SP2 以上の環境が必要です。" & vbCrLf
                ngStr = ngStr & "e-PAPを終了します。"
                MessageBox.Show(ngStr, "ログイン", MessageBoxButtons.OK, MessageBoxIcon.Error)
                appMutex.ReleaseMutex()
                appMutex.Close()
                Exit Sub
            End If
        End If

        If ePAPRFlg = False Or Not _Cloud_ePAP Then
            ' Windows ヘルプの無効化
            ' 未登録WebサイトのWindows ヘルプ表示を無効にし、既存のWindows ヘルプを実行...へようこそ
            Try
                ' Writes HTML Help restriction values under HKEY_LOCAL_MACHINE. This needs write
                ' access to the machine hive; failures are swallowed and startup goes on.
                Dim hkCu As RegistryKey
                hkCu = Registry.LocalMachine.CreateSubKey("Software\Microsoft\HTMLHelp\1.x\HHRestrictions")
                hkCu.SetValue("EnableFrameNavigationInSafeMode", 1, RegistryValueKind.DWord)
                hkCu.SetValue("MaxAllowedZone", 3, RegistryValueKind.DWord)
                hkCu.Close()
                hkCu = Registry.LocalMachine.CreateSubKey("Software\Microsoft\HTMLHelp\1.x\ItssRestrictions")
                hkCu.SetValue("MaxAllowedZone", 3, RegistryValueKind.DWord)
                hkCu.Close()

            Catch ex As Exception
            End Try
        End If

#Region " ePAPクラウドユーティリティダウンロード更新情報 "
        '●クラウド版用から追加●2013/03/08
        If _Cloud_ePAP Then
            ' Cloud build: the server's maintenance status is checked before login. ReturnCode
            ' "00" means the query succeeded. Any other code shows the returned message and stops
            ' startup.
            Dim cloudTool As New CloudUtil
            Try
                Dim maintenanceInfo As MaintenanceModel = cloudTool.GetMaintenanceInfo()
                If maintenanceInfo.ReturnCode = "00" Then
                    Select Case maintenanceInfo.Status
                        ' Only the Start and Starting statuses show the maintenance dialog, and
                        ' startup continues only if it returns OK. Every other status falls
                        ' through to normal startup.
                        Case MaintenanceModel.MaintenanceStatus.Start, MaintenanceModel.MaintenanceStatus.Starting
                            'メンテナンス用の警告画面を表示
                            Dim frmMainte As New frmFwkMaintenance
                            Dim mainteResult As DialogResult
                            With frmMainte
                                .MaintenanceInfo = maintenanceInfo
                                .UseForceClose = False
                                .Caller = frmFwkMaintenance.CallerType.Startup
                                mainteResult = .ShowDialog()
                                .Dispose()
                            End With
                            If mainteResult <> DialogResult.OK Then
                                Exit Sub
                            End If
                    End Select

                Else
                    UIUtil.ShowErrorMessage(maintenanceInfo.ReturnMessage, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                    Exit Sub
                End If
            Catch ex As Exception
                '通信エラー 起動しない
                Logger.Instance.WriteLine(LogLevel.Error, "クラウドのメンテナンス情報の確認時に例外が発生しました。" & ControlChars.CrLf & ex.ToString())
                ' The message shown depends on whether CheckAccessCertify reports a working
                ' connection. Either way the error dialog ends startup.
                Dim Rmsg As String
                If cloudTool.CheckAccessCertify = False Then
                    Rmsg = "インターネットに接続されておりません。" & ControlChars.NewLine _
                                           & "インターネット接続状況を確認してから起動してください。"
                Else
                    Rmsg = "e-PAPクラウドのサーバが現在利用できません。" & ControlChars.NewLine _
                                        & "申し訳ありませんが、しばらく待ってから再度、" & ControlChars.NewLine _
                                        & "e-PAPクラウドを起動してください。"
                End If
                Dim frm As New frmFwkMessageInfo("e-PAPクラウド 起動エラー", _
                   Rmsg, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                frm.ShowDialog()
                Exit Sub
            End Try
        End If
#End Region

        'ePAPRの場合、LocalTyeがリモート設定の場合は続行する。リモートでない場合は終了する
        If ePAPRFlg = True Then
            ' Remote build: LocalType is read from HKEY_LOCAL_MACHINE, and startup continues only
            ' for the remocon type.
            Dim swkReg As RegistryKey
            swkReg = Registry.LocalMachine.OpenSubKey(ePAPReg, False)
            Dim lmt As LocalType = swkReg.GetValue("LocalType")
            swkReg.Close()
            If lmt <> LocalType.remocon Then
                MsgBox("この環境ではリモート機能は使用できません。")
                Exit Sub
            Else
                'ログイン前にローカルレジストリをカレントユーザーにコピーする。
                If Registry.CurrentUser.OpenSubKey(ePAPReg) Is Nothing Then
                    ' On this user's first remote start, the whole machine key tree is copied.
                    ' TerminalID is then blanked, so the check before login generates and saves a
                    ' fresh GUID for this user.
                    regCopy(ePAPReg)
                    RegUtil.SaveSettingString("TerminalID", "", "SystemInfo")
                Else
                    ' Once the user key exists, only the fixed set of values in regSync is
                    ' refreshed from the machine key.
                    regSync()
                End If
            End If
        End If

        'アクティブウィンドウのタイムアウト設定
        Try
            ' A ForegroundLockTimeout of exactly 200000 is reset to 0, which lets this application
            ' bring its windows to the front. Any other value is left untouched. A missing key or
            ' access error is ignored.
            Dim hkCu As RegistryKey
            hkCu = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop", True)
            Dim tout As Integer = hkCu.GetValue("ForegroundLockTimeout")
            If tout = 200000 Then
                hkCu.SetValue("ForegroundLockTimeout", 0)
            End If
            hkCu.Close()
        Catch ex As Exception
        End Try

        'IE11対応
        '***************************************
        '* レジストリに登録する
        '***************************************
        Try
            ' A FEATURE_BROWSER_EMULATION value of 11000, keyed by this executable's file name,
            ' makes hosted WebBrowser controls render in IE11 mode.
            Dim strKeys As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
            Dim strValue As String = IO.Path.GetFileName(Environment.GetCommandLineArgs(0))
            Dim MyKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strKeys)
            MyKey.SetValue(strValue, 11000, RegistryValueKind.DWord)
            MyKey.Close()
        Catch ex As Exception
            '実行環境での登録権限がない場合エラーとなります
        End Try


        '運用期間チェック
        Dim opeWarningEnd As String
        ' OperationChangeDate is expected as an eight-character yyyyMMdd string. From change date
        ' D, a start at D+13 gives span.Days 13 and is allowed, with D+13 passed to the login form
        ' as the last day. A start at D+14 is blocked. With no stored date, opeWarningEnd stays
        ' Nothing.
        Dim strOpeChange As String = RegUtil.GetSettingString("OperationChangeDate", "SystemInfo")
        If strOpeChange <> "" AndAlso strOpeChange.Length = 8 Then
            Dim opChangeDate As New DateTime(strOpeChange.Substring(0, 4), strOpeChange.Substring(4, 2), strOpeChange.Substring(6, 2))
            Dim span As TimeSpan = Now.Subtract(opChangeDate)
            If span.Days >= 14 Then
                MsgBox("スタンドアロン運用での変更期限が切れたので、e-PAPのログインできません。" + vbCrLf + _
                    "運用形態変更画面で、スタンドアロン→クライアントに変更を行いログインしてください。", _
                    MsgBoxStyle.Critical, "ログイン")
                Exit Sub
            Else
                opeWarningEnd = opChangeDate.AddDays(13).ToString("yyyy/MM/dd")
            End If
        End If

        '*******************************************
        '* フレームワークアップデートチェック処理
        '*******************************************
        Dim UpdProDialog As JalnorexProgressDialog = New JalnorexProgressDialog
        ' The two progress dialogs are created once and reused by the client-update and
        ' smart-update phases. The Visible flags record which one is open, so the catch blocks
        ' close only that one.
        Dim UpdProDialogVisible As Boolean = False
        Dim DwldProDialog As JalnorexProgressDialog = New JalnorexProgressDialog
        Dim DwldProDialogVisible As Boolean = False

        Try
            'スマートアップデートより先に行う
            '#################################
            'クライアントアップデート				
            '#################################
            'ローカル運用時のEpapフォルダチェック
            Dim lmt As LocalType
            lmt = RegUtil.GetSettingInteger("LocalType", "SystemInfo")
            Dim MsgInfo As New MessageInfoData
            ' Non-cloud installs of type localOnly or protectionSinkRoot need the shared data
            ' folder. If it is missing, the mutex is released and startup ends after the message.
            If _Cloud_ePAP = False AndAlso (lmt = LocalType.localOnly Or lmt = LocalType.protectionSinkRoot) Then
                'e-Papフォルダチェック共通化
                Dim ePapFolder As String = RegUtil.GetSettingString("ePAPFolder", "SystemInfo")
                If Not System.IO.Directory.Exists(ePapFolder) Then
                    Dim msg As String = ePapFolder & "フォルダが見つかりませんでした。"
                    msg &= ControlChars.CrLf
                    msg &= "サーバが正常に稼動しているか確認した上でもう一度ログインしてください。"
                    msg &= ControlChars.CrLf
                    msg &= "ログインできない場合は、テクニカルサポートボタンをクリックしテクニカルＱシートを印刷後、テクニカルセンターへＦＡＸをお願いします。"
                    Logger.Instance.WriteLine(LogLevel.Normal, msg)
                    Dim forMessageInfo As New frmFwkMessageInfo("ログイン", _
                        msg, MessageBoxButtons.OK, MessageBoxIcon.Information, True, New Exception(msg))
                    forMessageInfo.ShowDialog()
                    appMutex.ReleaseMutex()
                    appMutex.Close()
                    Exit Sub
                End If
            End If
            Dim myClsUpdate As New UpdateUtil

            'アップデート処理
            If lmt <= LocalType.localOnly Then
                If myClsUpdate.IsUpdate(_Cloud_ePAP) Then

                    Dim AutoUpdatePath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate\Auto Update\RebootRequired"
                    ' If Windows has a pending reboot recorded under the update key, the client
                    ' update cannot proceed and startup stops.
                    If RegUtil.Has64SubKey(AutoUpdatePath) Then
                        Dim msg As String
                        msg = "Windowsより再起動の要求がありました。" & ControlChars.NewLine
                        msg &= "クライアントアップデートを進めるにはOSの再起動が必要です。" & ControlChars.NewLine
                        msg &= "再起動後ログインしてください。" & ControlChars.NewLine
                        Logger.Instance.WriteLine(LogLevel.Normal, msg)
                        MessageBox.Show(msg, "ログイン", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        appMutex.ReleaseMutex()
                        appMutex.Close()
                        Exit Sub
                    End If
                    ' Cloud build on a server OS: the user must confirm the update with Yes,
                    ' otherwise startup stops.
                    If _Cloud_ePAP AndAlso IsWindowsServer() Then

                        'サーバOSの場合は確認を行う
                        Dim svmsg As String
                        svmsg = vbCrLf & "以下の注意文をご確認の上、[はい]または[いいえ]を選択してください。" & vbCrLf & vbCrLf & vbCrLf
                        svmsg &= "＜確認＞" & vbCrLf & vbCrLf
                        svmsg &= "ご利用中の機器はサーバＯＳです。e-PAPクラウドはサーバＯＳでの動作保証をしていません。" & vbCrLf & vbCrLf
                        svmsg &= "e-PAPクラウドをご利用いただくには、e-PAPクラウド・クライアントシステムのアップデート"
                        svmsg &= "をおこなう必要がありますが、処置中にコンピュータの再起動がかかる場合がありますのでご注意ください。" & vbCrLf & vbCrLf
                        svmsg &= "※e-PAPクラウドでは再起動を実施しておりませんが、お使いの機器が自動" & vbCrLf
                        svmsg &= "　で判断して再起動される場合があります。"
                        Dim frmBig As New frmFwkBigMessageInfo("ログイン", svmsg, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, False, False, Nothing)
                        If frmBig.ShowDialog() = Windows.Forms.DialogResult.No Then
                            appMutex.ReleaseMutex()
                            appMutex.Close()
                            Exit Sub
                        End If

                    End If

                    'ここでドライブの空き容量をチェック
                    Dim DLocalCheck As New Jalnorex.Pap05.Framework.Library.DriveSpaceCheckUtil
                    If _Cloud_ePAP Then

                        ' The cloud check returns one entry per drive that lacks space. Any entry
                        ' stops startup, and each drive with its required space is listed in the
                        ' message.
                        Dim spaceList As List(Of SpaceCheckData) = DLocalCheck.CloudClientUpdate()
                        If spaceList.Count > 0 Then
                            Dim smsg As String
                            'ドライブの空き領域が不足しているためセットアップを中断します。
                            '領域を空けてから再度セットアップしてください。
                            '（<Drive>：<needSpace>以上の空き領域が必要です。）
                            smsg = "ドライブの空き領域が不足しているためセットアップを中断します。" & vbCrLf
                            smsg &= "領域を空けてから再度セットアップしてください。" & vbCrLf & vbCrLf
                            For Each sptData As SpaceCheckData In spaceList
                                smsg &= sptData.Drive & "ドライブ：" & sptData.NeedSpaceString & "以上の空き領域が必要です。" & vbCrLf
                            Next
                            MessageBox.Show(smsg, "ログイン", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            appMutex.ReleaseMutex()
                            appMutex.Close()
                            Exit Sub
                        End If

                    Else
                        ' The non-cloud check returns Nothing when space is sufficient; otherwise
                        ' it returns text describing the shortfall, which is appended to the
                        ' message.
                        Dim strTmp As String = DLocalCheck.DriveSpaceCheck("U", lmt, RegUtil.GetSettingString("InstallPosition", "InstallInfo"), Nothing)
                        If strTmp IsNot Nothing Then
                            Dim smsg As String
                            'ドライブの空き領域が不足しているためセットアップを中断します。
                            '領域を空けてから再度セットアップしてください。
                            smsg = "ドライブの空き領域が不足しているためセットアップを中断します。" & vbCrLf
                            smsg &= "領域を空けてから再度セットアップしてください。" & vbCrLf & vbCrLf
                            smsg &= strTmp & vbCrLf
                            MessageBox.Show(smsg, "ログイン", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            appMutex.ReleaseMutex()
                            appMutex.Close()
                            Exit Sub
                        End If
                    End If


                    UpdProDialog.UseTimer = True
                    UpdProDialog.Maximum = 10
                    UpdProDialog.Minimum = 1
                    UpdProDialog.Title = "ログイン"
                    UpdProDialog.Message = "クライアントアップデートの準備中です..."
                    UpdProDialog.Show()
                    UpdProDialogVisible = True

                    '更新準備
                    Logger.Instance.WriteTrace(LogLevel.Detail, "in_アップデート準備")
                    ' Here False from CheckUpdatedFile means the update must be applied. The
                    ' preparation dialog is swapped for the update dialog and UpdateExec runs. If
                    ' UpdateExec returns False, startup ends. A True result closes the preparation
                    ' dialog and carries on.
                    If myClsUpdate.CheckUpdatedFile(_Cloud_ePAP) = False Then
                        UpdProDialog.Close()
                        UpdProDialogVisible = False
                        Logger.Instance.WriteTrace(LogLevel.Detail, "in_アップデート準備終了")

                        DwldProDialog.UseTimer = True
                        DwldProDialog.Maximum = 10
                        DwldProDialog.Minimum = 1
                        DwldProDialog.Title = "ログイン"
                        DwldProDialog.Message = "クライアントアップデート中です..."
                        DwldProDialog.Show()
                        DwldProDialogVisible = True

                        '更新処理
                        Logger.Instance.WriteTrace(LogLevel.Detail, "in_アップデート中")
                        If myClsUpdate.UpdateExec = False Then
                            DwldProDialog.Close()
                            DwldProDialogVisible = False
                            Logger.Instance.WriteTrace(LogLevel.Detail, "in_アップデート中終了")
                            appMutex.ReleaseMutex()
                            appMutex.Close()
                            Exit Sub
                        End If

                    Else
                        UpdProDialog.Close()
                        UpdProDialogVisible = False
                    End If

                End If
            End If

        Catch ex As Exception
            ' Any exception during the client update closes the open dialog, releases the mutex,
            ' reports the error and ends startup.
            If UpdProDialogVisible = True Then
                UpdProDialog.Close()
                UpdProDialogVisible = False
            End If
            If DwldProDialogVisible = True Then
                DwldProDialog.Close()
                DwldProDialogVisible = False
            End If
            appMutex.ReleaseMutex()
            appMutex.Close()
            'クライアントアップデートを終了します。
            UIUtil.ShowErrorMessage(ex.Message & ControlChars.CrLf &
                                    "アプリケーションを終了します。", _
                                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation, False)
            Exit Sub
        End Try


        '#################################
        'スマートアップデート				
        '#################################

        If _Cloud_ePAP = False Then
            Try
                'システムのLocalTypeが0以下は実行
                Dim lmt As LocalType
                lmt = RegUtil.GetSettingInteger("LocalType", "SystemInfo")
                If lmt <= LocalType.localOnly Then
                    'サーバでセットアップ中であればセットアップしない
                    Dim swf As FwkLoginLogicGW
                    swf = New FwkLoginLogicGW
                    ' While the server is setting up the smart update, the user is informed and
                    ' login proceeds without updating the client.
                    If swf.GetDwldSetupFlg() = True Then
                        UIUtil.ShowInfomationMessage("サーバでスマートアップデートのセットアップ中のため、クライアントのアップデートができませんでした。", MessageBoxButtons.OK, MessageBoxIcon.Information, False)
                    Else
                        Dim UpdateUtil As New UpdateUtil
                        If UpdateUtil.IsDwldUpdate Then
                            UpdProDialog.UseTimer = True
                            UpdProDialog.Maximum = 10
                            UpdProDialog.Minimum = 1
                            UpdProDialog.Title = "ログイン"
                            UpdProDialog.Message = "『e-PAPスマートアップデート』のアップデートの準備中です..."
                            UpdProDialog.Show()
                            UpdProDialogVisible = True

                            '更新準備
                            Logger.Instance.WriteTrace(LogLevel.Detail, "『e-PAPスマートアップデート』のアップデート準備中")
                            ' In this phase True from CheckDwldUpdatedFile means proceed. That is
                            ' the opposite sense from CheckUpdatedFile in the client update above.
                            If UpdateUtil.CheckDwldUpdatedFile Then
                                UpdProDialog.Close()
                                UpdProDialogVisible = False
                                Logger.Instance.WriteTrace(LogLevel.Detail, "『e-PAPスマートアップデート』のアップデート準備終了")

                                DwldProDialog.UseTimer = True
                                DwldProDialog.Maximum = 10
                                DwldProDialog.Minimum = 1
                                DwldProDialog.Title = "ログイン"
                                DwldProDialog.Message = "『e-PAPスマートアップデート』のアップデート中です..."
                                DwldProDialog.Show()
                                DwldProDialogVisible = True

                                '更新処理
                                Logger.Instance.WriteTrace(LogLevel.Detail, "『e-PAPスマートアップデート』のアップデート中")
                                If UpdateUtil.DwldUpdateExec Then
                                    ' After a successful smart update, the tray program is
                                    ' restarted before the progress dialog closes.
                                    UpdateUtil.RestartDwldSystemTray()

                                    DwldProDialog.Close()
                                    DwldProDialogVisible = False
                                    Logger.Instance.WriteTrace(LogLevel.Detail, "『e-PAPスマートアップデート』のアップデート終了")
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Errors in the smart update only close the dialogs and show a message. Unlike the
                ' client update, startup continues to the login form.
                If UpdProDialogVisible = True Then
                    UpdProDialog.Close()
                    UpdProDialogVisible = False
                End If
                If DwldProDialogVisible = True Then
                    DwldProDialog.Close()
                    DwldProDialogVisible = False
                End If
                UIUtil.ShowErrorMessage(ex.Message & ControlChars.CrLf &
                                        "『e-PAPスマートアップデート』のアップデートを終了します。", _
                                         MessageBoxButtons.OK, MessageBoxIcon.Exclamation, False)
            End Try
        End If


        'ログイン画面を表示
        Dim uc As New UserContextData()
        ' The office ID is fixed on the context before the login form fills in the rest.
        uc.JimushoID = "Jalnorex00"
        Dim pf As New frmLogin
        pf.UserContext = uc
        pf.TerminalName = Environment.MachineName

        '運用形態変更終わり日付
        pf.OperationChangeEnd = opeWarningEnd

        Dim TerminalID As String
        TerminalID = RegUtil.GetSettingString("TerminalID", "SystemInfo")
        ' The terminal GUID is created once per registry profile and reused on later starts. The
        ' remote path blanks it on first copy so each user gets their own GUID.
        If TerminalID = "" Then
            'GUIDを端末IDとして登録
            TerminalID = System.Guid.NewGuid.ToString
            RegUtil.SaveSettingString("TerminalID", TerminalID, "SystemInfo")
        End If

        pf.TerminalGuid = TerminalID

        If _Cloud_ePAP Then
            ' The cloud login form gets a longer timeout value (180) than the standard one (15).
            pf.TimeOut = 180
        Else
            pf.TimeOut = 15
        End If

        ' If the login form returns anything other than OK, the form is disposed, the mutex is
        ' released and the application ends.
        If pf.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            pf.Dispose()
            appMutex.ReleaseMutex()
            Exit Sub
        End If


        '-----------------------------------------------
        'グローバル変数にログインデータユーザーコンテキストと端末名をセット
        '-----------------------------------------------
        FormController.Instance.UserContext = pf.UserContext

        '-----------------------------------------------
        '案内情報を取得
        '-----------------------------------------------
        GuideController.Instance.Load()

        '-----------------------------------------------
        'パス情報を取得
        '-----------------------------------------------
        PathController.Instance.Load()

        ' LoginController polls every 60 (cloud) or 5 (standard), with a timeout of 180, starting
        ' right after login.
        LoginController.Instance.UserContext = pf.UserContext
        LoginController.Instance.TerminalGuid = pf.TerminalGuid
        If _Cloud_ePAP Then
            LoginController.Instance.PollingTime = 60
        Else
            LoginController.Instance.PollingTime = 5
        End If
        LoginController.Instance.PollingTimeout = 180
        LoginController.Instance.PollingStart()

        If _Cloud_ePAP Then
            ' Only the cloud build runs periodic maintenance monitoring, with an interval value of
            ' 600.
            MaintenanceController.Instance.UserContext = uc
            MaintenanceController.Instance.MonitoringTime = 600
            MaintenanceController.Instance.MonitoringStart()
        End If

        JuyoInfoWatcher.Instance.UserContext = uc
        JuyoInfoWatcher.Instance.IsCloud = _Cloud_ePAP

        '-----------------------------------------------
        'トップメニュー処理
        '-----------------------------------------------
        '排他制御一覧初期処理（強制処理） 2014/01/30
        '-----------------------------------------------
        Dim exclusionGW As FwkExclusionLogicGW = New FwkExclusionLogicGW
        Dim myUC As UserContextData
        myUC = pf.UserContext
        ' Exclusion entries left by this user are cleared at login. They are cleared again after
        ' the message loop ends.
        exclusionGW.ClearMyExclusion(myUC)

        ' 前回のデバッグログを削除
        Dim controller As New FwkProcessLoggingLogicGW()
        ' Asks the service to remove process logs older than 365.
        controller.DeleteOldLog(myUC, 365)


        pf.Dispose()

        ' Starts as Cancel, so the top menu opens only when a branch below sets it to OK.
        Dim rslt As DialogResult = DialogResult.Cancel

        Dim downloadCheck As Boolean
        downloadCheck = AccessController.Instance.HasDownloadService()
        If _Cloud_ePAP = False Then

            If downloadCheck Then
                '重要なお知らせ情報とダウンロードお知らせ情報の表示
                Try
                    Dim dmy As DownloadLibrary
                    dmy = New DownloadLibrary
                    Dim juyoInfoModel As InfoResultModel
                    ' Important notices are fetched only when a network is available, and only for
                    ' a non-remote start or an admin-group user on the remote build.
                    If My.Computer.Network.IsAvailable Then
                        If Not ePAPRFlg OrElse AccessController.Instance.IsAdminGroupNoServiceGW() Then
                            juyoInfoModel = dmy.GetJuyoInfoWEBData(uc, "1")
                        End If
                    End If
                    If Not juyoInfoModel Is Nothing AndAlso juyoInfoModel.JuyoInfoList.Count > 0 Then
                        JuyoDisp = True
                    End If
                    ' The order of these rules matters. The flag starts True and is cleared when
                    ' notices are turned off, then forced True by important notices. The later
                    ' checks for op-change date, newest client version, remote non-admin user and
                    ' protection sink types can still clear it.
                    Dim DwldInfoExecFlg As Boolean
                    DwldInfoExecFlg = True
                    If Not DwldServiceData.Instance.UseNoticeFlg Then
                        DwldInfoExecFlg = False
                    End If

                    If JuyoDisp = True Then
                        DwldInfoExecFlg = True
                    End If

                    '-----------------------------------------------
                    'ローカル運用or第1階層以降で一度もログインしない、クライアントが既に最新の場合、お知らせ情報を表示しない
                    '-----------------------------------------------
                    strOpeChange = RegUtil.GetSettingString("OperationChangeDate", "SystemInfo")
                    If strOpeChange <> "" AndAlso strOpeChange.Length = 8 Then
                        DwldInfoExecFlg = False
                    End If

                    Dim intLoctype As LocalType
                    intLoctype = RegUtil.GetSettingInteger("LocalType", "SystemInfo")
                    If intLoctype = LocalType.localOnly Then
                        Dim u As UpdateUtil
                        u = New UpdateUtil
                        If u.IsHighestClientVersion() Then
                            DwldInfoExecFlg = False
                        End If
                    End If


                    'リモート端末の場合、運用所属以外が初回ログインの時や、ユーザーが既に最新の時は、お知らせ情報が表示されない
                    If AccessController.Instance.isRemote And Not AccessController.Instance.IsAdminGroup(uc) Then
                        DwldInfoExecFlg = False
                    End If
                    If intLoctype = LocalType.protectionSinkLeaves _
                    OrElse intLoctype = LocalType.protectionSinkRoot Then
                        DwldInfoExecFlg = False
                    End If

                    If DwldInfoExecFlg = True Then
                        Dim infoRslt As NewsInfoResultData
                        infoRslt = DwldUtil.CheckDwldInfo(uc, _Cloud_ePAP)
                        ' When the notice window is shown, its dialog result becomes rslt. Closing
                        ' it with anything but OK ends startup without the top menu. An exception
                        ' anywhere in this block is logged and treated as OK.
                        If infoRslt.NewInfo = True Or JuyoDisp = True Then
                            Dim uiFrm As New frmFwkUpdateInfo
                            uiFrm.DwldInfo = infoRslt.DwldInfo
                            uiFrm.UserID = uc.User.UserID
                            uiFrm.UserContext = uc
                            If JuyoDisp = True Then
                                uiFrm.JuyoInfo = juyoInfoModel
                            End If
                            rslt = uiFrm.ShowDialog()
                            uiFrm.Dispose()
                        Else
                            rslt = DialogResult.OK
                        End If
                    Else
                        rslt = DialogResult.OK
                    End If

                Catch ex As Exception
                    Logger.Instance.WriteTrace(LogLevel.Detail, "ダウンロードお知らせ情報画面を呼び出し時にエラー発生しました。" & ControlChars.NewLine & ex.ToString())
                    rslt = DialogResult.OK
                End Try
            Else
                rslt = DialogResult.OK
            End If

            ' With the option licence valid on a remote terminal, the remote config drive is
            ' checked up to twice. Each failed check is followed by a 5000 ms sleep on the UI
            ' thread, so an unavailable drive delays startup by 10 seconds before the warning.
            Dim optionLicence As OptionLicenceResultData = AccessController.Instance.HasOptionLicence(uc, "Zai", "Ver27")
            If optionLicence.LicenceState = OptionLicenceKbn.Valid Then
                If AccessController.Instance.isRemote() Then
                    '5秒間隔でローカル側のドライブが接続されるのを最大2回までチェックする
                    Dim isAvailableLocalDrive As Boolean = False
                    For i As Integer = 1 To 2
                        isAvailableLocalDrive = System.IO.Directory.Exists(FwkEPapInputControlData.RemoteClientConfigPathRoot)
                        If isAvailableLocalDrive Then
                            Exit For
                        End If
                        System.Threading.Thread.Sleep(CInt(5000))
                    Next
                    FwkEPapInputControlData.IsReadyConfigRemoteDrive = isAvailableLocalDrive

                    If Not isAvailableLocalDrive Then
                        UIUtil.ShowMessage(LoginController.Instance.UserContext, "Fwk_Wrn_LocalDriveTimeout", "", "", "", "", "", "")
                    End If
                End If
            End If
        Else
            ' The cloud build goes straight to the top menu; notices are fetched on a background
            ' worker and shown later by the timer tick.
            rslt = DialogResult.OK

            'お知らせ情報のBackGroundWorker
            backGWk_timer = New System.Windows.Forms.Timer
            ' The 1000 ms timer polls backGWk_ResultValue until the worker's completion handler
            ' has stored a result.
            backGWk_timer.Interval = 1000
            backGWk_timer.Start()

            backGWk = New System.ComponentModel.BackgroundWorker
            ' Handlers are attached to this new worker here and detached in GetDwldInfo_Completed.
            AddHandler backGWk.DoWork, AddressOf GetDwldInfo_DoWork
            AddHandler backGWk.RunWorkerCompleted, AddressOf GetDwldInfo_Completed

            Dim AgmCl As backGWk_Args
            AgmCl.usercontext = uc
            AgmCl.isCloud = _Cloud_ePAP
            backGWk.RunWorkerAsync(AgmCl)
            'bkGWKが完了処理が完了すればfrmUpdateInfoは表示される
        End If

        If rslt = DialogResult.OK Then
            JuyoInfoWatcher.Instance.StartWatch()

            ' Cloud users whose GroupKbn is "1" get the dedicated top menu form; everyone else
            ' gets the standard one.
            If AccessController.Instance.isCloud() AndAlso uc.User.GroupKbn = "1" Then
                'e-papAの場合
                FormController.Instance.Open("frmCmmCloudKigyoTopMenu", Nothing, CType(Nothing, DataHolder))
            Else
                FormController.Instance.Open("frmCmmTopMenu", Nothing, CType(Nothing, DataHolder))
            End If
            ' From here on the exception handlers no longer force the process to exit directly.
            LoadFlg = True

            SideMenuController.OpenSideMenu(uc, False)

            ' frmUpdateInfo is non-Nothing only if the timer tick has already created the notice
            ' window. In that case it keeps focus; otherwise the root form is activated.
            If frmUpdateInfo Is Nothing Then
                FormController.Instance.RootNode.Form.Activate()
            Else
                frmUpdateInfo.Focus()
            End If

            RaiseEvent ShowTopMenu()
            ' Runs the message loop without a main form, so it returns only when Application.Exit
            ' is called; the cleanup below then runs.
            Application.Run()
        End If

        '------------------------------------------------------------------
        '２）EPAPのTempWork直下のフォルダを自動全削除するをTOPメニュー終了時に行う
        'ワーク用フォルダの削除
        '------------------------------------------------------------------
        Dim ePapWorkFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\JalnorexSoftware\ePAP\Temp\Work\"
        ' The work folder under the roaming application data folder is deleted recursively. Errors
        ' such as locked files are ignored.
        If System.IO.Directory.Exists(ePapWorkFolder) Then
            Try
                System.IO.Directory.Delete(ePapWorkFolder, True)
            Catch ex As Exception
            End Try
        End If

        PathController.Instance.Dispose()
        GuideController.Instance.Dispose()
        LoginController.Instance.Dispose()

        Logger.Instance.WriteLine(LogLevel.Normal, (System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs(0))) + "アプリケーション終了")

        If _Cloud_ePAP Then
            MaintenanceController.Instance.Dispose()
            ' Cloud logout is sent only when the context has a user ID.
            If Not uc.User.UserID = String.Empty Then
                Dim cloudTool As New CloudUtil
                cloudTool.Logout(uc.User.UserID)
            End If

        End If

        exclusionGW.ClearMyExclusion(myUC)

        JuyoInfoWatcher.Instance.Dispose()
        ' Pauses 300 ms after disposing the watcher before the final termination step.
        System.Threading.Thread.Sleep(300)

        MobileUtil.ProcessOfProgramTermination(myUC)

        appMutex.ReleaseMutex()
    End Sub


    ''' <summary>
    ''' Copies every value of the machine key into the same path under the current user, then
    ''' recurses into each subkey. Opening with CreateSubKey creates the machine key if it is
    ''' absent. SetValue without a kind infers it from the value's .NET type.
    ''' </summary>
    Private Shared Sub regCopy(ByVal regPath As String)
        Dim LMkey As RegistryKey
        LMkey = Registry.LocalMachine.CreateSubKey(regPath, RegistryKeyPermissionCheck.ReadSubTree)
        Dim CUKey As RegistryKey
        CUKey = Registry.CurrentUser.CreateSubKey(regPath)
        For Each Kstr As String In LMkey.GetValueNames
            CUKey.SetValue(Kstr, LMkey.GetValue(Kstr))
        Next
        For Each Fstr As String In LMkey.GetSubKeyNames
            regCopy(regPath & "\" & Fstr)
        Next
    End Sub

    ''' <summary>
    ''' Refreshes six named values from the machine key into the user key. Missing Fintech values
    ''' are written as empty strings.
    ''' </summary>
    Private Shared Sub regSync()
        Dim LMkey As RegistryKey
        LMkey = Registry.LocalMachine.CreateSubKey(ePAPReg, RegistryKeyPermissionCheck.ReadSubTree)
        Dim CUKey As RegistryKey
        CUKey = Registry.CurrentUser.CreateSubKey(ePAPReg)
        CUKey.SetValue("ePAPFolder", LMkey.GetValue("ePAPFolder"))
        CUKey.SetValue("CloudApiRequestTimeout", LMkey.GetValue("CloudApiRequestTimeout"))
        CUKey.SetValue("CommonApiUrl", LMkey.GetValue("CommonApiUrl"))
        CUKey.SetValue("FintechApiUrl", LMkey.GetValue("FintechApiUrl", ""))
        CUKey.SetValue("FintechApiRequestTimeout", LMkey.GetValue("FintechApiRequestTimeout", ""))
        CUKey.SetValue("IconInfoApiUrl", LMkey.GetValue("IconInfoApiUrl"))

    End Sub

    ''' <summary>
    ''' Returns a name only for Win32NT version 5.1, which is "Windows XP". Every other version
    ''' returns "", for example 5.0, 5.2 or 6.1.
    ''' </summary>
    Private Shared Function NGOSCheck() As String

        Dim myos As System.OperatingSystem = System.Environment.OSVersion
        ' バージョンを取得
        Dim ver As System.Version = myos.Version
        'OSプラットフォーム
        Dim plt As System.PlatformID = myos.Platform
        If plt = PlatformID.Win32NT Then
            Select Case ver.Major
                Case 5
                    Select Case ver.Minor
                        Case 1
                            Return "Windows XP"
                    End Select
            End Select
        End If
        Return ""

    End Function

#Region " 起動時実行のお知らせ情報取得　関連の処理 "

    ''' <summary>
    ''' お知らせ情報取得
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub GetDwldInfo_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Runs on a thread-pool thread. It fetches important notices with kind "2" (the non-cloud
        ' path uses "1"), checks download notices and sets the shared JuyoDisp flag. e.Result gets
        ' a backGWk_Result when there is something to show, or Nothing otherwise. Exceptions are
        ' logged and leave the result as Nothing.
        Try
            Dim args As backGWk_Args = CType(e.Argument, backGWk_Args)
            Dim dwld As DownloadLibrary
            dwld = New DownloadLibrary
            myInfoResultModel = dwld.GetJuyoInfoWEBData(args.usercontext, "2")
            Dim rslt As NewsInfoResultData = DwldUtil.CheckDwldInfo(args.usercontext, args.isCloud)
            If Not myInfoResultModel Is Nothing AndAlso myInfoResultModel.JuyoInfoList.Count > 0 Then
                JuyoDisp = True
            End If
            If JuyoDisp = True OrElse (Not rslt Is Nothing AndAlso rslt.NewInfo = True) Then
                Dim RslvDt As backGWk_Result
                RslvDt.dwldinfo = rslt.DwldInfo
                RslvDt.userid = args.usercontext.User.UserID
                e.Result = RslvDt
            Else
                e.Result = Nothing
            End If
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, "お知らせ情報取得時にエラーが発生しました。" & ControlChars.CrLf & ex.Message, ex.Source)
        End Try

    End Sub
    ''' <summary>
    ''' BackGroundWorkerの終了処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub GetDwldInfo_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Runs after DoWork has finished. It detaches the handlers and disposes the worker. A
        ' Nothing result is turned into String.Empty so the timer tick can tell "finished with
        ' nothing to show" apart from "not finished yet".
        Try
            RemoveHandler backGWk.DoWork, New System.ComponentModel.DoWorkEventHandler(AddressOf GetDwldInfo_DoWork)
            RemoveHandler backGWk.RunWorkerCompleted, New System.ComponentModel.RunWorkerCompletedEventHandler(AddressOf GetDwldInfo_Completed)
            backGWk.Dispose()
            backGWk = Nothing
            If e.Result Is Nothing Then
                backGWk_ResultValue = String.Empty
            Else
                backGWk_ResultValue = e.Result
            End If
        Catch ex As Exception
            UIUtil.ShowErrorMessage("お知らせ情報取得完了処理時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
        End Try
    End Sub
    ''' <summary>
    ''' 起動時タイマー TimeKeepping
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub backGWk_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles backGWk_timer.Tick
        Try
            ' Once any result is present, the timer is stopped and disposed so this block runs
            ' once. The notice form is created either way but shown only when the result is a
            ' backGWk_Result.
            If Not backGWk_ResultValue Is Nothing Then
                frmUpdateInfo = New frmFwkUpdateInfo
                If JuyoDisp = True Then
                    frmUpdateInfo.JuyoInfo = myInfoResultModel
                End If
                backGWk_timer.Stop()
                backGWk_timer.Dispose()
                If backGWk_ResultValue.GetType Is GetType(backGWk_Result) Then
                    frmUpdateInfo.DwldInfo = CType(backGWk_ResultValue, backGWk_Result).dwldinfo
                    frmUpdateInfo.UserID = CType(backGWk_ResultValue, backGWk_Result).userid

                    Dim fwinfo As New FLASHWINFO()
                    fwinfo.cbSize = CType(Marshal.SizeOf(fwinfo), Int32)
                    fwinfo.hwnd = frmUpdateInfo.Handle
                    fwinfo.dwFlags = FLASHW_ALL
                    ' Flashes caption and taskbar three times; a timeout of 0 uses the default
                    ' cursor blink rate.
                    fwinfo.uCount = 3
                    fwinfo.dwTimeout = 0
                    FlashWindowEx(fwinfo)

                    frmUpdateInfo.TopMost = True
                    frmUpdateInfo.Show()
                End If
            End If

        Catch ex As Exception
            UIUtil.ShowErrorMessage("お知らせ情報取得完了監視処理時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
        End Try
    End Sub

#End Region 'お知らせ情報取得関連処理

    ''' <summary>
    ''' Shared by the non-cloud notice path, the background worker and the timer tick. The shown
    ''' code sets it to True and never resets it.
    ''' </summary>
    Private Shared JuyoDisp As Boolean = False

    ''' <summary>
    ''' True when IsOS reports any server edition; Main uses it to ask cloud users for confirmation
    ''' before updating.
    ''' </summary>
    Public Shared Function IsWindowsServer() As Boolean
        IsWindowsServer = Pap05Main.IsOS(Pap05Main.OS_ANYSERVER)
    End Function
End Class
