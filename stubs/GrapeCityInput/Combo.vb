' Stand-in for GrapeCity.Win.Input.Combo (InputMan combo box) on the WinForms ComboBox.
' Items are ComboItems (a plain value added becomes one); DataSource with ValueMember and
' DescriptionMember fills them from a list. TextChanging carries the text as it will be after a
' keystroke, paste or Text set by code and can cancel it; Shortcuts, KeyExit and TipInfo work as on Edit.
Imports System.ComponentModel

Namespace GrapeCity.Win.Input

    Public Class Combo
        Inherits ComboBox
        Implements ISupportInitialize

        Private ReadOnly m_Items As ComboItemCollection
        Private m_TipInfo As New TipInfo
        Private ReadOnly m_Balloon As New TipBalloon
        Private m_Shortcuts As New ShortcutCollection
        Private m_UndoText As String
        Private m_DataSource As Object
        Private m_ValueMember As String = ""
        Private m_DescriptionMember As String = ""
        Private m_SuppressChar As Boolean

        Public Event TextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs)
        Public Event KeyExit(ByVal sender As Object, ByVal e As KeyExitEventArgs)
        Public Event TipClosed(ByVal sender As Object, ByVal e As TipClosedEventArgs)

        Public Sub New()
            m_Items = New ComboItemCollection(Me)
        End Sub

        ''' <summary>
        ''' In this stub BorderStyle, SingleBorderColor, ControlEffect, LiteralColor, TextHAlign,
        ''' TextVAlign, TextMargins and HighlightText are only stored and never read, so they change
        ''' neither the drawing, the text alignment nor the selection on focus. InputMan draws and
        ''' aligns the combo by these properties.
        ''' </summary>
        Public Shadows Property BorderStyle As BorderStyle = BorderStyle.Fixed3D
        Public Property SingleBorderColor As Color = SystemColors.WindowFrame
        Public Overridable Property ControlEffect As ControlEffect
        Public Property LiteralColor As Color = SystemColors.WindowText
        Public Property TextHAlign As AlignHorizontal
        Public Property TextVAlign As AlignVertical
        Public Property TextMargins As New Margins
        Public Property HighlightText As HighlightText
        Public Property DropDown As New DropDown
        Public Property Spin As New Spin
        ''' <summary>A read-only combo takes no typing and does not drop down.</summary>
        Public Property [ReadOnly] As Boolean

        Public Property Value As String
            Get
                Return Text
            End Get
            Set(ByVal v As String)
                Text = v
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                If If(value, "") = MyBase.Text Then Return
                If Not RaiseTextChanging(If(value, "")) Then Return
                MyBase.Text = value
            End Set
        End Property

        Public Shadows ReadOnly Property Items As ComboItemCollection
            Get
                Return m_Items
            End Get
        End Property

        Public Shadows Property SelectedItem As ComboItem
            Get
                Return TryCast(MyBase.SelectedItem, ComboItem)
            End Get
            Set(ByVal value As ComboItem)
                MyBase.SelectedItem = value
            End Set
        End Property

#Region "Data source"
        Public Shadows Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                m_DataSource = value
                FillFromSource()
            End Set
        End Property

        Public Shadows Property ValueMember As String
            Get
                Return m_ValueMember
            End Get
            Set(ByVal value As String)
                m_ValueMember = If(value, "")
                FillFromSource()
            End Set
        End Property

        Public Property DescriptionMember As String
            Get
                Return m_DescriptionMember
            End Get
            Set(ByVal value As String)
                m_DescriptionMember = If(value, "")
                FillFromSource()
            End Set
        End Property

        ''' <summary>One item per row of the source: Content and Value from ValueMember, Description from DescriptionMember ("Table.Column" names a table of a DataSet).</summary>
        Private Sub FillFromSource()
            m_Items.Clear()
            If m_DataSource Is Nothing OrElse m_ValueMember = "" Then Return
            Dim dot As Integer = m_ValueMember.LastIndexOf("."c)
            Dim list As IList = TryCast(ListBindingHelper.GetList(m_DataSource, If(dot < 0, "", m_ValueMember.Substring(0, dot))), IList)
            If list Is Nothing Then Return
            For Each row As Object In list
                Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(row)
                Dim v As PropertyDescriptor = props.Find(m_ValueMember.Substring(dot + 1), True)
                Dim d As PropertyDescriptor = props.Find(m_DescriptionMember.Substring(m_DescriptionMember.LastIndexOf("."c) + 1), True)
                Dim item As New ComboItem(If(v Is Nothing, Nothing, v.GetValue(row)))
                If d IsNot Nothing Then item.Description = d.GetValue(row)
                m_Items.Add(item)
            Next
        End Sub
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

        Private Function RaiseTextChanging(ByVal result As String) As Boolean
            Dim e As New TextChangingEventArgs(result)
            RaiseEvent TextChanging(Me, e)
            Return Not e.Cancel
        End Function

        Private Function Replaced(ByVal s As String, ByVal start As Integer, ByVal length As Integer) As String
            Dim t As String = MyBase.Text
            start = Math.Min(start, t.Length)
            Return t.Substring(0, start) & s & t.Substring(Math.Min(start + length, t.Length))
        End Function

        Private Sub TryEdit(ByVal newText As String, ByVal caret As Integer)
            If newText = MyBase.Text OrElse Not RaiseTextChanging(newText) Then Return
            m_UndoText = MyBase.Text
            MyBase.Text = newText
            SelectionStart = Math.Min(caret, newText.Length)
            SelectionLength = 0
        End Sub

        Private ReadOnly Property Editable As Boolean
            Get
                Return DropDownStyle <> ComboBoxStyle.DropDownList AndAlso Not [ReadOnly]
            End Get
        End Property

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            m_SuppressChar = False
            MyBase.OnKeyDown(e)
            If e.Handled Then
                m_SuppressChar = True
            ElseIf e.KeyData = Keys.Delete AndAlso Editable Then
                e.Handled = True
                TryEdit(Replaced("", SelectionStart, Math.Max(SelectionLength, 1)), SelectionStart)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If m_SuppressChar Then
                m_SuppressChar = False
                e.Handled = True
                Return
            End If
            MyBase.OnKeyPress(e)
            If e.Handled OrElse DropDownStyle = ComboBoxStyle.DropDownList Then Return
            Dim c As Char = e.KeyChar
            Dim start As Integer = SelectionStart
            If c = ChrW(8) Then
                e.Handled = True
                If Not Editable Then Return
                If SelectionLength > 0 Then
                    TryEdit(Replaced("", start, SelectionLength), start)
                ElseIf start > 0 Then
                    TryEdit(Replaced("", start - 1, 1), start - 1)
                End If
            ElseIf c >= " "c Then
                e.Handled = True
                If Editable Then TryEdit(Replaced(c, start, SelectionLength), start + 1)
            End If
        End Sub

        Public Sub Copy()
            If SelectedText <> "" Then Clipboard.SetText(SelectedText)
        End Sub

        Public Sub Cut()
            If SelectedText = "" Then Return
            Copy()
            If Editable Then TryEdit(Replaced("", SelectionStart, SelectionLength), SelectionStart)
        End Sub

        Public Sub Paste()
            If Not Editable OrElse Not Clipboard.ContainsText Then Return
            Dim s As String = Clipboard.GetText.Replace(vbCr, "").Replace(vbLf, "")
            TryEdit(Replaced(s, SelectionStart, SelectionLength), SelectionStart + s.Length)
        End Sub

        Public ReadOnly Property CanUndo As Boolean
            Get
                Return m_UndoText IsNot Nothing AndAlso m_UndoText <> MyBase.Text
            End Get
        End Property

        Public Sub Undo()
            If CanUndo Then TryEdit(m_UndoText, m_UndoText.Length)
        End Sub
