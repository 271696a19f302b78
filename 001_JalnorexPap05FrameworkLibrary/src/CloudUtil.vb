' e-PAP クラウドの Web API の呼び出し。
'
' 取り決め (Web API の代役はこれに従います):
' - 基底 URL B はレジストリ SystemInfo\CommonApiUrl (末尾の "/" は除く)。タイムアウトは SystemInfo\CloudApiRequestTimeout (秒、
'   未設定なら 100)。RegUtil.ForceCloud のときは ePAPCloud の枝から読みます。
' - JSON の呼び出しはすべて POST、Content-Type application/json (UTF-8)。応答はモデルの JSON で、項目名はプロパティ名のまま、
'   日付は ISO 8601、列挙は数値 (MaintenanceStatus: 0 なし、1 予告中、2 実施中) です。ReturnCode "00" が成功です。
'     POST B/Login/Login                    {"UserID","Password"}                     -> LoginModel
'     POST B/Login/LoginGroup               {"AuthKey","GroupID"}                     -> LoginGroupModel
'     POST B/Login/Logout                   {"UserID"}                                -> {"ReturnCode","ReturnMessage"}
'     POST B/Maintenance/GetMaintenanceInfo {}                                        -> MaintenanceModel
'     POST B/Corp/GetCorpList               {"Name","CorporateNumber","Address"}      -> CorporateNumberListModel
'     POST (呼び出し元が渡す URL: SystemInfo\IconInfoApiUrl の /icon/geticonlist を /Notices/GetImportantNotices にしたもの)
'                                           JuyoInfoModel                             -> InfoResultModel
' - ファイル: サーバのファイルは B/Files/ の下の URL です (Help/、Application2/、Crf/、Update/)。クラウド端末の
'   SystemInfo\ePAPFolder にも B/Files/ を設定します。HEAD と GET に、あれば 200 (Last-Modified と Content-Length 付き)、
'   なければ 404 を返します。
Imports System.Net
Imports System.Text
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.EpapCloud.CommonWebapi.Model
Imports Newtonsoft.Json

