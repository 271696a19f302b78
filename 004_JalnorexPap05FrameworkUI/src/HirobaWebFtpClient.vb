' Moves one file between the local machine and an FTP server for a user. It first tries the
' BFupPro component, making up to four attempts that alternate passive and active mode. If that
' yields no positive result, it falls back to streaming the file through .NET FtpWebRequest.
' Connection settings come from the user info given to the constructor, and the Cancel flag is
' shared state that each path checks between attempts and inside its streaming loops. Progress and
' completion reach callers through events, raised both from component callbacks and from the
' streaming loops, with DoEvents keeping the UI responsive during these synchronous transfers.
Imports System.Data.OleDb
Imports System.Threading
Imports BFupProLib
Imports EpapWebapi.Model

Partial Public Class HirobaWebFtpClient
    ''' <summary>
    ''' Chunk size for the streaming paths; a VB array declared with (BUFFER_SIZE) has BUFFER_SIZE+1
    ''' elements, so uploads read 64 bytes into a 65-byte array while downloads read buffer.Length,
    ''' i.e. 65.
    ''' </summary>
    Private Const BUFFER_SIZE As Integer = 64
    ''' <summary>
    ''' ReadyConnect sets Ready on success and Disconnect on failure; the streaming methods stop
    ''' with FtpUrlErr when the state is Disconnect.
    ''' </summary>
    Private Enum ConnectionState
        Ready
        Connect
        Disconnect
    End Enum
    ''' <summary>
    ''' Set by the public Upload/DownLoad before any transfer and read by OnBProgress.
    ''' </summary>
    Private Enum ExecMode
        DL
        UL
    End Enum
    ''' <summary>
    ''' Positive means success, zero means not run, and negatives name the failure kind; the public
    ''' Upload/DownLoad treat any component result &lt;= 0 as a reason to fall back to streaming.
    ''' </summary>
    Private Enum FtpResultCode
        FtpSuccess = 1
        FtpNoExec = 0
        FtpUrlErr = -1
        FtpCancel = -2
        FtpConnectionErr = -3
        FtpRequestErr = -4
        FtpServerErr = -5
        FtpDirNotFound = -6
        FtpIOErr = -7
        FtpUnHandledErr = -999
    End Enum
#Region " イベント定義・発行 "
    ''' <summary>
    ''' The value is a percentage for uploads and component callbacks but a running byte count in
    ''' the streaming download.
    ''' </summary>
    Public Event OnFtpProgressEventHandler(ByVal sender As Object, ByVal e As FtpEventArgs)
    ''' <summary>
    ''' Raised after streaming transfers, on the component's completion callback and by Cancel, so a
    ''' handler can receive it more than once per operation.
    ''' </summary>
    Public Event OnFtpCompleteEventHandler(ByVal sender As Object, ByVal e As FtpEventArgs)
    Public Event OnLogEventHandler(ByVal sender As Object, ByVal e As FtpEventArgs)
    ''' <summary>
    ''' Carries one Long; the parameterless constructor leaves it 0, which is what completion events
    ''' send.
    ''' </summary>
    Public Class FtpEventArgs
        Inherits EventArgs

        Private m_progress As Long
        Public Sub New()
        End Sub
        Public Sub New(ByVal p_progress As Long)
            m_progress = p_progress
        End Sub

        Public ReadOnly Property Progress() As Long
            Get
                Return m_progress
            End Get
        End Property
    End Class
#End Region

