' Stand-in for GrapeCity.Win.Input.Edit (InputMan text box) on the WinForms TextBox.
' TextChanging carries the text as it will be after a keystroke, paste, cut, undo or a Text set by
' code, and can cancel it. Format limits the characters typed ("9" digits, "a" lower-case and "A"
' upper-case letters, as the callers use it); AllowSpace decides on spaces; MaxLength
' counts Shift-JIS bytes when LengthAsByte is set (0 = no limit).
Namespace GrapeCity.Win.Input

    Public Class Edit
        Inherits EditBase

        Private Shared ReadOnly SJis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Private m_MaxLength As Integer

        Public Event TextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs)

        Public Property Format As String = ""
        Public Property AllowSpace As AllowSpace = AllowSpace.Both
        Public Property LengthAsByte As Boolean
        Public Property ImeSentenceMode As ImeSentenceMode
        Public Property AutoConvert As Boolean = True
        Public Property Ellipsis As EllipsisMode
        Public Property IntegralHeight As Boolean
        Public Property OverflowTip As Boolean
        Public Property MaxHistoryCount As Integer
        Public Property ScrollBarMode As ScrollBarMode

        Public ReadOnly Property OverWrite As Boolean
            Get
                Return EditMode = EditMode.Overwrite
            End Get
        End Property

        Public Shadows Property MaxLength As Integer
            Get
                Return m_MaxLength
            End Get
            Set(ByVal value As Integer)
                m_MaxLength = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                If If(value, "") = MyBase.Text Then Return
                Dim e As New TextChangingEventArgs(If(value, ""))
                RaiseEvent TextChanging(Me, e)
                If Not e.Cancel Then MyBase.Text = value
            End Set
        End Property

        Public Sub AboutBox()
            MessageBox.Show("GrapeCity.Win.Input.Edit (stand-in)")
        End Sub

        Protected Overrides Function AcceptChar(ByVal c As Char) As Boolean
            If c = " "c Then Return AllowSpace = AllowSpace.Narrow OrElse AllowSpace = AllowSpace.Both
            If c = "　"c Then Return AllowSpace = AllowSpace.Wide OrElse AllowSpace = AllowSpace.Both
            If String.IsNullOrEmpty(Format) Then Return True
            For Each f As Char In Format
                Select Case f
                    Case "9"c : If c >= "0"c AndAlso c <= "9"c Then Return True
                    Case "a"c : If c >= "a"c AndAlso c <= "z"c Then Return True
                    Case "A"c : If c >= "A"c AndAlso c <= "Z"c Then Return True
                End Select
            Next
            Return False
        End Function

        Protected Overrides Function AcceptEdit(ByVal newText As String) As Boolean
            If m_MaxLength > 0 AndAlso newText.Length > MyBase.Text.Length Then
                Dim length As Integer = If(LengthAsByte, SJis.GetByteCount(newText), newText.Length)
                If length > m_MaxLength Then Return False
            End If
            Dim e As New TextChangingEventArgs(newText)
            RaiseEvent TextChanging(Me, e)
            Return Not e.Cancel
        End Function
    End Class

End Namespace
