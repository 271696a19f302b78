''' <summary>メッセージ (M_FwkMessageInfo。全事務所共通)。ID がなければ Nothing。</summary>
Public Class MessageInfoDac

    ''' <summary>
    ''' Friend Shared, so MessageInfoDac2 uses the same lookup. Returns the first row for the ID, or
    ''' Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetRow(ByVal messageID As String) As DataRow
        Dim table As DataTable = Fill("Pap05DB", "MessageInfo", "SELECT * FROM M_FwkMessageInfo WHERE MessageID = @M", Nothing, Nothing, "@M", messageID).Tables(0)
        Return If(table.Rows.Count = 0, Nothing, table.Rows(0))
    End Function

    ''' <summary>
    ''' Copies the four columns that both message types share. MessageLevel is stored as a number
    ''' and cast to the enum.
    ''' </summary>
    Friend Shared Sub SetData(ByVal data As MessageInfoData, ByVal row As DataRow)
        data.MessageID = NStr(row("MessageID"))
        data.MessageTitle = NStr(row("MessageTitle"))
        data.MessageContents = NStr(row("MessageContents"))
        data.MessageLevel = CType(NInt(row("MessageLevel")), MessageLevel)
    End Sub

    Public Function GetMessageInfo(ByVal uc As UserContextData, ByVal messageID As String) As MessageInfoData
        Dim row As DataRow = GetRow(messageID)
        ' A missing ID gives Nothing rather than an empty object.
        If row Is Nothing Then Return Nothing
        Dim data As New MessageInfoData
        SetData(data, row)
        Return data
    End Function

End Class

