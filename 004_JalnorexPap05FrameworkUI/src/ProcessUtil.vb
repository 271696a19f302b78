' Opens files for the user, with extra handling for files whose drive resolves to a network path
' starting with the SmartStorage WebDAV UNC stored in the registry. IsWebDAVSmartStorage resolves
' the path's root through WNetGetConnection and compares prefixes. For such files, RunFile checks
' that the folder and file exist, renames the file away and back, and asks for confirmation. It
' then waits a configured time behind a progress dialog and opens the file only if its SHA-256
' hash is unchanged; otherwise it shows a notice and opens the containing folder. Files elsewhere
' are started directly.
Imports System.Threading
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Jalnorex.Pap05.Framework.Library

Imports System.IO

''' <summary>
''' 外部アプリケーション関連のユーティリティクラスです。
''' </summary>
''' <remarks></remarks>
Public Class ProcessUtil

#Region "Const"
    ''' <summary>
    ''' Win32 result codes for WNetGetConnection. GetNetworkPath retries on ERROR_MORE_DATA; for any
    ''' other result it reads whatever text is in the buffer.
    ''' </summary>
    Private Const NO_ERROR As Integer = 0
    Private Const ERROR_NOT_SUPPORTED As Integer = 50
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const ERROR_BAD_DEVICE As Integer = 1200
    Private Const ERROR_CONNECTION_UNAVAIL As Integer = 1201
    Private Const ERROR_NO_NET_OR_BAD_PATH As Integer = 1203
    Private Const ERROR_EXTENDED_ERROR As Integer = 1208
    Private Const ERROR_NO_NETWORK As Integer = 1222
    Private Const ERROR_NOT_CONNECTED As Integer = 2250

    ''' <summary>
    ''' Texts shown to the user. The {0} placeholder in each not-found message receives the folder
    ''' or file path through String.Format.
    ''' </summary>
    Private Const directoryOpenMessage As String = "ファイルを開くことが出来ませんでした。" & ControlChars.CrLf &
                                                    "保存先のフォルダを開きますので、手動でファイルを開いてください。"
    Private Const directoryNotFoundMessage As String = "指定されたフォルダが見つかりませんでした。" & ControlChars.CrLf & "パス：{0}"
    Private Const fileNotFoundMessage As String = "指定されたファイルが見つかりませんでした。" & ControlChars.CrLf & "パス：{0}"

#End Region

