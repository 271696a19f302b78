Imports System.Windows.Forms
Imports Jalnorex.EpapCloud.EpapWebapi.Model
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The subsystem password, maintenance notice, notice screen and login group dialogs.</summary>
    Public Class SystemDialogTests
        Inherits DialogTestBase

        <Fact>
        Public Sub AWrongSubsystemPasswordIsRefusedAndTheDialogStaysUntilTheRightOne()
            Dim uc As UserContextData = Context()
            ' Clears stale rows so that exactly one password row exists for the office.
            RunSql("Pap05DB", "DELETE FROM T_FwkSubSystemPassword WHERE JimushoID = 'Jalnorex00'")
            ' The stored password is 'abc', and the row also carries the user name that the
            ' dialog's label is expected to show.
            RunSql("Pap05DB", "INSERT INTO T_FwkSubSystemPassword (JimushoID, KomonsakiID, SubSystemID, Password, UserID, UserName) VALUES ('Jalnorex00', '00001', 'Nen', 'abc', 'u1', N'事務所 太郎')")
            Dim owner As FormBase = OwnerForm(uc)
            Dim refusal As String = Nothing, lastUser As String = Nothing
            Try
                WhenShown(Of frmFwkSubSystemPassword)(Sub(f)
                                                          ' The label is read before any input and must show
                                                          ' the name stored with the password.
                                                          lastUser = Find(Of Control)(f, "lblUserName").Text
                                                          ' This password is wrong, so the dialog must refuse
                                                          ' it and stay open.
                                                          Find(Of Control)(f, "txtPassword").Text = "xyz"
                                                          Click(f, "btnOK")
                                                      End Sub)
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    refusal = MessageText(f)
                                                    Click(f, "btnOK")
                                                End Sub)
                ' The same dialog then takes the right password, and only now does ShowDialog
                ' return OK.
                WhenShown(Of frmFwkSubSystemPassword)(Sub(f)
                                                          Find(Of Control)(f, "txtPassword").Text = "abc"
                                                          Click(f, "btnOK")
                                                      End Sub)
                Assert.Equal(DialogResult.OK, FormController.Instance.ShowDialog(New frmFwkSubSystemPassword, owner))
                Assert.True(AllStepsRan())
                Assert.Equal("パスワードが正しくありません。", refusal)
                Assert.Equal("事務所 太郎", lastUser)
            Finally
                owner.Dispose()
                ' The password rows are removed again even if an assertion failed.
                RunSql("Pap05DB", "DELETE FROM T_FwkSubSystemPassword WHERE JimushoID = 'Jalnorex00'")
            End Try
        End Sub

        ''' <summary>The tool's cloud login (003) goes on through a forecast maintenance, and not while one runs.</summary>
        <Fact>
        Public Sub TheScanSnapLoginMayContinueBeforeAMaintenanceButNotDuringIt()
            ' Builds a maintenance dialog for the given status with fixed start and end times and
            ' 30 minutes remaining, shows it and returns its result. Using disposes the dialog
            ' afterwards.
            Dim ask = Function(status As MaintenanceModel.MaintenanceStatus) As DialogResult
                          Using f As New frmFwkMaintenance With {.UseForceClose = False, .Caller = frmFwkMaintenance.CallerType.ScanSnapCloudCooperation,
                                                                 .MaintenanceInfo = New MaintenanceModel With {.ReturnCode = "00", .Status = status, .StartDate = "2030/01/01 22:00", .EndDate = "2030/01/02 06:00", .RemainingTime = 30}}
                              Return f.ShowDialog()
                          End Using
                      End Function
            ' During a forecast maintenance the continue button is offered, and pressing it gives
            ' OK.
            WhenShown(Of frmFwkMaintenance)(Sub(f) Click(f, "btnContinue"))
            Assert.Equal(DialogResult.OK, ask(MaintenanceModel.MaintenanceStatus.ForecastMaintenance))
            ' The flag starts as True, so the later assertion of False proves that the handler
            ' really read the button's visibility.
            Dim continueShown As Boolean = True
            WhenShown(Of frmFwkMaintenance)(Sub(f)
                                                continueShown = Find(Of Control)(f, "btnContinue").Visible
                                                Click(f, "btnClose")
                                            End Sub)
            ' While maintenance runs only closing is possible, which gives Cancel.
            Assert.Equal(DialogResult.Cancel, ask(MaintenanceModel.MaintenanceStatus.RealTimeMaintenance))
            Assert.True(AllStepsRan())
            Assert.False(continueShown)
        End Sub

        <Fact>
        Public Sub TheNoticeScreenListsTheNewDownloadsAndCanOpenTheNews()
            Dim uc As UserContextData = Context()
            ' Columns added by name alone are string columns, so the False and the dates are
            ' stored as text.
            Dim dwld As New DataTable
            For Each c As String In {"ReadKbn", "NoticeKbn", "NoticeID", "Contents", "UpdateTime", "PublicDate"}
                dwld.Columns.Add(c)
            Next
            ' A single unread entry. The listed text is expected to carry its date followed by its
            ' contents.
            dwld.Rows.Add(False, "01", "N1", "新しいモジュールがあります。", "2030/01/01", "2030/01/01")
            Dim listed As String = Nothing
            WhenShown(Of frmFwkUpdateInfo)(Sub(f)
                                               listed = Find(Of Control)(f, "txtInfo").Text
                                               ' Opening the news ends the dialog with OK and sets
                                               ' IsNewsOpen.
                                               Click(f, "btnNews")
                                           End Sub)
            Using f As New frmFwkUpdateInfo With {.UserID = "u1", .UserContext = uc, .DwldInfo = dwld}
                Assert.Equal(DialogResult.OK, f.ShowDialog())
                Assert.True(f.IsNewsOpen)
            End Using
            Assert.True(AllStepsRan())
            ' Contains is used because the text box may hold more than this one line.
            Assert.Contains("2030/01/01 新しいモジュールがあります。", listed)
        End Sub

        <Fact>
        Public Sub TheLoginGroupListFiltersByTextAndAsksForARowWhenNoneIsLeft()
            ' Two groups, with G001 also set as the default, so a later choice of G002 can only
            ' come from the search.
            Dim groups As New List(Of GroupModel) From {
                New GroupModel With {.GroupID = "G001", .GroupName = "サンプル商事", .GroupNameRuby = "サンプルショウジ", .EnterpriseKbn = "0", .ClosingMonth = "3"},
                New GroupModel With {.GroupID = "G002", .GroupName = "テスト工業", .GroupNameRuby = "テストコウギョウ", .EnterpriseKbn = "0", .ClosingMonth = "12"}}
            Dim asked As String = Nothing
            WhenShown(Of frmFwkLoginGroupSelect)(Sub(f)
                                                     ' This term matches neither group and leaves the
                                                     ' list empty.
                                                     Find(Of Control)(f, "txtSearch").Text = "該当なし"
                                                     ' With no row left, OK asks for a row instead of
                                                     ' closing the dialog.
                                                     Click(f, "btnOK")
                                                 End Sub)
            WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                asked = MessageText(f)
                                                Click(f, "btnOK")
                                            End Sub)
            WhenShown(Of frmFwkLoginGroupSelect)(Sub(f)
                                                     ' width- and kana-insensitive: ｺｳｷﾞｮｳ finds テストコウギョウ
                                                     Find(Of Control)(f, "txtSearch").Text = "ｺｳｷﾞｮｳ"
                                                     Click(f, "btnOK")
                                                 End Sub)
            Using f As New frmFwkLoginGroupSelect With {.LoginGroupList = groups, .DefaultGroupID = "G001"}
                Assert.Equal(DialogResult.OK, f.ShowDialog())
                ' G002 is the only group left after the second search, so OK picks it even though
                ' G001 is the default.
                Assert.Equal("G002", f.SelectedLoginGroup.GroupID)
            End Using
            Assert.True(AllStepsRan())
            Assert.Equal("データを選択してください。", asked)
        End Sub


        <Fact>
        Public Sub ThePermissionNoticeClosesOnItsButton()
            WhenShown(Of frmFwkUserNotPermission)(Sub(f) Click(f, "btnClose"))
            Using f As New frmFwkUserNotPermission
                ' Closing with the button gives Cancel.
                Assert.Equal(DialogResult.Cancel, f.ShowDialog())
            End Using
            Assert.True(AllStepsRan())
        End Sub

    End Class

End Namespace
