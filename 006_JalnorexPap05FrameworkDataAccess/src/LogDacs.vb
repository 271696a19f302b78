''' <summary>画面の処理ログ (Pap05LogDB の T_FwkProcessLog)</summary>
Public Class ProcessLoggingDac

    Public Function GetServerDate() As Date
        ' Asks the log database for its own clock, so the caller gets server time rather than the
        ' client's time.
        Return CDate(Scalar("Pap05LogDB", "SELECT GETDATE()", Nothing, Nothing))
    End Function

    ''' <summary>
    ''' Writes one log row. StartTime comes from the caller, while EndTime is the log server's
    ''' GETDATE at the moment of the insert. The office, user, subsystem and 顧問先 all come from uc,
    ''' so uc.User and uc.Komonsaki must be set.
    ''' </summary>
    Private Shared Sub Entry(ByVal uc As UserContextData, ByVal data As ProcessLoggingData, ByVal className As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        Exec("Pap05LogDB", "INSERT INTO T_FwkProcessLog (JimushoID, LogNumber, CallLogNumber, UserID, SubSystemID, SubSystemVersion, NaibuID, KomonsakiID, ClassName, StartTime, EndTime)" &
             " VALUES (@J, @L, @C, @U, @S, @V, @N, @K, @CL, @ST, GETDATE())", con, tran,
             "@J", uc.JimushoID, "@L", data.LogNumber, "@C", data.CallLogNumber, "@U", uc.User.UserID, "@S", uc.SubSystemID, "@V", uc.SubSystemVersion,
             "@N", uc.Komonsaki.NaibuID, "@K", uc.Komonsaki.KomonsakiID, "@CL", className, "@ST", data.StartTime)
    End Sub

    Public Sub EntryLog(ByVal uc As UserContextData, ByVal data As ProcessLoggingData, ByVal className As String)
        ' Writes a single entry without a caller's connection or transaction.
        Entry(uc, data, className, Nothing, Nothing)
    End Sub

    Public Sub EntryLogArray(ByVal uc() As UserContextData, ByVal data() As ProcessLoggingData, ByVal className() As String)
        ' Writes every entry inside one Run call, with its connection and transaction passed to
        ' each Entry. The three arrays are matched by index, and uc.Length drives the loop, so
        ' data and className need at least that many items.
        Run("Pap05LogDB", Nothing, Nothing, Function(c, t)
                                                For i As Integer = 0 To uc.Length - 1
                                                    Entry(uc(i), data(i), className(i), c, t)
                                                Next
                                                Return uc.Length
                                            End Function)
    End Sub

    Public Sub EntryLogArray2(ByVal uc() As UserContextData, ByVal data() As ProcessLoggingData, ByVal className() As String)
        ' Writes the arrays in exactly the same way as EntryLogArray.
        EntryLogArray(uc, data, className)
    End Sub

    ''' <summary>days 日より前に始まったログを消す</summary>
    Public Sub DeleteOldLog(ByVal uc As UserContextData, ByVal days As Integer)
        ' The cutoff is midnight of today minus days, not the current time. With days 30 at 15:00
        ' on the 31st, rows for this office that started before 00:00 on the 1st are deleted. With
        ' days 0, everything before today is deleted.
        Exec("Pap05LogDB", "DELETE FROM T_FwkProcessLog WHERE JimushoID = @J AND StartTime < @L", Nothing, Nothing, "@J", uc.JimushoID, "@L", Today.AddDays(-days))
    End Sub

End Class

''' <summary>事務所ごとの採番 (M_FwkSaibanList。GetLogNumber は Pap05LogDB の同名テーブル)</summary>
Public Class SaibanDac

    Public Function GetNumber(ByVal uc As UserContextData, ByVal numberKey As String) As Integer
        ' Takes one number for this office and numberKey from the main database's counter table.
        Return NextNumber("Pap05DB", "M_FwkSaibanList", "JimushoID = @JimushoID AND NumberKey = @NumberKey", Nothing, Nothing, 1,
                          "@JimushoID", uc.JimushoID, "@NumberKey", numberKey)
    End Function

    Public Function GetLogNumber(ByVal uc As UserContextData, ByVal numberKey As String) As Integer
        ' Uses the same key, but the counter lives in Pap05LogDB, so it counts separately from
        ' GetNumber.
        Return NextNumber("Pap05LogDB", "M_FwkSaibanList", "JimushoID = @JimushoID AND NumberKey = @NumberKey", Nothing, Nothing, 1,
                          "@JimushoID", uc.JimushoID, "@NumberKey", numberKey)
    End Function

End Class

''' <summary>個人情報操作ログ (M_CmmPersonalInfoLogInfo)</summary>
Public Class PersonalInfoUtilDac

    Public Function GetServerDate(ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Date
        ' Reads the main database's clock, on the caller's connection and transaction.
        Return CDate(Scalar("Pap05DB", "SELECT GETDATE()", con, tran))
    End Function

    Public Sub LogRegist(ByVal uc As UserContextData, ByVal data As CmmPersonalInfoLogInfoData, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Inserts the rows held in data.M_CmmPersonalInfoLogInfo through the caller's transaction.
        InsertRows("Pap05DB", data.M_CmmPersonalInfoLogInfo, con, tran)
    End Sub

End Class

''' <summary>個人情報操作ログの履歴番号 (M_CmmPersonalInfoLogSaibanList。事務所・年ごと)</summary>
Public Class PersonalInfoSaibanDac

    ''' <summary>lastOffset + 1 個の番号をまとめて取り、その最初の番号を返す</summary>
    Public Function GetBatchLogNumber(ByVal uc As UserContextData, ByVal nendo As Integer, ByVal lastOffset As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' The counter is kept per office and Nendo. For example, lastOffset 4 asks for 5 numbers;
        ' if the first is 11, the caller owns 11 to 15, that is first + 0 through first +
        ' lastOffset.
        Return NextNumber("Pap05DB", "M_CmmPersonalInfoLogSaibanList", "JimushoID = @JimushoID AND Nendo = @Nendo", con, tran, lastOffset + 1,
                          "@JimushoID", uc.JimushoID, "@Nendo", nendo)
    End Function

End Class
