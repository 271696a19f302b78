Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Library
Imports Xunit

''' <summary>
''' The controllers of part 004 on the seed of the SQL Server stand-in: screens by class info, permissions and
''' licences, login polling, locks, item help and the remembered guide and form positions.
''' </summary>
Public Class ControllerTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test: open forms are
    ''' disposed and the FormController and GuideController singletons are replaced with fresh
    ''' instances.
    ''' </summary>
    Public Sub New()
        StartLikeTheProgram()
    End Sub

    <Fact>
    Public Sub ClassInfoScreensOpenAsATreeAndAClosedChildGivesBackItsParent()
        FormController.Instance.UserContext = OfficeUser()
        ' An unknown form ID is expected to throw, while a known one returns True and becomes the
        ' root node of the screen tree.
        Assert.Throws(Of Pap05InvalidOperationException)(Function() FormController.Instance.Open("frmNoSuchScreen", Nothing, CType(Nothing, DataHolder)))
        Assert.True(FormController.Instance.Open("frmFwkMessageBoardEdit", Nothing, CType(Nothing, DataHolder)))
        ' The root is captured before the Try, so the Finally can close it even when an assertion
        ' fails midway.
        Dim root As FormBase = FormController.Instance.RootNode.Form
        Try
            Assert.Equal("frmFwkMessageBoardEdit", root.FormID)
            ' Passing root as the parent places the new screen under it, and the data holder's
            ' MsgText is expected to appear in the child's txtText control.
            FormController.Instance.Open("frmFwkMsgOutput", root, New MessageBoxDataHolder With {.MsgText = "本日は17時で閉所します。"})
            ' Open returns only a Boolean, so the child form is taken from the first child node of
            ' the tree.
            Dim child As FormBase = CType(FormController.Instance.RootNode.Children(0), FormController.FormNode).Form
            ' The root counts as depth 1, so its direct child is at depth 2.
            Assert.Equal(2, FormController.Instance.GetDepth(child))
            Assert.Equal("本日は17時で閉所します。", child.Controls.Find("txtText", True).Single().Text)
            ' While a child is open its parent is hidden; closing the child removes its node and
            ' shows the parent again.
            Assert.False(root.Visible)
            child.Close()
            Assert.Empty(FormController.Instance.RootNode.Children)
            Assert.True(root.Visible)
            ' A second child is opened so that AllLogOff has a tree with more than one level to
            ' close; the root being closed afterwards shows that it reached the top.
            FormController.Instance.Open("frmFwkMsgOutput", root, New MessageBoxDataHolder With {.MsgText = ""})
            FormController.Instance.AllLogOff()
            Assert.True(root.IsClosed)
        Finally
            If Not root.IsClosed Then root.Close()
            FormController.Instance.IsLogOff = False
        End Try
        ' Once the root has closed, the controller is expected to hold no tree at all.
        Assert.Null(FormController.Instance.RootNode)
    End Sub

    <Fact>
    Public Sub PermissionFollowsTheLicenceAndTheOptionLicenceItsExpiry()
        ' FuncID is empty, and the remote, cloud and client-user options are all switched on for
        ' the permission check.
        Dim info As New AccessControllerInfoData With {.SubSystemID = "Nen", .UserID = "u1", .FuncID = "", .IsRemoteEnabled = True, .IsCloudEnabled = True, .UseKomonsakiUser = True}
        WithRegistry({New String() {"SystemInfo", "LocalType", "0"}},
            Sub()
                ' With LocalType "0" in the registry, the full permission check is expected to
                ' fail, while subsystem permission still depends on the user ID: granted to u1 and
                ' refused to k1.
                Assert.False(AccessController.Instance.HasPermission(OfficeUser(), info).Valid)
                Assert.True(AccessController.Instance.HasSubSystemPermission(OfficeUser(), "u1", "Nen"))
                Assert.False(AccessController.Instance.HasSubSystemPermission(OfficeUser(), "k1", "Nen"))
            End Sub)
        ' Without a licence row for the subsystem and option, the state is None.
        Assert.Equal(FwkConst.OptionLicenceKbn.None, AccessController.Instance.HasOptionLicence(OfficeUser(), "Zai", "Ver27").LicenceState)
        RunSql("Pap05DB", "INSERT INTO M_CmmOptionLicenceInfo (JimushoID, SubSystemID, OptionLicenceID, ToKigen) VALUES ('Jalnorex00', 'Zai', 'Ver27', '2000-01-01')")
        Try
            ' An expiry date in the past gives the expired state rather than None.
            Assert.Equal(FwkConst.OptionLicenceKbn.Tokigiregire, AccessController.Instance.HasOptionLicence(OfficeUser(), "Zai", "Ver27").LicenceState)
            ' Moving the expiry far into the future turns the same row into a registered licence.
            RunSql("Pap05DB", "UPDATE M_CmmOptionLicenceInfo SET ToKigen = '2999-12-31' WHERE SubSystemID = 'Zai' AND OptionLicenceID = 'Ver27'")
            Assert.Equal(FwkConst.OptionLicenceKbn.Registered, AccessController.Instance.HasOptionLicence(OfficeUser(), "Zai", "Ver27").LicenceState)
        Finally
            ' The row is deleted in the Finally, so a failed assertion still leaves no licence for
            ' other tests.
            RunSql("Pap05DB", "DELETE FROM M_CmmOptionLicenceInfo WHERE SubSystemID = 'Zai' AND OptionLicenceID = 'Ver27'")
        End Try
    End Sub

    <Fact>
    Public Sub PollingKeepsTheLoginRowAliveAndDisposeDeletesIt()
        Dim uc = OfficeUser()
        ' The test expects a Code of 1 from this login, which creates the T_FwkLoginUser row for
        ' the terminal GUID.
        Assert.Equal(1, New Jalnorex.Pap05.Framework.BusinessLogic.FwkLoginLogic().Login(uc, "poll-guid", "pc1", 30, FwkConst.LocalType.vLocalClient, 0).Code)
        ' PollingTime is forced into the past, so a recent value afterwards can only have been
        ' written by the polling.
        RunSql("Pap05DB", "UPDATE T_FwkLoginUser SET PollingTime = '2000-01-01' WHERE TerminalGuid = 'poll-guid'")
        With LoginController.Instance
            .UserContext = uc
            .TerminalGuid = "poll-guid"
            .PollingTime = 1
            .PollingTimeout = 180
            .PollingStart()
            ' With an interval of 1 and a 2.5-second wait, the test expects at least one poll to
            ' have run.
            Threading.Thread.Sleep(2500)
            Try
                ' The row counts as refreshed when its PollingTime is less than 5 seconds old.
                Assert.True(CDate(RunSql("Pap05DB", "SELECT PollingTime FROM T_FwkLoginUser WHERE TerminalGuid = 'poll-guid'")) > Date.Now.AddSeconds(-5))
            Finally
                ' Dispose runs in the Finally, so the polling stops even when the assertion fails.
                .Dispose()
            End Try
        End With
        ' ExecuteScalar returns Nothing when no row matches, so this checks that Dispose removed
        ' the login row.
        Assert.Null(RunSql("Pap05DB", "SELECT PollingTime FROM T_FwkLoginUser WHERE TerminalGuid = 'poll-guid'"))
    End Sub

    <Fact>
    Public Sub ALockHeldByOneUserIsRefusedToAnotherUntilReleased()
        ' A single controller serves both users, so the lock is shared state keyed by the "Input"
        ' name, not by the controller instance.
        Dim controller As New ExclusionController
        Dim first = controller.SubSystemExclusionRegister(OfficeUser("u1"), "Input")
        Try
            Assert.True(first.CheckResult)
            ' A second user is refused while the first user holds the lock.
            Assert.False(controller.SubSystemExclusionRegister(OfficeUser("k1"), "Input").CheckResult)
        Finally
            ' Only the holder releases the lock, using the parameter it got back; this runs in the
            ' Finally, so a failure never leaves it held.
            Assert.True(controller.SubSystemExclusionRelease(OfficeUser("u1"), first.ExclusionParameter))
        End Try
        Dim second = controller.SubSystemExclusionRegister(OfficeUser("k1"), "Input")
        ' After the release, the same request from k1 succeeds.
        Assert.True(second.CheckResult)
        ' The second lock is released as well, so no lock is left for later tests.
        controller.SubSystemExclusionRelease(OfficeUser("k1"), second.ExclusionParameter)
    End Sub

    <Fact>
    Public Sub ItemHelpModeMarksTheHelpControlsUntilAnItemIsChosen()
        FormController.Instance.UserContext = OfficeUser()
        FormController.Instance.Open("frmFwkMessageBoardEdit", Nothing, CType(Nothing, DataHolder))
        Dim form As FormBase = FormController.Instance.RootNode.Form
        Try
            ' The label is added after the form opened, to show that help mode also marks controls
            ' added at run time.
            Dim label As New JalnorexLabel With {.Name = "lblName"}
            form.Controls.Add(label)
            HelpController.Instance.SetItemHelpMode(form)
            Assert.True(HelpController.Instance.IsItemHelp)
            ' In help mode the help cursor marks a control as one that can be chosen.
            Assert.Equal(Cursors.Help, label.Cursor)
            ' The registry section is empty, so the value sits directly under the root key; with
            ' it, choosing an item writes the form ID and control name into the caption and keeps
            ' help mode on.
            WithRegistry({New String() {"", "HelpDemo", "Y"}}, Sub() HelpController.Instance.ShowItemHelp(label))
            Assert.Equal("[frmFwkMessageBoardEdit] lblName", form.Text)
            Assert.True(HelpController.Instance.IsItemHelp)
            ' Without that value, choosing an item ends help mode and puts the cursor back.
            HelpController.Instance.ShowItemHelp(label)
            Assert.False(HelpController.Instance.IsItemHelp)
            Assert.NotEqual(Cursors.Help, label.Cursor)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AScreenWithoutAHelpRowLooksForNoHelpFile()
        FormController.Instance.UserContext = OfficeUser()
        FormController.Instance.Open("frmFwkMessageBoardEdit", Nothing, CType(Nothing, DataHolder))
        Dim form As FormBase = FormController.Instance.RootNode.Form
        ' in the cloud a help file is looked up on the server before it is shown; the web stand-in holds none
        CloudUtil.ForceCloud = True
        Try
            ' With a help row for the form, the file it names is looked up and not found, so an
            ' exception carrying the expected message is expected.
            RunSql("Pap05DB", "INSERT INTO M_FwkHelpInfo (HelpID, ControlID, HelpNamespace) VALUES ('frmFwkMessageBoardEdit', '', 'MessageBoard.chm')")
            Try
                Assert.Equal("ヘルプファイルが見つかりませんでした。", Assert.Throws(Of Pap05InvalidOperationException)(Sub() HelpController.Instance.ShowFormHelp(form)).Message)
            Finally
                ' The row is removed before the second call, so the same form then has no help
                ' row.
                RunSql("Pap05DB", "DELETE FROM M_FwkHelpInfo WHERE HelpID = 'frmFwkMessageBoardEdit'")
            End Try
            ' With no help row, the call is expected to return without throwing, because no file
            ' is looked for.
            HelpController.Instance.ShowFormHelp(form)
        Finally
            CloudUtil.ForceCloud = False
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GuideAndFormPositionsAreRememberedPerScreenAndControl()
        ' Load runs first, so the entries set below start from the stored state.
        GuideController.Instance.Load()
        GuideController.Instance.SetGuideInfo(New GuideInfoData With {.FormID = "frmA", .HelpID = "frmA", .Control = "txtCode", .Left = 10, .Top = 20, .Width = 300, .Height = 200,
                                                                     .ColumnName = {"Code", "Name"}, .ColumnWidth = {80, 200}})
        GuideController.Instance.SetGuideInfo(New GuideInfoData With {.FormID = "frmA", .HelpID = "frmA", .Control = "txtNote", .Left = 1, .Top = 2, .Width = 3, .Height = 4,
                                                                     .ColumnName = {}, .ColumnWidth = {}})
        Dim guide = GuideController.Instance.GetGuideInfo("frmA", "frmA", "txtCode")
        Assert.Equal({10, 20, 300, 200}, {guide.Left, guide.Top, guide.Width, guide.Height})
        Assert.Equal({"Code", "Name"}, guide.ColumnName)
        Assert.Equal({80, 200}, guide.ColumnWidth)
        ' An entry saved with empty column arrays gives back an empty array, not Nothing.
        Assert.Empty(GuideController.Instance.GetGuideInfo("frmA", "frmA", "txtNote").ColumnName)
        ' A control that was never saved gives Nothing.
        Assert.Null(GuideController.Instance.GetGuideInfo("frmA", "frmA", "txtOther"))

        LocalSettings.Instance.SetFormPosition("frmA", New Rectangle(5, 6, 700, 500), FormWindowState.Normal)
        ' A second position for the same form replaces the first, window state included.
        LocalSettings.Instance.SetFormPosition("frmA", New Rectangle(7, 8, 640, 480), FormWindowState.Maximized)
        Dim position = LocalSettings.Instance.GetFormPosition("frmA")
        Assert.Equal(New Rectangle(7, 8, 640, 480), position.Rectangle)
        Assert.Equal(FormWindowState.Maximized, position.WindowState)
        ' A form that was never saved gives Nothing.
        Assert.Null(LocalSettings.Instance.GetFormPosition("frmB"))
    End Sub

End Class
