Imports System.Reflection
Imports System.Windows.Forms

Namespace Controls

    ''' <summary>
    ''' Drives controls on a shown form: keys go to the focused control as window messages, through
    ''' the same pre-processing (shortcut keys) and message handler as typed keys (SendKeys needs an
    ''' active window, which Xvfb without a window manager does not give); mouse presses go to the
    ''' control's message handler; a context menu opens (Popup) and runs the item chosen.
    ''' </summary>
    Public Module UiDriver

        Private ReadOnly WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)

        Public Function Show(ByVal ParamArray controls() As Control) As Form
            Return ShowOn(New Form, controls)
        End Function

        Public Function ShowOn(ByVal f As Form, ByVal ParamArray controls() As Control) As Form
            f.StartPosition = FormStartPosition.Manual
            f.Location = New Point(0, 0)
            f.Size = New Size(800, 600)
            Dim y As Integer = 8
            For Each c As Control In controls
                c.Location = New Point(8, y)
                y += c.Height + 8
                f.Controls.Add(c)
            Next
            f.Show()
            Application.DoEvents()
            Return f
        End Function

        ''' <summary>
        ''' The controls on a framework screen (FormBase) of a client with the business year
        ''' 2023/04/01-2024/03/31, shown as a dialog (a dialog keeps its designer size and position,
        ''' so no screen-position record is read).
        ''' </summary>
        Public Function ShowOnScreen(ByVal ParamArray controls() As Control) As Jalnorex.Pap05.Framework.UI.FormBase
            Dim screen As New Jalnorex.Pap05.Framework.UI.FormBase With {.IsModalDialog = True}
            With screen.UserContext
                .User.UserID = "user1"
                .Komonsaki.KomonsakiID = "0001"
                .Komonsaki.Name = "テスト商事"
                .Komonsaki.BusinessKbn = "H"
                .Komonsaki.FromJigyoNendo = #4/1/2023#
                .Komonsaki.ToJigyoNendo = #3/31/2024#
            End With
            ShowOn(screen, controls)
            Return screen
        End Function

        ''' <summary>
        ''' Keys as the message loop hands them to the focused control: key down (which shortcut
        ''' keys may take), then the character, then key up. {ENTER}, {BACK}, {DELETE}, {TAB} and
        ''' the keypad {MULTIPLY}, {DIVIDE}, {DECIMAL} name keys; other characters are typed as they are.
        ''' </summary>
        Public Sub TypeInto(ByVal c As Control, ByVal keys As String)
            c.Focus()
            Application.DoEvents()
            TypeKeys(keys)
        End Sub

        ''' <summary>Keys to whatever control has the focus.</summary>
        Public Sub TypeKeys(ByVal keys As String)
            For Each part As String In System.Text.RegularExpressions.Regex.Split(keys, "({[A-Z0-9]+})")
                If part.StartsWith("{") Then
                    Dim name As String = part.Trim("{"c, "}"c)
                    Dim key As Keys = CType([Enum].Parse(GetType(Keys), name, True), Keys)
                    Dim ch As Char? = Nothing
                    Select Case key
                        Case Windows.Forms.Keys.Enter : ch = ChrW(13)
                        Case Windows.Forms.Keys.Back : ch = ChrW(8)
                        Case Windows.Forms.Keys.Tab : ch = ChrW(9)
                        Case Windows.Forms.Keys.Multiply : ch = "*"c
                        Case Windows.Forms.Keys.Divide : ch = "/"c
                        Case Windows.Forms.Keys.Decimal : ch = "."c
                    End Select
                    Press(key, ch)
                Else
                    For Each ch As Char In part
                        Press(CType(AscW(Char.ToUpperInvariant(ch)), Keys), ch)
                    Next
                End If
            Next
        End Sub

        Public Sub Press(ByVal key As Keys, ByVal ch As Char?)
            If Not Deliver(&H100, key) AndAlso ch.HasValue Then Deliver(&H102, CType(AscW(ch.Value), Keys))
            Deliver(&H101, key)
            Application.DoEvents()
        End Sub

        ''' <summary>True when pre-processing (shortcut and dialog keys) took the message.</summary>
        Private Function Deliver(ByVal msg As Integer, ByVal wParam As Keys) As Boolean
            Dim c As Control = Focused()
            Dim m As Message = Message.Create(c.Handle, msg, New IntPtr(wParam), IntPtr.Zero)
            If c.PreProcessControlMessage(m) = PreProcessControlState.MessageProcessed Then Return True
            WndProc.Invoke(c, {m})
            Return False
        End Function

        Public Function Focused() As Control
            For Each f As Form In Application.OpenForms
                Dim c As Control = FocusedIn(f)
                If c IsNot Nothing Then Return c
            Next
            Throw New InvalidOperationException("no focused control")
        End Function

        ''' <summary>The innermost control holding the focus.</summary>
        Private Function FocusedIn(ByVal parent As Control) As Control
            For Each c As Control In parent.Controls
                Dim found As Control = FocusedIn(c)
                If found IsNot Nothing Then Return found
            Next
            Return If(parent.Focused, parent, Nothing)
        End Function

        ''' <summary>
        ''' A mouse press as the window system delivers it: button down and up at a point (twice for
        ''' a double click). For the right button only the press is sent: its release opens the
        ''' context menu, which ChooseMenuItem stands for.
        ''' </summary>
        Public Sub Click(ByVal c As Control, ByVal at As Point, Optional ByVal right As Boolean = False, Optional ByVal twice As Boolean = False)
            Dim lParam As New IntPtr(at.Y << 16 Or at.X)
            Dim down As Integer = If(right, &H204, &H201)
            For i As Integer = 1 To If(twice, 2, 1)
                WndProc.Invoke(c, {Message.Create(c.Handle, If(i = 2, down + 2, down), New IntPtr(If(right, 2, 1)), lParam)})
                If Not right Then WndProc.Invoke(c, {Message.Create(c.Handle, down + 1, IntPtr.Zero, lParam)})
            Next
            Application.DoEvents()
        End Sub

        ''' <summary>Opens a context menu as a right click does (its Popup runs) and chooses the item whose text starts with text.</summary>
        Public Sub ChooseMenuItem(ByVal menu As ContextMenu, ByVal text As String)
            GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(menu, {EventArgs.Empty})
            For Each item As MenuItem In menu.MenuItems
                If item.Text.StartsWith(text) Then
                    If Not item.Enabled OrElse Not item.Visible Then Throw New InvalidOperationException(text & " is not offered")
                    item.PerformClick()
                    Application.DoEvents()
                    Return
                End If
            Next
            Throw New InvalidOperationException("no menu item " & text)
        End Sub

        ''' <summary>The state of a menu item after the menu's Popup ran.</summary>
        Public Function MenuItemAfterPopup(ByVal menu As ContextMenu, ByVal text As String) As MenuItem
            GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(menu, {EventArgs.Empty})
            For Each item As MenuItem In menu.MenuItems
                If item.Text.StartsWith(text) Then Return item
            Next
            Return Nothing
        End Function

    End Module

End Namespace
