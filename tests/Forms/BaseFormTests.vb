Imports System.Linq
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>A client selection screen of a subsystem, listing the two seeded clients of 2024.</summary>
    Public Class TestClientSelect
        Inherits KomonsakiSelectBase
        ''' <summary>
        ''' On Load the list is filled in memory rather than from the database, using the columns
        ''' the base screen reads; the two clients have NaibuID 1 and 3.
        ''' </summary>
        Private Sub TestClientSelect_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            KomonsakiDataset = New DataSet
            Dim t As DataTable = KomonsakiDataset.Tables.Add("KomonsakiList")
            For Each c As String In {"KomonsakiID", "KomonsakiName", "NaibuID", "HojinKojinKbn", "GroupID", "FromBasicJigyoNendo", "ToBasicJigyoNendo", "FromJigyoNendo", "ToJigyoNendo", "FukusuJigyoKbn", "ParentKbn", "ParentNaibuID"}
                t.Columns.Add(c)
            Next
            t.Rows.Add("00001", "株式会社サンプル商事", 1, 1, 0, #1/1/2024#, #12/31/2024#, #1/1/2024#, #12/31/2024#, 0, 0, 0)
            t.Rows.Add("00002", "有限会社テスト工業", 3, 1, 0, #1/1/2024#, #12/31/2024#, #1/1/2024#, #12/31/2024#, 0, 0, 0)
            ' The same view is kept in KomonsakiDataview and bound to the sheet, so the rows shown
            ' are the rows a number chooses from.
            KomonsakiDataview = t.DefaultView
            shtKomonsakiList.DataSource = KomonsakiDataview
        End Sub
    End Class

    ''' <summary>A subsystem menu with two items; the second is not for client users.</summary>
    Public Class TestMenu
        Inherits MenuBase
        ''' <summary>
        ''' Each item appends its number, so the string shows which items ran and how many times.
        ''' </summary>
        Public Clicked As String = ""
        Public Sub New()
            Dim b1 As New JalnorexMenuButton With {.Name = "btnItem1", .MenuNumber = "01", .UseKomonsakiUser = True, .IsRemoteEnabled = True, .IsCloudEnabled = True, .Top = 40}
            ' Only item 2 has UseKomonsakiUser False, which is why it is disabled for the client
            ' user in the test.
            Dim b2 As New JalnorexMenuButton With {.Name = "btnItem2", .MenuNumber = "02", .UseKomonsakiUser = False, .IsRemoteEnabled = True, .IsCloudEnabled = True, .Top = 80}
            AddHandler b1.Click, Sub() Clicked &= "01"
            AddHandler b2.Click, Sub() Clicked &= "02"
            Controls.AddRange({b1, b2})
        End Sub
    End Class

    ''' <summary>The base screens a subsystem inherits: client selection and menu.</summary>
    Public Class BaseFormTests
        Inherits DialogTestBase

        <Fact>
        Public Sub AClientIsChosenByItsNumberUnlessItIsCheckedOutToMobile()
            Dim owner As FormBase = OwnerForm(Context())
            ' Checks out client 00001 to mobile for u1, so choosing it is refused; the Finally
            ' removes the record again.
            RunSql("Pap05DB", "DELETE FROM T_FwkMobileControl WHERE JimushoID = 'Jalnorex00'")
            RunSql("Pap05DB", "INSERT INTO T_FwkMobileControl (JimushoID, KomonsakiID, UserID, CheckOutTime) VALUES ('Jalnorex00', '00001', 'u1', '2030-01-01')")
            Dim refusal As String = Nothing
            Try
                ' Enters a number as a user would: the value goes into the box, then Enter is
                ' pressed.
                Dim typeNumber = Sub(f As TestClientSelect, number As Integer)
                                     Dim box As JalnorexNumericEditor = Find(Of JalnorexNumericEditor)(f, "txtKomonsakiSelect")
                                     box.Value = number
                                     PressKey(box, Keys.Enter)
                                 End Sub
                ' The steps run in order: choose 1, read and dismiss the refusal, then choose 2 on
                ' the same screen, which the step may act on again because the last step acted on
                ' the message box.
                WhenShown(Of TestClientSelect)(Sub(f) typeNumber(f, 1))
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    refusal = MessageText(f)
                                                    Click(f, "btnOK")
                                                End Sub)
                WhenShown(Of TestClientSelect)(Sub(f) typeNumber(f, 2))
                Dim dialog As New TestClientSelect
                ' ShowDialog returns only when the dialog closes, while the timer steps drive it
                ' meanwhile.
                Assert.Equal(DialogResult.OK, FormController.Instance.ShowDialog(dialog, owner))
                Assert.True(AllStepsRan())
                Assert.Equal("選択された顧問先は、現在モバイルで使用されています。", refusal)
                Assert.Equal(1, dialog.KomonsakiSelectCollection.Count)
                Dim chosen As UserContextData = dialog.KomonsakiSelectCollection.GetKomonsakiSelectData(0)
                Assert.Equal("00002", chosen.Komonsaki.KomonsakiID)
                Assert.Equal(3, chosen.Komonsaki.NaibuID)
                ' ShimebiMonth is not among the in-memory list's columns, so the selection fills
                ' it from elsewhere.
                Assert.Equal(12, chosen.Komonsaki.ShimebiMonth)
            Finally
                owner.Dispose()
                RunSql("Pap05DB", "DELETE FROM T_FwkMobileControl WHERE JimushoID = 'Jalnorex00'")
            End Try
        End Sub

        <Fact>
        Public Sub AMenuNumberRunsOnlyAnItemTheUserMayUse()
            ' With user k1 the menu enables btnItem1 and disables btnItem2, the item not meant for
            ' client users.
            Dim uc As UserContextData = Context("k1")
            uc.SubSystemID = "Cmm"
            Using menu As New TestMenu With {.UserContext = uc, .Name = "frmTestMenu", .FormID = "frmTestMenu", .HelpID = "frmTestMenu", .IsModalDialog = True}
                menu.Show()
                Application.DoEvents()
                Assert.True(menu.Controls.Find("btnItem1", True)(0).Enabled)
                Assert.False(menu.Controls.Find("btnItem2", True)(0).Enabled)
                Dim box As Control = Find(Of Control)(menu, "txtMenuOder")
                ' Number 1 runs item 1, 2 reaches the disabled item and 9 matches no item, so
                ' Clicked ends as "01" only.
                For Each number As String In {"1", "2", "9"}
                    box.Text = number
                    PressKey(box, Keys.Enter)
                Next
                Assert.Equal("01", menu.Clicked)
            End Using
        End Sub


        ''' <summary>A screen opened by name takes back the size it was closed at (positions are kept per screen and depth).</summary>
        <Fact>
        Public Sub AScreenReopensAtTheSizeItWasClosedAt()
            ' Called for its side effects: it sets the controller's context and opens the root
            ' screen the board hangs under.
            Context()
            Dim open = Function() As frmFwkMessageBoard
                           FormController.Instance.Open("frmFwkMessageBoard", FormController.Instance.RootNode.Form)
                           Application.DoEvents()
                           Return Application.OpenForms.OfType(Of frmFwkMessageBoard).Single()
                       End Function
            Dim board As frmFwkMessageBoard = open()
            ' Enlarged by 120 by 60 pixels, so the reopened size cannot match the default by
            ' chance.
            Dim size As New Size(board.Width + 120, board.Height + 60)
            board.Size = size
            Application.DoEvents()
            ' Closing the board stores its size, and opening it again by name reads that size
            ' back.
            board.Close()
            Application.DoEvents()
            board = open()
            Try
                Assert.Equal(size, board.Size)
            Finally
                ' Closing in the Finally keeps the board from staying open into later tests.
                board.Close()
                Application.DoEvents()
            End Try
        End Sub

    End Class

End Namespace
