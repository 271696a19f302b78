Imports System.IO
Imports System.Net
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

''' <summary>
''' The web-service clients of part 004 against the web stand-ins (scripts/env.d/30-web.sh): portal URLs, the
''' Yurikago client linkage and its charge, the ShareBox list and download, and FTP transfers.
''' </summary>
Public Class WebClientTests

    ''' <summary>
    ''' Runs before each test, so every test starts with no open forms and fresh controller
    ''' singletons.
    ''' </summary>
    Public Sub New()
        StartLikeTheProgram()
    End Sub

    ''' <summary>
    ''' Base address of the web service, set in the registry by the linkage test.
    ''' </summary>
    Private Const YurikagoUrl As String = "http://127.0.0.1:18080/webservice/"

    ''' <summary>
    ''' The FTP password is read from a file in the directory named by WEB_STATE, and the address
    ''' includes a non-default port.
    ''' </summary>
    Private Shared Function FtpUser() As HirobaWebDataClass.UserClass
        Dim user As New HirobaWebDataClass.UserClass(HirobaWebCommonConst.AppMode.SHARE_BOX)
        user.userId_FTP = "webftp"
        user.password_FTP = File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("WEB_STATE"), "ftp.pw")).Trim()
        user.ipAddress = "127.0.0.1:2121"
        Return user
    End Function

    <Fact>
    Public Sub PortalLoginUrlCarriesTheMemberAndThePage()
        ' With a member ID and password, auto-login is on, and the login URL carries the member,
        ' the credentials and the target page built from the last two arguments.
        Dim ctx = New YurikagoUtil().GetDwldHirobaInfoContext("hiroba01", "hiroba-pass1", "news/1", "http://127.0.0.1:18080/news/1", "HirobaLogin", "Tsudoi")
        Assert.True(ctx.IsAutoLogin)
        Assert.Equal("http://127.0.0.1:18080/hiroba/login?tenantId=jalnorex&memberId=hiroba01&password=hiroba-pass1" &
                     "&href=http://127.0.0.1:18080/hiroba/tsudoi?pmu=news/1&authenticated=news/1", ctx.AutoLoginUrl)
        ' Without credentials, auto-login is off.
        Assert.False(New YurikagoUtil().GetDwldHirobaInfoContext("", "", "news/1", "", "HirobaLogin", "Tsudoi").IsAutoLogin)
    End Sub

    <Fact>
    Public Sub ClientLinkageSendsTheClientAndTheChargeStaysLimitedUntilContracted()
        ' The office's linkage ID and stored password value are set for the linkage calls; both
        ' are cleared in the Finally.
        RunSql("Pap05DB", "UPDATE M_FwkSystemInfo SET KomonsakiRenkeiID = 'yk-office01', KomonsakiRenkeiPassword = 'ScbRh1ZtLGdn0hXQgTmqvp==' WHERE JimushoID = 'Jalnorex00'")
        ' The client's linkage row starts with status '0' and update type '1'.
        RunSql("Pap05DB", "INSERT INTO M_CmmKomonsakiRenkei (JimushoID, KomonsakiID, KomonsakiRenkeiStatus, UpdateKbn, UpdateTime) VALUES ('Jalnorex00', '00001', '0', '1', '2025-04-01')")
        Try
            ' The proxy value is removed, so the requests go straight to the local service.
            WithRegistry({New String() {"SystemInfo", "YurikagoWebServiceUrl", YurikagoUrl}, New String() {"SystemInfo", "ProxyServer", Nothing}},
                Sub()
                    Dim yurikago As New YurikagoUtil
                    Assert.NotEqual("", yurikago.GetAttestationKey(OfficeUser()))
                    ' Until a contract exists, the client count is expected to stay limited.
                    Assert.False(yurikago.IsYurikagoKomonsakiUnlimited(OfficeUser()))
                    ' UpdateKbn "A" sends the client, and exactly one result is expected, whose
                    ' client number is written back to the linkage row.
                    Dim linked = yurikago.YurikagoKomonsakiUpdate(OfficeUser(), {New YurikagoUpdateData With {.KomonsakiID = "00001", .UpdateKbn = "A"}})
                    Dim clientNo = linked.Single().YurikagoClientNo
                    Assert.Equal(clientNo, CStr(RunSql("Pap05DB", "SELECT YurikagoClientNo FROM M_CmmKomonsakiRenkei WHERE JimushoID = 'Jalnorex00' AND KomonsakiID = '00001'")))
                    ' The service's client list is filtered by the returned number, so the row
                    ' checked is the one this call created.
                    Dim sent = yurikago.GetYurikagoKomonsakiList(OfficeUser()).Tables("T_CAF_CLIENT_M").Select("CLIENT_ID = '" & clientNo & "'").Single()
                    ' CORPORATE is the client's HojinKojinKbn as YurikagoUtil sends it (the seed's 0 for this company)
                    Assert.Equal({"00001", "株式会社サンプル商事", "0"}, {sent("EXTERNAL_ID"), sent("CLIENT_NAME"), sent("CORPORATE")})
                End Sub)
        Finally
            RunSql("Pap05DB", "DELETE FROM M_CmmKomonsakiRenkei WHERE JimushoID = 'Jalnorex00' AND KomonsakiID = '00001'")
            RunSql("Pap05DB", "UPDATE M_FwkSystemInfo SET KomonsakiRenkeiID = NULL, KomonsakiRenkeiPassword = NULL WHERE JimushoID = 'Jalnorex00'")
        End Try
    End Sub

    <Fact>
    Public Sub ShareBoxListsTheClientsFilesAndDownloadsOneByFtp()
        ' The trailing separator is kept because the registry value is used as a folder prefix.
        Dim install = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(install, "ePAP", "Tools", "JalnorexShareBox"))
        ' The ini file sets the transfer protocol that the ShareBox download uses.
        File.WriteAllText(Path.Combine(install, "ePAP", "Tools", "JalnorexShareBox", "system.ini"), "[FTP]" & vbCrLf & "Protocol=ftp://" & vbCrLf)
        Try
            WithRegistry({New String() {"InstallInfo", "InstallPosition", install}},
                Sub()
                    Dim yurikago As New YurikagoUtil
                    Using answer As New DialogAnswer(DialogResult.OK)
                        ' A wrong password returns Nothing and shows exactly one dialog, which the
                        ' watcher answers with OK.
                        Assert.Null(yurikago.GetShareBoxList(OfficeUser(), "hiroba01", "wrong", "K0001", ""))
                        Assert.Contains("顧問先BOXにログインできませんでした。", answer.Texts.Single())
                    End Using
                    Dim list = yurikago.GetShareBoxList(OfficeUser(), "hiroba01", "hiroba-pass1", "K0001", "csv").Tables("C_ShareBoxListDataTable")
                    Dim row = list.Rows.Cast(Of DataRow)().Single()
                    Assert.Equal("10月分請求データ", row("FileTitle"))
                    Dim target = Path.Combine(install, "down", "invoice.csv")
                    ' The download is expected to return a positive result and write a file the
                    ' same size as the list reports.
                    Assert.True(yurikago.ShareBoxDownLoad(OfficeUser(), "K0001", CStr(row("Ticket")), CStr(row("FolderID")), CStr(row("FileID")), target) > 0)
                    Assert.Equal(CLng(row("FileSize")), New FileInfo(target).Length)
                    Assert.Contains("売上高", File.ReadAllText(target))
                End Sub)
        Finally
            Directory.Delete(install, True)
        End Try
    End Sub

    <Fact>
    Public Sub FtpClientUploadsAFileAndDownloadsItBack()
        Dim work = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(work)
        ' The file name is taken from the random directory name, so separate runs do not clash on
        ' the server.
        Dim name = "up-" & Path.GetFileName(work) & ".txt"
        File.WriteAllText(Path.Combine(work, name), "顧問先BOXへのアップロード")
        Dim completed As Integer = 0
        Try
            Dim client As New HirobaWebFtpClient(FtpUser())
            ' The handler counts completion events, and a single upload is expected to raise
            ' exactly one.
            AddHandler client.OnFtpCompleteEventHandler, Sub(s, e) completed += 1
            ' Upload is expected to return the number of bytes sent, equal to the file's length.
            Assert.Equal(New FileInfo(Path.Combine(work, name)).Length, client.Upload(Path.Combine(work, name)))
            Assert.Equal(1, completed)
            Dim back = Path.Combine(work, "back")
            Directory.CreateDirectory(back)
            ' A new client is used for the download, so no state carries over from the upload.
            Assert.True(New HirobaWebFtpClient(FtpUser()).DownLoad(back, name) > 0)
            Assert.Equal("顧問先BOXへのアップロード", File.ReadAllText(Path.Combine(back, name)))
        Finally
            Dim user = FtpUser()
            Dim delete = CType(WebRequest.Create("ftp://" & user.ipAddress & "/" & name), FtpWebRequest)
            delete.Method = WebRequestMethods.Ftp.DeleteFile
            delete.Credentials = New NetworkCredential(user.userId_FTP, user.password_FTP)
            ' The delete runs in the Finally and ignores WebException, so cleanup goes on even
            ' when the upload never created the file.
            Try
                delete.GetResponse().Close()
            Catch ex As WebException
            End Try
            Directory.Delete(work, True)
        End Try
    End Sub

End Class
