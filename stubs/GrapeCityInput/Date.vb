' Stand-in for GrapeCity.Win.Input.Date (InputMan date box) on the WinForms TextBox.
' Value is a DateTimeEx or Nothing. Without focus the text shows DisplayFormat.Pattern, with focus
' Format.Pattern; both may hold Japanese-era fields (ggg, g, e ...). Typed text is read on Leave
' (era or western date); text that is no date is refused and the last value shown again.
' F4 or Alt+Down opens a month calendar (DropDownOpen first).
Namespace GrapeCity.Win.Input

    Public Class [Date]
        Inherits EditBase

        Private m_Value As DateTimeEx
        Private m_Editing As Boolean

        Public Event DropDownOpen(ByVal sender As Object, ByVal e As DropDownOpenEventArgs)
        Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        Public Property Format As New DateFormat
        Public Property DisplayFormat As New DateFormat
        Public Property DefaultValue As DateTimeEx
        Public Property UseDefaultValue As Boolean
        Public Property DropDownCalendar As New DropDownCalendar

        Public Property Value As DateTimeEx
            Get
                Return m_Value
            End Get
            Set(ByVal v As DateTimeEx)
                Dim changed As Boolean = Not Object.Equals(If(m_Value Is Nothing, CType(Nothing, Date?), m_Value.BaseDate), If(v Is Nothing, CType(Nothing, Date?), v.BaseDate))
                m_Value = v
                ShowValue()
                If changed Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub ShowValue()
            If m_Value Is Nothing Then
                SetBaseText("")
            Else
                SetBaseText(m_Value.Format(If(m_Editing, Format.Pattern, DisplayFormat.Pattern)))
            End If
        End Sub

        Protected Overrides Function AcceptEdit(ByVal newText As String) As Boolean
            Return True
        End Function

        ''' <summary>Reads the typed text into Value; False when it is no date.</summary>
        Private Function Commit() As Boolean
            If MyBase.Text.Trim = "" Then
                Value = Nothing
                Return True
            End If
            Dim v As DateTimeEx = DateTimeEx.FromText(MyBase.Text)
            If v Is Nothing Then
                RaiseInvalidInput()
                ShowValue()
                Return False
            End If
            Value = v
            Return True
        End Function

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            m_Editing = True
            ShowValue()
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            Commit()
            m_Editing = False
            ShowValue()
            MyBase.OnLeave(e)
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If (keyData = Keys.F4 OrElse keyData = (Keys.Alt Or Keys.Down)) AndAlso DropDown.Enabled AndAlso Not [ReadOnly] Then
                OpenCalendar()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Sub OpenCalendar()
            Commit()
            Dim e As New DropDownOpenEventArgs
            RaiseEvent DropDownOpen(Me, e)
            If e.Cancel Then Return
            Dim cal As New MonthCalendar With {.MaxSelectionCount = 1}
            If m_Value IsNot Nothing Then cal.SetDate(m_Value.BaseDate)
            Dim popup As New ToolStripDropDown
            popup.Items.Add(New ToolStripControlHost(cal))
            AddHandler cal.DateSelected, Sub(s, a)
                                             Value = New DateTimeEx(a.Start.Date)
                                             popup.Close()
                                         End Sub
            AddHandler popup.Closed, Sub(s, a) popup.Dispose()
            popup.Show(Me, 0, Height)
        End Sub
    End Class

End Namespace
