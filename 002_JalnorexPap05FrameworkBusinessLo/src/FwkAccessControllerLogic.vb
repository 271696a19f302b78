' Decides whether the logged-in user, a client user or a client may use a subsystem, a function, a
' screen control or a client record. It also reads licence, option and expiry data to report
' limits and overruns. Every method takes a UserContextData and keys its lookups on its JimushoID,
' creating data-access objects per call, so nothing is kept between calls. HasPermission checks
' one AccessControllerInfoData with live queries. HasAllPermission, or GetHasAllPermissionData
' followed by HasAllPermissionDBLess, loads the shared data once and runs the same ordered checks
' on each item through HasPermissionKani. Remote and cloud mode come from the running executable's
' file name; the password and log-off methods open their own connection and transaction, while the
' permission-copy methods take the caller's.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Jalnorex.EpapCloud.EpapWebapi.Model

''' <summary>
''' Holds no fields of its own, and each method builds the data-access objects it needs on the spot,
''' so an extra instance behaves like this one; CheckRestrictionByOptionLisence creates one that
''' way.
''' </summary>
Public Class FwkAccessControllerLogic
    Inherits BusinessLogicBase

    Public Sub New()
    End Sub

#Region "Dll"

    ''' <summary>
    ''' Sequential Unicode layout makes the managed copy match the native level-0 record, which
    ''' holds only a pointer to a group name, so PtrToStructure can turn each array entry into a
    ''' String.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure LOCALGROUP_USERS_INFO_0
        Dim strGroupname As String
    End Structure

    ''' <summary>
    ''' With level 0 the call fills bufptr with an array of entriesread LOCALGROUP_USERS_INFO_0
    ''' records; passing -1 as prefmaxlen asks for all entries in one buffer, which must later be
    ''' released with NetApiBufferFree.
    ''' </summary>
    Declare Unicode Function NetUserGetLocalGroups Lib "Netapi32.dll" ( _
        ByVal ServerName As String, _
        ByVal username As String, _
        ByVal level As Integer, _
        ByVal flag As Integer, _
        ByRef bufptr As System.IntPtr, _
        ByVal prefmaxlen As Integer, _
        ByRef entriesread As Integer, _
        ByRef totalentries As Integer) As Integer

    ''' <summary>
    ''' Releases the buffer that NetUserGetLocalGroups allocated; it must receive the original start
    ''' address, not a pointer advanced past some of the entries.
    ''' </summary>
    Declare Function NetApiBufferFree Lib "Netapi32.dll" ( _
        ByVal Buffer As System.IntPtr) As Integer

#End Region