''' <summary>HTML 表示やボタン文字列を持つメッセージ (M_FwkMessageInfo)</summary>
Public Class MessageInfoDac2

    Public Function GetMessageInfo(ByVal uc As UserContextData, ByVal messageID As String) As MessageInfoData2
        Dim row As DataRow = MessageInfoDac.GetRow(messageID)
        If row Is Nothing Then Return Nothing
        ' Fills the fields only MessageInfoData2 has. OutputSize and ButtonInitFocus are stored as
        ' numbers and cast to their enums.
        Dim data As New MessageInfoData2 With {
            .MessageIsHTML = NBool(row("MessageIsHTML")), .OutputSize = CType(NInt(row("OutputSize")), OutputSize),
            .ButtonInitFocus = CType(NInt(row("ButtonInitFocus")), MessageButtonInitFocus),
            .CustomBottomText1 = NStr(row("CustomBottomText1")), .CustomBottomText2 = NStr(row("CustomBottomText2")),
            .CustomBottomText3 = NStr(row("CustomBottomText3")), .CustomBottomText4 = NStr(row("CustomBottomText4"))}
        ' SetData takes MessageInfoData, so MessageInfoData2 must convert to it. This call fills
        ' the four shared fields.
        MessageInfoDac.SetData(data, row)
        Return data
    End Function

End Class

''' <summary>伝言板 (T_FwkMessageBoard)。既読はユーザごとに T_FwkMessageBoardUser が持つ。</summary>
Public Class MessageBoardDac

    Private Const Db As String = "Pap05DB"

    ''' <summary>ユーザから見た伝言 (表 "MessageBoard"。KidokuKbn は既読、New は未読なら "NEW")。forStatusBar なら未読だけ。</summary>
    Public Function SelectInfo(ByVal jimushoID As String, ByVal userID As String, ByVal forStatusBar As Boolean) As DataSet
        ' Restricting the join to @U inside the ON clause keeps every message of the office, even
        ' those the user has no read row for. Rows are sorted newest first.
        Dim ds As DataSet = Fill(Db, "MessageBoard",
            "SELECT b.JimushoID, b.MessageBoardGUID, b.UserID, b.Title, b.JimushoUserContents, b.KomonsakiUserContents, b.JimushoNameAddKbn, b.EntryDate, u.KidokuKbn" &
            " FROM T_FwkMessageBoard b LEFT JOIN T_FwkMessageBoardUser u ON u.JimushoID = b.JimushoID AND u.MessageBoardGUID = b.MessageBoardGUID AND u.UserID = @U" &
            " WHERE b.JimushoID = @J ORDER BY b.EntryDate DESC", Nothing, Nothing, "@U", userID, "@J", jimushoID)
        Dim table As DataTable = ds.Tables(0)
        ' The loop below writes a Boolean into this joined column, so it must be writable.
        table.Columns("KidokuKbn").ReadOnly = False
        table.Columns.Add("New", GetType(String))
        ' Select() returns a separate array, so removing rows from table.Rows inside the loop does
        ' not disturb the loop.
        For Each row As DataRow In table.Select()
            row("KidokuKbn") = NBool(row("KidokuKbn"))
            ' A read message gets "" and an unread one gets "NEW". For the status bar, read rows
            ' are then removed, leaving only the "NEW" ones.
            row("New") = If(CBool(row("KidokuKbn")), "", "NEW")
            If forStatusBar AndAlso CBool(row("KidokuKbn")) Then table.Rows.Remove(row)
        Next
        ' Marks the rewritten values as unchanged, so the returned DataSet has no pending edits.
        table.AcceptChanges()
        Return ds
    End Function

    Public Function IsOver100Data(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Boolean
        ' True at 100 or more messages: 99 gives False and 100 gives True.
        Return NInt(Scalar(Db, "SELECT COUNT(*) FROM T_FwkMessageBoard WHERE JimushoID = @J", con, tran, "@J", jimushoID)) >= 100
    End Function

    Public Function GetOldestMessageBoardGUID(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As String
        ' The oldest message by EntryDate.
        Return NStr(Scalar(Db, "SELECT TOP 1 MessageBoardGUID FROM T_FwkMessageBoard WHERE JimushoID = @J ORDER BY EntryDate", con, tran, "@J", jimushoID))
    End Function

    ''' <summary>顧問先ユーザ向けの本文。jimushoNameAddKbn なら事務所名を頭に付ける。</summary>
    Private Shared Function KomonsakiContents(ByVal jimushoID As String, ByVal contents As String, ByVal jimushoNameAddKbn As Boolean,
                                              ByVal con As SqlConnection, ByVal tran As SqlTransaction) As String
        ' Without the flag, 顧問先 users see the same text as office users.
        If Not jimushoNameAddKbn Then Return contents
        ' Puts the office name, then a line break, then the text.
        Return NStr(Scalar(Db, "SELECT JimushoName FROM M_CmmJimushoInfo WHERE JimushoID = @J", con, tran, "@J", jimushoID)) & vbCrLf & contents
    End Function

    Public Function InsertInfo(ByVal jimushoID As String, ByVal guid As String, ByVal userID As String, ByVal title As String, ByVal contents As String,
                               ByVal jimushoNameAddKbn As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' One @N supplies both EntryDate and UpdateTime, so the two are equal on insert.
        ' KomonsakiUserContents is worked out from the same contents.
        Return Exec(Db, "INSERT INTO T_FwkMessageBoard (JimushoID, MessageBoardGUID, UserID, Title, JimushoUserContents, KomonsakiUserContents, JimushoNameAddKbn, EntryDate, UpdateTime)" &
                    " VALUES (@J, @G, @U, @T, @C, @KC, @A, @N, @N)", con, tran, "@J", jimushoID, "@G", guid, "@U", userID, "@T", title, "@C", contents,
                    "@KC", KomonsakiContents(jimushoID, contents, jimushoNameAddKbn, con, tran), "@A", jimushoNameAddKbn, "@N", Now)
    End Function

    Public Function UpdateInfo(ByVal jimushoID As String, ByVal guid As String, ByVal userID As String, ByVal title As String, ByVal contents As String,
                               ByVal jimushoNameAddKbn As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' EntryDate is kept. KomonsakiUserContents is worked out again, so a changed text or flag
        ' also changes the 顧問先 version.
        Return Exec(Db, "UPDATE T_FwkMessageBoard SET UserID = @U, Title = @T, JimushoUserContents = @C, KomonsakiUserContents = @KC, JimushoNameAddKbn = @A, UpdateTime = @N" &
                    " WHERE JimushoID = @J AND MessageBoardGUID = @G", con, tran, "@U", userID, "@T", title, "@C", contents,
                    "@KC", KomonsakiContents(jimushoID, contents, jimushoNameAddKbn, con, tran), "@A", jimushoNameAddKbn, "@N", Now, "@J", jimushoID, "@G", guid)
    End Function

    Public Function DeleteInfo(ByVal jimushoID As String, ByVal guid As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' Deletes only the message. Its per-user read rows are deleted by
        ' MessageBoardUserDac.DeleteInfoGuid.
        Return Exec(Db, "DELETE FROM T_FwkMessageBoard WHERE JimushoID = @J AND MessageBoardGUID = @G", con, tran, "@J", jimushoID, "@G", guid)
    End Function

End Class

''' <summary>伝言のユーザごとの既読 (T_FwkMessageBoardUser)</summary>
Public Class MessageBoardUserDac

    Private Const Db As String = "Pap05DB"

    ''' <summary>表 "MessageBoardUser" の各行 (MessageBoardGUID, KidokuKbn) を userID の既読として登録する</summary>
    Public Function InsertInfo(ByVal jimushoID As String, ByVal userID As String, ByVal ds As DataSet, ByVal isUpdateUser As Boolean,
                               ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        Dim count As Integer = 0
        ' One insert per row of the "MessageBoardUser" table. count adds up the row counts that
        ' Exec returns.
        For Each row As DataRow In ds.Tables("MessageBoardUser").Rows
            count += Exec(Db, "INSERT INTO T_FwkMessageBoardUser (JimushoID, MessageBoardGUID, UserID, KidokuKbn) VALUES (@J, @G, @U, @K)", con, tran,
                          "@J", jimushoID, "@G", NStr(row("MessageBoardGUID")), "@U", userID, "@K", NBool(row("KidokuKbn")))
        Next
        Return count
    End Function

    Public Function DeleteInfoGuid(ByVal jimushoID As String, ByVal guid As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' Deletes every user's read row for one message, as a pair to MessageBoardDac.DeleteInfo.
        Return Exec(Db, "DELETE FROM T_FwkMessageBoardUser WHERE JimushoID = @J AND MessageBoardGUID = @G", con, tran, "@J", jimushoID, "@G", guid)
    End Function

    Public Function DeleteInfoUserID(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' Deletes all read rows of one user in the office.
        Return Exec(Db, "DELETE FROM T_FwkMessageBoardUser WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID)
    End Function

    ''' <summary>書き換えた伝言を、書いたユーザ以外には未読に戻す</summary>
    Public Function ChangeMidoku(ByVal jimushoID As String, ByVal userID As String, ByVal guid As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 Optional ByVal timeout As Integer = 0) As Integer
        ' Rows of users other than the writer become unread, while the writer's row keeps its
        ' state. Users with no row are not touched by this statement.
        Return Exec(Db, "UPDATE T_FwkMessageBoardUser SET KidokuKbn = 0 WHERE JimushoID = @J AND MessageBoardGUID = @G AND UserID <> @U", con, tran,
                    "@J", jimushoID, "@G", guid, "@U", userID)
    End Function

    Public Function RenameUser(ByVal jimushoID As String, ByVal oldUserID As String, ByVal newUserID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                               Optional ByVal timeout As Integer = 0) As Integer
        ' Moves read rows from oldUserID to newUserID within the office.
        Return Exec(Db, "UPDATE T_FwkMessageBoardUser SET UserID = @N WHERE JimushoID = @J AND UserID = @O", con, tran, "@N", newUserID, "@J", jimushoID, "@O", oldUserID)
    End Function

End Class

''' <summary>ユーザごとのサイドメニュー (M_CmmSideMenuInfo)</summary>
Public Class FwkCmmSideMenuInfoDac

    Public Function UpdateUserID(ByVal jimushoID As String, ByVal oldUserID As String, ByVal newUserID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 ByVal timeout As Integer, ByVal updater As String) As Integer
        ' Also stamps UpdateUserID with updater.
        Return Exec("Pap05DB", "UPDATE M_CmmSideMenuInfo SET UserID = @N, UpdateUserID = @X WHERE JimushoID = @J AND UserID = @O", con, tran,
                    "@N", newUserID, "@X", updater, "@J", jimushoID, "@O", oldUserID)
    End Function

    Public Function DeleteInfo(ByVal jimushoID As String, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer
        ' Deletes every side-menu row of one user in the office.
        Return Exec("Pap05DB", "DELETE FROM M_CmmSideMenuInfo WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", jimushoID, "@U", userID)
    End Function

End Class
