Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The postal-code and corporate-number searches and the client-library choice.</summary>
    Public Class SearchDialogTests
        Inherits DialogTestBase

        <Fact>
        Public Sub APostalCodeSearchHandsBackTheCodeOfTheAddressPicked()
            Dim owner As FormBase = OwnerForm(Context())
            ' The text box stands for the field the picked code is handed back to. It is added to
            ' the owner form.
            Dim target As New TextBox With {.Name = "txtZip"}
            owner.Controls.Add(target)
            Try
                WhenShown(Of frmFwkZipcodeSearch)(Sub(f)
                                                      Find(Of Control)(f, "txtSearchName").Text = "港区"
                                                      Click(f, "btnSearch")
                                                  End Sub)
                ' one hit is picked at once
                WhenShown(Of frmFwkZipcodeSearch)(Sub(f) Click(f, "btnZipcodeOnly"), again:=True)
                ' An empty SearchName leaves the search to the term typed in the first step.
                Dim dialog As New frmFwkZipcodeSearch With {.TargetControl = target, .SearchName = ""}
                FormController.Instance.ShowDialog(dialog, owner)
                Assert.True(AllStepsRan())
                ' SelectKbn records which hand-back button was used, here the one for the code
                ' alone.
                Assert.Equal(frmFwkZipcodeSearch.SelectedType.ZipcodeOnly, dialog.SelectKbn)
                ' Both the code and the address come back even though only the code button was
                ' pressed.
                Assert.Equal("1050001", dialog.Zipcode)
                Assert.Equal("東京都港区虎ノ門", dialog.Address)
            Finally
                owner.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub TheCorporateNumberSearchAsksForANameAndHandsBackTheNumberPicked()
            Dim owner As FormBase = OwnerForm(Context())
            ' Empty keys open the dialog with no name filled in, so the first search is refused.
            Dim holder As New FwkHojinNumberDataHolder With {.KeyCompanyName = "", .KeyAddress = ""}
            Dim asked As String = Nothing, count As String = Nothing
            Try
                ' Searching while the name is still blank must bring up the request for a name.
                WhenShown(Of frmFwkHojinNumberSelect)(Sub(f) Click(f, "btnSearch"))
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    asked = MessageText(f)
                                                    Click(f, "btnOK")
                                                End Sub)
                WhenShown(Of frmFwkHojinNumberSelect)(Sub(f)
                                                          Find(Of Control)(f, "txtCompanyName").Text = "サンプル商事"
                                                          Click(f, "btnSearch")
                                                      End Sub)
                WhenShown(Of frmFwkHojinNumberSelect)(Sub(f)
                                                          ' The count label shows how many rows the search
                                                          ' found, and exactly one is expected.
                                                          count = Find(Of Control)(f, "lblCount").Text
                                                          Click(f, "btnOk")
                                                      End Sub, again:=True)
                ' The holder passed to ShowDialog receives the number and name of the confirmed
                ' row, and the dialog ends with OK.
                Assert.Equal(DialogResult.OK, FormController.Instance.ShowDialog(New frmFwkHojinNumberSelect, owner, holder))
                Assert.True(AllStepsRan())
                Assert.Equal("法人名を入力してください。", asked)
                Assert.Equal("1件", count)
                Assert.Equal("1010001000001", holder.SelectHojinNumber)
                Assert.Equal("株式会社サンプル商事", holder.SelectCompanyName)
            Finally
                owner.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub TheClientBoxNeedsTheClientsBoxID()
            Dim owner As FormBase = OwnerForm(Context())
            Dim refusal As String = Nothing
            Try
                ' With no client box user ID in this context, pressing the client box button must
                ' be refused.
                WhenShown(Of frmFwkLibSelect)(Sub(f) Click(f, "btnKomonsakiBox"))
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    refusal = MessageText(f)
                                                    Click(f, "btnOK")
                                                End Sub)
                WhenShown(Of frmFwkLibSelect)(Sub(f) Click(f, "btnEnd"))
                ' The document name is only passed through to the dialog.
                Dim dialog As New frmFwkLibSelect With {.LoadMode = "2", .BunshoName = "決算書"}
                FormController.Instance.ShowDialog(dialog, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("顧問先BOXの利用者IDが設定されていません。", refusal)
                ' ShijiInfo stays empty because the dialog was ended without a choice.
                Assert.Equal("", dialog.ShijiInfo)
            Finally
                owner.Dispose()
            End Try
        End Sub

    End Class

End Namespace
