' Stand-in for the small helper types of the GrapeCity InputMan controls (GrapeCity.Win.Input):
' tips, shortcut keys, button settings, number and date formats, combo items, event arguments and Ime.
Imports System.ComponentModel

Namespace GrapeCity.Win.Input

    ''' <summary>Balloon text an input control shows (ShowTip); an empty caption and text show nothing.</summary>
    Public Class TipInfo
        Public Property Caption As String = ""
        Public Property Text As String = ""
        Public Property Icon As IconType = IconType.None

        Public Sub New()
        End Sub

        ''' <summary>The designer's form: caption and text with their fonts and colours, the icon and the show time; the stand-in keeps the texts and the icon.</summary>
        Public Sub New(ByVal caption As String, ByVal captionFont As Font, ByVal captionRtl As Boolean, ByVal captionColor As Color, ByVal text As String, ByVal textFont As Font, ByVal textRtl As Boolean, ByVal textColor As Color, ByVal backColor As Color, ByVal icon As IconType, ByVal duration As Integer, ByVal balloon As Boolean)
            Me.Caption = caption : Me.Text = text : Me.Icon = icon
        End Sub
    End Class

    ''' <summary>The balloon in which an input control (Edit, Combo) shows its TipInfo, below the control.</summary>
    Friend Class TipBalloon
        Private m_Tip As ToolTip
        Private m_Shown As Boolean

        Public Sub Show(ByVal info As TipInfo, ByVal owner As Control)
            If info.Caption = "" AndAlso info.Text = "" Then Return
            If m_Tip Is Nothing Then m_Tip = New ToolTip With {.IsBalloon = True}
            m_Tip.ToolTipTitle = info.Caption
            m_Tip.ToolTipIcon = If(info.Icon = IconType.Error, ToolTipIcon.Error,
                                If(info.Icon = IconType.Warning, ToolTipIcon.Warning,
                                If(info.Icon = IconType.Information, ToolTipIcon.Info, ToolTipIcon.None)))
            m_Tip.Show(If(info.Text = "", info.Caption, info.Text), owner, 0, Math.Max(owner.Height, 1))
            m_Shown = True
        End Sub

        ''' <summary>Hides a shown balloon; True when there was one.</summary>
        Public Function Close(ByVal owner As Control) As Boolean
            If Not m_Shown Then Return False
            m_Tip.Hide(owner)
            m_Shown = False
            Return True
        End Function

        Public Sub Dispose()
            If m_Tip IsNot Nothing Then m_Tip.Dispose()
        End Sub
    End Class

    ''' <summary>Keys mapped to actions; the input controls run them before their own key handling.</summary>
    Public Class ShortcutCollection
        Private ReadOnly m_Map As New Dictionary(Of Keys, KeyActions)

        Public Sub New()
        End Sub

        ''' <summary>Keys as the designers write them: "Enter", "Shift+Enter", "Ctrl+Add".</summary>
        Public Sub New(ByVal keyNames() As String, ByVal actions() As KeyActions)
            For i As Integer = 0 To keyNames.Length - 1
                Dim k As Keys = Keys.None
                For Each part As String In keyNames(i).Split("+"c)
                    Select Case part.Trim.ToLowerInvariant
                        Case "shift" : k = k Or Keys.Shift
                        Case "ctrl", "control" : k = k Or Keys.Control
                        Case "alt" : k = k Or Keys.Alt
                        Case Else : k = k Or CType([Enum].Parse(GetType(Keys), part.Trim, True), Keys)
                    End Select
                Next
                m_Map(k) = actions(i)
            Next
        End Sub

        Public Sub Add(ByVal key As Keys, ByVal action As KeyActions)
            m_Map(key) = action
        End Sub

        Public Sub Remove(ByVal key As Keys)
            m_Map.Remove(key)
        End Sub

        Friend Function TryGetAction(ByVal key As Keys, ByRef action As KeyActions) As Boolean
            Return m_Map.TryGetValue(key, action)
        End Function
    End Class

    ''' <summary>Drop-down button settings of an input control.</summary>
    Public Class DropDown
        Public Property Enabled As Boolean = True
        Public Property Visible As Visibility = Visibility.Auto
        Public Property Position As ButtonPosition

        Public Sub New()
        End Sub

        Public Sub New(ByVal position As ButtonPosition, ByVal enabled As Boolean, ByVal visible As Visibility, ByVal flatStyle As FlatStyle)
            Me.Position = position
            Me.Enabled = enabled
            Me.Visible = visible
        End Sub
    End Class

    ''' <summary>Spin button settings; Increase and Decrease shortcuts run only while Enabled.</summary>
    Public Class Spin
        Public Property Enabled As Boolean = True
        Public Property Visible As Visibility = Visibility.Auto

        Public Sub New()
        End Sub

        ''' <summary>The designer's form; the stand-in keeps Enabled (the third value) and Visible.</summary>
        Public Sub New(ByVal increment As Integer, ByVal wheelIncrement As Integer, ByVal enabled As Boolean, ByVal wrap As Boolean, ByVal position As ButtonPosition, ByVal flat As Boolean, ByVal visible As Visibility, ByVal flatStyle As FlatStyle)
            Me.Enabled = enabled : Me.Visible = visible
        End Sub
    End Class

    Public Class Margins
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub
    End Class

    ''' <summary>How a Number shows its value: Digit is a .NET pattern such as "##,###"; Zero and Null stand for 0 and no value.</summary>
    Public Class NumberFormat
        Public Property Digit As String = "##,##0"
        Public Property PositivePrefix As String = ""
        Public Property PositiveSuffix As String = ""
        Public Property NegativePrefix As String = "-"
        Public Property NegativeSuffix As String = ""
        Public Property Zero As String = ""
        Public Property Null As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal digit As String, ByVal positivePrefix As String, ByVal positiveSuffix As String, ByVal negativePrefix As String,
                       ByVal negativeSuffix As String, ByVal zero As String, ByVal null As String)
            Me.Digit = digit : Me.PositivePrefix = positivePrefix : Me.PositiveSuffix = positiveSuffix
            Me.NegativePrefix = negativePrefix : Me.NegativeSuffix = negativeSuffix : Me.Zero = zero : Me.Null = null
        End Sub

        Friend Function FormatValue(ByVal value As Decimal?) As String
            If Not value.HasValue Then Return Null
            If value.Value = 0D AndAlso Zero <> "" Then Return Zero
            Dim body As String = System.Math.Abs(value.Value).ToString(Digit, Globalization.CultureInfo.InvariantCulture)
            If value.Value < 0D Then Return NegativePrefix & body & NegativeSuffix
            Return PositivePrefix & body & PositiveSuffix
        End Function

        ''' <summary>Places after the decimal point that Digit allows.</summary>
        Friend ReadOnly Property DecimalPlaces As Integer
            Get
                Dim p As Integer = Digit.IndexOf("."c)
                Return If(p < 0, 0, Digit.Length - p - 1)
            End Get
        End Property
    End Class

    Public Class NumberDisplayFormat
        Inherits NumberFormat

        Public Sub New()
        End Sub

        Public Sub New(ByVal digit As String, ByVal positivePrefix As String, ByVal positiveSuffix As String, ByVal negativePrefix As String,
                       ByVal negativeSuffix As String, ByVal zero As String, ByVal null As String)
            MyBase.New(digit, positivePrefix, positiveSuffix, negativePrefix, negativeSuffix, zero, null)
        End Sub
    End Class

    ''' <summary>A date pattern with Japanese-era fields (see DateTimeEx.Format).</summary>
    Public Class DateFormat
        Public Property Pattern As String = "yyyy/MM/dd"
    End Class

    Public Class DropDownCalendar
        Public Property HeaderFormat As String = "yyyy/MM"
        Public Property UseHeaderFormat As Boolean
        Public Property TodayImage As Image
    End Class

    ''' <summary>Date value of the Date control, with formatting in Japanese eras.</summary>
    <TypeConverter(GetType(DateTimeExConverter))>
    Public Class DateTimeEx
        Private Shared ReadOnly Eras() As Tuple(Of Date, String, String) = {
            Tuple.Create(#1868/09/08#, "明治", "M"), Tuple.Create(#1912/07/30#, "大正", "T"),
            Tuple.Create(#1926/12/25#, "昭和", "S"), Tuple.Create(#1989/01/08#, "平成", "H"),
            Tuple.Create(#2019/05/01#, "令和", "R")}

        Public ReadOnly Property BaseDate As Date

        Public Sub New(ByVal value As Date)
            BaseDate = value
        End Sub

        Public Shared Function Parse(ByVal s As String) As DateTimeEx
            Return New DateTimeEx(Date.Parse(s, Globalization.CultureInfo.InvariantCulture))
        End Function

        Private Function EraIndex() As Integer
            For i As Integer = Eras.Length - 1 To 0 Step -1
                If BaseDate.Date >= Eras(i).Item1 Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Formats with ggg (era name), gg (its first character), g (era letter), e/ee (era year),
        ''' yyyy, M/MM, d/dd; other characters are copied. A date before the first era gets the
        ''' western year in place of the era fields.
        ''' </summary>
        Public Function Format(ByVal pattern As String) As String
            Dim era As Integer = EraIndex()
            Dim eraYear As Integer = If(era < 0, BaseDate.Year, BaseDate.Year - Eras(Math.Max(era, 0)).Item1.Year + 1)
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            While i < pattern.Length
                Dim c As Char = pattern(i)
                Dim n As Integer = 1
                While i + n < pattern.Length AndAlso pattern(i + n) = c
                    n += 1
                End While
                Select Case c
                    Case "g"c
                        If era >= 0 Then sb.Append(If(n >= 3, Eras(era).Item2, If(n = 2, Eras(era).Item2.Substring(0, 1), Eras(era).Item3)))
                    Case "e"c : sb.Append(eraYear.ToString(New String("0"c, n)))
                    Case "y"c : sb.Append(BaseDate.Year.ToString(New String("0"c, n)))
                    Case "M"c : sb.Append(BaseDate.Month.ToString(New String("0"c, n)))
                    Case "d"c : sb.Append(BaseDate.Day.ToString(New String("0"c, n)))
                    Case Else : sb.Append(c, n)
                End Select
                i += n
            End While
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Reads text typed into a Date: an era (name, first character or letter) with era year,
        ''' month and day, or a western date. Returns Nothing when it is no date.
        ''' </summary>
        Friend Shared Function FromText(ByVal text As String) As DateTimeEx
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In If(text, "").Trim
                ' full-width digits and letters count as their narrow forms
                sb.Append(If(AscW(c) >= &HFF01 AndAlso AscW(c) <= &HFF5E, ChrW(AscW(c) - &HFEE0), c))
            Next
            Dim s As String = sb.ToString
            If s = "" Then Return Nothing
            Dim era As Integer = -1
            For i As Integer = 0 To Eras.Length - 1
                For Each mark As String In {Eras(i).Item2, Eras(i).Item2.Substring(0, 1), Eras(i).Item3, Eras(i).Item3.ToLowerInvariant}
                    If era < 0 AndAlso s.StartsWith(mark) Then era = i : s = s.Substring(mark.Length)
                Next
            Next
            Dim parts() As String = System.Text.RegularExpressions.Regex.Split(s.Trim, "[^0-9]+")
            Dim nums As New List(Of Integer)
            For Each p As String In parts
                If p <> "" Then nums.Add(CInt(p))
            Next
            If nums.Count <> 3 Then Return Nothing
            Dim y As Integer = If(era < 0, nums(0), Eras(era).Item1.Year + nums(0) - 1)
            If nums(1) < 1 OrElse nums(1) > 12 OrElse nums(2) < 1 OrElse y < 1 OrElse y > 9999 OrElse nums(2) > Date.DaysInMonth(y, nums(1)) Then Return Nothing
            Dim d As New Date(y, nums(1), nums(2))
            ' an era year must fall inside that era
            If era >= 0 AndAlso (d < Eras(era).Item1 OrElse (era < Eras.Length - 1 AndAlso d >= Eras(era + 1).Item1)) Then Return Nothing
            Return New DateTimeEx(d)
        End Function

        Public Overrides Function ToString() As String
            Return BaseDate.ToString("yyyy/MM/dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>Lets a DefaultValue attribute name a DateTimeEx as text.</summary>
    Public Class DateTimeExConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return DateTimeEx.Parse(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    ''' <summary>An item of a Combo: Content is shown, Value and Description are carried.</summary>
    Public Class ComboItem
        Public Property Content As Object
        Public Property Value As Object
        Public Property Description As Object
        Public Property Enabled As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal content As Object)
            Me.Content = content
            Me.Value = content
        End Sub

        Public Sub New(ByVal imageIndex As Integer, ByVal image As Image, ByVal content As Object, ByVal description As Object, ByVal value As Object,
                       ByVal backColor As Color, ByVal enabled As Boolean, ByVal foreColor As Color, ByVal tag As Object, ByVal visible As Boolean)
            Me.Content = content
            Me.Description = description
            Me.Value = value
            Me.Enabled = enabled
        End Sub

        Public Overrides Function ToString() As String
            Return If(Content Is Nothing, "", Content.ToString)
        End Function
    End Class

    Public Class TextChangingEventArgs
        Inherits CancelEventArgs

        ''' <summary>The text as it will be after the change.</summary>
        Public ReadOnly Property Result As String

        Public Sub New(ByVal result As String)
            Me.Result = result
        End Sub
    End Class

    Public Class KeyExitEventArgs
        Inherits EventArgs

        Public ReadOnly Property Key As ExitKeys

        Public Sub New(ByVal key As ExitKeys)
            Me.Key = key
        End Sub
    End Class

    Public Class DropDownOpenEventArgs
        Inherits CancelEventArgs
    End Class

    Public Class EditStatusChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property EditMode As EditMode

        Public Sub New(ByVal mode As EditMode)
            EditMode = mode
        End Sub
    End Class

    Public Class TipClosedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>IME sentence mode of the input controls (kept on the control; Linux has no IME here).</summary>
    Public Class Ime
        Inherits Component

        Public Function GetImeSentenceMode(ByVal control As Control) As ImeSentenceMode
            Dim e As Edit = TryCast(control, Edit)
            Return If(e Is Nothing, ImeSentenceMode.Normal, e.ImeSentenceMode)
        End Function

        Public Sub SetImeSentenceMode(ByVal control As Control, ByVal mode As ImeSentenceMode)
            Dim e As Edit = TryCast(control, Edit)
            If e IsNot Nothing Then e.ImeSentenceMode = mode
        End Sub
    End Class

End Namespace