#Region "アクセス制御"

    ''' <summary>管理者機能のアクセス権限があるかどうか（顧問先未確定）</summary>
    Public Function HasManagementPermission(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
        ' The whole decision is left to the user record lookup scoped by the office's JimushoID;
        ' no client or subsystem is involved.
        Dim UserInfoDac As New UserInfoDac
        Return UserInfoDac.HasManagementPermission(UserContext.JimushoID, UserID)
    End Function

    ''' <summary>システムへのアクセス権限を持っているかどうか（顧問先未確定）</summary>
    ''' <remarks>引数のSubSystemID は必ずしも現在のシステムでない場合があるので、このクラスのメンバとして持たない</remarks>
    Public Function HasSubSystemPermission( _
        ByVal UserContext As UserContextData, _
        ByVal UserID As String, _
        ByVal SubSystemID As String _
    ) As Boolean
        ' The framework IDs "Fwk" and "Cmm" and an empty ID need no grant and pass without a
        ' database call; because VB compares a Nothing string as equal to "", a null SubSystemID
        ' passes too.
        If SubSystemID = "Fwk" Or SubSystemID = "Cmm" Or SubSystemID = "" Then
            Return True
        Else
            Dim SubSystemPermissionDac As New SubSystemPermissionDac
            ' Any other subsystem needs a grant row for this user within the office.
            Return SubSystemPermissionDac.HasPermission(UserContext.JimushoID, UserID, SubSystemID)
        End If
    End Function

    ''' <summary>
    ''' Reports whether the office runs the subsystem as a trial; the framework IDs and an empty ID
    ''' are never trials, so they skip the lookup and return False.
    ''' </summary>
    Public Function IsTrial(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As Boolean
        If SubSystemID = "Fwk" Or SubSystemID = "Cmm" Or SubSystemID = "" Then
            Return False
        Else
            Dim SystemControlDac As New SystemControlDac
            Return SystemControlDac.IsTrial(UserContext.JimushoID, SubSystemID)
        End If
    End Function


    ''' <summary>機能権限を持っているかどうか</summary>
    ''' <remarks>引数のFuncID は必ずしも現在の機能でない場合があるので、このクラスのメンバとして持たない</remarks>
    Public Function HasFuncPermission(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal FuncID As String) As Boolean
        Dim UserInfoDac As New UserInfoDac
        ' A user flagged with permission for every function passes for any FuncID, including
        ' unknown ones, without consulting the per-function grant table.
        If UserInfoDac.HasAllFuncPermission(UserContext.JimushoID, UserID) Then
            Return True
        Else
            Dim FuncPermissionDac As New FuncPermissionDac
            Return FuncPermissionDac.HasPermission(UserContext.JimushoID, UserID, FuncID)
        End If
    End Function

    Public Function HasMyNumberFuncPermission(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
        ' MyNumber access is an ordinary function grant under the fixed ID "MyNumber", so the
        ' all-function flag checked in HasFuncPermission grants it as well.
        Return HasFuncPermission(UserContext, UserID, "MyNumber")
    End Function

    ''' <summary>
    ''' マイナンバーの利用区分を返す
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="UserID"></param>
    ''' <returns>1：ライセンスあり　2：ライセンスあり／機能権限あり</returns>
    Public Function HasMyNumberLicenceFuncPermission(ByVal userContext As UserContextData, ByVal UserID As String) As FwkConst.LicenceFuncPermissionKbn
        ' The freshly created object is replaced by the result of the next call.
        Dim optionLicense As New OptionLicenceData

        optionLicense = HasMyNumberOptionLicence(userContext)

        ' Anything but a current licence, whether expired (Tokigiregire) or missing, yields
        ' NoLicence before the function grant is looked at; the function check runs only for
        ' licensed offices.
        If optionLicense.LicenceState <> FwkConst.OptionLicenceKbn.HasLicence Then
            Return FwkConst.LicenceFuncPermissionKbn.NoLicence
        End If
        ' Example: licence current and no "MyNumber" grant gives HasLicence; licence current and
        ' grant present gives HasLicenceHasFuncPermission.
        If Not HasMyNumberFuncPermission(userContext, UserID) Then Return FwkConst.LicenceFuncPermissionKbn.HasLicence

        Return FwkConst.LicenceFuncPermissionKbn.HasLicenceHasFuncPermission

    End Function

    ''' <summary>顧問先へのアクセス権限があるかどうか</summary>
    Public Function HasKomonsakiPermission( _
        ByVal UserContext As UserContextData, _
        ByVal UserID As String, _
        ByVal NaibuID As Integer _
    ) As Boolean
        Dim UserInfoDac As New UserInfoDac
        ' Users allowed every client pass at once; only the others go through the client lookup
        ' below.
        If UserInfoDac.HasAllKomonsakiPermission(UserContext.JimushoID, UserID) Then
            Return True
        Else
            Dim KomonsakiUtilDac As New KomonsakiUtilDac
            Dim KomonsakiPermissionDac As New KomonsakiPermissionDac
            Dim loopCount As Integer
            Dim komonsakiID As String
            ' The loop runs at most twice: first for the NaibuID passed in, then once for its
            ' parent. komonsakiNaibuID holds the ID being checked and loopCount marks which pass
            ' it is.
            Dim komonsakiNaibuID As Integer = NaibuID
            loopCount = 0
            Do
                ' An empty ID means the NaibuID does not resolve to a client, and the check fails
                ' on either pass without trying further.
                komonsakiID = KomonsakiUtilDac.GetKomonsakiID(UserContext.JimushoID, komonsakiNaibuID)
                If komonsakiID = "" Then
                    Return False
                End If
                If KomonsakiPermissionDac.HasPermission(UserContext.JimushoID, UserID, komonsakiID) Then
                    Return True
                Else
                    ' On the first miss the parent of the original NaibuID is fetched for the
                    ' second pass; a second miss ends with False. Example: NaibuID 12 maps to
                    ' client "A" without a grant, its parent 7 maps to "B" with a grant, so the
                    ' result is True.
                    If loopCount = 0 Then
                        komonsakiNaibuID = KomonsakiUtilDac.GetParentNaibuID(UserContext.JimushoID, NaibuID)
                    Else
                        Return False
                    End If
                End If
                loopCount += 1
            Loop While loopCount <= 1

        End If
    End Function

    ''' <summary>顧問先がシステムへのアクセス権限を持っているかどうか</summary>
    Public Function UseSubSystem(ByVal UserContext As UserContextData, ByVal NaibuID As Integer, ByVal SubSystemID As String) As Boolean
        ' Client-level subsystem use, keyed by NaibuID rather than by user; the framework IDs and
        ' an empty ID count as used by every client.
        If SubSystemID = "Fwk" Or SubSystemID = "Cmm" Or SubSystemID = "" Then
            Return True
        Else
            Dim KomonsakiUtilDac As New KomonsakiUtilDac
            Return KomonsakiUtilDac.GetUseSubSystem(UserContext.JimushoID, NaibuID, SubSystemID)
        End If
    End Function

    ''' <summary>クラス情報に基づいてシステムへのアクセス権限を持っているかどうかを取得する</summary>
    Public Function HasPermission( _
        ByVal UserContext As UserContextData, _
        ByVal AccessInfo As AccessControllerInfoData, _
        ByVal LocalType As FwkConst.LocalType _
    ) As AccessControllerInfoData

        ' 先ず無効とする
        AccessInfo.Valid = True
        ' Each evaluation starts from Valid True with an empty reason, so an object reused from an
        ' earlier call carries no stale rejection. Every failing check below overwrites both
        ' fields and returns the same object at once, so only the first failure is reported.
        AccessInfo.InvalidReason = ""

        ' リモート可否
        If AccessInfo.IsRemoteEnabled = False Then
            ' Remote and cloud detection look at the running executable, so the answer depends on
            ' how this process was started, not on the user.
            If Me.isRemote(UserContext) Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "リモート環境では使用できません。"
                Return AccessInfo
            End If
        End If

        ' 顧問先ユーザ
        If AccessInfo.UseKomonsakiUser = False Then
            ' The client-user test uses the logged-in user from the context, while the subsystem
            ' and function grants further down use AccessInfo.UserID; the two can differ.
            If Me.IsKomonsakiUser(UserContext, UserContext.User.UserID) Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "顧問先ユーザでは使用できません。"
                Return AccessInfo
            End If
        End If

        'クラウド可否
        If AccessInfo.IsCloudEnabled = False Then
            If Me.isCloud(UserContext) Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "クラウド環境では使用できません。"
                Return AccessInfo
            End If
        End If

        '2010年版以降の顧問先メニュー内修正（仮対応にて、起動時にトリムマスタのデータを追加するCREATEシーケンスが存在しないため）
        If Me.IsKomonsakiUser(UserContext, UserContext.User.UserID) = True AndAlso _
            AccessInfo.SubSystemID = "Kkt" AndAlso _
            UserContext.SubSystemVersion < 2010 AndAlso _
            AccessInfo.FormID = "frmKktMenu" AndAlso _
            AccessInfo.ControlID = "btnGuideInfo" Then
            ' Blocks one named control on the Kkt menu form for client users while the context's
            ' SubSystemVersion is below 2010; any other form, control or version passes this step.
            AccessInfo.Valid = False
            AccessInfo.InvalidReason = "顧問先ユーザでは使用できません。"
            Return AccessInfo
        End If

        ' 次にシステム

        If AccessInfo.SubSystemID = "Fwk" Or _
          AccessInfo.SubSystemID = "Cmm" Or _
          AccessInfo.SubSystemID = "" Then
        Else
            ' Everything in this branch applies only to real subsystems; the framework IDs and an
            ' empty ID skip the install, term and subsystem-grant checks entirely.
            Dim SystemControlDac As New SystemControlDac

            Dim SysInfo As SystemInfoResultData
            SysInfo = SystemControlDac.GetSystemInfo(UserContext.JimushoID, AccessInfo.SubSystemID)
            ' No system row for the office and subsystem is treated as not installed.
            If SysInfo Is Nothing Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "システムがインストールされていません。"
                Return AccessInfo
            End If

            'Add TRIAL対応 BEGIN
            If SysInfo.TrialFlg = True Then
                Dim ToKigen As Date
                Dim TrialToday As Date
                ToKigen = SysInfo.ToKigen
                TrialToday = System.DateTime.Today
                ' Trial expiry compares today's date with ToKigen as stored; the regular term
                ' checks below repeat an end-date test for every system, trial or not.
                If TrialToday > ToKigen Then
                    AccessInfo.Valid = False
                    AccessInfo.InvalidReason = "お試し版の使用期限が切れており、ご利用できません。"
                    Return AccessInfo
                End If
            End If
            'Add TRIAL対応 END

            Dim ToDay As Date
            ' Both term comparisons below use only the .Date part of this value, so the time of
            ' day never changes the result.
            ToDay = DateTime.Now

            ' 契約期間前判定
            ' 比較が日時型だったため、契約開始日より前日は操作可としていた
            ' 　日付型に正しく修正
            If SysInfo.FromKigen.Date > ToDay.Date Then
                ' A contract starting today is usable for the whole day; with FromKigen tomorrow
                ' the check rejects, with FromKigen today it passes.
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "契約開始日前のためご利用できません。"
                Return AccessInfo
            End If
            ' The end date is inclusive: ToKigen equal to today still passes, and only a ToKigen
            ' of yesterday or earlier is rejected as an expired licence.
            If SysInfo.ToKigen.Date < ToDay.Date Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "ライセンス切れのためご利用できません。"
                Return AccessInfo
            End If

            ' システム利用権限チェック
            Dim SubSystemPermissionDac As New SubSystemPermissionDac
            ' The grant is looked up for AccessInfo.UserID, so the object must carry the user
            ' being checked.
            If SubSystemPermissionDac.HasPermission(UserContext.JimushoID, AccessInfo.UserID, AccessInfo.SubSystemID) = False Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "このシステムを利用する権限がありません。"
                Return AccessInfo
            End If

        End If

        ' 機能

        If AccessInfo.FuncID = "" Then
            ' An item with no FuncID is a system-level check only; reaching here means it passed.
            Return AccessInfo
        End If

        Dim FuncListDac As New FuncListDac
        If LocalType = FwkConst.LocalType.Mobile Then
            ' The mobile restriction is consulted only when the caller reports the mobile local
            ' type; other callers skip it.
            If FuncListDac.UseMobile(AccessInfo.FuncID) = False Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "モバイルでは使用できない機能です。"
                Return AccessInfo
            End If
        End If

        Dim FuncInfo As FuncInfoResultData
        FuncInfo = FuncListDac.GetFuncInfo(AccessInfo.FuncID)
        ' An unknown FuncID is not rejected; the item keeps Valid True, so only registered
        ' functions are restricted.
        If FuncInfo Is Nothing Then
            ' そんな機能はない
            Return AccessInfo
        End If

        ' The user record is read for AccessInfo.UserID; without one no function can be granted,
        ' so the item is rejected.
        Dim UserInfoDac As New UserInfoDac
        Dim UserInfo As UserInfoResultData
        UserInfo = UserInfoDac.GetUserInfo(UserContext.JimushoID, AccessInfo.UserID)

        If UserInfo Is Nothing Then
            AccessInfo.Valid = False
            AccessInfo.InvalidReason = "該当するユーザが設定されていません。"
            Return AccessInfo
        End If

        ' Manager functions are decided by the admin flag alone: an admin passes without the
        ' per-function grant check below, and a non-admin is rejected.
        If FuncInfo.ManagerFlg = True Then
            ' 管理者機能
            If UserInfo.AdminiPermission = False Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "管理者専用機能のため、ご利用できません。"
                Return AccessInfo
            Else
                Return AccessInfo
            End If
        End If

        ' 機能利用権限
        If UserInfo.FuncPermissionFlg = False Then
            ' Users without the all-function flag need an explicit grant row for this function;
            ' users with it pass without one.
            Dim FuncPermissionDac As New FuncPermissionDac
            If FuncPermissionDac.HasPermission(UserContext.JimushoID, AccessInfo.UserID, AccessInfo.FuncID) = False Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "この機能を利用する権限がありません。"
                Return AccessInfo
            End If
        End If

        ' OK
        Return AccessInfo

    End Function

    ''' <summary>顧問契約の期限のチェックをする</summary>
    Public Function CheckKomonsakiKigen(ByVal usercontext As UserContextData) As Boolean

        ' True only when the office has a positive client licence count whose ToKigen is today or
        ' later; no licence, an expired term, or any error in the lookup, including a Nothing
        ' result, gives False. Example: a count of 5 with ToKigen yesterday gives False.
        Dim SystemInfoDac As New SystemInfoDac
        Try
            '顧問契約の有効期限を取得し処理をする
            Dim licence As KomonsakiLicenseData = SystemInfoDac.GetKomonsakiLicense(usercontext.JimushoID)

            ' NInt turns a missing count into a number before the comparison, so a count of zero
            ' or null falls through to False.
            If NullReplace.NInt(licence.KomonsakiLicense) > 0 Then
                If licence.KomonsakiToKigen < DateTime.Today Then
                    Return False
                Else
                    Return True
                End If
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "一括処理権限チェック"

    ' 2008/10/23 作成

    ''' <summary>すべての権限チェックを行う</summary>
    ''' <remarks>
    ''' ■ SEにて使用されている
    ''' </remarks>
    Public Function HasAllPermission(ByVal UserContext As UserContextData, ByVal AccessCollection As AccessControllerInfoCollection, ByVal LocalType As FwkConst.LocalType) As AccessControllerInfoCollection

        ' Results go into a new collection in input order; HasPermissionKani fills Valid and
        ' InvalidReason on each input item and returns that same object.
        Dim AccessInfo As AccessControllerInfoCollection = New AccessControllerInfoCollection

        Dim FuncListDac As New FuncListDac
        Dim FuncPermissionDac As New FuncPermissionDac

        ' SubSystemLevel 1
        Dim UserInfoDac As New UserInfoDac
        Dim UserInfo As UserInfoResultData
        ' These lookups run once per call and are shared by every item, so the loop below makes no
        ' database calls of its own. User info, system info and the subsystem grant all belong to
        ' the context's user and current SubSystemID, not to each item's own SubSystemID or
        ' UserID.
        UserInfo = UserInfoDac.GetUserInfo(UserContext.JimushoID, UserContext.User.UserID)

        Dim FuncList As DataSet
        Dim FuncPermissionInfo As DataSet

        Dim SystemControlDac As New SystemControlDac
        Dim SubSystemPermissionDac As New SubSystemPermissionDac

        Dim SysInfoR As SystemInfoResultData
        Dim HasSubSystemPermission As Boolean
        Dim KomonsakiUserFlg As Boolean

        SysInfoR = SystemControlDac.GetSystemInfo(UserContext.JimushoID, UserContext.SubSystemID)
        HasSubSystemPermission = SubSystemPermissionDac.HasPermission(UserContext.JimushoID, UserContext.User.UserID, UserContext.SubSystemID)
        KomonsakiUserFlg = Me.IsKomonsakiUser(UserContext, UserContext.User.UserID)

        ' The full function list and the office's whole function-grant list are loaded here so
        ' each item can be filtered in memory.
        FuncList = FuncListDac.GetFuncList()
        FuncPermissionInfo = FuncPermissionDac.PermissionList(UserContext.JimushoID)

        For i As Integer = 0 To AccessCollection.Count - 1
            '2010/04/22 顧問先でKKTの場合対応の為処理を共通関数に振り分ける
            AccessInfo.add(HasPermissionKani(UserContext, AccessCollection.GetAccessControllerInfoData(i), LocalType, Me.isRemote(UserContext), KomonsakiUserFlg, Me.isCloud(UserContext), _
                                             SysInfoR, HasSubSystemPermission, FuncList, UserInfo, FuncPermissionInfo))
        Next

        Return AccessInfo

    End Function

    ''' <summary>
    ''' Gathers the same shared data as HasAllPermission into one FwkHasAllPermissionData, so it can
    ''' be fetched once and handed to HasAllPermissionDBLess; the data reflects the moment of this
    ''' call.
    ''' </summary>
    Public Function GetHasAllPermissionData(ByVal UserContext As UserContextData) As FwkHasAllPermissionData
        Dim FuncListDac As New FuncListDac
        Dim FuncPermissionDac As New FuncPermissionDac
        Dim hasAllPermissionData As New FwkHasAllPermissionData

        ' SubSystemLevel 1
        Dim UserInfoDac As New UserInfoDac
        Dim SystemControlDac As New SystemControlDac
        Dim SubSystemPermissionDac As New SubSystemPermissionDac

        hasAllPermissionData.UserInfo = UserInfoDac.GetUserInfo(UserContext.JimushoID, UserContext.User.UserID)
        hasAllPermissionData.SystemInfo = SystemControlDac.GetSystemInfo(UserContext.JimushoID, UserContext.SubSystemID)
        hasAllPermissionData.HasSubSystemPermission = SubSystemPermissionDac.HasPermission(UserContext.JimushoID, UserContext.User.UserID, UserContext.SubSystemID)
        hasAllPermissionData.KomonsakiUserKbn = Me.IsKomonsakiUser(UserContext, UserContext.User.UserID)
        hasAllPermissionData.FuncList = FuncListDac.GetFuncList()
        hasAllPermissionData.FuncPermissionInfo = FuncPermissionDac.PermissionList(UserContext.JimushoID)

        Return hasAllPermissionData
    End Function

    ''' <summary>
    ''' Runs the per-item checks against data fetched earlier by GetHasAllPermissionData, so no
    ''' permission queries are made here. permissionData itself must not be Nothing; a Nothing
    ''' SystemInfo or UserInfo inside it is reported as not installed or as an unknown user.
    ''' </summary>
    Public Function HasAllPermissionDBLess(ByVal UserContext As UserContextData, ByVal AccessCollection As AccessControllerInfoCollection, ByVal LocalType As FwkConst.LocalType, ByVal permissionData As FwkHasAllPermissionData) As AccessControllerInfoCollection

        Dim AccessInfo As AccessControllerInfoCollection = New AccessControllerInfoCollection
        For i As Integer = 0 To AccessCollection.Count - 1
            AccessInfo.add(HasPermissionKani(UserContext, AccessCollection.GetAccessControllerInfoData(i), LocalType, Me.isRemote(UserContext), permissionData.KomonsakiUserKbn, Me.isCloud(UserContext), _
                                             permissionData.SystemInfo, permissionData.HasSubSystemPermission, permissionData.FuncList, permissionData.UserInfo, permissionData.FuncPermissionInfo))
        Next
        Return AccessInfo
    End Function

    ''' <summary>
    ''' Mirrors HasPermission but reads everything from its arguments instead of the database. The
    ''' order differs slightly: the cloud check precedes the client-user checks, and the Kkt menu
    ''' rule applies only inside the client-user branch.
    ''' </summary>
    Private Function HasPermissionKani(ByVal UserContext As UserContextData, ByVal AccessInfo As AccessControllerInfoData, ByVal LocalType As FwkConst.LocalType, _
                                  ByVal isRemote As Boolean, ByVal isKomonsakiUser As Boolean, ByVal isCloud As Boolean, ByVal SystemInfo As SystemInfoResultData, ByVal HasSubSystemPermission As Boolean, _
                                  ByVal FuncList As DataSet, ByVal UserInfo As UserInfoResultData, ByVal FuncPermissionInfo As DataSet) As AccessControllerInfoData

        ' 先ず無効とする
        AccessInfo.Valid = True
        ' Same reset as in HasPermission: start valid with no reason, and let the first failing
        ' check below overwrite both and return.
        AccessInfo.InvalidReason = ""

        ' リモート可否
        If AccessInfo.IsRemoteEnabled = False Then
            If isRemote Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "リモート環境では使用できません。"
                Return AccessInfo
            End If
        End If

        'クラウド可否
        If AccessInfo.IsCloudEnabled = False Then
            If isCloud Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "クラウド環境では使用できません。"
                Return AccessInfo
            End If
        End If

        ' 顧問先ユーザ
        If isKomonsakiUser Then
            ' Client users are rejected unless the item allows them; non-client users skip both
            ' checks in this block.
            If AccessInfo.UseKomonsakiUser = False Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "顧問先ユーザでは使用できません。"
                Return AccessInfo
            End If

            '2010年版以降の顧問先メニュー内修正
            If AccessInfo.SubSystemID = "Kkt" AndAlso _
                UserContext.SubSystemVersion < 2010 AndAlso _
                AccessInfo.FormID = "frmKktMenu" AndAlso _
                AccessInfo.ControlID = "btnGuideInfo" Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "顧問先ユーザでは使用できません。"
                Return AccessInfo
            End If
        End If

        ' 次にシステム
        If AccessInfo.SubSystemID = "Fwk" Or _
          AccessInfo.SubSystemID = "Cmm" Or _
          AccessInfo.SubSystemID = "" Then
        Else

            ' SystemInfo belongs to the context's current subsystem as loaded by the caller, so an
            ' item naming a different subsystem is judged by that data.
            If SystemInfo Is Nothing Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "システムがインストールされていません。"
                Return AccessInfo
            End If

            'Add TRIAL対応 BEGIN
            If SystemInfo.TrialFlg = True Then
                Dim ToKigen As Date
                Dim TrialToday As Date
                ToKigen = SystemInfo.ToKigen
                TrialToday = System.DateTime.Today
                If TrialToday > ToKigen Then
                    AccessInfo.Valid = False
                    AccessInfo.InvalidReason = "お試し版の使用期限が切れており、ご利用できません。"
                    Return AccessInfo
                End If
            End If
            'Add TRIAL対応 END

            Dim ToDay As Date
            ' Same date-only comparisons as in HasPermission: FromKigen after today or ToKigen
            ' before today rejects, and both boundary days pass.
            ToDay = DateTime.Now

            ' 契約期間前判定
            ' 比較が日時型だったため、契約開始日より前日は操作可としていた
            ' 　日付型に正しく修正
            If SystemInfo.FromKigen.Date > ToDay.Date Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "契約開始日前のためご利用できません。"
                Return AccessInfo
            End If
            If SystemInfo.ToKigen.Date < ToDay.Date Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "ライセンス切れのためご利用できません。"
                Return AccessInfo
            End If

            ' システム利用権限チェック
            If HasSubSystemPermission = False Then
                ' The subsystem grant was resolved once by the caller for the context user and
                ' current subsystem.
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "このシステムを利用する権限がありません。"
                Return AccessInfo
            End If

        End If

        ' 機能
        If AccessInfo.FuncID = "" Then
            Return AccessInfo
        End If

        ' Only functions whose PermissionFlg is 'True' are found; a FuncID with no such row is
        ' treated like an unknown function and passes below. The FuncID is placed inside quotes in
        ' the filter text as given.
        Dim funcData() As DataRow = FuncList.Tables("FuncList").Select(String.Format("PermissionFlg = 'True' AND FuncID = '{0}'", AccessInfo.FuncID))

        If LocalType = FwkConst.LocalType.Mobile Then
            ' データがある場合を前提にしてる
            If 0 < funcData.Length Then
                ' A null UseMobile counts as False, so for mobile callers such a function is
                ' rejected.
                If NullReplace.NBool(funcData(0)("UseMobile")) = False Then
                    AccessInfo.Valid = False
                    AccessInfo.InvalidReason = "モバイルでは使用できない機能です。"
                    Return AccessInfo
                End If
            End If
        End If

        ' Reached with no row when the function is unknown or not permission-controlled; the item
        ' stays valid.
        If funcData.Length = 0 Then
            Return AccessInfo
        End If

        If UserInfo Is Nothing Then
            AccessInfo.Valid = False
            AccessInfo.InvalidReason = "該当するユーザが設定されていません。"
            Return AccessInfo
        End If

        ' The length test repeats what the early return above already ensures; a null ManagerFlg
        ' counts as not a manager function.
        If 0 < funcData.Length AndAlso NullReplace.NBool(funcData(0)("ManagerFlg")) = True Then
            ' 管理者機能
            If UserInfo.AdminiPermission = False Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "管理者専用機能のため、ご利用できません。"
                Return AccessInfo
            Else
                Return AccessInfo
            End If
        End If

        ' 機能利用権限
        If UserInfo.FuncPermissionFlg = False Then
            ' Any row for this function and AccessInfo.UserID in the preloaded grant table is
            ' enough; users with FuncPermissionFlg set pass without a row.
            Dim funcPermissionData As DataRow() = FuncPermissionInfo.Tables("FuncPermissionList").Select(String.Format("FuncID = '{0}' AND UserID = '{1}'", AccessInfo.FuncID, AccessInfo.UserID))
            If funcPermissionData.Length = 0 Then
                AccessInfo.Valid = False
                AccessInfo.InvalidReason = "この機能を利用する権限がありません。"
                Return AccessInfo
            End If
        End If

        ' OK
        Return AccessInfo

    End Function

#End Region

#Region "Cloud"

    ''' <summary>
    ''' Office-scoped questions answered entirely by the user data layer; neither this nor
    ''' CheckPermissionNotEnough adds handling of its own.
    ''' </summary>
    Public Function HasPermissionCloud(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
        Dim UserInfoDac As New UserInfoDac
        Return UserInfoDac.GetHasPermission(UserContext.JimushoID, UserID)
    End Function

    Public Function CheckPermissionNotEnough(ByVal UserContext As UserContextData) As Boolean
        Dim UserInfoDac As New UserInfoDac
        Return UserInfoDac.CheckPermissionNotEnough(UserContext.JimushoID)
    End Function

#End Region

#Region "インストール制御"

    ''' <summary>システムがインストールされているかどうか（顧問先未確定）</summary>
    Public Function IsSubSystemInstall(ByVal userContext As UserContextData, ByVal subSystemID As String) As Boolean
        ' Installation is checked per office and subsystem; unlike the permission checks, the
        ' framework IDs get no special treatment here.
        Dim systemControlDac As New SystemControlDac
        Return systemControlDac.IsInstall(userContext.JimushoID, subSystemID)
    End Function

    ''' <summary>すべてのシステムがインストールされているかどうか（顧問先未確定）</summary>
    ''' <remarks>ならば、True</remarks>
    ''' <returns></returns>
    Public Function IsSubSystemInstallMulti(ByVal userContext As UserContextData, ByVal subSystremList As List(Of String)) As Boolean
        ' The whole list goes to one data-layer call rather than one IsSubSystemInstall call per
        ' entry.
        Return New SystemControlDac().IsInstallMulti(userContext.JimushoID, subSystremList)
    End Function

#End Region

#Region "システム情報"

    Public Function HasLicence(ByVal userContext As UserContextData, ByVal subSystemID As String) As Boolean
        Dim NkyuyoSetKbn As FwkConst.NkyuyoSetKbn

        ' The licence check depends on the office's input-mistake-prevention setting, which
        ' CheckNkyuyoSet resolves, falling back to None on any error, before the query.
        NkyuyoSetKbn = Me.CheckNkyuyoSet(userContext)
        Return New SystemControlDac().HasLicence(userContext.JimushoID, subSystemID, NkyuyoSetKbn)
    End Function

    Public Function GetSystemInfo(ByVal userContext As UserContextData, ByVal subSystemID As String) As SystemInfoResultData
        Dim systemControlDac As New SystemControlDac
        ' The row object is returned as the data layer gives it; HasPermission treats Nothing from
        ' this lookup as not installed.
        Return systemControlDac.GetSystemInfo(userContext.JimushoID, subSystemID)
    End Function

    '2009/03/13 残修正 メソッド追加 version3.8 start
    ''' <summary>
    ''' 財務08システムがインストールされているか
    ''' </summary>
    ''' <param name="usercontext">ユーザーコンテキスト</param>
    ''' <returns>0:財務08でないorインストールされていない 1:財務08 2:Zai_towa3</returns>
    ''' <remarks>財務08の場合は集計部門を登録する</remarks>
    Public Function isZaimu(ByVal usercontext As UserContextData) As FwkConst.ZaiSystemKbn
        ' Nothing assigns the enum's zero value; every path that reaches the final Return
        ' overwrites it first.
        Dim ZaimuSystemFlg As FwkConst.ZaiSystemKbn = Nothing

        ' Without the "Zai" subsystem installed the answer is IsNotZaimu, and neither user kind is
        ' looked up.
        If Not Me.IsSubSystemInstall(usercontext, "Zai") Then
            Return FwkConst.ZaiSystemKbn.IsNotZaimu
        End If

        Try
            ' A client user's kind comes from that user's own record, converted
            ' into the enum. Office users get the office-wide value.
            If Me.IsKomonsakiUser(usercontext, usercontext.User.UserID) Then
                Dim UserInfoDac As New UserInfoDac()

                Return CType(UserInfoDac.GetKeiriSystemKbn(usercontext.JimushoID, usercontext.User.UserID), FwkConst.ZaiSystemKbn)
            Else
                Dim SystemControlDac As New SystemControlDac()
                ZaimuSystemFlg = SystemControlDac.isZaimu(usercontext.JimushoID)
            End If

        Catch ex As Exception
            ' Any failure in either lookup maps to IsNotZaimu.
            ZaimuSystemFlg = FwkConst.ZaiSystemKbn.IsNotZaimu
        End Try

        Return ZaimuSystemFlg

    End Function
    '2009/03/13 残修正 メソッド追加 version3.8 end

#End Region

#Region "顧問先ユーザの顧問先権限の修正"

    ''' <summary>事務所内の全ての顧問先ユーザの顧問先権限に指定された顧問先を設定する</summary>
    Public Sub SetAllUserKomonsakiPermission( _
        ByVal usercontext As UserContextData, _
        ByVal komonsakiID As String, _
        Optional ByVal con As SqlConnection = Nothing, _
        Optional ByVal trans As SqlTransaction = Nothing _
    )

        ' Adds the given client to the grant list of each office user who lacks it. con and trans
        ' go to the listing, the grant lookup and the insert so the caller can run them in its own
        ' transaction; the client-user test is not given them.
        Dim userInfoDac As New UserInfoDac

        Dim userInfoList As UserInfoResultData()
        userInfoList = userInfoDac.GetUserInfoList(usercontext.JimushoID, con, trans)

        ' A Nothing or empty user list ends the method without writing anything.
        If userInfoList Is Nothing Then
            Exit Sub
        End If

        If userInfoList.Length <= 0 Then
            Exit Sub
        End If

        Dim hasPermission As Boolean
        Dim insertCount As Integer
        Dim komonsakiPermissionDac As New KomonsakiPermissionDac

        hasPermission = True
        For Each userInfo As UserInfoResultData In userInfoList
            ' Client users and users already allowed every client are skipped; the rest get a row
            ' only when HasPermission finds none, so a user who already has the grant is not
            ' inserted again.
            If IsKomonsakiUser(usercontext, userInfo.UserID) = False AndAlso _
                userInfo.KomonsakiPermissionFlg = False Then
                hasPermission = komonsakiPermissionDac.HasPermission(usercontext.JimushoID, userInfo.UserID, komonsakiID, con, trans)
                If hasPermission = False Then
                    insertCount = komonsakiPermissionDac.SetUserPermissionInsert(usercontext, komonsakiID, userInfo.UserID, con, trans)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' 顧問先を複写した際に複写元顧問先の顧問先権限を全てコピーする
    ''' </summary>
    ''' <param name="ArgUseContext"></param>
    ''' <param name="ArgMotoKmnID"></param>
    ''' <param name="ArgSakiKmnID"></param>
    Public Sub SetCopyKomonsakiPermission(ByVal ArgUseContext As UserContextData, _
                                          ByVal ArgMotoKmnID As String, ByVal ArgSakiKmnID As String, _
                                          Optional ByVal ArgCon As SqlConnection = Nothing, Optional ByVal ArgTrans As SqlTransaction = Nothing)

        Dim KomonsakiPermissionDac As New KomonsakiPermissionDac
        Dim dr As DataRow
        Dim drs As DataRow()
        Try

            ' A Nothing or blank source or destination ID makes the copy a no-op, before anything
            ' is deleted.
            If ArgMotoKmnID Is Nothing OrElse Trim(ArgMotoKmnID).Length < 1 Then
                Exit Sub
            End If
            If ArgSakiKmnID Is Nothing OrElse Trim(ArgSakiKmnID).Length < 1 Then
                Exit Sub
            End If

            '先に複写先の事務所内顧問先は削除しておく
            KomonsakiPermissionDac.SetKomonsakiPermissionListDelete(ArgUseContext, ArgSakiKmnID, Nothing, ArgCon, ArgTrans)

            '複写元の顧問先ユーザーの顧問先権限でカレントユーザー表示する
            'ユーザー権限設定画面の顧問先ツリーを展開しているように処理
            Dim joken As String = "KomonsakiID = " & ArgMotoKmnID
            ' The destination's existing grants were cleared just above; now the office's full
            ' grant list is filtered in memory to the source client's rows, with the ID placed in
            ' the filter without quotes. Each non-client user found gets the destination client.
            drs = KomonsakiPermissionDac.PermissionList(ArgUseContext.JimushoID, ArgCon, ArgTrans).Tables(0).Select(joken)
            If Not drs Is Nothing AndAlso drs.Length > 0 Then
                For Each dr In drs
                    If Me.IsKomonsakiUser(ArgUseContext, NullReplace.NStr(dr("UserID"))) = False Then
                        KomonsakiPermissionDac.SetUserPermissionInsert(ArgUseContext, ArgSakiKmnID, NullReplace.NStr(dr("UserID")), ArgCon, ArgTrans)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Errors go back to the caller, who owns any transaction passed in; the Finally only
            ' drops local references.
            Throw ex
        Finally
            KomonsakiPermissionDac = Nothing
            drs = Nothing
            dr = Nothing
        End Try

    End Sub


