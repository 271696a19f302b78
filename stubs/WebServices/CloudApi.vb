' Stand-in for the cloud Web API (JSON over HTTP) that Library's CloudUtil calls.
Imports System.Net

Module CloudApi
    Sub Answer(ctx As HttpListenerContext, urlPath As String, body As String)
        Reply(ctx, 404, "text/plain", urlPath)
    End Sub
End Module
