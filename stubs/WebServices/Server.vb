' Stand-in for the outside web servers the framework's clients call: the cloud Web API (JSON, CloudApi.vb)
' and the DownloadManager, Oazukari (ShareBox) and Yurikago SOAP 1.1 services (DownloadManager.vb,
' Oazukari.vb, Yurikago.vb). One HttpListener on a loopback prefix; the operations the clients call, answered
' from the stand-in's data folder and from what clients sent before. Files it serves by FTP go to the FTP
' root in the state folder (vsftpd, started by scripts/env.d/30-web.sh).
' net48 run by Mono like every other part, so the DataSets inside SOAP answers are written by the same
' System.Data that reads them on the client side.
' Usage: mono WebServices.exe <prefix> <data folder> <state folder> <ftp user> <ftp host:port>
' (the FTP user's password is read from <state folder>/ftp.pw)
Imports System.Net
Imports System.Threading
Imports <xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">

Module Server
    ''' <summary>The stand-in's own data (stubs/WebServices/data).</summary>
    Friend DataDir As String
    ''' <summary>What a run sets (maintenance status) and what is served by FTP (ftp/).</summary>
    Friend StateDir As String
    ''' <summary>The FTP account handed out to ShareBox clients: user~password~host:port.</summary>
    Friend FtpInfo As String
    ''' <summary>Guards the in-memory state of the services.</summary>
    Friend ReadOnly Gate As New Object

    Sub Main(args As String())
        DataDir = args(1)
        StateDir = args(2)
        FtpInfo = args(3) & "~" & File.ReadAllText(Path.Combine(StateDir, "ftp.pw")).Trim() & "~" & args(4)
        Dim listener As New HttpListener
        listener.Prefixes.Add(args(0))
        listener.Start()
        Do
            Dim ctx = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Handle(ctx))
        Loop
    End Sub

    Private Sub Handle(ctx As HttpListenerContext)
        Try
            Dim urlPath = ctx.Request.Url.AbsolutePath
            Dim body = New StreamReader(ctx.Request.InputStream, Text.Encoding.UTF8).ReadToEnd()
            If urlPath.EndsWith(".asmx", StringComparison.OrdinalIgnoreCase) Then
                Soap(ctx, Path.GetFileNameWithoutExtension(urlPath).ToLowerInvariant(), body)
            ElseIf urlPath.StartsWith("/control/contract", StringComparison.OrdinalIgnoreCase) Then
                ' test-only: a test's own call sets the billing contract (Yurikago chargeProvider)
                Yurikago.SetContract(ctx.Request.QueryString("product"), ctx.Request.QueryString("value"))
                Reply(ctx, 200, "text/plain", "")
            Else
                CloudApi.Answer(ctx, urlPath, body)
            End If
        Catch ex As Exception
            Try
                Reply(ctx, 500, "text/plain", ex.Message)
            Catch gone As Exception  ' the client has gone: nothing to answer, and the server goes on
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' A SOAP 1.1 document/literal wrapped call: the first element of the body names the operation, its
    ''' children are the parameters. The answer is &lt;opResponse&gt;&lt;opResult&gt; in the request's namespace;
    ''' a service error becomes a soap:Fault, which the client proxy throws as a SoapException.
    ''' </summary>
    Private Sub Soap(ctx As HttpListenerContext, service As String, body As String)
        Dim req = XDocument.Parse(body).Root.Elements().First(Function(e) e.Name.LocalName = "Body").Elements().First()
        Dim op = req.Name.LocalName
        Dim answer As XElement
        Dim status = 200
        Try
            Dim result As Object
            Select Case service
                Case "downloadmanager" : result = DownloadManager.Answer(op, req)
                Case "oazukariwebservice" : result = Oazukari.Answer(op, req)
                Case Else : result = Yurikago.Answer(service, op, req)
            End Select
            If TypeOf result Is XElement Then result = DirectCast(result, XElement).Nodes()
            Dim ns = req.Name.Namespace
            answer = New XElement(ns + (op & "Response"), New XElement(ns + (op & "Result"), result))
        Catch ex As Exception
            status = 500
            answer = <soap:Fault><faultcode>soap:Server</faultcode><faultstring><%= ex.Message %></faultstring></soap:Fault>
        End Try
        Reply(ctx, status, "text/xml; charset=utf-8", <soap:Envelope><soap:Body><%= answer %></soap:Body></soap:Envelope>.ToString())
    End Sub

    Friend Sub Reply(ctx As HttpListenerContext, status As Integer, contentType As String, text As String)
        Dim bytes = System.Text.Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>A data file of the stand-in (plain XML), read on each call so that edits show at once, its
    ''' elements put in the caller's namespace so that the caller's XML axes find them.</summary>
    Friend Function Data(fileName As String, ns As XNamespace) As XElement
        Dim root = XElement.Load(Path.Combine(DataDir, fileName))
        For Each e In root.DescendantsAndSelf()
            e.Name = ns + e.Name.LocalName
        Next
        Return root
    End Function

    ''' <summary>A DataSet as XmlSerializer carries it: its schema, then its rows as a diffgram.</summary>
    Friend Function DsXml(ds As DataSet) As XElement()
        Dim schema As New StringWriter, rows As New StringWriter
        ds.WriteXmlSchema(schema)
        ds.WriteXml(rows, XmlWriteMode.DiffGram)
        Return {XElement.Parse(schema.ToString()), XElement.Parse(rows.ToString())}
    End Function

    ''' <summary>The DataSet a client sent as a parameter (schema and diffgram).</summary>
    Friend Function ReadDs(e As XElement) As DataSet
        Dim ds As New DataSet
        For Each part In e.Elements()
            If part.Name.LocalName = "schema" Then ds.ReadXmlSchema(part.CreateReader())
            If part.Name.LocalName = "diffgram" Then ds.ReadXml(part.CreateReader(), XmlReadMode.DiffGram)
        Next
        Return ds
    End Function
End Module