#End Region

#Region "顧問先制限"

    ''' <summary>制限の判定</summary>
    Public Function CheckRestriction(ByVal userContext As UserContextData) As RestrictionResultData

        Dim restrictionResult As New RestrictionResultData

        Dim systemInfoDac As New SystemInfoDac
        Dim systemInfoDs As DataSet = systemInfoDac.GetSystemInfo(userContext.JimushoID)
        ' Reads the first SystemInfo row of the office, which must exist or the indexing raises.
        ' Without the low-cost flag no limit applies and the client count is never queried.
        Dim lowCostFlg As Boolean = NullReplace.NBool(systemInfoDs.Tables("SystemInfo").Rows(0)("LowCostFlg"))
        Dim lowCostKomonsakiCount As Integer = NullReplace.NInt(systemInfoDs.Tables("SystemInfo").Rows(0)("LowCostKomonsakiCount"))
        If Not lowCostFlg Then
            restrictionResult.isMax = False
            restrictionResult.isOver = False
            restrictionResult.LowCostFlg = False
            restrictionResult.LowCostKomonsakiCount = 0
            Return restrictionResult
        End If
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim outerkomonsakiSummaryCount As Integer
        outerkomonsakiSummaryCount = KomonsakiUtilDac.GetOuterkomonsakiSummaryCount(userContext.JimushoID)

        ' Compares the office's outer client count with the licensed low-cost count. Example with
        ' a limit of 10: 12 clients gives isMax and isOver True, exactly 10 gives isMax only, 8
        ' gives neither; LowCostFlg is True in all three.
        If outerkomonsakiSummaryCount > lowCostKomonsakiCount Then
            restrictionResult.isMax = True
            restrictionResult.isOver = True
            restrictionResult.LowCostFlg = True
            restrictionResult.LowCostKomonsakiCount = lowCostKomonsakiCount
            Return restrictionResult
        ElseIf outerkomonsakiSummaryCount = lowCostKomonsakiCount Then
            restrictionResult.isMax = True
            restrictionResult.isOver = False
            restrictionResult.LowCostFlg = True
            restrictionResult.LowCostKomonsakiCount = lowCostKomonsakiCount
            Return restrictionResult
        Else
            restrictionResult.isMax = False
            restrictionResult.isOver = False
            restrictionResult.LowCostFlg = True
            restrictionResult.LowCostKomonsakiCount = lowCostKomonsakiCount
            Return restrictionResult
        End If

    End Function

    ''' <summary>オプションライセンスによる制限の判定(顧問先11社パック用) 'Add 2011.09.16</summary>
    Public Function CheckRestrictionByOptionLisence(ByVal userContext As UserContextData) As RestrictionResultData

        Dim restrictionResult As New RestrictionResultData
        ' The option check goes through a separate instance; since the class keeps no state, this
        ' behaves like calling HasOptionLicence on Me.
        Dim ZaiAccess As New FwkAccessControllerLogic
        Dim ol As OptionLicenceData = ZaiAccess.HasOptionLicence(userContext, "Cmm", "komon11")
        ' The pack size is fixed at 11 here rather than read from SystemInfo.
        Dim lowCostKomonsakiCount As Integer = 11
        Dim outerkomonsakiSummaryCount As Integer
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        ' The client count is fetched before the licence test so CurrentKomonsakiCount is filled
        ' on every return, including the unlicensed one.
        outerkomonsakiSummaryCount = KomonsakiUtilDac.GetOuterkomonsakiSummaryCount(userContext.JimushoID)

        If ol.LicenceState <> FwkConst.OptionLicenceKbn.HasLicence Then
            restrictionResult.isMax = False
            restrictionResult.isOver = False
            restrictionResult.LowCostFlg = False
            ' Assigning Nothing to the Integer count sets it to zero.
            restrictionResult.LowCostKomonsakiCount = Nothing
            restrictionResult.CurrentKomonsakiCount = outerkomonsakiSummaryCount '2011/12/20 added
            Return restrictionResult
        End If

        ' Same three-way split as CheckRestriction with the fixed limit: 12 clients is over, 11 is
        ' at the maximum, 10 or fewer is under.
        If lowCostKomonsakiCount < outerkomonsakiSummaryCount Then
            restrictionResult.isMax = True
            restrictionResult.isOver = True
            restrictionResult.LowCostFlg = True
            restrictionResult.LowCostKomonsakiCount = lowCostKomonsakiCount
            restrictionResult.CurrentKomonsakiCount = outerkomonsakiSummaryCount  '2011/12/20 added
            Return restrictionResult
        ElseIf lowCostKomonsakiCount = outerkomonsakiSummaryCount Then
            restrictionResult.isMax = True
            restrictionResult.isOver = False
            restrictionResult.LowCostFlg = True
            restrictionResult.LowCostKomonsakiCount = lowCostKomonsakiCount
            restrictionResult.CurrentKomonsakiCount = outerkomonsakiSummaryCount  '2011/12/20 added
            Return restrictionResult
        Else
            restrictionResult.isMax = False
            restrictionResult.isOver = False
            restrictionResult.LowCostFlg = True
            restrictionResult.LowCostKomonsakiCount = lowCostKomonsakiCount
            restrictionResult.CurrentKomonsakiCount = outerkomonsakiSummaryCount  '2011/12/20 added
            Return restrictionResult
        End If

    End Function

    ''' <summary>入力ミス防止プランの設定の判定</summary>
    Public Function CheckNkyuyoSet(ByVal usercontext As UserContextData) As FwkConst.NkyuyoSetKbn
        Dim SystemInfoDac As New SystemInfoDac
        Try
            Dim systemInfoDs As DataSet = SystemInfoDac.GetSystemInfo(usercontext.JimushoID)
            ' Only the text "1" selects NoValid; "0", any other value, a null column or a failed
            ' lookup all give None.
            Dim NkyuyoSetKbn As String = NullReplace.NStr(systemInfoDs.Tables("SystemInfo").Rows(0)("NkyuyoSetKbn"))
            If NkyuyoSetKbn = "0" Then
                Return FwkConst.NkyuyoSetKbn.None
            ElseIf NkyuyoSetKbn = "1" Then
                Return FwkConst.NkyuyoSetKbn.NoValid
            Else
                Return FwkConst.NkyuyoSetKbn.None
            End If
        Catch ex As Exception
            Return FwkConst.NkyuyoSetKbn.None
        End Try
    End Function

#End Region  ' 顧問先制限

#Region "DSSライセンスのチェック"
    ''' <summary>
    ''' 指定されたパッケージに対するDSSライセンスの判定を行う
    ''' </summary>
    ''' <param name="userContext">UserContext</param>
    ''' <param name="PackageID">パッケージID</param>
    ''' <returns>パッケージに対するDSSライセンス有無情報</returns>
    Public Function CheckDssLicence(ByVal userContext As UserContextData, ByVal PackageID As FwkConst.PackageID) As DssLicenceInfoData
        ' Resolves the package to its subsystem, finds the current client's data version for it,
        ' and reports that version's display text and whether DSS licence info exists for the
        ' package and version. Any failure returns False with an empty display version.
        Dim retObj As DssLicenceInfoData
        retObj = New DssLicenceInfoData()

        Try
            Dim ds As DataSet
            Dim dataversion As Integer
            Dim SubSystemID As String = ""
            Dim DisplayVersion As String
            Dim HasDssLicenceInfo As Boolean

            ' Npc and Zps, like any value not listed, leave SubSystemID empty, so the lookup below
            ' runs with an empty subsystem ID.
            Select Case PackageID
                Case FwkConst.PackageID.Hts
                    SubSystemID = "Hts"
                Case FwkConst.PackageID.Kkt
                    SubSystemID = "Kkt"
                Case FwkConst.PackageID.Nen
                    SubSystemID = "Nen"
                Case FwkConst.PackageID.Npc
                Case FwkConst.PackageID.Zps
                Case FwkConst.PackageID.Szk
                    SubSystemID = "Szk"
            End Select

            DisplayVersion = ""
            HasDssLicenceInfo = False
            Dim KomonsakiUtilDac As New KomonsakiUtilDac
            ' Reads the processing row of the context's current client (Komonsaki.NaibuID) for
            ' that subsystem; no row leaves the result False with no display version.
            ds = KomonsakiUtilDac.GetShoriKbn(userContext.JimushoID, userContext.Komonsaki.NaibuID, SubSystemID)
            If ds.Tables("Table").Rows.Count > 0 Then
                Dim SubSystemUseFlg As Boolean
                SubSystemUseFlg = NullReplace.NBool(ds.Tables("Table").Rows(0)("SubSystemUseFlg"))
                ' A client that does not use the subsystem is reported as licensed, with no
                ' display version.
                If SubSystemUseFlg = False Then
                    HasDssLicenceInfo = True
                Else
                    dataversion = NullReplace.NInt(ds.Tables("Table").Rows(0)("dataVersion"))
                    Dim VersionControlDac As New VersionControlDac
                    Dim ds2 As DataSet
                    ds2 = VersionControlDac.GetSubSystemVersionHistoryAll(userContext.JimushoID, SubSystemID)
                    ' The version history is filtered to the client's data version; with no
                    ' matching row the licence is not checked and stays False. The same filter
                    ' runs twice, once to test and once to take the first row.
                    If ds2.Tables("VersionControl").Select(" dataVersion = '" & dataversion & "'").Length <> 0 Then
                        Dim dr As DataRow
                        dr = CType(ds2.Tables("VersionControl").Select(" dataVersion = '" & dataversion & "'").GetValue(0), DataRow)
                        DisplayVersion = NullReplace.NStr(dr("DisplayVersion"))
                        Dim DssLicenceInfoDac As New DssLicenceInfoDac
                        HasDssLicenceInfo = DssLicenceInfoDac.HasDssLicenceInfo(userContext.JimushoID, PackageID, dataversion)
                    End If
                End If
            End If

            retObj.HasDssLicenceInfo = HasDssLicenceInfo
            retObj.DisplayVersion = DisplayVersion
            Return retObj

        Catch ex As Exception
            retObj.HasDssLicenceInfo = False
            retObj.DisplayVersion = ""
            Return retObj
        End Try
    End Function

    ''' <summary>
    ''' 指定されたパッケージに対するDSSライセンスの判定を行う
    ''' </summary>
    ''' <param name="userContext">UserContext</param>
    ''' <param name="PackageID">パッケージID</param>
    ''' <param name="ShoriKbnDS">顧問先に対する処理状況が格納されたデータセット</param>
    ''' <param name="VersionCtrlDS">各サブシステムバージョンが格納されたデータセット</param>
    ''' <param name="DssLicenceDS">D.S.S.利用情報が格納されたデータセット</param>
    ''' <returns>パッケージに対するDSSライセンス有無情報</returns>
    Public Function CheckDssLicenceByDS(ByVal userContext As UserContextData, ByVal PackageID As FwkConst.PackageID, ByVal ShoriKbnDS As DataSet, ByVal VersionCtrlDS As DataSet, ByVal DssLicenceDS As DataSet) As DssLicenceInfoData
        ' Same decision as CheckDssLicence, but every lookup is a filter over DataSets passed in,
        ' such as the three built by GetDataSetForCheckDssLicenceByDS, so checking many packages
        ' needs no further queries.
        Dim retObj As DssLicenceInfoData
        retObj = New DssLicenceInfoData()

        Try
            Dim dataversion As Integer
            Dim SubSystemID As String = ""
            Dim DisplayVersion As String
            Dim HasDssLicenceInfo As Boolean
            Select Case PackageID
                Case FwkConst.PackageID.Hts
                    SubSystemID = "Hts"
                Case FwkConst.PackageID.Kkt
                    SubSystemID = "Kkt"
                Case FwkConst.PackageID.Nen
                    SubSystemID = "Nen"
                Case FwkConst.PackageID.Npc
                Case FwkConst.PackageID.Zps
                Case FwkConst.PackageID.Szk
                    SubSystemID = "Szk"
            End Select

            'マイクロソフトのウィルス対策
            Dim DataRows_ArrayForCheckDristribution5() As DataRow
            ' The processing table holds rows for several subsystems, so it is filtered by
            ' SubSystemID here instead of being queried per subsystem.
            DataRows_ArrayForCheckDristribution5 = ShoriKbnDS.Tables("Table").Select("SubSystemID = '" & SubSystemID & "'")

            DisplayVersion = ""
            HasDssLicenceInfo = False
            If DataRows_ArrayForCheckDristribution5.Length > 0 Then
                Dim SubSystemUseFlg As Boolean
                SubSystemUseFlg = NullReplace.NBool(DataRows_ArrayForCheckDristribution5(0)("SubSystemUseFlg"))
                If SubSystemUseFlg = False Then
                    HasDssLicenceInfo = True
                Else
                    dataversion = NullReplace.NInt(DataRows_ArrayForCheckDristribution5(0)("DataVersion"))
                    ' Version rows are matched on both subsystem and numeric data version; without
                    ' a match the result stays False with an empty display version.
                    If VersionCtrlDS.Tables("VersionControl").Select("SubSystemID = '" & SubSystemID & "' and DataVersion = " & dataversion).Length <> 0 Then
                        DisplayVersion = NullReplace.NStr(CType(VersionCtrlDS.Tables("VersionControl").Select("SubSystemID = '" & SubSystemID & "' and DataVersion = " & dataversion).GetValue(0), DataRow)("DisplayVersion"))
                        ' The licence table is keyed by the enum's name as text, from
                        ' PackageID.ToString, together with the data version; any matching row
                        ' means licensed.
                        If DssLicenceDS.Tables("M_FwkDssLicenceInfo").Select("PackageID = '" & PackageID.ToString & "' and DataVersion = " & dataversion).Length = 0 Then
                            HasDssLicenceInfo = False
                        Else
                            HasDssLicenceInfo = True
                        End If
                    End If
                End If
            End If

            retObj.HasDssLicenceInfo = HasDssLicenceInfo
            retObj.DisplayVersion = DisplayVersion
            Return retObj

        Catch ex As Exception
            retObj.HasDssLicenceInfo = False
            retObj.DisplayVersion = ""
            Return retObj
        End Try
    End Function

    ''' <summary>
    ''' 指定されたサブシステムバージョンに対するDSSライセンスの判定を行う
    ''' </summary>
    ''' <param name="userContext">UserContext</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <param name="DataVersion">データバージョン</param>
    ''' <returns>サブシステムに対するDSSライセンス有無情報</returns>
    Public Function CheckDssLicenceBySubSystem(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal DataVersion As Integer) As DssLicenceInfoData
        ' Subsystem variant: the caller supplies the data version, and the client's processing row
        ' is used only for its SubSystemUseFlg.
        Dim retObj As DssLicenceInfoData
        retObj = New DssLicenceInfoData()

        Try
            Dim ds As DataSet
            Dim DisplayVersion As String
            Dim HasDssLicenceInfo As Boolean

            DisplayVersion = ""
            HasDssLicenceInfo = False
            Dim KomonsakiUtilDac As New KomonsakiUtilDac
            ds = KomonsakiUtilDac.GetShoriKbn(userContext.JimushoID, userContext.Komonsaki.NaibuID, SubSystemID)
            If ds.Tables("Table").Rows.Count > 0 Then
                Dim SubSystemUseFlg As Boolean
                SubSystemUseFlg = NullReplace.NBool(ds.Tables("Table").Rows(0)("SubSystemUseFlg"))
                If SubSystemUseFlg = False Then
                    HasDssLicenceInfo = True
                Else
                    Dim dr As DataRow
                    Dim ds2 As DataSet
                    Dim VersionControlDac As New VersionControlDac
                    ' The version history must hold a row for the version looked up; if it does
                    ' not, GetValue(0) raises and the catch returns False with an empty display
                    ' version. For "Shz" at data version 2012 or later the display text comes from
                    ' the 2005 row, while the licence check still uses the DataVersion passed in;
                    ' e.g. Shz 2013 shows the 2005 text and checks 2013.
                    ds2 = VersionControlDac.GetSubSystemVersionHistoryAll(userContext.JimushoID, SubSystemID)
                    'マイクロソフトのウィルス対策対応-------------------------------
                    If SubSystemID = "Shz" And DataVersion >= 2012 Then
                        '累積税率を考慮し2012以降にVer3を利用する事（Vバージョ２０１２）
                        dr = CType(ds2.Tables("VersionControl").Select(" dataVersion = '2005'").GetValue(0), DataRow)
                        DisplayVersion = NullReplace.NStr(dr("DisplayVersion"))
                    Else
                        dr = CType(ds2.Tables("VersionControl").Select(" dataVersion = '" & DataVersion & "'").GetValue(0), DataRow)
                        DisplayVersion = NullReplace.NStr(dr("DisplayVersion"))
                    End If
                    '-------------------------------------------------------------------
                    Dim DssLicenceInfoDac As New DssLicenceInfoDac
                    ' Licence info is looked up with the SubSystemID where the package methods
                    ' pass a package ID.
                    HasDssLicenceInfo = DssLicenceInfoDac.HasDssLicenceInfo(userContext.JimushoID, SubSystemID, DataVersion)
                End If
            End If

            retObj.HasDssLicenceInfo = HasDssLicenceInfo
            retObj.DisplayVersion = DisplayVersion
            Return retObj

        Catch ex As Exception
            retObj.HasDssLicenceInfo = False
            retObj.DisplayVersion = ""
            Return retObj
        End Try
    End Function

    ''' <summary>
    ''' 指定されたサブシステムバージョンに対するDSSライセンスの判定を行う
    ''' </summary>
    ''' <param name="userContext">UserContext</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <param name="DataVersion">データバージョン</param>
    ''' <param name="ShoriKbnDS">顧問先に対する処理状況が格納されたデータセット</param>
    ''' <param name="VersionCtrlDS">各サブシステムバージョンが格納されたデータセット</param>
    ''' <param name="DssLicenceDS">D.S.S.利用情報が格納されたデータセット</param>
    ''' <returns>サブシステムに対するDSSライセンス有無情報</returns>
    Public Function CheckDssLicenceBySubSystemByDS(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal DataVersion As Integer, ByVal ShoriKbnDS As DataSet, ByVal VersionCtrlDS As DataSet, ByVal DssLicenceDS As DataSet) As DssLicenceInfoData
        ' Preloaded variant of CheckDssLicenceBySubSystem, reading the same three DataSets as
        ' CheckDssLicenceByDS.
        Dim retObj As DssLicenceInfoData
        retObj = New DssLicenceInfoData()

        Try
            Dim DisplayVersion As String
            Dim HasDssLicenceInfo As Boolean

            'マイクロソフトのウィルス対策
            Dim DataRows_ArrayForCheckDristribution6() As DataRow
            ' Rows are filtered by subsystem because the processing table covers every subsystem
            ' of the client.
            DataRows_ArrayForCheckDristribution6 = ShoriKbnDS.Tables("Table").Select("SubSystemID = '" & SubSystemID & "'")

            DisplayVersion = ""
            HasDssLicenceInfo = False
            If DataRows_ArrayForCheckDristribution6.Length > 0 Then
                Dim SubSystemUseFlg As Boolean
                SubSystemUseFlg = NullReplace.NBool(DataRows_ArrayForCheckDristribution6(0)("SubSystemUseFlg"))
                If SubSystemUseFlg = False Then
                    HasDssLicenceInfo = True
                Else
                    ' Same Shz rule as CheckDssLicenceBySubSystem; a missing version row raises
                    ' and ends in the catch with False.
                    If SubSystemID = "Shz" And DataVersion >= 2012 Then
                        '20110829　消費税変更によりVER3データのパックバージョンは「2012」を利用する（⇒課税方式変更対応後は「2013」）
                        DisplayVersion = NullReplace.NStr(CType(VersionCtrlDS.Tables("VersionControl").Select("SubSystemID = '" & SubSystemID & "' and DataVersion = 2005").GetValue(0), DataRow)("DisplayVersion"))
                    Else
                        DisplayVersion = NullReplace.NStr(CType(VersionCtrlDS.Tables("VersionControl").Select("SubSystemID = '" & SubSystemID & "' and DataVersion = " & DataVersion).GetValue(0), DataRow)("DisplayVersion"))
                    End If
                    ' The licence table's PackageID column is compared with the subsystem ID here,
                    ' whereas CheckDssLicenceByDS compares it with the package enum's name.
                    If DssLicenceDS.Tables("M_FwkDssLicenceInfo").Select("PackageID = '" & SubSystemID & "' and DataVersion = " & DataVersion).Length = 0 Then
                        HasDssLicenceInfo = False
                    Else
                        HasDssLicenceInfo = True
                    End If
                End If
            End If

            retObj.HasDssLicenceInfo = HasDssLicenceInfo
            retObj.DisplayVersion = DisplayVersion
            Return retObj

        Catch ex As Exception
            retObj.HasDssLicenceInfo = False
            retObj.DisplayVersion = ""
            Return retObj
        End Try
    End Function

    ''' <summary>
    ''' Builds the three DataSets the ByDS methods take, in their parameter order: index 0 the
    ''' current client's processing status across subsystems, index 1 the version history of all
    ''' subsystems, index 2 the office's DSS licence info. Errors propagate; the Finally only clears
    ''' local references.
    ''' </summary>
    Public Function GetDataSetForCheckDssLicenceByDS(ByVal userContext As UserContextData) As ArrayList
        Dim retAryL As New ArrayList
        Dim ds As DataSet
        Dim KomonsakiUtilDac As New KomonsakiUtilDac
        Dim VersionControlDac As New VersionControlDac
        Dim DssLicenceInfoDac As New DssLicenceInfoDac
        Try
            ds = KomonsakiUtilDac.GetShoriKbn(userContext.JimushoID, userContext.Komonsaki.NaibuID)
            retAryL.Add(ds)
            ds = VersionControlDac.GetSubSystemVersionHistoryAll(userContext.JimushoID)
            retAryL.Add(ds)
            ds = DssLicenceInfoDac.GetDssLicenceInfo(userContext.JimushoID)
            retAryL.Add(ds)

        Finally
            KomonsakiUtilDac = Nothing
            VersionControlDac = Nothing
            DssLicenceInfoDac = Nothing
        End Try

        Return retAryL
    End Function

#End Region  ' DSSライセンスのチェック

#Region "リモート可否"

    ''' <summary>リモート環境かどうか</summary>
    ''' <remarks>
    ''' ■ リモート起動したときにだけ値が入る値
    ''' 　  ところが、モバイル版納品物で　Dir.	SERVER\SE などの実行ファイル・コンフィグファイルの
    '''     役割の部分も実行できるようにしているため、リモート起動しても値が入らない
    ''' </remarks>
    Public Function isRemote(ByVal userContext As UserContextData) As Boolean
        ' The first command-line argument is the path of the running program; only its file name,
        ' upper-cased, is compared with the remote executable's name, so the test is
        ' case-insensitive and the context plays no part.
        Dim fileName As String
        ' リモート起動されているときのみ
        fileName = System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs()(0)).ToUpper()
        If fileName = "EPAPR.EXE" Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region ' リモート可否

#Region "リモート区分"

    Public Function GetRemoteKbn(ByVal usercontext As UserContextData) As String
        Dim RemoteKbn As String
        Dim systemInfoDac As SystemInfoDac
        Dim ds As DataSet

        systemInfoDac = New SystemInfoDac()

        Try
            ' Returns the RemoteKbn text of the first SystemInfo row; any failure, including a
            ' missing row, gives "0".
            ds = systemInfoDac.GetSystemInfo(usercontext.JimushoID)
            RemoteKbn = NullReplace.NStr(ds.Tables("SystemInfo").Rows(0)("RemoteKbn"))
        Catch ex As Exception
            RemoteKbn = "0"
        End Try
        Return RemoteKbn
    End Function

#End Region ' リモート区分

#Region "顧問先ユーザかどうか"

    ''' <summary>顧問先ユーザかどうか</summary>
    Public Function IsKomonsakiUser(ByVal userContext As UserContextData, ByVal UserID As String) As Boolean
        ' SystemInfoがないので、ここに持つしかない
        Dim userInfoDac As New UserInfoDac
        ' The function's own name serves as the result variable; it starts False and any exception
        ' from the lookup is swallowed, so an error reads as not a client user.
        IsKomonsakiUser = False
        Try
            IsKomonsakiUser = userInfoDac.GetKomonsakiUserKbn(userContext.JimushoID, UserID)
        Catch ex As Exception
        End Try
        Return IsKomonsakiUser
    End Function

    '2010/04/19 管理者しか実行できない顧問先選択画面の為 追加 start-------------------------------------------

    ''' <summary>
    ''' 管理者グループに属しているか？
    ''' </summary>
    ''' <param name="userContext"></param>
    Public Function IsAdminGroup(ByVal userContext As UserContextData) As Boolean

        ' Checks the Windows account running this process, taken from Environment.UserName, not
        ' the user in the context; it returns True as soon as one of its local groups is named
        ' exactly "Administrators".
        Dim pbuf As System.IntPtr
        Dim bufStart As System.IntPtr = IntPtr.Zero
        Dim count As Integer
        Dim total As Integer
        Dim index As Integer
        Dim datStruct As LOCALGROUP_USERS_INFO_0
        Dim temp As Object
        Dim Garr() As LOCALGROUP_USERS_INFO_0

        Try

            'ユーザーが属するローカルグループを取得
            NetUserGetLocalGroups(Nothing, System.Environment.UserName, 0, 0, pbuf, -1, count, total)
            ' The start address is kept apart because pbuf is advanced through the array and the
            ' buffer has to be freed from its start.
            bufStart = pbuf

            'Pointerにて格納された文字列を配列にコピー
            'strアレイにコピー
            ReDim Garr(count)
            ' Entries are read at steps of the managed structure's size from the start of the
            ' buffer; a zero pointer stops the walk before any read.
            For index = 0 To count - 1
                If pbuf.Equals(IntPtr.Zero) Then
                    Exit For
                End If
                temp = System.Runtime.InteropServices.Marshal.PtrToStructure(pbuf, GetType(LOCALGROUP_USERS_INFO_0))
                If temp Is Nothing Then
                    Garr(index) = datStruct
                Else
                    Garr(index) = CType(temp, LOCALGROUP_USERS_INFO_0)
                End If

                pbuf = New System.IntPtr(pbuf.ToInt64 + Marshal.SizeOf(GetType(LOCALGROUP_USERS_INFO_0)))

                ' Adminsitartorsグループに所属していたらTrueを返す
                If Garr(index).strGroupname = "Administrators" Then
                    Return True
                End If
            Next

            Return False

        Catch ex As Exception
            ' A failure while reading the groups reads as not an administrator; the Finally still
            ' frees the buffer whenever one was returned.
            Return False
        Finally
            If Not bufStart.Equals(IntPtr.Zero) Then
                NetApiBufferFree(bufStart)
            End If
        End Try
    End Function
    '2010/04/19 管理者しか実行できない顧問先選択画面の為 追加 end----------------------------------------------

