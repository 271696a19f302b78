' Checks that the scanner application is installed at a suitable version, registers this program
' as its extension in the registry, and drives the application by sending WM_COPYDATA messages to
' its main window. Each public operation finds or launches that window through HandleScanSnapHome,
' packs a fixed-layout structure into unmanaged memory, sends it synchronously and turns the
' integer reply into a ResultData, with GetMessage supplying text for failure codes. A scan needs
' control reserved before it and released after it, which ReserveAndScan does in that order, and
' Dispose also attempts a release. Two ini paths fixed in the constructor carry the link settings
' and the scan information.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Holds only two paths and a flag, so each call looks the window up again; an instance can be kept
''' for a session and disposed to release control.
''' </summary>
Public Class ScanSnapControl
    Implements IDisposable

#Region "定数定義"

    ''' <summary>
    ''' Sent as ASCII in the AppName field of the notify and scan structures and used as the last
    ''' segment of both link registry keys, so changing it changes the name the application sees and
    ''' the keys Regist and UnRegist touch.
    ''' </summary>
    Private Const AppName As String = "Jalnorex_ScanData"
    ''' <summary>
    ''' Written as the Version value under the software key by Regist.
    ''' </summary>
    Private Const AppVersion As String = "1.0.0.0"

#Region "レジストリキー"

    ''' <summary>パス(ScanSnap Homeインストールチェック用)</summary>
    Private Const RegKeyScanSnapPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\PfuSsMon.exe"

    ''' <summary>ScanSnapHomeレジストリキー</summary>
    Private Const RegKeyScanSnapHome = "SOFTWARE\PFU\ScanSnap Software\ScanSnap Home"

    ''' <summary>スキャン連携キー</summary>
    Private Const RegKeyExtensionSmartStorage = "SOFTWARE\PFU\ScanSnap Extension\" & AppName

    ''' <summary>スマートストレージレジストリキー</summary>
    Private Const RegKeySoftwareSmartStorage = "SOFTWARE\PFU\ScanSnap Software\" & AppName

#End Region

#Region "WM_COPYDATA"
    ''' <summary>
    ''' The standard Windows message for handing a block of data to another process's window; the
    ''' receiver may read the block only while SendMessage is in progress.
    ''' </summary>
    Private Const WM_COPYDATA As Integer = &H4A

#End Region


#End Region