''' <summary>
''' e-PAP クラウドの Web API を JSON で呼び出します。
''' </summary>
Public Class CloudUtil

    ''' <summary>True のときは EPAPCLOUD.EXE でなくてもクラウドとして動きます。</summary>
    Public Shared Property ForceCloud As Boolean

    ''' <summary>
    ''' The registry is read again on every access. Trailing slashes are trimmed so callers can
    ''' append paths that begin with "/" without producing a double slash.
    ''' </summary>
    Private Shared ReadOnly Property BaseUrl As String
        Get
            Return RegUtil.GetSettingString("CommonApiUrl", "SystemInfo").TrimEnd("/"c)
        End Get
    End Property

    ''' <summary>サーバのファイルの URL の基底 (B/Files/)</summary>
    Public Shared ReadOnly Property FilesUrl As String
        Get
            ' A base of "B/" is trimmed to "B" and becomes "B/Files/". This is the prefix under
            ' which server files live.
            Return BaseUrl & "/Files/"
        End Get
    End Property

    ''' <summary>
    ''' HttpWebRequest.Timeout takes milliseconds, so the seconds setting is multiplied by 1000. A
    ''' zero or negative setting falls back to 100 seconds. For example, 30 gives 30000 and 0 gives
    ''' 100000.
    ''' </summary>
    Private Shared Function Timeout() As Integer
        Dim seconds As Integer = RegUtil.GetSettingInteger("CloudApiRequestTimeout", "SystemInfo")
        Return If(seconds > 0, seconds, 100) * 1000
    End Function

    ''' <summary>
    ''' Every JSON API call goes through here. The body is serialized with Json.NET, sent as UTF-8,
    ''' and the whole response text is deserialized into T. Nothing is caught, so connection
    ''' failures and non-success HTTP statuses reach the caller as WebException.
    ''' </summary>
    Private Shared Function Post(Of T)(ByVal url As String, ByVal body As Object) As T
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/json; charset=utf-8"
        request.Timeout = Timeout()
        Dim data As Byte() = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(body))
        ' The body must be fully written and the request stream closed before GetResponse actually
        ' sends the request.
        Using stream As IO.Stream = request.GetRequestStream()
            stream.Write(data, 0, data.Length)
        End Using
        Using response As WebResponse = request.GetResponse()
            Using reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Return JsonConvert.DeserializeObject(Of T)(reader.ReadToEnd())
            End Using
        End Using
    End Function

    Public Function Login(ByVal userID As String, ByVal password As String) As LoginModel
        Return Post(Of LoginModel)(BaseUrl & "/Login/Login", New With {.UserID = userID, .Password = password})
    End Function

    Public Function LoginGroup(ByVal authKey As String, ByVal groupID As String) As LoginGroupModel
        Return Post(Of LoginGroupModel)(BaseUrl & "/Login/LoginGroup", New With {.AuthKey = authKey, .GroupID = groupID})
    End Function

    ''' <summary>ログアウトします。成功 ("00") なら True です。</summary>
    Public Function Logout(ByVal userID As String) As Boolean
        ' The response is read as a LoginModel only to inspect ReturnCode. Any code other than
        ' "00" gives False.
        Return Post(Of LoginModel)(BaseUrl & "/Login/Logout", New With {.UserID = userID}).ReturnCode = "00"
    End Function

    Public Function GetMaintenanceInfo() As MaintenanceModel
        ' An empty object serializes to "{}", which is the body this endpoint takes.
        Return Post(Of MaintenanceModel)(BaseUrl & "/Maintenance/GetMaintenanceInfo", New Object())
    End Function

    Public Function GetCorpList(ByVal name As String, ByVal corporateNumber As String, ByVal address As String) As CorporateNumberListModel
        Return Post(Of CorporateNumberListModel)(BaseUrl & "/Corp/GetCorpList", New With {.Name = name, .CorporateNumber = corporateNumber, .Address = address})
    End Function

    ''' <summary>
    ''' Unlike the other calls, the URL comes from the caller, and the model object itself is the
    ''' JSON body.
    ''' </summary>
    Public Function GetJuyoInfoList(ByVal model As JuyoInfoModel, ByVal url As String) As InfoResultModel
        Return Post(Of InfoResultModel)(url, model)
    End Function

    ''' <summary>この端末がネットワークにつながっているかを返します。</summary>
    Public Function CheckAccessCertify() As Boolean
        ' This only asks the OS whether any network interface is up. No request is sent to the
        ' server.
        Return NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function

    ''' <summary>path (サーバの URL か端末のパス) のファイルがあるかを返します。</summary>
    Public Function CloudFileExists(ByVal path As String) As Boolean
        ' For a URL this costs a HEAD request, and only a 404 counts as missing. Other HTTP errors
        ' and timeouts throw.
        Return GetTimeStamp(path).HasValue
    End Function

    ''' <summary>
    ''' サーバの URL のファイルを InstallPosition &amp; "ePAPCloud\Cache\" の下 (URL のパスと同じ階層) にダウンロードし、
    ''' 更新日時をサーバに合わせて、その端末のパスを返します。端末のパスはそのまま返します。
    ''' </summary>
    Public Function FileDownload(ByVal path As String) As String
        ' Local paths skip downloading entirely, so callers can pass either kind of path.
        If Not IsUrl(path) Then Return path
        ' Backslashes are turned into slashes so paths joined with Windows separators still parse
        ' as URLs.
        Dim uri As New Uri(path.Replace("\", "/"))
        ' The cache mirrors the decoded URL path under InstallPosition. For example, a URL path of
        ' "/Files/Help/a.pdf" becomes ePAPCloud\Cache\Files\Help\a.pdf under the install folder.
        Dim local As String = IO.Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud", "Cache",
                                              Uri.UnescapeDataString(uri.AbsolutePath).TrimStart("/"c).Replace("/"c, IO.Path.DirectorySeparatorChar))
        ' CreateDirectory does nothing if the folder already exists, so repeated downloads into
        ' the same folder work.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(local))
        Dim request As HttpWebRequest = CType(WebRequest.Create(uri), HttpWebRequest)
        request.Timeout = Timeout()
        Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            ' File.Create overwrites any earlier cached copy.
            Using file As IO.FileStream = IO.File.Create(local)
                response.GetResponseStream().CopyTo(file)
            End Using
            ' The timestamp is set after the file stream is closed; closing it later would
            ' overwrite the time again. This makes GetTimeStamp on the cached file return the
            ' server's Last-Modified.
            IO.File.SetLastWriteTime(local, response.LastModified)
        End Using
        Return local
    End Function

    ''' <summary>ファイルの更新日時。ないときは Nothing です。</summary>
    Friend Shared Function GetTimeStamp(ByVal path As String) As Date?
        ' The explicit CType keeps the If expression typed as Date?. Without it, Nothing would
        ' turn into Date.MinValue instead of a missing value.
        If Not IsUrl(path) Then Return If(IO.File.Exists(path), IO.File.GetLastWriteTime(path), CType(Nothing, Date?))
        Dim info As Tuple(Of Date, Long) = Head(path)
        Return If(info Is Nothing, CType(Nothing, Date?), info.Item1)
    End Function

    ''' <summary>ファイルの大きさ (バイト)。ないときは -1 です。</summary>
    Friend Shared Function GetLength(ByVal path As String) As Long
        ' Local files report their size and URLs report the HEAD Content-Length. -1 marks a file
        ' that does not exist.
        If Not IsUrl(path) Then Return If(IO.File.Exists(path), New IO.FileInfo(path).Length, -1L)
        Dim info As Tuple(Of Date, Long) = Head(path)
        Return If(info Is Nothing, -1L, info.Item2)
    End Function

    Private Shared Function IsUrl(ByVal path As String) As Boolean
        ' Only http and https prefixes, in any letter case, count as URLs. Nothing and every other
        ' string are handled as local paths.
        Return path IsNot Nothing AndAlso (path.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse path.StartsWith("https://", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>URL に HEAD を送り、更新日時と大きさを返します。404 なら Nothing です。</summary>
    Private Shared Function Head(ByVal path As String) As Tuple(Of Date, Long)
        Dim request As HttpWebRequest = CType(WebRequest.Create(path.Replace("\", "/")), HttpWebRequest)
        request.Method = "HEAD"
        request.Timeout = Timeout()
        ' Only a 404 becomes Nothing. Timeouts, other status codes and connection failures still
        ' throw to the caller.
        Try
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Return Tuple.Create(response.LastModified, response.ContentLength)
            End Using
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso
                                     CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
            Return Nothing
        End Try
    End Function

End Class
