Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Controls

    ''' <summary>The Jalnorex editors made of several boxes (era dates, telephone, corporate and invoice numbers, multi-line text).</summary>
    Public Class CompositeEditorsTests

        <Fact>
        Public Sub EraDateEditorsTakeADateTypedPartByPartAndRefuseAYearOutsideTheEra()
            ' The other box is shown first, so the editors start without the focus until the test
            ' types into them.
            Dim d2 As New JalnorexDateTimeEditor2
            Dim d3 As New JalnorexDateTimeEditor3
            Dim other As New TextBox
            Using f As Form = Show(other, d2, d3)
                ' 15 March 2024 falls in the sixth year of the latest era, and the two-character
                ' era box shows the era name in full, split across era, year, month and day boxes.
                d2.Value = #3/15/2024#
                Assert.Equal({"令和", "6", "3", "15"}, {d2.cmbEra.Text, d2.cmbYear.Text, d2.cmbMonth.Text, d2.cmbDay.Text})
                ' typing the era symbol picks the era; Enter moves from part to part
                TypeInto(d3, "H{ENTER}99")
                ' The third editor's era box holds the era as a single character, unlike the
                ' two-character name the second editor shows.
                Assert.Equal("平", d3.cmbEra.Text)
                ' Only one 9 stays in the year box, so the second digit of 99 is not taken in this
                ' era.
                Assert.Equal("9", d3.cmbYear.Text)
                ' Backspace clears the 9, and year 31, month 4, day 30 of the era picked above
                ' make 30 April 2019.
                TypeKeys("{BACK}31{ENTER}4{ENTER}30{ENTER}")
                Assert.Equal(#4/30/2019#, d3.Value)
                ' A date in 1800 lies before every era the editor offers, so assigning it throws
                ' rather than showing a year.
                Assert.Throws(Of Pap05ArgumentException)(Sub() d2.Value = #1/1/1800#)
            End Using
        End Sub

        <Fact>
        Public Sub EraDateEditorsMarkTheFirstBlankPartAndFillAHiddenEraFromTheDefault()
            ' With the era box hidden, typed years are read in the era of the default date, 1
            ' April 2020, which is the second year of the latest era.
            Dim d3 As New JalnorexDateTimeEditor3 With {.VisibleEra = False, .DefaultValue = #4/1/2020#}
            Dim d4 As New JalnorexDateTimeEditor4 With {.VisibleEra = False, .DefaultValue = #4/1/2020#}
            Dim other As New TextBox
            Using f As Form = Show(other, d3, d4)
                TypeInto(d3, "3{ENTER}4{ENTER}5{ENTER}")
                ' Year 3 of that era is 2021, so 3, 4 and 5 typed in turn give 5 April 2021, and
                ' the fourth editor reads the same keys the same way.
                Assert.Equal(#4/5/2021#, d3.Value)
                TypeInto(d4, "3{ENTER}4{ENTER}5{ENTER}")
                Assert.Equal(#4/5/2021#, d4.Value)

                ' Emptying only the day leaves the date incomplete, and the check marks that part
                ' with an error tip saying an item is not filled in.
                d3.cmbDay.Text = ""
                Assert.False(d3.ErrorCheck())
                Assert.True(d3.cmbDay.IsError)
                Assert.Equal("未入力の項目があります。", d3.cmbDay.TipInfo.Text)
            End Using
        End Sub

        <Fact>
        Public Sub EraDateEditorsStartAtTheLatestEraOnAnyFormAndWriteOutADesignedButtonWidth()
            ' Each editor has EraSetting on, so each starts on the latest era whatever form it is
            ' shown on.
            Dim d2 As New JalnorexDateTimeEditor2 With {.EraSetting = True}
            Dim d3 As New JalnorexDateTimeEditor3 With {.EraSetting = True}
            Dim d4 As New JalnorexDateTimeEditor4 With {.EraSetting = True}
            Using f As Form = Show(New TextBox, d2, d3, d4)
                Assert.Equal({"令和", "令", "令和"}, {d2.cmbEra.Text, d3.cmbEra.Text, d4.Era})
            End Using
            ' a button width the designer sets apart from the run-time start is written out
            d3.ButtonWidth = 20
            ' ShouldSerializeValue returning True means the designer writes ButtonWidth into the
            ' form's code.
            Assert.True(System.ComponentModel.TypeDescriptor.GetProperties(d3)("ButtonWidth").ShouldSerializeValue(d3))
        End Sub

        <Fact>
        Public Sub ItemHelpModeGivesTheCompositeEditorsTheHelpCursorAndTakesItBack()
            Dim d2 As New JalnorexDateTimeEditor2
            Dim tel As New JalnorexTelEditor
            Using screen As FormBase = ShowOnScreen(New TextBox, d2, tel)
                ' Item help mode must reach the inner parts of each composite editor, so the test
                ' reads the Cursor of the editor as a whole.
                HelpController.Instance.SetItemHelpMode(screen)
                Try
                    Assert.Equal(Cursors.Help, d2.Cursor)
                    Assert.Equal(Cursors.Help, tel.Cursor)
                Finally
                    ' Clearing runs in Finally so a failed assertion does not leave the shared
                    ' HelpController in help mode for later tests.
                    HelpController.Instance.ClearItemHelpMode(screen)
                End Try
                Assert.Equal(Cursors.Default, d2.Cursor)
                Assert.Equal(Cursors.Default, tel.Cursor)
            End Using
        End Sub

        <Fact>
        Public Sub AResultEraDateEditorIsLockedAgainWhenViewOnlyIsLifted()
            Dim d3 As New JalnorexResultDateTimeEditor3
            Using f As Form = Show(New TextBox, d3)
                ' Setting ViewOnly and then clearing it must not leave the year box editable; only
                ' the overwrite menu item unlocks it.
                d3.ViewOnly = True
                d3.ViewOnly = False
                Assert.True(d3.cmbYear.ReadOnly)
                ChooseMenuItem(d3.ContextMenu, "上書きする")
                Assert.False(d3.cmbYear.ReadOnly)
            End Using
        End Sub

        <Fact>
        Public Sub TelEditorSplitsTheNumberAndTakesOnlyDigits()
            Dim tel As New JalnorexTelEditor
            Using f As Form = Show(New TextBox, tel)
                ' The hyphens of the assigned number decide the three parts: 03, 1234 and 5678.
                tel.Value = "03-1234-5678"
                Assert.Equal({"03", "1234", "5678"}, {tel.Tel1, tel.Tel2, tel.Tel3})
                ' Overwrite is switched on before typing, and the letter in 9a8 is dropped, so the
                ' middle box holds 98.
                tel.IsOverWrite = True
                TypeInto(tel.txtTel2, "9a8")
                Assert.Equal("98", tel.txtTel2.Text)
                ' Value joins the three boxes with hyphens again, so the shorter middle part shows
                ' up in it.
                Assert.Equal("03-98-5678", tel.Value)
                tel.SetError("入力エラー", "x")
                ' The error set on the editor as a whole shows on its last box.
                Assert.True(tel.txtTel3.IsError)
            End Using
        End Sub

        <Fact>
        Public Sub CorporateAndInvoiceNumbersCheckTheirCheckDigit()
            Dim hojin As New JalnorexHojinNumberEditor
            Dim invoice As New JalnorexInvoiceNumberEditor
            Using f As Form = ShowOnScreen(New TextBox, hojin, invoice)
                ' By the public corporate-number rule the leading 8 is the check digit of the
                ' twelve digits after it: their digits, weighted 1 and 2 in turn from the right,
                ' sum to 37, and 9 minus 37 mod 9 is 8.
                hojin.Text = "8700110005901"
                Assert.True(hojin.ErrorCheck())
                ' Changing the last digit to 2 raises that sum to 38, whose check digit is 7
                ' rather than 8, so the check fails.
                hojin.Text = "8700110005902"
                Assert.False(hojin.ErrorCheck())
                ' Nine digits are too short for a corporate number, so the check fails before any
                ' digit is weighed.
                hojin.Text = "870011000"
                Assert.False(hojin.ErrorCheck())

                ' A database value led by T ticks the registered-business box and leaves the
                ' thirteen digits in the digit box.
                invoice.DBValue = "T8700110005901"
                Assert.True(invoice.chkInvoiceJigyosha.Checked)
                Assert.Equal("8700110005901", invoice.txtDigit.Text)
                Assert.True(invoice.ErrorCheck())
                ' Without the leading T the box is unticked, and the wrong check digit puts the
                ' error tip on the digit box.
                invoice.DBValue = "8700110005902"
                Assert.False(invoice.chkInvoiceJigyosha.Checked)
                Assert.False(invoice.ErrorCheck())
                Assert.Equal("番号が正しくありません。", invoice.txtDigit.TipInfo.Text)
            End Using
        End Sub

        <Fact>
        Public Sub MultiLineTextBoxWrapsOverItsRowsAndEnterOnTheLastRowLeaves()
            ' Three rows of ten characters give room for thirty characters in all.
            Dim box As New JalnorexMultiLineTextBox With {.MaxRow = 3, .MaxLength = 10}
            Dim other As New TextBox
            Using f As Form = Show(box, other)
                ' the text runs on from row to row; what does not fit the three rows is lost
                box.Text = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
                ' The 36 characters are cut after the thirtieth, the 3, so 456789 is lost.
                Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123", box.Text)
                box.Text = "AB" & vbCrLf & "CD"
                ' A line break typed by the caller starts a new row rather than being counted as
                ' text.
                Assert.Equal("AB" & vbCrLf & "CD", box.Text)
                ' Enter moves down the rows, and once it is on the third row it passes the focus
                ' to the next control instead of adding a row.
                TypeInto(box, "{ENTER}{ENTER}{ENTER}")
                Assert.True(other.Focused)
            End Using
        End Sub

    End Class

End Namespace