#Region " クラス変数 "
    ''' <summary>
    ''' Set True only by Cancel and never reset, so after a cancel every later transfer on this
    ''' instance ends with FtpCancel.
    ''' </summary>
    Private m_Cancel As Boolean = False
    Private m_Prtcl As String = String.Empty
    Private m_Url As String = String.Empty
    Private m_Uid As String = String.Empty
    Private m_Pwd As String = String.Empty
    Private m_ConnectionState As ConnectionState = ConnectionState.Disconnect
    ''' <summary>
    ''' Rebuilt by every ReadyConnect call; one request serves one transfer.
    ''' </summary>
    Private m_Connection As System.Net.FtpWebRequest
    ''' <summary>
    ''' Replaced with a fresh instance for each component attempt and set to Nothing when the
    ''' attempts finish, so Cancel touches it only while a component transfer is running.
    ''' </summary>
    Private m_BFup As New BFupPro
    Private m_ExecMode As ExecMode
    ''' <summary>
    ''' When non-empty, it is assigned to Modified as "#wsbsize &lt;value&gt;" after the noop
    ''' setting, for uploads only.
    ''' </summary>
    Private m_WsockBuffer As String = String.Empty
    ''' <summary>
    ''' Set True when Exception.txt exists under the user's common application-data path.
    ''' </summary>
    Private m_outLog As Boolean = False
    Private m_userInfo As HirobaWebDataClass.UserClass = Nothing
