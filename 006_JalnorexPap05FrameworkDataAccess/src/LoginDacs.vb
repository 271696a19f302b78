
''' <summary>ログイン時のユーザ確認とバックアップ排他 (M_FwkUser, M_FwkBackupInfo)</summary>
Public Class LoginDac

    Public Function SelectUser(ByVal jimushoID As String, ByVal userID As String) As DataSet
        ' Returns the row for one office and user, in a table named "User".
        Return Fill("Pap05DB", "User", "SELECT * FROM M_FwkUser WHERE JimushoID = @J AND UserID = @U", Nothing, Nothing, "@J", jimushoID, "@U", userID)
    End Function

    Public Function GetBackupInfo(ByVal jimushoID As String) As DataSet
        ' Returns only the ExecutionChk flag. The table is empty while the office has no row, and
        ' SetBackupExclusion creates that row on its first call.
        Return Fill("Pap05DB", "BackupInfo", "SELECT ExecutionChk FROM M_FwkBackupInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID)
    End Function

    Public Sub SetBackupExclusion(ByVal jimushoID As String, ByVal executionChk As Boolean)
        ' Update first; a row is inserted only when the update changed no row (Exec returned 0),
        ' so the first call for an office creates the row.
        If Exec("Pap05DB", "UPDATE M_FwkBackupInfo SET ExecutionChk = @E WHERE JimushoID = @J", Nothing, Nothing, "@E", executionChk, "@J", jimushoID) = 0 Then
            Exec("Pap05DB", "INSERT INTO M_FwkBackupInfo (JimushoID, ExecutionChk) VALUES (@J, @E)", Nothing, Nothing, "@J", jimushoID, "@E", executionChk)
        End If
    End Sub

    ''' <summary>データベースの AUTO_CLOSE を OFF にする</summary>
    Public Sub SetAutoclose(ByVal dataBaseName As String)
        ' A database name cannot be sent as a parameter, so it is put in brackets with each "]"
        ' doubled; for example, a]b becomes [a]]b]. The statement runs on the Pap05DB connection
        ' but changes the named database.
        Exec("Pap05DB", "ALTER DATABASE [" & dataBaseName.Replace("]", "]]") & "] SET AUTO_CLOSE OFF", Nothing, Nothing)
    End Sub

End Class

''' <summary>ログイン中のユーザ (T_FwkLoginUser)。1ユーザ1行で、PollingTime が TimeOut 秒より古い行は切れたセッションとして消す。</summary>
Public Class LoginUserDac

    Public Sub GarbageLoginUser(ByVal jimushoID As String, ByVal timeOut As Integer)
        ' The cutoff is local Now minus timeOut seconds. With timeOut 300 at 10:05:00, rows of
        ' this office last polled before 10:00:00 are deleted.
        Exec("Pap05DB", "DELETE FROM T_FwkLoginUser WHERE JimushoID = @J AND PollingTime < @L", Nothing, Nothing, "@J", jimushoID, "@L", Now.AddSeconds(-timeOut))
    End Sub

    Public Function SelectLoginUser(ByVal jimushoID As String, ByVal userID As String,
                                    Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing) As DataSet
        ' con and tran are optional, so this lookup can run on its own or inside a caller's
        ' transaction.
        Return Fill("Pap05DB", "LoginUser", "SELECT * FROM T_FwkLoginUser WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Function SelectLoginAccount(ByVal jimushoID As String, ByVal loginAccount As String) As DataSet
        ' Matches against the OS user name that InsertLoginUser stores as LoginAccount.
        Return Fill("Pap05DB", "LoginUser", "SELECT * FROM T_FwkLoginUser WHERE JimushoID = @J AND LoginAccount = @A", Nothing, Nothing, "@J", jimushoID, "@A", loginAccount)
    End Function

    Public Function SelectLoginTerminalGuid(ByVal jimushoID As String, ByVal terminalGuid As String) As DataSet
        ' Finds the session by terminal, which is the same key that DeleteLoginUser and
        ' PollingUser use.
        Return Fill("Pap05DB", "LoginUser", "SELECT * FROM T_FwkLoginUser WHERE JimushoID = @J AND TerminalGuid = @G", Nothing, Nothing, "@J", jimushoID, "@G", terminalGuid)
    End Function

    ''' <summary>ログイン中として登録する。同じユーザの行があれば Pap05DBException。</summary>
    Public Sub InsertLoginUser(ByVal jimushoID As String, ByVal userID As String, ByVal terminalGuid As String, ByVal terminalName As String)
        Try
            ' LoginTime and PollingTime both start at the same Now. LoginAccount is the OS user
            ' running this process.
            Exec("Pap05DB", "INSERT INTO T_FwkLoginUser (JimushoID, UserID, TerminalGuid, TerminalName, LoginAccount, LoginTime, PollingTime) VALUES (@J, @U, @G, @T, @A, @N, @N)",
                 Nothing, Nothing, "@J", jimushoID, "@U", userID, "@G", terminalGuid, "@T", terminalName, "@A", Environment.UserName, "@N", Now)
        Catch ex As SqlException
            ' Any SqlException, a duplicate row included, is rethrown as Pap05DBException, with
            ' the original exception as the inner one.
            Throw New Library.Pap05DBException("ログインユーザを登録できませんでした。", ex)
        End Try
    End Sub

    Public Sub DeleteLoginUser(ByVal jimushoID As String, ByVal terminalGuid As String)
        ' Ends the session by terminal, not by user.
        Exec("Pap05DB", "DELETE FROM T_FwkLoginUser WHERE JimushoID = @J AND TerminalGuid = @G", Nothing, Nothing, "@J", jimushoID, "@G", terminalGuid)
    End Sub

    Public Sub PollingUser(ByVal jimushoID As String, ByVal terminalGuid As String)
        ' Heartbeat: refreshing PollingTime keeps the row newer than the cutoff in
        ' GarbageLoginUser.
        Exec("Pap05DB", "UPDATE T_FwkLoginUser SET PollingTime = @N WHERE JimushoID = @J AND TerminalGuid = @G", Nothing, Nothing, "@N", Now, "@J", jimushoID, "@G", terminalGuid)
    End Sub

End Class

''' <summary>ログオフ時の顧問先 (T_FwkLogOffInfo)</summary>
Public Class FwkLogOffInfoDac

    Public Function GetLogOffInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Returns only the NaibuID saved for the user.
        Return Fill("Pap05DB", "T_FwkLogOffInfo", "SELECT NaibuID FROM T_FwkLogOffInfo WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID)
    End Function

    Public Sub DeleteLogOffInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Removes the saved row, which SetLogOffInfo does not do itself before inserting.
        Exec("Pap05DB", "DELETE FROM T_FwkLogOffInfo WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID)
    End Sub

    Public Function SetLogOffInfo(ByVal jimushoID As String, ByVal userID As String, ByVal naibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Only inserts and returns Exec's result. Any earlier row for the user is left in place.
        Return Exec("Pap05DB", "INSERT INTO T_FwkLogOffInfo (JimushoID, UserID, NaibuID) VALUES (@J, @U, @N)", con, tran, "@J", jimushoID, "@U", userID, "@N", naibuID)
    End Function

End Class
