''' <summary>
''' ユーザと、ユーザごとの設定 (M_FwkUser)、ユーザの権限 (T_FwkSubSystemPermission, T_FwkFuncPermission, T_FwkKomonsakiPermission)。
''' </summary>
Public Class UserInfoDac

    ''' <summary>
    ''' The database name passed to every Fill, Exec and Scalar call in this class.
    ''' </summary>
    Private Const Db As String = "Pap05DB"
    ''' <summary>
    ''' The fragment starts with " FROM", so it can be appended directly after "SELECT *", "SELECT
    ''' 1", a column list, or "DELETE" to address one user's row.
    ''' </summary>
    Private Const WhereUser As String = " FROM M_FwkUser WHERE JimushoID = @J AND UserID = @U"
    ''' <summary>
    ''' UpdateUserPermission and DeleteUserPermission both loop over this array, so a permission
    ''' table listed here is covered by both renames and deletes.
    ''' </summary>
    Private Shared ReadOnly PermissionTables As String() = {"T_FwkSubSystemPermission", "T_FwkFuncPermission", "T_FwkKomonsakiPermission"}

    ''' <summary>ユーザ設定 (GetUserEntry の結果。該当がなければ UserID は "")</summary>
    Public Class UserEntry
        Public Property MotoUserID As String = ""
        ''' <summary>
        ''' Starts as "", and ToEntry leaves it that way when no row is found, so callers detect
        ''' "not found" without a Nothing check.
        ''' </summary>
        Public Property UserID As String = ""
        Public Property UserName As String
        Public Property UserNameRyakusyo As String
        Public Property Password As String
        Public Property AdminiPermission As Boolean
        Public Property KomonsakiUserKbn As Boolean
        Public Property WindowsAccount As String
        Public Property WindowsPassword As String
        Public Property KeiriSystemKbn As Integer
        Public Property InternalID As String
    End Class

    ''' <summary>事務所の全ユーザ (表0: M_FwkUser の行)</summary>
    Public Class UserSetteiResult
        Public Property UserSetteiDs As DataSet
    End Class

    ''' <summary>
    ''' Reads one column of one M_FwkUser row. The column name becomes part of the SQL text, while
    ''' the office and user go in as parameters. Every caller in this class passes a fixed column
    ''' literal.
    ''' </summary>
    Private Function UserValue(ByVal column As String, ByVal jimushoID As String, ByVal userID As String,
                               Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing) As Object
        Return Scalar(Db, "SELECT " & column & WhereUser, con, tran, "@J", jimushoID, "@U", userID)
    End Function

    ''' <summary>
    ''' Writes one column of one user row and returns the value from Exec. Only the Function
    ''' wrappers, such as SetPrintItemSettingKbn, pass that value on.
    ''' </summary>
    Private Function SetUserValue(ByVal column As String, ByVal value As Object, ByVal jimushoID As String, ByVal userID As String,
                                  ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        Return Exec(Db, "UPDATE M_FwkUser SET " & column & " = @V WHERE JimushoID = @J AND UserID = @U", con, tran, "@V", value, "@J", jimushoID, "@U", userID)
    End Function

    ''' <summary>
    ''' The DataRow indexer throws for a missing column, so the source query must include all five
    ''' columns. Every caller here uses SELECT *.
    ''' </summary>
    Private Shared Function ToInfo(ByVal row As DataRow) As UserInfoResultData
        Return New UserInfoResultData With {.UserID = NStr(row("UserID")), .UserName = NStr(row("UserName")), .AdminiPermission = NBool(row("AdminiPermission")),
                                            .FuncPermissionFlg = NBool(row("FuncPermissionFlg")), .KomonsakiPermissionFlg = NBool(row("KomonsakiPermissionFlg"))}
    End Function

    Private Shared Function ToInfoList(ByVal ds As DataSet) As UserInfoResultData()
        ' An empty table gives an empty array, not Nothing.
        Return (From row As DataRow In ds.Tables(0).Rows Select ToInfo(row)).ToArray()
    End Function

    Public Function GetUserInfo(ByVal jimushoID As String, ByVal userID As String, Optional ByVal con As SqlConnection = Nothing,
                                Optional ByVal tran As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0) As UserInfoResultData
        Dim ds As DataSet = Fill(Db, "UserInfo", "SELECT *" & WhereUser, con, tran, "@J", jimushoID, "@U", userID)
        ' A missing user returns Nothing. This differs from GetUserEntry, which returns an empty
        ' UserEntry.
        If ds.Tables(0).Rows.Count = 0 Then Return Nothing
        Return ToInfo(ds.Tables(0).Rows(0))
    End Function

    Public Function GetUserInfoList(ByVal jimushoID As String, Optional ByVal con As SqlConnection = Nothing,
                                    Optional ByVal tran As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0) As UserInfoResultData()
        ' Users of the office are returned sorted by UserID, with no other filter.
        Return ToInfoList(Fill(Db, "UserInfo", "SELECT * FROM M_FwkUser WHERE JimushoID = @J ORDER BY UserID", con, tran, "@J", jimushoID))
    End Function

    ''' <summary>顧問先 komonsakiID とサブシステム subSystemID (Fwk, Cmm, "" は問わない) を使えるユーザ</summary>
    Public Function GetUserInfoListByKomonsakiPermission(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String,
                                                         ByVal isKomonsakiUserOnly As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                                         Optional ByVal timeout As Integer = 0) As UserInfoResultData()
        ' A user is listed when three conditions hold. First, when @Only is 1, only rows with
        ' KomonsakiUserKbn = 1 pass. Second, the user has KomonsakiPermissionFlg 1 or a permission
        ' row for this komonsaki. Third, the subsystem is '', 'Fwk' or 'Cmm', or the user has a
        ' permission row for it. If(subSystemID, "") turns Nothing into "", so Nothing also skips
        ' the subsystem test. AdminiPermission plays no part in any condition.
        Return ToInfoList(Fill(Db, "UserInfo",
            "SELECT * FROM M_FwkUser u WHERE u.JimushoID = @J AND (@Only = 0 OR u.KomonsakiUserKbn = 1)" &
            " AND (u.KomonsakiPermissionFlg = 1 OR EXISTS (SELECT 1 FROM T_FwkKomonsakiPermission p WHERE p.JimushoID = u.JimushoID AND p.UserID = u.UserID AND p.KomonsakiID = @K))" &
            " AND (@S IN ('', 'Fwk', 'Cmm') OR EXISTS (SELECT 1 FROM T_FwkSubSystemPermission s WHERE s.JimushoID = u.JimushoID AND s.UserID = u.UserID AND s.SubSystemID = @S))" &
            " ORDER BY u.UserID", con, tran, "@J", jimushoID, "@Only", If(isKomonsakiUserOnly, 1, 0), "@K", komonsakiID, "@S", If(subSystemID, "")))
    End Function

    Public Function HasManagementPermission(ByVal jimushoID As String, ByVal userID As String) As Boolean
        ' This and the following readers call UserValue without con and tran, so they always run
        ' outside any transaction.
        Return NBool(UserValue("AdminiPermission", jimushoID, userID))
    End Function

    Public Function HasAllFuncPermission(ByVal jimushoID As String, ByVal userID As String) As Boolean
        Return NBool(UserValue("FuncPermissionFlg", jimushoID, userID))
    End Function

    Public Function HasAllKomonsakiPermission(ByVal jimushoID As String, ByVal userID As String) As Boolean
        Return NBool(UserValue("KomonsakiPermissionFlg", jimushoID, userID))
    End Function

    Public Function GetKomonsakiUserKbn(ByVal jimushoID As String, ByVal userID As String) As Boolean
        Return NBool(UserValue("KomonsakiUserKbn", jimushoID, userID))
    End Function

    Public Function GetKeiriSystemKbn(ByVal jimushoID As String, ByVal userID As String) As Integer
        Return NInt(UserValue("KeiriSystemKbn", jimushoID, userID))
    End Function

    ''' <summary>ユーザが管理者か、サブシステムの権限を1つでも持つか</summary>
    Public Function GetHasPermission(ByVal jimushoID As String, ByVal userID As String) As Boolean
        ' The user's own M_FwkUser row must exist. A leftover permission row for a UserID with no
        ' user row still gives False.
        Return Exists(Db, "SELECT 1" & WhereUser & " AND (AdminiPermission = 1 OR EXISTS (SELECT 1 FROM T_FwkSubSystemPermission s WHERE s.JimushoID = @J AND s.UserID = @U))",
                      Nothing, Nothing, "@J", jimushoID, "@U", userID)
    End Function

    ''' <summary>管理者でない事務所ユーザに、サブシステムの権限を1つも持たない者がいるか</summary>
    Public Function CheckPermissionNotEnough(ByVal jimushoID As String) As Boolean
        ' Only office users are checked, because KomonsakiUserKbn = 1 rows and administrators are
        ' excluded. The result is True as soon as one such user has no T_FwkSubSystemPermission
        ' row.
        Return Exists(Db, "SELECT 1 FROM M_FwkUser u WHERE u.JimushoID = @J AND u.KomonsakiUserKbn = 0 AND u.AdminiPermission = 0" &
                      " AND NOT EXISTS (SELECT 1 FROM T_FwkSubSystemPermission s WHERE s.JimushoID = u.JimushoID AND s.UserID = u.UserID)", Nothing, Nothing, "@J", jimushoID)
    End Function

    ''' <summary>顧問先ユーザに使われている顧問先か</summary>
    Public Function IsKomonsakiUseKomonsakiUser(ByVal jimushoID As String, ByVal komonsakiID As String) As Boolean
        ' The inner join counts only permission rows belonging to users with KomonsakiUserKbn = 1.
        ' Ordinary users with a row for this komonsaki, and users holding KomonsakiPermissionFlg,
        ' do not make this True.
        Return Exists(Db, "SELECT 1 FROM M_FwkUser u INNER JOIN T_FwkKomonsakiPermission p ON p.JimushoID = u.JimushoID AND p.UserID = u.UserID" &
                      " WHERE u.JimushoID = @J AND u.KomonsakiUserKbn = 1 AND p.KomonsakiID = @K", Nothing, Nothing, "@J", jimushoID, "@K", komonsakiID)
    End Function

    Public Function GetKomonsakiUserCount(ByVal jimushoID As String) As Integer
        Return NInt(Scalar(Db, "SELECT COUNT(*) FROM M_FwkUser WHERE JimushoID = @J AND KomonsakiUserKbn = 1", Nothing, Nothing, "@J", jimushoID))
    End Function

    Public Function GetSupplyOrderInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                       Optional ByVal timeout As Integer = 0) As DataSet
        ' Returns the three supply-order columns of one user. If the user does not exist, the
        ' table is empty.
        Return Fill(Db, "SupplyOrder", "SELECT SupplyOrderFlg, SupplyOrderID, SupplyOrderPassword" & WhereUser, con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Function SetSupplyOrderInfo(ByVal jimushoID As String, ByVal userID As String, ByVal supplyOrderFlg As Boolean, ByVal supplyOrderID As String,
                                       ByVal supplyOrderPassword As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                       Optional ByVal timeout As Integer = 0) As Integer
        ' All three supply-order columns are overwritten together. The value from Exec is
        ' returned.
        Return Exec(Db, "UPDATE M_FwkUser SET SupplyOrderFlg = @F, SupplyOrderID = @I, SupplyOrderPassword = @P WHERE JimushoID = @J AND UserID = @U", con, tran,
                    "@F", supplyOrderFlg, "@I", supplyOrderID, "@P", supplyOrderPassword, "@J", jimushoID, "@U", userID)
    End Function

    ''' <summary>
    ''' These getters and setters pass the caller's con and tran through UserValue and SetUserValue,
    ''' so they can run inside a transaction.
    ''' </summary>
    Public Function GetPrintItemSettingKbn(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As String
        Return NStr(UserValue("PrintItemSettingKbn", jimushoID, userID, con, tran))
    End Function

    Public Function SetPrintItemSettingKbn(ByVal jimushoID As String, ByVal userID As String, ByVal value As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        Return SetUserValue("PrintItemSettingKbn", value, jimushoID, userID, con, tran)
    End Function

    Public Function GetZaiUserSetteiMenuKbn(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As String
        Return NStr(UserValue("ZaiUserSetteiMenuKbn", jimushoID, userID, con, tran))
    End Function

    Public Function SetZaiUserSetteiMenuKbn(ByVal jimushoID As String, ByVal userID As String, ByVal value As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        Return SetUserValue("ZaiUserSetteiMenuKbn", value, jimushoID, userID, con, tran)
    End Function

    Public Function GetNkyUserSetteiMenuKbn(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As String
        Return NStr(UserValue("NkyUserSetteiMenuKbn", jimushoID, userID, con, tran))
    End Function

    Public Function SetNkyUserSetteiMenuKbn(ByVal jimushoID As String, ByVal userID As String, ByVal value As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        Return SetUserValue("NkyUserSetteiMenuKbn", value, jimushoID, userID, con, tran)
    End Function

    ''' <summary>年末調整の各データバージョンのユーザ別テーブル M_NenUserSubSystem&lt;ver&gt; のうち、あるものからユーザを消す</summary>
    Public Function DeleteUserSubSystem(ByVal jimushoID As String, ByVal userID As String, ByVal versions As VersionControlDataCollection,
                                        ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Deletes the user from every versioned table that exists and returns the sum of the Exec
        ' results.
        Return ForUserSubSystemTables(versions, con, tran, Function(table) Exec(Db, "DELETE FROM " & table & " WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID))
    End Function

    Public Function updateUserSubSystem(ByVal jimushoID As String, ByVal beforeUserID As String, ByVal afterUserID As String,
                                        ByVal versions As VersionControlDataCollection, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Moves beforeUserID to afterUserID in each existing versioned table. This is not done by
        ' UpdateUserPermission, so a rename must call both.
        Return ForUserSubSystemTables(versions, con, tran, Function(table) Exec(Db, "UPDATE " & table & " SET UserID = @A WHERE JimushoID = @J AND UserID = @B", con, tran,
                                                                                "@A", afterUserID, "@J", jimushoID, "@B", beforeUserID))
    End Function

    ''' <summary>
    ''' Builds one table name per version, runs work only on tables that ExistTable reports, and
    ''' adds up work's return values. A Nothing collection returns 0 without touching the database.
    ''' </summary>
    Private Function ForUserSubSystemTables(ByVal versions As VersionControlDataCollection, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                            ByVal work As Func(Of String, Integer)) As Integer
        Dim count As Integer = 0
        If versions Is Nothing Then Return count
        Dim dataList As New DataListDac
        For Each version As VersionControlData In versions
            ' The table name is the prefix plus DataVersion. For example, DataVersion 12 gives
            ' "M_NenUserSubSystem12".
            Dim table As String = "M_NenUserSubSystem" & version.DataVersion
            ' Versions whose table does not exist are skipped silently. The existence check uses
            ' the same con and tran as the change.
            If dataList.ExistTable(table, con, tran) Then count += work(table)
        Next
        Return count
    End Function

    Public Function GetFreeeLoginInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                      Optional ByVal timeout As Integer = 0) As FreeeLoginData
        ' No query is made; a new FreeeLoginData is returned as it is.
        Return New FreeeLoginData
    End Function

    ''' <summary>freee ログイン設定には保存する項目がない</summary>
    Public Sub SetFreeeLoginInfo(ByVal jimushoID As String, ByVal userID As String, ByVal data As FreeeLoginData, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 Optional ByVal timeout As Integer = 0)
    End Sub

    Public Function GetHirobaLoginInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                       Optional ByVal timeout As Integer = 0) As HirobaLoginData
        Dim result As New HirobaLoginData
        ' If the user is missing, the HirobaLoginData is returned with its initial values.
        Dim ds As DataSet = Fill(Db, "Hiroba", "SELECT HirobaMemberSetting, HirobaUserID, HirobaPassword" & WhereUser, con, tran, "@J", jimushoID, "@U", userID)
        If ds.Tables(0).Rows.Count > 0 Then
            With ds.Tables(0).Rows(0)
                ' The stored integer is cast to HirobaMember without a range check.
                ' SetHirobaLoginInfo writes the same integer back with CInt, so the value
                ' round-trips.
                result.HirobaMemberSetting = CType(NInt(.Item("HirobaMemberSetting")), FwkConst.HirobaMember)
                result.HirobaUserID = NStr(.Item("HirobaUserID"))
                result.HirobaPassword = NStr(.Item("HirobaPassword"))
            End With
        End If
        Return result
    End Function

    Public Sub SetHirobaLoginInfo(ByVal jimushoID As String, ByVal userID As String, ByVal data As HirobaLoginData, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                  Optional ByVal timeout As Integer = 0)
        ' The three Hiroba columns are always written together from data, which must not be
        ' Nothing.
        Exec(Db, "UPDATE M_FwkUser SET HirobaMemberSetting = @M, HirobaUserID = @I, HirobaPassword = @P WHERE JimushoID = @J AND UserID = @U", con, tran,
             "@M", CInt(data.HirobaMemberSetting), "@I", data.HirobaUserID, "@P", data.HirobaPassword, "@J", jimushoID, "@U", userID)
    End Sub

    Public Function GetKomonsakiBoxMember(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                          Optional ByVal timeout As Integer = 0) As Boolean
        ' Reads the KomonsakiBoxMember flag of one user through NBool.
        Return NBool(UserValue("KomonsakiBoxMember", jimushoID, userID, con, tran))
    End Function

    Public Sub SetKomonsakiBoxMember(ByVal jimushoID As String, ByVal userID As String, ByVal value As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                     Optional ByVal timeout As Integer = 0)
        ' The count from SetUserValue is discarded.
        SetUserValue("KomonsakiBoxMember", value, jimushoID, userID, con, tran)
    End Sub

    ''' <summary>ゆりかごのログイン設定 (未設定なら空のデータ)</summary>
    Public Function GetYurikagoLoginInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                         Optional ByVal timeout As Integer = 0) As YurikagoLoginData
        ' A user whose YurikagoMemberSetting is NULL is treated like a missing user. Both cases
        ' return an empty YurikagoLoginData, even if an ID or password is stored.
        Dim ds As DataSet = Fill(Db, "Yurikago", "SELECT YurikagoMemberSetting, YurikagoUserID, YurikagoPassword" & WhereUser & " AND YurikagoMemberSetting IS NOT NULL",
                                 con, tran, "@J", jimushoID, "@U", userID)
        If ds.Tables(0).Rows.Count = 0 Then Return New YurikagoLoginData
        Dim row As DataRow = ds.Tables(0).Rows(0)
        Return New YurikagoLoginData With {.YurikagoMemberSetting = CType(NInt(row("YurikagoMemberSetting")), FwkConst.YurikagoMember),
                                           .YurikagoUserID = NStr(row("YurikagoUserID")), .YurikagoPassword = NStr(row("YurikagoPassword"))}
    End Function

    Public Sub SetYurikagoLoginInfo(ByVal jimushoID As String, ByVal userID As String, ByVal data As YurikagoLoginData, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                    Optional ByVal timeout As Integer = 0)
        ' The same three columns read by GetYurikagoLoginInfo are written here, with the enum
        ' stored as its integer value.
        Exec(Db, "UPDATE M_FwkUser SET YurikagoMemberSetting = @M, YurikagoUserID = @I, YurikagoPassword = @P WHERE JimushoID = @J AND UserID = @U", con, tran,
             "@M", CInt(data.YurikagoMemberSetting), "@I", data.YurikagoUserID, "@P", data.YurikagoPassword, "@J", jimushoID, "@U", userID)
    End Sub

    ''' <summary>
    ''' The ten finger-vein columns follow a suffix pattern: the first has no number and the rest
    ''' end in 2 to 10. SetJomonInfo generates these names from that same pattern.
    ''' </summary>
    Private Const JomonColumns As String = "JimushoID, UserID, Password, Informationfingerveins, Informationfingerveins2, Informationfingerveins3, Informationfingerveins4," &
        " Informationfingerveins5, Informationfingerveins6, Informationfingerveins7, Informationfingerveins8, Informationfingerveins9, Informationfingerveins10"

    ''' <summary>全事務所のユーザの指紋情報</summary>
    Public Function GetJomonList(ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        ' There is no JimushoID filter, so this returns the user row of every office.
        Return Fill(Db, "Jomon", "SELECT " & JomonColumns & " FROM M_FwkUser", con, tran)
    End Function

    Public Function GetJomonInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 Optional ByVal timeout As Integer = 0) As DataSet
        ' Returns the same columns as GetJomonList, for one user only.
        Return Fill(Db, "Jomon", "SELECT " & JomonColumns & WhereUser, con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Function SelectJomonInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                    Optional ByVal timeout As Integer = 0) As DataSet
        ' Adds the ten Comments columns to the same one-user query, following the same suffix
        ' pattern.
        Return Fill(Db, "Jomon", "SELECT " & JomonColumns & ", Comments, Comments2, Comments3, Comments4, Comments5, Comments6, Comments7, Comments8, Comments9, Comments10" & WhereUser,
                    con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Sub SetJomonInfo(ByVal jimushoID As String, ByVal userID As String,
                            ByVal f1 As String, ByVal f2 As String, ByVal f3 As String, ByVal f4 As String, ByVal f5 As String,
                            ByVal f6 As String, ByVal f7 As String, ByVal f8 As String, ByVal f9 As String, ByVal f10 As String,
                            ByVal c1 As String, ByVal c2 As String, ByVal c3 As String, ByVal c4 As String, ByVal c5 As String,
                            ByVal c6 As String, ByVal c7 As String, ByVal c8 As String, ByVal c9 As String, ByVal c10 As String,
                            ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' Index order matters: 0 to 9 are f1 to f10 and 10 to 19 are c1 to c10. The loop below
        ' maps each index to its column.
        Dim values As String() = {f1, f2, f3, f4, f5, f6, f7, f8, f9, f10, c1, c2, c3, c4, c5, c6, c7, c8, c9, c10}
        Dim sets As New List(Of String)
        Dim args As New List(Of Object) From {"@J", jimushoID, "@U", userID}
        For i As Integer = 0 To 19
            ' The first ten indexes use the finger-vein prefix and the rest use Comments. Index 0
            ' and index 10 take no suffix; any other index i takes i Mod 10 + 1. For example, i=3
            ' gives Informationfingerveins4, i=10 gives Comments, and i=19 gives Comments10.
            Dim column As String = If(i < 10, "Informationfingerveins", "Comments") & If(i Mod 10 = 0, "", CStr(i Mod 10 + 1))
            sets.Add(column & " = @P" & i)
            ' Parameters are named @P0 to @P19 and appended after the @J and @U pairs. The array
            ' stays in name-then-value pairs.
            args.Add("@P" & i)
            args.Add(values(i))
        Next
        ' All twenty columns are written in one UPDATE, so any column whose argument is Nothing is
        ' overwritten too.
        Exec(Db, "UPDATE M_FwkUser SET " & String.Join(", ", sets) & " WHERE JimushoID = @J AND UserID = @U", con, tran, args.ToArray())
    End Sub

    Public Function GetMobileState(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                   Optional ByVal timeout As Integer = 0) As Boolean
        ' Reads the MobileState flag of one user through NBool.
        Return NBool(UserValue("MobileState", jimushoID, userID, con, tran))
    End Function

    Public Sub SetMobileState(ByVal jimushoID As String, ByVal userID As String, ByVal state As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                              Optional ByVal timeout As Integer = 0)
        ' Writes the MobileState flag inside the caller's transaction.
        SetUserValue("MobileState", state, jimushoID, userID, con, tran)
    End Sub

    Public Function GetUserEntry(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As UserEntry
        ' Looks up the user by UserID and converts the first row with ToEntry.
        Return ToEntry(Fill(Db, "User", "SELECT *" & WhereUser, con, tran, "@J", jimushoID, "@U", userID))
    End Function

    Public Function GetUserByInternalID(ByVal jimushoID As String, ByVal internalID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As UserEntry
        ' If several users share the InternalID, only the first row returned is used. The query
        ' has no ORDER BY, so which one comes first is not fixed.
        Return ToEntry(Fill(Db, "User", "SELECT * FROM M_FwkUser WHERE JimushoID = @J AND InternalID = @I", con, tran, "@J", jimushoID, "@I", internalID))
    End Function

    Private Shared Function ToEntry(ByVal ds As DataSet) As UserEntry
        ' When no row is found, UserID and MotoUserID are "" and the other string properties stay
        ' Nothing.
        Dim entry As New UserEntry
        If ds.Tables(0).Rows.Count = 0 Then Return entry
        With ds.Tables(0).Rows(0)
            entry.UserID = NStr(.Item("UserID"))
            ' Keeps the loaded ID as the key that SetUserSettei will use to find this row again
            ' after UserID is edited.
            entry.MotoUserID = entry.UserID
            entry.UserName = NStr(.Item("UserName"))
            entry.UserNameRyakusyo = NStr(.Item("UserNameRyakusyo"))
            entry.Password = NStr(.Item("Password"))
            entry.AdminiPermission = NBool(.Item("AdminiPermission"))
            entry.KomonsakiUserKbn = NBool(.Item("KomonsakiUserKbn"))
            entry.WindowsAccount = NStr(.Item("WindowsAccount"))
            entry.WindowsPassword = NStr(.Item("WindowsPassword"))
            entry.KeiriSystemKbn = NInt(.Item("KeiriSystemKbn"))
            entry.InternalID = NStr(.Item("InternalID"))
        End With
        Return entry
    End Function

    Private Shared Function EntryArgs(ByVal uc As UserContextData, ByVal entry As UserEntry) As Object()
        ' One array serves both the insert and the update. The INSERT text does not reference @M,
        ' so only SetUserSettei uses MotoUserID.
        Return {"@J", uc.JimushoID, "@U", entry.UserID, "@M", entry.MotoUserID, "@N", entry.UserName, "@R", entry.UserNameRyakusyo, "@P", entry.Password,
                "@A", entry.AdminiPermission, "@K", entry.KomonsakiUserKbn, "@WA", entry.WindowsAccount, "@WP", entry.WindowsPassword,
                "@S", entry.KeiriSystemKbn, "@I", entry.InternalID}
    End Function

    Public Sub InsertUserSettei(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal uc As UserContextData, ByVal entry As UserEntry)
        ' MotoUserID is not stored. Only UserID identifies the new row.
        Exec(Db, "INSERT INTO M_FwkUser (JimushoID, UserID, UserName, UserNameRyakusyo, Password, AdminiPermission, KomonsakiUserKbn, WindowsAccount, WindowsPassword, KeiriSystemKbn, InternalID)" &
             " VALUES (@J, @U, @N, @R, @P, @A, @K, @WA, @WP, @S, @I)", con, tran, EntryArgs(uc, entry))
    End Sub

    ''' <summary>MotoUserID の行を entry の内容 (UserID の変更を含む) に書き換える</summary>
    Public Sub SetUserSettei(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal uc As UserContextData, ByVal entry As UserEntry)
        ' The row is found by @M. An entry created with new UserEntry has MotoUserID "", so it
        ' matches no row and nothing is updated. Changing UserID here does not touch permission
        ' rows or the versioned tables.
        Exec(Db, "UPDATE M_FwkUser SET UserID = @U, UserName = @N, UserNameRyakusyo = @R, Password = @P, AdminiPermission = @A, KomonsakiUserKbn = @K," &
             " WindowsAccount = @WA, WindowsPassword = @WP, KeiriSystemKbn = @S, InternalID = @I WHERE JimushoID = @J AND UserID = @M", con, tran, EntryArgs(uc, entry))
    End Sub

    ''' <summary>権限の行のユーザIDを変える</summary>
    Public Sub UpdateUserPermission(ByVal uc As UserContextData, ByVal newUserID As String, ByVal oldUserID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Runs one UPDATE per permission table on the caller's con and tran. Inside the same
        ' transaction as SetUserSettei, the rename can commit or roll back as a unit.
        For Each table As String In PermissionTables
            Exec(Db, "UPDATE " & table & " SET UserID = @N WHERE JimushoID = @J AND UserID = @O", con, tran, "@N", newUserID, "@J", uc.JimushoID, "@O", oldUserID)
        Next
    End Sub

    Public Function GetUserSettei(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As UserSetteiResult
        ' Returns every user row of the office, sorted by UserID.
        Return New UserSetteiResult With {.UserSetteiDs = Fill(Db, "M_FwkUser", "SELECT * FROM M_FwkUser WHERE JimushoID = @J ORDER BY UserID", con, tran, "@J", uc.JimushoID)}
    End Function

    Public Sub DeleteUserSettei(ByVal uc As UserContextData, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Expands to a DELETE on M_FwkUser for one user. The user's permission rows remain until
        ' DeleteUserPermission runs.
        Exec(Db, "DELETE" & WhereUser, con, tran, "@J", uc.JimushoID, "@U", userID)
    End Sub

    Public Sub DeleteUserPermission(ByVal uc As UserContextData, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        For Each table As String In PermissionTables
            ' Removes the user's rows from all three permission tables, one DELETE per table.
            Exec(Db, "DELETE FROM " & table & " WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", uc.JimushoID, "@U", userID)
        Next
    End Sub

    ''' <summary>全顧問先の操作権限を設定する</summary>
    Public Sub KomonsakiPsermissionUpdate(ByVal flag As Boolean, ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                          Optional ByVal timeout As Integer = 0)
        ' GetUserInfoListByKomonsakiPermission treats a true KomonsakiPermissionFlg as access to
        ' every komonsaki.
        SetUserValue("KomonsakiPermissionFlg", flag, jimushoID, userID, con, tran)
    End Sub

    ''' <summary>全機能の操作権限を設定する</summary>
    Public Sub FuncPsermissionUpdate(ByVal flag As Boolean, ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                     Optional ByVal timeout As Integer = 0)
        ' HasAllFuncPermission and ToInfo read back the FuncPermissionFlg written here.
        SetUserValue("FuncPermissionFlg", flag, jimushoID, userID, con, tran)
    End Sub

End Class
