Imports System.IO
Imports System.Text
Imports NenAIOCRSupportTool
Imports Xunit

' The tool's exchange with ScanSnap Home (its stand-in in stubs/Win32) through ScanSnapControl.
Public Class ScanSnapTests

    ''' <summary>
    ''' Reads a key of the profile ini that sits beside the ScanSnapControl assembly; values are cut
    ''' to the 260-character buffer, and a missing key yields the empty default.
    ''' </summary>
    Private Shared Function ReadIni(section As String, key As String) As String
        Dim ini = Path.Combine(Path.GetDirectoryName(GetType(ScanSnapControl).Assembly.Location), "ScanDataStorage.ScanSnap.ini")
        Dim value As New StringBuilder(260)
        ScanSnapControl.GetPrivateProfileString(section, key, "", value, value.Capacity, ini)
        Return value.ToString()
    End Function

    <Fact>
    Public Sub ScanLeavesOnePageInTheProfilesSaveFolderAndGivesControlBack()
        ' A new empty folder, so the single-file check counts only this scan.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim scanSnap As New ScanSnapControl()
        scanSnap.CreateScanSnapIniFile(folder, False)

        ' GetInfo has to succeed before the reservation and scan are tried.
        Assert.True(scanSnap.GetInfo().IsSuccess)
        Dim result = scanSnap.ReserveAndScan(True)
        Assert.True(result.IsSuccess, result.Message)
        Assert.Single(Directory.GetFiles(folder))
        ' Once ReserveAndScan has returned, a plain Scan is expected to fail with a message ending
        ' in code Scan.4.
        Assert.EndsWith("（コード：Scan.4）", scanSnap.Scan(True).Message)
    End Sub

    <Fact>
    Public Sub DefaultProfileIsWrittenWholeWithoutAnEarlierSaveFolder()
        Dim scanSnap As New ScanSnapControl()
        scanSnap.CreateScanSnapIniFile(Path.GetTempPath(), False)
        ' The second call passes an empty folder with True, and the checks below show the earlier
        ' save folder is not kept.
        scanSnap.CreateScanSnapIniFile("", True)

        Assert.Equal("18", ReadIni("Info", "IFVersion"))
        Assert.Equal("年末調整社員別控除証明書", ReadIni("Launch", "QuickMenuLabel"))
        Assert.Equal("5", ReadIni("TemplateScanning", "FileNameFormat"))
        ' An empty result here means the key is either blank or absent, since the reader's default
        ' is also empty.
        Assert.Equal("", ReadIni("Scanning", "SaveFolder"))
    End Sub

    <Fact>
    Public Sub ReserveWhenHeldAndReleaseWhenNotHeldCountAsSuccess()
        Dim scanSnap As New ScanSnapControl()
        ' A Reserve while already holding the device, and a Release with nothing held, both report
        ' success.
        Assert.True(scanSnap.Reserve().IsSuccess)
        Assert.True(scanSnap.Reserve().IsSuccess)
        Assert.True(scanSnap.Release().IsSuccess)
        Assert.True(scanSnap.Release().IsSuccess)
    End Sub

End Class
