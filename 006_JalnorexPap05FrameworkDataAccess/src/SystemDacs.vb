''' <summary>事務所のシステム情報 (M_FwkSystemInfo)</summary>
Public Class SystemInfoDac

    ''' <summary>
    ''' Returns every column of the M_FwkSystemInfo rows for one JimushoID, filled into a table
    ''' named "SystemInfo". con and tran are optional, so a caller can read outside any transaction
    ''' or pass its own pair to read inside one. As in every method in this document, the query
    ''' parameters follow con and tran as alternating name and value arguments.
    ''' </summary>
    Public Function GetSystemInfo(ByVal jimushoID As String, Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing,
                                  Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill("Pap05DB", "SystemInfo", "SELECT * FROM M_FwkSystemInfo WHERE JimushoID = @J", con, tran, "@J", jimushoID)
    End Function

    ''' <summary>
    ''' Always reads outside any caller transaction, because GetSystemInfo is called without con and
    ''' tran. If the JimushoID has no row, the KomonsakiLicenseData comes back exactly as its
    ''' constructor left it.
    ''' </summary>
    Public Function GetKomonsakiLicense(ByVal jimushoID As String) As KomonsakiLicenseData
        Dim result As New KomonsakiLicenseData
        ' The query fills a single table, so Tables(0) is the M_FwkSystemInfo result. Only its
        ' first row is read below.
        Dim table As DataTable = GetSystemInfo(jimushoID).Tables(0)
        If table.Rows.Count > 0 Then
            ' The license count goes through NInt. The end date is handled separately on the next
            ' line.
            result.KomonsakiLicense = NInt(table.Rows(0)("KomonsakiLicense"))
            ' CDate cannot convert DBNull, so a null KomonsakiToKigen is skipped and the property
            ' keeps its initial value.
            If Not IsDBNull(table.Rows(0)("KomonsakiToKigen")) Then result.KomonsakiToKigen = CDate(table.Rows(0)("KomonsakiToKigen"))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Overwrites NkyuyoSystemKbn and all three license columns in one UPDATE keyed only by
    ''' JimushoID. Nothing is inserted, so an office without an M_FwkSystemInfo row is left
    ''' unchanged. con and tran are required, which lets the write join the caller's transaction.
    ''' </summary>
    Public Sub SetKomonsakiLicense(ByVal jimushoID As String, ByVal nkyuyoSystemKbn As String, ByVal komonsakiLicense As Integer, ByVal fromKigen As Date, ByVal toKigen As Date,
                                   ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        Exec("Pap05DB", "UPDATE M_FwkSystemInfo SET NkyuyoSystemKbn = @N, KomonsakiLicense = @L, KomonsakiFromKigen = @F, KomonsakiToKigen = @T WHERE JimushoID = @J", con, tran,
             "@N", nkyuyoSystemKbn, "@L", komonsakiLicense, "@F", fromKigen, "@T", toKigen, "@J", jimushoID)
    End Sub

    ''' <summary>
    ''' Runs standalone with no connection or transaction passed. The write cannot take part in a
    ''' caller's transaction.
    ''' </summary>
    Public Sub SetNetNaviShowFlg(ByVal jimushoID As String, ByVal netNaviShowFlg As Boolean)
        Exec("Pap05DB", "UPDATE M_FwkSystemInfo SET NetNaviShowFlg = @F WHERE JimushoID = @J", Nothing, Nothing, "@F", netNaviShowFlg, "@J", jimushoID)
    End Sub

    ''' <summary>
    ''' Only uc.JimushoID is read from the context. The single UpdateNoticeKbn value from Scalar is
    ''' turned into a Boolean by NBool.
    ''' </summary>
    Public Function HasUpdateNoticeKbn(ByVal uc As UserContextData) As Boolean
        Return NBool(Scalar("Pap05DB", "SELECT UpdateNoticeKbn FROM M_FwkSystemInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", uc.JimushoID))
    End Function

    ''' <summary>
    ''' The enum is stored as the decimal string of its underlying value. For example, a member
    ''' whose value is 2 is sent as "2".
    ''' </summary>
    Public Sub SetJimushoRenkeiKbn(ByVal jimushoID As String, ByVal kbn As FwkConst.JimushoRenkeiKbn, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                   Optional ByVal timeout As Integer = 0)
        Exec("Pap05DB", "UPDATE M_FwkSystemInfo SET KomonsakiRenkeiKbn = @K WHERE JimushoID = @J", con, tran, "@K", CInt(kbn).ToString(), "@J", jimushoID)
    End Sub

    ''' <summary>
    ''' Copies the user-level YurikagoUserID and YurikagoPassword from data into the office-level
    ''' KomonsakiRenkeiID and KomonsakiRenkeiPassword columns. data is dereferenced directly, so it
    ''' must not be Nothing.
    ''' </summary>
    Public Sub SetJimushoRenkeiInfo(ByVal jimushoID As String, ByVal data As YurikagoLoginData, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                    Optional ByVal timeout As Integer = 0)
        Exec("Pap05DB", "UPDATE M_FwkSystemInfo SET KomonsakiRenkeiID = @I, KomonsakiRenkeiPassword = @P WHERE JimushoID = @J", con, tran,
             "@I", data.YurikagoUserID, "@P", data.YurikagoPassword, "@J", jimushoID)
    End Sub

