' Stands in for Microsoft SQL Server on this machine: a TDS 7.4 server on a loopback port that Mono's
' System.Data.SqlClient logs in to, handing every batch, sp_executesql call and transaction request to PostgreSQL.
' It runs with `dotnet` (net10.0), not Mono: it only needs Npgsql and a socket, and Npgsql 10 is at home there.
' Started by scripts/env.d/20-sqlserver.sh:  dotnet bin/SqlServer/SqlServerStandIn.dll <settings.ini> [reset [DbName ...]]
' (reset rebuilds the named databases, or all, from their schema files and exits).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        Settings.Load(If(args.Length > 0, args(0), Path.Combine(AppContext.BaseDirectory, "settings.ini")))
        Dim reset As Boolean = args.Length > 1 AndAlso args(1) = "reset"
        Catalog.Prepare(If(reset, If(args.Length > 2, args.Skip(2).ToList(), Settings.Get("Databases").Split(","c).Select(Function(d) d.Trim()).ToList()), New List(Of String)))
        If reset Then Return 0
        Dim listener As New TcpListener(IPAddress.Parse(Settings.Get("ListenAddress")), CInt(Settings.Get("ListenPort")))
        listener.Start()
        Console.WriteLine("listening on " & listener.LocalEndpoint.ToString())
        Dim spid As Integer = 50
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            spid += 1
            Dim session As New Session(client, spid)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

End Module

' The settings file beside the stand-in: Key=Value lines, # comments.
Friend Class Settings
    Private Shared ReadOnly Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Shared Folder As String

    Public Shared Sub Load(file As String)
        Folder = Path.GetDirectoryName(Path.GetFullPath(file))
        For Each line In System.IO.File.ReadAllLines(file)
            Dim eq As Integer = line.IndexOf("="c)
            If line.TrimStart().StartsWith("#") OrElse eq < 0 Then Continue For
            Values(line.Substring(0, eq).Trim()) = line.Substring(eq + 1).Trim()
        Next
    End Sub

    Public Shared Function [Get](key As String) As String
        Dim v As String = Nothing
        If Not Values.TryGetValue(key, v) Then Throw New InvalidDataException("settings: " & key & " is missing")
        Return v
    End Function
End Class
