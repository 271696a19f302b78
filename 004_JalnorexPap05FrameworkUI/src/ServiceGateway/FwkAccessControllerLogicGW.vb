Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkAccessControllerLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkAccessControllerLogicGW
        ''' <summary>
        ''' All calls through this gateway reach this one logic object, so the configuration given
        ''' to SetServerConfiguration goes to the same object the other members use.
        ''' </summary>
        Private ReadOnly logic As New FwkAccessControllerLogic

        ''' <summary>The LocalType the logic takes: the registry's SystemInfo\LocalType, read as the logic reads it elsewhere.</summary>
        Private Shared Function LocalType() As FwkConst.LocalType
            ' Read again on every call, so a registry change applies to the next permission check;
            ' the string is converted with CInt and widened to the enum without a range check, and
            ' a missing value reads as "", which makes CInt throw InvalidCastException.
            Return CInt(RegUtil.GetSettingString("LocalType", "SystemInfo"))
        End Function

        ''' <summary>
        ''' The result is the logic's own; the gateway neither caches nor changes it.
        ''' </summary>
        Public Function BCPExists(ByVal userContext As UserContextData) As Boolean
            Return logic.BCPExists(userContext)
        End Function
        ''' <summary>
        ''' PackageID is forwarded as the enum value it arrives as, with no lookup in the gateway.
        ''' </summary>
        Public Function CheckDssLicence(ByVal userContext As UserContextData, ByVal PackageID As FwkConst.PackageID) As DssLicenceInfoData
            Return logic.CheckDssLicence(userContext, PackageID)
        End Function
        Public Function CheckDssLicenceByDS(ByVal userContext As UserContextData, ByVal PackageID As FwkConst.PackageID, ByVal ShoriKbnDS As DataSet, ByVal VersionCtrlDS As DataSet, ByVal DssLicenceDS As DataSet) As DssLicenceInfoData
            Return logic.CheckDssLicenceByDS(userContext, PackageID, ShoriKbnDS, VersionCtrlDS, DssLicenceDS)
        End Function
        ''' <summary>
        ''' Takes a subsystem ID and data version in place of a PackageID, and forwards both
        ''' unchanged.
        ''' </summary>
        Public Function CheckDssLicenceBySubSystem(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal DataVersion As Integer) As DssLicenceInfoData
            Return logic.CheckDssLicenceBySubSystem(userContext, SubSystemID, DataVersion)
        End Function
        ''' <summary>
        ''' The caller's three DataSets are handed to the logic as the same objects; the gateway
        ''' does not fill or copy them.
        ''' </summary>
        Public Function CheckDssLicenceBySubSystemByDS(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal DataVersion As Integer, ByVal ShoriKbnDS As DataSet, ByVal VersionCtrlDS As DataSet, ByVal DssLicenceDS As DataSet) As DssLicenceInfoData
            Return logic.CheckDssLicenceBySubSystemByDS(userContext, SubSystemID, DataVersion, ShoriKbnDS, VersionCtrlDS, DssLicenceDS)
        End Function
        Public Function CheckKomonsakiKigen(ByVal usercontext As UserContextData) As Boolean
            Return logic.CheckKomonsakiKigen(usercontext)
        End Function
        Public Function CheckKomonsakiLisenceLimit(ByVal usercontext As UserContextData) As KomonsakiLicenseLimitData
            Return logic.CheckKomonsakiLisenceLimit(usercontext)
        End Function
        Public Function CheckNkyuyoSet(ByVal usercontext As UserContextData) As FwkConst.NkyuyoSetKbn
            Return logic.CheckNkyuyoSet(usercontext)
        End Function
        Public Function CheckPermissionNotEnough(ByVal UserContext As UserContextData) As Boolean
            Return logic.CheckPermissionNotEnough(UserContext)
        End Function
        Public Function CheckRestriction(ByVal userContext As UserContextData) As RestrictionResultData
            Return logic.CheckRestriction(userContext)
        End Function
        Public Function CheckRestrictionByOptionLisence(ByVal userContext As UserContextData) As RestrictionResultData
            Return logic.CheckRestrictionByOptionLisence(userContext)
        End Function
        Public Function CheckSubsystemLisenceLimit(ByVal usercontext As UserContextData) As SubSystemLisenceLimitData
            Return logic.CheckSubsystemLisenceLimit(usercontext)
        End Function
        ''' <summary>
        ''' dataBaseType is forwarded as given, and the logic's string comes back unchanged.
        ''' </summary>
        Public Function GetConnectionString(ByVal userContext As UserContextData, ByVal dataBaseType As FwkConst.DataBaseType) As String
            Return logic.GetConnectionString(userContext, dataBaseType)
        End Function
        ''' <summary>
        ''' Returns the list reference exactly as the logic gives it, with no copy made here.
        ''' </summary>
        Public Function GetDataSetForCheckDssLicenceByDS(ByVal userContext As UserContextData) As ArrayList
            Return logic.GetDataSetForCheckDssLicenceByDS(userContext)
        End Function
        Public Function GetHasAllPermissionData(ByVal UserContext As UserContextData) As FwkHasAllPermissionData
            Return logic.GetHasAllPermissionData(UserContext)
        End Function
        Public Function GetKomonsakiLicense(ByVal userContext As UserContextData) As KomonsakiLicenseData
            Return logic.GetKomonsakiLicense(userContext)
        End Function
        ''' <summary>
        ''' Returns the logic's Integer as is; SetLogOffInfo below does the same for the setting
        ''' side.
        ''' </summary>
        Public Function GetLogOffInfo(ByVal userContext As UserContextData) As Integer
            Return logic.GetLogOffInfo(userContext)
        End Function
        Public Function GetNetNaviShowFlg(ByVal UserContext As UserContextData) As Boolean
            Return logic.GetNetNaviShowFlg(UserContext)
        End Function
        Public Function GetRemoteKbn(ByVal usercontext As UserContextData) As String
            Return logic.GetRemoteKbn(usercontext)
        End Function
        Public Function GetSubSystemPassword(ByVal UserContext As UserContextData, ByVal KomonsakiID As String, ByVal SubSystemID As String) As DataSet
            Return logic.GetSubSystemPassword(UserContext, KomonsakiID, SubSystemID)
        End Function
        Public Function GetZaiOptionLicenseInfo(ByVal UserContext As UserContextData, ByVal OptionName As String) As ZaiOptionData
            Return logic.GetZaiOptionLicenseInfo(UserContext, OptionName)
        End Function
        ''' <summary>
        ''' One of the members that adds an argument: the LocalType read from the registry at call
        ''' time.
        ''' </summary>
        Public Function HasAllPermission(ByVal UserContext As UserContextData, ByVal AccessCollection As AccessControllerInfoCollection) As AccessControllerInfoCollection
            Return logic.HasAllPermission(UserContext, AccessCollection, LocalType())
        End Function
        ''' <summary>
        ''' Forwards the caller's permissionData, of the type GetHasAllPermissionData returns,
        ''' together with the registry LocalType.
        ''' </summary>
        Public Function HasAllPermissionDBLess(ByVal UserContext As UserContextData, ByVal AccessCollection As AccessControllerInfoCollection, ByVal permissionData As FwkHasAllPermissionData) As AccessControllerInfoCollection
            Return logic.HasAllPermissionDBLess(UserContext, AccessCollection, LocalType(), permissionData)
        End Function
        Public Function HasClientDownload(ByVal userContext As UserContextData) As Boolean
            Return logic.HasClientDownload(userContext)
        End Function
        Public Function HasDownloadService(ByVal userContext As UserContextData) As Boolean
            Return logic.HasDownloadService(userContext)
        End Function
        Public Function HasFuncPermission(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal FuncID As String) As Boolean
            Return logic.HasFuncPermission(UserContext, UserID, FuncID)
        End Function
        Public Function HasKomonsakiPermission(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal NaibuID As Integer) As Boolean
            Return logic.HasKomonsakiPermission(UserContext, UserID, NaibuID)
        End Function
        Public Function HasLicence(ByVal userContext As UserContextData, ByVal subSystemID As String) As Boolean
            Return logic.HasLicence(userContext, subSystemID)
        End Function
        Public Function HasManagementPermission(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
            Return logic.HasManagementPermission(UserContext, UserID)
        End Function
        Public Function HasMyNumberFuncPermission(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
            Return logic.HasMyNumberFuncPermission(UserContext, UserID)
        End Function
        Public Function HasMyNumberLicenceFuncPermission(ByVal userContext As UserContextData, ByVal UserID As String) As FwkConst.LicenceFuncPermissionKbn
            Return logic.HasMyNumberLicenceFuncPermission(userContext, UserID)
        End Function
        Public Function HasMyNumberOptionLicence(ByVal userContext As UserContextData) As OptionLicenceData
            Return logic.HasMyNumberOptionLicence(userContext)
        End Function
        Public Function HasOptionLicence(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal OptionLicenceID As String) As OptionLicenceData
            Return logic.HasOptionLicence(userContext, SubSystemID, OptionLicenceID)
        End Function
        ''' <summary>
        ''' Also appends LocalType(), so a missing LocalType value throws here before the logic is
        ''' reached.
        ''' </summary>
        Public Function HasPermission(ByVal UserContext As UserContextData, ByVal AccessInfo As AccessControllerInfoData) As AccessControllerInfoData
            Return logic.HasPermission(UserContext, AccessInfo, LocalType())
        End Function
        Public Function HasPermissionCloud(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
            Return logic.HasPermissionCloud(UserContext, UserID)
        End Function
        Public Function HasSubSystemPermission(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal SubSystemID As String) As Boolean
            Return logic.HasSubSystemPermission(UserContext, UserID, SubSystemID)
        End Function
        Public Function IsAdminGroup(ByVal userContext As UserContextData) As Boolean
            Return logic.IsAdminGroup(userContext)
        End Function
        ''' <summary>
        ''' Keeps the logic's lowercase name; VB names are case-insensitive, so callers may also
        ''' write IsCloud.
        ''' </summary>
        Public Function isCloud(ByVal userContext As UserContextData) As Boolean
            Return logic.isCloud(userContext)
        End Function
        Public Function IsKomonsakiSystem(ByVal userContext As UserContextData) As Boolean
            Return logic.IsKomonsakiSystem(userContext)
        End Function
        Public Function IsKomonsakiUseKomonsakiUser(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As Boolean
            Return logic.IsKomonsakiUseKomonsakiUser(UserContext, KomonsakiID)
        End Function
        Public Function IsKomonsakiUser(ByVal userContext As UserContextData, ByVal UserID As String) As Boolean
            Return logic.IsKomonsakiUser(userContext, UserID)
        End Function
        Public Function isRemote(ByVal userContext As UserContextData) As Boolean
            Return logic.isRemote(userContext)
        End Function
        Public Function IsSubSystemInstall(ByVal userContext As UserContextData, ByVal subSystemID As String) As Boolean
            Return logic.IsSubSystemInstall(userContext, subSystemID)
        End Function
        ''' <summary>
        ''' The list is forwarded as the same List object.
        ''' </summary>
        Public Function IsSubSystemInstallMulti(ByVal userContext As UserContextData, ByVal subSystremList As List(Of String)) As Boolean
            Return logic.IsSubSystemInstallMulti(userContext, subSystremList)
        End Function
        Public Function IsSubSystemPassword(ByVal UserContext As UserContextData, ByVal KomonsakiID As String, ByVal SubSystemID As String) As Boolean
            Return logic.IsSubSystemPassword(UserContext, KomonsakiID, SubSystemID)
        End Function
        Public Function IsTrial(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As Boolean
            Return logic.IsTrial(UserContext, SubSystemID)
        End Function
        ''' <summary>
        ''' Returns a FwkConst.ZaiSystemKbn value, not a Boolean.
        ''' </summary>
        Public Function isZaimu(ByVal usercontext As UserContextData) As FwkConst.ZaiSystemKbn
            Return logic.isZaimu(usercontext)
        End Function
        Public Function SetLogOffInfo(ByVal userContext As UserContextData) As Integer
            Return logic.SetLogOffInfo(userContext)
        End Function
        ''' <summary>
        ''' The only Sub in the class: it returns nothing and passes connectionString and timeout to
        ''' the shared logic object.
        ''' </summary>
        Public Sub SetServerConfiguration(ByVal connectionString As String, ByVal timeout As Integer)
            logic.SetServerConfiguration(connectionString, timeout)
        End Sub
        Public Function UseSubSystem(ByVal UserContext As UserContextData, ByVal NaibuID As Integer, ByVal SubSystemID As String) As Boolean
            Return logic.UseSubSystem(UserContext, NaibuID, SubSystemID)
        End Function
    End Class

End Namespace