#End Region ' 顧問先ユーザかどうか

#Region "SystemInfoからの取得"

#Region "顧問先ライセンス"

    Public Function GetKomonsakiLicense(ByVal userContext As UserContextData) As KomonsakiLicenseData
        Dim systemInfoDac As New SystemInfoDac
        Try
            ' An exception yields an empty KomonsakiLicenseData rather than propagating, whereas
            ' CheckKomonsakiKigen turns the same kind of failure into False.
            Return systemInfoDac.GetKomonsakiLicense(userContext.JimushoID)
        Catch ex As Exception
            Return New KomonsakiLicenseData
        End Try
    End Function

#End Region

#End Region ' SystemInfoからの取得

#Region "顧問先ユーザの顧問先ユーザの使用可否"

    ''' <summary>他の顧問先ユーザに使用可否</summary>
    Public Function IsKomonsakiUseKomonsakiUser( _
        ByVal UserContext As UserContextData, _
        ByVal KomonsakiID As String _
    ) As Boolean
        Dim UserInfoDac As New UserInfoDac
        Return UserInfoDac.IsKomonsakiUseKomonsakiUser(UserContext.JimushoID, KomonsakiID)
    End Function

#End Region ' 顧問先ユーザの顧問先ユーザの使用可否

#Region "オプションライセンス"

    Public Function GetZaiOptionLicenseInfo(ByVal UserContext As UserContextData, ByVal OptionName As String) As ZaiOptionData

        Dim ZaiOptionData As New ZaiOptionData
        ' The defaults mean no licence: state 0 with the initial expiry. The option's flag column
        ' is named by OptionName and its expiry column by OptionName plus "Tokigen".
        ZaiOptionData.HasOptionLicense = 0
        ZaiOptionData.OptionToKigen = #1/1/1900#
        Try
            Dim SystemControlDac As New SystemControlDac
            Dim DsZaiSystemInfo As DataSet = SystemControlDac.GetZaiSystemInfo(UserContext.JimushoID, OptionName)
            Dim blnOption As Boolean = False
            blnOption = NullReplace.NBool(DsZaiSystemInfo.Tables("ZaiSystemInfo").Rows(0)(OptionName))
            Try
                ' A missing or unconvertible expiry keeps the initial expiry, which lies before
                ' today, so an enabled option without a valid date is reported as expired.
                ZaiOptionData.OptionToKigen = CDate(DsZaiSystemInfo.Tables("ZaiSystemInfo").Rows(0)(OptionName & "Tokigen"))
            Catch ex As Exception

            End Try

            ' Result: 1 when the flag is set and today is on or before the expiry, -1 when the
            ' flag is set but the expiry has passed, 0 when the flag is off or any lookup fails.
            ' Example: flag on with expiry yesterday gives -1.
            If blnOption = True Then
                Dim Today As Date = DateTime.Today
                If Today > ZaiOptionData.OptionToKigen Then
                    ZaiOptionData.HasOptionLicense = -1
                Else
                    ZaiOptionData.HasOptionLicense = 1
                End If
            End If
            Return ZaiOptionData
        Catch ex As Exception
            Return ZaiOptionData
        End Try
    End Function

    ''' <summary>
    ''' ライセンスの制限
    ''' </summary>
    ''' <param name="usercontext"></param>
    ''' <returns></returns>
    Public Function CheckSubsystemLisenceLimit(ByVal usercontext As UserContextData) As SubSystemLisenceLimitData
        ' Collects subsystems, Zai options and option licences whose terms ended within the last
        ' month or end within the next month into one table. Status is 0 when nothing qualifies or
        ' the system control lookup fails, 2 when at least one entry ends within the next month, 3
        ' when every listed entry has already ended.
        Dim isLimit As Boolean = False

        Dim SubSystemLisenceLimitData As New SubSystemLisenceLimitData
        Dim SystemControlDs As DataSet
        Dim SystemControlDT As DataTable
        Dim SubsystemInfoDr As DataRow
        Dim SubsystemInfoDc As DataRow
        ' Zai option field names checked in the second pass; each is read with
        ' GetZaiOptionLicenseInfo and named by GetZaiOptionNeme.
        Dim OptionList() As String = {"Option1", "Option2", "Option3", "Option4", "Option5"}

        SubSystemLisenceLimitData.Status = 0
        SystemControlDT = New DataTable
        Dim DsZaiSystemInfo As New ZaiOptionData
        SystemControlDT = New DataTable()
        SystemControlDT.TableName = "SubSystemLisenceInfo"
        ' Columns of the returned list: name, status (-1 ended, 0 ending within a month), end
        ' date, and licence count, which only subsystem rows fill.
        SystemControlDT.Columns.Add("SubSystemName", GetType(String))
        SystemControlDT.Columns.Add("SubSystemStatus", GetType(Integer))
        SystemControlDT.Columns.Add("ToKigen", GetType(Date))
        SystemControlDT.Columns.Add("LicenseCount", GetType(Integer))
        Try
            Dim SystemControlDac As New SystemControlDac
            SystemControlDs = SystemControlDac.GetSystemControlAll(usercontext.JimushoID)

            For row As Integer = 0 To SystemControlDs.Tables(0).Rows.Count - 1
                Try
                    SubsystemInfoDc = SystemControlDs.Tables(0).Rows(row)
                    SubsystemInfoDr = SystemControlDT.NewRow
                    SubsystemInfoDr("SubSystemName") = NullReplace.NStr(SubsystemInfoDc("SubSystemName"))
                    SubsystemInfoDr("ToKigen") = CDate(SubsystemInfoDc("ToKigen"))
                    SubsystemInfoDr("LicenseCount") = NullReplace.NInt(SubsystemInfoDc("LicenseCount"))
                    ' Subsystems with no licences, or whose term ended more than a month before
                    ' today, are left out. Example: ended ten days ago gives -1 and is listed;
                    ' ends in ten days gives 0, is listed and sets isLimit; ends in two months
                    ' gives 1 and is dropped.
                    If NullReplace.NInt(SubsystemInfoDr("LicenseCount")) = 0 Or CDate(SubsystemInfoDr("ToKigen")) < DateAdd(DateInterval.Month, -1, Today) Then
                        Continue For
                    End If
                    If CDate(SubsystemInfoDr("ToKigen")) < Today Then
                        SubsystemInfoDr("SubSystemStatus") = -1
                    ElseIf CDate(SubsystemInfoDr("ToKigen")) >= Today And CDate(SubsystemInfoDr("ToKigen")) <= DateAdd(DateInterval.Month, 1, Today) Then
                        SubsystemInfoDr("SubSystemStatus") = 0
                        isLimit = True
                    Else
                        SubsystemInfoDr("SubSystemStatus") = 1
                    End If
                    If NullReplace.NInt(SubsystemInfoDr("SubSystemStatus")) <> 1 Then
                        SystemControlDT.Rows.Add(SubsystemInfoDr)
                    End If
                Catch ex As Exception
                    ' A row whose ToKigen cannot be read as a date is skipped without stopping the
                    ' remaining rows.
                    Continue For
                End Try

            Next
            For i As Integer = 0 To OptionList.Length - 1
                DsZaiSystemInfo = GetZaiOptionLicenseInfo(usercontext, NullReplace.NStr(OptionList(i)))
                Select Case DsZaiSystemInfo.HasOptionLicense
                    ' Expired options are listed only if they ended within the last month; since
                    ' GetZaiOptionLicenseInfo reports a missing date as the initial expiry, such
                    ' options never appear.
                    Case -1
                        SubsystemInfoDr = SystemControlDT.NewRow
                        SubsystemInfoDr("SubSystemName") = GetZaiOptionNeme(NullReplace.NStr(OptionList(i)))
                        SubsystemInfoDr("ToKigen") = DsZaiSystemInfo.OptionToKigen
                        SubsystemInfoDr("SubSystemStatus") = DsZaiSystemInfo.HasOptionLicense
                        If CDate(SubsystemInfoDr("ToKigen")) >= DateAdd(DateInterval.Month, -1, Today) Then
                            SystemControlDT.Rows.Add(SubsystemInfoDr)
                        End If
                    ' Licensed options are listed only when they end within the next month, which
                    ' also sets isLimit; later expiries are not listed, and options reported as 0
                    ' are skipped.
                    Case 1
                        SubsystemInfoDr = SystemControlDT.NewRow
                        SubsystemInfoDr("SubSystemName") = GetZaiOptionNeme(NullReplace.NStr(OptionList(i)))
                        SubsystemInfoDr("ToKigen") = DsZaiSystemInfo.OptionToKigen
                        If CDate(SubsystemInfoDr("ToKigen")) >= Today And CDate(SubsystemInfoDr("ToKigen")) <= DateAdd(DateInterval.Month, 1, Today) Then
                            SubsystemInfoDr("SubSystemStatus") = 0
                            isLimit = True
                            SystemControlDT.Rows.Add(SubsystemInfoDr)
                        Else
                            SubsystemInfoDr("SubSystemStatus") = 1
                        End If

                    Case Else
                        Continue For
                End Select
            Next

            Dim OptionLicenceDac As New OptionLicenceDac
            Dim DsOptionLicence As DataSet = OptionLicenceDac.GetOptionLicenceAll(usercontext.JimushoID)

            Try
                ' Option licences follow the same window rules as subsystems; an error while
                ' reading them stops this loop but keeps the entries already added.
                For Each r As DataRow In DsOptionLicence.Tables("OptionLicence").Rows
                    SubsystemInfoDr = SystemControlDT.NewRow
                    SubsystemInfoDr("SubSystemName") = NullReplace.NStr(r("OptionLicenceName"))
                    SubsystemInfoDr("ToKigen") = CDate(r("ToKigen"))
                    If CDate(SubsystemInfoDr("ToKigen")) < DateAdd(DateInterval.Month, -1, Today) Then
                        Continue For
                    End If
                    If CDate(SubsystemInfoDr("ToKigen")) < Today Then
                        SubsystemInfoDr("SubSystemStatus") = -1
                    ElseIf CDate(SubsystemInfoDr("ToKigen")) >= Today And CDate(SubsystemInfoDr("ToKigen")) <= DateAdd(DateInterval.Month, 1, Today) Then
                        SubsystemInfoDr("SubSystemStatus") = 0
                        isLimit = True
                    Else
                        SubsystemInfoDr("SubSystemStatus") = 1
                    End If
                    If NullReplace.NInt(SubsystemInfoDr("SubSystemStatus")) <> 1 Then
                        SystemControlDT.Rows.Add(SubsystemInfoDr)
                    End If
                Next
            Catch ex As Exception
            End Try
            ' The list is attached before Status is decided, so a caller receives it even when
            ' Status stays 0; if the system control lookup failed, the catch returned before this
            ' point.
            SubSystemLisenceLimitData.LimitDateList = SystemControlDT

            If SystemControlDT.Rows.Count = 0 Then
                Return SubSystemLisenceLimitData
            End If

            ' isLimit is set only by entries ending within the next month, so Status 3 means every
            ' listed entry has already ended.
            If isLimit = True Then
                SubSystemLisenceLimitData.Status = 2
            Else
                SubSystemLisenceLimitData.Status = 3
            End If
            Return SubSystemLisenceLimitData

        Catch ex As Exception
            Return SubSystemLisenceLimitData
        End Try

    End Function

    'OptionNameからOptionの名前を取得
    Private Function GetZaiOptionNeme(ByVal OptionField As String) As String
        ' Display names for the Zai option fields; fields without a name here, and any other
        ' input, give an empty string, which is what their listed entries then show.
        Select Case OptionField
            Case "Option1"
                Return "プロジェクト原価管理システム"
            Case "Option2"
                Return ""
            Case "Option3"
                Return ""
            Case "Option4"
                Return "ＭＡＰ経営シミュレーション３データ出力"
            Case "Option5"
                Return ""
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' ライセンスの制限
    ''' </summary>
    ''' <param name="usercontext"></param>
    ''' <returns></returns>
    Public Function CheckKomonsakiLisenceLimit(ByVal usercontext As UserContextData) As KomonsakiLicenseLimitData
        ' Status is 0 when the office has no client licence, its term ended more than a month ago,
        ' or a lookup fails; 3 when it ended within the last month; 2 when it ends today or within
        ' the next month; 1 when it ends later. ToKigen keeps the initial value only when there is
        ' no licence or the lookup fails. Example: ending in two weeks gives 2, ended two weeks
        ' ago gives 3.
        Dim KomonsakiLicenseLimit As New KomonsakiLicenseLimitData
        KomonsakiLicenseLimit.Status = 0
        KomonsakiLicenseLimit.ToKigen = #1/1/1900#

        Try
            Dim SystemInfoDac As New SystemInfoDac
            Dim LicenceInfo As KomonsakiLicenseData = SystemInfoDac.GetKomonsakiLicense(usercontext.JimushoID)
            If NullReplace.NInt(LicenceInfo.KomonsakiLicense) = 0 Then
                Return KomonsakiLicenseLimit
            End If
            KomonsakiLicenseLimit.ToKigen = LicenceInfo.KomonsakiToKigen
            If KomonsakiLicenseLimit.ToKigen < DateAdd(DateInterval.Month, -1, Today) Then
                Return KomonsakiLicenseLimit
            ElseIf KomonsakiLicenseLimit.ToKigen >= DateAdd(DateInterval.Month, -1, Today) And KomonsakiLicenseLimit.ToKigen < Today Then
                KomonsakiLicenseLimit.Status = 3
            ElseIf KomonsakiLicenseLimit.ToKigen <= DateAdd(DateInterval.Month, 1, Today) And KomonsakiLicenseLimit.ToKigen >= Today Then
                KomonsakiLicenseLimit.Status = 2
            Else
                KomonsakiLicenseLimit.Status = 1
            End If
            Return KomonsakiLicenseLimit


        Catch ex As Exception
            Return KomonsakiLicenseLimit
        End Try

    End Function

#End Region ' オプションライセンス

#Region "パスワード設定が必要かどうか"

    ''' <summary>パスワード設定が必要なサブシステムかどうか</summary>
    Public Function IsSubSystemPassword( _
        ByVal UserContext As UserContextData, _
        ByVal KomonsakiID As String, _
        ByVal SubSystemID As String _
    ) As Boolean
        ' Subsystem passwords are stored per office, client ID and subsystem; this and the
        ' following two methods pass those keys straight to the data layer without a connection of
        ' their own.
        Dim SubsystemPasswordDac As New SubsystemPasswordDac
        Return SubsystemPasswordDac.IsSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID)
    End Function

    Public Function ChkSubSystemPassword( _
        ByVal UserContext As UserContextData, _
        ByVal KomonsakiID As String, _
        ByVal SubSystemID As String, _
        ByVal Password As String _
    ) As Boolean
        Dim SubsystemPasswordDac As New SubsystemPasswordDac
        Return SubsystemPasswordDac.ChkSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID, Password)
    End Function

    Public Function GetSubSystemPassword( _
        ByVal UserContext As UserContextData, _
        ByVal KomonsakiID As String, _
        ByVal SubSystemID As String _
    ) As DataSet
        Dim SubsystemPasswordDac As New SubsystemPasswordDac
        Return SubsystemPasswordDac.GetSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID)
    End Function

    Public Sub UpdSubSystemPassword( _
        ByVal UserContext As UserContextData, _
        ByVal KomonsakiID As String, _
        ByVal SubSystemID As String, _
        ByVal Password As String, _
        ByVal UserID As String, _
        ByVal UserName As String _
    )
        ' Writes or removes the password in one transaction on its own connection to "Pap05DB": a
        ' non-empty password inserts when no row exists and updates otherwise, an empty one
        ' deletes the row. On error the transaction is rolled back and the exception rethrown; the
        ' Finally disposes the transaction and closes the connection.
        Dim SubsystemPasswordDac As New SubsystemPasswordDac
        Dim con As SqlClient.SqlConnection
        Dim trans As SqlClient.SqlTransaction
        Dim SubSystemPasswordDs As DataSet
        Try
            con = Jalnorex.Pap05.Framework.DataAccess.Connection.Create("Pap05DB")
            con.Open()
            trans = con.BeginTransaction()

            ' VB compares a Nothing password as equal to "", so Nothing also deletes the stored
            ' password.
            If Password <> "" Then
                SubSystemPasswordDs = SubsystemPasswordDac.GetSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID, con, trans)

                ' The existence read runs on the same connection and transaction, so the choice
                ' between insert and update sees the state inside this transaction.
                If SubSystemPasswordDs.Tables(0).Rows.Count = 0 Then
                    SubsystemPasswordDac.InsSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID, Password, UserID, UserName, con, trans)
                Else
                    SubsystemPasswordDac.UpdSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID, Password, UserID, UserName, con, trans)
                End If

            Else

                SubsystemPasswordDac.DelSubSystemPassword(UserContext.JimushoID, KomonsakiID, SubSystemID, con, trans)

            End If

            trans.Commit()

        Catch ex As Exception
            If Not trans Is Nothing Then trans.Rollback()
            Throw ex
        Finally
            If Not trans Is Nothing Then trans.Dispose()
            If Not con Is Nothing Then
                con.Close()
                con.Dispose()
            End If
        End Try

    End Sub

