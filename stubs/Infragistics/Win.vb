' Stand-in for the shared part of the Infragistics controls (Infragistics.Win): Appearance objects
' that the controls apply when they change, the draw-filter interface that UltraLabel calls while
' painting, and the enumerations the callers name.
Imports System.ComponentModel

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum HAlign
        [Default] = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VAlign
        [Default] = 0
        Top = 1
        Middle = 2
        Bottom = 3
    End Enum

    Public Enum Alpha
        [Default] = 0
        Opaque = 1
        Transparent = 2
        UseAlphaLevel = 3
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        None = 1
        Solid = 2
        Inset = 3
        Raised = 4
        Etched = 5
        Rounded1 = 6
        Rounded4 = 7
        TwoColor = 8
        Dotted = 9
        Dashed = 10
        InsetSoft = 11
        RaisedSoft = 12
        WindowsVista = 13
        Rounded1Etched = 14
        Rounded4Thick = 15
    End Enum

    Public Enum UIElementButtonStyle
        [Default] = 0
        Flat = 1
        Button3D = 2
    End Enum

    Public Enum ScaleImage
        [Default] = 0
        Never = 1
        Always = 2
        OnlyWhenNeeded = 3
    End Enum

    Public Enum ImageBackgroundStyle
        [Default] = 0
        Centered = 1
        Stretched = 2
        Tiled = 3
    End Enum

    Public Enum EditCheckStyle
        [Default] = 0
        Check = 1
        Button = 2
    End Enum

    <Flags>
    Public Enum DrawPhase
        None = 0
        BeforeDrawBackColor = 1
        BeforeDrawImageBackground = 2
        BeforeDrawBorders = 4
        BeforeDrawForeground = 8
        BeforeDrawChildElements = 16
    End Enum

    ''' <summary>Font settings of an Appearance; empty values leave the control's font.</summary>
    Public Class FontData
        Private ReadOnly m_Owner As Appearance
        Private m_Name As String
        Private m_SizeInPoints As Single

        Friend Sub New(ByVal owner As Appearance)
            m_Owner = owner
        End Sub

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
                m_Owner.OnChanged()
            End Set
        End Property

        Public Property SizeInPoints As Single
            Get
                Return m_SizeInPoints
            End Get
            Set(ByVal value As Single)
                m_SizeInPoints = value
                m_Owner.OnChanged()
            End Set
        End Property

        Friend Function FontFor(ByVal baseFont As Font) As Font
            If String.IsNullOrEmpty(m_Name) AndAlso m_SizeInPoints <= 0 Then Return baseFont
            Return New Font(If(String.IsNullOrEmpty(m_Name), baseFont.FontFamily.Name, m_Name), If(m_SizeInPoints > 0, m_SizeInPoints, baseFont.SizeInPoints), baseFont.Style)
        End Function
    End Class

    ''' <summary>
    ''' Colours, font, image and alignment of a control or one of its parts. Empty values mean
    ''' "the control's own"; every change is reported to the controls that use this Appearance.
    ''' </summary>
    Public Class Appearance
        Private m_BackColor As Color = Color.Empty
        Private m_ForeColor As Color = Color.Empty
        Private m_BorderColor As Color = Color.Empty
        Private m_Image As Object
        Private m_ImageBackground As Image
        Private m_TextHAlign As HAlign
        Private m_TextVAlign As VAlign
        Private m_ImageHAlign As HAlign
        Private m_ImageVAlign As VAlign

        Friend Event Changed As EventHandler

        Public Sub New()
            FontData = New FontData(Me)
        End Sub

        Public ReadOnly Property FontData As FontData
        Public Property ImageBackgroundStyle As ImageBackgroundStyle
        ''' <summary>
        ''' AlphaLevel, ForegroundAlpha and BorderAlpha are only stored; ApplyTo never reads them,
        ''' so no transparency setting reaches the control here.
        ''' </summary>
        Public Property AlphaLevel As Short
        Public Property ForegroundAlpha As Alpha
        Public Property BorderAlpha As Alpha

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property BackColor As Color
            Get
                Return m_BackColor
            End Get
            Set(ByVal value As Color)
                m_BackColor = value : OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value : OnChanged()
            End Set
        End Property

        ''' <summary>
        ''' BorderColor is stored and reported as a change, but ApplyTo never uses it, unlike the
        ''' Infragistics Appearance, which paints the border in this colour.
        ''' </summary>
        Public Property BorderColor As Color
            Get
                Return m_BorderColor
            End Get
            Set(ByVal value As Color)
                m_BorderColor = value : OnChanged()
            End Set
        End Property

        ''' <summary>An Image (or an image list index the stand-in ignores).</summary>
        Public Property Image As Object
            Get
                Return m_Image
            End Get
            Set(ByVal value As Object)
                m_Image = value : OnChanged()
            End Set
        End Property

        Public Property ImageBackground As Image
            Get
                Return m_ImageBackground
            End Get
            Set(ByVal value As Image)
                m_ImageBackground = value : OnChanged()
            End Set
        End Property

        Public Property TextHAlign As HAlign
            Get
                Return m_TextHAlign
            End Get
            Set(ByVal value As HAlign)
                m_TextHAlign = value : OnChanged()
            End Set
        End Property

        Public Property TextVAlign As VAlign
            Get
                Return m_TextVAlign
            End Get
            Set(ByVal value As VAlign)
                m_TextVAlign = value : OnChanged()
            End Set
        End Property

        Public Property ImageHAlign As HAlign
            Get
                Return m_ImageHAlign
            End Get
            Set(ByVal value As HAlign)
                m_ImageHAlign = value : OnChanged()
            End Set
        End Property

        Public Property ImageVAlign As VAlign
            Get
                Return m_ImageVAlign
            End Get
            Set(ByVal value As VAlign)
                m_ImageVAlign = value : OnChanged()
            End Set
        End Property

        Public Property TextHAlignAsString As String
            Get
                Return m_TextHAlign.ToString
            End Get
            Set(ByVal value As String)
                TextHAlign = CType([Enum].Parse(GetType(HAlign), value, True), HAlign)
            End Set
        End Property

        Public Property TextVAlignAsString As String
            Get
                Return m_TextVAlign.ToString
            End Get
            Set(ByVal value As String)
                TextVAlign = CType([Enum].Parse(GetType(VAlign), value, True), VAlign)
            End Set
        End Property

        Friend Shared Function Alignment(ByVal h As HAlign, ByVal v As VAlign, ByVal fallback As ContentAlignment) As ContentAlignment
            Dim col As Integer = If(h = HAlign.Default, CInt(Math.Log(fallback, 2)) Mod 4, CInt(h) - 1)
            Dim row As Integer = If(v = VAlign.Default, CInt(Math.Log(fallback, 2)) \ 4, CInt(v) - 1)
            Return CType(1 << (row * 4 + col), ContentAlignment)
        End Function

        ''' <summary>Puts the set values onto a control (colours, font; text and image placement of buttons and labels).</summary>
        Friend Sub ApplyTo(ByVal c As Control)
            Try
                If Not m_BackColor.IsEmpty Then c.BackColor = m_BackColor
            Catch ex As ArgumentException
                ' a transparent colour on a control that cannot show one
            End Try
            If Not m_ForeColor.IsEmpty Then c.ForeColor = m_ForeColor
            c.Font = FontData.FontFor(c.Font)
            Dim b As ButtonBase = TryCast(c, ButtonBase)
            If b IsNot Nothing Then
                b.TextAlign = Alignment(m_TextHAlign, m_TextVAlign, b.TextAlign)
                b.ImageAlign = Alignment(m_ImageHAlign, m_ImageVAlign, b.ImageAlign)
                If TypeOf m_Image Is Image Then b.Image = CType(m_Image, Image)
            End If
            Dim l As Label = TryCast(c, Label)
            If l IsNot Nothing Then
                l.TextAlign = Alignment(m_TextHAlign, m_TextVAlign, l.TextAlign)
                If TypeOf m_Image Is Image Then l.Image = CType(m_Image, Image)
            End If
            If m_ImageBackground IsNot Nothing Then
                c.BackgroundImage = m_ImageBackground
                ' Tiled and Default are both shown centred here, and only Stretched is honoured,
                ' whereas the Infragistics Appearance tiles the image for Tiled.
                c.BackgroundImageLayout = If(ImageBackgroundStyle = ImageBackgroundStyle.Stretched, ImageLayout.Stretch, ImageLayout.Center)
            End If
        End Sub
    End Class

    ''' <summary>Keeps one Appearance property of a control and re-applies it on every change.</summary>
    Friend NotInheritable Class AppearanceSlot
        Private ReadOnly m_Owner As Control
        Private m_Value As Appearance

        Friend Sub New(ByVal owner As Control)
            m_Owner = owner
            Value = New Appearance
        End Sub

        Friend Property Value As Appearance
            Get
                Return m_Value
            End Get
            Set(ByVal v As Appearance)
                If m_Value IsNot Nothing Then RemoveHandler m_Value.Changed, AddressOf Apply
                m_Value = If(v, New Appearance)
                AddHandler m_Value.Changed, AddressOf Apply
                Apply(Nothing, EventArgs.Empty)
            End Set
        End Property

        Private Sub Apply(ByVal sender As Object, ByVal e As EventArgs)
            m_Value.ApplyTo(m_Owner)
            m_Owner.Invalidate()
        End Sub
    End Class

    ''' <summary>A painted part of a control, as a draw filter sees it.</summary>
    Public Class UIElement
        Public Property Rect As Rectangle
    End Class

    ''' <summary>The text part of a control.</summary>
    Public Class TextUIElementBase
        Inherits UIElement
    End Class

    Public Structure UIElementDrawParams
        Public Property Element As UIElement
        Public Property Graphics As Graphics
    End Structure

    ''' <summary>Lets code draw a part of a control in place of the control.</summary>
    Public Interface IUIElementDrawFilter
        Function GetPhasesToFilter(ByRef drawParams As UIElementDrawParams) As DrawPhase
        ''' <summary>True when the part is drawn and the control's own drawing is skipped.</summary>
        Function DrawElement(ByVal drawPhase As DrawPhase, ByRef drawParams As UIElementDrawParams) As Boolean
    End Interface

End Namespace

Namespace Infragistics.Win.Layout

    Public Enum DefaultableFlowLayoutAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

End Namespace
