Imports System.Net
Imports Jalnorex.Pap05.Framework.UI.SmartUpdate
Imports Jalnorex.Pap05.Framework.UI.HirobaWebService
Imports Jalnorex.Pap05.Framework.UI.Tnes.WebService
Imports Xunit

''' <summary>The SOAP services of the web stand-in (scripts/env.d/30-web.sh), called through the proxies of part 004.</summary>
Public Class SoapServicesTests
    Private Const Base As String = "http://127.0.0.1:18080/"

    <Fact>
    Public Sub NewsListsThePublishedNoticesOfTheGroupNewestFirst()
        ' Each proxy is pointed at the local service through its Url. Later tests do the same.
        Dim ws As New DownloadManager With {.Url = Base & "NetNavi/DownloadService/webService/DownloadManager.asmx"}
        Dim ctx As New ContextData With {.Local = New LocalData}
        Dim res = ws.GetNewsInfoCloud(ctx, New DataSet, "50", True, "0", True, False)
        Assert.True(res.ResultData.IsSuccess)
        ' Only N0003 and N0001 come back, newest first, so any other notice is excluded.
        Dim rows = res.Ds.Tables("C_DwldNewsShow").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NewsID"))).ToArray()
        Assert.Equal({"N0003", "N0001"}, rows)
        ' The returned DataSet keeps UpdateTime typed as Date, not as text.
        Assert.IsType(Of Date)(res.Ds.Tables("C_DwldNewsShow").Rows(0)("UpdateTime"))
    End Sub

    <Fact>
    Public Sub ShareBoxFileIsListedAndRestoredForFtp()
        Dim ws As New OazukariWebService With {.Url = Base & "webservice/oazukariwebservice.asmx"}
        ' MessageType 0 means the login succeeded. FtpInfo holds the user, password and host
        ' separated by '~', used below as ftp(0), ftp(1) and ftp(2).
        Dim login = ws.Login_V2_L("hiroba01", "hiroba-pass1", "3", "K0001", "1")
        Assert.Equal(0, login.MessageType)
        Dim ftp = login.FtpInfo.Split("~"c)
        Dim folders = ws.GetFolderList_V2_L(login.Ticket, "3", "K0001")
        Dim files = ws.GetFileList_V2_L(New FileSearchRequestEx With {.Ticket = login.Ticket, .FolderID = folders.FolderDetails(0).FolderID}, "K0001")
        Dim csv = files.FileDetails.Single(Function(f) f.FileName = "invoice-2024-10.csv")
        ' Restore places the chosen file on the FTP server and returns the name under which it can
        ' be fetched.
        Dim restored = ws.Restore_V2_L(login.Ticket, folders.FolderDetails(0).FolderID, csv.FileID, "K0001")
        Assert.Equal(0, restored.MessageType)
        Dim request = DirectCast(WebRequest.Create("ftp://" & ftp(2) & "/" & restored.FileNameFTP), FtpWebRequest)
        request.Credentials = New NetworkCredential(ftp(0), ftp(1))
        Using response = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
            Dim body = reader.ReadToEnd()
            ' FileSize must equal the UTF-8 byte count of the downloaded text, which checks that
            ' the whole file was served.
            Assert.Equal(csv.FileSize, System.Text.Encoding.UTF8.GetByteCount(body))
            Assert.Contains("売上高", body)
        End Using
    End Sub

    <Fact>
    Public Sub ShareBoxRefusesAWrongPasswordAndAForeignTicket()
        Dim ws As New OazukariWebService With {.Url = Base & "webservice/oazukariwebservice.asmx"}
        Dim login = ws.Login_V2_L("hiroba01", "wrong", "3", "K0001", "1")
        ' A wrong password gives MessageType 1 with ERR_MISS_LOGIN. An unknown ticket gives
        ' ERR_MISS_TICKET.
        Assert.Equal(1, login.MessageType)
        Assert.Equal("ERR_MISS_LOGIN", login.MessageCode)
        Assert.Equal("ERR_MISS_TICKET", ws.GetFolderList_V2_L("no-such-ticket", "3", "K0001").MessageCode)
    End Sub

    <Fact>
    Public Sub ClientSetIsReadBackAndTheChargeIsNotUnlimited()
        Dim auth As New Attestation.attestation With {.Url = Base & "webservice/login/attestation.asmx"}
        ' A wrong password yields a non-empty ErrorCode. checkAttestationKey answers an empty
        ' string for the valid key.
        Assert.NotEqual("", auth.getAttestationKey("yk-office01", "wrong").ErrorCode)
        Dim key = auth.getAttestationKey("yk-office01", "yk-pass1").AttestationKey
        Assert.Equal("", auth.checkAttestationKey(key))

        Dim charge As New ChargeProvider.chargeProvider With {.Url = Base & "webservice/chargeprovider/chargeProvider.asmx"}
        ' The contract's member charge row must hold "0" as its VALUE.
        Assert.Equal("0", charge.getContract(key, "XY013100").MemberCharge.Tables(0).Rows(0)("VALUE"))

        Dim op As New ClientOperator.clientOperator With {.Url = Base & "webservice/clientoperator/clientOperator.asmx"}
        Dim ds As New DataSet
        Dim t = ds.Tables.Add("T_CAF_CLIENT_M")
        ' PROCESS_ORDER is the only Integer column, because the error record is matched back by
        ' it.
        For Each c In {"PROCESS_ORDER", "PROCESS_KBN", "CLIENT_ID", "EXTERNAL_ID", "CLIENT_NAME"}
            t.Columns.Add(c, If(c = "PROCESS_ORDER", GetType(Integer), GetType(String)))
        Next
        t.Rows.Add(1, "A", Nothing, "K0042", "株式会社テスト")
        ' The second row has an empty name. It is the one reported in ERROR_RECORD by its
        ' PROCESS_ORDER, 2.
        t.Rows.Add(2, "A", Nothing, "K0043", "")
        Dim res = op.setClient("1", key, ds)
        Assert.Equal(2, res.ErrorRecord.Tables("ERROR_RECORD").Rows(0)("PROCESS_ORDER"))
        ' ADDITIONAL_RESULT maps each EXTERNAL_ID to the CLIENT_ID assigned to it. That ID then
        ' finds the stored name in the list read back.
        Dim id = res.Data.Tables("ADDITIONAL_RESULT").Select("EXTERNAL_ID='K0042'")(0)("CLIENT_ID")
        Dim list = op.getClientList("1", key).Data.Tables("T_CAF_CLIENT_M")
        Assert.Equal("株式会社テスト", list.Select("CLIENT_ID='" & CStr(id) & "'")(0)("CLIENT_NAME"))
    End Sub
End Class