#End Region  ' パスワード設定が必要かどうか

#Region "許可ツール用ダウンロードサービス"

    Public Function HasDownloadService(ByVal userContext As UserContextData) As Boolean
        ' True when the local-machine registry value for the download web service URL under
        ' SystemInfo is non-empty.
        If RegUtil.GetSettingLocalMachineString("DownloadWebServiceURL", "SystemInfo") <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region ' 許可ツール用ダウンロードサービス

#Region "電子証明書選択区分"

    ''' <returns><c>True</c> when NetNaviShowFlg of SystemInfo is <c>True</c>; otherwise, <c>False</c>.</returns>
    Public Function GetNetNaviShowFlg(ByVal UserContext As UserContextData) As Boolean
        Dim SystemInfoDac As New SystemInfoDac
        Dim ds As DataSet
        ds = SystemInfoDac.GetSystemInfo(UserContext.JimushoID)
        ' Reads the first SystemInfo row with no error handling, so a failed lookup or missing row
        ' raises to the caller; a null flag reads as False.
        Dim NetNaviShowFlg As Boolean = NullReplace.NBool(ds.Tables("SystemInfo").Rows(0)("NetNaviShowFlg"))
        If NetNaviShowFlg = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub SetNetNaviShowFlg(ByVal UserContext As UserContextData, ByVal NetNaviShowFlg As Boolean)
        Dim SystemInfoDac As New SystemInfoDac
        SystemInfoDac.SetNetNaviShowFlg(UserContext.JimushoID, NetNaviShowFlg)
    End Sub

#End Region ' 電子証明書選択区分

#Region "オプションライセンス"

    ''' <summary>オプションライセンス</summary>
    Public Function HasOptionLicence(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal OptionLicenceID As String) As OptionLicenceData
        Dim resultData As New OptionLicenceData
        resultData.LicenceState = FwkConst.OptionLicenceKbn.None ' 未契約で初期化

        ' Only the first row for the subsystem and option is used. The result is None when no row
        ' exists or the read fails, Tokigiregire with its date when ToKigen is before today, and
        ' HasLicence with its date otherwise, so a licence ending today still counts.
        Dim dac As New OptionLicenceDac
        Try
            Dim ds As DataSet = dac.GetOptionLicence(userContext.JimushoID, SubSystemID, OptionLicenceID)
            If ds.Tables("OptionLicence").Rows.Count < 1 Then
                ' データなしは未契約。契約期限無視
                Return resultData
            End If
            If CDate(ds.Tables("OptionLicence").Rows(0)("ToKigen")) < DateTime.Today Then
                ' 期限切れ
                resultData.LicenceState = FwkConst.OptionLicenceKbn.Tokigiregire
                resultData.ToKigen = CDate(ds.Tables("OptionLicence").Rows(0)("ToKigen"))
            Else
                ' 契約
                resultData.LicenceState = FwkConst.OptionLicenceKbn.HasLicence
                resultData.ToKigen = CDate(ds.Tables("OptionLicence").Rows(0)("ToKigen"))
            End If

            Return resultData
        Catch ex As Exception
            ' 返り値はデータなしと同及び
            Return resultData
        End Try
    End Function

    Public Function HasMyNumberOptionLicence(ByVal userContext As UserContextData) As OptionLicenceData
        ' MyNumber is an option of the common "Cmm" subsystem under the fixed ID "MyNumber".
        Return HasOptionLicence(userContext, "Cmm", "MyNumber")
    End Function