#Region "メンバ変数"

    ''' <summary>
    ''' Fixed in the constructor under the user's temp folder; GetInfo deletes this file and
    ''' requests it again on each call.
    ''' </summary>
    Private ReadOnly ScanSnapInfoPath As String
    ''' <summary>
    ''' Sits beside the executable; CreateScanSnapIniFile rewrites it and Regist publishes its path
    ''' as the Config value.
    ''' </summary>
    Private ReadOnly RenkeiIniPath As String

    ''' <summary>
    ''' Set once Dispose has run, so a second Dispose does not try to release control again.
    ''' </summary>
    Private disposedValue As Boolean
#End Region

#Region "WM_COPYDATAに用いられる構造体/列挙定義"

    ' SS_NOTIFY / SS_GETINFO / SS_SCAN の仕様
    ' http://scansnap.fujitsu.com/jp/developer/guide.html#section2

    ''' <summary>
    ''' ScanSnap と連携したアプリケーションの制御権を設定する/解除する(Reserve/Release)
    ''' </summary>
    Private Enum CommandMode
        ''' <summary>
        ''' These values go into the Mode field of SS_NOTIFY.
        ''' </summary>
        Reserve = 0
        Release = 1
    End Enum

    ''' <summary>
    ''' ScanSnap と連携したアプリケーションの制御権を設定する/解除する(Reserve/Release)
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=4)>
    Private Structure SS_NOTIFY
        ''' <summary>
        ''' Takes a CommandMode value; with Pack 4 the struct marshals as 4 bytes of Mode plus 255
        ''' bytes of name, 259 rounded up to 260, and that size is sent as cbData.
        ''' </summary>
        Public Mode As Integer
        ''' <summary>
        ''' ByValArray copies the bytes inline rather than as a pointer, so the receiver finds the
        ''' name inside the same block; unused bytes are zero.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Public AppName() As Byte
    End Structure

    ''' <summary>
    ''' ScanSnap からスキャンした書類が保存されているフォルダパスを取得する(GetInfo)
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=4)>
    Private Structure SS_GETINFO
        ''' <summary>
        ''' Always 0 as filled by SendGetInfoCommand.
        ''' </summary>
        Public Mode As Integer
        ''' <summary>
        ''' Holds the ini path as system code page bytes, zero filled after the path.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Public FileName() As Byte 'データサイズ 255
    End Structure

    ''' <summary>
    ''' ScanSnap のスキャンを開始する(Scan)
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=4)>
    Private Structure SS_SCAN
        ''' <summary>
        ''' Always 0 as filled by SendScanCommand.
        ''' </summary>
        Public Mode As Integer
        ''' <summary>
        ''' A Boolean field marshals as a 4-byte Win32 BOOL by default, so True becomes 1 and False
        ''' 0; the struct totals 4 + 4 + 255 = 263 bytes, padded to 264.
        ''' </summary>
        Public ScanningSide As Boolean '仕様上４バイト 仕様上データサイズ 0:両面 1:片面
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)>
        Public AppName() As Byte 'データサイズ 255
    End Structure

    ''' <summary>
    ''' WM_COPYDATAに渡すための構造体
    ''' </summary>
    Private Structure CopyDataStruct
        ''' <summary>
        ''' Fields follow the order the receiver reads them: a caller-chosen tag, the byte count of
        ''' the block, and its address.
        ''' </summary>
        Public dwData As Integer
        Public cbData As Integer
        Public lpData As IntPtr
    End Structure

    ''' <summary>
    ''' バージョン番号を管理するクラス
    ''' </summary>
    Private Class Version

        ''' <summary>
        ''' Splits on dots and parses up to four parts; a part that is absent or not a whole number
        ''' leaves its property at 0, and parts after the fourth are ignored. For example "2.5.1"
        ''' gives Major 2, Minor 5, Build 1 and Revision 0.
        ''' </summary>
        Public Sub New(ByVal versionString As String)
            Me._VersionString = Trim(versionString)

            Dim arr = Split(Trim(versionString), ".")
            Integer.TryParse(arr(0), Me.Major)

            If arr.Length > 1 Then
                Integer.TryParse(arr(1), Me.Minor)
            End If
            If arr.Length > 2 Then
                Integer.TryParse(arr(2), Me.Build)
            End If
            If arr.Length > 3 Then
                Integer.TryParse(arr(3), Me.Revision)
            End If
        End Sub

        Public ReadOnly Property VersionString() As String

        Public ReadOnly Property Major() As Integer
        Public ReadOnly Property Minor() As Integer
        Public ReadOnly Property Build() As Integer
        Public ReadOnly Property Revision() As Integer

    End Class

#End Region

#Region "受け渡しに用いられるクラス定義"

    ''' <summary>
    ''' 関数結果構造体
    ''' </summary>
    Public Class ResultData
        ''' <summary>取込成功結果</summary>
        Public Property IsSuccess As Boolean
        ''' <summary>メッセージ</summary>
        Public Property Message As String
        ''' <summary>スキャンに使用したiniファイルパス</summary>
        Public Property FilePath As String
    End Class

#End Region

#Region "DLLインポート"

    <DllImport("user32.dll")>
    Private Shared Function SendMessage(hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' This overload marshals the CopyDataStruct by reference, so lParam carries its address as
    ''' WM_COPYDATA expects; the return value is the receiver's reply code.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function SendMessage(hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByRef lp As CopyDataStruct) As IntPtr
    End Function

    ''' <summary>
    ''' Both strings go as ANSI by default; passing vbNullString as the title matches a window of
    ''' the class whatever its caption.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Copies at most nSize characters, terminator included, into the builder, or the default text
    ''' when the key is absent.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Public Shared Function GetPrivateProfileString(lpAppName As String,
                                                   lpKeyName As String,
                                                   lpDefault As String,
                                                   lpReturnedString As StringBuilder,
                                                   nSize As Integer,
                                                   lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' With CharSet Auto the wide-character form is used on current Windows; the call creates the
    ''' file and section when missing and replaces the value of an existing key.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)>
    Public Shared Function WritePrivateProfileString(ByVal lpApplicationName As String,
                                                   ByVal lpKeyName As String,
                                                   ByVal lpString As String,
                                                   ByVal lpFileName As StringBuilder) As Integer
    End Function

#End Region

    ''' <summary>
    ''' Only computes the two ini paths; nothing is created on disk until a method needs it.
    ''' </summary>
    Public Sub New()
        'スキャンスナップ制御用のiniファイル
        ScanSnapInfoPath = Path.Combine(Path.GetTempPath(), $"SmartStorage\ScanSnap\GetInfo.ini")

        'スキャンスナップ連携設定用のiniファイル
        RenkeiIniPath = Path.Combine(My.Application.Info.DirectoryPath, "ScanDataStorage.ScanSnap.ini")

    End Sub

    ''' <summary>
    ''' ScanSnap連携用のiniファイルを作成する
    ''' </summary>
    ''' <param name="saveFolPath"></param>
    ''' <param name="dfltFlag"></param>
    Public Sub CreateScanSnapIniFile(ByVal saveFolPath As String, ByVal dfltFlag As Boolean)

        ' The declared import takes the file name as a StringBuilder, so the path is wrapped once
        ' and reused for every write.
        Dim filePath As StringBuilder = New StringBuilder
        filePath.Append(RenkeiIniPath)

        ' Profile writes merge into an existing file, so deleting it first keeps keys from an
        ' earlier call, such as SaveFolder or the TemplateScanning block of the other mode, from
        ' lingering.
        If File.Exists(filePath.ToString) Then
            File.Delete(filePath.ToString)
        End If

        ' Return values are ignored; a write that fails simply leaves that key out, with no error
        ' reaching the caller.
        WritePrivateProfileString("Info", "IFVersion", "18", filePath)
        WritePrivateProfileString("Launch", "Label", "年末調整社員別控除証明書", filePath)
        WritePrivateProfileString("Launch", "ProfileDescription", "スキャンしたデータを指定したフォルダに保存します。", filePath)
        WritePrivateProfileString("Launch", "ProfileIcon", "22", filePath)
        WritePrivateProfileString("Launch", "ProfileName", "年末調整社員別控除証明書", filePath)
        WritePrivateProfileString("Launch", "AutoSelectProfile", "0", filePath)
        WritePrivateProfileString("Launch", "QuickMenu", "1", filePath)
        WritePrivateProfileString("Launch", "QuickMenuDescription", "スキャンしたデータを指定したフォルダに保存します。", filePath)
        WritePrivateProfileString("Launch", "QuickMenuLabel", "年末調整社員別控除証明書", filePath)
        WritePrivateProfileString("Launch", "QuickMenuRegisterToHome", "2", filePath)
        WritePrivateProfileString("Launch", "WithoutLaunch", "1", filePath)

        WritePrivateProfileString("Application", "AppSetting", "0", filePath)
        WritePrivateProfileString("Scanning", "Rename", "0", filePath)

        ' The two branches are exclusive: False writes only the save folder and True writes only
        ' the TemplateScanning block, so saveFolPath has no effect when dfltFlag is True.
        If dfltFlag = False Then
            WritePrivateProfileString("Scanning", "SaveFolder", saveFolPath, filePath)
        End If

        If dfltFlag = True Then
            WritePrivateProfileString("TemplateScanning", "DocTypeDetection", "1", filePath)
            WritePrivateProfileString("TemplateScanning", "ColorMode", "1", filePath)
            WritePrivateProfileString("TemplateScanning", "ScanningSide", "1", filePath)
            WritePrivateProfileString("TemplateScanning", "ScanMode", "99", filePath)
            WritePrivateProfileString("TemplateScanning", "Rotation", "1", filePath)
            WritePrivateProfileString("TemplateScanning", "Format", "1", filePath)
            WritePrivateProfileString("TemplateScanning", "ContinueScan", "0", filePath)
            WritePrivateProfileString("TemplateScanning", "PaperProtection", "1", filePath)
            WritePrivateProfileString("TemplateScanning", "PaperSize", "0", filePath)
            WritePrivateProfileString("TemplateScanning", "FileNameFormat", "5", filePath)

        End If

    End Sub

    ''' <summary>
    '''スキャンスナップ利用チェック
    ''' </summary>
    Public Function CheckCanScanSnap() As ResultData

        Dim result = New ResultData()
        Dim canUseHome = False '仕様上はスキャンスナップ利用可能のためパス
        Dim canNotUseManager = False '仕様上はスキャンスナップ利用可能のためパス

        '弊社仕様条件チェック
        ' ①)ScanSnap Homeあり
        ' ②)ScanSnap Managerなし

        '①チェック
        If InstalledScanSnapHome() Then
            Dim homeVersion = GetScanSnapHomeVersion()
            ' Accepts 2.5 and later: 2.4 fails, 2.5 and 2.10 pass because Minor is compared as a
            ' number, and any Major of 3 or more passes whatever the Minor.
            If homeVersion.Major > 2 OrElse (homeVersion.Major = 2 AndAlso homeVersion.Minor >= 5) Then
                canUseHome = True
            End If
        End If

        '②チェック
        Dim managerVersion = GetScanSnapMonitorVersion()
        ' No readable monitor version, or a major of 10 or above, counts as the manager program
        ' being absent; a version such as 6.3 leaves the flag False.
        If managerVersion Is Nothing OrElse managerVersion.Major >= 10 Then
            canNotUseManager = True
        End If

        ' Defaults to success with an empty message so the passing path can return as is.
        result.IsSuccess = True
        result.Message = ""

        If ((canUseHome = True) AndAlso (canNotUseManager = True)) Then
            '仕様上もスキャンスナップ利用可能
            Return result
        Else
            '仕様上はスキャンスナップ利用不可
            result.IsSuccess = False
            If canUseHome = False Then
                'ホームのメッセージ
                result.Message = "・バージョンが2.5以後のScanSnap Homeがインストールされていません。"
            End If
            ' When both checks fail the two messages are joined by a line break, the home message
            ' first.
            If canNotUseManager = False Then
                If canUseHome = False Then
                    result.Message &= vbCrLf
                End If
                result.Message &= "・ScanSnap Managerがインストールされています。"
            End If

            Return result
        End If

    End Function

    ''' <summary>
    '''スキャンスナップ連携利用チェック
    ''' </summary>
    Public Function CanScanSnapRenkei() As ResultData
        ' Unlike CheckCanScanSnap, the checks run in order and stop at the first failure, so only
        ' one reason is reported, and Message stays unset on success.
        Dim result = New ResultData()

        Dim currentManagerVersion = GetScanSnapMonitorVersion()

        If Not InstalledScanSnapHome() Then
            result.IsSuccess = False
            result.Message = "ScanSnap Home がインストールされていないため連携設定できません。" & vbCrLf &
                                "ScanSnap Home の2.5以降のバージョンをインストールしてください。"
            Return result
        End If

        ' Same rule as in CheckCanScanSnap: a monitor version with a major below 10 blocks the
        ' link.
        If currentManagerVersion IsNot Nothing AndAlso currentManagerVersion.Major < 10 Then
            result.IsSuccess = False
            result.Message = "ScanSnap Home と Manager の両方がインストールされているため連携設定できません。" & vbCrLf &
                                "ScanSnap Manager をアンインストールしてください。"
            Return result
        End If

        Dim currentHomeVersion = GetScanSnapHomeVersion()
        ' The reverse of the 2.5-or-later test in CheckCanScanSnap; 2.4 fails here, 2.5 passes.
        If (currentHomeVersion.Major < 2) OrElse
                (currentHomeVersion.Major = 2 AndAlso currentHomeVersion.Minor < 5) Then
            result.IsSuccess = False
            result.Message = "ScanSnap Home のバージョンが2.5以前のため連携設定できません。" & vbCrLf &
                                "ScanSnap Home の2.5以降のバージョンをインストールしてください。"
            Return result
        End If

        result.IsSuccess = True
        Return result
    End Function

    ''' <summary>
    ''' ScanSnap Home に対して制御権を取得する
    ''' </summary>
    Public Function Reserve() As ResultData
        Dim result = New ResultData()

        Try
            Dim hWndScanSnap = IntPtr.Zero
            ' May launch the application and wait about ten seconds for its window before giving
            ' up.
            hWndScanSnap = HandleScanSnapHome()
            If hWndScanSnap = IntPtr.Zero Then
                result.IsSuccess = False
                result.Message = "ScanSnap Homeが起動できませんでした。"
                Return result
            End If

            Dim ret As Integer = SendControlCommand(hWndScanSnap, CommandMode.Reserve)

            ' Code 3 means control is already held by this application, so a repeated Reserve
            ' counts as success; any other nonzero code becomes a message tagged Reserve.
            Select Case ret
                Case 0 ' 成功
                    result.IsSuccess = True
                Case 3 '3 お客様アプリケーションが制御権を取得済み → OK
                    result.IsSuccess = True
                Case Else
                    result.IsSuccess = False
                    result.Message = GetMessage(NameOf(Reserve), ret)
                    Return result

            End Select

        Catch ex As System.Exception
            ' Exceptions from launching, marshaling or sending become a failed result instead of
            ' propagating.
            result.IsSuccess = False
            result.Message = "制御権の取得で例外が発生しました。" & vbCrLf _
                            & ex.Message
        End Try

        Return result

    End Function

    ''' <summary>
    ''' ScanSnap Home からスキャン情報を取得する
    ''' </summary>
    Public Function GetInfo() As ResultData
        Dim result = New ResultData()

        Try
            ' Read-only is cleared first because File.Delete throws on a read-only file; removing
            ' the old file means a file found here after a 0 reply belongs to this request.
            If File.Exists(ScanSnapInfoPath) Then
                File.SetAttributes(ScanSnapInfoPath, FileAttributes.Normal)
                File.Delete(ScanSnapInfoPath)
            End If

            ' The folder under temp may not exist on first use.
            Dim dirPath = Path.GetDirectoryName(ScanSnapInfoPath)
            If Not Directory.Exists(dirPath) Then
                Directory.CreateDirectory(dirPath)
            End If

            Dim hWndScanSnap = IntPtr.Zero
            hWndScanSnap = HandleScanSnapHome()
            If hWndScanSnap = IntPtr.Zero Then
                result.IsSuccess = False
                result.Message = "ScanSnap Homeが起動できませんでした。"
                Return result
            End If

            Dim ret As Integer = SendGetInfoCommand(hWndScanSnap, ScanSnapInfoPath)
            If ret <> 0 Then '0（ゼロ）で純粋な戻り値 ゼロ以外の場合は文字列返却
                result.IsSuccess = False
                result.Message = GetMessage(NameOf(GetInfo), ret)
                Return result
            Else
                ' Only the path is returned; the caller reads the file itself.
                result.IsSuccess = True
                result.FilePath = ScanSnapInfoPath
            End If

        Catch ex As System.Exception
            result.IsSuccess = False
            result.Message = "ScanSnap情報取得で例外が発生しました。" & vbCrLf _
                            & ex.Message
        End Try

        Return result
    End Function

    ''' <summary>
    ''' ScanSnap Home に対してスキャンを行う
    ''' </summary>
    Public Function Scan(ByVal isSingleSideScan As Boolean) As ResultData
        Dim result = New ResultData()

        Try
            Dim hWndScanSnap = IntPtr.Zero
            hWndScanSnap = HandleScanSnapHome()
            If hWndScanSnap = IntPtr.Zero Then
                result.IsSuccess = False
                result.Message = "ScanSnap Homeが起動できませんでした。"
                Return result
            End If

            ' Expects control to have been reserved beforehand, as ReserveAndScan does; a nonzero
            ' reply is reported with the Scan tag.
            Dim ret = SendScanCommand(hWndScanSnap, isSingleSideScan)
            If ret <> 0 Then
                result.IsSuccess = False
                result.Message = GetMessage(NameOf(Scan), ret)
                Return result
            End If

            result.IsSuccess = True

        Catch ex As System.Exception
            result.IsSuccess = False
            result.Message = "スキャン処理で例外が発生しました。" & vbCrLf _
                                & ex.Message
        End Try

        Return result
    End Function

    ''' <summary>
    ''' ScanSnap Home に対して制御権を解放する
    ''' </summary>
    Public Function Release() As ResultData
        Dim result = New ResultData()

        Try
            Dim hWndScanSnap = IntPtr.Zero
            hWndScanSnap = HandleScanSnapHome()
            If hWndScanSnap = IntPtr.Zero Then
                result.IsSuccess = False
                result.Message = "ScanSnap Homeが起動できませんでした。"
                Return result
            End If

            ' Code 4 is accepted below so Release can be called even when Reserve never succeeded,
            ' as Dispose does.
            Dim ret As Integer = SendControlCommand(hWndScanSnap, CommandMode.Release)
            '戻り値コードの意味
            '0 成功
            '4 制御要求が取得されていない→対応不要 OK
            If ret = 0 Or ret = 4 Then ' 制御権を解放出来ました。
            Else
                result.IsSuccess = False
                result.Message = GetMessage(NameOf(Release), ret)
                Return result
            End If

            result.IsSuccess = True

        Catch ex As System.Exception
            result.IsSuccess = False
            result.Message = "制御権の解放で例外が発生しました。" & vbCrLf _
                                & ex.Message
        End Try

        Return result
    End Function

    ''' <summary>
    ''' 制御権の設定～スキャン～制御権の解放
    ''' </summary>
    Public Function ReserveAndScan(ByVal isSingleSideScan As Boolean) As ResultData
        '制御権要求
        Dim result = Reserve()
        ' Nothing is released when Reserve fails, since control was not obtained.
        If result.IsSuccess = False Then
            Return result
        End If

        '取込
        result = Scan(isSingleSideScan)
        ' Runs whether or not the scan succeeded, so control is not left held after a failed scan.
        Dim relese = Release()

        ' A scan failure takes priority; a release error is reported only when the scan itself
        ' succeeded.
        If result.IsSuccess = True AndAlso relese.IsSuccess = False Then
            result = relese
        End If

        Return result
    End Function

    ''' <summary>
    ''' ScanSnap エクステンションが登録されているか
    ''' </summary>
    ''' <returns></returns>
    Public Function ExistsExtentionSmartStorage() As Boolean

        ' Looked up in the 32-bit registry view, the same view Regist writes to.
        Return ExistsRegKey(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, RegistryView.Registry32)

    End Function

    ''' <summary>
    ''' Scan snap の起動を検知するためレジストリを登録する
    ''' </summary>
    Public Sub Regist()

        '▼ScanSnap との連携設定をする
        Dim exePath As String = Path.Combine(My.Application.Info.DirectoryPath, "ScanSnapDataStorage.exe")
        ' An empty value name sets the key's default value, here the executable path; writing
        ' under HKLM needs administrator rights, and a failure propagates because SetRegValue
        ' catches nothing.
        SetRegValue(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, "", exePath, RegistryView.Registry32)
        'ScanSnap連携用のiniファイルのパスを指定
        SetRegValue(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, "Config", RenkeiIniPath, RegistryView.Registry32)
        SetRegValue(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, "Path", My.Application.Info.DirectoryPath, RegistryView.Registry32)

        ' Version lives under a separate software key, which UnRegist also removes.
        SetRegValue(RegistryHive.LocalMachine, RegKeySoftwareSmartStorage, "Version", AppVersion, RegistryView.Registry32)

    End Sub

    ''' <summary>
    ''' ScanSnap を起動検知する為に登録していたレジストリを削除する
    ''' </summary>
    Public Sub UnRegist()
        '▼ScanSnap との連携を削除する
        DeleteRegKey(RegistryHive.LocalMachine, RegKeyExtensionSmartStorage, RegistryView.Registry32)

        ' Both subtrees go with all their values; missing keys raise no error because DeleteRegKey
        ' passes False for throwOnMissingSubKey.
        DeleteRegKey(RegistryHive.LocalMachine, RegKeySoftwareSmartStorage, RegistryView.Registry32)
    End Sub

    ''' <summary>
    ''' ScanSnap Home を起動・ウィンドウハンドルを取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function HandleScanSnapHome() As IntPtr
        ' Only the class name is matched; the first window of that class is taken as the
        ' application.
        Dim hWndScanSnap = FindWindow("ScanSnap Manager MainWndClass", vbNullString)
        If hWndScanSnap <> IntPtr.Zero Then
            Return hWndScanSnap
        End If

        ' The executable path is the default value of the App Paths entry in the 64-bit view; a
        ' blank path skips the launch.
        Dim path = GetScanSnapPath()
        If Not String.IsNullOrEmpty(Trim(path)) Then
            Try
                ' ScanSnap Homeを起動する
                Process.Start(path)
                ' Polls 20 times at 500 ms, giving the window about 10 seconds to appear after the
                ' launch.
                For i = 0 To 19
                    System.Threading.Thread.Sleep(500)

                    hWndScanSnap = FindWindow("ScanSnap Manager MainWndClass", vbNullString)
                    If hWndScanSnap <> IntPtr.Zero Then
                        Return hWndScanSnap
                    End If
                Next
            Catch ex As Exception
            End Try
        End If

        ' Also reached when the launch throws, since that exception is discarded.
        Return IntPtr.Zero
    End Function

#Region "config読込/実行/メッセージ出力など"

    Private Function InstalledScanSnapHome() As Boolean
        ' Presence of the key alone counts as installed; no version is read here.
        Return ExistsRegKey(RegistryHive.LocalMachine, RegKeyScanSnapHome, RegistryView.Registry32)
    End Function

    Private Function GetScanSnapPath() As String
        Return GetRegStringValue(RegistryHive.LocalMachine, RegKeyScanSnapPath, "", RegistryView.Registry64)
    End Function

    Private Function GetScanSnapMonitorVersion() As Version
        ' The directory comes from the Path value of the same App Paths entry used for launching.
        Dim dir = GetRegStringValue(RegistryHive.LocalMachine, RegKeyScanSnapPath, "Path", RegistryView.Registry64)
        If String.IsNullOrWhiteSpace(dir) Then
            Return Nothing
        End If

        Dim iniPath = Path.Combine(Trim(dir), "PfuSsMonVL.ini")
        If Not File.Exists(iniPath) Then
            Return Nothing
        End If

        ' Up to 50 characters including the terminator are read; when the key is absent the
        ' builder gets the default, and every Version part then stays 0.
        Dim keySize = 50
        Dim ret = New StringBuilder(keySize)
        GetPrivateProfileString("COMMON", "VERSION", "", ret, keySize, iniPath)

        Return New Version(ret.ToString())
    End Function

    Private Function GetScanSnapHomeVersion() As Version
        ' Uses the 32-bit view through the optional parameter's default; a value that is missing
        ' or not numeric yields major and minor 0, which fails the 2.5 checks.
        Dim ret As String = GetRegStringValue(RegistryHive.LocalMachine, RegKeyScanSnapHome, "Version")
        Return New Version(ret)
    End Function

    Private Function SendControlCommand(ByVal hWnd As IntPtr, ByVal mode As CommandMode) As Integer
        ' Builds the block in unmanaged memory, sends it and frees it; freeing right after the
        ' call is allowed because SendMessage returns only once the receiver has handled
        ' WM_COPYDATA.
        Dim sState As New CopyDataStruct()

        '******WM_COPYDATAに渡すための構造体へデータを設定する******

        'データ識別（自由に設定して使用できる）
        sState.dwData = 2

        'SS_NOTIFY構造体にデータを設定する
        Dim notify As SS_NOTIFY
        ' The enum converts to Integer: 0 to reserve, 1 to release.
        notify.Mode = mode

        'AppNameの設定（ASCIIコードにする）
        notify.AppName = New Byte(255) {}
        ' The ASCII bytes are copied into a freshly zeroed array, so the bytes after the name stay
        ' zero and end the string.
        Dim app As Byte() = System.Text.Encoding.ASCII.GetBytes(AppName)
        Array.Copy(app, notify.AppName, app.Length)

        'SS_NOTIFY構造体のデータサイズ分メモリを確保する
        sState.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(notify))

        'ScanSnap連携用に定義されたSS_NOTIFY構造体をメモリサイズ分確保していたlpDataへコピー
        Marshal.StructureToPtr(notify, sState.lpData, True)

        'cbData にコピーデータの長さを指定する
        sState.cbData = Marshal.SizeOf(notify)
        '*********************************************************

        'ScanSnap Homeへ制御メッセージを発行する
        Dim ret As Integer = SendMessage(hWnd, WM_COPYDATA, IntPtr.Zero, sState).ToInt32()

        'sState.lpData確保したメモリを解放する
        Marshal.FreeCoTaskMem(sState.lpData)

        Return ret
    End Function

    Private Function SendGetInfoCommand(ByVal hWnd As IntPtr, ByVal iniPath As String) As Integer
        ' Makes sure the target folder exists even when this is reached without GetInfo's
        ' preparation.
        Dim iniFile As New FileInfo(iniPath)
        If Not iniFile.Directory.Exists Then
            iniFile.Directory.Create()
        End If

        Dim sState As New CopyDataStruct()

        '******WM_COPYDATAに渡すための構造体へデータを設定する******

        'データ識別（自由に設定して使用できる）
        sState.dwData = 5

        'SS_GETINFO構造体にデータを設定する
        Dim notify As SS_GETINFO
        notify.Mode = 0

        'FileNameの設定（ANSIコードにする）
        notify.FileName = New Byte(255) {}
        ' The path is encoded in the system ANSI code page. A path longer than the array makes
        ' Array.Copy throw, and GetInfo reports that as an exception message.
        Dim app As Byte() = System.Text.Encoding.Default.GetBytes(iniPath.TrimEnd(ChrW(0)))
        Array.Copy(app, notify.FileName, app.Length)

        'SS_GETINFO構造体のデータサイズ分メモリを確保する
        sState.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(notify))

        'ScanSnap連携用に定義されたSS_GETINFO構造体をメモリサイズ分確保していたlpDataへコピー
        Marshal.StructureToPtr(notify, sState.lpData, True)

        'cbData にコピーデータの長さを指定する
        sState.cbData = Marshal.SizeOf(notify)
        '*********************************************************

        'ScanSnap Homeへ制御メッセージを発行する
        Dim ret As Integer = SendMessage(hWnd, WM_COPYDATA, IntPtr.Zero, sState).ToInt32()

        'sState.lpData確保したメモリを解放する
        Marshal.FreeCoTaskMem(sState.lpData)

        Return ret
    End Function

    Private Function SendScanCommand(ByVal hWnd As IntPtr, ByVal singleSideScan As Boolean) As Integer
        ' Same build, send and free sequence as SendControlCommand, using the SS_SCAN layout.
        Dim sState As New CopyDataStruct()

        '******WM_COPYDATAに渡すための構造体へデータを設定する******

        'データ識別（自由に設定して使用できる）
        sState.dwData = 33

        'SS_SCAN構造体にデータを設定する
        Dim notify As SS_SCAN
        notify.Mode = 0
        ' True asks for a single-sided scan, following the field's 0/1 meaning.
        notify.ScanningSide = singleSideScan

        'AppNameの設定（ASCIIコードにする）
        notify.AppName = New Byte(255) {}
        Dim app As Byte() = System.Text.Encoding.ASCII.GetBytes(AppName)
        Array.Copy(app, notify.AppName, app.Length)

        'SS_SCAN構造体のデータサイズ分メモリを確保する
        sState.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(notify))

        'ScanSnap連携用に定義されたSS_SCAN構造体をメモリサイズ分確保していたlpDataへコピー
        Marshal.StructureToPtr(notify, sState.lpData, True)

        'cbData にコピーデータの長さを指定する
        sState.cbData = Marshal.SizeOf(notify)
        '*********************************************************

        'ScanSnap Homeへ制御メッセージを発行する
        Dim ret As Integer = SendMessage(hWnd, WM_COPYDATA, IntPtr.Zero, sState).ToInt32()

        'sState.lpData確保したメモリを解放する
        Marshal.FreeCoTaskMem(sState.lpData)

        Return ret
    End Function

    ''' <summary>
    ''' Turns a nonzero reply into text and appends the command name and code, so Scan with 6 ends
    ''' in （コード：Scan.6）; codes not listed, such as 10 to 15, fall to the generic scan error.
    ''' </summary>
    Private Function GetMessage(command As String, scansnapResultCode As Integer) As String
        'メッセージはScanSnapの仕様より
        'http://scansnap.fujitsu.com/jp/developer/guide.html#section5

        '復帰結果
        '1	他でスキャン中、またはScanSnap Home の画面表示中のため、スキャンできませんでした。	
        '2	不正なAppName が指定されたか、連携設定ファイルの情報が不正なため、スキャンできませんでした。	
        '3	お客様アプリケーションが制御権を取得済みです。スキャンできませんでした。	
        '4	制御権が取得されていないため、スキャンできませんでした。	
        '5	パラメーターエラーです。	
        '6	ScanSnap が接続されていないか、ScanSnap が他PCやモバイル機器で使用されているため、
        '   スキャンできませんでした。	
        '7	複数のScanSnap が接続されているため、スキャンできませんでした。	
        '8	アプリケーションがe-文書法に対応した画質をサポートしていないため、スキャンできませんでした。	
        '9	指定のテキスト認識言語がインストールされていないため、スキャンできませんでした。	
        '16	ほかのコンピューターで利用中のため、スキャンできませんでした。	
        '17	プロファイルの同期処理で失敗したため、スキャンできませんでした。	
        '18	スキャン時のプロファイルの情報の取得で失敗しました。	
        '19	プロファイル編集画面で保存した場合などで失敗したため、スキャンできませんでした。	
        '20	プロファイル作成に失敗しました。プロファイル数が上限（30 個）を超えていないか確認
        '     してください。	
        '21	連携設定ファイルの情報が不正なため、スキャンできませんでした。	
        '22	ScanSnap のファームウェアのバージョンが古いため、スキャンできませんでした。	
        Dim msg As String

        Select Case scansnapResultCode
            Case 1
                msg = "他でスキャン中、またはScanSnap Home の画面表示中のため、スキャンできませんでした。"
            Case 2
                msg = "不正なAppName が指定されたか、連携設定ファイルの情報が不正なため、スキャンできませんでした。"
            Case 3
                msg = "お客様アプリケーションが制御権を取得済みです。スキャンできませんでした。"
            Case 4
                msg = "制御権が取得されていないため、スキャンできませんでした。"
            Case 5
                msg = "パラメーターエラーです。"
            Case 6
                msg = "ScanSnap が接続されていないか、ScanSnap が他PCやモバイル機器で使用されているため、スキャンできませんでした。"
            Case 7
                msg = "複数のScanSnap が接続されているため、スキャンできませんでした。"
            Case 8
                msg = "アプリケーションがe-文書法に対応した画質をサポートしていないため、スキャンできませんでした。"
            Case 9
                msg = "指定のテキスト認識言語がインストールされていないため、スキャンできませんでした。"
            Case 16
                msg = "ほかのコンピューターで利用中のため、スキャンできませんでした。"
            Case 17
                msg = "プロファイルの同期処理で失敗したため、スキャンできませんでした。"
            Case 18
                msg = "スキャン時のプロファイルの情報の取得で失敗しました。"
            Case 19
                msg = "プロファイル編集画面で保存した場合などで失敗したため、スキャンできませんでした。"
            Case 20
                msg = "プロファイル作成に失敗しました。プロファイル数が上限（30 個）を超えていないか確認してください。"
            Case 21
                msg = "連携設定ファイルの情報が不正なため、スキャンできませんでした。"
            Case 22
                msg = "ScanSnap のファームウェアのバージョンが古いため、スキャンできませんでした。"
            Case Else
                msg = "スキャン時にエラーが発生しました。"
        End Select

        msg &= vbCrLf & $"（コード：{command}.{scansnapResultCode}）"
        Return msg

    End Function

