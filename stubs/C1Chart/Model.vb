' Stand-in for the chart model of the ComponentOne 2D chart (C1.Win.C1Chart): groups of data series
' (points as PointF), axes, value labels, chart labels, header, footer, legend and their styles.
' C1Chart (Chart.vb) draws it and saves and loads it as XML.
Namespace C1.Win.C1Chart

    Public Enum Chart2DTypeEnum
        XYPlot = 0
        Bar = 1
        Pie = 2
        Area = 3
        Histogram = 4
        Gantt = 5
        Radar = 6
        Polar = 7
        [Step] = 8
        Candle = 9
        HiLo = 10
        HiLoOpenClose = 11
        Bubble = 12
    End Enum

    Public Enum ChartRegionEnum
        Nowhere = 0
        ChartArea = 1
        PlotArea = 2
        ChartLabel = 3
        AxisX = 4
        AxisY = 5
        Header = 6
        Footer = 7
        Legend = 8
    End Enum

    Public Enum CoordinateFocusEnum
        XandYCoord = 0
        XCoord = 1
        YCoord = 2
    End Enum

    Public Enum FillTypeEnum
        Solid = 0
        Gradient = 1
        Pattern = 2
    End Enum

    Public Enum HatchStyleEnum
        None = 0
        Horizontal = 1
        Vertical = 2
        Cross = 3
    End Enum

    Public Enum BorderStyleEnum
        None = 0
        Empty = 1
        Solid = 2
        Dashed = 3
        Dotted = 4
    End Enum

    Public Enum AlignHorzEnum
        Near = 0
        Center = 1
        Far = 2
    End Enum

    Public Enum AlignVertEnum
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    Public Enum AttachMethodEnum
        Coordinate = 0
        DataCoordinate = 1
    End Enum

    Public Class Border
        Public Property BorderStyle As BorderStyleEnum
        Public Property Color As Color = Color.Black
    End Class

    Public Class Style
        Public Property BackColor As Color = Color.Transparent
        Public Property BackColor2 As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black
        Public Property Font As Font = New Font(FontFamily.GenericSansSerif, 9.0F)
        Public Property HorizontalAlignment As AlignHorzEnum
        Public Property VerticalAlignment As AlignVertEnum
        Public ReadOnly Property Border As New Border
    End Class

    Public Class Title
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property Image As Image
        Public ReadOnly Property Style As New Style
    End Class

    Public Class Legend
        Public Property Visible As Boolean
        Public ReadOnly Property Style As New Style
    End Class

    Public Class Gridline
        Public Property Color As Color = Color.LightGray
        Public Property Visible As Boolean
    End Class

    Public Class ValueLabel
        Public Property NumericValue As Double
        Public Property Text As String = ""
        Public Property Color As Color = Color.Black
        Public Property BackColor As Color = Color.Transparent
        ''' <summary>Where the label was last drawn.</summary>
        Public Property Rectangle As Rectangle
    End Class

    Public Class ValueLabelsCollection
        Inherits List(Of ValueLabel)

        ''' <summary>The label of an axis value, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal x As Double) As ValueLabel
            Get
                Return Me.FirstOrDefault(Function(v) v.NumericValue = x)
            End Get
        End Property
    End Class

    ''' <summary>An axis; Min and Max follow the data until they are set.</summary>
    Public Class Axis
        Friend Owner As C1Chart
        Friend IsX As Boolean
        Private m_Min As Double = Double.NaN
        Private m_Max As Double = Double.NaN

        Public Property ForeColor As Color = Color.Black
        Public Property Text As String = ""
        Public ReadOnly Property GridMajor As New Gridline
        Public ReadOnly Property GridMinor As New Gridline
        Public ReadOnly Property ValueLabels As New ValueLabelsCollection

        ''' <summary>
        ''' Min and Max follow the data range only while the stored value is Double.NaN, so
        ''' assigning Double.NaN makes them follow it again. The C1Chart axis has separate AutoMin
        ''' and AutoMax switches for this, which this stub does not have.
        ''' </summary>
        Public Property Min As Double
            Get
                Return If(Double.IsNaN(m_Min) AndAlso Owner IsNot Nothing, Owner.DataRange(IsX).Item1, m_Min)
            End Get
            Set(ByVal value As Double)
                m_Min = value
            End Set
        End Property

        Public Property Max As Double
            Get
                Return If(Double.IsNaN(m_Max) AndAlso Owner IsNot Nothing, Owner.DataRange(IsX).Item2, m_Max)
            End Get
            Set(ByVal value As Double)
                m_Max = value
            End Set
        End Property
    End Class

    Public Class AlarmZone
        Public Property BackColor As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black
        Public Property UpperExtent As Double
        Public Property LowerExtent As Double
    End Class

    Public Class PlotArea
        Public Property BackColor As Color = Color.Transparent
        Public Property BackColor2 As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black
        Public ReadOnly Property AlarmZones As New List(Of AlarmZone)
    End Class

    Public Class Area
        Public ReadOnly Property AxisX As New Axis With {.IsX = True}
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property PlotArea As New PlotArea
        Public ReadOnly Property Style As New Style

        ''' <summary>
        ''' Axes gives only AxisX and AxisY here. The C1Chart area also has a second Y axis, AxisY2,
        ''' which this stub does not have.
        ''' </summary>
        Public ReadOnly Property Axes As Axis()
            Get
                Return {AxisX, AxisY}
            End Get
        End Property
    End Class

    Public Class FillStyle
        Public Property Color1 As Color = Color.SteelBlue
        Public Property Color2 As Color = Color.SteelBlue
        Public Property FillType As FillTypeEnum
        Public Property HatchStyle As HatchStyleEnum
        Public Property Image As Image
    End Class

    Public Class LineStyle
        Public Property Color As Color = Color.SteelBlue
        Public Property Thickness As Integer = 1
    End Class

    Public Class SymbolStyle
        Public Property Color As Color = Color.SteelBlue
        Public Property OutlineColor As Color = Color.Black
        Public Property Size As Integer = 5
    End Class

    Public Class DataLabel
        Public Property Text As String = ""
        Public ReadOnly Property Style As New Style
    End Class

    Public Class ChartDataSeries
        Public Property Label As String = ""
        ''' <summary>The points of the series, X and Y in data units.</summary>
        Public Property PointData As PointF() = {}
        Public ReadOnly Property FillStyle As New FillStyle
        Public ReadOnly Property LineStyle As New LineStyle
        Public ReadOnly Property SymbolStyle As New SymbolStyle
        Public ReadOnly Property DataLabel As New DataLabel
    End Class

    Public Class ChartDataSeriesCollection
        Inherits List(Of ChartDataSeries)

        Public Function AddNewSeries() As ChartDataSeries
            Dim s As New ChartDataSeries
            Add(s)
            Return s
        End Function
    End Class

    Public Class PointStyle
        Public ReadOnly Property FillStyle As New FillStyle
    End Class

    Public Class TrendLine
        Public ReadOnly Property LineStyle As New LineStyle
    End Class

    Public Class ChartData
        Public ReadOnly Property SeriesList As New ChartDataSeriesCollection
        Public ReadOnly Property PointStylesList As New List(Of PointStyle)
        Public ReadOnly Property TrendsList As New List(Of TrendLine)
    End Class

    Public Class AttachMethodData
        Public Property X As Double
        Public Property Y As Double
        Public Property GroupIndex As Integer
    End Class

    Public Class Label
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property AttachMethod As AttachMethodEnum
        Public ReadOnly Property AttachMethodData As New AttachMethodData
        Public ReadOnly Property Style As New Style
        ''' <summary>Where the label was last drawn.</summary>
        Friend Bounds As RectangleF

        Public ReadOnly Property Rectangle As Rectangle
            Get
                Return System.Drawing.Rectangle.Round(Bounds)
            End Get
        End Property
    End Class

    Public Class LabelsCollection
        Inherits List(Of Label)

        Public Function AddNewLabel() As Label
            Dim l As New Label
            Add(l)
            Return l
        End Function
    End Class

    Public Class ChartLabels
        Public ReadOnly Property DefaultLabelStyle As New Style
        Public ReadOnly Property LabelsCollection As New LabelsCollection

        ''' <summary>The label of that name, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Label
            Get
                Return LabelsCollection.FirstOrDefault(Function(l) l.Name = name)
            End Get
        End Property
    End Class

End Namespace