#End Region

#Region "顧問先オプション"

    ''' <summary>
    ''' 顧問先オプションかどうか
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <returns></returns>
    Public Function IsKomonsakiSystem(ByVal userContext As UserContextData) As Boolean

        ' SubSystemLevel 2
        Dim SystemControlDac As New SystemControlDac
        ' Decides whether the office runs only the client-cost-down set of systems; any other
        ' current system returns False at once. A row counts only with at least one licence, a
        ' non-null ToKigen, and today on or before that date.
        Dim blnZaimu As Boolean = False
        Dim blnNkyuyo As Boolean = False
        Dim SystemControlDs As DataSet = SystemControlDac.GetSystemControlAll(userContext.JimushoID)
        For Each dr As DataRow In SystemControlDs.Tables("SystemControl").Rows
            If NullReplace.NInt(dr("LicenseCount")) >= 1 _
                        AndAlso Not IsDBNull(dr("ToKigen")) Then
                Dim ToDay As Date = Now
                If ToDay.Date <= CDate(dr("ToKigen")).Date Then
                    ' Subsystem IDs are compared upper-cased. KYU is ignored, ZAI and NKY only set
                    ' flags checked after the loop, NEN passes only when its name contains "顧問先",
                    ' and any other current system means False.
                    Select Case NullReplace.NStr(dr("SubSystemID")).ToUpper()
                        Case "KYU"
                            '給与は含まれないので、スルー
                        Case "ZAI"
                            blnZaimu = True
                        Case "NKY"
                            blnNkyuyo = True
                        Case "NEN"
                            If NullReplace.NStr(dr("SubSystemName")).IndexOf("顧問先") >= 0 Then
                                ' 顧問先コストダウンでは、HtsやBunがインストールされている
                                ' 顧問先コストダウンは含まれないので、スルー
                            Else
                                Return False
                            End If
                        Case Else
                            ' 顧問先コスト以外のシステムがある
                            Return False
                    End Select
                End If
            End If
        Next

        If blnZaimu = True Then
            ' With Zai present, only an IsZaimu answer from isZaimu returns False; any other Zai
            ' kind keeps the office counted as a client system.
            If Me.isZaimu(userContext) = FwkConst.ZaiSystemKbn.IsZaimu Then
                ' 顧問先コストダウンでは、ZAI_TOWA3はない想定であるため、ここに来たらZAI08のシステムがあるということ
                Return False
            End If
        End If
        If blnNkyuyo = True Then
            ' みなし顧問先なら入力ミス防止を採用して、かつNkyuyoSystemKbnがNO_VALIDでない場合
            Dim systemInfoDac As SystemInfoDac = New SystemInfoDac()
            ' With Nky present, system kinds "1" through "4" return False; any other value, or no
            ' SystemInfo row, leaves the result True.
            Dim systemInfoDs As DataSet = systemInfoDac.GetSystemInfo(userContext.JimushoID)
            If systemInfoDs.Tables("SystemInfo").Rows.Count > 0 Then
                Select Case NullReplace.NStr(systemInfoDs.Tables("SystemInfo").Rows(0)("NkyuyoSystemKbn"))
                    Case "1" '顧問先
                        Return False
                    Case "2" 'みなし顧問先(minashi顧問先)
                        Return False
                    Case "3" 'みなし顧問先(minashi_JVL)
                        Return False
                    Case "4" 'みなし顧問先(minashi_CDN)
                        Return False
                    Case Else
                End Select
            End If
        End If
        Return True

    End Function

