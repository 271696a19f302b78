Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Xunit

''' <summary>
''' The cloud Web API of the web stand-in (scripts/env.d/30-web.sh) through Library's CloudUtil, with CommonApiUrl and
''' InstallPosition pointed at it for the test and put back after.
''' </summary>
Public Class CloudApiTests
    ''' <summary>
    ''' Stored without a trailing slash. WithApi appends one for the registry, and the notices test
    ''' appends its path itself.
    ''' </summary>
    Private Const Api As String = "http://127.0.0.1:18080/api"

    Private Shared Sub WithApi(test As Action)
        ' Both settings are saved first, so the Finally block can restore them whatever the test
        ' does.
        Dim saved = {RegUtil.GetSettingString("CommonApiUrl", "SystemInfo"), RegUtil.GetSettingString("InstallPosition", "InstallInfo")}
        ' A fresh random path ending in a separator. It is not created here; the Finally block
        ' deletes it only if something created it.
        Dim install = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName()) & IO.Path.DirectorySeparatorChar
        Try
            RegUtil.SaveSettingString("CommonApiUrl", Api & "/", "SystemInfo")
            RegUtil.SaveSettingString("InstallPosition", install, "InstallInfo")
            test()
        Finally
            RegUtil.SaveSettingString("CommonApiUrl", saved(0), "SystemInfo")
            RegUtil.SaveSettingString("InstallPosition", saved(1), "InstallInfo")
            If IO.Directory.Exists(install) Then IO.Directory.Delete(install, True)
        End Try
    End Sub

    <Fact>
    Public Sub CloudLoginGivesTheGroupsAndTheGroupDatabaseOnThisMachine()
        WithApi(
            Sub()
                ' A return code of "00" marks success. cloud02 lands in G0002 by default and may
                ' choose from both groups.
                Dim login = New CloudUtil().Login("cloud02", "cloud-pass2")
                Assert.Equal({"00", "G0002"}, {login.ReturnCode, login.GroupID})
                Assert.Equal({"G0001", "G0002"}, login.Groups.Select(Function(g) g.GroupID).ToArray())
                ' The auth key from Login selects the group. The reply carries that group's users
                ' and the database settings.
                Dim db = New CloudUtil().LoginGroup(login.AuthKey, "G0002")
                Assert.Equal("00", db.ReturnCode)
                Assert.Equal({"cloud02"}, db.Users.Select(Function(u) u.UserID).ToArray())
                Dim password = Jalnorex.Pap05.Framework.Library.Strings.DecryptString(db.DbPassword, "<DECRYPTION_KEY>")
                ' Opening the connection proves that the returned server, database, user and
                ' decrypted password work on this machine. Using closes it again.
                Using connection As New SqlConnection("Server=" & db.DbServer & ";Database=" & db.Pap05dbName & ";User ID=" & db.DbUserID & ";Password=" & password)
                    connection.Open()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub LoginRefusesAWrongPasswordAForeignGroupAndAKeyAfterLogout()
        WithApi(
            Sub()
                Dim cloud As New CloudUtil()
                Dim refused = cloud.Login("cloud01", "wrong")
                Assert.NotEqual("00", refused.ReturnCode)
                Assert.NotEqual("", refused.ReturnMessage)
                Dim login = cloud.Login("cloud01", "cloud-pass1")
                ' cloud01 holds a valid key but is refused entry to the group it does not belong
                ' to.
                Assert.NotEqual("00", cloud.LoginGroup(login.AuthKey, "G0002").ReturnCode)
                ' The first Logout succeeds. The same key is then refused, and a second Logout
                ' reports False.
                Assert.True(cloud.Logout("cloud01"))
                Assert.NotEqual("00", cloud.LoginGroup(login.AuthKey, "G0001").ReturnCode)
                Assert.False(cloud.Logout("cloud01"))
            End Sub)
    End Sub

    <Fact>
    Public Sub MaintenanceStatusFollowsTheScheduleTheRunSets()
        Dim schedule = IO.Path.Combine(Environment.GetEnvironmentVariable("WEB_STATE"), "maintenance")
        Dim window = Sub(fromNow As Integer, length As Integer) IO.File.WriteAllText(schedule,
            Date.Now.AddMinutes(fromNow).ToString("s") & " " & Date.Now.AddMinutes(fromNow + length).ToString("s"))
        WithApi(
            Sub()
                Try
                    ' Expects no schedule file at the start, so the status is None.
                    Assert.Equal(MaintenanceModel.MaintenanceStatus.None, New CloudUtil().GetMaintenanceInfo().Status)
                    window(30, 60)
                    Dim announced = New CloudUtil().GetMaintenanceInfo()
                    Assert.Equal(MaintenanceModel.MaintenanceStatus.ForecastMaintenance, announced.Status)
                    ' In a forecast, RemainingTime counts minutes until the start: 30 here.
                    Assert.Equal(30, announced.RemainingTime)
                    window(-10, 30)
                    Dim running = New CloudUtil().GetMaintenanceInfo()
                    Assert.Equal(MaintenanceModel.MaintenanceStatus.Starting, running.Status)
                    ' While maintenance runs, RemainingTime counts minutes until the end. A window
                    ' that began 10 minutes ago and lasts 30 leaves 30 − 10 = 20.
                    Assert.Equal(20, running.RemainingTime)
                Finally
                    IO.File.Delete(schedule)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportantNoticesFollowTheSystemKindAndTheSubsystemsHeld()
        Dim url = Api & "/Notices/GetImportantNotices"
        ' Needs no WithApi because the URL is passed explicitly. With system kind "1" and no
        ' subsystems, exactly one notice is returned.
        Dim model As New JuyoInfoModel With {.ePAPSystemKbn = "1"}
        Dim notices = New CloudUtil().GetJuyoInfoList(model, url)
        Assert.Equal({#6/1/2024 9:00:00 AM#}, notices.JuyoInfoList.Select(Function(n) n.PublicDateFrom).ToArray())
        Assert.True(notices.JuyoInfoList(0).ShogaiKbn)
        model.FwkSystemControlList.Add(New FwkSystemControl With {.SubSystemID = "Zai"})
        ' Holding subsystem "Zai" adds a second notice to the list.
        Assert.Equal(2, New CloudUtil().GetJuyoInfoList(model, url).JuyoInfoList.Count)
    End Sub

    <Fact>
    Public Sub CorporateNumberSearchListsMatchesOrAnswersNone()
        WithApi(
            Sub()
                Dim found = New CloudUtil().GetCorpList("サンプル", "", "東京都")
                ' Name, blank second criterion and prefecture give "00" with an AllCount of 2.
                ' AllCount is compared as text alongside the code.
                Assert.Equal({"00", "2"}, {found.ReturnCode, CStr(found.AllCount)})
                Assert.Equal({"1010001000001", "1010001000002"}, found.CorporateNumbers.Select(Function(c) c.CorporateNumber).ToArray())
                ' No match is answered with code "20", not with an empty success.
                Assert.Equal("20", New CloudUtil().GetCorpList("該当なし", "", "").ReturnCode)
            End Sub)
    End Sub

    <Fact>
    Public Sub ServerFileIsFoundAndDownloaded()
        WithApi(
            Sub()
                Dim cloud As New CloudUtil()
                Dim csv = CloudUtil.FilesUrl & "Crf/Fwk/frmFwkMaintenance.csv"
                ' CloudFileExists answers False for a missing file and True for an existing one.
                Assert.False(cloud.CloudFileExists(CloudUtil.FilesUrl & "Crf/Fwk/none.csv"))
                Assert.True(cloud.CloudFileExists(csv))
                ' FileDownload returns a local path. The file's text must begin with the expected
                ' CSV header.
                Assert.StartsWith("SizeKbn,Name", IO.File.ReadAllText(cloud.FileDownload(csv)))
            End Sub)
    End Sub
End Class
