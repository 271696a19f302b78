' Writes timestamped text lines, filtered by level, through a single shared Logger, and records
' auto-backup steps through the My.Application.Log file writer. WriteLine builds each line, names
' the file by formatting LogFileName with the current time, and appends to it under a lock.
' WriteTrace adds caller details first. LogFileName must be set before any write or cleanup call.
' LogAutoBackupProcess prunes old backup logs, reconfigures the shared writer, writes one entry
' and closes the writer.
Imports System.Text
Imports System.IO
Imports Nm.Fw.Library


Public Class Logger
    Private m_LogLevel As LogLevel
    Private m_LogFileName As String
    Private Declare Function QueryPerformanceCounter Lib "kernel32.dll" (ByRef x As Long) As Short
    Private Declare Function QueryPerformanceFrequency Lib "kernel32.dll" (ByRef x As Long) As Short
    ''' <summary>
    ''' Because the constructor is private, Instance is the only way outside code can reach a
    ''' Logger, so the level and file name are shared across the process.
    ''' </summary>
    Private Shared m_Logger As New Logger

    Private Sub New()
        MyBase.New()
        m_LogLevel = LogLevel.Verbose
    End Sub

    Public Shared ReadOnly Property Instance() As Logger
        Get
            Return m_Logger
        End Get
    End Property

    Public Property LogLevel() As LogLevel
        Get
            Return m_LogLevel
        End Get
        Set(ByVal value As LogLevel)
            m_LogLevel = value
        End Set
    End Property
    Public Property LogFileName() As String
        Get
            Return m_LogFileName
        End Get
        Set(ByVal value As String)
            m_LogFileName = value
        End Set
    End Property

    ''' <summary>
    ''' A line is written only when level is not greater than m_LogLevel. With no arguments the text
    ''' is appended as-is, so braces in a plain message are not read as placeholders.
    ''' </summary>
    Public Sub WriteLine(ByVal level As LogLevel, ByVal format As String, ByVal ParamArray arg() As Object)
        SyncLock Me
            If level <= m_LogLevel Then
                Dim nowDate As Date = Date.Now
                Dim logbuild As New StringBuilder

                logbuild.Append(nowDate.ToString("yyyy/MM/dd HH:mm:ss.fff "))

                Dim x As Long = 0
                Dim y As Long = 0
                QueryPerformanceCounter(x)
                QueryPerformanceFrequency(y)
                ' Counter ticks divided by ticks per second give seconds. For example,
                ' 35,000,000,000 / 10,000,000 prints [3500.0000000000], which separates entries
                ' closer together than the .fff field shows.
                logbuild.Append("[" + (x / y).ToString("#0.0000000000") + "] ")

                If arg.Length = 0 Then
                    logbuild.Append(format)
                Else
                    logbuild.AppendFormat(format, arg)
                End If

                logbuild.Append(vbNewLine)


                ' {0} in m_LogFileName receives this entry's timestamp, so a name such as
                ' app{0:yyyyMMdd}.log starts a new file each day.
                Dim logfilenamedate As String = String.Format(m_LogFileName, nowDate)
                Dim sw As StreamWriter = Nothing
                Dim f As New FileInfo(logfilenamedate)
                If Not Directory.Exists(f.DirectoryName) Then
                    Directory.CreateDirectory(f.DirectoryName)
                End If

                Try
                    ' The file is opened for append in Shift_JIS on every call and closed in
                    ' Finally, so it is released between writes while errors still reach the
                    ' caller.
                    sw = New StreamWriter(logfilenamedate, True, Encoding.GetEncoding("Shift_JIS"))
                    sw.Write(logbuild)
                Catch ex As Exception
                    Throw
                Finally
                    If sw IsNot Nothing Then
                        sw.Close()
                    End If
                End Try

            End If
        End SyncLock
    End Sub

    Public Sub WriteTrace(ByVal level As LogLevel, ByVal format As String, ByVal ParamArray arg() As Object)
        ' Frame 1 is the method that called WriteTrace. Its file name and line number are
        ' available only when debug symbols are present.
        Dim st As New System.Diagnostics.StackFrame(1, True)
        Dim preformat As String = String.Format("{0} in {1}({2}) : ", st.GetMethod.ToString(), st.GetFileName(), st.GetFileLineNumber())
        WriteLine(level, preformat + format, arg)
    End Sub


    ''' <summary>
    ''' 現在の日時から1月前の前日までのログファイルを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteLogFile()
        ' The cutoff is one month before today's midnight. DateAdd clamps the day, so on the 31st,
        ' with a 30-day previous month, the cutoff is that month's 30th.
        Dim basetime As Date = DateAdd(DateInterval.Month, -1, Now.Today.Date)
        Call DeleteLogFile(basetime)
    End Sub
    ''' <summary>
    ''' 指定された日時より前のログファイルを削除する
    ''' </summary>
    ''' <param name="Keepdate">ログファイルを残す日時</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 　2013/07/22　ログファイルがパークされるのを防止する。
    ''' </history>
    Public Sub DeleteLogFile(ByVal Keepdate As Date)

        ' Only the folder that the current file name resolves to is scanned.
        Dim f As New FileInfo(String.Format(m_LogFileName, Now))
        Dim strFolder As String = f.DirectoryName
        Dim dir As New DirectoryInfo(strFolder)

        If (dir.Exists = True) Then
            Dim fI As FileInfo
            ' Files are judged by creation time, not by any date in their names, so every .log
            ' file in the folder that is older than Keepdate is removed.
            For Each fI In dir.GetFiles("*.log")
                If fI.CreationTime < Keepdate Then
                    fI.Delete()
                End If
            Next
        End If

    End Sub
#Region "自動バックアップロガー"
    ''' <summary>
    ''' 自動バックアップ時のログ出力
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="methodName">メソッド名</param>
    ''' <param name="shoriNumber">処理番号</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Sub LogAutoBackupProcess(ByVal className As String, ByVal methodName As String, ByVal shoriNumber As String, Optional ByVal message As String = "", Optional ByVal logKubun As Integer = 0)

        ' Errors are logged through WriteTrace rather than thrown. Closing the writer in Finally
        ' makes the next call start from a fresh configuration.
        Try
            ' 1か月以前の自動バックアップのログを削除する
            Call DeleteOldAutoBackupLog()
            With My.Application.Log.DefaultFileLogWriter
                .MaxFileSize = Long.MaxValue
                .LogFileCreationSchedule = Microsoft.VisualBasic.Logging.LogFileCreationScheduleOption.None
                .Location = Microsoft.VisualBasic.Logging.LogFileLocation.Custom
                ' No separator is inserted here, so the registry folder value must end with one.
                .CustomLocation = (RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & ("Backup/AutoBackupLog"))
                Directory.CreateDirectory(.CustomLocation)
                ' The writer appends .log, giving AutoBackupyyyyMMdd.log. DeleteOldAutoBackupLog
                ' relies on this prefix and the eight digits that follow it.
                .BaseFileName = ("AutoBackup" + Date.Now.ToString("yyyyMMdd"))
                ' Flushの設定　念のため
                .AutoFlush = True
                ' A value of 0 appends and 1 overwrites. Any other value leaves Append unchanged.
                Select Case logKubun
                    ' 0の場合、追記
                    Case 0
                        .Append = True
                    Case 1
                        ' 1の場合、上書き
                        .Append = False
                End Select
            End With

            Dim s As String = Date.Now.ToString() + "　クラス：" + className + "　メソッド：" + methodName + "　処理番号：" + shoriNumber

            If message.Length > 0 Then
                s += "　メッセージ：" + message
            End If
            ' ロガーに書き込む
            My.Application.Log.WriteEntry(s)

        Catch e As Exception
            Logger.Instance.WriteTrace(LogLevel.Error, e.ToString())
        Finally
            'ロガー出力終了　必ず実行する
            My.Application.Log.DefaultFileLogWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' 1か月以前の自動バックアップログファイルを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteOldAutoBackupLog()

        Dim folder As String = RegUtil.GetSettingString("ePAPFolder", "SystemInfo") & "Backup/AutoBackupLog"
        Dim targetMonthAgo As String = Date.Now.AddMonths(-1).ToString("yyyyMMdd")
        If Not System.IO.Directory.Exists(folder) Then
            Exit Sub
        End If
        ' 取得したディレクトリ配下にファイルが存在しない場合処理を終了
        Dim files() As String = System.IO.Directory.GetFiles(folder, "AutoBackup*.log", System.IO.SearchOption.TopDirectoryOnly)
        If 0 < files.Length Then
            Dim f As String
            Dim yyyymmdd As String
            For Each f In files
                ' 年月日取得
                yyyymmdd = Path.GetFileName(f).Substring("AutoBackup".Length, 8)
                ' The eight characters after the prefix form a yyyyMMdd stamp, and such stamps
                ' compare numerically in calendar order, so files stamped on or before the cutoff
                ' are deleted. A matching name too short to hold eight characters there makes
                ' Substring throw, and LogAutoBackupProcess catches and logs that error.
                If NullReplace.NInt(targetMonthAgo) >= NullReplace.NInt(yyyymmdd) Then
                    System.IO.File.Delete(f)
                End If
            Next
        End If
    End Sub

#End Region
End Class