#End Region

#Region "クライアントＤＬ制御"

    '2009/03/20 クライアントDL制御 version3.8.1 start 関数の追加
    Public Function HasClientDownload(ByVal userContext As UserContextData) As Boolean
        Dim SystemInfoDac As SystemInfoDac
        Dim dSet As DataSet
        Dim clientDownloadFlg As Boolean
        SystemInfoDac = New SystemInfoDac()

        ' The system info lookup runs outside the Try, so its errors reach the caller; only a
        ' missing row or column is caught and read as False.
        dSet = SystemInfoDac.GetSystemInfo(userContext.JimushoID)
        Try
            clientDownloadFlg = False
            clientDownloadFlg = NullReplace.NBool(dSet.Tables("SystemInfo").Rows(0)("ClientDownloadFlg"))
            If clientDownloadFlg = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    '2009/03/20 クライアントDL制御 version3.8.1 end

#End Region

#Region "クラウド可否"

    ''' <summary>クラウド環境かどうか</summary>
    ''' <remarks>
    ''' ■ クラウド起動したときにだけ値が入る値
    ''' </remarks>
    Public Function isCloud(ByVal userContext As UserContextData) As Boolean

        ' クラウド起動されているときのみ
        Dim fileName As String = System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs()(0)).ToUpper()
        ' Same executable-name test as isRemote, with the cloud executable's name;
        ' CloudUtil.ForceCloud turns cloud mode on whatever program was started.
        If fileName = "EPAPCLOUD.EXE" OrElse CloudUtil.ForceCloud Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region ' クラウド可否

