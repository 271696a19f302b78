Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' Hiroba storage (ShareBox) data: the signed-in user with the FTP account the login handed out,
''' and the folders and files of the server.
''' </summary>
Public Class HirobaWebDataClass

    ''' <summary>The local tool's transfer settings (system.ini, section FTP).</summary>
    Public Class SystemIniClass
        Public protocol As String = "ftp://"
        Public winsockBuffer As String = String.Empty
    End Class

    ''' <summary>
    ''' The user of one storage application. The FTP fields come from the login's FtpInfo
    ''' ("user~password~host").
    ''' </summary>
    Public Class UserClass
        Public appMode As HirobaWebCommonConst.AppMode
        Public userId As String = String.Empty
        Public password As String = String.Empty
        Public customerBoxCustomerId As String = String.Empty
        Public ticket As String = String.Empty
        Public userId_FTP As String = String.Empty
        Public password_FTP As String = String.Empty
        Public ipAddress As String = String.Empty
        Public userName As String = String.Empty
        Public internalId As String = String.Empty
        Public timeout As Integer
        Public systemIniInfo As New SystemIniClass

        Public Sub New(ByVal mode As HirobaWebCommonConst.AppMode)
            appMode = mode
            Dim ini As String = New HirobaWebFileControl().GetLocalToolPath() & "\" & HirobaWebCommonConst.g_SystemIni
            systemIniInfo.protocol = IniFileUtil.GetIni("FTP", "Protocol", systemIniInfo.protocol, ini)
            systemIniInfo.winsockBuffer = IniFileUtil.GetIni("FTP", "WinsockBuffer", systemIniInfo.winsockBuffer, ini)
        End Sub
    End Class

    Public Class SeverFolderClass
        Public folderId As String
        Public folderName As String
        Public folderKbn As String
    End Class

    Public Class SeverFileClass
        Inherits SeverFolderClass
        Public fileId As String
        Public fileName As String
        Public fileTitle As String
        Public fileComment As String
        Public kokaiKubun As String
        Public registerName As String
        Public registerDate As String
        Public fileSize As String
    End Class
End Class
