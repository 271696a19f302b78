' Manages message board posts and their per-user rows for the office given by
' userContext.JimushoID, through MessageBoardDac and MessageBoardUserDac. The read methods return
' the DAC's data set as is, or fold its rows into one status-bar string. InsertBoard, UpdateBoard,
' UpdateUser and DeleteData each open the "Pap05DB" connection, run all their DAC calls in one
' transaction and commit, or roll back and rethrow on any exception. DeleteUser and RenameUser
' instead use a connection and transaction supplied by the caller and never commit, so the caller
' owns that unit of work. Board rows and user rows share MessageBoardGUID, which is why deletes
' always remove both together.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Data

<ClassVersion("3.40.3")> Public Class FwkMessageBoardLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' The DAC's data set is returned unchanged; the only difference from the status-bar read is
    ''' the third argument, False here and True there.
    ''' </summary>
    Public Function GetData(ByVal userContext As UserContextData) As DataSet
        Dim dac As New MessageBoardDac
        Return dac.SelectInfo(userContext.JimushoID, userContext.User.UserID, False)
    End Function

    ''' <summary>
    ''' Each MessageBoard row becomes 【Title】 followed by its contents, and every entry ends with
    ''' three full-width spaces. For rows titled A and B with contents x and y, the result is 【A】x,
    ''' three spaces, 【B】y, three spaces, so a non-empty result always ends with the separator. With
    ''' no rows the result is an empty string.
    ''' </summary>
    Public Function GetDataForStatusBar(ByVal userContext As UserContextData) As String
        Dim dac As New MessageBoardDac
        Dim resDs As DataSet = dac.SelectInfo(userContext.JimushoID, userContext.User.UserID, True)

        Dim retSb As New System.Text.StringBuilder
        ' Tables("MessageBoard") yields Nothing if the data set has no table by that name, and
        ' reading Rows would then throw.
        For Each resDr As DataRow In resDs.Tables("MessageBoard").Rows
            retSb.Append("【")
            ' Only the vbCrLf pair is removed; a lone CR or LF in the text stays in the output.
            retSb.Append(NullReplace.NStr(resDr("Title")).Replace(vbCrLf, ""))
            retSb.Append("】")
            ' Komonsaki users get the KomonsakiUserContents column and all other users get
            ' JimushoUserContents.
            If userContext.User.IsKomonsakiUser Then
                retSb.Append(NullReplace.NStr(resDr("KomonsakiUserContents")).Replace(vbCrLf, ""))
            Else
                retSb.Append(NullReplace.NStr(resDr("JimushoUserContents")).Replace(vbCrLf, ""))
            End If
            retSb.Append("　　　")
        Next

        Return retSb.ToString
    End Function

    ''' <summary>
    ''' Creates a post and the author's own user row in one transaction and returns the new post's
    ''' GUID string; the summed row counts are not part of the return value.
    ''' </summary>
    Public Function InsertBoard(ByVal userContext As UserContextData _
                                , ByVal title As String, ByVal contents As String, ByVal jimushoNameAddKbn As Boolean _
                                ) As String

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim trans As System.Data.SqlClient.SqlTransaction = Nothing

        Dim boardDac As New MessageBoardDac
        Dim boardUserDac As New MessageBoardUserDac
        Dim result As Integer = 0
        Dim messageBoardGUID As String = ""
        Dim ds As DataSet = Nothing

        Try
            cn = Connection.Create("Pap05DB")
            cn.Open()
            trans = cn.BeginTransaction
            ' When IsOver100Data reports true, the oldest post's board row and user rows are
            ' deleted inside the same transaction before the insert, so a later failure rolls that
            ' removal back too.
            If boardDac.IsOver100Data(userContext.JimushoID, cn, trans, 0) Then
                Dim boardGUId As String = boardDac.GetOldestMessageBoardGUID(userContext.JimushoID, cn, trans, 0)
                result += boardDac.DeleteInfo(userContext.JimushoID, boardGUId, cn, trans, 0)
                result += boardUserDac.DeleteInfoGuid(userContext.JimushoID, boardGUId, cn, trans, 0)
            End If

            ' The GUID is made here so one value can key both the board row and the author's user
            ' row.
            messageBoardGUID = System.Guid.NewGuid.ToString

            result += boardDac.InsertInfo(userContext.JimushoID, messageBoardGUID, userContext.User.UserID, title, contents, jimushoNameAddKbn, cn, trans, 0)
            ds = New DataSet
            ds.Tables.Add("MessageBoardUser")
            ds.Tables("MessageBoardUser").Columns.Add("JimushoID", GetType(System.String))
            ds.Tables("MessageBoardUser").Columns.Add("MessageBoardGUID", GetType(System.String))
            ds.Tables("MessageBoardUser").Columns.Add("UserID", GetType(System.String))
            ds.Tables("MessageBoardUser").Columns.Add("KidokuKbn", GetType(System.Boolean))
            ' The author is recorded against the new post with KidokuKbn True; the Object array
            ' must follow the column order added above.
            ds.Tables("MessageBoardUser").Rows.Add(New Object() {userContext.JimushoID, messageBoardGUID, userContext.User.UserID, True})

            ' The fourth argument is False here, whereas UpdateUser passes True.
            result += boardUserDac.InsertInfo(userContext.JimushoID, userContext.User.UserID, ds, False, cn, trans, 0)

            trans.Commit()
        Catch ex As Exception
            ' trans is still Nothing if the failure happened before BeginTransaction, so rollback
            ' runs only for a started transaction.
            If Not trans Is Nothing Then
                trans.Rollback()
            End If
            ' After rollback the exception goes on to the caller, so no GUID is returned for a
            ' failed insert.
            Throw ex
        Finally
            ' Cleanup runs on success and failure alike; the transaction is disposed before the
            ' connection is closed.
            If Not trans Is Nothing Then
                trans.Dispose()
            End If
            If Not cn Is Nothing Then
                cn.Close()
                cn.Dispose()
            End If
        End Try

        Return messageBoardGUID
    End Function

    ''' <summary>
    ''' Updates the post's title and contents and calls ChangeMidoku for the same GUID in one
    ''' transaction, returning the sum of both DAC results.
    ''' </summary>
    Public Function UpdateBoard(ByVal userContext As UserContextData _
                                 , ByVal MessageBoardGUID As String _
                                 , ByVal title As String, ByVal contents As String, ByVal jimushoNameAddKbn As Boolean _
                                 ) As Integer

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim trans As System.Data.SqlClient.SqlTransaction = Nothing

        Dim boardDac As New MessageBoardDac
        Dim boardUserDac As New MessageBoardUserDac
        Dim result As Integer = 0


        Try
            cn = Connection.Create("Pap05DB")
            cn.Open()
            trans = cn.BeginTransaction

            result += boardDac.UpdateInfo(userContext.JimushoID, MessageBoardGUID, userContext.User.UserID, title, contents, jimushoNameAddKbn, cn, trans, 0)
            result += boardUserDac.ChangeMidoku(userContext.JimushoID, userContext.User.UserID, MessageBoardGUID, cn, trans, 0)
            trans.Commit()
        Catch ex As Exception
            If Not trans Is Nothing Then
                trans.Rollback()
            End If
            Throw ex
        Finally
            If Not trans Is Nothing Then
                trans.Dispose()
            End If
            If Not cn Is Nothing Then
                cn.Close()
                cn.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Replaces the current user's rows as a set: the rows for that user ID are deleted, then the
    ''' rows in ds are inserted, and a failure in either step rolls both back so the old rows
    ''' remain.
    ''' </summary>
    Public Function UpdateUser(ByVal userContext As UserContextData, ByVal ds As DataSet) As Integer

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim trans As System.Data.SqlClient.SqlTransaction = Nothing

        Dim boardUserDac As New MessageBoardUserDac
        Dim result As Integer = 0


        Try
            cn = Connection.Create("Pap05DB")
            cn.Open()
            trans = cn.BeginTransaction

            ' Deleting comes first, so the insert starts from a user with no existing rows.
            result += boardUserDac.DeleteInfoUserID(userContext.JimushoID, userContext.User.UserID, cn, trans, 0)
            result += boardUserDac.InsertInfo(userContext.JimushoID, userContext.User.UserID, ds, True, cn, trans, 0)
            trans.Commit()
        Catch ex As Exception
            If Not trans Is Nothing Then
                trans.Rollback()
            End If
            Throw ex
        Finally
            If Not trans Is Nothing Then
                trans.Dispose()
            End If
            If Not cn Is Nothing Then
                cn.Close()
                cn.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Deletes every listed post together with its user rows; one failure rolls back the whole
    ''' list. An empty list commits an empty transaction and returns 0.
    ''' </summary>
    Public Function DeleteData(ByVal userContext As UserContextData, ByVal MessageBoardGUIDList As ArrayList) As Integer
        Dim boardDac As New MessageBoardDac
        Dim boardUserDac As New MessageBoardUserDac
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim trans As System.Data.SqlClient.SqlTransaction = Nothing
        Dim result As Integer = 0

        Try
            cn = Connection.Create("Pap05DB")
            cn.Open()
            trans = cn.BeginTransaction

            For Each MessageBoardGUID As String In MessageBoardGUIDList
                result += boardDac.DeleteInfo(userContext.JimushoID, MessageBoardGUID, cn, trans, 0)
                result += boardUserDac.DeleteInfoGuid(userContext.JimushoID, MessageBoardGUID, cn, trans, 0)
            Next

            trans.Commit()
        Catch ex As Exception
            If Not trans Is Nothing Then
                trans.Rollback()
            End If
            Throw ex
        Finally
            If Not trans Is Nothing Then
                trans.Dispose()
            End If
            If Not cn Is Nothing Then
                cn.Close()
                cn.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Uses currentUserID rather than the context user's ID, and relies on the caller to commit or
    ''' roll back the supplied transaction.
    ''' </summary>
    Public Function DeleteUser(ByVal userContext As UserContextData, ByVal currentUserID As String _
                                      , con As System.Data.SqlClient.SqlConnection, trans As System.Data.SqlClient.SqlTransaction) As Integer

        Dim boardUserDac As New MessageBoardUserDac
        Return boardUserDac.DeleteInfoUserID(userContext.JimushoID, currentUserID, con, trans, 0)

    End Function

    ''' <summary>
    ''' Like DeleteUser, this runs inside the caller's transaction and leaves commit and rollback to
    ''' the caller.
    ''' </summary>
    Public Function RenameUser(ByVal userContext As UserContextData, ByVal currentUserID As String _
                                      , ByVal afterUserID As String _
                                      , con As System.Data.SqlClient.SqlConnection, trans As System.Data.SqlClient.SqlTransaction) As Integer

        Dim boardUserDac As New MessageBoardUserDac
        Return boardUserDac.RenameUser(userContext.JimushoID, currentUserID, afterUserID, con, trans, 0)

    End Function

End Class
