Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' Where the Hiroba storage files are: the local ShareBox tool's folder (with its system.ini) and the
''' common application-data folder of each storage application.
''' </summary>
Public Class HirobaWebFileControl

    ''' <summary>&lt;InstallPosition&gt;ePAP[Cloud]\Tools\JalnorexShareBox, the folder of LocalToolShareBox.exe.</summary>
    Public Function GetLocalToolPath() As String
        Dim installPosition As String = RegUtil.GetSettingString("InstallPosition", "InstallInfo")
        If AccessController.Instance.isCloud Then
            Return installPosition & "ePAPCloud\Tools\JalnorexShareBox"
        End If
        Return installPosition & "ePAP\Tools\JalnorexShareBox"
    End Function

    ''' <summary>The common application-data folder of the user's storage application.</summary>
    Public Function GetCommonAppDataPath(ByVal userInfo As HirobaWebDataClass.UserClass) As String
        Dim folder As String = HirobaWebCommonConst.FolderName.OAZUKARI
        If userInfo.appMode = HirobaWebCommonConst.AppMode.E_PAP Then
            folder = HirobaWebCommonConst.FolderName.OAZUKARI_E_PAP
        ElseIf userInfo.appMode = HirobaWebCommonConst.AppMode.SHARE_BOX Then
            folder = HirobaWebCommonConst.FolderName.OAZUKARI_SHARE_BOX
        End If
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & folder
    End Function
End Class
