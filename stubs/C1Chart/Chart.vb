' Stand-in for the ComponentOne 2D chart control (C1.Win.C1Chart.C1Chart): a self-drawn chart of
' two groups of series (bars, pie, or lines with symbols for the other types) with axes, value labels,
' chart labels, header, footer and legend. Coordinates map to data and back (for drill-down and
' labels). The whole chart saves to and loads from XML (SaveChartToString, PropBag, files); images
' are written as PNG, since Mono cannot write EMF.
Imports System.ComponentModel
Imports System.Reflection

Namespace C1.Win.C1Chart

    Public Class ChartGroup
        Friend Owner As C1Chart
        Friend Index As Integer

        Public Property ChartType As Chart2DTypeEnum
        Public ReadOnly Property ChartData As New ChartData

        ''' <summary>Data coordinates of a point of the plot area; False outside it.</summary>
        Public Function CoordToDataCoord(ByVal x As Integer, ByVal y As Integer, ByRef dataX As Single, ByRef dataY As Single) As Boolean
            Dim p As PointF = Owner.ToData(New Point(x, y))
            dataX = p.X
            dataY = p.Y
            Return Owner.PlotRect.Contains(x, y)
        End Function

        ''' <summary>The point of the control where data coordinates lie; False outside the plot area.</summary>
        Public Function DataCoordToCoord(ByVal dataX As Single, ByVal dataY As Single, ByRef x As Integer, ByRef y As Integer) As Boolean
            Dim c As PointF = Owner.ToCoord(New PointF(dataX, dataY))
            x = CInt(Math.Round(c.X))
            y = CInt(Math.Round(c.Y))
            Return Owner.PlotRect.Contains(x, y)
        End Function

        ''' <summary>
        ''' The series and point nearest to (x, y) in the chosen direction and its distance in pixels
        ''' (0 inside a bar or pie slice); False when the group has no point.
        ''' </summary>
        Public Function CoordToDataIndex(ByVal x As Integer, ByVal y As Integer, ByVal focus As CoordinateFocusEnum, ByRef series As Integer, ByRef point As Integer, ByRef distance As Integer) As Boolean
            series = -1 : point = -1 : distance = -1
            Dim best As Double = Double.MaxValue
            For s As Integer = 0 To ChartData.SeriesList.Count - 1
                Dim pts() As PointF = ChartData.SeriesList(s).PointData
                For i As Integer = 0 To pts.Length - 1
                    Dim d As Double
                    ' Only bars get a shape in this stub, because ShapeOf is empty for a pie. A
                    ' point inside a pie slice therefore gets its pixel distance instead of the 0
                    ' that C1Chart gives for a hit slice.
                    Dim shape As RectangleF = Owner.ShapeOf(Me, s, i)
                    If Not shape.IsEmpty AndAlso shape.Contains(x, y) Then
                        d = 0
                    Else
                        Dim c As PointF = Owner.ToCoord(pts(i))
                        d = If(focus = CoordinateFocusEnum.XCoord, Math.Abs(c.X - x), If(focus = CoordinateFocusEnum.YCoord, Math.Abs(c.Y - y), Math.Sqrt((c.X - x) ^ 2 + (c.Y - y) ^ 2)))
                    End If
                    If d < best Then best = d : series = s : point = i
                Next
            Next
            distance = If(series < 0, -1, CInt(Math.Round(best)))
            Return series >= 0
        End Function
    End Class

    Public Class ChartGroups
        Public ReadOnly Property ChartGroupsCollection As New List(Of ChartGroup)

        Friend Sub New(ByVal owner As C1Chart)
            For i As Integer = 0 To 1
                ChartGroupsCollection.Add(New ChartGroup With {.Owner = owner, .Index = i})
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ChartGroup
            Get
                Return ChartGroupsCollection(index)
            End Get
        End Property

        Public ReadOnly Property Group0 As ChartGroup
            Get
                Return ChartGroupsCollection(0)
            End Get
        End Property

        Public ReadOnly Property Group1 As ChartGroup
            Get
                Return ChartGroupsCollection(1)
            End Get
        End Property
    End Class

    Public Class C1Chart
        Inherits Control
        Implements ISupportInitialize

        Private m_Chart As ChartModel
        Private m_Plot As Rectangle
        Private m_Legend As Rectangle
        Private m_HeaderRect As Rectangle
        Private m_FooterRect As Rectangle

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            m_Chart = New ChartModel(Me)
        End Sub

        Public ReadOnly Property ChartArea As Area
            Get
                Return m_Chart.ChartArea
            End Get
        End Property

        Public ReadOnly Property ChartGroups As ChartGroups
            Get
                Return m_Chart.ChartGroups
            End Get
        End Property

        Public ReadOnly Property ChartLabels As ChartLabels
            Get
                Return m_Chart.ChartLabels
            End Get
        End Property

        Public ReadOnly Property Header As Title
            Get
                Return m_Chart.Header
            End Get
        End Property

        Public ReadOnly Property Footer As Title
            Get
                Return m_Chart.Footer
            End Get
        End Property

        Public ReadOnly Property Legend As Legend
            Get
                Return m_Chart.Legend
            End Get
        End Property

        Public ReadOnly Property Style As Style
            Get
                Return m_Chart.Style
            End Get
        End Property

