Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Xunit

' Part 006 through the logic classes of 002, on the seed of 006_JalnorexPap05FrameworkDataAccess/sql in the SQL Server
' stand-in. The connection comes from the registry DataBase keys that scripts/env.d/25-database.sh writes.
Public MustInherit Class DataAccessTestBase

    ''' <summary>
    ''' Builds a context in the seeded office for one user; the login test below is accepted with
    ''' this password and refused with another, and SubSystemID stays empty unless a test asks for
    ''' one.
    ''' </summary>
    Protected Shared Function Context(Optional ByVal userID As String = "u1", Optional ByVal subSystemID As String = "") As UserContextData
        Dim uc As New UserContextData With {.JimushoID = "Jalnorex00", .SubSystemID = subSystemID}
        uc.User.UserID = userID
        uc.User.Password = "pw"
        Return uc
    End Function

End Class

''' <summary>
''' Tests login, permission and locking against the seeded database; each test restores in a Finally
''' whatever it changes.
''' </summary>
Public Class LoginPermissionAndLockTests
    Inherits DataAccessTestBase

    <Fact>
    Public Sub LoginAcceptsTheUserOnceAndRefusesASecondSessionAndAWrongPassword()
        Dim logic As New FwkLoginLogic
        Dim uc As UserContextData = Context()
        ' Removes any login record left over for this user, so the first Login below is not
        ' mistaken for a second session.
        logic.DeleteLoginUser(uc, "g1")
        Try
            ' Code 1 accepts the login; a second Login under another session and computer gives
            ' Code 0 and a message that names pc1, the computer holding the session.
            Assert.Equal(1, logic.Login(uc, "g1", "pc1", 30, FwkConst.LocalType.vLocalClient, 0).Code)
            Dim second As LoginResultData = logic.Login(uc, "g2", "pc2", 30, FwkConst.LocalType.vLocalClient, 0)
            Assert.Equal(0, second.Code)
            Assert.StartsWith("このユーザIDは、コンピュータ名(pc1)のWindowsユーザ(", second.Message)
        Finally
            ' The login record is removed before the wrong-password attempt, so that refusal comes
            ' from the password and not from a session still held.
            logic.DeleteLoginUser(uc, "g1")
        End Try
        uc.User.Password = "wrong"
        Dim refused As LoginResultData = logic.Login(uc, "g1", "pc1", 30, FwkConst.LocalType.vLocalClient, 0)
        Assert.Equal("ユーザIDまたは、パスワードに誤りがあります。", refused.Message)
    End Sub

    <Fact>
    Public Sub NenIsRefusedForItsExpiredLicenceAndOpensWithAValidOne()
        Dim logic As New FwkAccessControllerLogic
        Dim info As New AccessControllerInfoData With {.SubSystemID = "Nen", .UserID = "u1", .FuncID = "", .IsRemoteEnabled = True, .IsCloudEnabled = True, .UseKomonsakiUser = True}
        ' The seed gives Nen no licence count and an expired term, so permission is refused and
        ' the reason is written back into info.
        Assert.False(logic.HasPermission(Context(), info, FwkConst.LocalType.vLocalClient).Valid)
        Assert.Equal("ライセンス切れのためご利用できません。", info.InvalidReason)
        ' One licence and a far-off expiry make the same request valid; the Finally puts back the
        ' expired values that other tests expect.
        RunSql("Pap05DB", "UPDATE M_FwkSystemControl SET LicenseCount = 1, ToKigen = '2999-12-31' WHERE JimushoID = 'Jalnorex00' AND SubSystemID = 'Nen'")
        Try
            Assert.True(logic.HasPermission(Context(), info, FwkConst.LocalType.vLocalClient).Valid)
        Finally
            RunSql("Pap05DB", "UPDATE M_FwkSystemControl SET LicenseCount = 0, ToKigen = '1900-01-01' WHERE JimushoID = 'Jalnorex00' AND SubSystemID = 'Nen'")
        End Try
    End Sub

    <Fact>
    Public Sub ASecondUserIsRefusedTheLockTheFirstHoldsUntilItIsReleased()
        Dim logic As New FwkExclusionLogic
        ' Two users in the same office and subsystem; each call to param makes a fresh exclusion
        ' GUID.
        Dim a As UserContextData = Context("u1", "Nen"), b As UserContextData = Context("k1", "Nen")
        Dim param = Function(uc As UserContextData) New ExclusionResultData.ExclusionParameters With {
            .ExclusionGuid = Guid.NewGuid.ToString(), .JimushoID = uc.JimushoID, .UserID = uc.User.UserID, .SubSystemID = "Nen", .DetailesFuncID = "Test"}
        Try
            Dim held As ExclusionResultData.ExclusionParameters = param(a)
            ' User a takes the level-45 lock; b's request for the same function is refused until a
            ' releases it with the same parameters, after which b's request is accepted.
            Assert.True(logic.ExclusionRegister(a, held, ExclusionResultData.ExclusionLevel.レベル45, False).CheckResult)
            Assert.False(logic.ExclusionRegister(b, param(b), ExclusionResultData.ExclusionLevel.レベル45, False).CheckResult)
            Assert.True(logic.ExclusionReleace(a, held, True))
            Assert.True(logic.ExclusionRegister(b, param(b), ExclusionResultData.ExclusionLevel.レベル45, False).CheckResult)
        Finally
            ' Clears both users' locks even when an assertion failed, so the next run starts with
            ' nothing locked.
            logic.ClearMyExclusion(a)
            logic.ClearMyExclusion(b)
        End Try
    End Sub

End Class

Public Class MessageAndMasterTests
    Inherits DataAccessTestBase

    <Fact>
    Public Sub MessageParametersAreReplacedAndAnUnknownIDGivesNothing()
        Dim logic As New FwkMessageInfoLogic
        ' The parameter passed after the message ID is put into the message text, as the expected
        ' string shows.
        Assert.Equal("認証の有効期限が切れました。本画面を開き直してください。", logic.GetMessageInfo(Context(), "Fwk_ShareBoxTicketErr", "1", "本画面").MessageContents)
        ' An unknown message ID gives Nothing rather than throwing.
        Assert.Null(logic.GetMessageInfo(Context(), "Fwk_NoSuchMessage"))
    End Sub

    <Fact>
    Public Sub ZipCodeSearchFindsByWordWithinAPrefectureAndGivesADesignatedCitysCode()
        Dim logic As New FwkCmmZipCodeLogic
        ' "すべて" searches every prefecture and finds exactly one seeded row for the word;
        ' restricting the same word to another prefecture finds none.
        Dim found As DataTable = logic.SearchData(Context(), "すべて", "港区").CmmZipCodeDs.Tables("M_CmmZipCode")
        Assert.Equal("1050001", found.Rows.Cast(Of DataRow).Single()(0))
        Assert.Empty(logic.SearchData(Context(), "大阪府", "港区").CmmZipCodeDs.Tables("M_CmmZipCode").Rows)
        Assert.Equal("271004", logic.GetZipCodeToShikuchosonCode(Context(), "5300001", ""))
        Assert.Equal("131016", logic.GetZipCodeToShikuchosonCode(Context(), "1000001", ""))
    End Sub

End Class

Public Class KomonsakiTests
    Inherits DataAccessTestBase

    <Fact>
    Public Sub ValidNaibuIDWalksBackToTheYearThatHasNenData()
        Dim logic As New FwkKomonsakiUtilLogic
        ' Year 4 walks back to year 3, the nearest year with Nen data; year 2 has data and is
        ' answered as itself.
        Assert.Equal(3, logic.GetValidNaibuID(Context(subSystemID:="Nen"), 4))
        Assert.Equal(2, logic.GetValidNaibuID(Context(subSystemID:="Nen"), 2))
    End Sub

    <Fact>
    Public Sub AYearNamingItselfAsItsPriorYearIsReported()
        ' Making year 4 name itself as its prior year would turn the walk into a loop; the logic
        ' throws instead, and the Finally restores the link to year 3.
        RunSql("Pap05DB", "UPDATE M_CmmKomonsakiInfo SET ZennenNaibuID = 4 WHERE NaibuID = 4")
        Try
            Dim logic As New FwkKomonsakiUtilLogic
            Dim ex = Assert.Throws(Of Jalnorex.Pap05.Framework.Library.Pap05DBException)(Function() logic.GetValidNaibuID(Context(subSystemID:="Nen"), 4))
            Assert.Equal("有効な顧問先が取得出来ませんでした。", ex.Message)
            ' the walks that can run on a caller's transaction report it too
            Assert.Throws(Of Jalnorex.Pap05.Framework.Library.Pap05DBException)(Function() logic.GetValidNaibuIDUsingTransfer(Context(subSystemID:="Nen"), 4, Nothing, Nothing))
            Assert.Throws(Of Jalnorex.Pap05.Framework.Library.Pap05DBException)(Function() logic.GetValidNaibuIDUsingTransfer2(Context(subSystemID:="Nen"), 4, Nothing, Nothing))
            ' The transfer-target lookups follow the same chain and report the loop in the same
            ' way, here with no transaction passed.
            Assert.Throws(Of Jalnorex.Pap05.Framework.Library.Pap05DBException)(Function() logic.GetTransferTargetNaibuID(Context(), 4, "Nen", Nothing, Nothing))
            Assert.Throws(Of Jalnorex.Pap05.Framework.Library.Pap05DBException)(Function() logic.GetTransferTargetNaibuID2(Context(), 4, "Nen", Nothing, Nothing))
        Finally
            RunSql("Pap05DB", "UPDATE M_CmmKomonsakiInfo SET ZennenNaibuID = 3 WHERE NaibuID = 4")
        End Try
    End Sub

    <Fact>
    Public Sub TheOfficesClientListHoldsEachClientOnceInItsLatestYear()
        Dim list As DataTable = New FwkKomonsakiUtilLogic().GetKomonsakiList(Context()).Tables("KomonsakiList")
        ' The list holds one row per client at its latest NaibuID, and the rows come in this
        ' order.
        Assert.Equal({"00001:2", "00002:4"}, list.Rows.Cast(Of DataRow).Select(Function(r) r("KomonsakiID") & ":" & r("NaibuID")).ToArray())
    End Sub

    <Fact>
    Public Sub DataVersionOfAClientYearIsRead()
        Dim uc As UserContextData = Context()
        uc.Komonsaki.NaibuID = 2
        ' The data version is read for the NaibuID set on the context: year 2 of Nen gives 2025.
        Assert.Equal(2025, New FwkKomonsakiUtilLogic().GetSubSystemDataVersion(uc, "Nen"))
    End Sub

    <Fact>
    Public Sub TableCatalogueAddsTheDataVersionToYearTables()
        ' Nen's year tables get the version 2024 appended to their names; for Cmm with "1", the
        ' table name comes back without a version.
        Assert.Equal({"M_NenBasicInfo2024", "M_NenShainInfo2024"}, New DataListLogic().GetDataList(Context(), "Nen", 2024, "0"))
        Assert.Equal({"M_CmmJimushoInfo"}, New DataListLogic().GetDataList(Context(), "Cmm", 2024, "1"))
    End Sub

End Class

Public Class MyNumberAndConnectionTests
    Inherits DataAccessTestBase

    <Fact>
    Public Sub LockStatusRoundTrips()
        Dim logic As New FwkMyNumberUtilLogic
        Try
            ' The Finally resets the status to NotLocked even if the round trip fails, and the
            ' last assert checks that reset.
            logic.UpdateMyNumberLockStatus(Context(), FwkConst.MyNumberLockStatus.AllLocked)
            Assert.Equal(FwkConst.MyNumberLockStatus.AllLocked, logic.GetMyNumberLockStatus(Context()))
        Finally
            logic.UpdateMyNumberLockStatus(Context(), FwkConst.MyNumberLockStatus.NotLocked)
        End Try
        Assert.Equal(FwkConst.MyNumberLockStatus.NotLocked, logic.GetMyNumberLockStatus(Context()))
    End Sub

    <Fact>
    Public Sub AccessLogRowsGetConsecutiveNumbersAndTheirRemarksAsText()
        ' The test counts rows before and after instead of clearing the table, so it runs on a log
        ' that already holds rows.
        Dim before As Integer = CInt(RunSql("NMLogDB", "SELECT COUNT(*) FROM M_CmmNumberLogInfo"))
        Dim entries As New CmmNumberLogInfoCollection
        For Each biko As String() In {New String() {"11", "31"}, New String() {"41"}}
            entries.Add(New CmmNumberLogInfoInputData With {.Shoribi = Now, .Shori = "テスト", .Naiyo = "[追加]佐藤", .Biko = biko, .AccountName = "tester",
                                                            .KomonsakiID = "00001", .KomonsakiName = "株式会社サンプル商事"})
        Next
        ' Both entries are written, and their rows get consecutive RirekiID values: the first
        ' entry is last - 1 and the second is last.
        Call New FwkMyNumberUtilLogic().LogRegist(Context(), entries)
        Assert.Equal(before + 2, CInt(RunSql("NMLogDB", "SELECT COUNT(*) FROM M_CmmNumberLogInfo")))
        Dim last As Integer = CInt(RunSql("NMLogDB", "SELECT MAX(RirekiID) FROM M_CmmNumberLogInfo"))
        ' The first entry's remark codes are stored as the text line shown here, and the client
        ' name is stored as the ID joined to the name.
        Assert.Equal("処理環境：モバイル/本人確認方法未指定あり", RunSql("NMLogDB", "SELECT Biko FROM M_CmmNumberLogInfo WHERE RirekiID = " & (last - 1)))
        Assert.Equal("00001：株式会社サンプル商事", RunSql("NMLogDB", "SELECT KomonsakiName FROM M_CmmNumberLogInfo WHERE RirekiID = " & last))
    End Sub

    <Fact>
    Public Sub CloudSettingsDecryptThePasswordAndNameEachDatabase()
        ' The server and user name are taken from the connection string in SQLSERVER_STANDIN.
        Dim standIn As New SqlConnectionStringBuilder(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN"))
        ' "P@ssw0rd", the stand-in's password, as the cloud login hands it on
        Call New FwkLoginLogic().SetCloudServerConfiguration(Context(), standIn.DataSource, "Pap05DB", "Pap05LogDB", "NMDB", "NMLogDB", "ShareDB",
                                                        standIn.UserID, "ksOE1/MxXB0zI5fav9YhEg==", 0)
        ' After the call, each logical name connects to the database of that name; the spelling
        ' "PAP05LogDB" still reaches Pap05LogDB.
        Assert.Equal("NMDB", RunSql("NMDB", "SELECT DB_NAME()"))
        Assert.Equal("Pap05LogDB", RunSql("PAP05LogDB", "SELECT DB_NAME()"))
    End Sub

End Class