#End Region

    ''' <summary>
    ''' Copies the connection settings from the user info; the log-file probe is wrapped so that a
    ''' failure to resolve the path leaves m_outLog False instead of failing construction.
    ''' </summary>
    Public Sub New(ByVal l_userInfo As HirobaWebDataClass.UserClass)
        m_userInfo = l_userInfo

        m_Prtcl = l_userInfo.systemIniInfo.protocol
        m_Url = l_userInfo.ipAddress
        m_Uid = l_userInfo.userId_FTP
        m_Pwd = l_userInfo.password_FTP
        m_WsockBuffer = l_userInfo.systemIniInfo.winsockBuffer

        m_Cancel = False

        Dim fc As New HirobaWebFileControl
        Try
            Dim l_exceptlog As String = fc.GetCommonAppDataPath(l_userInfo) & "\Exception.txt"
            If System.IO.File.Exists(l_exceptlog) = True Then
                m_outLog = True
            End If
        Catch ex As Exception
            'posiのFtpClientクラスでログとりたいから取れない場合は何もしない
        End Try
    End Sub
    ''' <summary>
    ''' Leaves every connection setting at its empty default.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' True for an NT platform whose major version is 6; callers use it to try active mode first on
    ''' such systems and passive mode first elsewhere.
    ''' </summary>
    Private Function IsVista() As Boolean

        Dim ret As Boolean = False

        '温故知新　判定プログラム
        Dim osVersion As OperatingSystem = System.Environment.OSVersion
        If osVersion.Platform = PlatformID.Win32NT And _
        osVersion.Version.Major = 6 Then
            ret = True
        End If

        Return ret
    End Function

    Private Function ReadyConnect(ByVal ftpFileName As String, ByVal method As String, ByVal passive As Boolean) As Boolean

        Dim ret As Boolean = False
        Try
            Dim info As New Uri(CStr(IIf(UCase(m_Prtcl) = "FTPS://", "ftp://", m_Prtcl)) & m_Url & "/" & ftpFileName)
            m_Connection = CType(System.Net.FtpWebRequest.Create(info), System.Net.FtpWebRequest)
            m_Connection.Credentials = New System.Net.NetworkCredential(m_Uid, m_Pwd)
            m_Connection.Proxy = System.Net.WebRequest.DefaultWebProxy
            m_Connection.UseBinary = True
            m_Connection.UsePassive = passive
            'ftpsの場合
            m_Connection.EnableSsl = CType(IIf(UCase(m_Prtcl) = "FTPS://", True, False), Boolean)
            m_Connection.Method = method
            ' 120 minutes, i.e. 7,200,000 ms, for both the whole request and each stream read or
            ' write.
            m_Connection.ReadWriteTimeout = 120 * 60 * 1000
            m_Connection.Timeout = 120 * 60 * 1000
            ret = True
            'ファイル送信準備完了
            m_ConnectionState = ConnectionState.Ready

        Catch ex As Exception
            m_ConnectionState = ConnectionState.Disconnect
        End Try

        Return (ret)

    End Function

    ''' <summary>
    ''' The component path runs first; streaming is tried only when it returns &lt;= 0. If the
    ''' streaming attempt throws NullReferenceException, it is retried once with the opposite
    ''' passive flag, unless the user has canceled.
    ''' </summary>
    Public Function Upload(ByVal ftpFileName As String) As Long
        m_ExecMode = ExecMode.UL
        Dim ret As Long = BUpload(ftpFileName)
        If m_Cancel = True Then
            ret = GetResultCode(FtpResultCode.FtpCancel)
            Return ret
        End If

        If ret <= 0 Then
            Try
                ret = Upload(ftpFileName, IIf(IsVista(), False, True))

            Catch ex As NullReferenceException
                If m_Cancel = True Then
                    ret = GetResultCode(FtpResultCode.FtpCancel)
                    Return ret
                Else
                    ret = Upload(ftpFileName, IIf(IsVista(), True, False))
                End If
            End Try
        End If
        Return ret

    End Function
    ''' <summary>
    ''' Login string has the form protocol + user:password@host, with the local path passed
    ''' separately. The attempts use passive, active, passive, active; only the first two set
    ''' ProxyFtp. A result of 0 is replaced by the parsed Header, which the next block checks again,
    ''' so a negative Header value also triggers the next attempt; a positive result passes through
    ''' unchanged.
    ''' </summary>
    Private Function BUpload(ByVal ftpFileName As String) As Long
        Dim ftpUser As String = m_Prtcl & m_Uid & ":" & m_Pwd & "@" & m_Url
        Dim result As Long = -1
        Try
            m_BFup = New BFupPro
            ' Handlers attach to the instance, so they must be bound again after every New
            ' BFupPro.
            Me.BindBEvents()
            m_BFup.Clear()
            ' Needed for the Progress/Complete callbacks that BindBEvents hooks.
            m_BFup.FireEvent = 1 '進捗イベントを発生するモードで実行する
            m_BFup.ShowDialog = 0
            m_BFup.Passive = 1  'パッシブモード(デフォルトはアクティブ)

            m_BFup.ProxyFtp = "#"  'Proxy認証時の設定(ユーザ認証/Basic認証)
            m_BFup.Modified = "#ftpnoop 3"
            If Not String.IsNullOrEmpty(m_WsockBuffer) Then
                m_BFup.Modified = "#wsbsize " & m_WsockBuffer
            End If
            result = m_BFup.UpLoad(ftpUser, ftpFileName)
            If m_Cancel = True Then
                result = GetResultCode(FtpResultCode.FtpCancel)
                Return result
            End If
            If result = 0 Then
                ' Long.Parse throws when Header is not an integer; the exception is rethrown to
                ' the public Upload.
                result = Long.Parse(m_BFup.Header)
            ElseIf result < 0 Then
                ' Second attempt: a fresh component in active mode.
                m_BFup = New BFupPro
                BindBEvents()
                m_BFup.Clear()
                m_BFup.FireEvent = 1
                m_BFup.ShowDialog = 0
                m_BFup.Passive = 0
                m_BFup.ProxyFtp = "#"
                m_BFup.Modified = "#ftpnoop 3"
                If Not String.IsNullOrEmpty(m_WsockBuffer) Then
                    m_BFup.Modified = "#wsbsize " & m_WsockBuffer
                End If
                result = m_BFup.UpLoad(ftpUser, ftpFileName)
            End If
            If m_Cancel Then
                result = GetResultCode(FtpResultCode.FtpCancel)
                Return result
            End If
            If result = 0 Then
                result = Long.Parse(m_BFup.Header)
            ElseIf result < 0 Then
                ' Third attempt: passive again, without the ProxyFtp setting.
                m_BFup = New BFupPro
                BindBEvents()
                m_BFup.Clear()
                m_BFup.FireEvent = 1
                m_BFup.ShowDialog = 0
                m_BFup.Passive = 1
                m_BFup.Modified = "#ftpnoop 3"
                If Not String.IsNullOrEmpty(m_WsockBuffer) Then
                    m_BFup.Modified = "#wsbsize " & m_WsockBuffer
                End If
                result = m_BFup.UpLoad(ftpUser, ftpFileName)
            End If
            If m_Cancel Then
                result = GetResultCode(FtpResultCode.FtpCancel)
                Return result
            End If
            If result = 0 Then
                result = Long.Parse(m_BFup.Header)
            ElseIf result < 0 Then
                ' Last attempt: active mode; its result is returned unchecked.
                m_BFup = New BFupPro
                BindBEvents()
                m_BFup.Clear()
                m_BFup.FireEvent = 1
                m_BFup.ShowDialog = 0
                m_BFup.Passive = 0
                m_BFup.Modified = "#ftpnoop 3"
                If Not String.IsNullOrEmpty(m_WsockBuffer) Then
                    m_BFup.Modified = "#wsbsize " & m_WsockBuffer
                End If
                result = m_BFup.UpLoad(ftpUser, ftpFileName)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Runs on every exit, including the early cancel returns, so m_BFup is Nothing once
            ' this method ends.
            If Not m_BFup Is Nothing Then
                m_BFup.Clear()
                m_BFup = Nothing
            End If
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Only the file's name is sent to the server, so "C:\work\a.dat" is stored as "a.dat". It
    ''' returns FtpIOErr before connecting if the local file is missing, and FtpUrlErr if the
    ''' request cannot be prepared.
    ''' </summary>
    Private Function Upload(ByVal ftpFileName As String, ByVal passive As Boolean) As Integer

        Dim resultCode As Integer = GetResultCode(FtpResultCode.FtpNoExec)

        '送り先チェック
        If Not System.IO.File.Exists(ftpFileName) Then
            resultCode = GetResultCode(FtpResultCode.FtpIOErr)
            Return resultCode
        End If

        Dim file As New System.IO.FileInfo(ftpFileName)
        ' Or evaluates both sides, and ReadyConnect has already set the state when the second side
        ' is read.
        If (Not ReadyConnect(file.Name, "STOR", passive)) Or (m_ConnectionState = ConnectionState.Disconnect) Then
            resultCode = GetResultCode(FtpResultCode.FtpUrlErr)
            Return resultCode
        End If
        ' Declares the upload size before the request stream is opened.
        m_Connection.ContentLength = file.Length

        Dim buffer(BUFFER_SIZE) As Byte
        Dim rlen As Integer

        Using reader As System.IO.FileStream = file.OpenRead()
            Try
                Using stream As System.IO.Stream = m_Connection.GetRequestStream()
                    Dim readByte As Integer = 0
                    ' readByte grows by BUFFER_SIZE per chunk, so progress fires every 16 chunks
                    ' (16 × 64 = 1024). The loop stops on the first short read; for a 3000-byte
                    ' file that is 46 full reads, then 56 bytes, with progress at 1024 and 2048.
                    Do
                        rlen = reader.Read(buffer, 0, BUFFER_SIZE)
                        stream.Write(buffer, 0, rlen)
                        readByte += BUFFER_SIZE
                        If readByte Mod 1024 = 0 Then
                            RaiseProgress(file.Length, readByte)
                            ' Lets the UI handle events, such as a Cancel click, during this
                            ' synchronous loop; the flag is checked right after.
                            System.Windows.Forms.Application.DoEvents()

                        End If
                        If m_Cancel = True Then
                            resultCode = GetResultCode(FtpResultCode.FtpCancel)
                            Exit Do
                        End If
                    Loop While (rlen >= BUFFER_SIZE)
                    ' Reports 100% on every exit from the loop, including cancel, since now equals
                    ' len.
                    RaiseProgress(file.Length, file.Length)
                    If Not m_Cancel Then
                        resultCode = GetResultCode(FtpResultCode.FtpSuccess)
                    End If
                    stream.Close()
                End Using
            Catch ex As Net.WebException
                ' ConnectFailure and NameResolutionFailure map to FtpConnectionErr, SendFailure
                ' maps to FtpRequestErr, and any other status, such as a ProtocolError from a
                ' server reply, maps to FtpServerErr.
                Dim st As System.Net.WebExceptionStatus = CType(ex.Status, System.Net.WebExceptionStatus)
                If st = System.Net.WebExceptionStatus.ConnectFailure _
                    Or st = System.Net.WebExceptionStatus.NameResolutionFailure Then
                    resultCode = GetResultCode(FtpResultCode.FtpConnectionErr)
                ElseIf st = System.Net.WebExceptionStatus.SendFailure Then
                    resultCode = GetResultCode(FtpResultCode.FtpRequestErr)
                Else
                    resultCode = GetResultCode(FtpResultCode.FtpServerErr)
                End If
            Catch ex As System.IO.IOException
                resultCode = GetResultCode(FtpResultCode.FtpIOErr)
            Catch ex As Exception
                ' Other exceptions propagate; the public Upload catches only
                ' NullReferenceException, in order to retry.
                Throw
            Finally
                reader.Close()
            End Try
        End Using
        ' Reached after success, cancel and caught errors, but not after the early missing-file or
        ' setup returns.
        RaiseComplete()
        Return resultCode
    End Function
    ''' <summary>
    ''' Same flow as the public Upload: component attempts first, then streaming with the passive
    ''' flag chosen by IsVista, and one retry with the opposite flag after NullReferenceException.
    ''' </summary>
    Public Function DownLoad(ByVal dir As String, ByVal ftpFileName As String) As Long
        m_ExecMode = ExecMode.DL

        Dim ret As Long = BDownLoad(dir, ftpFileName)
        If m_Cancel = True Then
            ret = GetResultCode(FtpResultCode.FtpCancel)
            Return ret
        End If
        If ret <= 0 Then
            Try
                ret = DownLoad(dir, ftpFileName, IIf(IsVista(), False, True))

            Catch ex As NullReferenceException
                If m_Cancel = True Then
                    ret = GetResultCode(FtpResultCode.FtpCancel)
                    Return ret
                Else
                    ret = DownLoad(dir, ftpFileName, IIf(IsVista(), True, False))
                End If
            End Try
        End If
        Return ret

    End Function
    ''' <summary>
    ''' The remote name is appended to the login URL and dir is the local destination. Replace=1
    ''' overwrites an existing file; Refresh is set only on the first attempt, and downloads never
    ''' use the winsock buffer setting. Attempts alternate passive and active as in BUpload.
    ''' </summary>
    Private Function BDownLoad(ByVal dir As String, ByVal ftpFileName As String) As Long
        Dim ftpUser As String = m_Prtcl & m_Uid & ":" & m_Pwd & "@" & m_Url & "/" & ftpFileName
        Dim result As Long = -1
        Try
            m_BFup = New BFupPro
            Me.BindBEvents()
            m_BFup.Clear()
            m_BFup.FireEvent = 1 '進捗イベントを発生するモードで実行する
            m_BFup.ShowDialog = 0
            m_BFup.Replace = 1  'ファイルが存在する場合は上書き(デフォルトはリネーム)
            m_BFup.Passive = 1  'パッシブモード(デフォルトはアクティブ)

            m_BFup.ProxyFtp = "#"  'Proxy認証時の設定(ユーザ認証/Basic認証)
            m_BFup.Modified = "#ftpnoop 3"
            m_BFup.Refresh = 200   'ステータスバー表示の最小更新間隔
            result = m_BFup.DownLoad(ftpUser, dir)
            If m_Cancel Then
                result = GetResultCode(FtpResultCode.FtpCancel)
                Return result
            End If
            If result = 0 Then
                result = Long.Parse(m_BFup.Header)
            ElseIf result < 0 Then

                m_BFup = New BFupPro
                BindBEvents()
                m_BFup.Clear()
                m_BFup.FireEvent = 1
                m_BFup.ShowDialog = 0
                m_BFup.Replace = 1
                m_BFup.Passive = 0
                m_BFup.ProxyFtp = "#"
                m_BFup.Modified = "#ftpnoop 3"

                result = m_BFup.DownLoad(ftpUser, dir)
            End If
            If m_Cancel Then
                result = GetResultCode(FtpResultCode.FtpCancel)
                Return result
            End If

            'リトライ
            If result = 0 Then
                result = Long.Parse(m_BFup.Header)
            ElseIf result < 0 Then
                m_BFup = New BFupPro
                BindBEvents()
                m_BFup.Clear()
                m_BFup.FireEvent = 1
                m_BFup.ShowDialog = 0
                m_BFup.Replace = 1
                m_BFup.Passive = 1
                m_BFup.Modified = "#ftpnoop 3"
                result = m_BFup.DownLoad(ftpUser, dir)
            End If
            If m_Cancel Then
                result = GetResultCode(FtpResultCode.FtpCancel)
                Return result
            End If
            If result = 0 Then
                result = Long.Parse(m_BFup.Header)
            ElseIf result < 0 Then
                '最後のリトライ
                m_BFup = New BFupPro
                BindBEvents()
                m_BFup.Clear()
                m_BFup.FireEvent = 1
                m_BFup.ShowDialog = 0
                m_BFup.Replace = 1
                m_BFup.Passive = 0
                m_BFup.Modified = "#ftpnoop 3"
                result = m_BFup.DownLoad(ftpUser, dir)
            End If
        Catch ex As Exception
            Throw
        Finally
            If Not m_BFup Is Nothing Then
                m_BFup.Clear()
                m_BFup = Nothing
            End If
        End Try

        Return result

    End Function
    ''' <summary>
    ''' Writes to dir\ftpFileName, truncating any existing file. A missing dir returns
    ''' FtpDirNotFound without contacting the server, but still raises Complete.
    ''' </summary>
    Public Function DownLoad(ByVal dir As String, ByVal ftpFileName As String, ByVal passive As Boolean) As Integer
        Dim resultCode As Integer = GetResultCode(FtpResultCode.FtpNoExec)

        If (Not ReadyConnect(ftpFileName, "RETR", passive)) Or (m_ConnectionState = ConnectionState.Disconnect) Then
            resultCode = GetResultCode(FtpResultCode.FtpUrlErr)
            Return resultCode
        End If
        If Not System.IO.Directory.Exists(dir) Then
            resultCode = GetResultCode(FtpResultCode.FtpDirNotFound)
        Else
            Try
                ' GetResponse sends RETR, so server refusals surface here as a WebException.
                Using response As System.Net.FtpWebResponse = CType(m_Connection.GetResponse(), System.Net.FtpWebResponse)
                    Using ftpStream As System.IO.Stream = response.GetResponseStream()
                        Dim _size As Integer = 0

                        Using _file As New System.IO.FileStream(dir & "\" & ftpFileName, System.IO.FileMode.Create)

                            Dim buffer(BUFFER_SIZE) As Byte
                            Dim rlen As Integer = 0
                            rlen = ftpStream.Read(buffer, 0, buffer.Length)
                            Do While (rlen > 0)
                                ' The bytes actually read are counted. Progress fires whenever the
                                ' running total is a multiple of 1024.
                                _size += rlen
                                ' With full 65-byte reads, the total first reaches a multiple of
                                ' 1024 after 1024 reads (66,560 bytes); partial network reads
                                ' shift this.
                                If _size Mod 1024 = 0 Then
                                    RaiseProgress(_size)
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                                ' The check comes before the write, so the chunk just read is
                                ' dropped and the local file is left partial.
                                If m_Cancel = True Then
                                    resultCode = GetResultCode(FtpResultCode.FtpCancel)
                                    Exit Do
                                End If
                                _file.Write(buffer, 0, rlen)
                                rlen = ftpStream.Read(buffer, 0, buffer.Length)
                            Loop

                            ' Sends the final total byte count, not a percentage.
                            RaiseProgress(_size)

                            System.Windows.Forms.Application.DoEvents()

                            ftpStream.Close()
                            _file.Flush()
                            _file.Close()
                        End Using
                        ftpStream.Close()
                    End Using
                    ' A cancel keeps FtpCancel here; otherwise reaching this point counts as
                    ' success.
                    If Not m_Cancel Then
                        resultCode = GetResultCode(FtpResultCode.FtpSuccess)
                    End If
                    response.Close()
                End Using
            Catch ex As Net.WebException

                Dim st As System.Net.WebExceptionStatus = CType(ex.Status, System.Net.WebExceptionStatus)
                If st = System.Net.WebExceptionStatus.ConnectFailure _
                    Or st = System.Net.WebExceptionStatus.NameResolutionFailure Then
                    resultCode = GetResultCode(FtpResultCode.FtpConnectionErr)
                ElseIf st = System.Net.WebExceptionStatus.SendFailure Then
                    resultCode = GetResultCode(FtpResultCode.FtpRequestErr)
                Else
                    resultCode = GetResultCode(FtpResultCode.FtpServerErr)
                End If
            Catch ex As System.IO.IOException
                resultCode = GetResultCode(FtpResultCode.FtpIOErr)
            Catch ex As Exception
                Throw
            End Try
        End If
        RaiseComplete()
        Return resultCode
    End Function
    ''' <summary>
    ''' Enum to integer, e.g. FtpServerErr gives -5.
    ''' </summary>
    Private Function GetResultCode(ByVal code As FtpResultCode) As Integer
        Return CType(code, Integer)
    End Function
    ''' <summary>
    ''' Percentage rounded by CInt, e.g. now 512 of len 2048 gives 25; a len of 0 reports 100
    ''' instead of dividing by zero.
    ''' </summary>
    Private Sub RaiseProgress(ByVal len As Long, ByVal now As Long)
        Dim progress As Integer = 100
        If len <> 0 Then progress = CInt(now / len * 100.0)
        RaiseEvent OnFtpProgressEventHandler(Me, New FtpEventArgs(progress))
    End Sub
    ''' <summary>
    ''' Passes the raw byte count through as Progress.
    ''' </summary>
    Private Sub RaiseProgress(ByVal size As Integer)
        RaiseEvent OnFtpProgressEventHandler(Me, New FtpEventArgs(size))
    End Sub
    '進捗表示
    'status変化の通知メッセージは以下の内容を含んでいる
    '総容量 進捗％ ダウンロード済容量 所要時間 平均速度 最大速度 最小速度 ステータス
    Private Sub OnBProgress(ByVal s As String)
        ' Splits on single spaces and uses only the first token with "%" removed; Convert.ToInt64
        ' throws on a non-integer token such as "12.5".
        Dim sarr As String() = s.Split(New [Char]() {" "c})
        If m_ExecMode = ExecMode.DL Then
            'Downloadのとき
            RaiseEvent OnFtpProgressEventHandler(Me, New FtpEventArgs(Convert.ToInt64(sarr(0).Replace("%", ""))))
        ElseIf m_ExecMode = ExecMode.UL Then
            'Uploadのとき
            RaiseEvent OnFtpProgressEventHandler(Me, New FtpEventArgs(Convert.ToInt64(sarr(0).Replace("%", ""))))
        End If
        ' Lets the UI refresh while the component runs.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub RaiseComplete()

        RaiseEvent OnFtpCompleteEventHandler(Me, New FtpEventArgs())
    End Sub
    'コンポーネントの進捗・完了通知を受け取る
    Private Sub BindBEvents()
        AddHandler m_BFup.Progress, AddressOf OnBProgress
        AddHandler m_BFup.Complete, AddressOf OnBComplete
    End Sub
    '完了通知（通知と同時にメッセージボックスが開く）
    Private Sub OnBComplete(ByVal s As String)
        Try
            ' 2011.10.19 FTP転送後、最終行の終了ボタンが押されていないため、プログレスバーが動かない。
            ' この状態を解消するために追加。
            ' 但し、上記状態と同じ状況のアプリケーションは今所以外に無いことを確認済み。
            RaiseEvent OnFtpCompleteEventHandler(Me, New FtpEventArgs())
            ' Any exception from handlers or DoEvents is swallowed so it does not reach the
            ' component callback.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the flag that every transfer path checks, stops the component if one is running, then
    ''' raises Complete at once; the interrupted transfer may raise Complete again as it unwinds.
    ''' </summary>
    Public Sub Cancel()

        m_Cancel = True
        If Not m_BFup Is Nothing Then
            m_BFup.Cancel()
        End If
        Clear()
        RaiseComplete()

    End Sub

    ''' <summary>
    ''' Does nothing when no component transfer is active.
    ''' </summary>
    Public Sub Clear()
        If Not m_BFup Is Nothing Then
            m_BFup.Clear()
        End If
    End Sub
End Class
