' Stand-in for the GrapeCity ElTabelle grid: cells, columns, rows and headers. A cell object is
' the stored cell itself, so it moves with its row or column when rows or columns are inserted or
' removed; its editor is its own instance (cloned from the column's editor on first use).
Imports GrapeCity.Win.ElTabelle.Editors

Namespace GrapeCity.Win.ElTabelle

    Public Class Cell
        Friend Grid As GridBase
        Friend ColRef As Column
        Friend RowRef As Row
        Private m_Value As Object
        Private m_Editor As GridEditor
        Private m_Align As AlignHorizontal?
        Private m_Font As Font
        Private m_Back As Color = Color.Empty, m_Fore As Color = Color.Empty

        Public Sub New()
        End Sub

        Friend Sub New(ByVal grid As GridBase, ByVal col As Column, ByVal row As Row)
            Me.Grid = grid : ColRef = col : RowRef = row
        End Sub

        ''' <summary>Setting it from code notifies ValueChangedProgrammatically. A number cell being
        ''' typed into holds the number typed so far.</summary>
        Public Property Value As Object
            Get
                If Grid IsNot Nothing AndAlso Grid.EditingCell Is Me AndAlso Grid.EditTyped AndAlso TypeOf Editor Is NumberEditor Then
                    Dim typed As Object = Nothing
                    If Editor.Parse(Grid.HostText(), typed) Then Return typed
                End If
                Return m_Value
            End Get
            Set(ByVal value As Object)
                m_Value = Editor.Normalize(value)
                If Grid IsNot Nothing Then Grid.ValueSetByCode(Me)
            End Set
        End Property

        Friend Sub SetValue(ByVal value As Object)
            m_Value = value
        End Sub

        ''' <summary>The value stored, whatever is being typed.</summary>
        Friend ReadOnly Property StoredValue As Object
            Get
                Return m_Value
            End Get
        End Property

        ''' <summary>The text shown by the editor for the value (the live text while edited);
        ''' setting it stores the value the editor reads from the text.</summary>
        Public Property Text As String
            Get
                If Grid IsNot Nothing AndAlso Grid.EditingCell Is Me Then Return Grid.HostText()
                Return Editor.Display(m_Value)
            End Get
            Set(ByVal value As String)
                Dim v As Object = Nothing
                If Not Editor.Parse(If(value, ""), v) Then v = value
                Me.Value = v
            End Set
        End Property

        Public Property Editor As GridEditor
            Get
                If m_Editor Is Nothing Then
                    m_Editor = DirectCast(If(ColRef IsNot Nothing, ColRef.Editor, New TextEditor).Clone(), GridEditor)
                    m_Editor.Owner = Me
                End If
                Return m_Editor
            End Get
            Set(ByVal value As GridEditor)
                If value IsNot Nothing AndAlso value.Owner IsNot Nothing AndAlso value.Owner IsNot Me Then value = DirectCast(value.Clone(), GridEditor)
                If Grid IsNot Nothing AndAlso Grid.EditingCell Is Me AndAlso value IsNot m_Editor Then Grid.EndEdit(True)
                m_Editor = value
                If value IsNot Nothing Then value.Owner = Me
                Repaint()
            End Set
        End Property

        Friend Sub ResetEditor()
            If Grid IsNot Nothing AndAlso Grid.EditingCell Is Me Then Grid.EndEdit(True)
            m_Editor = Nothing
        End Sub

        Public Property BackColor As Color
            Get
                Return m_Back
            End Get
            Set(ByVal value As Color)
                m_Back = value : Repaint()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_Fore
            End Get
            Set(ByVal value As Color)
                m_Fore = value : Repaint()
            End Set
        End Property

        ''' <summary>Right for number cells, Left for others, unless set.</summary>
        Public Property AlignHorizontal As AlignHorizontal
            Get
                If m_Align.HasValue Then Return m_Align.Value
                Return If(TypeOf Editor Is NumberEditor, AlignHorizontal.Right, AlignHorizontal.Left)
            End Get
            Set(ByVal value As AlignHorizontal)
                m_Align = value : Repaint()
            End Set
        End Property

        Public Property Font As Font
            Get
                If m_Font IsNot Nothing Then Return m_Font
                If RowRef IsNot Nothing AndAlso RowRef.OwnFont IsNot Nothing Then Return RowRef.OwnFont
                If ColRef IsNot Nothing Then Return ColRef.Font
                Return If(Grid IsNot Nothing, Grid.Font, Control.DefaultFont)
            End Get
            Set(ByVal value As Font)
                m_Font = value : Repaint()
            End Set
        End Property

        Public Property ImeMode As ImeMode = ImeMode.NoControl
        Public Property ImeSentenceMode As ImeSentenceMode
        ''' <summary>False keeps the cell from being entered by keys.</summary>
        Public Property CanActivate As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Lock As Boolean

        Public ReadOnly Property Size As Size
            Get
                Return New Size(If(ColRef IsNot Nothing, ColRef.Width, 0), If(RowRef IsNot Nothing, RowRef.Height, 0))
            End Get
        End Property

        Private Sub Repaint()
            If Grid IsNot Nothing Then Grid.Changed()
        End Sub

        ''' <summary>Takes the formats (editor, colours, alignment, IME, flags, font) and, with values, the value.</summary>
        Friend Sub CopyFrom(ByVal src As Cell, ByVal withValues As Boolean)
            If Grid IsNot Nothing AndAlso Grid.EditingCell Is Me Then Grid.EndEdit(True)
            m_Editor = DirectCast(src.Editor.Clone(), GridEditor) : m_Editor.Owner = Me
            m_Back = src.m_Back : m_Fore = src.m_Fore : m_Align = src.m_Align : m_Font = src.m_Font
            ImeMode = src.ImeMode : ImeSentenceMode = src.ImeSentenceMode
            CanActivate = src.CanActivate : Enabled = src.Enabled : Lock = src.Lock
            If withValues Then m_Value = src.m_Value
        End Sub
    End Class

    Public Class Column
        Friend Grid As GridBase
        Private m_Width As Integer = 64
        Private m_Hidden As Boolean
        Private m_Font As Font
        Private m_Editor As GridEditor

        Friend Sub New(ByVal grid As GridBase)
            Me.Grid = grid
        End Sub

        Public Property Width As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = Math.Max(0, value) : Grid.Changed()
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return m_Hidden
            End Get
            Set(ByVal value As Boolean)
                m_Hidden = value : Grid.Changed()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return If(m_Font, Grid.Font)
            End Get
            Set(ByVal value As Font)
                m_Font = value : Grid.Changed()
            End Set
        End Property

        ''' <summary>The editor the column's cells copy; setting it gives every cell of the column a copy.</summary>
        Public Property Editor As GridEditor
            Get
                If m_Editor Is Nothing Then m_Editor = New TextEditor With {.Owner = Me}
                Return m_Editor
            End Get
            Set(ByVal value As GridEditor)
                If value.Owner IsNot Nothing AndAlso value.Owner IsNot Me Then value = DirectCast(value.Clone(), GridEditor)
                m_Editor = value : value.Owner = Me
                Dim i As Integer = Grid.Cols.IndexOf(Me)
                For Each rw As Row In Grid.RowList
                    rw.Cells(i).ResetEditor()
                Next
                Grid.Changed()
            End Set
        End Property
    End Class

    Public Class Row
        Friend Grid As GridBase
        Friend ReadOnly Cells As New List(Of Cell)
        Friend OwnFont As Font
        Private m_Height As Integer = 20
        Private m_Hidden As Boolean

        Friend Sub New(ByVal grid As GridBase)
            Me.Grid = grid
        End Sub

        Public Property Height As Integer
            Get
                Return m_Height
            End Get
            Set(ByVal value As Integer)
                m_Height = Math.Max(0, value) : Grid.Changed()
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return m_Hidden
            End Get
            Set(ByVal value As Boolean)
                m_Hidden = value : Grid.Changed()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return If(OwnFont, Grid.Font)
            End Get
            Set(ByVal value As Font)
                OwnFont = value : Grid.Changed()
            End Set
        End Property

        ''' <summary>True while the whole row is in the selection; setting it adds or drops the row.</summary>
        Public Property Selected As Boolean
            Get
                Dim r As Integer = Grid.RowList.IndexOf(Me)
                Return Grid.Sel.Exists(Function(b) b.TopRow <= r AndAlso r <= b.BottomRow AndAlso b.LeftColumn = 0 AndAlso b.RightColumn >= Grid.Cols.Count - 1)
            End Get
            Set(ByVal value As Boolean)
                Grid.SetRowSelected(Grid.RowList.IndexOf(Me), value)
            End Set
        End Property
    End Class

    Public Class Columns
        Private ReadOnly m_Grid As GridBase
        Friend Sub New(ByVal grid As GridBase)
            m_Grid = grid
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return m_Grid.Cols(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return m_Grid.Cols.Count
            End Get
        End Property
    End Class

    Public Class Rows
        Private ReadOnly m_Grid As GridBase
        Friend Sub New(ByVal grid As GridBase)
            m_Grid = grid
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return m_Grid.RowList(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return m_Grid.RowList.Count
            End Get
        End Property
        Public Sub SetAllRowsHeight(ByVal height As Integer)
            For Each rw As Row In m_Grid.RowList
                rw.Height = height
            Next
        End Sub
    End Class

#Region "Headers"
    ''' <summary>What a header band is laid along: a sheet, or the cells of a template.</summary>
    Friend Interface IHeaderOwner
        ReadOnly Property ColumnCount As Integer
        ReadOnly Property RowCount As Integer
        Function GetColumnWidth(ByVal i As Integer) As Integer
        Sub SetColumnWidth(ByVal i As Integer, ByVal w As Integer)
        Function GetRowHeight(ByVal i As Integer) As Integer
        Sub SetRowHeight(ByVal i As Integer, ByVal h As Integer)
        Sub HeadersChanged()
    End Interface

    <Serializable()> Public Class HeaderCell
        Public Property Caption As String = ""
        Public Property DataField As String = ""
        Public Property Font As Font
        <NonSerialized()> Friend Band As HeaderBand
        Friend Col, Row As Integer
        Public ReadOnly Property Size As Size
            Get
                Return New Size(Band.GetColumnWidth(Col), Band.GetRowHeight(Row))
            End Get
        End Property
    End Class

    ''' <summary>One header row (Height) or header column (Width).</summary>
    Public Class HeaderLine
        Private ReadOnly m_Band As HeaderBand, m_Index As Integer
        Friend Sub New(ByVal band As HeaderBand, ByVal index As Integer)
            m_Band = band : m_Index = index
        End Sub
        Public Property Height As Integer
            Get
                Return m_Band.GetRowHeight(m_Index)
            End Get
            Set(ByVal value As Integer)
                m_Band.SetRowHeight(m_Index, value)
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return m_Band.GetColumnWidth(m_Index)
            End Get
            Set(ByVal value As Integer)
                m_Band.SetColumnWidth(m_Index, value)
            End Set
        End Property
    End Class

    ''' <summary>The column headers (rows of captions over the columns) or the row headers (columns
    ''' beside the rows). A band keeps the sizes of its own lines; the other direction is its owner's.</summary>
    <Serializable()> Public MustInherit Class HeaderBand
        Friend ReadOnly Lines As New List(Of Integer)
        Friend ReadOnly Merges As New List(Of Range)
        Private ReadOnly m_Cells As New Dictionary(Of Long, HeaderCell)
        <NonSerialized()> Friend Owner As IHeaderOwner
        <NonSerialized()> Private m_Click As EventHandler(Of ClickEventArgs)
        Private m_Visible As Boolean = True
        Public Property BackColor As Color = SystemColors.Control
        Public Property Highlight As Boolean = True
        Public Property Font As Font = Control.DefaultFont

        Friend MustOverride ReadOnly Property IsColumnBand As Boolean

        Friend Sub New(ByVal lines As Integer, ByVal size As Integer)
            For i As Integer = 1 To lines
                Me.Lines.Add(size)
            Next
        End Sub

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value : Touch()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As HeaderCell
            Get
                Return Item(index, 0)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As HeaderCell
            Get
                Dim key As Long = CLng(column) << 32 Or CUInt(row)
                Dim hc As HeaderCell = Nothing
                If Not m_Cells.TryGetValue(key, hc) Then
                    hc = New HeaderCell With {.Font = Font, .Col = column, .Row = row}
                    m_Cells(key) = hc
                End If
                hc.Band = Me
                Return hc
            End Get
        End Property

        Public Property MaxRows As Integer
            Get
                Return If(IsColumnBand, Lines.Count, Owner.RowCount)
            End Get
            Set(ByVal value As Integer)
                If IsColumnBand Then SetLineCount(value)
            End Set
        End Property

        Public Property MaxColumns As Integer
            Get
                Return If(IsColumnBand, Owner.ColumnCount, Lines.Count)
            End Get
            Set(ByVal value As Integer)
                If Not IsColumnBand Then SetLineCount(value)
            End Set
        End Property

        Private Sub SetLineCount(ByVal n As Integer)
            While Lines.Count < n
                Lines.Add(If(Lines.Count > 0, Lines(Lines.Count - 1), 20))
            End While
            If Lines.Count > n Then Lines.RemoveRange(n, Lines.Count - n)
            Touch()
        End Sub

        Public Function GetRow(ByVal index As Integer) As HeaderLine
            Return New HeaderLine(Me, index)
        End Function

        Public Function GetColumn(ByVal index As Integer) As HeaderLine
            Return New HeaderLine(Me, index)
        End Function

        Public Function GetRowHeight(ByVal index As Integer) As Integer
            Return If(IsColumnBand, Lines(index), Owner.GetRowHeight(index))
        End Function

        Public Sub SetRowHeight(ByVal index As Integer, ByVal height As Integer)
            If IsColumnBand Then Lines(index) = height : Touch() Else Owner.SetRowHeight(index, height)
        End Sub

        Public Function GetColumnWidth(ByVal index As Integer) As Integer
            Return If(IsColumnBand, Owner.GetColumnWidth(index), Lines(index))
        End Function

        Public Sub SetColumnWidth(ByVal index As Integer, ByVal width As Integer)
            If IsColumnBand Then Owner.SetColumnWidth(index, width) Else Lines(index) = width : Touch()
        End Sub

        Public Sub Merge(ByVal range As Range)
            Merges.RemoveAll(Function(m) m.LeftColumn <= range.RightColumn AndAlso range.LeftColumn <= m.RightColumn AndAlso m.TopRow <= range.BottomRow AndAlso range.TopRow <= m.BottomRow)
            If range.LeftColumn <> range.RightColumn OrElse range.TopRow <> range.BottomRow Then Merges.Add(New Range(range.LeftColumn, range.TopRow, range.RightColumn, range.BottomRow))
            Touch()
        End Sub

        Public Custom Event HeaderClick As EventHandler(Of ClickEventArgs)
            AddHandler(ByVal value As EventHandler(Of ClickEventArgs))
                m_Click = DirectCast([Delegate].Combine(m_Click, value), EventHandler(Of ClickEventArgs))
            End AddHandler
            RemoveHandler(ByVal value As EventHandler(Of ClickEventArgs))
                m_Click = DirectCast([Delegate].Remove(m_Click, value), EventHandler(Of ClickEventArgs))
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ClickEventArgs)
                If m_Click IsNot Nothing Then m_Click(sender, e)
            End RaiseEvent
        End Event

        Friend Sub RaiseClick(ByVal sender As Object, ByVal e As ClickEventArgs)
            RaiseEvent HeaderClick(sender, e)
        End Sub

        Private Sub Touch()
            If Owner IsNot Nothing Then Owner.HeadersChanged()
        End Sub

        Friend Function TotalLines() As Integer
            Dim t As Integer = 0
            For Each l As Integer In Lines
                t += l
            Next
            Return t
        End Function

        Friend Function LineAt(ByVal offset As Integer) As Integer
            For i As Integer = 0 To Lines.Count - 1
                offset -= Lines(i)
                If offset < 0 Then Return i
            Next
            Return Lines.Count - 1
        End Function

        ''' <summary>Paints the column headers over the grid's columns (merges span; the active column is highlighted).</summary>
        Friend Sub Paint(ByVal g As Graphics, ByVal grid As GridBase, ByVal area As Rectangle, ByVal pen As Pen)
            g.SetClip(area)
            Using back As New SolidBrush(BackColor), hi As New SolidBrush(ControlPaint.Dark(BackColor, 0.05F))
                Dim y As Integer = 0
                For hr As Integer = 0 To Lines.Count - 1
                    For c As Integer = grid.LeftCol To grid.Cols.Count - 1
                        Dim cc As Integer = c, hh As Integer = hr
                        Dim m As Range = Merges.Find(Function(b) b.Contains(cc, hh))
                        If m IsNot Nothing AndAlso (m.LeftColumn <> c AndAlso c > grid.LeftCol OrElse m.TopRow <> hr) Then Continue For
                        If m Is Nothing Then m = New Range(c, hr, c, hr)
                        Dim x As Integer = grid.ColX(m.LeftColumn), w As Integer = 0, h As Integer = 0
                        For i As Integer = m.LeftColumn To Math.Min(m.RightColumn, grid.Cols.Count - 1)
                            If Not grid.Cols(i).Hidden Then w += grid.Cols(i).Width
                        Next
                        For i As Integer = m.TopRow To Math.Min(m.BottomRow, Lines.Count - 1)
                            h += Lines(i)
                        Next
                        If w = 0 Then Continue For
                        Dim rect As New Rectangle(x, y, w, h)
                        Dim lit As Boolean = Highlight AndAlso grid.ActC >= m.LeftColumn AndAlso grid.ActC <= m.RightColumn
                        g.FillRectangle(If(lit, hi, back), rect)
                        g.DrawRectangle(pen, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
                        Dim hc As HeaderCell = Item(m.LeftColumn, hr)
                        TextRenderer.DrawText(g, hc.Caption, hc.Font, rect, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                    Next
                    y += Lines(hr)
                Next
            End Using
            g.ResetClip()
        End Sub
    End Class

    <Serializable()> Public Class ColumnHeaders
        Inherits HeaderBand
        Friend Sub New(ByVal rows As Integer)
            MyBase.New(rows, 20)
        End Sub
        Friend Overrides ReadOnly Property IsColumnBand As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    <Serializable()> Public Class RowHeaders
        Inherits HeaderBand
        Friend Sub New(ByVal columns As Integer)
            MyBase.New(columns, 40)
        End Sub
        Friend Overrides ReadOnly Property IsColumnBand As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
#End Region

End Namespace
