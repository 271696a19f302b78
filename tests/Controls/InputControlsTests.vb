Imports System.Reflection
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Controls

    ''' <summary>
    ''' The Jalnorex input controls on a shown form, driven through their own key and mouse
    ''' handling: keys go to the focused control as window messages, through the same
    ''' pre-processing (shortcut keys) and message handler as typed keys (SendKeys needs an
    ''' active window, which Xvfb without a window manager does not give).
    ''' </summary>
    Public Class InputControlsTests

        Private Shared ReadOnly WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)

        Private Shared Function Show(ByVal ParamArray controls() As Control) As Form
            Dim f As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .Size = New Size(600, 200)}
            Dim y As Integer = 8
            For Each c As Control In controls
                c.Location = New Point(8, y)
                y += 32
                f.Controls.Add(c)
            Next
            f.Show()
            Application.DoEvents()
            Return f
        End Function

        ''' <summary>
        ''' Keys as the message loop hands them to the focused control: key down (which shortcut
        ''' keys may take), then the character, then key up. {ENTER}, {BACK} and {DELETE}
        ''' name keys; other characters are typed as they are.
        ''' </summary>
        Private Shared Sub TypeInto(ByVal c As Control, ByVal keys As String)
            c.Focus()
            Application.DoEvents()
            For Each part As String In System.Text.RegularExpressions.Regex.Split(keys, "({[A-Z]+})")
                If part.StartsWith("{") Then
                    Dim key As Keys = CType([Enum].Parse(GetType(Keys), part.Trim("{"c, "}"c), True), Keys)
                    Press(key, If(key = Windows.Forms.Keys.Delete, CType(Nothing, Char?), ChrW(If(key = Windows.Forms.Keys.Enter, 13, 8))))
                Else
                    For Each ch As Char In part
                        Press(CType(AscW(Char.ToUpperInvariant(ch)), Keys), ch)
                    Next
                End If
            Next
        End Sub

        Private Shared Sub Press(ByVal key As Keys, ByVal ch As Char?)
            If Not Deliver(&H100, key) AndAlso ch.HasValue Then Deliver(&H102, CType(AscW(ch.Value), Keys))
            Deliver(&H101, key)
            Application.DoEvents()
        End Sub

        ''' <summary>True when pre-processing (shortcut and dialog keys) took the message.</summary>
        Private Shared Function Deliver(ByVal msg As Integer, ByVal wParam As Keys) As Boolean
            Dim c As Control = Focused()
            Dim m As Message = Message.Create(c.Handle, msg, New IntPtr(wParam), IntPtr.Zero)
            If c.PreProcessControlMessage(m) = PreProcessControlState.MessageProcessed Then Return True
            WndProc.Invoke(c, {m})
            Return False
        End Function

        Private Shared Function Focused() As Control
            For Each f As Form In Application.OpenForms
                Dim c As Control = f
                While TypeOf c Is ContainerControl AndAlso CType(c, ContainerControl).ActiveControl IsNot Nothing
                    c = CType(c, ContainerControl).ActiveControl
                End While
                If c.Focused Then Return c
            Next
            Throw New InvalidOperationException("no focused control")
        End Function

        ''' <summary>A left click as the window system delivers it: button down and up at a point.</summary>
        Private Shared Sub Click(ByVal c As Control, ByVal at As Point)
            Dim lParam As New IntPtr(at.Y << 16 Or at.X)
            WndProc.Invoke(c, {Message.Create(c.Handle, &H201, New IntPtr(1), lParam)})
            WndProc.Invoke(c, {Message.Create(c.Handle, &H202, IntPtr.Zero, lParam)})
            Application.DoEvents()
        End Sub

        <Fact>
        Public Sub TextEditorTakesOnlyTheDigitsItsFormatAllowsUpToMaxLength()
            Dim editor As New JalnorexTextEditor With {.Format = "9", .MaxLength = 4}
            Dim nextBox As New TextBox
            Using f As Form = Show(editor, nextBox)
                TypeInto(editor, "1a2-345")
                Assert.Equal("1234", editor.Text)
                ' Enter moves on to the next control
                TypeInto(editor, "{ENTER}")
                Assert.True(nextBox.Focused)
            End Using
        End Sub

        <Fact>
        Public Sub ComboEditorRefusesTypingPastItsLengthInShiftJisBytes()
            Dim combo As New JalnorexComboEditor With {.MaxLength = 4}
            Using f As Form = Show(combo)
                TypeInto(combo, "abあc")
                Assert.Equal("abあ", combo.Text)
                ' deleting is a change of text as well, and shorter text is let through
                TypeInto(combo, "{BACK}c")
                Assert.Equal("abc", combo.Text)
            End Using
        End Sub

        <Fact>
        Public Sub NumericEditorRefusesADigitThatGoesPastMaxValue()
            Dim editor As New JalnorexNumericEditor
            Dim other As New TextBox
            Using f As Form = Show(editor, other)
                TypeInto(editor, "123456")
                Assert.Equal(12345D, editor.CalculateValue)
                other.Focus()
                Application.DoEvents()
                Assert.Equal("12,345", editor.Text)
                ' an emptied box has no value, which is not zero
                editor.Focus()
                editor.SelectAll()
                TypeInto(editor, "{DELETE}")
                Assert.Equal(DBNull.Value, editor.DBValue)
            End Using
        End Sub

        <Fact>
        Public Sub DateEditorShowsItsValueInTheJapaneseEraAndReadsAnEraDateTyped()
            Dim editor As New JalnorexDateTimeEditor
            Dim other As New TextBox
            Using f As Form = Show(other, editor)
                other.Focus()
                editor.DBValue = #5/1/2019#
                Assert.Equal("令和 1年5月1日", editor.Text)
                editor.Focus()
                editor.SelectAll()
                TypeInto(editor, "H31.4.30")
                other.Focus()
                Application.DoEvents()
                Assert.Equal(#4/30/2019#, editor.DBValue)
                Assert.Equal("平成 31年4月30日", editor.Text)
            End Using
        End Sub

        <Fact>
        Public Sub StatusBarPanelClickRunsACollection()
            Dim bar As New JalnorexStatusBar
            Using f As Form = Show(bar)
                Dim panels As Control = bar.Controls(0)
                Dim before As Integer = GC.CollectionCount(GC.MaxGeneration)
                Click(panels, New Point(10, panels.Height \ 2))
                Assert.True(GC.CollectionCount(GC.MaxGeneration) > before)
            End Using
        End Sub

    End Class

End Namespace