#End Region

#Region "レジストリ関係"

    ''' <summary>
    ''' Any exception, such as denied access, is swallowed and reported as False, so a missing key
    ''' and an unreadable one look the same.
    ''' </summary>
    Private Function ExistsRegKey(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal regView As RegistryView) As Boolean
        '既に存在するかどうか
        Dim ret = False

        Try
            Using regkeyB = RegistryKey.OpenBaseKey(hKey, regView)
                Using regkey = regkeyB.OpenSubKey(keyName, False)
                    If regkey IsNot Nothing Then
                        ret = True
                        regkey.Close()
                    End If
                End Using
                regkeyB.Close()
            End Using
        Catch ex As Exception
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' レジストリキーを削除する
    ''' </summary>
    ''' <param name="hKey">基準のHKEY　例：Microsoft.Win32.RegistryHive.LocalMachine </param>
    ''' <param name="keyName">レジストリキー</param>    
    Private Sub DeleteRegKey(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal regView As RegistryView)

        ' Throws if the base key cannot be opened or the deletion is denied; a missing subkey is
        ' not an error.
        Using regkeyB = RegistryKey.OpenBaseKey(hKey, regView)
            regkeyB.DeleteSubKeyTree(keyName, False)
            regkeyB.Close()
        End Using

    End Sub

    ''' <summary>
    ''' レジストリから読み込む
    ''' </summary>
    ''' <param name="hKey">基準のHKEY　例：Microsoft.Win32.RegistryHive.LocalMachine </param>
    ''' <param name="keyName">レジストリキー</param>
    ''' <param name="valueName">レジストリ値名</param>
    ''' <returns>読み取り値</returns>
    Private Function GetRegValue(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal valueName As String, ByVal regView As RegistryView) As Object
        ' Stays Nothing when the key or the value is missing, or when opening fails, since
        ' exceptions are swallowed.
        Dim ret As Object = Nothing
        Try
            Using regkeyB = RegistryKey.OpenBaseKey(hKey, regView)
                Using regkey As RegistryKey = regkeyB.OpenSubKey(keyName, False)
                    If regkey IsNot Nothing Then
                        ret = regkey.GetValue(valueName)
                        regkey.Close()
                    End If
                End Using
                regkeyB.Close()
            End Using

        Catch ex As Exception
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' レジストリに書き込む
    ''' </summary>
    ''' <param name="hKey">基準のHKEY　例：Microsoft.Win32.RegistryHive.LocalMachine </param>
    ''' <param name="keyName">レジストリキー</param>
    ''' <param name="valueName">レジストリ値名</param>
    ''' <param name="value">書き込み値</param>
    Private Sub SetRegValue(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal valueName As String, ByVal value As String, ByVal regView As RegistryView)
        'レジストリ追加
        Using regkeyB = RegistryKey.OpenBaseKey(hKey, regView)

            ' Opened writable first so existing values are kept; CreateSubKey also makes any
            ' missing parent keys.
            Dim regkey As RegistryKey = regkeyB.OpenSubKey(keyName, True)
            If regkey Is Nothing Then
                regkey = regkeyB.CreateSubKey(keyName)
            End If

            ' Always stored as REG_SZ; an empty valueName writes the key's default value.
            regkey.SetValue(valueName, value, RegistryValueKind.String)

            regkey.Close()
            regkey.Dispose()

            regkeyB.Close()
        End Using

    End Sub

    ''' <summary>
    ''' レジストリから文字列型を取得する
    ''' </summary>
    Private Function GetRegStringValue(ByVal hKey As RegistryHive, ByVal keyName As String, ByVal valueName As String, Optional ByVal regView As RegistryView = RegistryView.Registry32) As String
        ' Nothing becomes an empty string so callers can test with IsNullOrEmpty or
        ' IsNullOrWhiteSpace; any other value kind is converted with ToString.
        Dim ret As Object = GetRegValue(hKey, keyName, valueName, regView)
        If ret Is Nothing Then
            Return ""
        End If
        Return ret.ToString()
    End Function

#End Region

#Region "IDisposable Support"


    ''' <summary>
    ''' The disposing flag is not consulted; the first call tries Release, which may launch the
    ''' application and wait for its window, and any exception is discarded.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            Try
                Release()
            Catch ex As Exception
            End Try

            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
