Imports System.IO
Imports System.Text.RegularExpressions
Imports Jalnorex.Pap05.Framework.Library
Imports Xunit

Public Class LoggerTests

    <Fact>
    Public Sub EachLineCarriesThePerformanceCounterInSeconds()
        ' Logger.Instance is shared by every test, so its current file name is kept for the
        ' Finally block to restore.
        Dim before = Logger.Instance.LogFileName
        ' The random folder does not exist yet, so the later read only succeeds if the logger
        ' creates it.
        Dim logFile = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "test.log")
        Try
            Logger.Instance.LogFileName = logFile
            Logger.Instance.WriteLine(LogLevel.Error, "first")
            Logger.Instance.WriteLine(LogLevel.Error, "second")
        Finally
            Logger.Instance.LogFileName = before
        End Try

        ' Each line must hold a bracketed number with exactly ten decimals followed by a space; a
        ' line without it gives an empty string, which CDbl rejects.
        Dim stamps = IO.File.ReadAllLines(logFile).Select(Function(line) Regex.Match(line, "\[(\d+\.\d{10})\] ").Groups(1).Value).ToArray()
        Assert.Equal(2, stamps.Length)
        ' The stamps must never go backwards and the first must be above zero.
        Assert.True(CDbl(stamps(1)) >= CDbl(stamps(0)) AndAlso CDbl(stamps(0)) > 0)
    End Sub

    <Fact>
    Public Sub TheAutoBackupLogIsWrittenToTheBackupFolderOfTheEPAPFolder()
        Dim before = RegUtil.GetSettingString("ePAPFolder", "SystemInfo")
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        RegUtil.SaveSettingString("ePAPFolder", folder, "SystemInfo")
        Try
            Logger.Instance.LogAutoBackupProcess("Backup", "Run", "1", "started")
        Finally
            RegUtil.SaveSettingString("ePAPFolder", before, "SystemInfo")
        End Try

        ' The path is built as ePAPFolder, Backup, AutoBackupLog, then AutoBackup plus today's
        ' yyyyMMdd and .log.
        Dim logFile = Path.Combine(folder, "Backup", "AutoBackupLog", "AutoBackup" & Date.Now.ToString("yyyyMMdd") & ".log")
        ' The entry labels the process number and the message with full-width colons and an
        ' ideographic space between the fields.
        Assert.Contains("処理番号：1　メッセージ：started", IO.File.ReadAllText(logFile))
    End Sub

End Class