#Region "接続文字列取得"
    Public Function GetConnectionString(ByVal userContext As UserContextData, ByVal dataBaseType As FwkConst.DataBaseType) As String
        Dim connectionString As String
        ' Any database type other than Pap05 selects the log database's connection string.
        If dataBaseType = FwkConst.DataBaseType.Pap05 Then
            connectionString = ServerConfiguration.Instance.ConnectionString("Pap05DB")
        Else
            connectionString = ServerConfiguration.Instance.ConnectionString("PAP05LogDB")
        End If
        Return connectionString
    End Function
    Public Sub SetServerConfiguration(ByVal connectionString As String, ByVal timeout As Integer)
        ' Hands the values to ServerConfiguration.Instance, the same instance GetConnectionString
        ' reads from.
        ServerConfiguration.Instance.SetServerConfiguration(connectionString, timeout)
    End Sub
#End Region
#Region "BCPの存在チェック"
    Public Function BCPExists(ByVal userContext As UserContextData) As Boolean
        ' Looks for bcp.exe in each directory of the process PATH; an empty entry combines to the
        ' bare file name, which File.Exists resolves against the current directory. No PATH
        ' variable at all returns False.
        Dim strEnvPath As String = System.Environment.GetEnvironmentVariable("Path", EnvironmentVariableTarget.Process)
        If strEnvPath Is Nothing Then
            Return False
        End If
        Dim paths As String() = strEnvPath.Split(";"c)
        For Each path As String In paths
            If System.IO.File.Exists(System.IO.Path.Combine(path, "bcp.exe")) Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region
#Region "ログオフ情報"
    ''' <summary>
    ''' Returns the NaibuID of the client to reopen from the user's stored log-off record, or 0. The
    ''' read, the ID lookups and the delete share one transaction on a connection of its own.
    ''' </summary>
    Public Function GetLogOffInfo(ByVal userContext As UserContextData) As Integer
        Dim LogOffInfoDac As New FwkLogOffInfoDac()
        Dim LogOffInfoDs As New DataSet()
        Dim LogOffNaibuID As Integer = 0
        Dim con As SqlClient.SqlConnection
        Dim trans As SqlClient.SqlTransaction

        Try
            con = Jalnorex.Pap05.Framework.DataAccess.Connection.Create("Pap05DB")
            con.Open()
            trans = con.BeginTransaction()

            'インスタンス変数に設定
            LogOffInfoDs = LogOffInfoDac.GetLogOffInfo(userContext.JimushoID, userContext.User.UserID, con, trans)

            If Not LogOffInfoDs Is Nothing AndAlso LogOffInfoDs.Tables("T_FwkLogOffInfo").Rows.Count > 0 Then
                ' If the user still has permission for the stored client, the record is resolved
                ' to that client's newest row and then deleted; without permission the method
                ' returns 0 before Commit, and the Finally disposes the transaction with nothing
                ' written.
                Dim dNaibuID As Integer = NullReplace.NInt(LogOffInfoDs.Tables("T_FwkLogOffInfo").Rows(0)("NaibuID"))
                'ユーザに顧問先の権限があればその内部IDを返してデータを削除し、なければ０を返す
                If HasKomonsakiPermission(userContext, userContext.User.UserID, dNaibuID) Then
                    Dim KomonsakiID As String
                    Dim KomonsakiUtilDac As New KomonsakiUtilDac()
                    KomonsakiID = NullReplace.NStr(KomonsakiUtilDac.GetKomonsakiID(userContext.JimushoID, dNaibuID, con, trans))

                    If KomonsakiID <> "" Then
                        Dim komonInfoDs As New DataSet()
                        komonInfoDs = KomonsakiUtilDac.GetKomonsakiInfoORDERBYJigyoNendoDESC(userContext.JimushoID, KomonsakiID, con, trans)
                        ' Rows come ordered by JigyoNendo descending, so row 0 gives the newest
                        ' fiscal year's NaibuID for the same client ID; an empty client ID leaves
                        ' 0, but the record is still deleted.
                        LogOffNaibuID = NullReplace.NInt(komonInfoDs.Tables("M_CmmKomonsakiInfo").Rows(0)("NaibuID"))
                    End If
                    LogOffInfoDac.DeleteLogOffInfo(userContext.JimushoID, userContext.User.UserID, con, trans)
                Else
                    Return LogOffNaibuID
                End If
            End If
            ' With no stored record the commit ends an empty transaction and 0 is returned.
            trans.Commit()
            Return LogOffNaibuID

        Catch ex As Exception
            If Not trans Is Nothing Then trans.Rollback()
            Throw ex
        Finally
            If Not trans Is Nothing Then trans.Dispose()
            If Not con Is Nothing Then
                con.Close()
                con.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Replaces the user's log-off record with the context's current client NaibuID; the delete and
    ''' the write share one transaction, so a failure in either rolls both back and is rethrown. The
    ''' return value is the data layer's result from the write.
    ''' </summary>
    Public Function SetLogOffInfo(ByVal userContext As UserContextData) As Integer
        Dim LogOffInfoDac As New FwkLogOffInfoDac()
        Dim LogOffInfoDsResult As Integer = 0
        Dim con As SqlClient.SqlConnection
        Dim trans As SqlClient.SqlTransaction

        Try
            con = Jalnorex.Pap05.Framework.DataAccess.Connection.Create("Pap05DB")
            con.Open()
            trans = con.BeginTransaction()

            '既に情報があれば消す
            LogOffInfoDac.DeleteLogOffInfo(userContext.JimushoID, userContext.User.UserID, con, trans)
            'データをdacにセット
            LogOffInfoDsResult = LogOffInfoDac.SetLogOffInfo(userContext.JimushoID, userContext.User.UserID, userContext.Komonsaki.NaibuID, con, trans)


            trans.Commit()

            Return LogOffInfoDsResult

        Catch ex As Exception
            If Not trans Is Nothing Then trans.Rollback()
            Throw ex
        Finally
            If Not trans Is Nothing Then trans.Dispose()
            If Not con Is Nothing Then
                con.Close()
                con.Dispose()
            End If
        End Try

    End Function
#End Region

#Region "ライセンスオーバー情報を確認する"

    ''' <summary>
    ''' Outside cloud mode the log returned holds only LoginGroupID and UserID, with no overrun
    ''' data. In cloud mode licence counts are compared with usage per subsystem and for client
    ''' users.
    ''' </summary>
    Public Function CheckLicenseOver(ByVal userContext As UserContextData) As LicenseOverLogModel
        Dim licenseOverLog As New LicenseOverLogModel()

        licenseOverLog.LoginGroupID = userContext.LoginGroupID
        licenseOverLog.UserID = userContext.User.UserID

        If isCloud(userContext) = False Then
            Return licenseOverLog
        End If

        Dim systemControlDac As New SystemControlDac()
        Dim subSystemPermissionDac As New SubSystemPermissionDac()

        'インストールされているシステム一覧を取得
        Dim SystemControlDs As DataSet = systemControlDac.GetSystemControlAll(userContext.JimushoID)
        '使用中のシステムを取得
        Dim UseSystemControlDs As DataSet = subSystemPermissionDac.GetUseSubsystemCount(userContext)
        Dim useDr As DataRow
        ' Subsystems with fewer than one licence are skipped; use counts are matched by subsystem
        ' ID ignoring case, and a subsystem is over only when its use count exceeds its licence
        ' count. Example: 5 licences with 6 in use is recorded, 5 in use is not.
        For Each drSystemControl As DataRow In SystemControlDs.Tables("SystemControl").Rows
            If NullReplace.NInt(drSystemControl("LicenseCount")) < 1 Then
                'ライセンス数が0なら対象外のシステム
                Continue For
            End If
            '使用中のシステムに登録されているか？
            useDr = UseSystemControlDs.Tables("UseSubSystem").AsEnumerable().Where(Function(u) NullReplace.NStr(u("SubSystemID")).ToLower() = NullReplace.NStr(drSystemControl("SubSystemID")).ToLower()).FirstOrDefault()
            If useDr IsNot Nothing AndAlso NullReplace.NInt(drSystemControl("LicenseCount")) < NullReplace.NInt(useDr("SubSystemUseCount")) Then
                Dim subSystemLicenseOver As New LicenseOverSubSystem()
                'ライセンス超過
                subSystemLicenseOver.SubSystemID = NullReplace.NStr(drSystemControl("SubSystemID"))
                subSystemLicenseOver.LicenseCount = NullReplace.NInt(drSystemControl("LicenseCount"))
                subSystemLicenseOver.UseCount = NullReplace.NInt(useDr("SubSystemUseCount"))
                licenseOverLog.SubSystems.Add(subSystemLicenseOver)
            Else
                'ライセンス内使用
            End If
        Next
        ' The tables are cleared once their rows have been read; neither DataSet is used after
        ' this point.
        SystemControlDs.Tables.Clear()
        SystemControlDs = Nothing
        UseSystemControlDs.Tables.Clear()
        UseSystemControlDs = Nothing

        '顧問先ライセンスオーバーチェック
        Dim systemInfoDac As New SystemInfoDac()
        Dim SystemInfoDs As DataSet = systemInfoDac.GetSystemInfo(userContext.JimushoID)
        If SystemInfoDs.Tables("SystemInfo").Rows.Count > 0 Then
            Dim drSystemInfo As DataRow = SystemInfoDs.Tables("SystemInfo").Rows(0)
            '顧問先ライセンス数
            If NullReplace.NInt(drSystemInfo("KomonsakiLicense")) > 0 Then
                '顧問先使用数
                Dim userInfoDac As New UserInfoDac()
                ' Client users are counted only when the office has a positive client licence, and
                ' both numbers are stored only when usage exceeds it, e.g. 3 licences with 4
                ' client users.
                Dim komonsakiUseCount As Integer = userInfoDac.GetKomonsakiUserCount(userContext.JimushoID)
                If NullReplace.NInt(drSystemInfo("KomonsakiLicense")) < komonsakiUseCount Then
                    licenseOverLog.KomonsakiLicenseCount = NullReplace.NInt(drSystemInfo("KomonsakiLicense"))
                    licenseOverLog.KomonsakiUseCount = komonsakiUseCount
                End If
            End If
        End If
        SystemInfoDs.Tables.Clear()
        SystemInfoDs = Nothing

        '顧問先ユーザー／システム共にオーバーしている時は「システムオーバー」
        '顧問先ユーザーのみオーバーしている時は「顧問先ユーザーのみ」
        If licenseOverLog.SubSystems.Count > 0 Then
            ' A subsystem overrun takes precedence: with both kinds of overrun the result is the
            ' subsystem category, and the client-user category applies only when no subsystem is
            ' over and the stored client licence count is below the stored use count.
            licenseOverLog.LicenseOverKbn = LicenseOverEnum.LicenseOverSubSystemCount
        ElseIf licenseOverLog.KomonsakiLicenseCount < licenseOverLog.KomonsakiUseCount Then
            licenseOverLog.LicenseOverKbn = LicenseOverEnum.LicenseOverKomonsakiUser
        Else
            licenseOverLog.LicenseOverKbn = LicenseOverEnum.None
        End If

        Return licenseOverLog
    End Function

#End Region


End Class
