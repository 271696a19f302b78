' Wraps calls to a download web service and a notice gateway for the UI layer. IsConnect,
' GetWindowContext and GetNewsInfo each get a fresh DownloadManager proxy from GetWebService, send
' a new ContextData plus user values, and dispose the proxy when their Using block ends.
' GetJuyoInfoWEBData copies license, system and version tables from the gateway into a
' JuyoInfoModel, converting each column with NullReplace helpers or Ndate. It then posts the model
' through CloudUtil to an endpoint derived from a stored setting. DwldUtil calls GetePAPInfo and
' then feeds its DataSet into GetNewsInfo.
Imports System.Web.Services.Protocols
Imports Jalnorex.Pap05.Framework.UI.SmartUpdate
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data
Imports System.Net.Sockets

Public Class DownloadLibrary


    Sub New()
    End Sub

    ''' <summary>
    ''' Asks the service whether it is reachable, sending an empty ContextData; nothing here catches
    ''' failures, so a transport error from the proxy reaches the caller.
    ''' </summary>
    Public Function IsConnect() As ResultData

        Using downloadService As DownloadManager = GetWebService()

            Dim contextData As New ContextData

            Return downloadService.IsConnect(contextData)

        End Using

    End Function

    ''' <summary>
    ''' Goes through the gateway instead of the web proxy; DwldUtil passes the returned DataSet
    ''' unchanged into GetNewsInfo as ePAPInfo.
    ''' </summary>
    Public Function GetePAPInfo(ByVal userContext As UserContextData) As DataSet
        Dim dwldservice As New FwkDwldNoticeControlLogicGW
        Return dwldservice.GetePAPInfo(userContext)
    End Function

    ''' <summary>
    ''' Only the user's GroupKbn is sent with an empty ContextData; userContext.User must be set, or
    ''' the call throws before any request is made.
    ''' </summary>
    Public Function GetWindowContext(ByVal userContext As UserContextData) As ResultDataSet
        Using downloadService As DownloadManager = GetWebService()

            Dim contextData As New ContextData

            Return downloadService.GetWindowContextCloud(contextData, userContext.User.GroupKbn)

        End Using
    End Function

    Public Function GetNewsInfo(ByVal userContext As UserContextData, ByVal ePAPInfo As DataSet, ByVal count As String, ByVal isGetTsuchi As Boolean) As ResultDataSetCloud
        Using downloadService As DownloadManager = GetWebService()

            Dim contextData As New ContextData

            contextData.Local = New LocalData
            ' TestMode is True only when the DownloadServiceDemo setting is exactly "Y"; a missing
            ' setting or any other value, including lowercase "y", sends False.
            If RegUtil.GetSettingString("DownloadServiceDemo", Nothing) = "Y" Then
                contextData.Local.TestMode = True
            Else
                contextData.Local.TestMode = False
            End If
            ' count is forwarded as the string it arrived as, and the notice flag is read from the
            ' shared CloudDwldServiceData instance at call time, so changing that instance changes
            ' later requests.
            Return downloadService.GetNewsInfoCloud(contextData, ePAPInfo, count, isGetTsuchi, userContext.User.GroupKbn, CloudDwldServiceData.Instance.UseNoticeFlg, userContext.User.IsKomonsakiUser)

        End Using
    End Function

    ''' <summary>
    ''' Creates a new proxy for every call, so each public method owns its instance and disposes it
    ''' in its own Using block.
    ''' </summary>
    Private Function GetWebService() As DownloadManager

        Dim downloadService As New DownloadManager
        Dim url As String = RegUtil.GetSettingString("DownloadWebServiceURL", "SystemInfo")
        ' Adds a slash only when one is missing, so a setting ending in ".../app" and one ending
        ' in ".../app/" both yield
        ' ".../app/NetNavi/DownloadService/webService/DownloadManager.asmx".
        If Not url.EndsWith("/") Then
            url += "/"
        End If

        downloadService.Url = url + "NetNavi/DownloadService/webService/DownloadManager.asmx"
        Return downloadService

    End Function