End Class

''' <summary>
''' サブシステムのインストールとライセンス (M_FwkSystemControl) と財務のオプション (M_ZaiSystemInfo)。
''' 行があればインストール済み。ライセンスは LicenseCount と FromKigen～ToKigen で判断する。
''' </summary>
Public Class SystemControlDac

    ''' <summary>
    ''' Lists every M_FwkSystemControl row of the office, ordered by SubSystemID. Under the class
    ''' rule, this is the set of installed subsystems with their license columns.
    ''' </summary>
    Public Function GetSystemControlAll(ByVal jimushoID As String, Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing,
                                        Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill("Pap05DB", "SystemControl", "SELECT * FROM M_FwkSystemControl WHERE JimushoID = @J ORDER BY SubSystemID", con, tran, "@J", jimushoID)
    End Function

    ''' <summary>
    ''' Single-row lookup shared by GetSystemInfo, IsInstall, IsTrial and HasLicence. Each of them
    ''' treats a Nothing result as "not installed".
    ''' </summary>
    Private Function GetRow(ByVal jimushoID As String, ByVal subSystemID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataRow
        Dim table As DataTable = Fill("Pap05DB", "SystemControl", "SELECT * FROM M_FwkSystemControl WHERE JimushoID = @J AND SubSystemID = @S", con, tran,
                                      "@J", jimushoID, "@S", subSystemID).Tables(0)
        ' If several rows match, only the first is returned. An empty result becomes Nothing
        ' rather than an exception.
        Return If(table.Rows.Count = 0, Nothing, table.Rows(0))
    End Function

    ''' <summary>インストールされていなければ Nothing</summary>
    Public Function GetSystemInfo(ByVal jimushoID As String, ByVal subSystemID As String) As SystemInfoResultData
        ' Always reads outside a transaction.
        Dim row As DataRow = GetRow(jimushoID, subSystemID, Nothing, Nothing)
        If row Is Nothing Then Return Nothing
        ' Only TrialFlg and the two dates are copied. LicenseCount is not part of this result.
        Dim result As New SystemInfoResultData With {.TrialFlg = NBool(row("TrialFlg"))}
        ' Null dates are skipped, so they keep the default value of SystemInfoResultData rather
        ' than making CDate fail.
        If Not IsDBNull(row("FromKigen")) Then result.FromKigen = CDate(row("FromKigen"))
        If Not IsDBNull(row("ToKigen")) Then result.ToKigen = CDate(row("ToKigen"))
        Return result
    End Function

    ''' <summary>
    ''' When a caller passes its transaction, the check sees rows that the same transaction has
    ''' already written, such as a row just inserted by UpdateSystemControl.
    ''' </summary>
    Public Function IsInstall(ByVal jimushoID As String, ByVal subSystemID As String, Optional ByVal con As SqlConnection = Nothing,
                              Optional ByVal tran As SqlTransaction = Nothing) As Boolean
        Return GetRow(jimushoID, subSystemID, con, tran) IsNot Nothing
    End Function

    ''' <summary>
    ''' Runs one IsInstall query per ID, outside any transaction. Enumerable.All stops at the first
    ''' missing subsystem. It returns True for an empty list and throws if the list itself is
    ''' Nothing.
    ''' </summary>
    Public Function IsInstallMulti(ByVal jimushoID As String, ByVal subSystemIDs As List(Of String)) As Boolean
        Return subSystemIDs.All(Function(s) IsInstall(jimushoID, s))
    End Function

    ''' <summary>
    ''' An uninstalled subsystem gives False. AndAlso keeps the TrialFlg read from happening when
    ''' row is Nothing.
    ''' </summary>
    Public Function IsTrial(ByVal jimushoID As String, ByVal subSystemID As String) As Boolean
        Dim row As DataRow = GetRow(jimushoID, subSystemID, Nothing, Nothing)
        Return row IsNot Nothing AndAlso NBool(row("TrialFlg"))
    End Function

    ''' <summary>ライセンス数が1以上で、今日が契約期間内か。入力ミス防止プランが無効 (NoValid) なら給与計算のライセンスは数えない。</summary>
    Public Function HasLicence(ByVal jimushoID As String, ByVal subSystemID As String, ByVal nkyuyoSetKbn As FwkConst.NkyuyoSetKbn) As Boolean
        ' This check runs before any database access. "NoValid" plus this subsystem returns False
        ' without a query. The comparison ignores case, so "nky" and "NKY" also match.
        If nkyuyoSetKbn = FwkConst.NkyuyoSetKbn.NoValid AndAlso String.Equals(subSystemID, "Nky", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim row As DataRow = GetRow(jimushoID, subSystemID, Nothing, Nothing)
        ' Any one of these returns False: no row, a LicenseCount of 0 or negative, or a missing
        ' FromKigen or ToKigen. An installed subsystem can therefore still be unlicensed.
        If row Is Nothing OrElse NInt(row("LicenseCount")) < 1 OrElse IsDBNull(row("FromKigen")) OrElse IsDBNull(row("ToKigen")) Then Return False
        ' Both ends are inclusive, and .Date drops the stored time of day. For example, a ToKigen
        ' of today at 15:00 becomes today at midnight, and Today <= that holds, so the license is
        ' valid for the whole last day.
        Return CDate(row("FromKigen")).Date <= Today AndAlso Today <= CDate(row("ToKigen")).Date
    End Function

    ''' <summary>
    ''' SystemKbn is cast to ZaiSystemKbn with CType, which does no range check. A stored number
    ''' with no matching member still comes back as that number.
    ''' </summary>
    Public Function isZaimu(ByVal jimushoID As String) As FwkConst.ZaiSystemKbn
        Return CType(NInt(Scalar("Pap05DB", "SELECT SystemKbn FROM M_ZaiSystemInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)), FwkConst.ZaiSystemKbn)
    End Function

    ''' <summary>
    ''' Returns the whole M_ZaiSystemInfo row of the office. That row includes all five OptionN and
    ''' OptionNToKigen pairs written by UpdateZaiSystemInfo.
    ''' </summary>
    Public Function GetZaiSystemInfo(ByVal jimushoID As String, ByVal optionName As String) As DataSet
        Return Fill("Pap05DB", "ZaiSystemInfo", "SELECT * FROM M_ZaiSystemInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)
    End Function

    ''' <summary>サブシステムのライセンスを書く。subSystemID が "" なら全サブシステムの行を件数と期間で上書きする。</summary>
    Public Sub UpdateSystemControl(ByVal jimushoID As String, ByVal subSystemID As String, ByVal subSystemName As String, ByVal licenseCount As Integer,
                                   ByVal fromKigen As Date, ByVal toKigen As Date, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                   Optional ByVal timeout As Integer = 0)
        ' The argument array is built once and handed unchanged to whichever statements run. The
        ' update and the follow-up insert therefore get identical values.
        Dim args As Object() = {"@J", jimushoID, "@S", subSystemID, "@N", subSystemName, "@C", licenseCount, "@F", fromKigen, "@T", toKigen}
        ' VB string equality treats Nothing as equal to "", so a Nothing subSystemID also takes
        ' this branch. Here only count and dates change on rows that already exist. SubSystemName
        ' is not touched and no row is inserted.
        If subSystemID = "" Then
            Exec("Pap05DB", "UPDATE M_FwkSystemControl SET LicenseCount = @C, FromKigen = @F, ToKigen = @T WHERE JimushoID = @J", con, tran, args)
        ElseIf Exec("Pap05DB", "UPDATE M_FwkSystemControl SET SubSystemName = @N, LicenseCount = @C, FromKigen = @F, ToKigen = @T WHERE JimushoID = @J AND SubSystemID = @S", con, tran, args) = 0 Then
            ' A row created here always has TrialFlg 0, so IsTrial returns False for it until
            ' TrialFlg is changed elsewhere.
            Exec("Pap05DB", "INSERT INTO M_FwkSystemControl (JimushoID, SubSystemID, SubSystemName, TrialFlg, LicenseCount, FromKigen, ToKigen) VALUES (@J, @S, @N, 0, @C, @F, @T)", con, tran, args)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the office's M_ZaiSystemInfo row by deleting it and then inserting a new one. Every
    ''' column is rewritten each time. Both statements use the caller's con and tran, so inside one
    ''' transaction a failed insert can be rolled back together with the delete.
    ''' </summary>
    Public Sub UpdateZaiSystemInfo(ByVal jimushoID As String, ByVal systemKbn As String, ByVal systemName As String,
                                   ByVal option1 As Boolean, ByVal option1ToKigen As Date, ByVal option2 As Boolean, ByVal option2ToKigen As Date,
                                   ByVal option3 As Boolean, ByVal option3ToKigen As Date, ByVal option4 As Boolean, ByVal option4ToKigen As Date,
                                   ByVal option5 As Boolean, ByVal option5ToKigen As Date, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                   Optional ByVal timeout As Integer = 0)
        ' Deleting first means the insert never meets an existing row for this JimushoID. It also
        ' removes every row the office had, if there were several.
        Exec("Pap05DB", "DELETE FROM M_ZaiSystemInfo WHERE JimushoID = @J", con, tran, "@J", jimushoID)
        ' All five option flags and end dates are always supplied. To change one option, a caller
        ' must pass the current values of the other four.
        Exec("Pap05DB", "INSERT INTO M_ZaiSystemInfo (JimushoID, SystemKbn, SystemName, Option1, Option1ToKigen, Option2, Option2ToKigen, Option3, Option3ToKigen," &
             " Option4, Option4ToKigen, Option5, Option5ToKigen) VALUES (@J, @K, @N, @O1, @T1, @O2, @T2, @O3, @T3, @O4, @T4, @O5, @T5)", con, tran,
             "@J", jimushoID, "@K", systemKbn, "@N", systemName, "@O1", option1, "@T1", option1ToKigen, "@O2", option2, "@T2", option2ToKigen,
             "@O3", option3, "@T3", option3ToKigen, "@O4", option4, "@T4", option4ToKigen, "@O5", option5, "@T5", option5ToKigen)
    End Sub

End Class

''' <summary>ユーザのサブシステム利用権限 (T_FwkSubSystemPermission)</summary>
Public Class SubSystemPermissionDac

    ''' <summary>
    ''' True only when the exact JimushoID, UserID and SubSystemID row exists. Unlike
    ''' UserInfoDac.GetHasPermission, AdminiPermission is not consulted.
    ''' </summary>
    Public Function HasPermission(ByVal jimushoID As String, ByVal userID As String, ByVal subSystemID As String) As Boolean
        Return Exists("Pap05DB", "SELECT 1 FROM T_FwkSubSystemPermission WHERE JimushoID = @J AND UserID = @U AND SubSystemID = @S", Nothing, Nothing,
                      "@J", jimushoID, "@U", userID, "@S", subSystemID)
    End Function

    ''' <summary>サブシステムごとの権限を持つユーザ数</summary>
    Public Function GetUseSubsystemCount(ByVal uc As UserContextData) As DataSet
        ' GROUP BY yields one row per subsystem that has at least one permission row. A subsystem
        ' nobody holds is absent from the result rather than listed with a count of 0.
        Return Fill("Pap05DB", "UseSubSystem", "SELECT SubSystemID, COUNT(*) AS SubSystemUseCount FROM T_FwkSubSystemPermission WHERE JimushoID = @J GROUP BY SubSystemID",
                    Nothing, Nothing, "@J", uc.JimushoID)
    End Function

    ''' <summary>
    ''' The existence check makes repeated calls harmless. Because the check runs on the same con
    ''' and tran as the insert, it also sees rows added earlier in that transaction.
    ''' </summary>
    Public Sub InsertSubSystemPermission(ByVal jimushoID As String, ByVal userID As String, ByVal subSystemID As String, ByVal updateUserID As String,
                                         ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        If Not Exists("Pap05DB", "SELECT 1 FROM T_FwkSubSystemPermission WHERE JimushoID = @J AND UserID = @U AND SubSystemID = @S", con, tran,
                      "@J", jimushoID, "@U", userID, "@S", subSystemID) Then
            Exec("Pap05DB", "INSERT INTO T_FwkSubSystemPermission (JimushoID, UserID, SubSystemID, UpdateUserID) VALUES (@J, @U, @S, @X)", con, tran,
                 "@J", jimushoID, "@U", userID, "@S", subSystemID, "@X", updateUserID)
        End If
    End Sub

    ''' <summary>
    ''' Removes the subsystem permission from every user of the office at once.
    ''' </summary>
    Public Sub DeletePermissionSubSystemID(ByVal jimushoID As String, ByVal subSystemID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                           Optional ByVal timeout As Integer = 0)
        Exec("Pap05DB", "DELETE FROM T_FwkSubSystemPermission WHERE JimushoID = @J AND SubSystemID = @S", con, tran, "@J", jimushoID, "@S", subSystemID)
    End Sub

End Class

''' <summary>機能の一覧 (M_FwkFuncList。全事務所共通)</summary>
Public Class FuncListDac

    ''' <summary>
    ''' Not filtered by office, because M_FwkFuncList is shared by all offices. Only these five
    ''' columns are loaded.
    ''' </summary>
    Public Function GetFuncList() As DataSet
        Return Fill("Pap05DB", "FuncList", "SELECT FuncID, FuncName, PermissionFlg, UseMobile, ManagerFlg FROM M_FwkFuncList", Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Returns the UseMobile value of one function, converted through NBool.
    ''' </summary>
    Public Function UseMobile(ByVal funcID As String) As Boolean
        Return NBool(Scalar("Pap05DB", "SELECT UseMobile FROM M_FwkFuncList WHERE FuncID = @F", Nothing, Nothing, "@F", funcID))
    End Function

    ''' <summary>権限の対象となる機能 (PermissionFlg) の情報。なければ Nothing。</summary>
    Public Function GetFuncInfo(ByVal funcID As String) As FuncInfoResultData
        ' The PermissionFlg = 1 filter means a function outside permission control and an unknown
        ' FuncID both give no row here.
        Dim value As Object = Scalar("Pap05DB", "SELECT ManagerFlg FROM M_FwkFuncList WHERE FuncID = @F AND PermissionFlg = 1", Nothing, Nothing, "@F", funcID)
        If value Is Nothing Then Return Nothing
        Return New FuncInfoResultData With {.ManagerFlg = NBool(value)}
    End Function

End Class

''' <summary>ユーザの機能権限 (T_FwkFuncPermission)</summary>
Public Class FuncPermissionDac

    ''' <summary>
    ''' Checks only the per-function row. The user's FuncPermissionFlg, which UserInfoDac reads as
    ''' "all functions", is not consulted.
    ''' </summary>
    Public Function HasPermission(ByVal jimushoID As String, ByVal userID As String, ByVal funcID As String) As Boolean
        Return Exists("Pap05DB", "SELECT 1 FROM T_FwkFuncPermission WHERE JimushoID = @J AND UserID = @U AND FuncID = @F", Nothing, Nothing,
                      "@J", jimushoID, "@U", userID, "@F", funcID)
    End Function

    ''' <summary>
    ''' Returns every FuncID and UserID pair of the office in one query, with no ordering.
    ''' </summary>
    Public Function PermissionList(ByVal jimushoID As String) As DataSet
        Return Fill("Pap05DB", "FuncPermissionList", "SELECT FuncID, UserID FROM T_FwkFuncPermission WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)
    End Function

End Class

''' <summary>ユーザの顧問先権限 (T_FwkKomonsakiPermission)</summary>
Public Class KomonsakiPermissionDac

    ''' <summary>
    ''' con and tran are optional, so the check can run inside a caller's transaction and see
    ''' permission rows it has just inserted.
    ''' </summary>
    Public Function HasPermission(ByVal jimushoID As String, ByVal userID As String, ByVal komonsakiID As String,
                                  Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing) As Boolean
        Return Exists("Pap05DB", "SELECT 1 FROM T_FwkKomonsakiPermission WHERE JimushoID = @J AND UserID = @U AND KomonsakiID = @K", con, tran,
                      "@J", jimushoID, "@U", userID, "@K", komonsakiID)
    End Function

    ''' <summary>
    ''' Returns every KomonsakiID and UserID pair of the office. con and tran are required here.
    ''' </summary>
    Public Function PermissionList(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        Return Fill("Pap05DB", "KomonsakiPermissionList", "SELECT KomonsakiID, UserID FROM T_FwkKomonsakiPermission WHERE JimushoID = @J", con, tran, "@J", jimushoID)
    End Function

    ''' <summary>顧問先の権限を消す (userID が Nothing なら全ユーザ分)</summary>
    Public Function SetKomonsakiPermissionListDelete(ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal userID As String,
                                                     ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' The check uses Is Nothing, so an empty userID still adds the clause and matches UserID =
        ' '' only. The @U pair is always passed but is referenced only when the clause is
        ' appended. The value of Exec is returned to the caller.
        Return Exec("Pap05DB", "DELETE FROM T_FwkKomonsakiPermission WHERE JimushoID = @J AND KomonsakiID = @K" & If(userID Is Nothing, "", " AND UserID = @U"), con, tran,
                    "@J", uc.JimushoID, "@K", komonsakiID, "@U", userID)
    End Function

    Public Function SetUserPermissionInsert(ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal userID As String,
                                            ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' There is no existence check, unlike InsertSubSystemPermission. Calling this twice for
        ' the same triple issues a second INSERT, and what happens then depends on the table's
        ' constraints.
        Return Exec("Pap05DB", "INSERT INTO T_FwkKomonsakiPermission (JimushoID, UserID, KomonsakiID) VALUES (@J, @U, @K)", con, tran,
                    "@J", uc.JimushoID, "@U", userID, "@K", komonsakiID)
    End Function

End Class

''' <summary>オプションライセンス (M_CmmOptionLicenceInfo)。LicenceType "1" はクラウドから同期した行。</summary>
Public Class OptionLicenceDac

    ''' <summary>
    ''' Looks up one option license by office, subsystem and option ID. Several rows may come back
    ''' if the table allows duplicates.
    ''' </summary>
    Public Function GetOptionLicence(ByVal jimushoID As String, ByVal subSystemID As String, ByVal optionLicenceID As String) As DataSet
        Return Fill("Pap05DB", "OptionLicence", "SELECT * FROM M_CmmOptionLicenceInfo WHERE JimushoID = @J AND SubSystemID = @S AND OptionLicenceID = @O", Nothing, Nothing,
                    "@J", jimushoID, "@S", subSystemID, "@O", optionLicenceID)
    End Function

    Public Function GetOptionLicenceAll(ByVal jimushoID As String) As DataSet
        ' The ordering groups rows by subsystem display order first, then option order within each
        ' subsystem.
        Return Fill("Pap05DB", "OptionLicence", "SELECT * FROM M_CmmOptionLicenceInfo WHERE JimushoID = @J ORDER BY SubSystemSortNumber, SortNumber", Nothing, Nothing, "@J", jimushoID)
    End Function

    Public Sub DeleteOptionLicence(ByVal jimushoID As String, ByVal licenceType As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                   Optional ByVal timeout As Integer = 0)
        ' Only rows of the given LicenceType are removed. Paired with InsertOptionLicence on the
        ' same transaction, this replaces one type's rows as a set while other types stay.
        Exec("Pap05DB", "DELETE FROM M_CmmOptionLicenceInfo WHERE JimushoID = @J AND LicenceType = @L", con, tran, "@J", jimushoID, "@L", licenceType)
    End Sub

    Public Sub InsertOptionLicence(ByVal jimushoID As String, ByVal userID As String, ByVal subSystemID As String, ByVal optionLicenceID As String,
                                   ByVal subSystemName As String, ByVal subSystemSortNumber As Integer, ByVal optionLicenceName As String,
                                   ByVal isVersionInfoDisplay As Boolean, ByVal isOptionLicenceInfoDisplay As Boolean, ByVal sortNumber As Integer,
                                   ByVal fromKigen As Date, ByVal toKigen As Date, ByVal licenceType As String,
                                   ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' userID is the second parameter but is stored in the last column, UpdateUserID. The
        ' parameter order does not follow the column order.
        Exec("Pap05DB", "INSERT INTO M_CmmOptionLicenceInfo (JimushoID, SubSystemID, OptionLicenceID, SubSystemName, SubSystemSortNumber, OptionLicenceName," &
             " IsVersionInfoDisplay, IsOptionLicenceInfoDisplay, SortNumber, FromKigen, ToKigen, LicenceType, UpdateUserID) VALUES (@J, @S, @O, @SN, @SS, @ON, @VD, @OD, @SO, @F, @T, @L, @U)",
             con, tran, "@J", jimushoID, "@S", subSystemID, "@O", optionLicenceID, "@SN", subSystemName, "@SS", subSystemSortNumber, "@ON", optionLicenceName,
             "@VD", isVersionInfoDisplay, "@OD", isOptionLicenceInfoDisplay, "@SO", sortNumber, "@F", fromKigen, "@T", toKigen, "@L", licenceType, "@U", userID)
    End Sub

End Class

''' <summary>電子申告のライセンス (M_FwkDssLicenceInfo)。PackageID はパッケージ名かサブシステムID。</summary>
Public Class DssLicenceInfoDac

    ''' <summary>
    ''' Enum.ToString gives the member name, so a defined member is matched by its name in
    ''' PackageID. A value with no defined member would be sent as its digits instead.
    ''' </summary>
    Public Function HasDssLicenceInfo(ByVal jimushoID As String, ByVal packageID As FwkConst.PackageID, ByVal dataVersion As Integer) As Boolean
        Return HasDssLicenceInfo(jimushoID, packageID.ToString(), dataVersion)
    End Function

    Public Function HasDssLicenceInfo(ByVal jimushoID As String, ByVal packageID As String, ByVal dataVersion As Integer) As Boolean
        ' Requires an exact match on all three keys. A row for a lower or higher DataVersion does
        ' not count.
        Return Exists("Pap05DB", "SELECT 1 FROM M_FwkDssLicenceInfo WHERE JimushoID = @J AND PackageID = @P AND DataVersion = @V", Nothing, Nothing,
                      "@J", jimushoID, "@P", packageID, "@V", dataVersion)
    End Function

    Public Function GetDssLicenceInfo(ByVal jimushoID As String) As DataSet
        ' The result table is named after the database table, which differs from the
        ' "VersionControl"-style names used elsewhere in this document.
        Return Fill("Pap05DB", "M_FwkDssLicenceInfo", "SELECT * FROM M_FwkDssLicenceInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)
    End Function

End Class

''' <summary>サブシステムのバージョン履歴 (T_FwkVersionControl)。新しいデータバージョンが先。</summary>
Public Class VersionControlDac

    ''' <summary>
    ''' Only the version columns are returned. The query is restricted to one subsystem of the
    ''' office.
    ''' </summary>
    Public Function GetSubSystemVersionHistory(ByVal jimushoID As String, ByVal subSystemID As String) As DataSet
        Return Fill("Pap05DB", "VersionControl", "SELECT DataVersion, Revision, DisplayVersion FROM T_FwkVersionControl WHERE JimushoID = @J AND SubSystemID = @S ORDER BY DataVersion DESC",
                    Nothing, Nothing, "@J", jimushoID, "@S", subSystemID)
    End Function

    ''' <summary>subSystemID が Nothing なら全サブシステム</summary>
    Public Function GetSubSystemVersionHistoryAll(ByVal jimushoID As String, Optional ByVal subSystemID As String = Nothing) As DataSet
        ' The test is Is Nothing, so an empty string keeps the filter and matches SubSystemID = ''
        ' only. This is the only query in the class that also returns ConvertJudgeDate.
        Return Fill("Pap05DB", "VersionControl", "SELECT SubSystemID, DataVersion, Revision, DisplayVersion, ConvertJudgeDate FROM T_FwkVersionControl" &
                    " WHERE JimushoID = @J" & If(subSystemID Is Nothing, "", " AND SubSystemID = @S") & " ORDER BY SubSystemID, DataVersion DESC", Nothing, Nothing, "@J", jimushoID, "@S", subSystemID)
    End Function

    Public Function GetSubSystemRevisionAll(ByVal jimushoID As String) As DataSet
        ' Returns the same rows and order as GetSubSystemVersionHistoryAll with no subsystem, but
        ' without ConvertJudgeDate. The result table is also named "T_FwkVersionControl" instead
        ' of "VersionControl".
        Return Fill("Pap05DB", "T_FwkVersionControl", "SELECT SubSystemID, DataVersion, Revision, DisplayVersion FROM T_FwkVersionControl WHERE JimushoID = @J ORDER BY SubSystemID, DataVersion DESC",
                    Nothing, Nothing, "@J", jimushoID)
    End Function

    ''' <summary>toDataVersion より古いデータバージョン</summary>
    Public Function GetOldVersionList(ByVal uc As UserContextData, ByVal subSystemID As String, ByVal toDataVersion As Integer,
                                      ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' The comparison is strict. For example, toDataVersion 5 returns 4, 3 and so on, but never
        ' 5. Results are newest first, and the caller's con and tran are used.
        Return Fill("Pap05DB", "VersionControl", "SELECT DataVersion FROM T_FwkVersionControl WHERE JimushoID = @J AND SubSystemID = @S AND DataVersion < @V ORDER BY DataVersion DESC",
                    con, tran, "@J", uc.JimushoID, "@S", subSystemID, "@V", toDataVersion)
    End Function

End Class

''' <summary>顧問先のサブシステムパスワード (T_FwkSubSystemPassword)。subSystemID "" は全サブシステム。</summary>
Public Class SubsystemPasswordDac

    Private Const Where As String = " WHERE JimushoID = @J AND KomonsakiID = @K AND (@S = '' OR SubSystemID = @S)"

    Public Function IsSubSystemPassword(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String) As Boolean
        ' Both empty passwords and NULL passwords fail Password <> '' in SQL, so neither counts as
        ' a password being set.
        Return Exists("Pap05DB", "SELECT 1 FROM T_FwkSubSystemPassword" & Where & " AND Password <> ''", Nothing, Nothing, "@J", jimushoID, "@K", komonsakiID, "@S", subSystemID)
    End Function

    Public Function ChkSubSystemPassword(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String, ByVal password As String) As Boolean
        ' With subSystemID "", the result is True if any subsystem of the komonsaki has this
        ' password. The comparison is done by SQL Server, so case handling follows the column's
        ' collation.
        Return Exists("Pap05DB", "SELECT 1 FROM T_FwkSubSystemPassword" & Where & " AND Password = @P", Nothing, Nothing,
                      "@J", jimushoID, "@K", komonsakiID, "@S", subSystemID, "@P", password)
    End Function

    Public Function GetSubSystemPassword(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String,
                                         Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing) As DataSet
        ' With subSystemID "", one row per subsystem is returned. Otherwise at most the rows of
        ' that single subsystem come back.
        Return Fill("Pap05DB", "SubSystemPassword", "SELECT SubSystemID, Password, UserID, UserName, UpdateTime FROM T_FwkSubSystemPassword" & Where, con, tran,
                    "@J", jimushoID, "@K", komonsakiID, "@S", subSystemID)
    End Function

    Public Sub InsSubSystemPassword(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String, ByVal password As String,
                                    ByVal userID As String, ByVal userName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Stamps UpdateTime with the local clock's Now. InsSubSystemPassword2 is the variant where
        ' the caller supplies the time itself.
        InsSubSystemPassword2(jimushoID, komonsakiID, subSystemID, password, userID, userName, Now, con, tran)
    End Sub

    Public Sub InsSubSystemPassword2(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String, ByVal password As String,
                                     ByVal userID As String, ByVal userName As String, ByVal updateTime As Date, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' A plain insert with no existence check. Callers use UpdSubSystemPassword when a row is
        ' already present.
        Exec("Pap05DB", "INSERT INTO T_FwkSubSystemPassword (JimushoID, KomonsakiID, SubSystemID, Password, UserID, UserName, UpdateTime) VALUES (@J, @K, @S, @P, @U, @N, @T)",
             con, tran, "@J", jimushoID, "@K", komonsakiID, "@S", subSystemID, "@P", password, "@U", userID, "@N", userName, "@T", updateTime)
    End Sub

    Public Sub UpdSubSystemPassword(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String, ByVal password As String,
                                    ByVal userID As String, ByVal userName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' With subSystemID "", every subsystem password of the komonsaki is overwritten at once.
        ' UpdateTime always takes Now from the application, not from the database.
        Exec("Pap05DB", "UPDATE T_FwkSubSystemPassword SET Password = @P, UserID = @U, UserName = @N, UpdateTime = @T" & Where, con, tran,
             "@J", jimushoID, "@K", komonsakiID, "@S", subSystemID, "@P", password, "@U", userID, "@N", userName, "@T", Now)
    End Sub

    Public Sub DelSubSystemPassword(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal subSystemID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' With subSystemID "", all password rows of the komonsaki are deleted.
        Exec("Pap05DB", "DELETE FROM T_FwkSubSystemPassword" & Where, con, tran, "@J", jimushoID, "@K", komonsakiID, "@S", subSystemID)
    End Sub

    Public Sub UpdSubSystemPasswordChangeKomonsakiID(ByVal jimushoID As String, ByVal oldKomonsakiID As String, ByVal newKomonsakiID As String,
                                                     ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Does not use Where, so every subsystem's row moves to the new KomonsakiID. The password,
        ' user and time columns keep their values.
        Exec("Pap05DB", "UPDATE T_FwkSubSystemPassword SET KomonsakiID = @N WHERE JimushoID = @J AND KomonsakiID = @O", con, tran,
             "@N", newKomonsakiID, "@J", jimushoID, "@O", oldKomonsakiID)
    End Sub

End Class
