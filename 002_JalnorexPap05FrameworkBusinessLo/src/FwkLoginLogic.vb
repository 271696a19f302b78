Option Explicit On

Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.RegUtil
Imports Jalnorex.EpapCloud.EpapWebapi.Model

''' <summary>
''' ログイン用BLクラス
''' </summary>
''' <remarks></remarks>
Public Class FwkLoginLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' Login runs its checks in a fixed order, and each failing check sets Code to 0, sets a
    ''' message and returns at once. Only a request that passes every check reaches InsertLoginUser.
    ''' The result therefore reports success as Code 1 with an empty message, and the user's row is
    ''' recorded as in use only on that final path.
    ''' </summary>
    Public Function Login(ByVal UserContext As UserContextData, ByVal TerminalGuid As String, ByVal TerminalName As String, ByVal TimeOut As Integer, ByVal LocalType As FwkConst.LocalType, ByVal EmergencyLogin As Integer) As LoginResultData
        ' Starts as success (code 1, empty message). Every failure branch below overwrites Code
        ' with 0 and fills Message, so a caller can test Code alone.
        Dim LoginResult As LoginResultData = New LoginResultData(1, "")

        'ユーザー存在チェック
        Dim Dac As LoginDac = New LoginDac()
        ' The user lookup by office ID and user ID is stored on the result as UserInfo. It is
        ' returned to the caller even when a later check fails.
        LoginResult.UserInfo = Dac.SelectUser(UserContext.JimushoID,
                                              UserContext.User.UserID)
        With LoginResult.UserInfo.Tables("User")
            ' No "User" row means the ID is unknown in this office. This is reported with the same
            ' two message choices as a wrong password, so the caller cannot tell the two failures
            ' apart.
            If .Rows.Count = 0 Then
                LoginResult.Code = 0         'ログインエラー
                ' The generic message is used only when the JLoginSelect/LoginInfo setting is 1
                ' and EmergencyLogin is 0. Any other combination, for example an emergency login
                ' with EmergencyLogin = 1, gets the message that names the user ID or password.
                If (RegUtil.GetSettingInteger("JLoginSelect", "LoginInfo") = 1) And (EmergencyLogin = 0) Then
                    LoginResult.Message = "ユーザー認証できませんでした。"
                Else
                    LoginResult.Message = "ユーザIDまたは、パスワードに誤りがあります。"
                End If
                Return LoginResult
            End If

            ' ログインパスワード チェック
            If UserContext.User.Password.ToUpper() <> NullReplace.NStr(.Rows(0).Item("Password")).ToUpper() Then
                LoginResult.Code = 0         'ログインエラー
                If (RegUtil.GetSettingInteger("JLoginSelect", "LoginInfo") = 1) And (EmergencyLogin = 0) Then
                    LoginResult.Message = "ユーザー認証できませんでした。"
                Else
                    LoginResult.Message = "ユーザIDまたは、パスワードに誤りがあります。"
                End If
                Return LoginResult
            End If
        End With

        ' ログインチェック e-papスマートフォン
        Dim mobileLogic As New FwkMobileControlLogic()
        ' A user already in use on mobile blocks the login only when this request comes from a
        ' local type other than mobile or remote. Logins from those two apps pass this check.
        If mobileLogic.IsMobileUser(UserContext, UserContext.JimushoID, UserContext.User.UserID) Then
            ' モバイル・リモートアプリからログイン時はチェック除外
            If LocalType <> FwkConst.LocalType.vLocalMobile And LocalType <> FwkConst.LocalType.vLocalRemote Then
                LoginResult.Code = 0         'ログインエラー
                LoginResult.Message = "このユーザIDは、モバイルで使用中です。"
                Return LoginResult
            End If
        End If

        'ユーザーログインチェック
        Dim LoginUserDac As LoginUserDac = New LoginUserDac()
        Dim AccessControlLogic As FwkAccessControllerLogic = New FwkAccessControllerLogic()
        ' Runs before SelectLoginUser with the caller's timeout, so the in-use lookup below sees
        ' the login-user table only after this call has done its work for the office.
        LoginUserDac.GarbageLoginUser(UserContext.JimushoID, TimeOut)
        Dim LoginUserDs As DataTable = LoginUserDac.SelectLoginUser(UserContext.JimushoID, UserContext.User.UserID).Tables("LoginUser")
        ' Any existing login row for this user blocks the login, with one exception. In cloud
        ' mode, when the stored terminal GUID equals this terminal's GUID, the same terminal is
        ' logging in again.
        If LoginUserDs.Rows.Count <> 0 Then
            If AccessControlLogic.isCloud(UserContext) Then
                If NullReplace.NStr(LoginUserDs.Rows(0).Item("TerminalGuid")) = TerminalGuid Then
                    Dim exclusionLogic As New FwkExclusionLogic()
                    ' Same-terminal re-login in cloud mode clears this user's own exclusions and
                    ' returns success. No new row is inserted, because the existing row already
                    ' belongs to this terminal.
                    exclusionLogic.ClearMyExclusion(UserContext)
                    Return LoginResult
                End If
            End If

            LoginResult.Code = 0         'ログインエラー
            ' The message is built from the first row's TerminalName and LoginAccount columns, so
            ' it names where the ID is currently in use.
            LoginResult.Message = "このユーザIDは、コンピュータ名(" & NullReplace.NStr(LoginUserDs.Rows(0).Item("TerminalName")) & ")のWindowsユーザ(" & NullReplace.NStr(LoginUserDs.Rows(0).Item("LoginAccount")) & ")で使用中です。"
            Return LoginResult
        End If

        ' 同一Windowsユーザチェック
        If AccessControlLogic.isRemote(UserContext) Then
            ' Environment.UserName is the Windows account of the process running this code. In
            ' remote mode, any login row in the office already held by that account rejects the
            ' login, even for a different user ID.
            Dim sameWinUserDs As DataTable = LoginUserDac.SelectLoginAccount(UserContext.JimushoID, System.Environment.UserName).Tables("LoginUser")
            If sameWinUserDs.Rows.Count > 0 Then
                LoginResult.Code = 0
                LoginResult.Message = "このWindowsユーザは、すでにe-PAPにログインしています。"
                Return LoginResult
            End If
        End If

        ' リモート機能対応チェック
        If AccessControlLogic.isRemote(UserContext) Then
            ' リモート機能対応区分チェック
            Dim remoteKbn As String = AccessControlLogic.GetRemoteKbn(UserContext)
            ' Only the exact string "1" enables remote use. Any other value returned by
            ' GetRemoteKbn rejects a remote login.
            If remoteKbn <> "1" Then
                LoginResult.Code = 0         'ログインエラー
                LoginResult.Message = "リモート機能が有効になっていません。"
                Return LoginResult
            End If
        End If

        ' e-papリモートステーションで導入用ログイン(e-pap/JALNOREX)のチェック
        If AccessControlLogic.isRemote(UserContext) Then
            ' Compares with the fixed setup credentials. The user ID is compared as-is and the
            ' password after ToUpper, so only the password comparison ignores case.
            If UserContext.User.UserID = "e-pap" AndAlso UserContext.User.Password.ToUpper = "JALNOREX" Then
                LoginResult.Code = 0
                LoginResult.Message = "導入用ID、パスワードはe-PAPリモートステーションでは使用できません。"
                Return LoginResult
            End If
        End If

        ' e-PAPリモートステーションにおいて，標準Windowsユーザで事務所用ユーザIDでのログインをチェックする
        If AccessControlLogic.GetRemoteKbn(UserContext) = "1" Then
            ' Keyed on the remote kind being "1", not on isRemote. On a client local type, a user
            ' outside the admin group may log in only with a komonsaki user ID; an office user ID
            ' is rejected.
            If LocalType = FwkConst.LocalType.vLocalClient AndAlso Not AccessControlLogic.IsAdminGroup(UserContext) Then
                If Not AccessControlLogic.IsKomonsakiUser(UserContext, UserContext.User.UserID) Then
                    LoginResult.Code = 0
                    LoginResult.Message = "標準Windowsユーザでは、事務所用のログインIDは使用できません。"
                    Return LoginResult
                End If
            End If
        End If

        'e-PAPリモートステーションにおいて、管理者コントロールは顧問先IDでログインできない
        If AccessControlLogic.isRemote(UserContext) AndAlso AccessControlLogic.IsAdminGroup(UserContext) Then
            ' This is the reverse of the check above. A remote session running in the admin group
            ' may not use a komonsaki user ID.
            If AccessControlLogic.IsKomonsakiUser(UserContext, UserContext.User.UserID) Then
                LoginResult.Code = 0
                LoginResult.Message = "指定されたユーザIDは顧問先ユーザのため、このIDではログインできません。"
                Return LoginResult
            End If
        End If

        'e-PAPリモートステーション，Server + e-PAPプレステージにおける顧問先IDでログインをチェック
        If AccessControlLogic.GetRemoteKbn(UserContext) = "1" AndAlso
           LocalType = FwkConst.LocalType.vLocalServer Then
            ' When the remote kind is "1" and the local type is server, komonsaki user IDs are
            ' rejected here too.
            If AccessControlLogic.IsKomonsakiUser(UserContext, UserContext.User.UserID) Then
                LoginResult.Code = 0
                LoginResult.Message = "指定されたユーザIDは顧問先ユーザのため、このIDではログインできません。"
                Return LoginResult
            End If
        End If

        '--------------------------------------
        'ログインユーザ情報を設定
        '--------------------------------------
        Try
            ' This row is what SelectLoginUser finds on the next attempt. It is what makes the
            ' in-use check above reject a second login for this user from another terminal.
            LoginUserDac.InsertLoginUser(UserContext.JimushoID,
                                         UserContext.User.UserID,
                                         TerminalGuid,
                                         TerminalName)
        Catch ex As Pap05DBException
            ' Only Pap05DBException is turned into a failure result. Any other exception from the
            ' insert propagates to the caller.
            LoginResult.Code = 0         'ログインエラー
            LoginResult.Message = "ログインに失敗しました。"
            Return LoginResult
        End Try

        Return LoginResult
    End Function

    ''' <summary>
    ''' ログインユーザの削除
    ''' </summary>
    ''' <param name="UserContext">UserContext</param>
    ''' <remarks>
    ''' UserContextを持たないため、本関数を用いると、異なるユーザを消したりできます。
    ''' e-Papは使用しておらず、PN01はいずれUserContextが消失するため、ことさらロジックを変更しません。
    ''' </remarks>
    Public Sub DeleteLoginUser(ByVal UserContext As UserContextData, ByVal TerminalGuid As String)
        ' Selects the row by office ID and terminal GUID only; the user ID from UserContext is not
        ' passed to the DAC.
        Dim Dac As LoginUserDac = New LoginUserDac()
        Dac.DeleteLoginUser(UserContext.JimushoID, TerminalGuid)
    End Sub

    ''' <summary>
    ''' ログインユーザの操作中にするメソッド
    ''' </summary>
    ''' <param name="UserContext">UserContext</param>
    ''' <remarks></remarks>
    Public Sub PollingUser(ByVal UserContext As UserContextData,
                           ByVal TerminalGuid As String)
        Dim Dac As LoginUserDac = New LoginUserDac()
        ' Keyed like DeleteLoginUser on office ID and terminal GUID, which is the same GUID that
        ' Login stores with InsertLoginUser.
        Dac.PollingUser(UserContext.JimushoID, TerminalGuid)
    End Sub

    ''' <summary>
    ''' e-PAPのインストールモードを取得する処理です。
    ''' </summary> 
    ''' <returns>インストールモード</returns>
    ''' <remarks></remarks>
    Public Function GetePAPSetupFlg(ByVal usercontext As UserContextData) As Boolean
        'ダイナミックセレクトSQL関数
        'SELECT
        Dim Dac As SystemInfoDac = New SystemInfoDac()
        ' Reads the caller's office system info and takes Rows(0) directly, so the "Systeminfo"
        ' table must have at least one row. NBool turns the ePAPSetupFlg column into the returned
        ' Boolean.
        Dim SystemInfoDs As DataTable = Dac.GetSystemInfo(usercontext.JimushoID, Nothing, Nothing, 0).Tables("Systeminfo")
        Return NullReplace.NBool(SystemInfoDs.Rows(0).Item("ePAPSetupFlg"))
    End Function

    ''' <summary>
    ''' バックアップ排他設定取得
    ''' </summary>
    Public Function GetBackupExclusion(ByVal userContext As UserContextData) As Boolean
        Dim dac = New LoginDac()
        Dim dataSet = dac.GetBackupInfo(userContext.JimushoID)

        ' An office with no backup row reports False instead of indexing an empty table.
        If dataSet.Tables(0).Rows.Count < 1 Then
            Return False
        End If
        ' Returns the ExecutionChk column of the first row, the same flag SetBackupExclusion
        ' writes for the office.
        Return NullReplace.NBool(dataSet.Tables(0).Rows(0)("ExecutionChk"))
    End Function

    ''' <summary>
    ''' バックアップ排他設定設定
    ''' </summary>
    Public Sub SetBackupExclusion(ByVal userContext As UserContextData, ByVal exclusionChk As Boolean)
        Dim dac = New LoginDac()
        dac.SetBackupExclusion(userContext.JimushoID, exclusionChk)
    End Sub

    ''' <summary>
    ''' ダウンロードモードを取得する処理です。
    ''' </summary> 
    ''' <returns>インストールモード</returns>
    ''' <remarks></remarks>
    Public Function GetDwldSetupFlg(ByVal usercontext As UserContextData) As Boolean
        'ダイナミックセレクトSQL関数
        'SELECT
        Dim Dac As SystemInfoDac = New SystemInfoDac()
        ' Unlike GetePAPSetupFlg, this reads a fixed office ID instead of the caller's. Every
        ' caller therefore gets the same DwldSetupFlg value.
        Dim SystemInfoDs As DataTable = Dac.GetSystemInfo("Jalnorex00", Nothing, Nothing, 0).Tables("Systeminfo")
        Return NullReplace.NBool(SystemInfoDs.Rows(0).Item("DwldSetupFlg"))
    End Function

    ''' <summary>
    ''' クラウドサーバー接続情報を設定する
    ''' </summary>
    Public Sub SetCloudServerConfiguration(ByVal usercontext As UserContextData, ByVal dbServer As String,
                                           ByVal pap05DbName As String, ByVal pap05LogDbName As String, ByVal nmDbName As String, ByVal nmLogDbName As String,
                                           ByVal shareDbName As String, ByVal dbUserID As String, ByVal dbPassword As String, ByVal timeout As Integer)
        ' Stored on the shared ServerConfiguration.Instance rather than on the user context, so
        ' the values apply to any code in the process that reads that instance.
        ServerConfiguration.Instance.SetCloudServerConfiguration(dbServer, pap05DbName, pap05LogDbName, nmDbName, nmLogDbName, shareDbName, dbUserID, dbPassword, timeout)
    End Sub

    ''' <summary>
    ''' ユーザー情報を設定する
    ''' </summary>
    ''' <param name="groupInfo">グループ情報</param>
    ''' <remarks>削除されたユーザーの情報も削除する</remarks>
    Public Sub SetUserInfo(ByVal usercontext As UserContextData, ByVal groupInfo As LoginGroupModel)
        ' SetUserInfo synchronises local users with groupInfo in three steps. It first inserts or
        ' updates each listed user, then deletes local users missing from the list who are not
        ' logged in. Finally, when the license return code is "00", it rewrites license, option
        ' and permission data. All steps share one transaction, so any exception undoes all of
        ' them.
        Dim UserDac As New UserInfoDac()
        Dim loginUserDac As New LoginUserDac()
        Dim messageBoardUserDac As New MessageBoardUserDac()
        Dim fwkCmmSideMenuInfoDac As New FwkCmmSideMenuInfoDac()
        Dim printItemSettingLogic As New FwkPrintItemSettingLogic()
        Dim userInfoLogic As New FwkUserInfoLogic()

        ' Every DAC and logic call below receives this connection and transaction, which is what
        ' lets the single Commit or Rollback at the end cover all changes.
        Dim Connection = Jalnorex.Pap05.Framework.DataAccess.Connection.Create("Pap05DB")
        Connection.Open()
        Dim Transaction = Connection.BeginTransaction()
        Try

            ' Loaded by DLL and class name. When it comes back Nothing, the task-record updates in
            ' both loops are skipped and the rest of the sync still runs.
            Dim gyomuShoribo = InstanceUtil.CreateInstance("GyomuShoribo.BusinessLogic.dll", "CmmGyomuShoriboCommonLogic", Nothing)

            For Each baseUser In groupInfo.Users
                Dim isInsert As Boolean = False
                ' Matching is done first by user ID, then by InternalID when the first lookup
                ' returns an empty UserID. A user is inserted only when both lookups are empty.
                ' Example: local "A01" with internal ID 5 and an incoming "B01" with internal ID 5
                ' are matched by internal ID. The update path then renames A01 to B01.
                Dim current = UserDac.GetUserEntry(usercontext.JimushoID, baseUser.UserID, Connection, Transaction)
                If current.UserID = String.Empty Then
                    '同ユーザーID未登録、かつ内部IDが登録済みの場合
                    current = UserDac.GetUserByInternalID(usercontext.JimushoID, baseUser.InternalID, Connection, Transaction)
                    If current.UserID = String.Empty Then
                        '同ユーザー未登録
                        isInsert = True
                    End If
                End If

                ' Keeps the old ID before it is overwritten. MotoUserID is empty for a new user,
                ' equals UserID when matched by ID, and differs from it after an internal-ID
                ' match. That difference drives the renames below.
                current.MotoUserID = current.UserID
                current.UserID = baseUser.UserID
                ' The name is cut with MidB2 starting at position 1 with length 30; the short name
                ' below uses length 10.
                current.UserName = Jalnorex.Pap05.Framework.Library.Strings.MidB2(baseUser.UserName, 1, 30).Value
                current.UserNameRyakusyo = Jalnorex.Pap05.Framework.Library.Strings.MidB2(baseUser.UserNameRyakusyo, 1, 10).Value
                ' Password, WindowsAccount and WindowsPassword are blanked on every sync, for
                ' inserted and updated users alike.
                current.Password = ""
                current.AdminiPermission = baseUser.AdminiPermission
                current.KomonsakiUserKbn = baseUser.KomonsakiUserKbn    '顧問先ユーザ区分See

                current.WindowsAccount = ""
                current.WindowsPassword = ""
                current.KeiriSystemKbn = NullReplace.NInt(baseUser.KeiriSystemKbn)
                current.InternalID = baseUser.InternalID


                If isInsert Then
                    ' New user: the settings row is written first, then komonsaki and function
                    ' permissions. A supply-order row is added when the caller's GroupKbn is "1"
                    ' or the new user is a komonsaki user.
                    Call UserDac.InsertUserSettei(Connection, Transaction, usercontext, current)
                    UserDac.KomonsakiPsermissionUpdate(baseUser.KomonsakiPermissionFlg, usercontext.JimushoID, baseUser.UserID, Connection, Transaction, 0) '顧問先操作権限設定
                    UserDac.FuncPsermissionUpdate(baseUser.FuncPermissionFlg, usercontext.JimushoID, baseUser.UserID, Connection, Transaction, 0) '機能操作権限設定
                    '発注情報テーブルを更新
                    If usercontext.User.GroupKbn = "1" OrElse current.KomonsakiUserKbn = True Then
                        UserDac.SetSupplyOrderInfo(usercontext.JimushoID, baseUser.UserID, False, "", "", Connection, Transaction, 0)
                    End If
                Else
                    ' Existing user: settings are saved, then permissions, message board and side
                    ' menu rows are moved from MotoUserID to UserID. These calls run even when
                    ' both IDs are equal.
                    Call UserDac.SetUserSettei(Connection, Transaction, usercontext, current)
                    Call UserDac.UpdateUserPermission(usercontext, current.UserID, current.MotoUserID, Connection, Transaction)
                    Call messageBoardUserDac.RenameUser(usercontext.JimushoID, current.MotoUserID, current.UserID, Connection, Transaction, 0)
                    Call fwkCmmSideMenuInfoDac.UpdateUserID(usercontext.JimushoID, current.MotoUserID, current.UserID, Connection, Transaction, 0, current.UserID)

                    '印刷設定
                    If current.MotoUserID <> current.UserID Then
                        'ユーザーIDが変更されていた場合
                        'プリントアイテム設定の差し替え
                        Call printItemSettingLogic.UpdatePrintItemSettingUser(usercontext, current.MotoUserID, current.UserID, Connection, Transaction)
                        'UserSubSystemの差し替え
                        Call userInfoLogic.updateUserSubSystem(usercontext, current.MotoUserID, current.UserID, Connection, Transaction)
                    End If
                End If
                '業務処理簿
                If gyomuShoribo IsNot Nothing Then
                    ' Mode 0 passes the old and new IDs. For an inserted user, MotoUserID is
                    ' empty.
                    Call InstanceUtil.ExcuteInstanceMethod(gyomuShoribo, "UpdateDeleteGyomuShoriboUserID", usercontext, 0, current.MotoUserID, current.UserID, Connection, Transaction)
                End If

                ' Only the entry for the user running the sync gets its hiroba login info set to
                ' Use, with the user ID and password taken from the caller's context.
                If usercontext.User.UserID.Equals(baseUser.UserID) Then
                    'ログインユーザー用ひろばログイン情報を更新
                    Dim hirobaLoginInfo = UserDac.GetHirobaLoginInfo(usercontext.JimushoID, usercontext.User.UserID, Connection, Transaction, 0)
                    hirobaLoginInfo.HirobaMemberSetting = FwkConst.HirobaMember.Use
                    hirobaLoginInfo.HirobaUserID = usercontext.User.UserID
                    hirobaLoginInfo.HirobaPassword = usercontext.User.Password

                    Call UserDac.SetHirobaLoginInfo(usercontext.JimushoID, usercontext.User.UserID, hirobaLoginInfo, Connection, Transaction, 0)
                End If
            Next

            ' Second pass over the locally stored users. isDelete becomes True when the user is
            ' found in groupInfo.Users, and only users for whom it stays False are removed. For
            ' example, local users A, B and C with a list of A and C would remove only B.
            Dim UserSetteiResult = UserDac.GetUserSettei(usercontext, Connection, Transaction)
            For Each userRow As DataRow In UserSetteiResult.UserSetteiDs.Tables(0).Rows
                Dim isDelete = False
                Dim targetUserID = NullReplace.NStr(userRow("UserID"))
                For Each user In groupInfo.Users
                    If user.UserID = targetUserID Then
                        isDelete = True
                        Exit For
                    End If
                Next
                If isDelete = False Then
                    ' A missing user who still has a login row is kept. This pass deletes that
                    ' user only on a later sync, once the user has no login row.
                    Dim loginUser = loginUserDac.SelectLoginUser(usercontext.JimushoID, targetUserID, Connection, Transaction)
                    If loginUser.Tables(0).Rows.Count = 0 Then
                        Call UserDac.DeleteUserSettei(usercontext, targetUserID, Connection, Transaction)
                        Call messageBoardUserDac.DeleteInfoUserID(usercontext.JimushoID, targetUserID, Connection, Transaction, 0)
                        Call fwkCmmSideMenuInfoDac.DeleteInfo(usercontext.JimushoID, targetUserID, Connection, Transaction, 0)
                        Call UserDac.DeleteUserPermission(usercontext, targetUserID, Connection, Transaction)
                        '業務処理簿
                        If gyomuShoribo IsNot Nothing Then
                            ' Mode 1 with an empty new ID is the deletion case; mode 0 above is
                            ' the rename and update case.
                            Call InstanceUtil.ExcuteInstanceMethod(gyomuShoribo, "UpdateDeleteGyomuShoriboUserID",
                                                                   usercontext, 1, targetUserID, "", Connection, Transaction)
                        End If
                        printItemSettingLogic.DeletePrintItemSettingUser(usercontext, targetUserID, Connection, Transaction)
                        userInfoLogic.DeleteUserSubSystem(usercontext, targetUserID, Connection, Transaction)
                    End If

                End If
            Next


            Dim License = groupInfo.License
            ' License data is rewritten only when ReturnCode is "00". With any other code, the
            ' user sync above is still committed but the license tables are left unchanged.
            If License.ReturnCode.Equals("00") Then
                'e-PAPライセンス情報処理
                Dim SystemControlDac As SystemControlDac = New SystemControlDac()
                ' This snapshot of current rows is taken before any update and is used only in
                ' memory. The added LicenseDecrease column records, per subsystem, whether its
                ' license count went down.
                Dim SystemControlDs As DataSet = SystemControlDac.GetSystemControlAll(usercontext.JimushoID, Connection, Transaction, 0)
                SystemControlDs.Tables(0).Columns.Add("LicenseDecrease", GetType(System.Boolean))
                ' Makes the SubSystemID filter below match rows regardless of letter case.
                SystemControlDs.CaseSensitive = False         'テーブルは大文字小文字の区別をしないように設定

                Dim MinDate As DateTime = New DateTime(1900, 1, 1)
                ' Called once before the per-subsystem updates, with empty IDs, zero count and the
                ' 1900-01-01 date for both dates.
                SystemControlDac.UpdateSystemControl(usercontext.JimushoID, "", "", 0, MinDate, MinDate, Connection, Transaction, 0)

                For Each SystemControl In License.SystemControls
                    'マスタの情報をアップデート
                    SystemControlDac.UpdateSystemControl(usercontext.JimushoID,
                                                         SystemControl.SubSystemID,
                                                         SystemControl.SubSystemName,
                                                         SystemControl.LicenseCount,
                                                         SystemControl.StartDate,
                                                         SystemControl.EndDate,
                                                         Connection,
                                                         Transaction,
                                                         0)

                    'なんらかのシステム更新確認（ライセンス確認）に使用
                    Dim SystemControlRow() As DataRow = SystemControlDs.Tables(0).Select(String.Format("SubSystemID='{0}'", SystemControl.SubSystemID))
                    ' For each subsystem in the license that exists in the snapshot,
                    ' LicenseDecrease is set to old count greater than new count. A drop from 5 to
                    ' 3 gives True; a rise from 3 to 5 gives False.
                    If SystemControlRow.Length > 0 Then
                        SystemControlRow(0).Item("LicenseDecrease") = NullReplace.NInt(SystemControlRow(0).Item("LicenseCount")) > SystemControl.LicenseCount
                        ' The snapshot count is replaced with the new count so that the permission
                        ' step below sees the current number.
                        SystemControlRow(0).Item("LicenseCount") = SystemControl.LicenseCount
                    End If
                Next

                '未更新なシステムを削除
                For Each DeleteRow As DataRow In SystemControlDs.Tables(0).Rows
                    ' A row still DBNull here matched no subsystem in the license. It is treated
                    ' as decreased to a count of 0, which marks it for permission removal below.
                    If IsDBNull(DeleteRow.Item("LicenseDecrease")) Then
                        DeleteRow.Item("LicenseDecrease") = True
                        DeleteRow.Item("LicenseCount") = 0
                    End If
                Next

                With License
                    '顧問先ユーザーライセンス数情報の設定
                    Dim Dac As SystemInfoDac = New SystemInfoDac()
                    ' Writes the office's komonsaki license count, system kind and validity dates
                    ' from the license.
                    Dac.SetKomonsakiLicense(usercontext.JimushoID,
                                            .NkyuyoSystemKbn,
                                            .KomonsakiLicenseCount,
                                            .KomonsakiLicenseStartDate,
                                            .KomonsakiLicenseEndDate,
                                            Connection,
                                            Transaction,
                                            0)
                End With

                'オプションライセンス情報処理
                Dim OptionLicenceDac As OptionLicenceDac = New OptionLicenceDac()
                ' All option licenses of kind "1" are deleted, and the loop below inserts the
                ' current list with the same kind "1". Options no longer in the license therefore
                ' disappear.
                OptionLicenceDac.DeleteOptionLicence(usercontext.JimushoID,
                                                     "1",
                                                     Connection,
                                                     Transaction,
                                                     0)
                For Each Option1 In License.OptionLicenses

                    OptionLicenceDac.InsertOptionLicence(usercontext.JimushoID,
                                                         usercontext.User.UserID,
                                                         Option1.SubSystemID,
                                                         Option1.OptionLicenseID,
                                                         Option1.SubSystemName,
                                                         Option1.SubSystemSortNumber,
                                                         Option1.OptionLicenseName,
                                                         Option1.IsVersionInfoDisplay,
                                                         Option1.IsOptionLiscenseInfoDisplay,
                                                         Option1.SortNumber,
                                                         Option1.StartDate,
                                                         Option1.EndDate,
                                                         "1",
                                                         Connection,
                                                         Transaction,
                                                         0)
                Next


                'e-PAPライセンス情報処理
                With License
                    ' Writes the system kind and name plus five option and end-date pairs from the
                    ' license.
                    SystemControlDac.UpdateZaiSystemInfo(
                     usercontext.JimushoID,
                     .SystemKbn,
                     .SystemName,
                     .Option1,
                     .Option1EndDate,
                     .Option2,
                     .Option2EndDate,
                     .Option3,
                     .Option3EndDate,
                     .Option4,
                     .Option4EndDate,
                     .Option5,
                     .Option5EndDate,
                     Connection,
                     Transaction,
                     0)
                End With

                'サブシステム権限処理
                Dim SubSystemPermissionDac As SubSystemPermissionDac = New SubSystemPermissionDac()
                ' On the first login, the user flagged Represent is picked from the list. That
                ' user is granted permission for every subsystem row in the snapshot, and each
                ' grant is recorded with the caller's user ID.
                If groupInfo.IsFirstLogin Then
                    Dim firstUser As UserModel
                    For Each firstUser In groupInfo.Users
                        If firstUser.Represent Then
                            Exit For
                        End If
                    Next

                    'ID初回ログイン 顧問先システムの権限設定
                    For Each RS As DataRow In SystemControlDs.Tables(0).Rows
                        SubSystemPermissionDac.InsertSubSystemPermission(usercontext.JimushoID,
                                                                         firstUser.UserID,
                                                                         NullReplace.NStr(RS("SubSystemID")),
                                                                         usercontext.User.UserID,
                                                                         Connection,
                                                                         Transaction,
                                                                         0)
                    Next
                Else
                    '初回ログインでない かつ 減っているシステムが存在する場合の処理 ※新規ユーザ追加した場合は初回ログインではない
                    If NullReplace.NInt(SystemControlDs.Tables(0).Compute("Count(JimushoID)", "LicenseDecrease=true")) > 0 Then
                        ' This loop runs only when Compute counts at least one row with
                        ' LicenseDecrease true. It then removes permissions only for subsystems
                        ' whose count is now 0. A drop from 5 to 3 enters the loop but deletes
                        ' nothing; a subsystem dropped from the license is removed.
                        For Each DeleteRow As DataRow In SystemControlDs.Tables(0).Rows
                            If NullReplace.NInt(DeleteRow.Item("LicenseCount")) = 0 Then
                                SubSystemPermissionDac.DeletePermissionSubSystemID(usercontext.JimushoID,
                                                                                   NullReplace.NStr(DeleteRow.Item("SubSystemID")),
                                                                                   Connection,
                                                                                   Transaction,
                                                                                   0)
                            End If
                        Next
                    End If
                End If

            End If

            ' Reached only after every step above has succeeded, so a partial sync is never
            ' committed.
            Transaction.Commit()

        Catch ex As Exception
            ' Any failure, including one from a DAC or the dynamically called component, undoes
            ' the whole sync and is rethrown to the caller.
            Transaction.Rollback()
            Throw ex
        Finally
            ' Runs on success and failure alike, so the connection opened above is always
            ' disposed.
            If Connection IsNot Nothing Then
                Connection.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' バックアップ、復元、データ修復、クリアで指定されるDBに対しオートクローズをOFFします。
    ''' </summary>
    ''' <remarks>旧process.GetWindowsAccountFromEpapUserの中身です。</remarks>
    Public Sub FwkAutocloseOff(ByVal usercontext As UserContextData)
        ' The five database names are read from the DataBase section of the settings, one key
        ' each.
        Dim Pap05DbName As String = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("DataBase", "DataBase\Pap05DB")
        Dim Pap05LogDbName = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("DataBase", "DataBase\Pap05LogDB")
        Dim NmDbName = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("DataBase", "DataBase\NMDB")
        Dim NmLogDbName = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("DataBase", "DataBase\NMLogDB")
        Dim ShareDbName = Jalnorex.Pap05.Framework.Library.RegUtil.GetSettingString("DataBase", "DataBase\ShareDB")

        Dim Dac As LoginDac = New LoginDac()
        ' The same LoginDac is called once for each of the five names read above.
        Dac.SetAutoclose(Pap05DbName)
        Dac.SetAutoclose(Pap05LogDbName)
        Dac.SetAutoclose(NmDbName)
        Dac.SetAutoclose(NmLogDbName)
        Dac.SetAutoclose(ShareDbName)
    End Sub

End Class
