''' <summary>
''' 排他 (T_FwkExclusion)。事務所IDは常に、ほかは排他レベルのビットが示す項目 (内部ID, 年度, サブシステム, 詳細機能) を比べ、
''' 一致する他のユーザの行があれば排他中とする。IsNullAll のときは値が空の項目を比べない (すべてに一致)。
''' </summary>
Public Class ExclusionDac

    Private Const Db As String = "Pap05DB"

    ''' <summary>
    ''' The WHERE text and the parameter list are built together; args is the caller's list and
    ''' receives the name/value pairs.
    ''' </summary>
    Private Shared Function Condition(ByVal param As ExclusionResultData.ExclusionParameters, ByVal level As ExclusionResultData.ExclusionLevel,
                                      ByVal isNullAll As Boolean, ByVal args As List(Of Object)) As String
        Dim sql As String = " WHERE JimushoID = @J"
        args.AddRange({"@J", param.JimushoID})
        ' Other users' rows only: the caller's own locks never block it. An empty UserID lets
        ' every user's row count.
        If Not String.IsNullOrEmpty(param.UserID) Then
            sql &= " AND UserID <> @U"
            args.AddRange({"@U", param.UserID})
        End If
        ' Level bits: &H2 internal ID, &H4 year range, &H8 subsystem, &H10 detail function.
        ' Example: &H2 Or &H8 with isNullAll, NaibuID 0 and SubSystemID "A" compares only office,
        ' user and subsystem.
        If (level And &H2) <> 0 AndAlso Not (isNullAll AndAlso param.NaibuID = 0) Then
            sql &= " AND NaibuID = @N"
            args.AddRange({"@N", param.NaibuID})
        End If
        ' Both FromNendo and ToNendo are compared, but only an empty FromNendo skips the test
        ' under isNullAll.
        If (level And &H4) <> 0 AndAlso Not (isNullAll AndAlso param.FromNendo = Nothing) Then
            sql &= " AND FromNendo = @F AND ToNendo = @T"
            args.AddRange({"@F", param.FromNendo, "@T", param.ToNendo})
        End If
        If (level And &H8) <> 0 AndAlso Not (isNullAll AndAlso String.IsNullOrEmpty(param.SubSystemID)) Then
            sql &= " AND SubSystemID = @S"
            ' Without isNullAll, an empty SubSystemID is compared as "", so rows holding NULL do
            ' not match.
            args.AddRange({"@S", If(param.SubSystemID, "")})
        End If
        If (level And &H10) <> 0 AndAlso Not (isNullAll AndAlso String.IsNullOrEmpty(param.DetailesFuncID)) Then
            sql &= " AND DetailesFuncID = @D"
            args.AddRange({"@D", If(param.DetailesFuncID, "")})
        End If
        Return sql
    End Function

    Private Shared Function IsLocked(ByVal param As ExclusionResultData.ExclusionParameters, ByVal level As ExclusionResultData.ExclusionLevel,
                                     ByVal isNullAll As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean
        Dim args As New List(Of Object)
        Dim where As String = Condition(param, level, isNullAll, args)
        Return Exists(Db, "SELECT 1 FROM T_FwkExclusion" & where, con, tran, args.ToArray())
    End Function

    ''' <summary>他のユーザが排他していなければ排他を登録する (CheckResult True)</summary>
    Public Function ExclusionRegister(ByVal uc As UserContextData, ByVal param As ExclusionResultData.ExclusionParameters,
                                      ByVal level As ExclusionResultData.ExclusionLevel, ByVal isNullAll As Boolean) As ExclusionResultData
        ' A blank UserID or JimushoID takes the context's value before both the check and the
        ' insert.
        If String.IsNullOrEmpty(param.UserID) Then param.UserID = uc.User.UserID
        If String.IsNullOrEmpty(param.JimushoID) Then param.JimushoID = uc.JimushoID
        Dim result As New ExclusionResultData With {.ExclusionParameter = param}
        ' The check and the INSERT run in one transaction on one connection and commit together.
        result.CheckResult = Run(Db, Nothing, Nothing,
            Function(c, t)
                If IsLocked(param, level, isNullAll, c, t) Then Return False
                ' A GUID generated here goes only into the row, not into param, so a caller
                ' releasing by GUID has to supply ExclusionGuid itself.
                Command(c, t, "INSERT INTO T_FwkExclusion (ExclusionGuid, JimushoID, UserID, NaibuID, FromNendo, ToNendo, SystemFromNendo, SystemToNendo, SubSystemID, DetailesFuncID, RegistTime)" &
                        " VALUES (@G, @J, @U, @N, @F, @T, @SF, @ST, @S, @D, @R)",
                        {"@G", If(param.ExclusionGuid, Guid.NewGuid.ToString()), "@J", param.JimushoID, "@U", param.UserID, "@N", param.NaibuID,
                         "@F", param.FromNendo, "@T", param.ToNendo, "@SF", param.SystemFromNendo, "@ST", param.SystemToNendo,
                         "@S", param.SubSystemID, "@D", param.DetailesFuncID, "@R", Now}).ExecuteNonQuery()
                Return True
            End Function)
        Return result
    End Function

    ''' <summary>他のユーザが排他していなければ CheckResult True (登録はしない)</summary>
    Public Function ExclusionCheck(ByVal param As ExclusionResultData.ExclusionParameters, ByVal level As ExclusionResultData.ExclusionLevel,
                                   ByVal isNullAll As Boolean) As ExclusionResultData
        ' Unlike ExclusionRegister, this reads without opening a transaction of its own through
        ' con and nothing is written.
        Return New ExclusionResultData With {.ExclusionParameter = param, .CheckResult = Not IsLocked(param, level, isNullAll, Nothing, Nothing)}
    End Function

    ''' <summary>排他を解除する。isGuidChk なら登録時の GUID の行だけを、そうでなければそのユーザの同じ顧問先・サブシステム・機能の行を消す。</summary>
    Public Function ExclusionRelease(ByVal param As ExclusionResultData.ExclusionParameters, ByVal isGuidChk As Boolean) As Boolean
        If isGuidChk Then
            ' A Nothing GUID becomes NULL, and "= NULL" matches no row.
            Exec(Db, "DELETE FROM T_FwkExclusion WHERE ExclusionGuid = @G", Nothing, Nothing, "@G", param.ExclusionGuid)
        Else
            ' ISNULL treats NULL and "" alike. The years are not compared, so the user's locks for
            ' every year of that client are removed.
            Exec(Db, "DELETE FROM T_FwkExclusion WHERE JimushoID = @J AND UserID = @U AND NaibuID = @N AND ISNULL(SubSystemID, '') = @S AND ISNULL(DetailesFuncID, '') = @D",
                 Nothing, Nothing, "@J", param.JimushoID, "@U", param.UserID, "@N", param.NaibuID, "@S", If(param.SubSystemID, ""), "@D", If(param.DetailesFuncID, ""))
        End If
        ' True is returned whatever the number of rows deleted.
        Return True
    End Function

    ''' <summary>oldParam の排他を新しい顧問先に移す。移す先を他のユーザが排他していれば False。</summary>
    Public Function ExclusionChangeKomon(ByVal uc As UserContextData, ByVal oldParam As ExclusionResultData.ExclusionParameters) As Boolean
        Dim newParam As New ExclusionResultData.ExclusionParameters With {
            .JimushoID = uc.JimushoID, .UserID = uc.User.UserID, .NaibuID = uc.Komonsaki.NaibuID, .SubSystemID = oldParam.SubSystemID, .DetailesFuncID = oldParam.DetailesFuncID}
        Return Run(Db, Nothing, Nothing,
            Function(c, t)
                ' Conflict means another user holds the same internal ID (unless 0), subsystem and
                ' detail function. Empty subsystem or function is not compared, and the years are
                ' not checked.
                If IsLocked(newParam, CType(&H2 Or &H8 Or &H10, ExclusionResultData.ExclusionLevel), True, c, t) Then Return False
                ' Rows are chosen by the old GUID when there is one, otherwise by the old internal
                ' ID. Basic business years go into FromNendo/ToNendo and business years into
                ' SystemFromNendo/SystemToNendo.
                Command(c, t, "UPDATE T_FwkExclusion SET NaibuID = @NN, FromNendo = @F, ToNendo = @T, SystemFromNendo = @SF, SystemToNendo = @ST" &
                        " WHERE JimushoID = @J AND UserID = @U AND " & If(oldParam.ExclusionGuid Is Nothing, "NaibuID = @N", "ExclusionGuid = @G"),
                        {"@NN", uc.Komonsaki.NaibuID, "@F", uc.Komonsaki.FromBasicJigyoNendo, "@T", uc.Komonsaki.ToBasicJigyoNendo,
                         "@SF", uc.Komonsaki.FromJigyoNendo, "@ST", uc.Komonsaki.ToJigyoNendo, "@J", uc.JimushoID, "@U", uc.User.UserID,
                         "@G", oldParam.ExclusionGuid, "@N", oldParam.NaibuID}).ExecuteNonQuery()
                ' True even when no row matched the UPDATE.
                Return True
            End Function)
    End Function

    Public Sub ClearMyExclusion(ByVal uc As UserContextData)
        ' Removes every lock of this user in the office, across all clients and years.
        Exec(Db, "DELETE FROM T_FwkExclusion WHERE JimushoID = @J AND UserID = @U", Nothing, Nothing, "@J", uc.JimushoID, "@U", uc.User.UserID)
    End Sub

    Public Function GetExclusionByFuncID(ByVal uc As UserContextData, ByVal funcID As String) As DataSet
        ' Rows of all users are returned, not only the caller's.
        Return Fill(Db, "Exclusion", "SELECT * FROM T_FwkExclusion WHERE JimushoID = @J AND DetailesFuncID = @D", Nothing, Nothing, "@J", uc.JimushoID, "@D", funcID)
    End Function

    Public Function GetExclusionByUserIDSubSystemID(ByVal uc As UserContextData, ByVal subSystemID As String) As DataSet
        Return Fill(Db, "Exclusion", "SELECT * FROM T_FwkExclusion WHERE JimushoID = @J AND UserID = @U AND SubSystemID = @S", Nothing, Nothing,
                    "@J", uc.JimushoID, "@U", uc.User.UserID, "@S", subSystemID)
    End Function

End Class

''' <summary>モバイルへの顧問先の持出 (T_FwkMobileControl)</summary>
Public Class MobileControlDac

    Private Const Db As String = "Pap05DB"

    Public Function SelectMobileControlKomon(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                             Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill(Db, "MobileControl", "SELECT * FROM T_FwkMobileControl WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID)
    End Function

    Public Function SelectMobileControlUser(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                            Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill(Db, "MobileControl", "SELECT * FROM T_FwkMobileControl WHERE JimushoID = @J AND UserID = @U ORDER BY KomonsakiID", con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Function SelectMobileControl(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill(Db, "MobileControl", "SELECT * FROM T_FwkMobileControl WHERE JimushoID = @J ORDER BY KomonsakiID", con, tran, "@J", jimushoID)
    End Function

    Public Function GetIsExcludeMyNumber(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                         Optional ByVal timeout As Integer = 0) As Boolean
        ' The flag of the first matching row is passed to NBool; with no row, Scalar gives
        ' Nothing.
        Return NBool(Scalar(Db, "SELECT IsExcludeMyNumber FROM T_FwkMobileControl WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID))
    End Function

    Public Sub InsertMobileControl(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal userID As String, ByVal isTounen As Boolean,
                                   ByVal isExcludeMyNumber As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' CheckOutTime is local time from Now. No check for an existing row is made here.
        Exec(Db, "INSERT INTO T_FwkMobileControl (JimushoID, KomonsakiID, UserID, IsTounen, IsExcludeMyNumber, CheckOutTime) VALUES (@J, @K, @U, @T, @E, @N)", con, tran,
             "@J", jimushoID, "@K", komonsakiID, "@U", userID, "@T", isTounen, "@E", isExcludeMyNumber, "@N", Now)
    End Sub

    Public Sub DeleteMobileControl(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                   Optional ByVal timeout As Integer = 0)
        Exec(Db, "DELETE FROM T_FwkMobileControl WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID)
    End Sub

    Public Function MobileCount(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                Optional ByVal timeout As Integer = 0) As Integer
        ' COUNT(*) always returns a row, so Scalar is never Nothing here.
        Return NInt(Scalar(Db, "SELECT COUNT(*) FROM T_FwkMobileControl WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID))
    End Function

    ''' <summary>内部IDが、その顧問先の最新年度 (当年) の記録か</summary>
    Public Function IsTounenNaibuID(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean
        Dim util As New KomonsakiUtilDac
        ' The internal ID is first resolved to its client ID, then that client's current-year
        ' record is read.
        Dim ds As DataSet = util.GetTounenKomonsakiInfo(jimushoID, util.GetKomonsakiID(jimushoID, naibuID, con, tran), con, tran)
        ' The first row is taken as the current-year record. Example: internal ID 12 is current
        ' only if that row's NaibuID is 12.
        Return ds.Tables(0).Rows.Count > 0 AndAlso NInt(ds.Tables(0).Rows(0)("NaibuID")) = naibuID
    End Function

    Public Function GetDataVersionOfKomonsaki(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal subSystemID As String,
                                              ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        Return New KomonsakiUtilDac().GetSubSystemDataVersion(jimushoID, naibuID, subSystemID, con, tran)
    End Function

End Class