#Region "外部API"

    ''' <summary>
    ''' The caller supplies remoteName as a string of null characters whose size is given by length.
    ''' Length is passed ByRef so the API can report the size it needs.
    ''' </summary>
    <DllImport("mpr.dll", EntryPoint:="WNetGetConnection", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function WNetGetConnection(<MarshalAs(UnmanagedType.LPTStr)> ByVal localName As String, ByVal remoteName As String, ByRef length As Integer) As Integer
    End Function

#End Region

#Region "ファイル"

    ''' <summary>
    ''' 開くことのできない可能性があるファイルをリネームします。
    ''' </summary>
    ''' <param name="filePath">リネームするファイルのフルパス</param>
    ''' <returns>リネーム失敗時＝False、リネーム自体は成功か、リネームが不要の場合は True</returns>
    ''' <remarks></remarks>
    Public Shared Function RenameWebDavFile(filePath As String) As Boolean
        ' Files outside the WebDAV share need no rename, so they count as success.
        If Not IsWebDAVSmartStorage(filePath) Then
            Return True
        End If
        Try
            If Not File.Exists(filePath) Then
                Return False
            End If
            ' The temporary name is the full path plus @@@, in the same folder. A leftover file
            ' with that name has its attributes reset first, so a read-only flag cannot block the
            ' delete.
            Dim withAt As String = filePath.ToString & "@@@"
            If File.Exists(withAt) Then
                File.SetAttributes(withAt, FileAttributes.Normal)
                File.Delete(withAt)
            End If
            ' Renaming away and straight back keeps the original name. Both steps use the Visual
            ' Basic Rename function, which throws on failure.
            Rename(filePath, withAt)
            Rename(withAt, filePath)
            Return True
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, "ProcessUtil.RenameWebDavFileで例外が発生しました。" & ControlChars.NewLine & ex.ToString())
            ' If the first rename succeeded but the second failed, the original name no longer
            ' exists. In that case the exception is rethrown instead of returning False.
            If Not File.Exists(filePath) Then
                Throw ex
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 指定されたファイルを開きます。
    ''' </summary>
    ''' <param name="filePath">開くファイルのフルパス</param>
    ''' <param name="beforeFileHash">ファイルの実行前のハッシュ値</param>
    ''' <param name="ownerForm">インフォメーションメッセージの表示に使用するオーナー</param>
    ''' <remarks></remarks>
    Public Shared Sub RunFile(filePath As String, beforeFileHash As String, Optional ownerForm As IWin32Window = Nothing)
        ' Non-WebDAV files are started at once through their shell association, with no wait and
        ' no hash check.
        If Not IsWebDAVSmartStorage(filePath) Then
            System.Diagnostics.Process.Start(filePath)
            Return
        End If

        Dim dirPath As String = Path.GetDirectoryName(filePath)

        ' Each of these checks shows a notice and returns without opening anything.
        If Not Directory.Exists(dirPath) Then
            ShowInfomationMessage(String.Format(directoryNotFoundMessage, dirPath), MessageBoxButtons.OK, ownerForm)
            Return
        ElseIf Not File.Exists(filePath) Then
            ShowInfomationMessage(String.Format(fileNotFoundMessage, filePath), MessageBoxButtons.OK, ownerForm)
            Return
        End If
        Dim messageBox As JalnorexProgressDialog = New JalnorexProgressDialog()
        ' Setting messageBox to Nothing after closing makes the second call, in Finally, do
        ' nothing once the dialog is already gone.
        Dim CloseMessageBox = Sub()
                                  If Not messageBox Is Nothing Then
                                      messageBox.Close()
                                      messageBox.Dispose()
                                      messageBox = Nothing
                                  End If
                              End Sub
        Try
            'ファイルをオープン時に開けない場合を回避するため
            'プログレスを表示する
            messageBox.Maximum = 100
            messageBox.Value = 0
            messageBox.Message = "スマート・ストレージへのアップロード状況を確認中です。" & Environment.NewLine & "少々お待ちください。"
            messageBox.Title = "スマート・ストレージ確認中"
            messageBox.TextVisible = True
            messageBox.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
            messageBox.UseTimer = False
            messageBox.UseWaitMessage = True
            messageBox.TopMost = True
            messageBox.Show()
            ' The UI thread sleeps for the configured number of milliseconds (3000 by default)
            ' while the dialog is shown. The bar stays at 0 of 100 because nothing advances it.
            Thread.Sleep(GetWebDavWaittime())
            CloseMessageBox()
            ' The caller computed beforeFileHash before renaming, so a match means the content did
            ' not change during the wait. A read failure on both sides yields two empty strings,
            ' which also counts as a match.
            If beforeFileHash = GetFileHash(filePath) Then
                'ファイルが変更されていなかったら開く
                Process.Start(filePath)
                Return
            Else
                ' The rename is tried again on a changed file. Any failure here, including the
                ' rethrow from RenameWebDavFile, is ignored so that the folder still opens.
                Try
                    RenameWebDavFile(filePath)
                Catch ex As Exception
                    'エラーが出ても処理を続行する
                End Try
                ' The notice appears before the folder opens, so the user knows to open the file
                ' by hand from there.
                ShowInfomationMessage(directoryOpenMessage, MessageBoxButtons.OK, ownerForm)
                Process.Start(dirPath)
            End If
        Catch webDavEx As Exception
            'ファイルを開けない上に、フォルダをオープンできない場合など
            'フォルダを閉じてしまうとエラー
            ShowInfomationMessage(directoryOpenMessage, MessageBoxButtons.OK, ownerForm, webDavEx)
            ' Opening the folder can fail too. That error is dropped, since the notice has already
            ' shown the original exception.
            Try
                Process.Start(dirPath)
            Catch
            End Try
        Finally
            ' Runs on every exit path, including the early Return right after the file is opened.
            CloseMessageBox()
        End Try
    End Sub

    ''' <summary>
    ''' 指定されたファイルを開きます。
    ''' </summary>
    ''' <param name="filePath">開くファイルのフルパス</param>
    ''' <param name="ownerForm">警告メッセージ表示時に利用するオーナーフォーム</param>
    ''' <param name="showMessageBoxForNotWebdav">Webdav以外でもファイル起動前に確認を行うか＝True</param>
    ''' <remarks></remarks>
    Public Shared Sub RunFile(filePath As String, Optional ownerForm As Form = Nothing, Optional showMessageBoxForNotWebdav As Boolean = False)
        ' Label used in the prompt; for example, report.xlsx gives Excel. Unknown extensions give
        ' an empty label, so the prompt names no file type.
        Dim fileShurui As String = GetFileShurui(filePath)

        Dim confirmMessage As String = String.Format("作成した{0}ファイルを開きますか？", fileShurui)

        ' Outside the WebDAV share, the prompt appears only when showMessageBoxForNotWebdav is
        ' True, and a No answer cancels.
        If Not IsWebDAVSmartStorage(filePath) Then
            If showMessageBoxForNotWebdav AndAlso
                                    ShowConfirmMessage(confirmMessage, MessageBoxButtons.YesNo, ownerForm) = System.Windows.Forms.DialogResult.No Then
                Return
            End If
            Process.Start(filePath)
            Return
        End If

        Dim dirPath As String = Path.GetDirectoryName(filePath)

        If Not Directory.Exists(dirPath) Then
            ShowInfomationMessage(String.Format(directoryNotFoundMessage, dirPath), MessageBoxButtons.OK, ownerForm)
            Return
        ElseIf Not File.Exists(filePath) Then
            ShowInfomationMessage(String.Format(fileNotFoundMessage, filePath), MessageBoxButtons.OK, ownerForm)
            Return
        End If
        Try
            ' The hash is taken before the rename so the other RunFile overload can detect changes
            ' made after this point.
            Dim beforeFileHash As String = GetFileHash(filePath)
            ' False means the file was missing before renaming, or a rename failed while the file
            ' still existed. A rename that left the file missing throws instead and is handled by
            ' the catch below.
            If Not RenameWebDavFile(filePath) Then
                'スマート・ストレージからアップされた疑いのあるファイルを開けなかった時
                ShowInfomationMessage(directoryOpenMessage, MessageBoxButtons.OK, ownerForm)
                Process.Start(dirPath)
            Else
                ' Reached only after a successful rename, and the prompt is always shown here. A
                ' Yes answer hands off to the overload that waits and compares hashes.
                If ShowConfirmMessage(confirmMessage, MessageBoxButtons.YesNo, ownerForm) = System.Windows.Forms.DialogResult.Yes Then
                    RunFile(filePath, beforeFileHash, ownerForm)
                End If
            End If
        Catch webDavEx As Exception
            'ファイルを開けない上に、フォルダをオープンできない場合など
            'フォルダを閉じてしまうとエラー
            ShowInfomationMessage(directoryOpenMessage, MessageBoxButtons.OK, ownerForm, webDavEx)
            Try
                Process.Start(dirPath)
            Catch
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' 指定されたファイルのハッシュ値を取得します。
    ''' </summary>
    ''' <param name="filepath">ファイルパス</param>
    ''' <returns>ファイルのハッシュ値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileHash(filepath As String) As String
        ' Hashes are computed only for WebDAV files. The empty string is also what a read failure
        ' returns.
        If Not IsWebDAVSmartStorage(filepath) Then
            Return ""
        End If
        Try
            Dim fs As Byte() = System.IO.File.ReadAllBytes(filepath)
            Dim sha As New System.Security.Cryptography.SHA256CryptoServiceProvider
            Dim ret As Byte() = sha.ComputeHash(fs)
            ' SHA-256 yields 32 bytes. BitConverter renders them as dash-separated upper-case hex,
            ' which becomes 64 lower-case hex characters once the dashes are removed.
            Dim outputHash As String = System.BitConverter.ToString(ret).ToLower().Replace("-", "")
            sha.Clear()
            sha = Nothing
            fs = Nothing
            ret = Nothing
            Return outputHash
        Catch ex As Exception
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            Return ""
        End Try
    End Function

#End Region

#Region "待機時間"
    ''' <summary>
    ''' WebDAVの待ち時間を取得します。
    ''' </summary>
    ''' <returns>WebDAV待ち時間</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWebDavWaittime() As Integer
        ' Read from the SystemInfo settings through RegUtil. The value is in milliseconds, as
        ' passed to Thread.Sleep.
        Dim value As String = RegUtil.GetSettingString("WebDAVWaitTime", "SystemInfo")
        If IsNumeric(value) Then
            Return CInt(value)
        End If
        ' A value that is not numeric falls back to 3000 ms. For example, a stored 1500 waits 1.5
        ' seconds.
        Return 3000
    End Function

    ''' <summary>
    ''' WebDAVの待ち時間を設定します。
    ''' </summary>
    ''' <param name="value">設定する待ち時間</param>
    ''' <remarks></remarks>
    Public Shared Sub SetWebDavWaittime(value As Integer)
        ' Stored as a string, which GetWebDavWaittime parses back into a number.
        RegUtil.SaveSettingString("WebDAVWaitTime", value.ToString, "SystemInfo")
    End Sub
