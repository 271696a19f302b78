' Serves as one shared entry point for access, licence and environment checks. Nearly every public
' method builds a fresh FwkAccessControllerLogicGW, forwards its arguments and returns the
' gateway's answer unchanged, so no state passes between those calls. IsAdminGroupNoServiceGW
' differs: it asks the Windows network API directly for the current user's local groups and frees
' the native buffer itself. IsKomonsakiSystem keeps its first answer in a shared field. The cloud
' region holds shared flags and a per-subsystem map that stay False or empty until their Set
' methods run, so those setters must be called before the matching getters return anything
' meaningful.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

''' <summary>
''' アクセスコントール
''' </summary>
''' <remarks></remarks>
Public Class AccessController
    ''' <summary>
    ''' Win32 call that lists a user's local groups. Passing Nothing as ServerName queries the local
    ''' computer, and level 0 asks for an array of LOCALGROUP_USERS_INFO_0 records. The function
    ''' allocates bufptr itself, which is why NetApiBufferFree has to be called on it afterwards.
    ''' The Integer return is a status code; entriesread and totalentries report how many records
    ''' were written and how many exist.
    ''' </summary>
    <DllImport("Netapi32.dll", EntryPoint:="NetUserGetLocalGroups", CharSet:=CharSet.Unicode)> Private Shared Function NetUserGetLocalGroups( _
  ByVal ServerName As String, _
  ByVal username As String, _
  ByVal level As Integer, _
  ByVal flag As Integer, _
  ByRef bufptr As IntPtr, _
  ByVal prefmaxlen As Integer, _
  ByRef entriesread As Integer, _
  ByRef totalentries As Integer _
) As Integer
    End Function

    ''' <summary>
    ''' Releases a buffer allocated by the network API. IsAdminGroupNoServiceGW calls it from its
    ''' Finally block, so the group list is freed on every exit path, including the early True
    ''' return.
    ''' </summary>
    <DllImport("Netapi32.dll", EntryPoint:="NetApiBufferFree")> Private Shared Function NetApiBufferFree(ByVal Buffer As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Managed mirror of the native level-0 record, which holds only one pointer to a Unicode group
    ''' name. Sequential layout with the Unicode charset lets Marshal.PtrToStructure turn that
    ''' pointer into a String. Marshal.SizeOf of this type equals the pointer size, which is the
    ''' stride used to step through the returned array.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure LOCALGROUP_USERS_INFO_0
        ''' <summary>
        ''' Filled from the native wide-string pointer when the record is marshalled; it is the only
        ''' value compared in IsAdminGroupNoServiceGW.
        ''' </summary>
        Public strGroupname As String
    End Structure

    ''' <summary>
    ''' Created once when the type is first used; together with the private constructor it is the
    ''' only instance, and Instance returns it.
    ''' </summary>
    Private Shared m_AccessController As New AccessController
    ''' <summary>
    ''' Typed Object so that Nothing can mean "not asked yet". After the first IsKomonsakiSystem
    ''' call it holds a boxed Boolean, which is reused for every later call whatever UserContextData
    ''' those calls pass.
    ''' </summary>
    Private Shared m_IsKomonsakiSystem As Object = Nothing

#Region "クラウド対応用（CD10A02で使用）"
    ''' <summary>
    ''' These cloud flags are Shared and start as False. Each is changed only by its Set method
    ''' below, so reading one before its setter has run yields False.
    ''' </summary>
    Private Shared m_IsCloudFreeLicence As Boolean = False
    ''' <summary>
    ''' Keyed by SubSystemID, with the free-licence flag as the value; SetCloudFreeLicence(List)
    ''' rebuilds it and CloudFreeLicence reads it.
    ''' </summary>
    Private Shared m_SubSystemFreeLicenseForCloud As New Dictionary(Of String, Boolean)
    Private Shared m_HasParentForCloud As Boolean = False
    Private Shared m_UseHojinMenu As Boolean = False
    Private Shared m_UseKojinMenu As Boolean = False
    Private Shared m_UseNenmatsuMenu As Boolean = False
    Private Shared m_UseSozokuMenu As Boolean = False
    Private Shared m_IsPremium As Boolean = False

#End Region

    ''' <summary>
    ''' Private, so callers cannot create more instances and must go through Instance.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' ユーザーインスタンスを取得する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Instance() As AccessController
        Get
            ' Every call returns the same object. Because the fields it uses are Shared, instance
            ' methods on it read and write process-wide state.
            Return m_AccessController
        End Get
    End Property

    ''' <summary>
    ''' 該当ユーザＩＤがシステム管理権限を持つかをチェックするメソッド
    ''' </summary>
    ''' <param name="UserID">ユーザＩＤ</param>
    ''' <returns>True:権限あり False:権限なし</returns>
    ''' <remarks></remarks>
    Public Function HasManagementPermission(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean

        ' A new gateway object is created for each call and dropped afterwards, so nothing is
        ' cached here between permission checks; the methods below follow the same pattern unless
        ' noted.
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW

        Return Svc.HasManagementPermission(UserContext, UserID)

    End Function

    ''' <summary>
    ''' ユーザーID、サブシステムIDによりサブシステムの権限チェックを行う
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="UserID">ユーザーID</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <returns>False-権限なし True-権限あり</returns>
    ''' <remarks></remarks>
    Public Function HasSubSystemPermission(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal SubSystemID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasSubSystemPermission(UserContext, UserID, SubSystemID)

    End Function

    ''' <summary>
    ''' 試用中の判断処理
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <returns>False-試用中 True-正式バージョン</returns>
    Public Function IsTrial(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.IsTrial(UserContext, SubSystemID)
    End Function

    ''' <summary>
    ''' 該当機能に権限があるかをチェックする
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="UserID">ユーザID</param>
    ''' <param name="FuncID">機能ID</param>
    ''' <returns>False-権限なし True-権限あり</returns>
    ''' <remarks></remarks>
    Public Function HasFuncPermission(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal FuncID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasFuncPermission(UserContext, UserID, FuncID)

    End Function
    '20150515 マイナンバー対応
    Public Function HasMyNumberFuncPermission(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasMyNumberFuncPermission(UserContext, UserID)
    End Function

    '2021/06/11
    ''' <summary>
    ''' 該当ユーザＩＤがマイナンバーライセンスを持つかをチェックするメソッド
    ''' </summary>
    ''' <param name="UserID">ユーザＩＤ</param>
    ''' <returns>0:ライセンス持たない 1:単体ライセンスのみ持つ 2:複合ライセンスのみ持つ 3:両方持つ</returns>
    ''' <remarks></remarks>
    Public Function HasMyNumberLicenceFuncPermission(ByVal userContext As UserContextData, ByVal UserID As String) As FwkConst.LicenceFuncPermissionKbn
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasMyNumberLicenceFuncPermission(userContext, UserID)
    End Function

    ''' <summary>
    ''' 該当機能に権限があるかをチェックする
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="UserID">ユーザID</param>
    ''' <returns>False-権限なし True-権限あり</returns>
    ''' <remarks></remarks>
    Public Function HasKomonsakiPermission(ByVal UserContext As UserContextData, ByVal UserID As String, _
        ByVal NaibuID As Integer) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasKomonsakiPermission(UserContext, UserID, NaibuID)
    End Function

    ''' <summary>
    ''' 補助サブシステムが使用の有無をチェックする
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="NaibuID">内部ID</param>
    ''' <returns>False-使用しない True-使用している</returns>
    ''' <remarks></remarks>
    Public Function UseSubSystem(ByVal UserContext As UserContextData, ByVal NaibuID As Integer, ByVal SubSystemID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.UseSubSystem(UserContext, NaibuID, SubSystemID)
    End Function

    ''' <summary>
    ''' 権限チェック処理
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="AccessControllerInfoData">AccessControllerInfoData</param>
    ''' <returns>AccessControllerInfoData</returns>
    ''' <remarks></remarks>
    Public Function HasPermission(ByVal UserContext As UserContextData, ByVal AccessControllerInfoData As AccessControllerInfoData) As AccessControllerInfoData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' The same AccessControllerInfoData type goes in and comes back, so the gateway's verdict
        ' is carried in the returned object rather than as a Boolean.
        Return Svc.HasPermission(UserContext, AccessControllerInfoData)
    End Function

    ''' <summary>
    ''' 全てされる権限チェック処理
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="AccessControllerInfoCollection">AccessControllerInfoCollection</param>
    ''' <returns>AccessControllerInfoCollection</returns>
    ''' <remarks></remarks>
    Public Function HasAllPermission(ByVal UserContext As UserContextData, ByVal AccessControllerInfoCollection As AccessControllerInfoCollection) As AccessControllerInfoCollection
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Checks a whole AccessControllerInfoCollection in one gateway call and returns a
        ' collection of the same type.
        Return Svc.HasAllPermission(UserContext, AccessControllerInfoCollection)
    End Function


    ''' <summary>
    ''' 全されている権限チェック処理用のデータセットを取得する
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <returns>AccessControllerInfoCollection</returns>
    ''' <remarks></remarks>
    Public Function GetHasAllPermissionData(ByVal UserContext As UserContextData) As FwkHasAllPermissionData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Returns FwkHasAllPermissionData, the type HasAllPermissionDBLess takes as its third
        ' argument, so a caller can fetch it once here and reuse it for several collection checks.
        Return Svc.GetHasAllPermissionData(UserContext)
    End Function

    ''' <summary>
    ''' 全されでデータベースアクセスしない権限チェック処理
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="AccessCollection">AccessControllerInfoCollection</param>
    ''' <param name="permissionData">FwkHasAllPermissionData</param>
    ''' <returns>AccessControllerInfoCollection</returns>
    ''' <remarks></remarks>
    Public Function HasAllPermissionDBLess(ByVal UserContext As UserContextData, ByVal AccessCollection As AccessControllerInfoCollection, _
        ByVal permissionData As FwkHasAllPermissionData) As AccessControllerInfoCollection
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Needs the permission data produced by GetHasAllPermissionData, so that call has to come
        ' first; the collection and the data are passed to the gateway together.
        Return Svc.HasAllPermissionDBLess(UserContext, AccessCollection, permissionData)
    End Function

    ''' <summary>
    ''' クラウド時のログインユーザの認証処理
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <param name="UserID">ユーザID</param>
    ''' <returns>結果(True:認証許可 False:認証拒否)</returns>
    ''' <remarks></remarks>
    Public Function HasPermissionCloud(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasPermissionCloud(UserContext, UserID)
    End Function
    ''' <summary>
    ''' クラウド連携時、決算月の対応チーム確定の判断処理
    ''' </summary>
    ''' <returns>結果(True:決算月の対応チーム確定 False:決算月の対応チーム未確定)</returns>
    ''' <remarks></remarks>
    Public Function CheckPermissionNotEnough(ByVal UserContext As UserContextData) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckPermissionNotEnough(UserContext)
    End Function

    ''' <summary>
    ''' サブシステムがインストールされているかチェックする
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="subSystemID">サブシステムID</param>
    ''' <returns>True:サブシステムがインストールされている False:以外</returns>
    ''' <remarks></remarks>
    Public Function IsSubSystemInstall(ByVal userContext As UserContextData, ByVal subSystemID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.IsSubSystemInstall(userContext, subSystemID)
    End Function

    ''' <summary>
    ''' 複数サブシステムがインストールされているかチェックする
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="subSystemIDList">サブシステムID</param>
    ''' <returns>True:複数サブシステムがインストールされている True:複数サブシステムがない場合、True:個人システム False:なし</returns>
    ''' <remarks></remarks>
    Public Function IsSubSystemInstallMulti(ByVal userContext As UserContextData, ByVal subSystemIDList As List(Of String)) As Boolean
        ' The same forwarding as the other methods, written as one expression; the gateway object
        ' exists only within this statement.
        Return New FwkAccessControllerLogicGW().IsSubSystemInstallMulti(userContext, subSystemIDList)
    End Function

    ''' <summary>
    ''' 個人のシステムであるか。
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <returns>0:法人 1:個人</returns>
    ''' <remarks></remarks>
    Public Function isZaimu(ByVal UserContext As UserContextData) As FwkConst.ZaiSystemKbn
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.isZaimu(UserContext)
    End Function

    ''' <summary>
    ''' システムの使用期間のチェック処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>制限リザルトデータ</returns>
    ''' <remarks></remarks>
    Public Function CheckRestriction(ByVal userContext As UserContextData) As RestrictionResultData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckRestriction(userContext)

    End Function

    ''' <summary>
    ''' システムの使用期間のチェック処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>制限リザルトデータ</returns>
    ''' <remarks></remarks>
    Public Function CheckRestrictionByOptionLisence(ByVal userContext As UserContextData) As RestrictionResultData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckRestrictionByOptionLisence(userContext)

    End Function

    ''' <summary>
    ''' サブシステムに権限があるかをチェックする
    ''' </summary>
    ''' <param name="userContext">UserContextData</param>
    '''  <param name="subSystemID">サブシステムID</param>
    ''' <returns>False-権限なし True-権限あり</returns>
    ''' <remarks></remarks>
    Public Function HasLicence(ByVal userContext As UserContextData, ByVal subSystemID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasLicence(userContext, subSystemID)
    End Function

    Public Function CheckNkyuyoSet(ByVal userContext As UserContextData) As FwkConst.NkyuyoSetKbn
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckNkyuyoSet(userContext)
    End Function

    ''' <summary>
    ''' DSSライセンス有無判断処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="PackageID">PackageID</param>
    ''' <returns>DSSライセンス情報データ</returns>
    ''' <remarks></remarks>
    Public Function CheckDssLicence(ByVal userContext As UserContextData, ByVal PackageID As FwkConst.PackageID) As DssLicenceInfoData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckDssLicence(userContext, PackageID)
    End Function

    ''' <summary>
    ''' マスタDBを参照せず該当PackageIDのDSSライセンスがあるかどうか調べる
    ''' </summary>
    ''' <param name="userContext">Jalnorex.Pap05.Framework.Data.UserContextData</param>
    ''' <param name="PackageID">PackageID</param>
    ''' <param name="ShoriKbnDS">処理区分(TZM910)データセット</param>
    ''' <param name="VersionCtrlDS">バージョン管理(TZM912)データセット</param>
    ''' <param name="DssLicenceDS">ＤＳＳライセンス(TZM911)データセット</param>
    ''' <returns>DssLicenceInfoData</returns>
    ''' <remarks></remarks>
    Public Function CheckDssLicenceByDS(ByVal userContext As UserContextData, ByVal PackageID As FwkConst.PackageID, ByVal ShoriKbnDS As DataSet, ByVal VersionCtrlDS As DataSet, ByVal DssLicenceDS As DataSet) As DssLicenceInfoData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckDssLicenceByDS(userContext, PackageID, ShoriKbnDS, VersionCtrlDS, DssLicenceDS)
    End Function

    ''' <summary>
    ''' DSSライセンス有無判断処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <returns>DSSライセンス情報データ</returns>
    ''' <remarks></remarks>
    Public Function CheckDssLicenceBySubSystem(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal DataVersion As Integer) As DssLicenceInfoData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckDssLicenceBySubSystem(userContext, SubSystemID, DataVersion)
    End Function

    ''' <summary>
    ''' マスタDBを参照せず該当SubSystemIDのDSSライセンスがあるかどうか調べる
    ''' </summary>
    ''' <param name="userContext">Jalnorex.Pap05.Framework.Data.UserContextData</param>
    ''' <param name="SubSystemID">システムID</param>
    ''' <param name="DataVersion">データV</param>
    ''' <param name="ShoriKbnDS">処理区分(TZM910)データセット</param>
    ''' <param name="VersionCtrlDS">バージョン管理(TZM912)データセット</param>
    ''' <param name="DssLicenceDS">ＤＳＳライセンス(TZM911)データセット</param>
    ''' <returns>DssLicenceInfoData</returns>
    ''' <remarks></remarks>
    Public Function CheckDssLicenceBySubSystemByDS(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal DataVersion As Integer, ByVal ShoriKbnDS As DataSet, ByVal VersionCtrlDS As DataSet, ByVal DssLicenceDS As DataSet) As DssLicenceInfoData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckDssLicenceBySubSystemByDS(userContext, SubSystemID, DataVersion, ShoriKbnDS, VersionCtrlDS, DssLicenceDS)
    End Function

    ''' <summary>
    ''' SubSystemByDS用DataSet取得処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>DataSet配列</returns>
    ''' <remarks></remarks>
    Public Function GetDataSetForCheckDssLicenceByDS(ByVal userContext As UserContextData) As ArrayList
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' The ByDS checks take ShoriKbnDS, VersionCtrlDS and DssLicenceDS as separate DataSet
        ' parameters, while this returns them in one ArrayList, so the caller has to take each
        ' DataSet out of the list before calling those checks.
        Return Svc.GetDataSetForCheckDssLicenceByDS(userContext)
    End Function

    ''' <summary>
    ''' リモート可キーの場合
    ''' </summary>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function isRemote() As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Takes no context from the caller and passes a newly constructed UserContextData, so the
        ' answer does not depend on the logged-in user's context.
        Return Svc.isRemote(New UserContextData)
    End Function

    ''' <summary>
    ''' 個別勤怠種別を取得する処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>個別勤怠種別(1-テンプレート 2-有償)</returns>
    ''' <remarks></remarks>
    Public Function GetRemoteKbn(ByVal userContext As UserContextData) As String
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.GetRemoteKbn(userContext)
    End Function

    '//------------------------------権限-------------------------------------------\\


    ''' <summary>
    ''' 顧問先かをチェックする
    ''' </summary>
    ''' <param name="UserID">ログインしてのユーザーID</param>
    ''' <returns>True-顧問先 False-以外</returns>
    ''' <remarks></remarks>
    Public Function IsKomonsakiUser(ByVal userContext As UserContextData, ByVal UserID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.IsKomonsakiUser(userContext, UserID)
    End Function

    ''' <summary>
    ''' ユーザー認証時の場合チェック処理
    ''' </summary>
    ''' <param name="userContext">UserContextData</param>
    ''' <returns>True:管理者グループ False:以外</returns>
    ''' <remarks></remarks>
    Public Function IsAdminGroup(ByVal userContext As UserContextData) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW

        Return Svc.IsAdminGroup(userContext)
    End Function

    ''' <summary>
    ''' ユーザー認証時の場合チェック処理
    ''' </summary>
    ''' <returns>True:Administratorsグループに所属 False:以外</returns>
    ''' <remarks></remarks>
    Public Function IsAdminGroupNoServiceGW() As Boolean

        'ローカルグループ情報取得（システム管理者）
        Dim bufptr As IntPtr
        ' Record counts filled in by NetUserGetLocalGroups. VB initialises them to 0, so if
        ' nothing is written the loop below runs zero times.
        Dim dwEntriesRead As Integer
        Dim dwTotalEntries As Integer
        ' Holds the start of the native buffer, because bufptr is advanced while reading and
        ' NetApiBufferFree needs the original address. It stays IntPtr.Zero if the call throws
        ' before the assignment below.
        Dim bufStart As IntPtr

        Try
            ' Queries the groups of the user running the process on the local machine. Flag 0
            ' leaves out LG_INCLUDE_INDIRECT, so only direct local-group memberships are returned,
            ' and -1 as prefmaxlen lets the API allocate as much as it needs. The status code is
            ' not read; the outcome depends on dwEntriesRead and bufptr instead.
            NetUserGetLocalGroups(Nothing, Environment.UserName, 0, 0, bufptr, -1, dwEntriesRead, dwTotalEntries)
            ' Copied before the walk, so the Finally block frees the address the API returned
            ' rather than the advanced pointer.
            bufStart = bufptr

            ' A VB array declared with bound dwEntriesRead has dwEntriesRead + 1 slots. For 3
            ' entries it holds indices 0 to 3 and the loop fills only 0 to 2; for 0 entries it
            ' still gives a one-slot array that is never filled.
            Dim localgroupsInfo(dwEntriesRead) As LOCALGROUP_USERS_INFO_0
            For iLoop As Integer = 0 To dwEntriesRead - 1
                ' Stops the walk if the API returned no buffer, so PtrToStructure is never handed
                ' a null address.
                If IntPtr.Zero.Equals(bufptr) Then
                    Exit For
                End If
                ' Copies the record at the current address and marshals its name pointer into a
                ' managed String.
                localgroupsInfo(iLoop) = CType(Marshal.PtrToStructure(bufptr, GetType(LOCALGROUP_USERS_INFO_0)), LOCALGROUP_USERS_INFO_0)
                ' Moves to the next record by the struct size, which is the pointer size. In a
                ' 64-bit process, entries starting at 0x1000 are read at 0x1000, 0x1008 and
                ' 0x1010. ToInt64 keeps the arithmetic correct for both 32- and 64-bit pointers.
                bufptr = New IntPtr(bufptr.ToInt64 + Marshal.SizeOf(GetType(LOCALGROUP_USERS_INFO_0)))
                ' Membership is decided by this one group name, and the first match ends the
                ' search. The Return still passes through the Finally block, so the buffer is
                ' freed.
                If localgroupsInfo(iLoop).strGroupname = "Administrators" Then
                    Return True
                End If
            Next
        Catch ex As Exception
            ' Any exception during the query or the marshalling is reported as "not an
            ' administrator" instead of being propagated.
            Return False
        Finally
            ' Frees only when the API handed back a buffer. When the call threw before the
            ' assignment, bufStart is still IntPtr.Zero and nothing is released.
            If Not IntPtr.Zero.Equals(bufStart) Then
                NetApiBufferFree(bufStart)
            End If
        End Try

        ' Reached when no entries were returned or none carried the matched name.
        Return False

    End Function


    ''' <summary>
    ''' 顧問先親子会社オプションライセンス情報取得処理
    ''' </summary>
    ''' <param name="userContext">UserContextData</param>
    ''' <returns>KomonsakiLicenseData</returns>
    ''' <remarks></remarks>
    Public Function GetKomonsakiLicense(ByVal userContext As UserContextData) As KomonsakiLicenseData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW

        Return Svc.GetKomonsakiLicense(userContext)
    End Function

    ''' <summary>
    ''' 顧問先かをチェックする
    ''' </summary>
    ''' <param name="UserContext">ログインしてのユーザーID</param>
    ''' <returns>True-顧問先 False-以外</returns>
    ''' <remarks></remarks>
    Public Function IsKomonsakiUseKomonsakiUser(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.IsKomonsakiUseKomonsakiUser(UserContext, KomonsakiID)
    End Function

    ''' <summary>
    ''' 財務オプションライセンス情報取得処理
    ''' </summary>
    ''' <param name="userContext">UserContextData</param>
    ''' <param name="optionName">アプリケーションアセンブリ名</param>
    ''' <returns>ZaiOptionData</returns>
    ''' <remarks></remarks>
    Public Function GetZaiOptionLicenseInfo(ByVal UserContext As UserContextData, ByVal OptionName As String) As ZaiOptionData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.GetZaiOptionLicenseInfo(UserContext, OptionName)
    End Function

    ''' <summary>
    ''' 見本期限の制限の処理
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>True:見本期限内、False:見本期限外</returns>
    ''' <remarks></remarks>
    Public Function CheckKomonsakiKigen(ByVal UserContext As UserContextData) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckKomonsakiKigen(UserContext)
    End Function

    ''' <summary>
    ''' case 18.1の処理
    '''   「システム制御」に設定されているFree/Proを見る。
    '''   設定がProfessionalの場合には各々のシステムの人数制限を超えている場合
    '''   Ultimate相当の設定を提案する。
    '''   設定がFreeの場合にはの各々のシステムの人数制限を超えている場合に
    '''   Professional相当の設定を提案する
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <returns>
    '''    IsLimit:サブシステム制限に掛かるかどうか。
    '''    SubSystemID:処理対象のサブシステムID
    '''    NaibuID:内部ID
    ''' </returns>
    ''' <remarks></remarks>
    Public Function CheckSubsystemLisenceLimit(ByVal UserContext As UserContextData) As SubSystemLisenceLimitData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckSubsystemLisenceLimit(UserContext)
    End Function

    ''' <summary>
    ''' case 18.1の処理
    '''   「顧問先の親子会社数(Free/Pro/Ult/Gol)」と比較し、超えている顧問先があれば
    '''   Professional相当の設定を提案する。
    '''   顧問先数の上限値が名称の物を使用する。
    ''' </summary>
    ''' <param name="UserContext">ユーザコンテキスト</param>
    ''' <returns>
    '''    IsOK:ライセンスチェックが問題なしならTrue
    ''' </returns>
    ''' <remarks></remarks>
    Public Function CheckKomonsakiLisenceLimit(ByVal UserContext As UserContextData) As KomonsakiLicenseLimitData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.CheckKomonsakiLisenceLimit(UserContext)
    End Function

    ''' <summary>
    ''' パスワード対象のサブシステムかチェックする
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <param name="KomonsakiID">顧問先ID</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <returns>True-権限あり False-権限なし</returns>
    ''' <remarks></remarks>
    Public Function IsSubSystemPassword( _
        ByVal UserContext As UserContextData, _
        ByVal KomonsakiID As String, _
        ByVal SubSystemID As String) _
        As Boolean

        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.IsSubSystemPassword(UserContext, KomonsakiID, SubSystemID)
    End Function


    ''' <summary>
    ''' ダウンロードサービスの契約の場合
    ''' </summary>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function HasDownloadService() As Boolean
        Try
            Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
            ' Like isRemote, this uses a new UserContextData instead of one supplied by the
            ' caller.
            Return Svc.HasDownloadService(New UserContextData)
        Catch ex As Exception
            ' Any gateway failure becomes False, so a caller cannot tell a missing contract apart
            ' from a failed check.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ネット通信の場合
    ''' </summary>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function GetNetNaviShowFlg(ByVal UserContext As UserContextData) As Boolean
        Try
            Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
            Return Svc.GetNetNaviShowFlg(UserContext)
        Catch ex As Exception
            ' Exceptions are swallowed here as in HasDownloadService, so False covers both an
            ' unset flag and a failed call.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' オプション数ライセンスの権限を確認するメソッド
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="SubSystemID">サブシステムID</param>
    ''' <param name="OptionLicenceID">優秀人材オプションライセンスID</param>
    ''' <returns>優秀人材オプションライセンス情報</returns>
    ''' <remarks>オプション数ライセンスに権限がある場合の数量、未設定の場合数量0、ライセンスなし等の場合はnullを返す</remarks>
    Public Function HasOptionLicence(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal OptionLicenceID As String) As OptionLicenceData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasOptionLicence(userContext, SubSystemID, OptionLicenceID)
    End Function
    '2015/08/20 マイナンバー対応
    ''' <summary>
    ''' オプション数ライセンスの権限を確認するメソッド (マイナンバー機能用)
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>オプションライセンス情報</returns>
    ''' <remarks>オプション数ライセンスに権限がある場合の数量、未設定の場合数量0、ライセンスなし等の場合はnullを返す</remarks>
    Public Function HasMyNumberOptionLicence(ByVal userContext As UserContextData) As OptionLicenceData
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasMyNumberOptionLicence(userContext)
    End Function


    ''' <summary>
    ''' 顧問先の場合
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function IsKomonsakiSystem(ByVal userContext As UserContextData) As Boolean
        ' Only the first call reaches the gateway. Its userContext decides the cached result for
        ' the rest of the process, and later calls ignore their argument.
        If m_IsKomonsakiSystem Is Nothing Then
            Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
            m_IsKomonsakiSystem = Svc.IsKomonsakiSystem(userContext)
        End If
        ' Unboxes the cached value; CBool succeeds because the field holds the Boolean stored
        ' above.
        Return CBool(m_IsKomonsakiSystem)
    End Function

    ''' <summary>
    ''' クライアントDLの場合
    ''' </summary>
    ''' <param name="UserContext">UserContextData</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function HasClientDownload(ByVal UserContext As UserContextData) As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        Return Svc.HasClientDownload(UserContext)
    End Function

    ''' <summary>
    ''' Iisキー作成の場合
    ''' </summary>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function isCloud() As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Passes a new UserContextData, so the cloud check does not depend on any logged-in user's
        ' context.
        Return Svc.isCloud(New UserContextData)
    End Function


    ''' <summary>
    ''' 接続情報支持処理
    ''' </summary>
    ''' <param name="userContext">UserContextData</param>
    ''' <param name="dataBaseType">データベース種類区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnectionString(ByVal userContext As UserContextData,
         ByVal dataBaseType As FwkConst.DataBaseType) As String

        ' Single-expression form of the usual forwarding; the gateway instance lives only for this
        ' call.
        Return (New FwkAccessControllerLogicGW()).GetConnectionString(userContext, dataBaseType)
    End Function

    ''' <summary>
    ''' サーバの運用設定に登録？
    ''' </summary>
    ''' <param name="connectionString">ConnectionString</param>
    ''' <remarks></remarks>
    Public Sub SetServerConfiguration(ByVal connectionString As String, ByVal timeout As Integer)
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Forwards the connection string and timeout to the gateway. Nothing is stored in this
        ' class, so any persistence happens in the gateway.
        Svc.SetServerConfiguration(connectionString, timeout)
    End Sub

    ''' <summary>
    ''' Mysqlのbinを取得する処理
    ''' </summary>
    ''' <returns>Mysqlのbin(True-存在する False-存在しない)</returns>
    ''' <remarks></remarks>
    Public Function BCPExists() As Boolean
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Also called with a fresh UserContextData rather than a caller's context.
        Return Svc.BCPExists(New UserContextData)
    End Function

#Region "クラウド対応用（CD10A02で使用）"
    ''' <summary>
    ''' クラウドの無償版を判定する （クラウド対応チーム用）
    ''' </summary>
    ''' <returns>クラウドの無償版か（True:無償/False:有償）</returns>
    ''' <remarks>
    ''' <para>クラウドの無償版If文決定時に使用するので判定はWFを起動した直後の実施を期待</para>
    ''' </remarks>
    Public Function IsCloudFreeLicence() As Boolean
        ' Returns whatever SetCloudFreeLicence(Boolean) last stored, or False if it has never been
        ' called. This flag is separate from the per-subsystem map filled by the List overload.
        Return m_IsCloudFreeLicence
    End Function

    ''' <summary>
    ''' クラウドの無償版を設定する （クラウド対応チーム用）
    ''' </summary>
    ''' <param name="isFreeLicense">クラウドの無償版か（True:無償/False:有償）</param>
    ''' <remarks>
    ''' </remarks>
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub SetCloudFreeLicence(ByVal isFreeLicense As Boolean)
        ' The attributes only hide this setter from designers and IntelliSense; it remains public
        ' and callable from code.
        m_IsCloudFreeLicence = isFreeLicense
    End Sub

    ''' <summary>
    ''' An auto-implemented instance property, but since Instance always returns the same object it
    ''' acts as one process-wide value, False until it is assigned.
    ''' </summary>
    Property IsCloudKeiriBasic() As Boolean = False

    ''' <summary>
    ''' 操作ログON/OFFフラグを取得する処理
    ''' </summary>
    ''' <returns>0:OFF 1:ONを返す</returns>
    ''' <remarks></remarks>
    Public Function GetLogOffInfo(ByVal UserContext As UserContextData) As Integer
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Read through the gateway on each call, unlike the stored cloud flags elsewhere in this
        ' region.
        Return Svc.GetLogOffInfo(UserContext)
    End Function

    ''' <summary>
    ''' 操作ログON/OFFフラグを設定する処理
    ''' </summary>
    ''' <param name="UserContext">ユーザ情報</param>
    ''' <returns>リターンコード(0-成功 1-失敗)</returns>
    ''' <remarks></remarks>
    Public Function SetLogOffInfo(ByVal UserContext As UserContextData) As Integer
        Dim Svc As FwkAccessControllerLogicGW = New FwkAccessControllerLogicGW
        ' Writes through the gateway and returns its status code unchanged.
        Return Svc.SetLogOffInfo(UserContext)
    End Function

    ''' <summary>
    ''' クラウドの親子会社をもっているかを判定する （クラウド対応チーム用）
    ''' </summary>
    ''' <returns>クラウドの無償版か（True:親子会社持つ/False:親子会社持たない）</returns>
    ''' <remarks>
    ''' <para>クラウドの親子会社をもっているかIf文決定時に使用するので判定はWFを起動した直後の実施を期待</para>
    ''' </remarks>
    Public Function HasParentForCloud() As Boolean
        ' Returns the value last given to SetCloudHasParent, or False if that setter has not run.
        Return m_HasParentForCloud
    End Function

    ''' <summary>
    ''' クラウドの親子会社をもっているかを設定する （クラウド対応チーム用）
    ''' </summary>
    ''' <param name="HasParent">クラウドの親子会社をもっているか（True:親子会社持つ/False:親子会社持たない）</param>
    ''' <remarks>
    ''' </remarks>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <Browsable(False)> _
    Public Sub SetCloudHasParent(ByVal HasParent As Boolean)
        ' Overwrites the shared flag, so the latest call wins for every user of Instance.
        m_HasParentForCloud = HasParent
    End Sub

    ''' <summary>
    ''' サブシステム毎のクラウド無償版情報を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetCloudFreeLicence(ByVal systemControls As List(Of Jalnorex.EpapCloud.EpapWebapi.Model.SystemControlModel))
        ' Cleared first so subsystems from an earlier call do not linger. If systemControls is
        ' Nothing, the For Each throws after the map is already empty. A repeated SubSystemID
        ' makes Add throw, leaving only the entries added before it.
        m_SubSystemFreeLicenseForCloud.Clear()
        For Each systemControl As Jalnorex.EpapCloud.EpapWebapi.Model.SystemControlModel In systemControls
            m_SubSystemFreeLicenseForCloud.Add(systemControl.SubSystemID, systemControl.IsFreeLicense)
        Next
    End Sub

    ''' <summary>
    ''' サブシステムがクラウドの無償版を判定する
    ''' </summary>
    ''' <returns>クラウドの無償版か（"1":無償/"0":有償）</returns>
    ''' <remarks></remarks>
    Public Function CloudFreeLicence(ByVal subsystemID As String) As String
        Dim freeLicence As String = String.Empty
        ' There are three outcomes: "1" for a free subsystem, "0" for a paid one, and String.Empty
        ' when the ID is not in the map, which covers every ID before SetCloudFreeLicence(List)
        ' has run. With the map {A: True}, "A" gives "1" and "B" gives "".
        If m_SubSystemFreeLicenseForCloud.ContainsKey(subsystemID) Then
            Dim isFreeLicence As Boolean = m_SubSystemFreeLicenseForCloud.Item(subsystemID)

            If isFreeLicence = True Then
                Return "1"
            Else
                Return "0"
            End If
        End If
        Return freeLicence
    End Function

    ''' <summary>
    ''' 法人メニュー表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UseHojinMenu() As Boolean
        ' Returns the flag last set by SetUseHojinMenu, or False by default; the other menu
        ' getters below follow the same pattern with their own setters.
        Return m_UseHojinMenu
    End Function

    ''' <summary>
    ''' 法人メニュー表示
    ''' </summary>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Sub SetUseHojinMenu(UseHojinMenu As Boolean)
        ' Overwrites the shared flag; the attributes hide the setter from designers but do not
        ' restrict callers.
        m_UseHojinMenu = UseHojinMenu
    End Sub

    ''' <summary>
    ''' 個人メニュー表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UseKojinMenu() As Boolean
        Return m_UseKojinMenu
    End Function

    ''' <summary>
    ''' 個人メニュー表示
    ''' </summary>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Sub SetUseKojinMenu(UseKojinMenu As Boolean)
        ' Replaces the shared value read by UseKojinMenu.
        m_UseKojinMenu = UseKojinMenu
    End Sub

    ''' <summary>
    ''' 年末残高表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UseNenmatsuMenu() As Boolean
        Return m_UseNenmatsuMenu
    End Function

    ''' <summary>
    ''' 年末残高表示
    ''' </summary>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Sub SetUseNenmatsuMenu(UseNenmatsuMenu As Boolean)
        ' Replaces the shared value read by UseNenmatsuMenu.
        m_UseNenmatsuMenu = UseNenmatsuMenu
    End Sub

    ''' <summary>
    ''' 相続分表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UseSozokuMenu() As Boolean
        Return m_UseSozokuMenu
    End Function

    ''' <summary>
    ''' 相続分表示
    ''' </summary>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    Public Sub SetUseSozokuMenu(ByVal useSozoku As Boolean)
        ' Replaces the shared value read by UseSozokuMenu.
        m_UseSozokuMenu = useSozoku
    End Sub

    ''' <summary>
    ''' プレミアム対象か判定する
    ''' </summary>
    ''' <returns>プレミアムか（True:プレミアムあり/False:プレミアムなし）</returns>
    ''' <remarks></remarks>
    Public Function getIsPremium() As Boolean
        ' Returns the flag last given to SetIsPremium, or False until that setter runs.
        Return m_IsPremium
    End Function

    ''' <summary>
    ''' プレミアム対象か設定する
    ''' </summary>
    ''' <param name="isPremium">プレミアムか（True:プレミアムあり/False:プレミアムなし）</param>
    ''' <remarks>
    ''' </remarks>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub SetIsPremium(ByVal isPremium As Boolean)
        ' Stores the value in the shared field, so every holder of Instance sees the change.
        m_IsPremium = isPremium
    End Sub
#End Region

End Class
