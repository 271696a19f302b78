Imports System.IO
Imports System.Net
Imports System.Text
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Checks DateUtil's conversions between Gregorian dates and Japanese eras at the point where one
''' era hands over to the next, and checks that the pickers' ranges stop there.
''' </summary>
Public Class DateUtilTests

    <Fact>
    Public Sub EraChangesOnItsFirstDay()
        Dim util As New DateUtil()
        ' These two dates are consecutive days, so ToJapaneseEra has to switch era on the first
        ' day of the new era and not one day later.
        Dim lastShowa As JapaneseEra = util.ToJapaneseEra(#1/7/1989#)
        Dim firstHeisei As JapaneseEra = util.ToJapaneseEra(#1/8/1989#)
        ' Year holds the year within the era, so the final Showa year reads 64 and is not a
        ' Gregorian year.
        Assert.Equal({"昭和", "64"}, {lastShowa.Era, lastShowa.Year.ToString()})
        ' Text is an era letter, a two-digit era year, a month and a day joined by dots, so the
        ' first year of an era is written 01.
        Assert.Equal({"平成", "H01.01.08"}, {firstHeisei.Era, firstHeisei.Text})
        Assert.Equal("R01.05.01", util.ToJapaneseEra(#5/1/2019#).Text)
        ' The Gregorian date expected here is the same day whose Text is checked on the line
        ' above, so the two directions of conversion agree on that day.
        Assert.Equal(#5/1/2019#, util.ToChristianEra(5, 1, 5, 1))
        ' A date outside the range the utility supports raises Pap05ArgumentException instead of
        ' returning a default era.
        Assert.Throws(Of Pap05ArgumentException)(Function() util.ToJapaneseEra(#1/1/1868#))
    End Sub

    <Fact>
    Public Sub RangesStopAtTheEraBoundary()
        Dim util As New DateUtil()
        ' The Max of the year range for a finished era is that era's last year, so the range is
        ' closed.
        Assert.Equal(64, util.GetYearRange("昭和").Max)
        Dim lastMonth As DateUtil.ValueRange = util.GetMonthRange("昭和", 64)
        Dim lastDays As DateUtil.ValueRange = util.GetDayRange("昭和", 64, 1)
        Dim firstDays As DateUtil.ValueRange = util.GetDayRange("平成", 1, 1)
        ' The ranges fit together: the last Showa year allows only month 1, with days 1 to 7, and
        ' the first Heisei month runs from 8 to 31, so each day of that month belongs to exactly
        ' one era.
        Assert.Equal({1, 1, 1, 7, 8, 31}, {lastMonth.Min, lastMonth.Max, lastDays.Min, lastDays.Max, firstDays.Min, firstDays.Max})
    End Sub

End Class

Public Class DecimalUtilTests

    <Fact>
    Public Sub CheckAndCutKeepTheValueInRange()
        ' CheckDecimal compares the value with the max and then the min; 999 against a max of 999
        ' is OK, so both bounds are inclusive.
        Assert.Equal(DecimalUtil.CheckInfo.GreaterThanMaxLength, DecimalUtil.CheckDecimal(1000D, 999D, -999D))
        Assert.Equal(DecimalUtil.CheckInfo.LessThanMaxLength, DecimalUtil.CheckDecimal(-1000D, 999D, -999D))
        Assert.Equal(DecimalUtil.CheckInfo.OK, DecimalUtil.CheckDecimal(999D, 999D, -999D))
        ' CutDecimal clamps a value that is out of range to the nearest bound, so 1000 becomes
        ' 999.
        Assert.Equal(999D, DecimalUtil.CutDecimal(1000D, 999D, -999D))
        ' With a format string, extra decimals are cut and not rounded: 12.349 with two decimals
        ' gives 12.34, not 12.35.
        Assert.Equal(12.34D, DecimalUtil.CutDecimal(12.349D, 999D, -999D, "#,##0.00"))
        ' A negative value is cut toward zero: -1.29 with one decimal gives -1.2, not -1.3.
        Assert.Equal(-1.2D, DecimalUtil.CutDecimal(-1.29D, 999D, -999D, "0.0"))
    End Sub

End Class

Public Class LibraryRulesTests

    <Fact>
    Public Sub ByteCutsKeepWholeCharactersAndRevisionsCompareByNumber()
        ' MidB2 counts bytes, and each kana takes two: 4 bytes from position 1 cover a (1 byte), あ
        ' (2 bytes) and half of い, and the half character is dropped, giving aあ.
        Assert.Equal("aあ", Strings.MidB2("aあいう", 1, 4).Value)
        ' The bytes run a=1, あ=2-3, い=4-5, う=6-7, so 3 bytes from byte 4 take い and half of う, and
        ' only い is kept.
        Assert.Equal("い", Strings.MidB("aあいう", 4, 3))
        ' EqualizeText treats a full-width space as a separator as well and spreads the padding
        ' evenly, so three letters over 7 characters get two spaces in each gap.
        Assert.Equal("A  B  C", Strings.EqualizeText("A B　C", 7))
        ' Revision parts compare as numbers, so 9 is less than 10 even though a plain string
        ' comparison would put it after.
        Assert.Equal(-1, Strings.CompareRevision("13.0.9", "13.0.10"))
        ' Parts missing at the end count as zero, so 13.0 equals 13.0.0.
        Assert.Equal(0, Strings.CompareRevision("13.0", "13.0.0"))
    End Sub

    <Fact>
    Public Sub CorporateNumberCheckDigit()
        ' The return code separates the cases: 0 for a valid number, 1 when only the leading check
        ' digit is changed so that it no longer matches, and 2 when a non-digit appears.
        Assert.Equal(0, MyNumber.IsCheckDigitCalcErr("8700110005901", True))
        Assert.Equal(1, MyNumber.IsCheckDigitCalcErr("1700110005901", True))
        Assert.Equal(2, MyNumber.IsCheckDigitCalcErr("87001100059A1", True))
    End Sub

    <Fact>
    Public Sub InstanceIsCreatedFromAssemblyFileAndSimpleClassName()
        ' Only the file name of the assembly is passed, and the class is named without its
        ' namespace, so CreateInstance has to resolve both itself.
        Dim file As String = Path.GetFileName(GetType(Strings).Assembly.Location)
        Assert.IsType(Of DateUtil)(InstanceUtil.CreateInstance(file, "DateUtil"))
        ' An assembly that cannot be found gives Nothing, not an exception.
        Assert.Null(InstanceUtil.CreateInstance("Missing.UI.dll", "frmMissing"))
        ' CreateInstance2, called with these flags, reports a missing class inside an existing
        ' assembly by throwing Pap05InvalidOperationException.
        Assert.Throws(Of Pap05InvalidOperationException)(
            Function() InstanceUtil.CreateInstance2(file, "NoSuchClass", InstanceUtil.PathType.Relative, True, True, Nothing))
    End Sub

End Class

''' <summary>
''' Reads and writes the real current-user registry, so every value a test writes is put back or
''' deleted afterwards.
''' </summary>
Public Class RegUtilTests

    <Fact>
    Public Sub TheCloudProgramReadsTheCloudBranchWithoutTheToolsFlag()
        ' CloudUtil.ForceCloud stands for the start as EPAPCLOUD.EXE, as in the other cloud tests
        CloudUtil.ForceCloud = True
        Try
            ' When CloudUtil.ForceCloud is set, the ExportPath setting resolves to the cloud
            ' folder under the directory in the EPAP_STATE environment variable.
            Assert.Equal(Path.Combine(Environment.GetEnvironmentVariable("EPAP_STATE"), "ePAPCloud"), RegUtil.GetSettingString("ExportPath", "SystemInfo"))
        Finally
            ' ForceCloud is shared static state, so it is reset even when the assertion fails;
            ' otherwise later tests would read the cloud branch.
            CloudUtil.ForceCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub SectionFormsNameOneKeyAndForceCloudUsesTheCloudBranch()
        ' A unique value name keeps separate runs apart and lets the cleanup delete only this
        ' test's values.
        Dim name As String = "LibTest" & Guid.NewGuid().ToString("N")
        Try
            ' The section is saved with a leading backslash and read back without one, so both
            ' forms name the same key.
            RegUtil.SaveSettingString(name, "on-prem", "\DataBase\Pap05DB")
            Assert.Equal("on-prem", RegUtil.GetSettingString(name, "DataBase\Pap05DB"))
            ' The same value name under a different section comes back as an empty string, which
            ' shows that each section is its own key.
            Assert.Equal("", RegUtil.GetSettingString(name, "DataBase\NMDB"))
            ' A section of Nothing writes to the root key, which the next line reads back through
            ' the section "\"; GetSettingInteger parses the stored text 42.
            RegUtil.SaveSettingString(name, "42", Nothing)
            Assert.Equal(42, RegUtil.GetSettingInteger(name, "\"))
            ' RegUtil.ForceCloud is separate from CloudUtil.ForceCloud; it switches both reading
            ' and writing to the cloud branch, where the value saved before is not visible.
            RegUtil.ForceCloud = True
            Assert.Equal("", RegUtil.GetSettingString(name, "DataBase\Pap05DB"))
            RegUtil.SaveSettingString(name, "cloud", "DataBase\Pap05DB")
            ' The raw registry is read here so the test confirms where the value actually landed,
            ' not just what RegUtil returns.
            Assert.Equal("cloud", Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\JalnorexSoftware\ePAPCloud\DataBase\Pap05DB", name, Nothing))
        Finally
            RegUtil.ForceCloud = False
            ' Cleans every key this test may have written (the root and the section on the local
            ' side, and the section on the cloud side), whichever step failed.
            For Each key As String In {"ePap", "ePap\DataBase\Pap05DB", "ePAPCloud\DataBase\Pap05DB"}
                Using k As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\JalnorexSoftware\" & key, True)
                    ' DeleteValue with False does not throw when the value is absent, so the
                    ' cleanup works even if the test stopped early.
                    If k IsNot Nothing Then k.DeleteValue(name, False)
                End Using
            Next
        End Try
    End Sub

End Class

Public Class CsvUtilityTests

    <Fact>
    Public Sub LoadCsvReadsTheHeaderAndQuotedFields()
        Dim csv As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".csv")
        ' The file is written in Shift_JIS. The second row quotes a field that holds a comma and
        ' doubled quotes, and the last row ends on an empty field with no final line break.
        File.WriteAllText(csv, "SizeKbn,Name,Width" & vbCrLf & "L,""btn,""""OK"""""",120" & vbCrLf & "M,顧問先,", Encoding.GetEncoding("Shift_JIS"))
        Try
            ' The header flag makes the first line supply the column names, which the next
            ' assertions use.
            Dim result = New Global.Framework.Library.CSV.CsvUtility().LoadCsv(csv, True, New Global.Framework.Library.CSV.CsvFormat())
            Assert.True(result.Result)
            Assert.Equal("Width", result.CsvData.Columns(2).ColumnName)
            ' The quoted field is unescaped to btn,"OK", and the empty last field comes back as an
            ' empty string.
            Assert.Equal({"btn,""OK""", "顧問先", ""}, {result.CsvData.Rows(0)(1), result.CsvData.Rows(1)(1), result.CsvData.Rows(1)(2)})
        Finally
            File.Delete(csv)
        End Try
        ' The file has already been deleted, so this shows that a missing file gives Result False
        ' instead of throwing.
        Assert.False(New Global.Framework.Library.CSV.CsvUtility().LoadCsv(csv, True, New Global.Framework.Library.CSV.CsvFormat()).Result)
    End Sub

End Class

''' <summary>CloudUtil against a local HttpListener, with the registry pointed at it for the test.</summary>
Public Class CloudUtilTests

    ''' <summary>
    ''' Binding to port 0 lets the system choose a free port; the probe is stopped so that
    ''' HttpListener can take that port.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>Runs test with CommonApiUrl and InstallPosition pointed at a listener whose handler answers each request.</summary>
    Private Shared Sub WithServer(ByVal handler As Action(Of HttpListenerContext), ByVal test As Action(Of String))
        Dim base As String = "http://127.0.0.1:" & FreePort() & "/"
        ' The two settings WithServer overwrites are saved first so the Finally block can restore
        ' them.
        Dim saved As String() = {RegUtil.GetSettingString("CommonApiUrl", "SystemInfo"), RegUtil.GetSettingString("InstallPosition", "InstallInfo")}
        ' A fresh temporary folder, ending in a separator, serves as the install position and is
        ' deleted afterwards.
        Dim install As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Using listener As New HttpListener()
            listener.Prefixes.Add(base)
            listener.Start()
            ' The thread is marked background, so a listener still blocked in GetContext cannot
            ' keep the test process alive.
            Dim serve As New Threading.Thread(
                Sub()
                    ' Stopping the listener makes GetContext throw one of the filtered exception
                    ' types; the filter ends the loop quietly and lets any other error escape.
                    Try
                        While listener.IsListening
                            Dim ctx As HttpListenerContext = listener.GetContext()
                            handler(ctx)
                            ' The loop closes each response after the handler runs, which sends
                            ' it, so handlers only set the status, headers and body.
                            ctx.Response.Close()
                        End While
                    Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                    End Try
                End Sub) With {.IsBackground = True}
            serve.Start()
            Try
                ' The registry gets base & "api/" with a trailing slash, while the test receives
                ' the same address without it.
                RegUtil.SaveSettingString("CommonApiUrl", base & "api/", "SystemInfo")
                RegUtil.SaveSettingString("InstallPosition", install, "InstallInfo")
                test(base & "api")
            Finally
                RegUtil.SaveSettingString("CommonApiUrl", saved(0), "SystemInfo")
                RegUtil.SaveSettingString("InstallPosition", saved(1), "InstallInfo")
                ' Stop is called after the registry is restored; it also unblocks the serving
                ' thread.
                listener.Stop()
                If Directory.Exists(install) Then Directory.Delete(install, True)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes the JSON as UTF-8; the serving loop closes the response afterwards.
    ''' </summary>
    Private Shared Sub Reply(ByVal ctx As HttpListenerContext, ByVal json As String)
        Dim data As Byte() = Encoding.UTF8.GetBytes(json)
        ctx.Response.ContentType = "application/json"
        ctx.Response.OutputStream.Write(data, 0, data.Length)
    End Sub

    <Fact>
    Public Sub LoginAndMaintenanceAreJsonPostsToTheConfiguredApi()
        ' Filled on the server thread and checked only after WithServer returns and the listener
        ' has stopped.
        Dim seen As New List(Of String)
        WithServer(
            Sub(ctx)
                Dim body As String = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                seen.Add(ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath & " " & body)
                ' Only the login path gets the login reply; every other path gets the maintenance
                ' reply.
                If ctx.Request.Url.AbsolutePath = "/api/Login/Login" Then
                    Reply(ctx, "{""ReturnCode"":""00"",""AuthKey"":""k1"",""GroupID"":""g2"",""Groups"":[{""GroupID"":""g2"",""GroupName"":""本社""}]}")
                Else
                    Reply(ctx, "{""ReturnCode"":""00"",""Status"":2,""RemainingTime"":5}")
                End If
            End Sub,
            Sub(api)
                Dim login As LoginModel = New CloudUtil().Login("u1", "pw")
                Assert.Equal({"00", "k1", "本社"}, {login.ReturnCode, login.AuthKey, login.Groups(0).GroupName})
                Dim maintenance As MaintenanceModel = New CloudUtil().GetMaintenanceInfo()
                ' The JSON Status of 2 maps to RealTimeMaintenance.
                Assert.Equal(MaintenanceModel.MaintenanceStatus.RealTimeMaintenance, maintenance.Status)
            End Sub)
        ' Login sends the credentials as a JSON object with UserID and Password in a POST body.
        Assert.Equal("POST /api/Login/Login {""UserID"":""u1"",""Password"":""pw""}", seen(0))
        ' Only the prefix is checked, because the maintenance request body is not fixed by this
        ' test.
        Assert.StartsWith("POST /api/Maintenance/GetMaintenanceInfo", seen(1))
    End Sub

    <Fact>
    Public Sub ServerFilesAreFoundByHeadAndDownloadedWithTheirTimeStamp()
        Dim stamp As Date = #3/4/2024 10:20:30 AM#
        WithServer(
            Sub(ctx)
                ' Every path except the one file gets a 404, which CloudFileExists has to report
                ' as False.
                If ctx.Request.Url.AbsolutePath <> "/api/Files/Crf/Fwk/frmA.csv" Then
                    ctx.Response.StatusCode = 404
                    Return
                End If
                ' Last-Modified is sent in RFC 1123 UTC form, on HEAD requests as well as GET.
                ctx.Response.Headers.Add("Last-Modified", stamp.ToUniversalTime().ToString("R"))
                ' Only GET gets a body, so the existence check works from the headers alone.
                If ctx.Request.HttpMethod = "GET" Then Reply(ctx, "L,btn")
            End Sub,
            Sub(api)
                Dim cloud As New CloudUtil()
                Assert.False(cloud.CloudFileExists(CloudUtil.FilesUrl & "Crf/Fwk/none.csv"))
                ' The server matches only the forward-slash path, so a path with backslashes
                ' passing here shows that CloudFileExists converts them.
                Assert.True(cloud.CloudFileExists(CloudUtil.FilesUrl & "Crf\Fwk\frmA.csv"))
                Dim local As String = cloud.FileDownload(CloudUtil.FilesUrl & "Crf/Fwk/frmA.csv")
                Assert.Equal("L,btn", File.ReadAllText(local))
                ' FileDownload sets the file's write time from Last-Modified; it reads back in
                ' local time equal to the stamp, which has whole seconds and so survives the
                ' header's precision.
                Assert.Equal(stamp, File.GetLastWriteTime(local))
            End Sub)
    End Sub

End Class
