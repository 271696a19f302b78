' Stand-in for GrapeCity.Win.Input.Number (InputMan numeric box) on the WinForms TextBox.
' Value holds a Decimal or Nothing (no value, apart from zero). Without focus the text shows
' DisplayFormat (Digit pattern, Zero and Null texts, negative prefix); with focus the bare number is
' edited. Typing that would take the value past MaxValue (or below MinValue) is refused.
Namespace GrapeCity.Win.Input

    Public Class Number
        Inherits EditBase

        Private m_Value As Decimal?
        Private m_Editing As Boolean

        Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        Public Property Format As New NumberFormat
        Public Property DisplayFormat As New NumberDisplayFormat
        Public Property MaxValue As Decimal = 99999999999D
        Public Property MinValue As Decimal = -99999999999D
        Public Property NegativeColor As Color = SystemColors.WindowText
        Public Property Spin As New Spin
        Public Property DroppedDown As Boolean
        Public Property ClearAction As ClearAction

        Public Sub New()
            TextHAlign = AlignHorizontal.Right
        End Sub

        ''' <summary>The number (Decimal) or Nothing; a value that is no number is refused.</summary>
        Public Property Value As Object
            Get
                Return m_Value
            End Get
            Set(ByVal v As Object)
                Dim d As Decimal?
                If v Is Nothing OrElse TypeOf v Is DBNull Then
                    d = Nothing
                ElseIf IsNumeric(v) Then
                    d = CDec(v)
                Else
                    RaiseInvalidInput()
                    Return
                End If
                Dim changed As Boolean = Not Nullable.Equals(m_Value, d)
                m_Value = d
                ShowValue()
                If changed Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Text set by code is read as a number; anything else clears the value.</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal s As String)
                Value = Parse(s)
            End Set
        End Property

        Private Sub ShowValue()
            If DisplayFormat Is Nothing Then Return
            If m_Editing Then
                SetBaseText(If(m_Value.HasValue, m_Value.Value.ToString(Globalization.CultureInfo.InvariantCulture), ""))
            Else
                SetBaseText(DisplayFormat.FormatValue(m_Value))
            End If
        End Sub

        Private Function Parse(ByVal s As String) As Decimal?
            If s Is Nothing Then Return Nothing
            Dim t As String = s.Replace(",", "").Trim
            If DisplayFormat IsNot Nothing AndAlso DisplayFormat.NegativePrefix <> "" AndAlso DisplayFormat.NegativePrefix <> "-" AndAlso t.StartsWith(DisplayFormat.NegativePrefix) Then
                t = "-" & t.Substring(DisplayFormat.NegativePrefix.Length)
            End If
            Dim d As Decimal
            If Decimal.TryParse(t, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return Nothing
        End Function

        Protected Overrides Function AcceptChar(ByVal c As Char) As Boolean
            Return (c >= "0"c AndAlso c <= "9"c) OrElse (c = "-"c AndAlso MinValue < 0D) OrElse (c = "."c AndAlso Format.DecimalPlaces > 0)
        End Function

        Protected Overrides Function AcceptEdit(ByVal newText As String) As Boolean
            Dim v As Decimal? = Nothing
            If newText <> "" AndAlso newText <> "-" Then
                v = Parse(newText)
                Dim point As Integer = newText.IndexOf("."c)
                If Not v.HasValue OrElse (point >= 0 AndAlso newText.Length - point - 1 > Format.DecimalPlaces) _
                   OrElse (v.Value > MaxValue AndAlso v.Value >= 0D) OrElse (v.Value < MinValue AndAlso v.Value <= 0D) Then
                    RaiseInvalidInput()
                    Return False
                End If
            End If
            ' ValueChanged follows the new text (handlers read Text)
            m_TypedChange = Not Nullable.Equals(m_Value, v)
            m_Value = v
            Return True
        End Function

        Private m_TypedChange As Boolean

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If m_TypedChange Then
                m_TypedChange = False
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Function RunAction(ByVal action As KeyActions) As Boolean
            If (action = KeyActions.Increase OrElse action = KeyActions.Decrease) AndAlso Spin.Enabled AndAlso Not [ReadOnly] Then
                ' Steps by exactly 1 in this stub. A step past MaxValue or MinValue leaves the
                ' value unchanged rather than wrapping. The increment and wrap values passed to
                ' the designer's Spin constructor are dropped, whereas InputMan steps by that
                ' increment.
                Dim v As Decimal = If(m_Value, 0D) + If(action = KeyActions.Increase, 1D, -1D)
                If v <= MaxValue AndAlso v >= MinValue Then Value = v
                Return True
            End If
            Return MyBase.RunAction(action)
        End Function

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            m_Editing = True
            ShowValue()
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            m_Editing = False
            ShowValue()
            MyBase.OnLeave(e)
        End Sub
    End Class

End Namespace