#Region "Saving and loading"
        Public Function SaveChartToString() As String
            Return ChartXml.Write("Chart", m_Chart).ToString
        End Function

        Public Sub LoadChartFromString(ByVal xml As String)
            m_Chart = New ChartModel(Me)
            If Not String.IsNullOrEmpty(xml) Then ChartXml.Read(XElement.Parse(xml), m_Chart)
            Invalidate()
        End Sub

        ''' <summary>The chart definition as the designer keeps it.</summary>
        <Browsable(False)>
        Public Property PropBag As String
            Get
                Return SaveChartToString()
            End Get
            Set(ByVal value As String)
                LoadChartFromString(value)
            End Set
        End Property

        Public Sub SaveChartToFile(ByVal path As String)
            IO.File.WriteAllText(path, SaveChartToString())
        End Sub

        Public Sub LoadChartFromFile(ByVal path As String)
            LoadChartFromString(IO.File.ReadAllText(path))
        End Sub

        ''' <summary>Draws the chart at size into an image file; EMF is written as PNG (no EMF encoder on Mono).</summary>
        Public Sub SaveImage(ByVal path As String, ByVal format As Imaging.ImageFormat, ByVal size As Size)
            Using bmp As New Bitmap(size.Width, size.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    Draw(g, New Rectangle(Point.Empty, size))
                End Using
                ' through a FileStream, so the file lands where the runtime maps the path (MONO_IOMAP)
                Using file As New IO.FileStream(path, IO.FileMode.Create)
                    bmp.Save(file, If(format.Guid = Imaging.ImageFormat.Emf.Guid OrElse format.Guid = Imaging.ImageFormat.Wmf.Guid, Imaging.ImageFormat.Png, format))
                End Using
            End Using
            ' the control's own layout is the one hit tests use
            Layout(ClientRectangle)
        End Sub
#End Region

#Region "Coordinates"
        Friend ReadOnly Property PlotRect As Rectangle
            Get
                Return m_Plot
            End Get
        End Property

        ''' <summary>Smallest and largest X (or Y) of all points; Y starts at 0 when all are positive.</summary>
        Friend Function DataRange(ByVal isX As Boolean) As Tuple(Of Double, Double)
            Dim values = m_Chart.ChartGroups.ChartGroupsCollection.SelectMany(Function(g) g.ChartData.SeriesList).SelectMany(Function(s) s.PointData).Select(Function(p) CDbl(If(isX, p.X, p.Y))).ToList
            If values.Count = 0 Then Return Tuple.Create(0.0, 1.0)
            Dim lo As Double = values.Min, hi As Double = values.Max
            If isX Then
                lo -= 0.5 : hi += 0.5
            Else
                lo = Math.Min(lo, 0) : hi = Math.Max(hi, 0)
                If hi = lo Then hi = lo + 1
            End If
            Return Tuple.Create(lo, hi)
        End Function

        Friend Function ToCoord(ByVal p As PointF) As PointF
            Dim ax As Axis = ChartArea.AxisX, ay As Axis = ChartArea.AxisY
            Return New PointF(CSng(m_Plot.Left + (p.X - ax.Min) / (ax.Max - ax.Min) * m_Plot.Width),
                              CSng(m_Plot.Bottom - (p.Y - ay.Min) / (ay.Max - ay.Min) * m_Plot.Height))
        End Function

        Friend Function ToData(ByVal c As Point) As PointF
            Dim ax As Axis = ChartArea.AxisX, ay As Axis = ChartArea.AxisY
            Return New PointF(CSng(ax.Min + (c.X - m_Plot.Left) / Math.Max(m_Plot.Width, 1) * (ax.Max - ax.Min)),
                              CSng(ay.Min + (m_Plot.Bottom - c.Y) / Math.Max(m_Plot.Height, 1) * (ay.Max - ay.Min)))
        End Function

        ''' <summary>The bar of a point (empty for other chart types).</summary>
        Friend Function ShapeOf(ByVal group As ChartGroup, ByVal series As Integer, ByVal point As Integer) As RectangleF
            If group.ChartType <> Chart2DTypeEnum.Bar AndAlso group.ChartType <> Chart2DTypeEnum.Histogram Then Return RectangleF.Empty
            Dim count As Integer = group.ChartData.SeriesList.Count
            Dim p As PointF = group.ChartData.SeriesList(series).PointData(point)
            Dim unit As Single = CSng(m_Plot.Width / Math.Max(ChartArea.AxisX.Max - ChartArea.AxisX.Min, 1)) * 0.8F
            Dim w As Single = unit / count
            Dim top As PointF = ToCoord(p), zero As PointF = ToCoord(New PointF(p.X, 0))
            Return New RectangleF(top.X - unit / 2 + w * series, Math.Min(top.Y, zero.Y), w, Math.Abs(zero.Y - top.Y))
        End Function

        Public Function ChartRegionFromCoord(ByVal x As Integer, ByVal y As Integer) As ChartRegionEnum
            If Not ClientRectangle.Contains(x, y) Then Return ChartRegionEnum.Nowhere
            If ChartLabels.LabelsCollection.Any(Function(l) l.Visible AndAlso l.Bounds.Contains(x, y)) Then Return ChartRegionEnum.ChartLabel
            If m_HeaderRect.Contains(x, y) Then Return ChartRegionEnum.Header
            If m_FooterRect.Contains(x, y) Then Return ChartRegionEnum.Footer
            If m_Legend.Contains(x, y) Then Return ChartRegionEnum.Legend
            If m_Plot.Contains(x, y) Then Return ChartRegionEnum.PlotArea
            ' The axis regions here are fixed bands, 24 pixels below the plot and 50 to its left,
            ' rather than the drawn extent of the axes as in C1Chart.
            If x >= m_Plot.Left AndAlso x <= m_Plot.Right AndAlso y > m_Plot.Bottom AndAlso y <= m_Plot.Bottom + 24 Then Return ChartRegionEnum.AxisX
            If y >= m_Plot.Top AndAlso y <= m_Plot.Bottom AndAlso x < m_Plot.Left AndAlso x >= m_Plot.Left - 50 Then Return ChartRegionEnum.AxisY
            Return ChartRegionEnum.ChartArea
        End Function
#End Region

#Region "Drawing"
        Private Shadows Sub Layout(ByVal bounds As Rectangle)
            Dim top As Integer = bounds.Top + 8, bottom As Integer = bounds.Bottom - 8
            m_HeaderRect = If(Header.Visible AndAlso Header.Text <> "", New Rectangle(bounds.Left, top, bounds.Width, 24), Rectangle.Empty)
            If Not m_HeaderRect.IsEmpty Then top += 24
            m_FooterRect = If(Footer.Visible AndAlso Footer.Text <> "", New Rectangle(bounds.Left, bottom - 20, bounds.Width, 20), Rectangle.Empty)
            If Not m_FooterRect.IsEmpty Then bottom -= 20
            Dim right As Integer = bounds.Right - 12
            m_Legend = If(Legend.Visible, New Rectangle(right - 110, top, 110, 18 * m_Chart.ChartGroups.ChartGroupsCollection.Sum(Function(g) g.ChartData.SeriesList.Count) + 6), Rectangle.Empty)
            If Legend.Visible Then right -= 120
            ' Margins in this stub are fixed pixel counts: 56 on the left, 28 below and a
            ' 110-pixel legend. C1Chart instead sizes the plot area from the text of its axes,
            ' titles and legend.
            m_Plot = Rectangle.FromLTRB(bounds.Left + 56, top + 4, Math.Max(right, bounds.Left + 57), Math.Max(bottom - 28, top + 5))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Draw(e.Graphics, ClientRectangle)
        End Sub

        Private Shared Sub Fill(ByVal g As Graphics, ByVal color As Color, ByVal r As RectangleF)
            If color.A = 0 OrElse r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using b As New SolidBrush(color)
                g.FillRectangle(b, r)
            End Using
        End Sub

        Private Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle)
            Layout(bounds)
            Fill(g, If(Style.BackColor.A = 0, BackColor, Style.BackColor), bounds)
            If BackgroundImage IsNot Nothing Then g.DrawImage(BackgroundImage, bounds)
            DrawTitle(g, Header, m_HeaderRect)
            DrawTitle(g, Footer, m_FooterRect)
            Fill(g, ChartArea.PlotArea.BackColor, m_Plot)
            Dim ax As Axis = ChartArea.AxisX, ay As Axis = ChartArea.AxisY
            For Each zone As AlarmZone In ChartArea.PlotArea.AlarmZones
                Dim a As PointF = ToCoord(New PointF(0, CSng(zone.UpperExtent))), b As PointF = ToCoord(New PointF(0, CSng(zone.LowerExtent)))
                Fill(g, zone.BackColor, New RectangleF(m_Plot.Left, a.Y, m_Plot.Width, b.Y - a.Y))
            Next
            ' grid and scale of Y, in five steps
            Using gridPen As New Pen(ay.GridMajor.Color), axisPen As New Pen(ay.ForeColor), textBrush As New SolidBrush(ay.ForeColor)
                ' The Y scale is always six lines over five equal steps from Min to Max, whatever
                ' major unit is set on the axis, which C1Chart uses to place its ticks.
                For i As Integer = 0 To 5
                    Dim v As Double = ay.Min + (ay.Max - ay.Min) * i / 5
                    Dim y As Single = ToCoord(New PointF(0, CSng(v))).Y
                    g.DrawLine(gridPen, m_Plot.Left, y, m_Plot.Right, y)
                    g.DrawString(v.ToString("#,##0.##"), Font, textBrush, New RectangleF(bounds.Left, y - 8, m_Plot.Left - bounds.Left - 4, 16), New StringFormat With {.Alignment = StringAlignment.Far})
                Next
                g.DrawLine(axisPen, m_Plot.Left, m_Plot.Top, m_Plot.Left, m_Plot.Bottom)
            End Using
            Using axisPen As New Pen(ax.ForeColor)
                g.DrawLine(axisPen, m_Plot.Left, m_Plot.Bottom, m_Plot.Right, m_Plot.Bottom)
            End Using
            For Each vl As ValueLabel In ax.ValueLabels
                Dim x As Single = ToCoord(New PointF(CSng(vl.NumericValue), 0)).X
                Dim size As SizeF = g.MeasureString(vl.Text, Font)
                vl.Rectangle = Rectangle.Round(New RectangleF(x - size.Width / 2, m_Plot.Bottom + 4, size.Width, size.Height))
                Fill(g, vl.BackColor, vl.Rectangle)
                Using b As New SolidBrush(vl.Color)
                    g.DrawString(vl.Text, Font, b, vl.Rectangle.Location)
                End Using
            Next
            For Each group As ChartGroup In ChartGroups.ChartGroupsCollection
                DrawGroup(g, group)
            Next
            DrawLegend(g)
            For Each l As Label In ChartLabels.LabelsCollection
                If Not l.Visible Then Continue For
                Dim at As PointF = If(l.AttachMethod = AttachMethodEnum.DataCoordinate, ToCoord(New PointF(CSng(l.AttachMethodData.X), CSng(l.AttachMethodData.Y))), New PointF(CSng(l.AttachMethodData.X), CSng(l.AttachMethodData.Y)))
                Dim size As SizeF = g.MeasureString(l.Text, l.Style.Font)
                l.Bounds = New RectangleF(at.X, at.Y - If(l.Style.VerticalAlignment = AlignVertEnum.Center, size.Height / 2, 0), size.Width, size.Height)
                Fill(g, l.Style.BackColor, l.Bounds)
                Using b As New SolidBrush(l.Style.ForeColor)
                    g.DrawString(l.Text, l.Style.Font, b, l.Bounds.Location)
                End Using
                If l.Style.Border.BorderStyle = BorderStyleEnum.Dashed OrElse l.Style.Border.BorderStyle = BorderStyleEnum.Solid Then
                    Using p As New Pen(l.Style.Border.Color) With {.DashStyle = If(l.Style.Border.BorderStyle = BorderStyleEnum.Dashed, Drawing2D.DashStyle.Dash, Drawing2D.DashStyle.Solid)}
                        g.DrawRectangle(p, l.Bounds.X, l.Bounds.Y, l.Bounds.Width, l.Bounds.Height)
                    End Using
                End If
            Next
        End Sub

        Private Sub DrawTitle(ByVal g As Graphics, ByVal t As Title, ByVal r As Rectangle)
            If r.IsEmpty Then Return
            Fill(g, t.Style.BackColor, r)
            Using b As New SolidBrush(t.Style.ForeColor)
                g.DrawString(t.Text, t.Style.Font, b, r, New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
            End Using
        End Sub

        Private Sub DrawGroup(ByVal g As Graphics, ByVal group As ChartGroup)
            Dim list As ChartDataSeriesCollection = group.ChartData.SeriesList
            If group.ChartType = Chart2DTypeEnum.Pie Then
                Dim total As Single = list.Sum(Function(s) s.PointData.Sum(Function(p) Math.Abs(p.Y)))
                If total = 0 Then Return
                Dim size As Integer = Math.Min(m_Plot.Width, m_Plot.Height)
                Dim pie As New Rectangle(m_Plot.Left + (m_Plot.Width - size) \ 2, m_Plot.Top + (m_Plot.Height - size) \ 2, size, size)
                Dim start As Single = -90
                For Each s As ChartDataSeries In list
                    Dim sweep As Single = s.PointData.Sum(Function(p) Math.Abs(p.Y)) / total * 360
                    Using b As New SolidBrush(s.FillStyle.Color2)
                        g.FillPie(b, pie, start, sweep)
                    End Using
                    start += sweep
                Next
                Return
            End If
            For si As Integer = 0 To list.Count - 1
                Dim s As ChartDataSeries = list(si)
                If s.PointData.Length = 0 Then Continue For
                If group.ChartType = Chart2DTypeEnum.Bar OrElse group.ChartType = Chart2DTypeEnum.Histogram Then
                    For pi As Integer = 0 To s.PointData.Length - 1
                        Dim r As RectangleF = ShapeOf(group, si, pi)
                        Using b As New SolidBrush(If(s.FillStyle.FillType = FillTypeEnum.Solid, s.FillStyle.Color1, s.FillStyle.Color2)), p As New Pen(s.LineStyle.Color)
                            g.FillRectangle(b, r)
                            g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                        End Using
                    Next
                Else
                    ' Every type other than Bar, Histogram and Pie is drawn as connected lines
                    ' with square symbols, so types such as Area get no fill, unlike in C1Chart.
                    Dim pts() As PointF = s.PointData.Select(Function(p) ToCoord(p)).ToArray
                    Using p As New Pen(s.LineStyle.Color, s.LineStyle.Thickness)
                        If pts.Length > 1 Then g.DrawLines(p, pts)
                    End Using
                    Using b As New SolidBrush(s.SymbolStyle.Color), p As New Pen(s.SymbolStyle.OutlineColor)
                        For Each c As PointF In pts
                            Dim r As New RectangleF(c.X - s.SymbolStyle.Size / 2.0F, c.Y - s.SymbolStyle.Size / 2.0F, s.SymbolStyle.Size, s.SymbolStyle.Size)
                            g.FillRectangle(b, r)
                            g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                        Next
                    End Using
                End If
            Next
        End Sub

        Private Sub DrawLegend(ByVal g As Graphics)
            If m_Legend.IsEmpty Then Return
            Fill(g, Legend.Style.BackColor, m_Legend)
            Dim y As Integer = m_Legend.Top + 3
            Using b As New SolidBrush(Legend.Style.ForeColor)
                For Each s As ChartDataSeries In ChartGroups.ChartGroupsCollection.SelectMany(Function(gr) gr.ChartData.SeriesList)
                    Using sb As New SolidBrush(s.FillStyle.Color2)
                        g.FillRectangle(sb, m_Legend.Left + 4, y + 3, 10, 10)
                    End Using
                    g.DrawString(s.Label, Legend.Style.Font, b, m_Legend.Left + 18, y)
                    y += 18
                Next
            End Using
        End Sub
#End Region

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            Layout(ClientRectangle)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Layout(ClientRectangle)
        End Sub
    End Class

    ''' <summary>Everything a chart holds; what SaveChartToString writes.</summary>
    Friend Class ChartModel
        Friend Sub New(ByVal owner As C1Chart)
            ChartGroups = New ChartGroups(owner)
            ChartArea.AxisX.Owner = owner
            ChartArea.AxisY.Owner = owner
        End Sub

        Public ReadOnly Property ChartArea As New Area
        Public ReadOnly Property ChartGroups As ChartGroups
        Public ReadOnly Property ChartLabels As New ChartLabels
        Public ReadOnly Property Header As New Title
        Public ReadOnly Property Footer As New Title
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property Style As New Style
    End Class

    ''' <summary>
    ''' Writes the public properties of the chart model as XML and reads them back: values
    ''' (text, numbers, colours, fonts, points) as attributes, parts as child elements, lists item by item.
    ''' </summary>
    Friend Module ChartXml
        Private Function Props(ByVal t As Type) As IEnumerable(Of PropertyInfo)
            Return t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.GetIndexParameters.Length = 0)
        End Function

        Private Function IsValue(ByVal t As Type) As Boolean
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Color) OrElse t Is GetType(Font) OrElse t Is GetType(PointF()) OrElse t Is GetType(Rectangle)
        End Function

        Private Function ToText(ByVal v As Object) As String
            If TypeOf v Is Color Then Return CType(v, Color).ToArgb.ToString
            If TypeOf v Is Font Then Return New FontConverter().ConvertToInvariantString(v)
            If TypeOf v Is Rectangle Then Return New RectangleConverter().ConvertToInvariantString(v)
            If TypeOf v Is PointF() Then Return String.Join(";", CType(v, PointF()).Select(Function(p) p.X.ToString("R", Globalization.CultureInfo.InvariantCulture) & "," & p.Y.ToString("R", Globalization.CultureInfo.InvariantCulture)))
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Function FromText(ByVal t As Type, ByVal s As String) As Object
            If t Is GetType(Color) Then Return Color.FromArgb(Integer.Parse(s))
            If t Is GetType(Font) Then Return New FontConverter().ConvertFromInvariantString(s)
            If t Is GetType(Rectangle) Then Return New RectangleConverter().ConvertFromInvariantString(s)
            If t Is GetType(PointF()) Then
                Return s.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) New PointF(Single.Parse(p.Split(","c)(0), Globalization.CultureInfo.InvariantCulture), Single.Parse(p.Split(","c)(1), Globalization.CultureInfo.InvariantCulture))).ToArray
            End If
            If t.IsEnum Then Return [Enum].Parse(t, s)
            Return Convert.ChangeType(s, t, Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Function Write(ByVal name As String, ByVal obj As Object) As XElement
            Dim e As New XElement(name)
            For Each p As PropertyInfo In Props(obj.GetType)
                Dim v As Object = p.GetValue(obj, Nothing)
                If v Is Nothing Then Continue For
                If IsValue(p.PropertyType) Then
                    If p.CanWrite Then e.SetAttributeValue(p.Name, ToText(v))
                ElseIf TypeOf v Is IList Then
                    Dim list As New XElement(p.Name)
                    For Each item As Object In CType(v, IList)
                        list.Add(Write(item.GetType.Name, item))
                    Next
                    e.Add(list)
                ElseIf p.PropertyType.Namespace = GetType(C1Chart).Namespace AndAlso Not p.PropertyType.IsArray Then
                    e.Add(Write(p.Name, v))
                End If
            Next
            Return e
        End Function

        Friend Sub Read(ByVal e As XElement, ByVal obj As Object)
            For Each p As PropertyInfo In Props(obj.GetType)
                If IsValue(p.PropertyType) Then
                    Dim a As XAttribute = e.Attribute(p.Name)
                    If a IsNot Nothing AndAlso p.CanWrite Then p.SetValue(obj, FromText(p.PropertyType, a.Value), Nothing)
                    Continue For
                End If
                Dim child As XElement = e.Element(p.Name)
                If child Is Nothing OrElse p.PropertyType.IsArray Then Continue For
                Dim v As Object = p.GetValue(obj, Nothing)
                Dim list As IList = TryCast(v, IList)
                If list IsNot Nothing Then
                    Dim itemType As Type = If(p.PropertyType.IsGenericType, p.PropertyType.GetGenericArguments(0), p.PropertyType.BaseType.GetGenericArguments(0))
                    If itemType Is GetType(ChartGroup) Then
                        ' the two groups belong to their chart: read into them
                        For Each pair In child.Elements.Zip(list.Cast(Of Object), Function(x, o) Tuple.Create(x, o))
                            Read(pair.Item1, pair.Item2)
                        Next
                        Continue For
                    End If
                    list.Clear()
                    For Each item As XElement In child.Elements
                        Dim o As Object = Activator.CreateInstance(itemType)
                        Read(item, o)
                        list.Add(o)
                    Next
                ElseIf v IsNot Nothing Then
                    Read(child, v)
                End If
            Next
        End Sub
    End Module

End Namespace
