' Stand-in for the e-PAP cloud Web API that Library's CloudUtil calls (contract at the top of CloudUtil.vb): JSON
' POSTs under any base URL (CommonApiUrl, IconInfoApiUrl), answered from data/cloud.xml, and server files under
' <base>/Files/ from data/files/. Cloud sign-in is a plain stand-in: the users and groups of cloud.xml, a key per
' login; LoginGroup names this machine's SQL Server stand-in (stubs/SqlServer/settings.ini) with its password
' encrypted as the clients decrypt it, and carries no licence (License stays unset, so the DB's own stands).
' Maintenance follows the schedule a run writes to <state folder>/maintenance ("<start> <end>", ISO dates; none = normal).
Imports System.Net
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module CloudApi
    ''' <summary>Logged-in users: AuthKey → UserID.</summary>
    Private ReadOnly Sessions As New Dictionary(Of String, String)

    Sub Answer(ctx As HttpListenerContext, urlPath As String, body As String)
        Dim i = urlPath.IndexOf("/Files/", StringComparison.OrdinalIgnoreCase)
        If i >= 0 Then
            ServeFile(ctx, Path.Combine(DataDir, "files", Uri.UnescapeDataString(urlPath.Substring(i + 7))))
            Return
        End If
        Dim req = If(body = "", New JObject, JObject.Parse(body))
        Dim data = Server.Data("cloud.xml", XNamespace.None)
        Dim action = String.Join("/", urlPath.Split("/"c).Reverse().Take(2).Reverse())
        Dim result As Object
        SyncLock Gate
            Select Case action
                Case "Login/Login" : result = Login(data, req)
                Case "Login/LoginGroup" : result = LoginGroup(data, req)
                Case "Login/Logout"
                    Dim keys = Sessions.Where(Function(s) s.Value = Text(req, "UserID")).Select(Function(s) s.Key).ToList()
                    keys.ForEach(Sub(k) Sessions.Remove(k))
                    result = Code(If(keys.Count > 0, "00", "10"), If(keys.Count > 0, "", "ログインしていません。"))
                Case "Maintenance/GetMaintenanceInfo" : result = Maintenance()
                Case "Corp/GetCorpList" : result = CorpList(data, req)
                Case "Notices/GetImportantNotices" : result = Notices(data, req)
                Case Else
                    Reply(ctx, 404, "text/plain", urlPath)
                    Return
            End Select
        End SyncLock
        Reply(ctx, 200, "application/json; charset=utf-8", JsonConvert.SerializeObject(result))
    End Sub

    Private Function Text(req As JObject, name As String) As String
        Return If(req(name)?.ToString(), "")
    End Function

    Private Function Code(returnCode As String, message As String) As Object
        Return New With {.ReturnCode = returnCode, .ReturnMessage = message}
    End Function

    Private Function Login(data As XElement, req As JObject) As Object
        Dim user = data.<User>.FirstOrDefault(Function(u) u.<UserID>.Value = Text(req, "UserID") AndAlso u.<Password>.Value = Text(req, "Password"))
        If user Is Nothing Then Return Code("10", "ユーザーIDまたはパスワードが正しくありません。")
        Dim key = Guid.NewGuid().ToString("N")
        Sessions(key) = user.<UserID>.Value
        Return New With {.ReturnCode = "00", .ReturnMessage = "", .AuthKey = key, .GroupID = user.<GroupID>.Value,
            .Groups = From g In data.<Group> Where user.<GroupID>.Any(Function(id) id.Value = g.<GroupID>.Value)
                      Select New With {.GroupID = g.<GroupID>.Value, .GroupName = g.<GroupName>.Value, .GroupNameRuby = g.<GroupNameRuby>.Value,
                                       .GroupKbn = g.<GroupKbn>.Value, .EnterpriseKbn = g.<EnterpriseKbn>.Value, .ClosingMonth = g.<ClosingMonth>.Value}}
    End Function

    Private Function LoginGroup(data As XElement, req As JObject) As Object
        Dim userID As String = Nothing
        If Not Sessions.TryGetValue(Text(req, "AuthKey"), userID) Then Return Code("10", "ログインしていません。")
        Dim groupID = Text(req, "GroupID")
        If Not data.<User>.Any(Function(u) u.<UserID>.Value = userID AndAlso u.<GroupID>.Any(Function(g) g.Value = groupID)) Then
            Return Code("20", "このグループにはログインできません。")
        End If
        Dim group = data.<Group>.First(Function(g) g.<GroupID>.Value = groupID)
        Dim sql = File.ReadAllLines(Path.Combine(DataDir, "..", "..", "SqlServer", "settings.ini")).Where(Function(l) l.Contains("=") AndAlso Not l.StartsWith("#")).
            ToDictionary(Function(l) l.Substring(0, l.IndexOf("="c)), Function(l) l.Substring(l.IndexOf("="c) + 1).Trim())
        Return New With {.ReturnCode = "00", .ReturnMessage = "", .DbServer = sql("ListenAddress") & "," & sql("ListenPort"),
            .Pap05dbName = group.<Pap05dbName>.Value, .Pap05logdbName = group.<Pap05logdbName>.Value, .NMDBName = group.<NMDBName>.Value,
            .NMLogDBName = group.<NMLogDBName>.Value, .ShareDBName = group.<ShareDBName>.Value, .DbUserID = sql("SqlUser"), .DbPassword = Encrypt(sql("SqlPassword")),
            .Users = From u In data.<User> Where u.<GroupID>.Any(Function(g) g.Value = groupID)
                     Select New With {.UserID = u.<UserID>.Value, .InternalID = u.<InternalID>.Value, .UserName = u.<UserName>.Value,
                                      .UserNameRyakusyo = u.<UserNameRyakusyo>.Value, .AdminiPermission = CBool(u.<AdminiPermission>.Value),
                                      .KomonsakiUserKbn = CBool(u.<KomonsakiUserKbn>.Value), .KeiriSystemKbn = u.<KeiriSystemKbn>.Value,
                                      .KomonsakiPermissionFlg = CBool(u.<KomonsakiPermissionFlg>.Value), .FuncPermissionFlg = CBool(u.<FuncPermissionFlg>.Value),
                                      .Represent = CBool(u.<Represent>.Value)}}
    End Function

    ''' <summary>
    ''' The data format of the cloud DB password: DES-CBC, key and IV the UTF-8 bytes of the clients' key literal
    ''' folded to 8 bytes with XOR, PKCS7, Base64 (what Strings.DecryptString and ScanSnapDataLogic.DecryptString read).
    ''' </summary>
    Private Function Encrypt(plain As String) As String
        Dim key(7) As Byte
        Dim source = System.Text.Encoding.UTF8.GetBytes("<DECRYPTION_KEY>")
        For n = 0 To source.Length - 1
            key(n Mod 8) = key(n Mod 8) Xor source(n)
        Next
        Using des As New DESCryptoServiceProvider With {.Key = key, .IV = key}
            Dim bytes = System.Text.Encoding.UTF8.GetBytes(plain)
            Return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function

    ''' <summary>Status from the scheduled window: announced (1) before it, under way (2) in it, minutes to its next edge.</summary>
    Private Function Maintenance() As Object
        Dim file = Path.Combine(StateDir, "maintenance")
        Dim window = If(IO.File.Exists(file), IO.File.ReadAllText(file).Split({" "c, ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries), {})
        If window.Length < 2 OrElse Date.Now >= CDate(window(1)) Then Return New With {.ReturnCode = "00", .ReturnMessage = "", .Status = 0}
        Dim startDate = CDate(window(0)), endDate = CDate(window(1))
        Dim started = Date.Now >= startDate
        Return New With {.ReturnCode = "00", .ReturnMessage = "", .Status = If(started, 2, 1), .StartDate = startDate, .EndDate = endDate,
                         .RemainingTime = CInt(Math.Ceiling(((If(started, endDate, startDate)) - Date.Now).TotalMinutes))}
    End Function

    ''' <summary>Corporations whose name and address contain the words given and whose number starts with the one given; at most 100 listed.</summary>
    Private Function CorpList(data As XElement, req As JObject) As Object
        Dim name = Text(req, "Name"), number = Text(req, "CorporateNumber"), address = Text(req, "Address")
        If name & number & address = "" Then Return Code("99", "検索条件を入力してください。")
        Dim found = data.<Corporate>.Where(Function(c) c.<Name>.Value.Contains(name) AndAlso c.<CorporateNumber>.Value.StartsWith(number) AndAlso
                                                      (c.<Address>.Value & c.<AddressOutside>.Value).Contains(address)).ToList()
        If found.Count = 0 Then Return Code("20", "")
        Return New With {.ReturnCode = "00", .ReturnMessage = "", .AllCount = found.Count,
            .CorporateNumbers = From c In found.Take(100) Select New With {.CorporateNumber = c.<CorporateNumber>.Value, .Name = c.<Name>.Value,
                                                                           .Address = c.<Address>.Value, .AddressOutside = c.<AddressOutside>.Value}}
    End Function

    ''' <summary>Important notices published (any, in test mode) for the caller's system kind and for a subsystem it holds.</summary>
    Private Function Notices(data As XElement, req As JObject) As Object
        Dim held = If(req("FwkSystemControlList"), New JArray).Select(Function(s) Text(CType(s, JObject), "SubSystemID")).ToList()
        Dim testMode = Text(req, "TestMode") = "True"
        Return New With {.ReturnCode = "00", .ReturnMessage = "",
            .JuyoInfoList = From n In data.<Notice>
                            Where (testMode OrElse CDate(n.<PublicDateFrom>.Value) <= Date.Now) AndAlso
                                  (n.<ePAPSystemKbn>.Value = "" OrElse n.<ePAPSystemKbn>.Value = Text(req, "ePAPSystemKbn")) AndAlso
                                  (n.<SubSystemID>.Value = "" OrElse held.Contains(n.<SubSystemID>.Value))
                            Select New With {.PublicDateFrom = CDate(n.<PublicDateFrom>.Value), .ShogaiKbn = CBool(n.<ShogaiKbn>.Value)}}
    End Function

    ''' <summary>HEAD or GET of a server file: 200 with Last-Modified and Content-Length, 404 when it is not there.</summary>
    Private Sub ServeFile(ctx As HttpListenerContext, localPath As String)
        If Not File.Exists(localPath) Then
            Reply(ctx, 404, "text/plain", "")
            Return
        End If
        ctx.Response.AddHeader("Last-Modified", File.GetLastWriteTimeUtc(localPath).ToString("R"))
        ctx.Response.ContentLength64 = New FileInfo(localPath).Length
        If ctx.Request.HttpMethod <> "HEAD" Then
            Using f = File.OpenRead(localPath)
                f.CopyTo(ctx.Response.OutputStream)
            End Using
        End If
        ctx.Response.Close()
    End Sub
End Module