#Region "convert info"
    ''' <summary>
    ''' Builds the request for important notices from the user's license and system data and returns
    ''' CloudUtil's result. Any exception is logged and swallowed, and the function then ends
    ''' without a Return, so the caller gets Nothing.
    ''' </summary>
    Public Function GetJuyoInfoWEBData(ByVal UserContext As UserContextData, ByVal ePAPSystemKbn As String) As InfoResultModel

        Try
            Dim dwldservice As New FwkDwldNoticeControlLogicGW
            Dim ds As New DataSet
            ds = dwldservice.GetJuyoDispePAPInfo(UserContext)
            Dim postData As New JuyoInfoModel
            postData.ePAPSystemKbn = ePAPSystemKbn
            Dim IsTestMode As Boolean = False
            ' Same rule as the demo flag: only an exact "Y" turns test mode on.
            If RegUtil.GetSettingString("JuyoTest", Nothing) = "Y" Then
                IsTestMode = True
            End If
            postData.TestMode = IsTestMode
            ' These five tables are looked up without a presence check, so a DataSet lacking any
            ' of them throws here and the whole request ends in the Catch; Ndate turns DBNull
            ' dates into 1900-01-01.
            For Each tableData As DataRow In ds.Tables("M_FwkDssLicenceInfo").Rows
                postData.FwkDssLicenceInfoList.Add(New FwkDssLicenceInfo With {
                                                .PackageID = NullReplace.NStr(tableData("PackageID")),
                                               .DataVersion = NullReplace.NInt(tableData("DataVersion"))})
            Next
            For Each tableData As DataRow In ds.Tables("M_FwkSystemControl").Rows
                postData.FwkSystemControlList.Add(New FwkSystemControl With {
                                                .SubSystemID = NullReplace.NStr(tableData("SubSystemID")),
                                               .SubSystemName = NullReplace.NStr(tableData("SubSystemName")),
                                               .TrialFlg = NullReplace.NBool(tableData("TrialFlg")),
                                               .LicenseCount = NullReplace.NInt(tableData("LicenseCount")),
                                               .FromKigen = Ndate(tableData("FromKigen")),
                                               .ToKigen = Ndate(tableData("ToKigen"))})
            Next
            For Each tableData As DataRow In ds.Tables("M_FwkSystemInfo").Rows
                postData.FwkSystemInfoList.Add(New FwkSystemInfo With {
                                                .NkyuyoSystemKbn = NullReplace.NStr(tableData("NkyuyoSystemKbn")),
                                               .NkyuyoSetKbn = NullReplace.NStr(tableData("NkyuyoSetKbn")),
                                               .RemoteKbn = NullReplace.NStr(tableData("RemoteKbn")),
                                               .KomonsakiLicense = NullReplace.NInt(tableData("KomonsakiLicense")),
                                               .KomonsakiFromKigen = Ndate(tableData("KomonsakiFromKigen")),
                                               .KomonsakiToKigen = Ndate(tableData("KomonsakiToKigen"))})
            Next
            For Each tableData As DataRow In ds.Tables("T_FwkVersionControl").Rows
                postData.FwkVersionControlList.Add(New FwkVersionControl With {
                                                .SubSystemID = NullReplace.NStr(tableData("SubSystemID")),
                                               .DataVersion = NullReplace.NInt(tableData("DataVersion")),
                                               .Revision = NullReplace.NStr(tableData("Revision")),
                                               .DisplayVersion = NullReplace.NStr(tableData("DisplayVersion"))})
            Next
            For Each tableData As DataRow In ds.Tables("M_CmmOptionLicenceInfo").Rows
                postData.CmmOptionLicenceInfoList.Add(New CmmOptionLicenceInfo With {
                                                .SubSystemID = NullReplace.NStr(tableData("SubSystemID")),
                                               .OptionLicenceID = NullReplace.NStr(tableData("OptionLicenceID")),
                                               .SubSystemName = NullReplace.NStr(tableData("SubSystemName")),
                                               .OptionLicenceName = NullReplace.NStr(tableData("OptionLicenceName")),
                                               .FromKigen = Ndate(tableData("FromKigen")),
                                               .ToKigen = Ndate(tableData("ToKigen")),
                                               .LicenceType = NullReplace.NStr(tableData("LicenceType"))})
            Next
            ' M_ZaiSystemInfo is optional: when it is absent, ZaiSystemInfoList is left as
            ' JuyoInfoModel created it.
            If ds.Tables.Contains("M_ZaiSystemInfo") Then
                For Each tableData As DataRow In ds.Tables("M_ZaiSystemInfo").Rows
                    postData.ZaiSystemInfoList.Add(New ZaiSystemInfo With {
                                                .SystemKbn = NullReplace.NStr(tableData("SystemKbn")),
                                               .SystemName = NullReplace.NStr(tableData("SystemName")),
                                               .Option1 = NullReplace.NBool(tableData("Option1")),
                                               .Option1ToKigen = Ndate(tableData("Option1ToKigen")),
                                               .Option2 = NullReplace.NBool(tableData("Option2")),
                                               .Option2ToKigen = Ndate(tableData("Option2ToKigen")),
                                               .Option3 = NullReplace.NBool(tableData("Option3")),
                                               .Option3ToKigen = Ndate(tableData("Option3ToKigen")),
                                               .Option4 = NullReplace.NBool(tableData("Option4")),
                                               .Option4ToKigen = Ndate(tableData("Option4ToKigen")),
                                               .Option5 = NullReplace.NBool(tableData("Option5")),
                                               .Option5ToKigen = Ndate(tableData("Option5ToKigen"))})
                Next
            End If
            ' Derives the notices endpoint from the icon API setting by swapping the path, so
            ' ".../icon/geticonlist" becomes ".../Notices/GetImportantNotices"; Replace is
            ' case-sensitive, so a setting without that exact segment is used unchanged.
            Dim apiurl As String = RegUtil.GetSettingString("IconInfoApiUrl", "SystemInfo").Replace("/icon/geticonlist", "/Notices/GetImportantNotices")
            Dim juyoInfo As New CloudUtil
            Return juyoInfo.GetJuyoInfoList(postData, apiurl)
        Catch ex As Exception
            Framework.Library.Logger.Instance.WriteLine(LogLevel.Error, "緊急なお知らせ表示でエラーが発生しました。" & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns 1900-01-01 for DBNull and otherwise converts with CDate, which throws for values it
    ''' cannot convert; in GetJuyoInfoWEBData that exception is caught and logged.
    ''' </summary>
    Private Function Ndate(ByVal obj As Object) As DateTime

        Ndate = New System.DateTime(1900, 1, 1)

        If Not IsDBNull(obj) Then

            Ndate = CDate(obj)

        End If

    End Function
#End Region

End Class
