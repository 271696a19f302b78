Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Xunit

' Jobs of part 002, through the gateways where the UI calls them, on the seed of 006_JalnorexPap05FrameworkDataAccess/sql.
' The registry is the test run's own (scripts/test.sh gives it a private HOME), so each test seeds what it reads.
Public MustInherit Class LogicTestBase
    Inherits DataAccessTestBase

    ''' <summary>
    ''' Changes the given context in place and returns the same object, so any later use of that
    ''' object sees the new NaibuID.
    ''' </summary>
    Protected Shared Function Clients(ByVal uc As UserContextData, ByVal naibuID As Integer) As UserContextData
        uc.Komonsaki.NaibuID = naibuID
        Return uc
    End Function

    ''' <summary>
    ''' The local type is stored as the integer text of the enum value, which the logic reads back
    ''' from the registry.
    ''' </summary>
    Protected Shared Sub SetLocalType(ByVal value As FwkConst.LocalType)
        RegUtil.SaveSettingString("LocalType", CInt(value).ToString(), "SystemInfo")
    End Sub

    ''' <summary>The log file the program names at its start (Pap05Main); Assert and the logic's Catch blocks write to it.</summary>
    Protected Shared Sub UseLogFile()
        ' The log goes in the temp folder, so the tests do not write next to the program.
        Logger.Instance.LogFileName = IO.Path.Combine(IO.Path.GetTempPath(), "jalnorex-logic-tests-{0:yyyyMMdd}.log")
    End Sub

End Class

Public Class SessionAndPermissionTests
    Inherits LogicTestBase

    <Fact>
    Public Sub AStaleSessionIsPurgedAPolledOneHoldsAndLogoutFreesTheUser()
        ' The logic is called directly for Login, and the gateway for polling and logout; both use
        ' the same database rows.
        Dim logic As New FwkLoginLogic, gw As New FwkLoginLogicGW, uc As UserContextData = Context()
        Try
            Assert.Equal(1, logic.Login(uc, "g1", "pc1", 30, FwkConst.LocalType.vLocalClient, 0).Code)
            ' Moves g1's polling time back one hour, so the next login treats that session as
            ' stale.
            RunSql("Pap05DB", "UPDATE T_FwkLoginUser SET PollingTime = @p0 WHERE TerminalGuid = @p1", Now.AddHours(-1), "g1")
            ' g2 is accepted, which shows the stale g1 session was purged and did not block it.
            Assert.Equal(1, logic.Login(uc, "g2", "pc2", 30, FwkConst.LocalType.vLocalClient, 0).Code)
            RunSql("Pap05DB", "UPDATE T_FwkLoginUser SET PollingTime = @p0 WHERE TerminalGuid = @p1", Now.AddHours(-1), "g2")
            ' PollingUser refreshes g2's polling time, so the session counts as live again despite
            ' being moved back.
            gw.PollingUser(uc, "g2")
            ' While g2 is live, a new terminal gets code 0 (refused).
            Assert.Equal(0, logic.Login(uc, "g3", "pc3", 30, FwkConst.LocalType.vLocalClient, 0).Code)
            gw.DeleteLoginUser(uc, "g2")
            ' After g2 logs out, the same login by g3 is accepted.
            Assert.Equal(1, logic.Login(uc, "g3", "pc3", 30, FwkConst.LocalType.vLocalClient, 0).Code)
        Finally
            ' Deletes all three terminals, because the test may have stopped after creating any of
            ' them.
            For Each g As String In {"g1", "g2", "g3"}
                gw.DeleteLoginUser(uc, g)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub TheGatewayChecksFunctionsWithTheRegistrysLocalType()
        Dim gw As New FwkAccessControllerLogicGW
        Dim info = Function(user As String, func As String) New AccessControllerInfoData With {
            .SubSystemID = "Fwk", .UserID = user, .FuncID = func, .IsRemoteEnabled = True, .IsCloudEnabled = True, .UseKomonsakiUser = True}
        Try
            ' With the Mobile local type, HasPermission refuses a function and gives a reason
            ' text, although the same request passes below under vLocalClient.
            SetLocalType(FwkConst.LocalType.Mobile)
            Assert.Equal("モバイルでは使用できない機能です。", gw.HasPermission(Context(), info("u1", "MyNumber")).InvalidReason)
            SetLocalType(FwkConst.LocalType.vLocalClient)
            Assert.True(gw.HasPermission(Context(), info("u1", "MyNumber")).Valid)
            ' the batch is judged for the context's user, in one snapshot
            Dim batch As New AccessControllerInfoCollection From {info("k1", "DelF"), info("k1", "KhkF"), info("k1", "NoSuchFunc")}
            Dim checkedBatch As AccessControllerInfoCollection = gw.HasAllPermission(Context("k1"), batch)
            ' The results come back in input order, one reason per entry; the unknown function
            ' gets an empty reason.
            Assert.Equal({"管理者専用機能のため、ご利用できません。", "この機能を利用する権限がありません。", ""},
                         Enumerable.Range(0, 3).Select(Function(i) checkedBatch.GetAccessControllerInfoData(i).InvalidReason))
        Finally
            ' The registry is shared by all tests, so the local type is put back.
            SetLocalType(FwkConst.LocalType.vLocalClient)
        End Try
    End Sub

    <Fact>
    Public Sub AClientUserReachesOnlyTheYearsOfItsOwnClients()
        Dim gw As New FwkAccessControllerLogicGW
        ' k1 passes for NaibuID 2 and fails for 4, while u1 passes for 4, so the limit depends on
        ' the user and not on the year.
        Assert.True(gw.HasKomonsakiPermission(Context(), "k1", 2))
        Assert.False(gw.HasKomonsakiPermission(Context(), "k1", 4))
        Assert.True(gw.HasKomonsakiPermission(Context(), "u1", 4))
    End Sub

End Class

Public Class LicenceTests
    Inherits LogicTestBase

    <Fact>
    Public Sub AnExpiredTrialIsRefusedBeforeTheLicenceDates()
        ' Sets the trial flag and an expiry of yesterday for this subsystem, so the trial has run
        ' out.
        RunSql("Pap05DB", "UPDATE M_FwkSystemControl SET TrialFlg = 1, ToKigen = @p0 WHERE JimushoID = @p1 AND SubSystemID = @p2", Today.AddDays(-1), "Jalnorex00", "Nen")
        Try
            Dim gw As New FwkAccessControllerLogicGW
            SetLocalType(FwkConst.LocalType.vLocalClient)
            Assert.True(gw.IsTrial(Context(), "Nen"))
            Dim info As New AccessControllerInfoData With {.SubSystemID = "Nen", .UserID = "u1", .FuncID = "", .IsRemoteEnabled = True, .IsCloudEnabled = True, .UseKomonsakiUser = True}
            ' The refusal reason is the expired trial, which HasPermission reports before any
            ' check of licence dates.
            Assert.Equal("お試し版の使用期限が切れており、ご利用できません。", gw.HasPermission(Context(), info).InvalidReason)
        Finally
            ' Clears the flag and the expiry so that later tests do not see a trial.
            RunSql("Pap05DB", "UPDATE M_FwkSystemControl SET TrialFlg = 0, ToKigen = @p0 WHERE JimushoID = @p1 AND SubSystemID = @p2", #1/1/1900#, "Jalnorex00", "Nen")
        End Try
    End Sub

    <Fact>
    Public Sub TheLowCostPlanCapsTheClients()
        Dim gw As New FwkAccessControllerLogicGW
        Try
            Assert.False(gw.CheckRestriction(Context()).LowCostFlg)
            ' With a cap of 1, the office's clients are more than the cap, so isOver is set.
            RunSql("Pap05DB", "UPDATE M_FwkSystemInfo SET LowCostFlg = @p0, LowCostKomonsakiCount = @p1 WHERE JimushoID = @p2", True, 1, "Jalnorex00")
            Assert.True(gw.CheckRestriction(Context()).isOver)
            RunSql("Pap05DB", "UPDATE M_FwkSystemInfo SET LowCostKomonsakiCount = @p0 WHERE JimushoID = @p1", 2, "Jalnorex00")
            Dim atCap As RestrictionResultData = gw.CheckRestriction(Context())
            ' Raising the cap to 2 makes the count equal the cap: isMax becomes true and isOver
            ' false, so isOver means strictly above the cap.
            Assert.True(atCap.isMax)
            Assert.False(atCap.isOver)
        Finally
            ' Switches the low-cost plan off again.
            RunSql("Pap05DB", "UPDATE M_FwkSystemInfo SET LowCostFlg = @p0, LowCostKomonsakiCount = @p1 WHERE JimushoID = @p2", False, 0, "Jalnorex00")
        End Try
    End Sub

End Class

Public Class MobileCheckOutTests
    Inherits LogicTestBase

    <Fact>
    Public Sub ACheckedOutClientCannotBeLockedNorItsUserLogInUntilCheckIn()
        Dim mobile As New FwkMobileControlLogic, gw As New FwkMobileControlLogicGW, locks As New FwkExclusionLogicGW
        Dim uc As UserContextData = Context("u1", "Nen")
        Dim param As New ExclusionResultData.ExclusionParameters With {.ExclusionGuid = Guid.NewGuid.ToString(), .JimushoID = "Jalnorex00", .UserID = "u1",
                                                                      .NaibuID = 2, .SubSystemID = "Nen", .DetailesFuncID = "Test"}
        SetLocalType(FwkConst.LocalType.vLocalClient)
        ' Checks client 00001 out to user u1 for mobile use; the later assertions show the
        ' effects.
        mobile.CheckOut(uc, "u1", "00001", False, False, False)
        Try
            Assert.True(gw.IsCheckOut(uc, "00001"))
            Assert.True(gw.IsMobileUser(uc, "Jalnorex00", "u1"))
            ' ExclusionRegister refuses the lock while the checkout stands.
            Assert.False(locks.ExclusionRegister(uc, param, ExclusionResultData.ExclusionLevel.SeiriBango, False).CheckResult)
            ' Login for a user with a client checked out is refused with a message, not a code
            ' alone.
            Assert.Equal("このユーザIDは、モバイルで使用中です。", New FwkLoginLogic().Login(uc, "g1", "pc1", 30, FwkConst.LocalType.vLocalClient, 0).Message)
            ' local operation (2) never counts a client as checked out
            SetLocalType(FwkConst.LocalType.Local)
            Assert.False(gw.IsCheckOut(uc, "00001"))
        Finally
            SetLocalType(FwkConst.LocalType.vLocalClient)
            ' Checks the client back in and clears this context's locks, in case a step above
            ' succeeded partway.
            mobile.CheckIn(uc, "u1", "00001", False)
            locks.ClearMyExclusion(uc)
        End Try
        ' Both the client flag and the user flag are cleared once the client is checked in.
        Assert.False(gw.IsCheckOut(uc, "00001"))
        Assert.False(gw.IsMobileUser(uc, "Jalnorex00", "u1"))
    End Sub

    <Fact>
    Public Sub CheckInOnTheCallersTransactionClearsTheMobileFlagOfItsLastClient()
        Dim mobile As New FwkMobileControlLogic, uc As UserContextData = Context("u1", "Nen")
        SetLocalType(FwkConst.LocalType.vLocalClient)
        mobile.CheckOut(uc, "u1", "00001", False, False, False)
        ' The overload of CheckIn that takes the caller's open connection and transaction writes
        ' inside that transaction.
        Using con As SqlConnection = Jalnorex.Pap05.Framework.DataAccess.Connection.Create("Pap05DB")
            con.Open()
            Using trans As SqlTransaction = con.BeginTransaction()
                mobile.CheckIn(uc, "u1", "00001", False, con, trans)
                ' The check-in takes effect only at this commit, and the check below reads after
                ' it.
                trans.Commit()
            End Using
        End Using
        Assert.False(mobile.IsMobileUser(uc, "Jalnorex00", "u1"))
    End Sub

End Class

Public Class KomonsakiUtilTests
    Inherits LogicTestBase

    <Fact>
    Public Sub ASubsystemContextTakesTheYearThatHoldsItsData()
        Dim gw As New FwkKomonsakiUtilLogicGW
        ' The context built for client NaibuID 4 comes back with NaibuID 3, the year that holds
        ' the subsystem data, along with that year's version and the start date of its fiscal
        ' year.
        Dim sub1 As UserContextData = gw.GetSubSystemUserContext(Clients(Context(), 4), 4, "Nen")
        Assert.Equal(3, sub1.Komonsaki.NaibuID)
        Assert.Equal(2024, sub1.SubSystemVersion)
        Assert.Equal(#1/1/2024#, sub1.Komonsaki.FromJigyoNendo)
        ' GetShimebi gives the closing date as a month and day pair.
        Assert.Equal({12, 31}, gw.GetShimebi(Context(), 3))
        ' IsTounen is true for NaibuID 4 and false for 3.
        Assert.True(gw.IsTounen(Context(), 4))
        Assert.False(gw.IsTounen(Context(), 3))
    End Sub

End Class

Public Class MyNumberTests
    Inherits LogicTestBase

    <Fact>
    Public Sub NumbersAreDrawnInTurnAndRealignedToTheLedger()
        Dim saiban As New FwkMyNumberSaibanLogic, uc As UserContextData = Context()
        Dim first As Integer = saiban.GetNumber(uc, Nothing, Nothing)
        ' Each call draws the next number, one above the last.
        Assert.Equal(first + 1, saiban.GetNumber(uc, Nothing, Nothing))
        ' UpdateCurrentNumber realigns the counter to the largest NumberID in the ledger, so the
        ' next number is that maximum plus 1.
        saiban.UpdateCurrentNumber(uc)
        Assert.Equal(CInt(RunSql("NMDB", "SELECT ISNULL(MAX(NumberID), 0) FROM M_CmmNumberInfo WHERE JimushoID = @p0", "Jalnorex00")) + 1, saiban.GetNumber(uc, Nothing, Nothing))
        ' Realigns once more, so the numbers drawn here do not leave the counter ahead of the
        ' ledger.
        saiban.UpdateCurrentNumber(uc)
    End Sub

    <Fact>
    Public Sub AnUnknownLockValueIsRefused()
        ' Stores a lock value the logic does not know.
        RunSql("NMDB", "UPDATE M_CmmMyNumberSetting SET LockStatus = @p0 WHERE JimushoID = @p1", "9", "Jalnorex00")
        Try
            ' An unknown value throws NotImplementedException; there is no default status.
            Assert.Throws(Of NotImplementedException)(Function() New FwkMyNumberUtilLogic().GetMyNumberLockStatus(Context()))
        Finally
            RunSql("NMDB", "UPDATE M_CmmMyNumberSetting SET LockStatus = @p0 WHERE JimushoID = @p1", "0", "Jalnorex00")
        End Try
    End Sub

End Class

Public Class LoggingTests
    Inherits LogicTestBase

    <Fact>
    Public Sub ANestedProcessLogCarriesItsCallersNumber()
        Dim gw As New FwkProcessLoggingLogicGW, uc As UserContextData = Context()
        ' A log started with no caller has CallLogNumber 0.
        Dim caller As ProcessLoggingData = gw.GetStartLogInfo(uc, Nothing)
        ' A log started under a caller gets the next LogNumber and records the caller's number as
        ' its CallLogNumber.
        Dim nested As ProcessLoggingData = gw.GetStartLogInfo(uc, caller)
        Assert.Equal(0, caller.CallLogNumber)
        Assert.Equal(caller.LogNumber + 1, nested.LogNumber)
        Assert.Equal(caller.LogNumber, nested.CallLogNumber)
        gw.EntryLog(uc, nested, "frmTest")
        ' The row just written is still there after DeleteOldLog with 365, which the query below
        ' confirms.
        gw.DeleteOldLog(uc, 365)
        Assert.Equal(caller.LogNumber, CInt(RunSql("Pap05LogDB", "SELECT CallLogNumber FROM T_FwkProcessLog WHERE ClassName = @p0 AND LogNumber = @p1", "frmTest", nested.LogNumber)))
    End Sub

    <Fact>
    Public Sub PersonalInfoLogRowsAreNumberedInTurnWithTheEraYear()
        Dim uc As UserContextData = Context(subSystemID:="Nen")
        ' The count is taken first, so rows already in the table do not affect the check.
        Dim before As Integer = CInt(RunSql("Pap05DB", "SELECT COUNT(*) FROM M_CmmPersonalInfoLogInfo"))
        Dim entries As New CmmPersonalInfoLogInfoCollection
        For Each naiyo As String In {"[追加]佐藤", "[削除]鈴木"}
            entries.Add(New CmmPersonalInfoLogInfoInputData With {.Shoribi = Now, .ShoriNendo = #4/1/2024#, .KomonsakiID = "00001",
                                                                  .KomonsakiName = "株式会社サンプル商事", .Shori = "社員登録", .Naiyo = naiyo, .AccountName = "tester"})
        Next
        ' LogRegist inserts one row per entry, with consecutive RirekiIDs in list order, so the
        ' first entry gets the last RirekiID minus 1.
        Call New FwkPersonalInfoUtilLogicGW().LogRegist(uc, entries)
        Assert.Equal(before + 2, CInt(RunSql("Pap05DB", "SELECT COUNT(*) FROM M_CmmPersonalInfoLogInfo")))
        Dim last As Integer = CInt(RunSql("Pap05DB", "SELECT MAX(RirekiID) FROM M_CmmPersonalInfoLogInfo"))
        Assert.Equal("[追加]佐藤", RunSql("Pap05DB", "SELECT Naiyo FROM M_CmmPersonalInfoLogInfo WHERE RirekiID = @p0", last - 1))
        ' The stored Shori has a label and a full-width colon added in front; these come from the
        ' context's subsystem.
        Assert.Equal("年末調整：社員登録", RunSql("Pap05DB", "SELECT Shori FROM M_CmmPersonalInfoLogInfo WHERE RirekiID = @p0", last))
        ' The fiscal year is stored as an era letter and era year, not as a date.
        Assert.Equal("R6", RunSql("Pap05DB", "SELECT ShoriNendo FROM M_CmmPersonalInfoLogInfo WHERE RirekiID = @p0", last))
    End Sub

End Class

Public Class MasterLookupTests
    Inherits LogicTestBase

    <Fact>
    Public Sub BanksListUnderTheirCategoryAndTaxOfficesAreFoundByName()
        Dim banks As DataTable = New FwkCmmBankCategoryLogicGW().GetCategoryAndBankData(Context()).Tables("M_CmmBankCategory")
        ' Single fails if the code matches no row or more than one, so the code is unique in the
        ' table.
        Dim shinkin As DataRow = banks.Select("BankKyodoCode = '1310'").Single()
        Assert.Equal({"2", "1", "信用金庫"}, {shinkin("CategoryNumber"), shinkin("DisplayNumber"), shinkin("BankCategory")})
        Assert.Equal(6, banks.Rows.Count)
        Assert.Equal("東京都", New FwkCmmJimushoInfoLogicGW().GetTodofuken(Context()))
        Dim zeimusho As New FwkCmmZeimushoLogic
        ' A tax office is found by its name; an unknown name gives an empty string, not an
        ' exception.
        Assert.Equal("01111", zeimusho.GetZeimushoNumber(Context(), "芝", "", False))
        Assert.Equal("", zeimusho.GetZeimushoNumber(Context(), "存在しない", "", False))
    End Sub

End Class

Public Class MessageBoardTests
    Inherits LogicTestBase

    <Fact>
    Public Sub ANoticeIsUnreadForOthersUntilReadAndAgainAfterAnEdit()
        Dim gw As New FwkMessageBoardLogicGW, author As UserContextData = Context(), reader As UserContextData = Context("k1")
        ' The reader is marked as a client user.
        reader.User.IsKomonsakiUser = True
        ' InsertBoard returns the notice's GUID, which later edits and the deletion use.
        Dim guid As String = gw.InsertBoard(author, "お知らせ", "本文" & vbCrLf & "です", True)
        Try
            ' The author does not see their own notice as unread.
            Assert.Equal("", gw.GetDataForStatusBar(author))
            ' The status bar text is the title in brackets, then the sender, then the body with
            ' its line break removed, then trailing full-width spaces.
            Assert.Equal("【お知らせ】ジャルノレックス会計事務所本文です　　　", gw.GetDataForStatusBar(reader))
            ' the board screen marks what it shows as read and hands the rows back as "MessageBoardUser"
            Dim seen As DataSet = gw.GetData(reader)
            ' UpdateUser reads its rows from a table named MessageBoardUser, so the table read
            ' here is renamed before it is sent back.
            seen.Tables("MessageBoard").TableName = "MessageBoardUser"
            For Each row As DataRow In seen.Tables("MessageBoardUser").Rows
                row("KidokuKbn") = True
            Next
            gw.UpdateUser(reader, seen)
            Assert.Equal("", gw.GetDataForStatusBar(reader))
            ' Editing the notice makes it unread again for the reader who had read it.
            gw.UpdateBoard(author, guid, "訂正", "本文", False)
            Assert.Equal("【訂正】本文　　　", gw.GetDataForStatusBar(reader))
        Finally
            gw.DeleteData(author, New ArrayList From {guid})
        End Try
        ' Deleting the board also removes each user's read row for that notice.
        Assert.Equal(0, CInt(RunSql("Pap05DB", "SELECT COUNT(*) FROM T_FwkMessageBoardUser WHERE MessageBoardGUID = @p0", guid)))
    End Sub

End Class

Public Class HelpAndGuideTests
    Inherits LogicTestBase

    <Fact>
    Public Sub HelpNeedsAnIDAndScreensAreFoundInTheClassCatalogue()
        ' Sets the log file first, because the path that throws writes to the log.
        UseLogFile()
        Dim ex = Assert.Throws(Of Pap05ArgumentException)(Function() New FwkHelpLogicGW().GetHelpContext(Context(), Nothing, "btnOK"))
        Assert.Equal("HelpID は必須です。", ex.Message)
        Dim forms As ClassInfoData() = New FwkClassInfoLogicGW().GetClassInfoAboutForm(Context()).ClassInfoDatas
        ' The catalogue maps a form class to the assembly file it lives in.
        Assert.Equal("Common.UI.dll", forms.Single(Function(f) f.ClassName = "frmCmmTopMenu").AssemblyFile)
    End Sub

End Class

Public Class ReportTests
    Inherits LogicTestBase

    <Fact>
    Public Sub CopyCountsAreKeptPerClientYear()
        ' Adds a report row that starts with one submission copy and one file copy.
        RunSql("Pap05DB", "INSERT INTO M_FwkReportList (GroupCode, DataVersion, ClassName1, FormName, Teishutsu, Hikae) VALUES (@p0, 0, @p1, @p2, 1, 1)", "TestG", "rptTest", "源泉徴収票")
        Try
            Dim logic As New FwkPrintShijiLogic, uc As UserContextData = Clients(Context(subSystemID:="Fwk"), 2)
            Dim list As DataSet = logic.GetReportList(uc, New ArrayList From {"TestG"}).ReportList
            ' The change is made in the DataSet returned by GetReportList and saved by
            ' SetPrintBusu.
            list.Tables("ReportList").Rows(0)("Teishutsu") = 3
            Assert.True(logic.SetPrintBusu(uc, list))
            Assert.Equal(3, logic.GetReportListBusuRead(uc, New ArrayList From {"TestG"}).ReportList.Tables("ReportList").Rows(0)("Teishutsu"))
            ' Clients changes uc to NaibuID 4; that year still reads the default 1, so copy counts
            ' are stored per client year.
            Assert.Equal(1, logic.GetReportListBusuRead(Clients(uc, 4), New ArrayList From {"TestG"}).ReportList.Tables("ReportList").Rows(0)("Teishutsu"))
        Finally
            RunSql("Pap05DB", "DELETE FROM M_FwkReportList WHERE GroupCode = @p0", "TestG")
            ' Cleans both the report row and the saved copy counts.
            RunSql("Pap05DB", "DELETE FROM M_FwkPrintBusu WHERE ClassName = @p0", "rptTest")
        End Try
    End Sub

End Class

Public Class UserAndLinkTests
    Inherits LogicTestBase

    <Fact>
    Public Sub UserDetailsAreReadAndTheHirobaLoginIsKeptPerUser()
        Assert.Equal("事務所 太郎", New FwkUserInfoLogicGW().GetUserInfo(Context(), "u1").UserName)
        Assert.False(CBool(New FwkUserInfoLogicGW().GetSupplyOrderInfo(Context()).Tables(0).Rows(0)("SupplyOrderFlg")))
        Dim logic As New FwkHirobaLogic
        ' The current setting is saved so the Finally block can restore it.
        Dim saved As HirobaLoginData = logic.GetLoginSetting(Context(), "u1")
        Try
            logic.SetLoginSetting(Context(), "u1", New HirobaLoginData With {.HirobaMemberSetting = FwkConst.HirobaMember.Use, .HirobaUserID = "hu1", .HirobaPassword = "hp"})
            Dim read As HirobaLoginData = New FwkHirobaLogicGW().GetLoginSetting(Context(), "u1")
            Assert.Equal({"hu1", "hp"}, {read.HirobaUserID, read.HirobaPassword})
            Assert.Equal(FwkConst.HirobaMember.Use, read.HirobaMemberSetting)
            ' Another user does not get u1's login setting, so the setting is stored per user.
            Assert.NotEqual("hu1", New FwkHirobaLogicGW().GetLoginSetting(Context(), "k1").HirobaUserID)
        Finally
            logic.SetLoginSetting(Context(), "u1", saved)
        End Try
    End Sub

End Class

Public Class FolderNoticeAndVersionTests
    Inherits LogicTestBase

    <Fact>
    Public Sub TheExportFolderIsKeptForTheOffice()
        Dim gw As New FwkFolderSettingLogicGW
        Dim seeded As Object = RunSql("Pap05DB", "SELECT ExportFolderPath FROM M_CmmJimushoInfo WHERE JimushoID = @p0", "Jalnorex00")
        Try
            gw.SetFolderPath(Context(), "ExportFolderPath", "/tmp/jalnorex-export")
            ' Another user in the same office reads the path, so the setting is stored per office
            ' and not per user.
            Assert.Equal("/tmp/jalnorex-export", gw.GetFolderPath(Context("k1"), "ExportFolderPath"))
        Finally
            ' Writes back the value read before, whatever it was.
            RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @p0 WHERE JimushoID = @p1", seeded, "Jalnorex00")
        End Try
    End Sub

    <Fact>
    Public Sub TheRevisionSplashShowsUntilTheUserDeclinesIt()
        Assert.Equal("9", New FwkDwldControlLogicGW().GetDwldControlInfo(Context()))
        Dim splash As New FwkKaiseiSplashLogic, uc As UserContextData = Context(subSystemID:="Nen")
        Try
            ' The splash shows until the user declines it for that version year.
            Assert.True(splash.IsDisplaySplash(uc, 2025))
            Assert.Equal("25.1.0", New FwkKaiseiSplashLogicGW().GetSplashInfo(uc, 2025).Tables(0).Rows(0)("Revision"))
            splash.SetNotDisplaySplash(uc, 2025)
            Assert.False(splash.IsDisplaySplash(uc, 2025))
            ' Declining is per user, so k1 still sees the splash.
            Assert.True(splash.IsDisplaySplash(Context("k1", "Nen"), 2025))
        Finally
            ' Deletes every decline row for the office.
            RunSql("Pap05DB", "DELETE FROM T_FwkKaiseiSplash WHERE JimushoID = @p0", "Jalnorex00")
        End Try
    End Sub

    <Fact>
    Public Sub TheDataVersionOfAFiscalYearFollowsTheConversionDates()
        Assert.Equal("25.1.0", New FwkVersionControlLogicGW().GetSubSystemVersionHistory(Context(), "Nen").MaxVersionData.Revision)
        ' A subsystem with no history gives Nothing.
        Assert.Null(New FwkVersionControlLogicGW().GetSubSystemVersionHistory(Context(), "Kkt"))
        Dim logic As New FwkVersionControlLogic
        UseLogFile()
        ' A fiscal period that spans two calendar years maps to 2024, and a calendar-year period
        ' maps to 2025.
        Assert.Equal(2024, logic.GetMatchDataVersion(Context(), "Nen", #6/1/2024#, #5/31/2025#))
        Assert.Equal(2025, logic.GetMatchDataVersion(Context(), "Nen", #1/1/2025#, #12/31/2025#))
        ' A subsystem with no matching version gives 0 rather than an error.
        Assert.Equal(0, logic.GetMatchDataVersion(Context(), "Zai", #1/1/2025#, #12/31/2025#))
        ' An empty subsystem ID throws with this message.
        Assert.Equal("サブシステムID指定エラー", Assert.Throws(Of Pap05ArgumentException)(Function() logic.GetMatchDataVersion(Context(), "", Today, Today)).Message)
    End Sub

End Class

Public Class TreeAndCatalogueTests
    Inherits LogicTestBase

    <Fact>
    Public Sub TreeCheckMarksAreReplacedOnEachSave()
        Dim gw As New FwkTreeBaseLogicGW, uc As UserContextData = Clients(Context(), 2)
        Try
            gw.SetCheckState(uc, "frmTest", {New TreeBaseData With {.NodeKey = "a", .NodeChecked = True}, New TreeBaseData With {.NodeKey = "b", .NodeChecked = False}})
            ' The second save holds only b; after it only b remains, so each save replaces all
            ' marks for the form.
            gw.SetCheckState(uc, "frmTest", {New TreeBaseData With {.NodeKey = "b", .NodeChecked = True}})
            Dim state As TreeBaseData() = gw.GetCheckState(uc, "frmTest")
            Assert.Equal("b", state.Single().NodeKey)
            Assert.True(state.Single().NodeChecked)
            ' The marks are stored per client, so NaibuID 4 has none.
            Assert.Empty(gw.GetCheckState(Clients(Context(), 4), "frmTest"))
        Finally
            ' The cleanup covers every client for this form.
            RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = @p0", "frmTest")
        End Try
    End Sub

    <Fact>
    Public Sub ATableAttributeMustBeANumber()
        ' A table attribute that is not a number fails with InvalidCastException.
        Assert.Throws(Of InvalidCastException)(Function() New DataListLogic().GetDataList(Context(), "Nen", 2024, "abc"))
    End Sub

End Class
