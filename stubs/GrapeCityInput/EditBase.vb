' Stand-in for the common part of the GrapeCity InputMan text controls (Edit, Number, Date, Mask),
' built on the WinForms TextBox. Typing, Backspace, Delete, paste, cut and undo all go through one
' path: the subclass decides on the character (AcceptChar) and on the text as it will be after the
' change (AcceptEdit); only then is the text changed. Shortcut keys (Enter = next control) run
' before the TextBox sees the key; KeyExit tells how focus left by keyboard; TipInfo is shown as a balloon.
Imports System.ComponentModel

Namespace GrapeCity.Win.Input

    Public MustInherit Class EditBase
        Inherits TextBox
        Implements ISupportInitialize

        Private m_TipInfo As New TipInfo
        Private ReadOnly m_Balloon As New TipBalloon
        Private m_Shortcuts As New ShortcutCollection
        Private m_UndoText As String
        Private m_TextHAlign As AlignHorizontal
        Private m_EditMode As EditMode
        Private m_SuppressChar As Boolean

        Public Event KeyExit(ByVal sender As Object, ByVal e As KeyExitEventArgs)
        Public Event InvalidInput(ByVal sender As Object, ByVal e As EventArgs)
        Public Event TipClosed(ByVal sender As Object, ByVal e As TipClosedEventArgs)
        Public Event EditStatusChanged(ByVal sender As Object, ByVal e As EditStatusChangedEventArgs)

#Region "Appearance kept for the callers"
        ''' <summary>
        ''' SingleBorderColor, ControlEffect, TextVAlign, TextMargins and LiteralColor are only
        ''' stored and never read in this stub, so they change nothing on screen. InputMan draws the
        ''' border and places the text by them.
        ''' </summary>
        Public Property SingleBorderColor As Color = SystemColors.WindowFrame
        Public Overridable Property ControlEffect As ControlEffect
        Public Property TextVAlign As AlignVertical
        Public Property TextMargins As New Margins
        Public Property LiteralColor As Color = SystemColors.WindowText
        ''' <summary>
        ''' DisabledBackColor and DisabledForeColor are only stored here. A disabled control keeps
        ''' the TextBox's own disabled colours, while InputMan paints a disabled control with these
        ''' two.
        ''' </summary>
        Public Property DisabledBackColor As Color = SystemColors.Control
        Public Property DisabledForeColor As Color = SystemColors.GrayText
        ''' <summary>
        ''' ShowContextMenu is never read in this stub, so setting it to False still leaves the
        ''' TextBox context menu available. In InputMan, False keeps the context menu from showing.
        ''' </summary>
        Public Property ShowContextMenu As Boolean = True
        Public Property DropDown As New DropDown
        ''' <summary>Select the whole text when the control gets focus.</summary>
        Public Property HighlightText As Boolean

        Public Sub ResetDisabledBackColor()
            DisabledBackColor = SystemColors.Control
        End Sub

        Public Sub ResetDisabledForeColor()
            DisabledForeColor = SystemColors.GrayText
        End Sub

        Public Overridable Property TextHAlign As AlignHorizontal
            Get
                Return m_TextHAlign
            End Get
            Set(ByVal value As AlignHorizontal)
                m_TextHAlign = value
                Select Case value
                    Case AlignHorizontal.Center : TextAlign = HorizontalAlignment.Center
                    Case AlignHorizontal.Right : TextAlign = HorizontalAlignment.Right
                    Case Else : TextAlign = HorizontalAlignment.Left
                End Select
            End Set
        End Property

        ''' <summary>Insert or overwrite typing; Insert key toggles it.</summary>
        Public Property EditMode As EditMode
            Get
                Return m_EditMode
            End Get
            Set(ByVal value As EditMode)
                If m_EditMode = value Then Return
                m_EditMode = value
                RaiseEvent EditStatusChanged(Me, New EditStatusChangedEventArgs(value))
            End Set
        End Property
#End Region

