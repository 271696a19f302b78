''' <summary>
''' マイナンバー台帳 (NMDB の M_CmmNumberInfo と番号を持つ M_CmmNumberBasicInfo、ロック状態などの M_CmmMyNumberSetting) と、
''' その操作ログ (NMLogDB の M_CmmNumberLogInfo)。顧問先番号 "" の行は事務所の税理士のもの。
''' </summary>
Public Class MyNumberUtilDac

    ''' <summary>
    ''' Every method in this class uses this database name except GetServerDate and LogRegist, which
    ''' go to NMLogDB.
    ''' </summary>
    Private Const Db As String = "NMDB"
    ''' <summary>
    ''' This column list is shared by GetCmmNumberInfo and GetZeirishiNumberInfo, so both fill
    ''' CmmNumberInfoData with the same shape. JimushoID and the LastUpdate columns are not
    ''' selected.
    ''' </summary>
    Private Const InfoColumns As String = "KomonsakiID, NumberID, NumberShoriID, DataKubun, HyojiID, Name, Address, JugyoinNumberID, Biko, HonninKakunin"

    ''' <summary>
    ''' This is a duplicate check. It returns True when another person in the same office and client
    ''' already holds this Number; "another" means a different NumberID. Excluding numberID lets an
    ''' edit re-save its own number without matching itself. The Number column is compared by plain
    ''' equality, so number must be in the same form as stored.
    ''' </summary>
    Public Function IsMyNumberExist(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal uc As UserContextData, ByVal komonsakiID As String,
                                    ByVal numberID As Integer, ByVal number As String) As Boolean
        Return Exists(Db, "SELECT 1 FROM M_CmmNumberBasicInfo WHERE JimushoID = @J AND KomonsakiID = @K AND NumberID <> @I AND Number = @Num", con, tran,
                      "@J", uc.JimushoID, "@K", komonsakiID, "@I", numberID, "@Num", number)
    End Function

    ''' <summary>処理 shoriKbn (NumberShoriID) の対象者に番号が入っているか</summary>
    Public Function IsMyNumberExistWithTsushin(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal uc As UserContextData, ByVal komonsakiID As String,
                                               ByVal shoriKbn As String) As Boolean
        ' Each ledger row is joined to its number row on JimushoID, KomonsakiID and NumberID. A
        ' Number of '' fails the <> '' test, and so does NULL. A person registered under shoriKbn
        ' with no number entered therefore gives False.
        Return Exists(Db, "SELECT 1 FROM M_CmmNumberInfo i INNER JOIN M_CmmNumberBasicInfo b ON b.JimushoID = i.JimushoID AND b.KomonsakiID = i.KomonsakiID AND b.NumberID = i.NumberID" &
                      " WHERE i.JimushoID = @J AND i.KomonsakiID = @K AND i.NumberShoriID = @S AND b.Number <> ''", con, tran, "@J", uc.JimushoID, "@K", komonsakiID, "@S", shoriKbn)
    End Function

    ''' <summary>
    ''' Returns True as soon as the client has any ledger row, whether or not numbers are entered.
    ''' Passing komonsakiID "" checks the office's tax accountant rows.
    ''' </summary>
    Public Function IsMyNumberRecordExist(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal uc As UserContextData, ByVal komonsakiID As String) As Boolean
        Return Exists(Db, "SELECT 1 FROM M_CmmNumberInfo WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", uc.JimushoID, "@K", komonsakiID)
    End Function

    ''' <summary>
    ''' Reads GETDATE() from the log database server. The NMDB writes in this class stamp times with
    ''' the local Now instead.
    ''' </summary>
    Public Function GetServerDate(ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Date
        Return CDate(Scalar("NMLogDB", "SELECT GETDATE()", con, tran))
    End Function

    Public Sub LogRegist(ByVal uc As UserContextData, ByVal data As CmmNumberLogInfoData, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Inserts the rows of data.M_CmmNumberLogInfo as given. Unlike InsertInyoZeirishiMyNumber,
        ' no office, user or time columns are passed, so the rows must already carry them.
        InsertRows("NMLogDB", data.M_CmmNumberLogInfo, con, tran)
    End Sub

    ''' <summary>uc の顧問先の台帳 (CmmNumberInfoData)</summary>
    Public Function GetCmmNumberInfo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Filters on uc.Komonsaki.KomonsakiID rather than a parameter, so the context must already
        ' point at the wanted client. Rows come back ordered by NumberID.
        Return FillTo(New CmmNumberInfoData, Db, "M_CmmNumberInfo", "SELECT " & InfoColumns & " FROM M_CmmNumberInfo WHERE JimushoID = @J AND KomonsakiID = @K ORDER BY NumberID", con, tran,
                      "@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID)
    End Function

    Public Function GetCmmNumberBasicInfo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Uses the same context-bound filter but has no ORDER BY. Number comes back in stored
        ' form, without the MyNumber.NumberDecoder step that GetMyNumber applies.
        Return FillTo(New CmmNumberBasicInfoData, Db, "M_CmmNumberBasicInfo", "SELECT KomonsakiID, NumberID, Number FROM M_CmmNumberBasicInfo WHERE JimushoID = @J AND KomonsakiID = @K", con, tran,
                      "@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID)
    End Function

    ''' <summary>
    ''' Reads one stored Number by the full three-part key and passes the scalar to
    ''' MyNumber.NumberDecoder. The office and client are explicit arguments, not taken from a
    ''' context.
    ''' </summary>
    Public Function GetMyNumber(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal numberID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As String
        Return MyNumber.NumberDecoder(Scalar(Db, "SELECT Number FROM M_CmmNumberBasicInfo WHERE JimushoID = @J AND KomonsakiID = @K AND NumberID = @I", con, tran,
                                             "@J", jimushoID, "@K", komonsakiID, "@I", numberID))
    End Function

    Public Function GetMyNumberList(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Returns stored numbers ordered by NumberID without decoding. A caller needing plain
        ' numbers must decode each row, as GetMyNumber does for one.
        Return Fill(Db, "M_CmmNumberBasicInfo", "SELECT NumberID, Number FROM M_CmmNumberBasicInfo WHERE JimushoID = @J AND KomonsakiID = @K ORDER BY NumberID", con, tran,
                    "@J", jimushoID, "@K", komonsakiID)
    End Function

    ''' <summary>ロック状態 ("0"～"3"。未設定は "")</summary>
    Public Function GetLockStatus(ByVal jimushoID As String) As String
        ' Takes no connection or transaction and passes Nothing for both, unlike the ledger
        ' methods above.
        Return NStr(Scalar(Db, "SELECT LockStatus FROM M_CmmMyNumberSetting WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID))
    End Function

    Public Function UpdateLockStatus(ByVal uc As UserContextData, ByVal lockStatus As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Writes through the SetSetting upsert and returns its row count.
        Return SetSetting(uc, "LockStatus", lockStatus, con, tran)
    End Function

    ''' <summary>
    ''' Upserts one column of the office's single M_CmmMyNumberSetting row. The column name is
    ''' joined into the SQL text, so it must be a real column of that table; only the values are
    ''' parameters.
    ''' </summary>
    Private Shared Function SetSetting(ByVal uc As UserContextData, ByVal column As String, ByVal value As Object, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' One named-parameter array serves both the UPDATE and the INSERT. Each statement refers
        ' to the parameters by name, so the array order need not follow either statement.
        Dim args As Object() = {"@V", value, "@U", uc.User.UserID, "@N", Now, "@J", uc.JimushoID}
        ' The UPDATE runs first. A count of 0 means this office has no setting row yet.
        Dim count As Integer = Exec(Db, "UPDATE M_CmmMyNumberSetting SET " & column & " = @V, LastUpdateUserID = @U, LastUpdateTime = @N WHERE JimushoID = @J", con, tran, args)
        ' The INSERT creates the row with only this column and the update stamps. Example: the
        ' first SetNumberHokankoURL for a new office updates 0 rows, then inserts and returns 1.
        ' The other setting columns get their table defaults or NULL.
        If count = 0 Then count = Exec(Db, "INSERT INTO M_CmmMyNumberSetting (JimushoID, " & column & ", LastUpdateUserID, LastUpdateTime) VALUES (@J, @V, @U, @N)", con, tran, args)
        Return count
    End Function

    ''' <summary>認証IDが入力済みか</summary>
    Public Function IsInputAuthiID(ByVal jimushoID As String) As Boolean
        ' Returns True only when the NStr of AuthiID is not "". An empty value therefore reads as
        ' "not entered".
        Return NStr(Scalar(Db, "SELECT AuthiID FROM M_CmmMyNumberSetting WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)) <> ""
    End Function

    Public Function GetNumberHokankoURL(ByVal jimushoID As String) As String
        ' Like GetLockStatus, this reads the office's setting row outside any caller connection or
        ' transaction.
        Return NStr(Scalar(Db, "SELECT NumberHokankoURL FROM M_CmmMyNumberSetting WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID))
    End Function

    Public Sub SetNumberHokankoURL(ByVal uc As UserContextData, ByVal url As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' SetSetting's row count is discarded here.
        SetSetting(uc, "NumberHokankoURL", url, con, tran)
    End Sub

    ''' <summary>一括削除する対象者 (表0: Name, KomonsakiID)。顧問先の削除なら komonsakiNames の顧問先の全員、そうでなければ uc の顧問先の numberIDs。</summary>
    Public Function GetIkkatsuDeleteNumberInfo(ByVal uc As UserContextData, ByVal numberIDs As List(Of Integer), ByVal komonsakiNames As Dictionary(Of String, String),
                                               ByVal isKomonsakiDelete As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' The arguments start with @J and @K. @K appears in the SQL only in the per-person branch.
        Dim args As New List(Of Object) From {"@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID}
        Dim sql As String = "SELECT Name, KomonsakiID FROM M_CmmNumberInfo WHERE JimushoID = @J AND "
        Dim names As New List(Of String)
        ' Chooses the IN-list source: the dictionary's keys (client IDs) for a client deletion,
        ' otherwise the NumberIDs.
        For Each value As Object In If(isKomonsakiDelete, CType(komonsakiNames.Keys, IEnumerable), numberIDs)
            ' Each value gets its own numbered parameter. Example: numberIDs {3, 7} give
            ' "KomonsakiID = @K AND NumberID IN (@P0, @P1)" with @P0 = 3 and @P1 = 7.
            names.Add("@P" & names.Count)
            args.AddRange({names(names.Count - 1), value})
        Next
        ' An empty selection becomes IN (NULL). That matches no row, so the result is an empty
        ' table rather than a syntax error from "IN ()".
        sql &= If(isKomonsakiDelete, "KomonsakiID", "KomonsakiID = @K AND NumberID") & " IN (" & If(names.Count = 0, "NULL", String.Join(", ", names)) & ") ORDER BY KomonsakiID, NumberID"
        Return Fill(Db, "M_CmmNumberInfo", sql, con, tran, args.ToArray())
    End Function

    Public Function GetZeirishiNumberInfo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As CmmNumberInfoData
        ' KomonsakiID '' selects the office's own tax accountants. The result is cast back to the
        ' typed CmmNumberInfoData it was filled into.
        Return CType(FillTo(New CmmNumberInfoData, Db, "M_CmmNumberInfo", "SELECT " & InfoColumns & " FROM M_CmmNumberInfo WHERE JimushoID = @J AND KomonsakiID = '' ORDER BY NumberID",
                            con, tran, "@J", uc.JimushoID), CmmNumberInfoData)
    End Function

    Public Function GetNumberBasicInfoByKomonsakiIDNumberID(ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal numberID As Integer,
                                                            ByVal con As SqlConnection, ByVal tran As SqlTransaction) As CmmNumberBasicInfoData
        ' Returns at most one person's number row. Because komonsakiID is explicit, "" reads a tax
        ' accountant row whatever client uc points at.
        Return CType(FillTo(New CmmNumberBasicInfoData, Db, "M_CmmNumberBasicInfo", "SELECT KomonsakiID, NumberID, Number FROM M_CmmNumberBasicInfo WHERE JimushoID = @J AND KomonsakiID = @K AND NumberID = @I",
                            con, tran, "@J", uc.JimushoID, "@K", komonsakiID, "@I", numberID), CmmNumberBasicInfoData)
    End Function

    ''' <summary>
    ''' The number row is inserted before the ledger row. Office ID, user ID and Now are passed as
    ''' name/value pairs beside each table. Now is evaluated once per call, so the two tables'
    ''' LastUpdateTime values can differ slightly.
    ''' </summary>
    Public Sub InsertInyoZeirishiMyNumber(ByVal uc As UserContextData, ByVal basicInfo As CmmNumberBasicInfoData, ByVal info As CmmNumberInfoData,
                                          ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        InsertRows(Db, basicInfo.M_CmmNumberBasicInfo, con, tran, "JimushoID", uc.JimushoID, "LastUpdateUserID", uc.User.UserID, "LastUpdateTime", Now)
        InsertRows(Db, info.M_CmmNumberInfo, con, tran, "JimushoID", uc.JimushoID, "LastUpdateUserID", uc.User.UserID, "LastUpdateTime", Now)
    End Sub

    Public Sub UpdateInyoZeirishiMyNumber(ByVal uc As UserContextData, ByVal numberID As Integer, ByVal number As Object, ByVal honninKakunin As String, ByVal biko As Object,
                                          ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        Dim args As Object() = {"@Num", number, "@H", honninKakunin, "@B", biko, "@U", uc.User.UserID, "@T", Now, "@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID, "@I", numberID}
        Exec(Db, "UPDATE M_CmmNumberBasicInfo SET Number = @Num, LastUpdateUserID = @U, LastUpdateTime = @T WHERE JimushoID = @J AND KomonsakiID = @K AND NumberID = @I", con, tran, args)
        Exec(Db, "UPDATE M_CmmNumberInfo SET HonninKakunin = @H, Biko = @B, LastUpdateUserID = @U, LastUpdateTime = @T WHERE JimushoID = @J AND KomonsakiID = @K AND NumberID = @I", con, tran, args)
    End Sub

    ''' <summary>uc の顧問先の台帳の顧問先番号を変える</summary>
    Public Sub UpdateMyNumberKomonsakiID(ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Both tables are renamed with the same old and new IDs. They should run in one tran,
        ' because IsMyNumberExistWithTsushin joins them on KomonsakiID and a half-done rename
        ' would break that join.
        For Each table As String In {"M_CmmNumberBasicInfo", "M_CmmNumberInfo"}
            Exec(Db, "UPDATE " & table & " SET KomonsakiID = @N WHERE JimushoID = @J AND KomonsakiID = @O", con, tran, "@N", komonsakiID, "@J", uc.JimushoID, "@O", uc.Komonsaki.KomonsakiID)
        Next
    End Sub

    Public Sub DeleteMyNumber(ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        For Each table As String In {"M_CmmNumberBasicInfo", "M_CmmNumberInfo"}
            ' Removes every person of komonsakiID from both tables. Passing "" removes the
            ' office's tax accountant rows.
            Exec(Db, "DELETE FROM " & table & " WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", uc.JimushoID, "@K", komonsakiID)
        Next
    End Sub

End Class

''' <summary>マイナンバーの番号 (NMDB の M_CmmNumberSaibanList) とログの履歴番号 (NMLogDB の M_CmmNumberLogSaibanList。年ごと)</summary>
Public Class MyNumberSaibanDac

    Public Function GetNumber(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Draws one number from the office's counter row in M_CmmNumberSaibanList through
        ' NextNumber, with a count of 1.
        Return NextNumber("NMDB", "M_CmmNumberSaibanList", "JimushoID = @JimushoID", con, tran, 1, "@JimushoID", uc.JimushoID)
    End Function

    Public Function GetLogNumber(ByVal uc As UserContextData, ByVal nendo As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' A single log number is the batch case with lastOffset 0, a block of one.
        Return GetBatchLogNumber(uc, nendo, 0, con, tran)
    End Function

    ''' <summary>lastOffset + 1 個の履歴番号をまとめて取り、その最初の番号を返す</summary>
    Public Function GetBatchLogNumber(ByVal uc As UserContextData, ByVal nendo As Integer, ByVal lastOffset As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' The counter is keyed by office and year (nendo). Example: lastOffset 4 reserves five
        ' numbers; if the first returned is 101, the caller owns 101 to 105.
        Return NextNumber("NMLogDB", "M_CmmNumberLogSaibanList", "JimushoID = @JimushoID AND Nendo = @Nendo", con, tran, lastOffset + 1,
                          "@JimushoID", uc.JimushoID, "@Nendo", nendo)
    End Function

    Public Function GetMaxMyNumberID(ByVal uc As UserContextData) As Integer
        ' The maximum NumberID spans every client of the office, including the "" tax accountant
        ' rows. It is read without the caller's connection or transaction.
        Return NInt(Scalar("NMDB", "SELECT MAX(NumberID) FROM M_CmmNumberInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", uc.JimushoID))
    End Function

    ''' <summary>番号を台帳の最大の番号に合わせる</summary>
    Public Sub UpdateCurrentNumber(ByVal uc As UserContextData, ByVal maxNumber As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Sets CurrentNumber exactly to maxNumber rather than raising it, so a smaller value moves
        ' the counter back. When the UPDATE finds no counter row for the office, one is inserted.
        If Exec("NMDB", "UPDATE M_CmmNumberSaibanList SET CurrentNumber = @M WHERE JimushoID = @J", con, tran, "@M", maxNumber, "@J", uc.JimushoID) = 0 Then
            Exec("NMDB", "INSERT INTO M_CmmNumberSaibanList (JimushoID, CurrentNumber) VALUES (@J, @M)", con, tran, "@J", uc.JimushoID, "@M", maxNumber)
        End If
    End Sub

End Class