#End Region

#Region "Keys"
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Dim action As KeyActions
            If m_Shortcuts.TryGetAction(keyData, action) Then
                Select Case action
                    Case KeyActions.NextControl
                        RaiseEvent KeyExit(Me, New KeyExitEventArgs(ExitKeys.Forward))
                        EditBase.MoveFocus(Me, True)
                        Return True
                    Case KeyActions.PreviousControl
                        RaiseEvent KeyExit(Me, New KeyExitEventArgs(ExitKeys.Backward))
                        EditBase.MoveFocus(Me, False)
                        Return True
                    Case KeyActions.DropDown, KeyActions.CloseDropDown
                        If Not [ReadOnly] AndAlso DropDown.Enabled Then DroppedDown = (action = KeyActions.DropDown)
                        Return True
                End Select
            End If
            If [ReadOnly] AndAlso (keyData = (Keys.Alt Or Keys.Down) OrElse keyData = Keys.F4 OrElse keyData = Keys.Up OrElse keyData = Keys.Down) Then Return True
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
                Case Keys.Tab : RaiseEvent KeyExit(Me, New KeyExitEventArgs(ExitKeys.Tab))
                Case Keys.Shift Or Keys.Tab : RaiseEvent KeyExit(Me, New KeyExitEventArgs(ExitKeys.ShiftTab))
                Case Keys.Escape : RaiseEvent KeyExit(Me, New KeyExitEventArgs(ExitKeys.Escape))
            End Select
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
            If [ReadOnly] OrElse Not DropDown.Enabled Then
                BeginInvoke(New MethodInvoker(Sub() DroppedDown = False))
            End If
            MyBase.OnDropDown(e)
        End Sub
#End Region

        ''' <summary>
        ''' BeginInit and EndInit have empty bodies here, so each property set between them takes
        ''' effect at once. For example, DataSource, ValueMember and DescriptionMember each refill
        ''' the items as soon as they are set. ISupportInitialize exists so that a control can hold
        ''' such work back until EndInit.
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

    ''' <summary>Items of a Combo; a value that is no ComboItem is added as one.</summary>
    Public Class ComboItemCollection
        Implements IEnumerable

        Private ReadOnly m_Owner As ComboBox

        Friend Sub New(ByVal owner As ComboBox)
            m_Owner = owner
        End Sub

        Public Function Add(ByVal item As Object) As Integer
            Return m_Owner.Items.Add(If(TryCast(item, ComboItem), New ComboItem(item)))
        End Function

        Public Sub AddRange(ByVal items() As ComboItem)
            For Each i As ComboItem In items
                m_Owner.Items.Add(i)
            Next
        End Sub

        Public Sub Clear()
            m_Owner.Items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Owner.Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ComboItem
            Get
                Return CType(m_Owner.Items(index), ComboItem)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Owner.Items.GetEnumerator
        End Function
    End Class

End Namespace
