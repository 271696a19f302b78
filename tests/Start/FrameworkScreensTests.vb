Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinStatusBar
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

''' <summary>
''' The framework's screens that the top menu reaches beyond its own buttons: the side menu the start opens beside it,
''' the news screen of the status bar's urgent notice and of the login notice (cloud), and the Remote Assistance starter of the invitation list.
''' Part of StartTests, whose start and drive helpers they use.
''' </summary>
Partial Public Class StartTests

    <Fact>
    Public Sub TheSideMenuOpensBesideTheTopMenuWhereTheControllerPlacesIt()
        LocalSettings.Instance.FormPositions = Nothing
        Dim menu = TopMenu("u1")
        Try
            SideMenuController.OpenSideMenu(menu.UserContext, False)
            Application.DoEvents()
            Dim side = Application.OpenForms("frmCmmSideMenu")
            Dim area = Screen.FromControl(menu).WorkingArea
            ' beside the menu, or at the screen's right edge when the two do not fit side by side
            Assert.Equal(New Point(Math.Min(menu.Right, area.Right - side.Width), menu.Top), side.Location)
        Finally
            SideMenuController.CloseSideMenu()
            menu.Dispose()
        End Try
    End Sub

    ''' <summary>Puts the watcher in the cloud with one urgent notice and one download notice.</summary>
    Private Shared Function CloudNotices() As JuyoInfoWatcher
        CloudUtil.ForceCloud = True
        Dim watcher = JuyoInfoWatcher.Instance
        watcher.IsCloud = True
        watcher.JuyoInfo = New InfoResultModel
        watcher.JuyoInfo.JuyoInfoList.Add(New JuyoInfoItem With {.PublicDateFrom = Today, .ShogaiKbn = True})
        Dim news As New DataTable
        news.Columns.Add("PublicDate")
        news.Columns.Add("Contents")
        news.Rows.Add("2024/11/15", "新しいお知らせ情報があります。" & vbCrLf & "『年末調整の手引き』")
        watcher.DwldNewsInfo = New NewsInfoResultData With {.NewInfo = True, .DwldInfo = news}
        Return watcher
    End Function

    ''' <summary>Checks the news screen is open listing the CloudNotices, and closes it.</summary>
    Private Shared Sub AssertTheNewsScreenListsTheCloudNotices()
        Dim info = Application.OpenForms("frmCmmInfo")
        Assert.NotNull(info)
        Assert.Equal({Today.ToString("yyyy/MM/dd") & " システム障害のお知らせ", "2024/11/15 新しいお知らせ情報があります。 『年末調整の手引き』"},
                     Find(Of ListView)(info, "lvwInfo").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text))
        info.Close()
    End Sub

    <Fact>
    Public Sub InTheCloudTheUrgentNoticesSeeTheNewsOpensTheNewsScreenListingTheWatchersNotices()
        Dim watcher = CloudNotices()
        Dim menu = TopMenu("u1")
        Try
            Dim all As Func(Of Control, IEnumerable(Of Control)) = Nothing
            all = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(all(x)))
            Dim bar = all(menu).OfType(Of UltraStatusBar)().Single()
            Dim button = CType(GetType(UltraStatusPanel).GetField("Bounds", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(bar.Panels(4)), Rectangle)
            Assert.Equal("緊急のお知らせ", bar.Panels(4).Text)
            Dim messages = Drive(Sub() Controls.UiDriver.Click(bar, New Point(button.X + button.Width \ 2, button.Height \ 2)),
                                 [On](Of frmFwkUpdateInfo)(Sub(f) Find(Of Button)(f, "btnNews").PerformClick()))
            Assert.Empty(messages)
            AssertTheNewsScreenListsTheCloudNotices()
        Finally
            menu.Dispose()
            watcher.Dispose()
            CloudUtil.ForceCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub TheCloudLoginNoticeShownWithoutADialogSeeTheNewsOpensTheNewsScreenAndCloses()
        Dim watcher = CloudNotices()
        Dim menu = TopMenu("u1")
        ' shown as Pap05Main's backGWk_timer_Tick shows it after a cloud login
        Dim notice As New frmFwkUpdateInfo With {.JuyoInfo = watcher.JuyoInfo, .DwldInfo = watcher.DwldNewsInfo.DwldInfo, .UserID = "u1", .TopMost = True}
        Try
            notice.Show()
            Assert.Empty(Drive(Sub() Find(Of Button)(notice, "btnNews").PerformClick()))
            Assert.True(notice.IsDisposed)
            AssertTheNewsScreenListsTheCloudNotices()
        Finally
            notice.Dispose()
            menu.Dispose()
            watcher.Dispose()
            CloudUtil.ForceCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub TheInvitationListsOkHandsTheInvitationFileToTheRemoteAssistanceStarter()
        ' an invitation another user's machine left in the program folder, as the start scripts set it up
        Dim folder = Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "RemoteCtrl")
        Directory.CreateDirectory(folder)
        Dim invitation = Path.Combine(folder, "w" & Path.GetRandomFileName().Substring(0, 8) & ".XML")
        File.WriteAllText(invitation, "<NewDataSet><InvitationTable><userID>w1</userID><userName>w1 san</userName><windowsAccount>w1-pc</windowsAccount><timelimit>" &
                          Now.AddHours(1).ToString("yyyy-MM-ddTHH:mm:ss") & "</timelimit><incidentFile>" & invitation & ".msrcincident</incidentFile></InvitationTable></NewDataSet>")
        ' handed on as one argument, just as the list found it in its folder
        Dim listed = Directory.GetFiles(Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "RemoteCtrl\"), Path.GetFileName(invitation)).Single()
        Dim log = Path.Combine(If(Environment.GetEnvironmentVariable("EPAP_STATE"), "/tmp/jalnorex-epap"), "startInvitation.log")
        Dim menu = TopMenu("u1")
        Try
            Assert.Empty(Press(menu, "btnInvitationList", [On](Of frmFwkInvitationList)(Sub(f) Find(Of Button)(f, "btnOK").PerformClick())))
            Dim watch = Stopwatch.StartNew()
            While Not (File.Exists(log) AndAlso File.ReadAllText(log).Contains("OpenFile " & listed & vbLf)) AndAlso watch.Elapsed.TotalSeconds < 10
                Threading.Thread.Sleep(100)
            End While
            Assert.Contains("startInvitation OpenFile " & listed & vbLf, If(File.Exists(log), File.ReadAllText(log), ""))
        Finally
            menu.Dispose()
            File.Delete(invitation)
        End Try
    End Sub

End Class
