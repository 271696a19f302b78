Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

''' <summary>
''' The utilities of part 004: messages from the message table, password rules, the client data conversion
''' question, notices of the DownloadManager stand-in and the switch between server and mobile databases.
''' </summary>
Public Class UtilTests

    ''' <summary>
    ''' Runs before each test, so every test starts with no open forms and fresh controller
    ''' singletons.
    ''' </summary>
    Public Sub New()
        StartLikeTheProgram()
    End Sub

    <Fact>
    Public Sub MessagesComeFromTheTableWithTheirParametersAndButtons()
        ' Every modal dialog is answered with No, and its texts are kept in the order the dialogs
        ' appear, so Texts(0) to Texts(2) match the three calls.
        Using answer As New DialogAnswer(DialogResult.No)
            ' The two extra arguments fill the message's parameters; the test expects OK here even
            ' though the dialog is answered with No.
            Assert.Equal(DialogResult.OK, UIUtil.ShowMessage(OfficeUser(), "Cmm_Err_ShareBoxException", "1", "接続できません"))
            ' This message offers a No button, so the No answer comes back as the result.
            Assert.Equal(DialogResult.No, UIUtil.ShowMessage(OfficeUser(), "FWK_Con_DeleteMessageBoard"))
            ' An unknown message ID still shows a dialog, and that dialog names the missing ID.
            UIUtil.ShowMessage(OfficeUser(), "Fwk_NoSuchMessage")
            Assert.Contains("顧問先BOXへの連携でエラーが発生しました。接続できません", answer.Texts(0))
            Assert.Contains("選択した伝言を削除します。", answer.Texts(1))
            Assert.Contains("メッセージが存在しませんでした。MessageID=Fwk_NoSuchMessage", answer.Texts(2))
        End Using
    End Sub

    <Fact>
    Public Sub PasswordsNeedSixAsciiCharactersOfThreeKindsAndNoPartOfTheNames()
        ' Six characters with lowercase letters, uppercase letters and digits pass, because none
        ' of them is part of the user ID or the name.
        Assert.Equal("", UIUtil.PasswordCheck("abC123", "u1", "事務所 太郎"))
        ' Three characters are refused for length before the other rules.
        Assert.Equal("パスワードは６文字以上を指定してください。", UIUtil.PasswordCheck("aB1", "u1", ""))
        ' A full-width digit makes the password non-ASCII, so it is refused even at six
        ' characters.
        Assert.Equal("パスワードは半角英数を指定してください。", UIUtil.PasswordCheck("abC12３", "u1", ""))
        ' The uppercase run is found inside the lowercase user ID, so the comparison ignores case.
        Assert.Equal("このパスワード文字列は、WindowsユーザIDに含まれているので使用できません。", UIUtil.PasswordCheck("xTARO123", "yamada.taro", ""))
        ' Lowercase letters and digits alone are only two kinds, so this password is refused.
        Assert.NotEqual("", UIUtil.PasswordCheck("abc123", "u1", ""))
        Dim generated = UIUtil.GeneratePassword(8, "u1", "taro", 42)
        ' The same seed gives the same password, which makes generation repeatable in tests.
        Assert.Equal(generated, UIUtil.GeneratePassword(8, "u1", "taro", 42))
        Assert.Equal("", UIUtil.PasswordCheck(generated, "u1", "taro"))
    End Sub

    <Fact>
    Public Sub ANewerDataVersionAsksBeforeConvertingAndNoKeepsTheOldVersion()
        Dim uc = OfficeUser()
        ' A version row with a data version newer than the user's 2025 makes a conversion due, and
        ' ParentKbn 1 on the client lets the question be asked.
        RunSql("Pap05DB", "INSERT INTO T_FwkVersionControl (JimushoID, SubSystemID, DataVersion, Revision, DisplayVersion) VALUES ('Jalnorex00', 'Nen', 2026, '26.1.0', N'令和8年版')")
        RunSql("Pap05DB", "UPDATE M_CmmKomonsakiInfo SET ParentKbn = 1 WHERE JimushoID = 'Jalnorex00' AND NaibuID = 2")
        Try
            Using answer As New DialogAnswer(DialogResult.No)
                ' Both questions are answered with No, so no conversion runs and the call returns
                ' False.
                Assert.False(FwkKomonsakiUtil.ConvertTable(uc, Nothing))
                Assert.Contains("変換処理をおこないます。よろしいですか？", answer.Texts(0))
                Assert.Contains("旧バージョンのプログラムで処理を開始します。", answer.Texts(1))
            End Using
            ' The client's data version stays at the old version after the refusal.
            Assert.Equal(2025, CInt(RunSql("Pap05DB", "SELECT DataVersion FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = 'Jalnorex00' AND NaibuID = 2 AND SubSystemID = 'Nen'")))
        Finally
            ' Both seed changes are undone in the Finally, so other tests see the original client
            ' and no extra version.
            RunSql("Pap05DB", "UPDATE M_CmmKomonsakiInfo SET ParentKbn = 0 WHERE JimushoID = 'Jalnorex00' AND NaibuID = 2")
            RunSql("Pap05DB", "DELETE FROM T_FwkVersionControl WHERE JimushoID = 'Jalnorex00' AND SubSystemID = 'Nen' AND DataVersion = 2026")
        End Try
    End Sub

    <Fact>
    Public Sub NoticesOfTheDownloadServiceLeaveOutTheReadOnesAndControlCodeNineSwitchesThemOff()
        ' The registry points the download service at the local web service for the duration of
        ' the lambda.
        WithRegistry({New String() {"SystemInfo", "DownloadWebServiceURL", "http://127.0.0.1:18080"}},
            Sub()
                Dim uc = OfficeUser()
                ' The group code is set to "0" for the notice lookup.
                uc.User.GroupKbn = "0"
                Dim news = DwldUtil.CheckDwldInfo(uc, True)
                Assert.True(news.NewInfo)
                ' Both notices are new, and they come back with N0003 ahead of N0001.
                Assert.Equal({"N0003", "N0001"}, news.DwldInfo.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NoticeID"))).ToArray())
                Dim read = DwldNoticeCancelSubData.Instance.DwldNoticeCancelDs.Tables(0)
                ' A row in the read-notices table, whose columns are filled positionally here,
                ' removes that notice from the next result.
                read.Rows.Add("01", "N0003", "2024/11/15")
                Try
                    Assert.Equal({"N0001"}, DwldUtil.CheckDwldInfo(uc, True).DwldInfo.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NoticeID"))).ToArray())
                Finally
                    ' The table belongs to a shared singleton, so it is cleared even when the
                    ' assertion fails.
                    read.Clear()
                End Try
                ' With the second argument False, the result is expected to report no new
                ' information.
                Assert.False(DwldUtil.CheckDwldInfo(uc, False).NewInfo)
            End Sub)
    End Sub

    <Fact>
    Public Sub PortalTopPageIsTheGuestPageWithoutAPortalSettingAndTheMemberPageWithOne()
        ' the browser: a script on PATH that keeps the address it is opened with
        Dim bin = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName()), path = Environment.GetEnvironmentVariable("PATH")
        IO.Directory.CreateDirectory(bin)
        ' The script writes to a temporary file and then renames it, so the polling below never
        ' reads a half-written address.
        IO.File.WriteAllText(IO.Path.Combine(bin, "msedge.exe"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & bin & "/url.tmp"" && mv """ & bin & "/url.tmp"" """ & bin & "/url""" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(bin, "msedge.exe")).WaitForExit()
        ' The directory is put first on PATH, so this script is found before any real browser.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & path)
        ' Each call deletes the previous address file, opens the top page and waits up to 10
        ' seconds for the script to record the address.
        Dim opened = Function() As String
                         IO.File.Delete(IO.Path.Combine(bin, "url"))
                         Call New YurikagoUtil().ShowTopPage(OfficeUser(), "u1")
                         Dim waited = Stopwatch.StartNew()
                         While Not IO.File.Exists(IO.Path.Combine(bin, "url")) AndAlso waited.ElapsedMilliseconds < 10000
                             Threading.Thread.Sleep(100)
                         End While
                         Return IO.File.ReadAllText(IO.Path.Combine(bin, "url")).Trim()
                     End Function
        Try
            ' Without a portal member setting, the guest page opens.
            Assert.Equal("http://127.0.0.1:18080/yurikago/top/guest", opened())
            ' A member setting with an empty portal user ID gives the member top page.
            RunSql("Pap05DB", "UPDATE M_FwkUser SET YurikagoMemberSetting = 1, YurikagoUserID = '' WHERE JimushoID = 'Jalnorex00' AND UserID = 'u1'")
            Assert.Equal("http://127.0.0.1:18080/yurikago/top", opened())
            ' With a portal user ID and password set, the login page opens and carries both values
            ' to the top page.
            RunSql("Pap05DB", "UPDATE M_FwkUser SET YurikagoUserID = 'yk01', YurikagoPassword = 'yk-pass' WHERE JimushoID = 'Jalnorex00' AND UserID = 'u1'")
            Assert.Equal("http://127.0.0.1:18080/yurikago/login?site=pap&target=http://127.0.0.1:18080/yurikago/top?cbi=yk01&cba=yk-pass", opened())
        Finally
            ' The user row and PATH are restored, and the directory is removed, even when an
            ' assertion fails.
            RunSql("Pap05DB", "UPDATE M_FwkUser SET YurikagoMemberSetting = NULL, YurikagoUserID = NULL, YurikagoPassword = NULL WHERE JimushoID = 'Jalnorex00' AND UserID = 'u1'")
            Environment.SetEnvironmentVariable("PATH", path)
            IO.Directory.Delete(bin, True)
        End Try
    End Sub

    <Fact>
    Public Sub MobileUseMovesTheDatabasesToThisMachineAndServerUseBringsThemBack()
        ' Each of these five databases has its server switched both in the registry and in the
        ' connection string.
        Dim dbs = {"Pap05DB", "Pap05LogDB", "NMDB", "NMLogDB", "ShareDB"}
        ' Server mode with known folders, and Nothing deletes each mobile value, so the switch
        ' starts with no saved mobile state.
        Dim values As New List(Of String()) From {
            New String() {"SystemInfo", "LocalType", "1"}, New String() {"SystemInfo", "ePAPFolder", "/srv/epap/"},
            New String() {"MobileInfo", "ProgramFolder", "/opt/mobile/"}, New String() {"MobileInfo", "UserID", Nothing},
            New String() {"MobileInfo\SystemInfo", "ePAPFolder", Nothing}}
        For Each db In dbs
            ' Every database points to the same remote server at the start.
            values.Add(New String() {"DataBase\" & db, "Server", "srv01\Pap05"})
            values.Add(New String() {"MobileInfo\DataBase\" & db, "Server", Nothing})
        Next
        ' the server the program connects to
        Dim connected = Function(db As String) New SqlClient.SqlConnectionStringBuilder(Jalnorex.Pap05.Framework.DataAccess.ServerConfiguration.Instance.ConnectionString(db)).DataSource
        WithRegistry(values.ToArray(),
            Sub()
                ' Switching to mobile is expected to store type "3", record the user, take the
                ' folder from the mobile program folder and point every database at the local
                ' server.
                MobileUtil.SetLocalType(FwkConst.LocalType.Mobile, OfficeUser())
                Assert.Equal("3", Reg("SystemInfo", "LocalType"))
                Assert.Equal("u1", Reg("MobileInfo", "UserID"))
                Assert.Equal("/opt/mobile/", Reg("SystemInfo", "ePAPFolder"))
                ' Each database is checked twice: its registry entry and the server of the
                ' connection string built from it.
                Assert.All(dbs, Sub(db) Assert.Equal({"(local)\Pap05", "(local)\Pap05"}, {Reg("DataBase\" & db, "Server"), connected(db)}))
                ' Switching back restores type "1", the original folder and the remote server for
                ' each database.
                MobileUtil.SetLocalType(FwkConst.LocalType.Server, OfficeUser())
                Assert.Equal("1", Reg("SystemInfo", "LocalType"))
                Assert.Equal("/srv/epap/", Reg("SystemInfo", "ePAPFolder"))
                Assert.All(dbs, Sub(db) Assert.Equal({"srv01\Pap05", "srv01\Pap05"}, {Reg("DataBase\" & db, "Server"), connected(db)}))
            End Sub)
    End Sub

End Class
