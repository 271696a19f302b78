''' <summary>顧問先の連携 (M_CmmKomonsakiRenkei。KomonsakiRenkeiStatus "0" 未入力 / "1" 完了)</summary>
Public Class KomonsakiRenkeiDac

    ''' <summary>
    ''' Connection name that every Fill and Exec in this class is given, so each read and write of
    ''' M_CmmKomonsakiRenkei goes to the same database.
    ''' </summary>
    Private Const Db As String = "Pap05DB"

    ''' <summary>
    ''' Returns the link row for one 顧問先 of one office in a table named "Table". If no row matches
    ''' both IDs, the table is empty.
    ''' </summary>
    Public Function GetKomonsakiRenkeiInfo(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                           Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill(Db, "Table", "SELECT * FROM M_CmmKomonsakiRenkei WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID)
    End Function

    ''' <summary>
    ''' Returns every link row of the office, sorted by KomonsakiID so the list always comes back in
    ''' the same order.
    ''' </summary>
    Public Function GetKomonsakiRenkeiList(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        Return Fill(Db, "Table", "SELECT * FROM M_CmmKomonsakiRenkei WHERE JimushoID = @J ORDER BY KomonsakiID", con, tran, "@J", jimushoID)
    End Function

    Private Shared Function Args(ByVal jimushoID As String, ByVal data As KomonsakiRenkeiData) As Object()
        Return {"@J", jimushoID, "@K", data.KomonsakiID, "@C", data.YurikagoClientNo, "@S", CInt(data.KomonsakiRenkeiStatus).ToString(),
                "@U", CInt(data.UpdateKbn).ToString(), "@T", If(data.IsUpdateTime, CObj(Now), Nothing)}
    End Function

    ''' <summary>
    ''' Adds a new link row. Its values come from Args, so the columns are filled exactly as
    ''' SetKomonsakiRenkeiKbn would write them.
    ''' </summary>
    Public Sub InsertKomonsakiRenkeiKbn(ByVal jimushoID As String, ByVal data As KomonsakiRenkeiData, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                        Optional ByVal timeout As Integer = 0)
        Exec(Db, "INSERT INTO M_CmmKomonsakiRenkei (JimushoID, KomonsakiID, YurikagoClientNo, KomonsakiRenkeiStatus, UpdateKbn, UpdateTime) VALUES (@J, @K, @C, @S, @U, @T)",
             con, tran, Args(jimushoID, data))
    End Sub

    ''' <summary>連携を書き換える (IsUpdateTime でなければ更新日時はそのまま)</summary>
    Public Sub SetKomonsakiRenkeiKbn(ByVal jimushoID As String, ByVal data As KomonsakiRenkeiData, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                     Optional ByVal timeout As Integer = 0)
        ' ISNULL(@T, UpdateTime) keeps the stored time when Args sent Nothing for @T. Every other
        ' column is always overwritten. If the office and 顧問先 pair has no row, no row changes.
        Exec(Db, "UPDATE M_CmmKomonsakiRenkei SET YurikagoClientNo = @C, KomonsakiRenkeiStatus = @S, UpdateKbn = @U, UpdateTime = ISNULL(@T, UpdateTime)" &
             " WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, Args(jimushoID, data))
    End Sub

    ''' <summary>
    ''' Deletes only the row for this one 顧問先 in this office.
    ''' </summary>
    Public Sub DeleteKomonsakiRenkeiKbn(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                        Optional ByVal timeout As Integer = 0)
        Exec(Db, "DELETE FROM M_CmmKomonsakiRenkei WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID)
    End Sub

    ''' <summary>
    ''' Moves the link row from oldID to newID within one office.
    ''' YurikagoJournalDac.UpdateKomonsakiID does the same for the journal, and passing the same con
    ''' and tran to both makes the two renames commit or roll back together.
    ''' </summary>
    Public Sub UpdateKomonsakiID(ByVal jimushoID As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 Optional ByVal timeout As Integer = 0)
        Exec(Db, "UPDATE M_CmmKomonsakiRenkei SET KomonsakiID = @N WHERE JimushoID = @J AND KomonsakiID = @O", con, tran, "@N", newID, "@J", jimushoID, "@O", oldID)
    End Sub

End Class

''' <summary>
''' ゆりかごへ送る顧問先の更新履歴 (T_FwkYurikagoJournal)。自動更新は、印を付けた行 (AutoUpdateFlg) を読み、送ったあと消す。
''' </summary>
Public Class YurikagoJournalDac

    Private Const Db As String = "Pap05DB"

    Public Sub SetJournalForAutoUpdate(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' First step of the automatic update: marks every journal row the office has at this
        ' moment. Rows added after this call are not marked by it, so the read and delete that
        ' follow cover only the marked set.
        Exec(Db, "UPDATE T_FwkYurikagoJournal SET AutoUpdateFlg = 1 WHERE JimushoID = @J", con, tran, "@J", jimushoID)
    End Sub

    Public Function GetJournalForAutoUpdate(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        ' Reads only the marked rows, in JournalID order.
        Return Fill(Db, "Table", "SELECT * FROM T_FwkYurikagoJournal WHERE JimushoID = @J AND AutoUpdateFlg = 1 ORDER BY JournalID", con, tran, "@J", jimushoID)
    End Function

    Public Sub ClearJournalForAutoUpdate(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' Deletes exactly the marked set that GetJournalForAutoUpdate read. Unmarked rows,
        ' including rows written since SetJournalForAutoUpdate, are kept for the next run.
        Exec(Db, "DELETE FROM T_FwkYurikagoJournal WHERE JimushoID = @J AND AutoUpdateFlg = 1", con, tran, "@J", jimushoID)
    End Sub

    ''' <summary>履歴が空になったら番号を1から振り直す</summary>
    Public Sub ClearIdentity(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' The check looks at the whole table, not only this office, so jimushoID does not change
        ' the outcome. The identity is reseeded only when no office has a journal row left;
        ' reseeding to 0 makes the next JournalID 1.
        If Not Exists(Db, "SELECT 1 FROM T_FwkYurikagoJournal", con, tran) Then
            Exec(Db, "DBCC CHECKIDENT ('T_FwkYurikagoJournal', RESEED, 0)", con, tran)
        End If
    End Sub

    Public Sub ClearJournal(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' Deletes every journal row of one 顧問先, whether it is marked or not.
        Exec(Db, "DELETE FROM T_FwkYurikagoJournal WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID)
    End Sub

    Public Sub UpdateKomonsakiID(ByVal jimushoID As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 Optional ByVal timeout As Integer = 0)
        ' Renames the 顧問先 in all of its journal rows, to match
        ' KomonsakiRenkeiDac.UpdateKomonsakiID.
        Exec(Db, "UPDATE T_FwkYurikagoJournal SET KomonsakiID = @N WHERE JimushoID = @J AND KomonsakiID = @O", con, tran, "@N", newID, "@J", jimushoID, "@O", oldID)
    End Sub

End Class

''' <summary>事務所と顧問先の証憑イメージ (M_CmmJimushoShohyo, M_CmmKomonsakiShohyo の ShohyoImage)</summary>
Public Class ShohyoDac

    Private Const Db As String = "Pap05DB"
    ''' <summary>
    ''' Shared FROM/WHERE tail, so the select and the delete of the office image target the same
    ''' rows. It starts with a space because it is appended straight after "SELECT ShohyoImage" or
    ''' "DELETE".
    ''' </summary>
    Private Const Jimusho As String = " FROM M_CmmJimushoShohyo WHERE JimushoID = @J"
    ''' <summary>
    ''' Same tail for 顧問先 images. It is keyed on both the office and uc.Komonsaki.KomonsakiID.
    ''' </summary>
    Private Const Komonsaki As String = " FROM M_CmmKomonsakiShohyo WHERE JimushoID = @J AND KomonsakiID = @K"

    Public Function Select_JimushoShohyo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        ' Returns only the image column, in a table named after the source table.
        Return Fill(Db, "M_CmmJimushoShohyo", "SELECT ShohyoImage" & Jimusho, con, tran, "@J", uc.JimushoID)
    End Function

    Public Sub Delete_JimushoShohyo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' This class has no update method, so an image is replaced by calling this delete and then
        ' Insert_JimushoShohyo, on the same transaction if both should succeed or fail together.
        Exec(Db, "DELETE" & Jimusho, con, tran, "@J", uc.JimushoID)
    End Sub

    Public Sub Insert_JimushoShohyo(ByVal uc As UserContextData, ByVal image As Byte(), ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' The byte array is sent as parameter @I.
        Exec(Db, "INSERT INTO M_CmmJimushoShohyo (JimushoID, ShohyoImage) VALUES (@J, @I)", con, tran, "@J", uc.JimushoID, "@I", image)
    End Sub

    Public Function Select_KomonsakiShohyo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        ' The 顧問先 key comes from uc, so uc.Komonsaki must be set before any of the three 顧問先
        ' methods is called.
        Return Fill(Db, "M_CmmKomonsakiShohyo", "SELECT ShohyoImage" & Komonsaki, con, tran, "@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID)
    End Function

    Public Sub Delete_KomonsakiShohyo(ByVal uc As UserContextData, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        Exec(Db, "DELETE" & Komonsaki, con, tran, "@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID)
    End Sub

    Public Sub Insert_KomonsakiShohyo(ByVal uc As UserContextData, ByVal image As Byte(), ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0)
        ' The key values match the Komonsaki tail above, so a row inserted here is the row that
        ' Select and Delete find.
        Exec(Db, "INSERT INTO M_CmmKomonsakiShohyo (JimushoID, KomonsakiID, ShohyoImage) VALUES (@J, @K, @I)", con, tran, "@J", uc.JimushoID, "@K", uc.Komonsaki.KomonsakiID, "@I", image)
    End Sub

End Class
