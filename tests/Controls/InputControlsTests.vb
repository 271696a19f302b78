Imports System.Windows.Forms
Imports GrapeCity.Win.Input
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Controls

    ''' <summary>The single-box Jalnorex editors on a shown form, driven through their own key, mouse and menu handling.</summary>
    Public Class InputControlsTests

        <Fact>
        Public Sub TextEditorTakesOnlyTheDigitsItsFormatAllowsUpToMaxLength()
            ' Format 9 lets only digits through, and MaxLength 4 stops at four of them.
            Dim editor As New JalnorexTextEditor With {.Format = "9", .MaxLength = 4}
            Dim nextBox As New TextBox
            Using f As Form = Show(editor, nextBox)
                TypeInto(editor, "1a2-345")
                ' The letter and the hyphen are dropped, and 5 would be the fifth digit, so 1234
                ' is left.
                Assert.Equal("1234", editor.Text)
                ' Enter moves on to the next control
                TypeInto(editor, "{ENTER}")
                Assert.True(nextBox.Focused)
            End Using
        End Sub

        <Fact>
        Public Sub ComboEditorRefusesTypingPastItsLengthInShiftJisBytes()
            ' MaxLength counts Shift_JIS bytes: each Latin letter takes one byte and the kana
            ' takes two.
            Dim combo As New JalnorexComboEditor With {.MaxLength = 4}
            Using f As Form = Show(combo)
                TypeInto(combo, "abあc")
                ' a, b and the kana fill the four bytes, so the c that would make five is refused.
                Assert.Equal("abあ", combo.Text)
                ' deleting is a change of text as well, and shorter text is let through
                TypeInto(combo, "{BACK}c")
                ' Backspace removes the two-byte kana, which leaves two bytes, so the c brings the
                ' text to three bytes.
                Assert.Equal("abc", combo.Text)
            End Using
        End Sub

        <Fact>
        Public Sub ComboEditorCutsAssignedTextBeforeAShiftJisCharacterThatDoesNotFit()
            ' Three bytes hold a and b but only half of the two-byte kana, so the whole kana is
            ' dropped.
            Dim combo As New JalnorexComboEditor With {.MaxLength = 3}
            Using f As Form = Show(combo)
                combo.Text = "abあ"
                Assert.Equal("ab", combo.Text)
            End Using
        End Sub

        <Fact>
        Public Sub NumericEditorRefusesADigitThatGoesPastMaxValue()
            Dim editor As New JalnorexNumericEditor
            Dim other As New TextBox
            Using f As Form = Show(editor, other)
                ' The default upper limit is 99999, so the sixth digit would give 123456 and is
                ' refused.
                TypeInto(editor, "123456")
                Assert.Equal(12345D, editor.CalculateValue)
                ' The thousands separator appears only once the editor loses the focus.
                other.Focus()
                Application.DoEvents()
                Assert.Equal("12,345", editor.Text)
                ' an emptied box has no value, which is not zero
                editor.Focus()
                editor.SelectAll()
                TypeInto(editor, "{DELETE}")
                ' An empty box reads back as DBNull rather than 0, so the caller can tell an empty
                ' box from zero.
                Assert.Equal(DBNull.Value, editor.DBValue)
            End Using
        End Sub

        <Fact>
        Public Sub NumericEditorCutsOrRefusesAnOverflowingDBValue()
            Dim editor As New JalnorexNumericEditor
            Using f As Form = Show(editor)
                ' Without RaiseException an out-of-range database value is cut to the limit, here
                ' 99999.
                editor.DBValue = 123456D
                Assert.Equal(99999D, editor.DBValue)
                editor.RaiseException = True
                ' With RaiseException the negative value past the limit throws, and the earlier
                ' value of 99999 is kept.
                Assert.Throws(Of Jalnorex.Pap05.Framework.Library.Pap05Exception)(Sub() editor.DBValue = -123456D)
                Assert.Equal(99999D, editor.DBValue)
            End Using
        End Sub

        <Fact>
        Public Sub DateEditorShowsItsValueInTheJapaneseEraAndReadsAnEraDateTyped()
            Dim editor As New JalnorexDateTimeEditor
            Dim other As New TextBox
            Using f As Form = Show(other, editor)
                other.Focus()
                ' The value is set while another box has the focus, so the editor shows its
                ' display form: the first day of the latest era is its year 1.
                editor.DBValue = #5/1/2019#
                Assert.Equal("令和 1年5月1日", editor.Text)
                editor.Focus()
                editor.SelectAll()
                ' An era letter with dotted year, month and day is read as an era date: year 31 of
                ' that era is 2019.
                TypeInto(editor, "H31.4.30")
                other.Focus()
                Application.DoEvents()
                ' The typed date is read only on leaving, so the focus moves away before DBValue
                ' and the shown text are checked.
                Assert.Equal(#4/30/2019#, editor.DBValue)
                Assert.Equal("平成 31年4月30日", editor.Text)
            End Using
        End Sub

        <Fact>
        Public Sub FocusColoursHoldAnErrorUntilLeaveAndTypingClearsIt()
            Dim editor As New JalnorexTextEditor
            Dim other As New TextBox
            Using f As Form = Show(other, editor)
                ' The colour before the editor gets the focus is kept, to check that clearing the
                ' error restores it.
                Dim normal As Color = editor.BackColor
                editor.Focus()
                Application.DoEvents()
                Assert.Equal(Color.FromArgb(244, 226, 189), editor.BackColor)
                ' an error found while the box has the focus shows once it leaves
                editor.SetError("入力エラー", "必須項目です。")
                ' While the box still has the focus, the focus colour is kept and the error colour
                ' waits.
                Assert.Equal(Color.FromArgb(244, 226, 189), editor.BackColor)
                other.Focus()
                Application.DoEvents()
                ' On leaving, the error shows as a red back colour with white text and an error
                ' tip carrying the message given to SetError.
                Assert.Equal(Color.FromArgb(255, 48, 48), editor.BackColor)
                Assert.Equal(Color.White, editor.ForeColor)
                Assert.Equal(IconType.Error, editor.TipInfo.Icon)
                Assert.Equal("必須項目です。", editor.TipInfo.Text)
                ' Typing into the box clears the error, so on the next leave the box is back to
                ' its normal colour and the tip caption is empty.
                TypeInto(editor, "a")
                other.Focus()
                Application.DoEvents()
                Assert.False(editor.IsError)
                Assert.Equal(normal, editor.BackColor)
                Assert.Equal("", editor.TipInfo.Caption)
            End Using
        End Sub

        <Fact>
        Public Sub ContextMenuAlignmentPadsTheTextToMaxLength()
            Dim editor As New JalnorexTextEditor With {.MaxLength = 10, .IsSpaceAlign = True, .MenuRightEnabled = True}
            Dim other As New TextBox
            Using f As Form = Show(editor, other)
                ' chosen while empty, the alignment adds no padding that would fill the box
                ChooseMenuItem(editor.ContextMenu, "右寄せ")
                TypeInto(editor, "ABC")
                other.Focus()
                Application.DoEvents()
                ' On leaving, ABC is padded on the left with seven spaces, making up the ten
                ' characters of MaxLength.
                Assert.Equal("       ABC", editor.Text)
                ' the padding stays, the check mark of the alignment is cleared on leaving
                Assert.False(MenuItemAfterPopup(editor.ContextMenu, "右寄せ").Checked)
                ' the alignment items stay off unless the screen allows them
                Assert.False(MenuItemAfterPopup(editor.ContextMenu, "中央寄せ").Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub KeypadMultipliesByHundredAndThousandWithinTheLimits()
            ' IsAddToZero lets the keypad multiply and divide keys append zeros, and MaxLength 4
            ' caps the result.
            Dim text As New JalnorexTextEditor With {.IsAddToZero = True, .MaxLength = 4}
            Dim number As New JalnorexNumericEditor
            Using f As Form = Show(text, number)
                ' The multiply key appends two zeros: 12 becomes 1200.
                TypeInto(text, "12{MULTIPLY}")
                Assert.Equal("1200", text.Text)
                ' 1200000 does not fit four characters: the key changes nothing
                TypeInto(text, "{DIVIDE}")
                Assert.Equal("1200", text.Text)
                ' On the numeric editor the divide key appends three zeros: 12 becomes 12000.
                TypeInto(number, "12{DIVIDE}")
                Assert.Equal(12000D, number.CalculateValue)
                ' A further hundredfold would give 1200000, past the limit of 99999, so the value
                ' stays 12000.
                TypeInto(number, "{MULTIPLY}")
                Assert.Equal(12000D, number.CalculateValue)
            End Using
        End Sub

        <Fact>
        Public Sub KeypadPeriodIsNotAMultiplierWithoutTheOptionLicence()
            ' the input settings ask for x100 on the keypad period; the seed holds no option licence
            Dim config As String = IO.Path.Combine(FwkEPapInputControlData.LocalClientConfigPathRoot, "JalnorexSoftware\Setting\ePapInputControl.config")
            ' The settings file is written under the local client configuration root before the
            ' editor is made.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(config))
            IO.File.WriteAllText(config, "<?xml version=""1.0""?><ePapInputControl><TenKeyPadPeriodKeyReplaceType>Hundredfold</TenKeyPadPeriodKeyReplaceType></ePapInputControl>")
            Dim editor As New JalnorexNumericEditor With {.IsUseTenKeyDecimalReplace = True}
            Try
                Using f As Form = Show(New TextBox, editor)
                    ' The shared settings instance is disposed before typing and again in Finally,
                    ' which brackets this test's settings file.
                    FwkEPapInputControlData.Instance.Dispose()
                    TypeInto(editor, "12{DECIMAL}")
                    ' With no option licence the keypad period is not turned into a hundredfold,
                    ' so 12 stays 12.
                    Assert.Equal(12D, editor.CalculateValue)
                    Assert.False(FwkEPapInputControlData.Instance.CanUseTenKeyPadPeriodKeyReplace())
                End Using
            Finally
                ' The written folder is removed even when an assertion fails, so later tests do
                ' not see these settings.
                IO.Directory.Delete(IO.Path.Combine(FwkEPapInputControlData.LocalClientConfigPathRoot, "JalnorexSoftware"), True)
                FwkEPapInputControlData.Instance.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub ResultEditorsAreReadOnlyUntilOverwriteIsChosen()
            Dim result As New JalnorexResultTextEditor
            Dim number As New JalnorexResultNumericEditor
            Dim changes As Integer = 0
            ' Counts OverWriteCheckedChanged, which should fire once when the overwrite item is
            ' chosen.
            AddHandler result.OverWriteCheckedChanged, Sub() changes += 1
            Using f As Form = Show(New TextBox, result, number)
                result.Text = "計算値"
                ' A result editor starts read-only in its own back colour, and typed keys leave
                ' the set text alone.
                Assert.True(result.ReadOnly)
                Assert.Equal(Color.FromArgb(216, 228, 248), result.BackColor)
                TypeInto(result, "x")
                Assert.Equal("計算値", result.Text)

                ' Choosing the overwrite item raises the event once and makes the box editable.
                ChooseMenuItem(result.ContextMenu, "上書きする")
                Assert.Equal(1, changes)
                Assert.False(result.ReadOnly)
                TypeInto(result, "x")
                Assert.Equal("x", result.Text)
                number.Focus()
                Application.DoEvents()
                ' Once overwritten and left, the box takes a back colour unlike the read-only one.
                Assert.Equal(Color.FromArgb(216, 228, 187), result.BackColor)

                ChooseMenuItem(number.ContextMenu, "上書きする")
                TypeInto(number, "5")
                Assert.Equal(5D, number.CalculateValue)
                ' Setting ViewOnly on the overwritten numeric editor makes it read-only again, in
                ' the view-only colour.
                number.ViewOnly = True
                Assert.True(number.ReadOnly)
                Assert.Equal(Color.FromArgb(220, 210, 255), number.BackColor)
            End Using
        End Sub

        <Fact>
        Public Sub AResultEditorLeavingViewOnlyIsReadOnlyWithItsOverwriteItemAgain()
            Dim result As New JalnorexResultTextEditor
            Using f As Form = Show(New TextBox, result)
                result.ViewOnly = True
                result.ViewOnly = False
                ' After ViewOnly is lifted the editor is back in its starting state: overwrite in
                ' use, read-only, and the first context menu item shown.
                Assert.True(result.UseOverWrite)
                Assert.True(result.ReadOnly)
                Assert.True(result.ContextMenu.MenuItems(0).Visible)
            End Using
        End Sub

    End Class

End Namespace