#End Region

#Region "スマート・ストレージ関連"

    ''' <summary>
    ''' 指定されたファイルがSmartStorageを通してアップロードされている疑いがあればTrueを返します。
    ''' </summary>
    ''' <param name="filepath">ファイルパス(フルパス)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsWebDAVSmartStorage(filepath As String) As Boolean
        Try
            ' For Z:\docs\a.xlsx the root is Z:\, which GetNetworkPath turns into the mapped UNC.
            ' For a UNC path, the root is the share itself and comes back unchanged.
            Dim driveLetter As String = Path.GetPathRoot(filepath)
            Dim networkPath As String = GetNetworkPath(driveLetter)
            ' Both sides are lower-cased so the prefix test ignores case.
            Dim webDavUnc As String = GetSmartStorageWebDAVUnc.ToLower()
            ' With no UNC configured, no path counts as WebDAV. Without this check, StartsWith
            ' with an empty prefix would match every path.
            If webDavUnc.Trim() = "" Then
                Return False
            End If
            ' For example, a configured \\host\dav matches a network path of \\host\dav\docs.
            Return networkPath.ToLower().StartsWith(webDavUnc)
        Catch ex As Exception
            ' Any exception, such as a Nothing path reaching TrimEnd, is logged and the path is
            ' treated as not WebDAV.
            Logger.Instance.WriteLine(LogLevel.Error, ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' SmartStorageWebDAVユニバーサル命名規則を取得します。
    ''' </summary>
    ''' <returns>SmartStorageWebDAVのネットワークのユニバーサル命名規則</returns>
    ''' <remarks></remarks>
    Private Shared Function GetSmartStorageWebDAVUnc() As String
        Dim value As String = RegUtil.GetGeneralSettingString("HKEY_CURRENT_USER\Software\JalnorexSmartStorage", "SmartStorageWebDavUnc")
        If value Is Nothing Then Return ""
        Return value.Trim()
    End Function

    ''' <summary>
    ''' ネットワークドライブのユニバーサル命名規則を取得します
    ''' </summary>
    ''' <param name="driveLetter">調べるドライブレター</param>
    ''' <param name="networkPathLength">ネットワークパスの長さ</param>
    ''' <returns>ユニバーサル命名規則</returns>
    ''' <remarks></remarks>
    Private Shared Function GetNetworkPath(driveLetter As String, Optional networkPathLength As Integer = 1024) As String
        ' WNetGetConnection expects a local name such as Z: without the trailing backslash.
        driveLetter = driveLetter.TrimEnd("\".ToCharArray())
        Dim result As Integer
        ' The API writes the remote name into this buffer of null characters. Only the text up to
        ' the first null is used.
        Dim networkPath As String = New String(ChrW(&H0), networkPathLength)
        result = WNetGetConnection(driveLetter, networkPath, networkPathLength)
        ' On ERROR_MORE_DATA the API has set networkPathLength to the size it needs, so the retry
        ' allocates that larger buffer.
        If result = ERROR_MORE_DATA Then
            Return GetNetworkPath(driveLetter, networkPathLength)
        End If
        Dim outputNetworkPath = networkPath.ToString.Substring(0, networkPath.ToString.IndexOf(ChrW(&H0)))
        ' An empty result, as for a local drive or a UNC root that is not a mapped letter, returns
        ' the trimmed input; for example, C: stays C:.
        If outputNetworkPath.Trim() = "" Then
            Return driveLetter
        End If
        Return outputNetworkPath
    End Function

#End Region

#Region "Private"
    ''' <summary>
    ''' ファイルの種類を取得します。
    ''' </summary>
    ''' <param name="filepath">ファイルパス(フルパス)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFileShurui(filepath As String) As String
        Dim ext As String = Path.GetExtension(filepath).ToLower()
        ' The prefix tests also cover variants such as .xlsx, .xlsm and .docx. The Select below
        ' handles exact extensions only.
        If ext.StartsWith(".xls") Then
            Return "Excel"
        ElseIf ext.StartsWith(".doc") Then
            Return "Word"
        End If

        Select Case ext
            Case ".xdw"
                Return "Docuworks"
            Case ".pdf"
                Return "PDF"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' 確認メッセージを表示します。
    ''' </summary>
    ''' <param name="text">内容</param>
    ''' <param name="buttons">ボタン設定</param>
    ''' <param name="ownerForm">オーナーフォーム</param>
    ''' <returns>選択ボタンの結果</returns>
    ''' <remarks></remarks>
    Private Shared Function ShowConfirmMessage(text As String, buttons As MessageBoxButtons, ownerForm As IWin32Window) As DialogResult
        Using msgInfo As New frmFwkMessageInfo("確認", text, buttons, MessageBoxIcon.Question, False)
            ' With an owner, the dialog is modal to that window; without one, ShowDialog uses the
            ' active window. The Using block disposes the form after its result is returned.
            If ownerForm Is Nothing Then
                Return msgInfo.ShowDialog()
            Else
                Return msgInfo.ShowDialog(ownerForm)
            End If
        End Using
    End Function

    ''' <summary>
    ''' インフォメーションメッセージを表示します。
    ''' </summary>
    ''' <param name="text">内容</param>
    ''' <param name="buttons">ボタン設定</param>
    ''' <param name="ownerForm">オーナーフォーム</param>
    ''' <returns>選択ボタンの結果</returns>
    ''' <remarks></remarks>
    Private Shared Function ShowInfomationMessage(text As String, buttons As MessageBoxButtons, ownerForm As IWin32Window, Optional ex As Exception = Nothing) As DialogResult
        ' Works like ShowConfirmMessage, but with an information icon and an optional exception
        ' passed to the dialog.
        Using msgInfo As New frmFwkMessageInfo("インフォメーション", text, buttons, MessageBoxIcon.Information, False, ex)
            If ownerForm Is Nothing Then
                Return msgInfo.ShowDialog()
            Else
                Return msgInfo.ShowDialog(ownerForm)
            End If
        End Using
    End Function

#End Region
End Class