#Region "Tip"
        Public Property TipInfo As TipInfo
            Get
                Return m_TipInfo
            End Get
            Set(ByVal value As TipInfo)
                m_TipInfo = If(value, New TipInfo)
            End Set
        End Property

        ''' <summary>Shows TipInfo as a balloon below the control.</summary>
        Public Sub ShowTip()
            m_Balloon.Show(m_TipInfo, Me)
        End Sub

        Public Sub CloseTip()
            If m_Balloon.Close(Me) Then RaiseEvent TipClosed(Me, New TipClosedEventArgs)
        End Sub
#End Region

#Region "Editing"
        Public Property Shortcuts As ShortcutCollection
            Get
                Return m_Shortcuts
            End Get
            Set(ByVal value As ShortcutCollection)
                m_Shortcuts = If(value, New ShortcutCollection)
            End Set
        End Property

        ''' <summary>Whether a typed character may go in at all.</summary>
        Protected Overridable Function AcceptChar(ByVal c As Char) As Boolean
            Return True
        End Function

        ''' <summary>Whether the text may become newText; False leaves the text as it is.</summary>
        Protected MustOverride Function AcceptEdit(ByVal newText As String) As Boolean

        ''' <summary>Writes the text without any check (formatting of the subclasses).</summary>
        Protected Sub SetBaseText(ByVal value As String)
            MyBase.Text = value
        End Sub

        Protected Sub RaiseInvalidInput()
            RaiseEvent InvalidInput(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The text with s in place of the selection.</summary>
        Private Function Replaced(ByVal s As String, ByVal start As Integer, ByVal length As Integer) As String
            Dim t As String = MyBase.Text
            start = Math.Min(start, t.Length)
            Return t.Substring(0, start) & s & t.Substring(Math.Min(start + length, t.Length))
        End Function

        Private Function TryEdit(ByVal newText As String, ByVal caret As Integer) As Boolean
            If newText = MyBase.Text Then Return True
            If Not AcceptEdit(newText) Then Return False
            m_UndoText = MyBase.Text
            SetBaseText(newText)
            SelectionStart = Math.Min(caret, newText.Length)
            SelectionLength = 0
            Modified = True
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            m_SuppressChar = False
            MyBase.OnKeyDown(e)
            If e.Handled Then
                ' a key the handlers took types no character either
                m_SuppressChar = True
                Return
            End If
            If [ReadOnly] Then Return
            If e.KeyData = Keys.Delete Then
                e.Handled = True
                If SelectionLength > 0 Then
                    TryEdit(Replaced("", SelectionStart, SelectionLength), SelectionStart)
                ElseIf SelectionStart < MyBase.Text.Length Then
                    TryEdit(Replaced("", SelectionStart, 1), SelectionStart)
                End If
            ElseIf e.KeyData = Keys.Insert Then
                EditMode = If(EditMode = EditMode.Insert, EditMode.Overwrite, EditMode.Insert)
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            m_SuppressChar = False
            MyBase.OnKeyUp(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If m_SuppressChar Then
                m_SuppressChar = False
                e.Handled = True
                Return
            End If
            MyBase.OnKeyPress(e)
            If e.Handled OrElse [ReadOnly] Then Return
            Dim c As Char = e.KeyChar
            Dim start As Integer = SelectionStart
            If c = ChrW(8) Then
                e.Handled = True
                If SelectionLength > 0 Then
                    TryEdit(Replaced("", start, SelectionLength), start)
                ElseIf start > 0 Then
                    TryEdit(Replaced("", start - 1, 1), start - 1)
                End If
            ElseIf c >= " "c Then
                e.Handled = True
                If Not AcceptChar(c) Then
                    RaiseInvalidInput()
                    Return
                End If
                Dim length As Integer = SelectionLength
                If length = 0 AndAlso m_EditMode = EditMode.Overwrite AndAlso start < MyBase.Text.Length Then length = 1
                TryEdit(Replaced(c, start, length), start + 1)
            End If
        End Sub

        Public Shadows Sub Paste()
            If [ReadOnly] OrElse Not Clipboard.ContainsText Then Return
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In Clipboard.GetText
                If (Multiline OrElse (c <> vbCr AndAlso c <> vbLf)) AndAlso AcceptChar(c) Then sb.Append(c)
            Next
            If Not TryEdit(Replaced(sb.ToString, SelectionStart, SelectionLength), SelectionStart + sb.Length) Then RaiseInvalidInput()
        End Sub

        Public Shadows Sub Cut()
            If SelectionLength = 0 Then Return
            Copy()
            If Not [ReadOnly] Then TryEdit(Replaced("", SelectionStart, SelectionLength), SelectionStart)
        End Sub

        Public Shadows ReadOnly Property CanUndo As Boolean
            Get
                Return m_UndoText IsNot Nothing AndAlso m_UndoText <> MyBase.Text
            End Get
        End Property

        Public Shadows Sub Undo()
            If CanUndo Then TryEdit(m_UndoText, m_UndoText.Length)
        End Sub
#End Region

#Region "Keys and focus"
        ''' <summary>Runs a shortcut action; True when the key is used up.</summary>
        Protected Overridable Function RunAction(ByVal action As KeyActions) As Boolean
            Select Case action
                Case KeyActions.NextControl
                    RaiseKeyExit(ExitKeys.Forward)
                    MoveFocus(Me, True)
                Case KeyActions.PreviousControl
                    RaiseKeyExit(ExitKeys.Backward)
                    MoveFocus(Me, False)
                Case KeyActions.Submit, KeyActions.EndEdit, KeyActions.Newline, KeyActions.DropDown, KeyActions.CloseDropDown,
                     KeyActions.Increase, KeyActions.Decrease
                    ' left to the TextBox and the form (AcceptButton, new line)
                    Return False
            End Select
            Return True
        End Function

        Friend Shared Sub MoveFocus(ByVal ctl As Control, ByVal forward As Boolean)
            Dim host As Control = If(CType(ctl.FindForm, Control), ctl.Parent)
            If host IsNot Nothing Then host.SelectNextControl(ctl, forward, True, True, True)
        End Sub

        Protected Sub RaiseKeyExit(ByVal key As ExitKeys)
            RaiseEvent KeyExit(Me, New KeyExitEventArgs(key))
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Dim action As KeyActions
            If m_Shortcuts.TryGetAction(keyData, action) AndAlso RunAction(action) Then Return True
            Select Case keyData
                Case Keys.Control Or Keys.V, Keys.Shift Or Keys.Insert
                    Paste()
                    Return True
                Case Keys.Control Or Keys.X, Keys.Shift Or Keys.Delete
                    Cut()
                    Return True
                Case Keys.Control Or Keys.Z
                    Undo()
                    Return True
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Tab : RaiseKeyExit(ExitKeys.Tab)
                Case Keys.Shift Or Keys.Tab : RaiseKeyExit(ExitKeys.ShiftTab)
                Case Keys.Escape : RaiseKeyExit(ExitKeys.Escape)
            End Select
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            If HighlightText Then SelectAll()
            MyBase.OnEnter(e)
        End Sub
#End Region

        ''' <summary>
        ''' BeginInit and EndInit have empty bodies here, so each property set between them applies
        ''' immediately instead of being held back until EndInit, as ISupportInitialize allows.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Balloon.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
