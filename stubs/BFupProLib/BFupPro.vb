' Stand-in for the FTP transfer component BFupProLib.BFupPro (COM), with the members HirobaWebFtpClient calls.
' The transfer itself goes through FtpWebRequest. Targets are "<protocol><user>:<password>@<host>[/<file>]";
' UpLoad sends a local file to the target folder, DownLoad fetches the target file into a local folder.
' Both answer 0 when done (Header then holds the byte count) and a negative number on failure or cancel.
Imports System.IO
Imports System.Net

Public Class BFupPro
    ''' <summary>Progress while a transfer runs: "percent% total done" (FireEvent = 1).</summary>
    Public Event Progress(ByVal status As String)
    ''' <summary>The end of a transfer: "OK", "NG" or "CANCEL".</summary>
    Public Event Complete(ByVal status As String)

    Public Property FireEvent As Integer
    ''' <summary>A progress dialog of the component's own; this stand-in has none.</summary>
    Public Property ShowDialog As Integer
    Public Property Passive As Integer
    ''' <summary>Proxy login ("#" = none); the stand-in goes direct.</summary>
    Public Property ProxyFtp As String = ""
    Public Property Replace As Integer
    ''' <summary>Least interval between progress events, in milliseconds.</summary>
    Public Property Refresh As Integer
    Public Property Header As String = ""

    Private m_BufferSize As Integer = 8192
    Private m_Cancel As Boolean

    ''' <summary>Option lines "#name value": "#wsbsize n" sets the socket buffer (the transfer block size).</summary>
    Public Property Modified As String
        Get
            Return "#wsbsize " & m_BufferSize
        End Get
        Set(ByVal value As String)
            Dim parts As String() = value.Split(" "c)
            Dim size As Integer
            If parts(0) = "#wsbsize" AndAlso parts.Length > 1 AndAlso Integer.TryParse(parts(1), size) AndAlso size > 0 Then m_BufferSize = size
        End Set
    End Property

    Public Sub Clear()
        Header = ""
        m_Cancel = False
    End Sub

    Public Sub Cancel()
        m_Cancel = True
    End Sub

    Public Function UpLoad(ByVal target As String, ByVal file As String) As Integer
        If Not IO.File.Exists(file) Then Return -1
        Return Transfer(target.TrimEnd("/"c) & "/" & Path.GetFileName(file), WebRequestMethods.Ftp.UploadFile, file)
    End Function

    Public Function DownLoad(ByVal target As String, ByVal dir As String) As Integer
        If Not Directory.Exists(dir) Then Return -1
        Dim local As String = Path.Combine(dir, Path.GetFileName(New Uri(Split(target)(0)).LocalPath))
        If Replace = 0 Then
            ' without Replace an existing file is kept and the new one gets a numbered name
            Dim n As Integer = 1
            Dim name As String = Path.GetFileNameWithoutExtension(local), ext As String = Path.GetExtension(local)
            Do While IO.File.Exists(local)
                local = Path.Combine(dir, name & "(" & n & ")" & ext)
                n += 1
            Loop
        End If
        Return Transfer(target, WebRequestMethods.Ftp.DownloadFile, local)
    End Function

    ''' <summary>Parts of a target: the URL without the login, the user and the password.</summary>
    Private Shared Function Split(ByVal target As String) As String()
        Dim scheme As Integer = target.IndexOf("://") + 3
        Dim rest As String = target.Substring(scheme)
        Dim at As Integer = rest.LastIndexOf("@"c, If(rest.IndexOf("/"c) < 0, rest.Length - 1, rest.LastIndexOf("/"c)))
        Dim login As String = rest.Substring(0, Math.Max(at, 0))
        Dim colon As Integer = login.IndexOf(":"c)
        Dim url As String = target.Substring(0, scheme) & rest.Substring(at + 1)
        If url.StartsWith("ftps://", StringComparison.OrdinalIgnoreCase) Then url = "ftp://" & url.Substring(7)
        Return New String() {url, If(colon < 0, login, login.Substring(0, colon)), If(colon < 0, "", login.Substring(colon + 1))}
    End Function

    Private Function Transfer(ByVal target As String, ByVal method As String, ByVal local As String) As Integer
        Dim parts As String() = Split(target)
        Dim done As Long = 0
        Try
            Dim request As FtpWebRequest = CType(WebRequest.Create(parts(0)), FtpWebRequest)
            request.Credentials = New NetworkCredential(parts(1), parts(2))
            request.Method = method
            request.UseBinary = True
            request.UsePassive = (Passive <> 0)
            request.EnableSsl = target.StartsWith("ftps://", StringComparison.OrdinalIgnoreCase)
            Dim buffer(m_BufferSize - 1) As Byte
            Dim last As DateTime = DateTime.MinValue
            If method = WebRequestMethods.Ftp.UploadFile Then
                Using source As Stream = IO.File.OpenRead(local), dest As Stream = request.GetRequestStream()
                    done = Copy(source, dest, source.Length, buffer, last)
                End Using
                request.GetResponse().Close()
            Else
                Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse), source As Stream = response.GetResponseStream(), dest As Stream = IO.File.Create(local)
                    done = Copy(source, dest, response.ContentLength, buffer, last)
                End Using
            End If
        Catch ex As WebException
            RaiseEvent Complete("NG")
            Return -3
        Catch ex As IOException
            RaiseEvent Complete("NG")
            Return -7
        End Try
        If m_Cancel Then
            RaiseEvent Complete("CANCEL")
            Return -2
        End If
        Header = done.ToString()
        RaiseEvent Complete("OK")
        Return 0
    End Function

    Private Function Copy(ByVal source As Stream, ByVal dest As Stream, ByVal total As Long, ByVal buffer As Byte(), ByRef last As DateTime) As Long
        Dim done As Long = 0, percent As Integer = -1
        Do
            Dim n As Integer = source.Read(buffer, 0, buffer.Length)
            If n <= 0 OrElse m_Cancel Then Exit Do
            dest.Write(buffer, 0, n)
            done += n
            If FireEvent <> 0 AndAlso (DateTime.Now - last).TotalMilliseconds >= Refresh Then
                last = DateTime.Now
                percent = If(total > 0, CInt(done * 100 \ total), 0)
                RaiseEvent Progress(percent & "% " & total & " " & done)
            End If
        Loop
        If FireEvent <> 0 AndAlso Not m_Cancel AndAlso percent <> 100 Then RaiseEvent Progress("100% " & total & " " & done)
        Return done
    End Function
End Class
