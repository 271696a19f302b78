' Stand-in for the GrapeCity ElTabelle cell editors. Each cell holds its own editor object (the
' class names are the ones the UI part compares with GetType.Name); while a cell is edited the
' grid shows a WinForms TextBox or ComboBox over it and the live members below act on that control.
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle.Editors

    Public MustInherit Class GridEditor
        Implements ICloneable

        ''' <summary>The cell this instance belongs to, so a shared instance is cloned on assignment.</summary>
        Friend Owner As Object
        ''' <summary>The in-place control while this editor is being edited, else Nothing.</summary>
        Friend Host As Control

        Public Property [ReadOnly] As Boolean
        Public Property ContextMenu As ContextMenu

        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Dim c As GridEditor = DirectCast(MemberwiseClone(), GridEditor)
            c.Owner = Nothing : c.Host = Nothing
            Return c
        End Function

        ''' <summary>0: not editable (display only), 1: text box, 2: drop-down list.</summary>
        Friend Overridable ReadOnly Property HostKind As Integer
            Get
                Return 1
            End Get
        End Property

        ''' <summary>Text shown in the cell for a value.</summary>
        Friend Overridable Function Display(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return Convert.ToString(value)
        End Function

        ''' <summary>Text put into the in-place editor for a value.</summary>
        Friend Overridable Function EditText(ByVal value As Object) As String
            Return Display(value)
        End Function

        ''' <summary>The value a cell stores when code assigns value.</summary>
        Friend Overridable Function Normalize(ByVal value As Object) As Object
            Return value
        End Function

        ''' <summary>Value for an edited text; False when the text is not acceptable.</summary>
        Friend Overridable Function Parse(ByVal text As String, ByRef value As Object) As Boolean
            value = If(text = "", Nothing, text)
            Return True
        End Function

        Friend Overridable Sub PrepareHost(ByVal box As Control)
        End Sub

        ''' <summary>False for a typed character the editor does not take; made is the text it would make.</summary>
        Friend Overridable Function Accepts(ByVal ch As Char, ByVal made As String) As Boolean
            Return True
        End Function

        Private ReadOnly Property Box As TextBoxBase
            Get
                Return TryCast(Host, TextBoxBase)
            End Get
        End Property

        Private ReadOnly Property Combo As ComboBox
            Get
                Return TryCast(Host, ComboBox)
            End Get
        End Property

        Public Property SelectionStart As Integer
            Get
                If Box IsNot Nothing Then Return Box.SelectionStart
                If Combo IsNot Nothing Then Return Combo.SelectionStart
                Return 0
            End Get
            Set(ByVal value As Integer)
                If Box IsNot Nothing Then Box.SelectionStart = Math.Min(value, Box.TextLength)
                If Combo IsNot Nothing Then Combo.SelectionStart = Math.Min(value, Combo.Text.Length)
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                If Box IsNot Nothing Then Return Box.SelectionLength
                If Combo IsNot Nothing Then Return Combo.SelectionLength
                Return 0
            End Get
            Set(ByVal value As Integer)
                If Box IsNot Nothing Then Box.SelectionLength = value
                If Combo IsNot Nothing Then Combo.SelectionLength = value
            End Set
        End Property

        Public Property SelectedText As String
            Get
                If Box IsNot Nothing Then Return Box.SelectedText
                If Combo IsNot Nothing Then Return Combo.SelectedText
                Return ""
            End Get
            Set(ByVal value As String)
                If Box IsNot Nothing Then Box.SelectedText = value
                If Combo IsNot Nothing Then Combo.SelectedText = value
            End Set
        End Property

        Public ReadOnly Property CanUndo As Boolean
            Get
                Return Box IsNot Nothing AndAlso Box.CanUndo
            End Get
        End Property

        Public Sub Undo()
            If Box IsNot Nothing Then Box.Undo()
        End Sub

        Public Sub Cut()
            If Box IsNot Nothing Then
                Box.Cut()
            ElseIf Combo IsNot Nothing AndAlso Combo.SelectionLength > 0 Then
                Clipboard.SetText(Combo.SelectedText) : Combo.SelectedText = ""
            End If
        End Sub

        Public Sub Copy()
            If Box IsNot Nothing Then
                Box.Copy()
            ElseIf Combo IsNot Nothing AndAlso Combo.SelectionLength > 0 Then
                Clipboard.SetText(Combo.SelectedText)
            End If
        End Sub

        Public Sub Paste()
            If Box IsNot Nothing Then
                Box.Paste()
            ElseIf Combo IsNot Nothing AndAlso Clipboard.ContainsText() Then
                Combo.SelectedText = Clipboard.GetText()
            End If
        End Sub

        Public Sub SelectAll()
            If Box IsNot Nothing Then Box.SelectAll()
            If Combo IsNot Nothing Then Combo.SelectAll()
        End Sub

        ''' <summary>True while the drop-down list of a combo cell is open.</summary>
        Public Property DropDown As Boolean
            Get
                Return Combo IsNot Nothing AndAlso Combo.DroppedDown
            End Get
            Set(ByVal value As Boolean)
                If Combo IsNot Nothing Then Combo.DroppedDown = value
            End Set
        End Property
    End Class

    Public Class TextEditor
        Inherits GridEditor
        Public Property MultiLine As Boolean
        Public Property MaxLength As Integer

        Friend Overrides Sub PrepareHost(ByVal box As Control)
            Dim t As TextBox = DirectCast(box, TextBox)
            t.MaxLength = If(MaxLength > 0, MaxLength, 32767)
        End Sub
    End Class

    Public Class MaskFormat
        Public Sub New()
        End Sub
        Public Sub New(ByVal pattern As String)
            Me.Pattern = pattern
        End Sub
        ''' <summary>Pieces such as "Ａ{1,10}": the number after the comma is the width of the piece.</summary>
        Public Property Pattern As String = ""

        Friend ReadOnly Property Width As Integer
            Get
                Dim w As Integer = 0
                For Each part As String In Pattern.Split("}"c)
                    Dim i As Integer = part.LastIndexOf(","c)
                    Dim n As Integer
                    If i >= 0 AndAlso Integer.TryParse(part.Substring(i + 1), n) Then w += n
                Next
                Return w
            End Get
        End Property
    End Class

    Public Class MaskEditor
        Inherits GridEditor
        Public Property Format As New MaskFormat
        Public Property SpinOnKeys As Boolean

        Public Overrides Function Clone() As Object
            Dim c As MaskEditor = DirectCast(MyBase.Clone(), MaskEditor)
            c.Format = New MaskFormat(Format.Pattern)
            Return c
        End Function

        Friend Overrides Sub PrepareHost(ByVal box As Control)
            DirectCast(box, TextBox).MaxLength = If(Format.Width > 0, Format.Width, 32767)
        End Sub
    End Class

    ''' <summary>Digit is a .NET custom numeric pattern ("#,##0.00"); Zero and Null, when not empty,
    ''' are shown for 0 and for an empty cell.</summary>
    Public Class NumberFormat
        Public Property Digit As String = ""
        Public Property Zero As String = ""
        Public Property Null As String = ""

        Friend Function Apply(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) OrElse TypeOf value Is String AndAlso CStr(value) = "" Then Return Null
            Dim d As Decimal
            If Not Decimal.TryParse(Convert.ToString(value, CultureInfo.CurrentCulture), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return Convert.ToString(value)
            If d = 0 AndAlso Zero <> "" Then Return Zero
            Return d.ToString(If(Digit = "", "0.##########", Digit), CultureInfo.CurrentCulture)
        End Function
    End Class

    Public Class NumberEditor
        Inherits GridEditor
        Public Property Format As New NumberFormat
        Public Property DisplayFormat As New NumberFormat
        Public Property MaxValue As Decimal = 99999999999999D
        Public Property MinValue As Decimal = -99999999999999D
        Public Property SpinOnKeys As Boolean
        Public Property SpinIncrement As Decimal = 1

        Public Overrides Function Clone() As Object
            Dim c As NumberEditor = DirectCast(MyBase.Clone(), NumberEditor)
            c.Format = New NumberFormat With {.Digit = Format.Digit, .Zero = Format.Zero, .Null = Format.Null}
            c.DisplayFormat = New NumberFormat With {.Digit = DisplayFormat.Digit, .Zero = DisplayFormat.Zero, .Null = DisplayFormat.Null}
            Return c
        End Function

        Friend Overrides Function Display(ByVal value As Object) As String
            Return DisplayFormat.Apply(value)
        End Function

        Friend Overrides Function EditText(ByVal value As Object) As String
            Return Format.Apply(value)
        End Function

        ''' <summary>An empty text (or the Null text) is an empty cell, never 0; values are kept within MinValue..MaxValue.</summary>
        Friend Overrides Function Parse(ByVal text As String, ByRef value As Object) As Boolean
            text = text.Trim()
            If text = "" OrElse text = Format.Null OrElse text = DisplayFormat.Null Then
                value = Nothing
                Return True
            End If
            If text = Format.Zero OrElse text = DisplayFormat.Zero Then text = "0"
            Dim d As Decimal
            If Not Decimal.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, d) Then Return False
            value = Math.Max(MinValue, Math.Min(MaxValue, d))
            Return True
        End Function

        ''' <summary>Only the keys that can make its number: digits, the minus sign when MinValue is
        ''' below 0 (once, in front), the decimal point when Format allows decimals (once).</summary>
        Friend Overrides Function Accepts(ByVal ch As Char, ByVal made As String) As Boolean
            Dim nf As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
            If ch >= "0"c AndAlso ch <= "9"c Then Return True
            If ch.ToString() = nf.NegativeSign Then Return MinValue < 0 AndAlso made.LastIndexOf(ch) = 0
            If ch.ToString() = nf.NumberDecimalSeparator Then Return (Format.Digit = "" OrElse Format.Digit.Contains(".")) AndAlso made.IndexOf(ch) = made.LastIndexOf(ch)
            Return False
        End Function
    End Class

    Public Class DateEditor
        Inherits GridEditor
        Public Property SpinOnKeys As Boolean
        Public Property SpinIncrement As Integer = 1
        Public Property DefaultValue As Date
        Public Property UseDefaultValue As Boolean

        ''' <summary>A date given in another type (the UI part stores InputMan's DateTimeEx) is kept as a Date.</summary>
        Friend Overrides Function Normalize(ByVal value As Object) As Object
            Dim d As Date
            If value IsNot Nothing AndAlso Not TypeOf value Is Date AndAlso Date.TryParse(Convert.ToString(value), d) Then Return d
            Return value
        End Function

        Friend Overrides Function Display(ByVal value As Object) As String
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyy/MM/dd")
            Return MyBase.Display(value)
        End Function

        Friend Overrides Function Parse(ByVal text As String, ByRef value As Object) As Boolean
            Dim d As Date
            If text.Trim() = "" Then
                value = Nothing
            ElseIf Date.TryParse(text, d) Then
                value = d
            Else
                Return False
            End If
            Return True
        End Function
    End Class

    Public Class ComboItem
        Public Sub New()
        End Sub
        Public Sub New(ByVal value As Object, ByVal content As Object)
            Me.Value = value : Me.Content = content
        End Sub
        Public Property Value As Object
        Public Property Content As Object
        Public Overrides Function ToString() As String
            Return Convert.ToString(Content)
        End Function
    End Class

    ''' <summary>A drop-down of texts; the cell keeps the chosen text.</summary>
    Public Class ComboBoxEditor
        Inherits GridEditor
        Public Property Items As New List(Of String)
        Public Property MaxLength As Integer
        ''' <summary>MaxLength counts Shift_JIS bytes (the Jalnorex controllers cut the text).</summary>
        Public Property LengthAsByte As Boolean
        ''' <summary>Width of the drop-down list; 0 is the cell's width.</summary>
        Public Property DropDownWidth As Integer

        Public Overrides Function Clone() As Object
            Dim c As ComboBoxEditor = DirectCast(MyBase.Clone(), ComboBoxEditor)
            c.Items = New List(Of String)(Items)
            Return c
        End Function

        Friend Overrides ReadOnly Property HostKind As Integer
            Get
                Return 2
            End Get
        End Property

        Friend Overrides Sub PrepareHost(ByVal box As Control)
            Dim cb As ComboBox = DirectCast(box, ComboBox)
            cb.DropDownStyle = ComboBoxStyle.DropDown
            cb.DropDownWidth = Math.Max(DropDownWidth, 1)
            cb.Items.Clear()
            For Each s As String In Items
                cb.Items.Add(s)
            Next
        End Sub
    End Class

    ''' <summary>A drop-down of items (Value, Content); the cell keeps the Content, as the UI part expects.</summary>
    Public Class SuperiorComboEditor
        Inherits GridEditor
        Public Property Items As New List(Of ComboItem)
        Public Property Editable As Boolean
        ''' <summary>Width of the drop-down list; 0 is the cell's width.</summary>
        Public Property DropDownWidth As Integer
        Public Property ItemHeight As Integer

        Public Overrides Function Clone() As Object
            Dim c As SuperiorComboEditor = DirectCast(MyBase.Clone(), SuperiorComboEditor)
            c.Items = New List(Of ComboItem)(Items)
            Return c
        End Function

        Friend Overrides ReadOnly Property HostKind As Integer
            Get
                Return 2
            End Get
        End Property

        Friend Overrides Sub PrepareHost(ByVal box As Control)
            Dim cb As ComboBox = DirectCast(box, ComboBox)
            cb.DropDownStyle = If(Editable, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            cb.DropDownWidth = Math.Max(DropDownWidth, 1)
            If ItemHeight > 0 Then cb.ItemHeight = ItemHeight
            cb.Items.Clear()
            For Each it As ComboItem In Items
                cb.Items.Add(it)
            Next
        End Sub

        Friend Overrides Function Parse(ByVal text As String, ByRef value As Object) As Boolean
            If Not Editable AndAlso text <> "" AndAlso Not Items.Exists(Function(i) Convert.ToString(i.Content) = text) Then Return False
            Return MyBase.Parse(text, value)
        End Function
    End Class

    ''' <summary>A check box: the cell holds True or False (any value reads as checked when it is
    ''' True or a non-zero number); a click or the space key on the active cell toggles it.</summary>
    Public Class CheckBoxEditor
        Inherits GridEditor
        Friend Overrides ReadOnly Property HostKind As Integer
            Get
                Return 0
            End Get
        End Property

        Friend Shared Function IsChecked(ByVal value As Object) As Boolean
            Dim b As Boolean, d As Decimal
            Dim s As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            Return If(Boolean.TryParse(s, b), b, Decimal.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, d) AndAlso d <> 0)
        End Function
    End Class

    ''' <summary>Display-only editors: shown, never edited, skipped by the Jalnorex Enter walk.</summary>
    Public MustInherit Class DisplayEditor
        Inherits GridEditor
        Friend Overrides ReadOnly Property HostKind As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class LabelEditor
        Inherits DisplayEditor
    End Class

    Public Class LinkLabelEditor
        Inherits DisplayEditor
    End Class

    Public Class ImageEditor
        Inherits DisplayEditor
    End Class

    Public Class ProgressBarEditor
        Inherits DisplayEditor
    End Class

End Namespace
