Imports System.Linq
Imports System.IO
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The office notice board and its edit dialog, and the remote-assistance invitation dialogs.</summary>
    Public Class OfficeDialogTests
        Inherits DialogTestBase

        ''' <summary>Three notices of the office, the second one already read by u1.</summary>
        Private Shared Sub SeedBoard()
            ' Clearing first keeps the seed repeatable when an earlier run left rows behind. Every
            ' seeded row uses office 'Jalnorex00', the same key the cleanup deletes by.
            ClearBoard()
            ' Three notices, g1, g2 and g3, share one office and one user and differ only in
            ' title, contents and EntryDate. The tests below tell them apart by title alone.
            RunSql("Pap05DB", "INSERT INTO T_FwkMessageBoard (JimushoID, MessageBoardGUID, UserID, Title, JimushoUserContents, KomonsakiUserContents, JimushoNameAddKbn, EntryDate) VALUES " &
                "('Jalnorex00', 'g1', 'u1', N'会議', N'10時から', N'10時から', 0, '2030-01-01'), " &
                "('Jalnorex00', 'g2', 'u1', N'既読の伝言', N'済み', N'済み', 0, '2030-01-02'), " &
                "('Jalnorex00', 'g3', 'u1', N'休業日', N'年末年始', N'年末年始', 0, '2030-01-03')")
            ' Only g2 gets a row in the user table, so the list expected later holds the titles of
            ' g1 and g3 but never that of g2.
            RunSql("Pap05DB", "INSERT INTO T_FwkMessageBoardUser (JimushoID, MessageBoardGUID, UserID, KidokuKbn) VALUES ('Jalnorex00', 'g2', 'u1', 1)")
        End Sub

        Private Shared Sub ClearBoard()
            ' The per-user rows are deleted before the notices they refer to.
            RunSql("Pap05DB", "DELETE FROM T_FwkMessageBoardUser WHERE JimushoID = 'Jalnorex00'")
            RunSql("Pap05DB", "DELETE FROM T_FwkMessageBoard WHERE JimushoID = 'Jalnorex00'")
        End Sub

        ''' <summary>
        ''' Reads column 3 of every row of the board sheet and joins the values with commas, so the
        ''' whole visible list can be compared as one string. An empty sheet gives an empty string.
        ''' </summary>
        Private Shared Function Titles(ByVal f As Form) As String
            Dim sheet As GrapeCity.Win.ElTabelle.Sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "shtMessageBoard")
            Return String.Join(",", Enumerable.Range(0, sheet.MaxRows).Select(Function(r) CStr(sheet(3, r).Value)))
        End Function

        <Fact>
        Public Sub TheBoardListsTheUnreadNoticesAndRegistersANewOneOnlyWithATitle()
            Dim uc As UserContextData = Context()
            SeedBoard()
            Dim owner As FormBase = OwnerForm(uc)
            Dim before As String = Nothing, after As String = Nothing, refusal As String = Nothing
            Try
                ' The steps are queued in the order the screens are expected to appear: the board,
                ' the editor with only a body, the refusal, the editor again with a title, then
                ' the reloaded board.
                WhenShown(Of frmFwkMessageBoard)(Sub(f)
                                                     before = Titles(f)
                                                     Click(f, "btnRegistry")
                                                 End Sub)
                WhenShown(Of frmFwkMessageBoardEdit)(Sub(f)
                                                         ' Only the body is filled in, so the first OK must
                                                         ' be refused for the missing title and the editor
                                                         ' must come back.
                                                         Find(Of Control)(f, "txtContents").Text = "本文だけ"
                                                         Click(f, "btnOK")
                                                     End Sub)
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    refusal = MessageText(f)
                                                    Click(f, "btnOK")
                                                End Sub)
                WhenShown(Of frmFwkMessageBoardEdit)(Sub(f)
                                                         Find(Of Control)(f, "txtTitle").Text = "t1"
                                                         Click(f, "btnOK")
                                                     End Sub)
                WhenShown(Of frmFwkMessageBoard)(Sub(f)
                                                     after = Titles(f)
                                                     Click(f, "btnClose")
                                                 End Sub)
                ' ShowDialog blocks until the queued steps close the board. AllStepsRan then
                ' proves that each step met its dialog.
                FormController.Instance.ShowDialog(New frmFwkMessageBoard, owner)
                Assert.True(AllStepsRan())
                ' The expected order puts g3 before g1, the reverse of their EntryDate order, and
                ' leaves out g2.
                Assert.Equal("休業日,会議", before)
                Assert.Equal("タイトルを入力してください。", refusal)
                Assert.Equal("休業日,会議,t1", after)
                ' The body saved with t1 is the text typed before the refusal, since the second
                ' attempt set only the title.
                Assert.Equal("本文だけ", RunSql("Pap05DB", "SELECT JimushoUserContents FROM T_FwkMessageBoard WHERE Title = N't1'"))
            Finally
                ' Disposing the owner and clearing the board run even when an assertion fails, so
                ' the next test starts from an empty board.
                owner.Dispose()
                ClearBoard()
            End Try
        End Sub

        <Fact>
        Public Sub ANoticeIsDeletedAfterTheConfirmation()
            Dim uc As UserContextData = Context()
            SeedBoard()
            Dim owner As FormBase = OwnerForm(uc)
            Dim question As String = Nothing, after As String = Nothing
            Try
                WhenShown(Of frmFwkMessageBoard)(Sub(f)
                                                     Dim sheet As GrapeCity.Win.ElTabelle.Sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "shtMessageBoard")
                                                     ' With 休業日 on row 0 and 会議 on row 1, position (3, 1)
                                                     ' selects the title cell of g1, the notice the final
                                                     ' query expects to be gone.
                                                     sheet.ActivePosition = New GrapeCity.Win.ElTabelle.Position(3, 1)
                                                     Click(f, "btnDelete")
                                                 End Sub)
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    question = MessageText(f)
                                                    ' Only answering yes to the confirmation lets the
                                                    ' deletion go ahead.
                                                    Click(f, "btnYes")
                                                End Sub)
                WhenShown(Of frmFwkMessageBoard)(Sub(f)
                                                     after = Titles(f)
                                                     Click(f, "btnClose")
                                                 End Sub)
                FormController.Instance.ShowDialog(New frmFwkMessageBoard, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("選択した伝言を削除します。よろしいですか？", question)
                ' Only g3 remains: g1 was deleted and g2 stays hidden as before.
                Assert.Equal("休業日", after)
                ' A count of 0 for g1 shows that the row left the table, not just the list.
                Assert.Equal(0, CInt(RunSql("Pap05DB", "SELECT COUNT(*) FROM T_FwkMessageBoard WHERE MessageBoardGUID = 'g1'")))
            Finally
                owner.Dispose()
                ClearBoard()
            End Try
        End Sub

        <Fact>
        Public Sub AnInvitationPasswordShorterThanSixCharactersIsRefused()
            ' Nothing is seeded and no table is touched in this test.
            Dim owner As FormBase = OwnerForm(Context())
            Dim refusal As String = Nothing
            Try
                WhenShown(Of frmFwkInvitation)(Sub(f)
                                                   ' Three characters, fewer than the six the expected
                                                   ' refusal names.
                                                   Find(Of Control)(f, "txtPassWord").Text = "abc"
                                                   Click(f, "btnOK")
                                               End Sub)
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    refusal = MessageText(f)
                                                    Click(f, "btnOK")
                                                End Sub)
                ' After the refusal the invitation dialog is shown again, and cancelling it ends
                ' ShowDialog.
                WhenShown(Of frmFwkInvitation)(Sub(f) Click(f, "btnCancel"))
                FormController.Instance.ShowDialog(New frmFwkInvitation, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("パスワードは6文字以上で入力してください。", refusal)
            Finally
                owner.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub TheInvitationListOffersThePendingInvitationsAndDropsTheExpiredOnes()
            Dim uc As UserContextData = Context()
            ' The current registry value is kept so the finally block can put it back after the
            ' test points it at a temporary folder.
            Dim saved As String = RegUtil.GetSettingString("InstallPosition", "InstallInfo")
            ' A fresh random folder under the temp path, stored with a trailing separator, keeps
            ' the invitation files apart from anything else on the machine.
            Dim install As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
            Dim folder As String = Path.Combine(install, "RemoteCtrl")
            Directory.CreateDirectory(folder)
            ' Writes one invitation file named after the user, holding the id, "<user> san" as
            ' display name, the time limit in sortable form and an incident file path inside the
            ' same folder. For w1 the file is w1.XML and the shown name is "w1 san".
            Dim invitation = Sub(user As String, limit As Date)
                                 File.WriteAllText(Path.Combine(folder, user & ".XML"),
                                     "<NewDataSet><InvitationTable><userID>" & user & "</userID><userName>" & user & " san</userName><windowsAccount>" & user & "-pc</windowsAccount>" &
                                     "<timelimit>" & limit.ToString("yyyy-MM-ddTHH:mm:ss") & "</timelimit><incidentFile>" & Path.Combine(folder, user & ".msrcincident") & "</incidentFile></InvitationTable></NewDataSet>")
                             End Sub
            ' w1 expires an hour from now and must be listed. w2 expired an hour ago and must be
            ' dropped.
            invitation("w1", Now.AddHours(1))
            invitation("w2", Now.AddHours(-1))
            Dim owner As FormBase = OwnerForm(uc)
            Dim listed As String = Nothing
            Try
                RegUtil.SaveSettingString("InstallPosition", install, "InstallInfo")
                WhenShown(Of frmFwkInvitationList)(Sub(f)
                                                       Dim sheet As GrapeCity.Win.ElTabelle.MultiRowSheet = Find(Of GrapeCity.Win.ElTabelle.MultiRowSheet)(f, "shtStandByPerson")
                                                       ' Takes one entry per multi-row record, read from
                                                       ' its userName cell.
                                                       listed = String.Join(",", Enumerable.Range(0, sheet.MaxMRows).Select(Function(m) sheet(m, "userName").Text))
                                                       Click(f, "btnCancel")
                                                   End Sub)
                FormController.Instance.ShowDialog(New frmFwkInvitationList, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("w1 san", listed)
                ' The expired invitation's file is removed from disk, not merely left out of the
                ' list.
                Assert.False(File.Exists(Path.Combine(folder, "w2.XML")))
            Finally
                RegUtil.SaveSettingString("InstallPosition", saved, "InstallInfo")
                owner.Dispose()
                ' Recursively deletes the temporary folder with every file the test and the dialog
                ' left there.
                Directory.Delete(install, True)
            End Try
        End Sub

    End Class

End Namespace
