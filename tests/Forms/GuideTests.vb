Imports System.Linq
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The input guides on a text box of a shown screen: the view guide and the bank search.</summary>
    Public Class GuideTests
        Inherits DialogTestBase

        ''' <summary>
        ''' Guides open on their own in response to focus or a call, so the message queue is pumped
        ''' once and exactly one open form of type T must exist.
        ''' </summary>
        Private Shared Function OpenGuide(Of T As Form)() As T
            Application.DoEvents()
            Return Application.OpenForms.OfType(Of T).Single()
        End Function

        <Fact>
        Public Sub TheViewGuideOpensOnFocusFollowsTheTypedCodeAndHandsBackThePickedRow()
            Dim uc As UserContextData = Context()
            ' The test view gives the guide its four expected columns, with empty narrow columns
            ' and the tax office number and name as Code and Name. It is dropped in Finally so the
            ' next run can create it again.
            RunSql("Pap05DB", "CREATE VIEW V_TestZeimushoGuide AS SELECT N'' AS NarrowName, N'' AS NarrowCode, ZeimushoNumber AS Code, ZeimushoName AS Name FROM M_CmmZeimusho")
            Dim owner As FormBase = OwnerForm(uc)
            Dim target As New TextBox With {.Name = "txtZeimusho"}
            owner.Controls.Add(target)
            Dim picked As JalnorexGuide.GuideRowData, ok As Boolean
            Try
                Dim guide As New JalnorexGuide With {.GuideViewName = "V_TestZeimushoGuide", .ParentForm = owner, .TargetControl = target, .GuideSize = New Size(300, 300)}
                ' GuideClose hands back the picked row and whether the guide was closed with OK;
                ' both are checked after btnOK.
                AddHandler guide.GuideClose, Sub(data, isOK)
                                                 picked = data
                                                 ok = isOK
                                             End Sub
                ' Focusing the target control is what opens the guide, which OpenGuide then finds.
                target.Focus()
                Dim form As JalnorexGuideForm = OpenGuide(Of JalnorexGuideForm)()
                ' Typing in the target while the guide is open moves the guide to the matching
                ' code; DoEvents lets that happen before OK is pressed.
                target.Text = "01102"
                Application.DoEvents()
                Find(Of Button)(form, "btnOK").PerformClick()
                Application.DoEvents()
                Assert.True(ok)
                Assert.Equal("01102", picked.Code)
                Assert.Equal("神田", picked.Name)
                ' After OK no guide form may remain open.
                Assert.Empty(Application.OpenForms.OfType(Of JalnorexGuideForm))
            Finally
                owner.Dispose()
                RunSql("Pap05DB", "DROP VIEW V_TestZeimushoGuide")
            End Try
        End Sub

        <Fact>
        Public Sub TheViewGuideStillOpensAfterANarrowConditionLookup()
            Dim uc As UserContextData = Context()
            RunSql("Pap05DB", "CREATE VIEW V_TestZeimushoGuide AS SELECT N'' AS NarrowName, N'' AS NarrowCode, ZeimushoNumber AS Code, ZeimushoName AS Name FROM M_CmmZeimusho")
            Dim owner As FormBase = OwnerForm(uc)
            Dim target As New TextBox With {.Name = "txtZeimusho"}
            owner.Controls.Add(target)
            Try
                Dim guide As New JalnorexGuide With {.GuideViewName = "V_TestZeimushoGuide", .ParentForm = owner, .TargetControl = target, .GuideSize = New Size(300, 300)}
                ' A narrow-condition lookup done before the guide is shown must not stop the guide
                ' opening on the next focus.
                Assert.Equal("神田", guide.GetNarrowCondition("01102").Single().Name)
                target.Focus()
                OpenGuide(Of JalnorexGuideForm)()
                ' The guide is removed explicitly before the owner is disposed.
                guide.DeleteGuide()
            Finally
                owner.Dispose()
                RunSql("Pap05DB", "DROP VIEW V_TestZeimushoGuide")
            End Try
        End Sub

        <Fact>
        Public Sub TheBankSearchPutsThePickedBankIntoTheNextFieldOnEnter()
            Dim owner As FormBase = OwnerForm(Context())
            ' TabIndex 0 and 1 make the bank name field the next field after the code field, which
            ' is where the picked name must land.
            Dim target As New JalnorexTextEditor With {.Name = "txtBankCode", .TabIndex = 0}
            Dim bankName As New JalnorexTextEditor With {.Name = "txtBankName", .TabIndex = 1, .Top = 30}
            owner.Controls.AddRange({target, bankName})
            Dim closed As FwkJalnorexBankSearch.ClosedFwkBankSearchEventArgs
            Try
                ' in the code field, the user asks for the bank search
                target.Focus()
                Application.DoEvents()
                Dim search As New FwkJalnorexBankSearch(owner) With {.TargetControl = target, .IsCodeInput = True}
                AddHandler search.ClosedBankSearch, Sub(sender, e) closed = e
                ' ShowGuide opens the bank search form without blocking, so OpenGuide pumps
                ' messages before looking for it.
                search.ShowGuide()
                Dim form As JalnorexBankSearchForm = OpenGuide(Of JalnorexBankSearchForm)()
                ' A zero width or height would mean the search form opened but cannot be seen.
                Assert.True(form.Width > 0 AndAlso form.Height > 0)
                target.Text = "三井住友"
                Application.DoEvents()
                ' Enter is pressed in the code field, not in the search form, and picks the bank
                ' matching the typed text.
                PressKey(target, Keys.Enter)
                Assert.True(closed.NameSelected)
                Assert.Equal("0009", closed.Code)
                Assert.Equal("三井住友銀行", closed.Name)
                ' The event carries the bank's code and name, while the code field and the next
                ' field receive the values asserted here.
                Assert.Equal("3", target.Text)
                Assert.Equal("三井住友銀行", bankName.Text)
            Finally
                owner.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' With no later field on the screen, Enter must still write into the code field and close
        ''' the search form.
        ''' </summary>
        <Fact>
        Public Sub TheBankSearchOnTheLastFieldOfTheScreenPutsThePickedCodeIn()
            Dim owner As FormBase = OwnerForm(Context())
            Dim target As New JalnorexTextEditor With {.Name = "txtBankCode"}
            owner.Controls.Add(target)
            Try
                target.Focus()
                Application.DoEvents()
                Dim search As New FwkJalnorexBankSearch(owner) With {.TargetControl = target, .IsCodeInput = True}
                search.ShowGuide()
                OpenGuide(Of JalnorexBankSearchForm)()
                target.Text = "三井住友"
                Application.DoEvents()
                PressKey(target, Keys.Enter)
                Assert.Equal("3", target.Text)
                Assert.Empty(Application.OpenForms.OfType(Of JalnorexBankSearchForm))
            Finally
                owner.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub EnterOnATextThatMatchesNoBankClosesTheSearchWithoutAPick()
            Dim owner As FormBase = OwnerForm(Context())
            ' The field starts with "1" so the test can see it is restored after a search that
            ' finds nothing.
            Dim target As New JalnorexTextEditor With {.Name = "txtBankCode", .TabIndex = 0, .Text = "1"}
            Dim bankName As New JalnorexTextEditor With {.Name = "txtBankName", .TabIndex = 1, .Top = 30}
            owner.Controls.AddRange({target, bankName})
            Dim closed As FwkJalnorexBankSearch.ClosedFwkBankSearchEventArgs
            Try
                target.Focus()
                Application.DoEvents()
                Dim search As New FwkJalnorexBankSearch(owner) With {.TargetControl = target, .IsCodeInput = True}
                AddHandler search.ClosedBankSearch, Sub(sender, e) closed = e
                search.ShowGuide()
                OpenGuide(Of JalnorexBankSearchForm)()
                target.Text = "該当なし"
                Application.DoEvents()
                PressKey(target, Keys.Enter)
                ' A text matching no bank closes the search with NameSelected False, puts the code
                ' field back to its earlier text and leaves the next field empty.
                Assert.False(closed.NameSelected)
                Assert.Equal("1", target.Text)
                Assert.Equal("", bankName.Text)
                Assert.Empty(Application.OpenForms.OfType(Of JalnorexBankSearchForm))
            Finally
                owner.Dispose()
            End Try
        End Sub

    End Class

End Namespace
