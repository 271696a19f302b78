' Stand-in for the GrapeCity ElTabelle Sheet (one row per record), its layout data and the
' WorkBook container. Built on the shared grid engine (GridBase); binds to a DataView, DataTable,
' DataSet with DataMember, or a list, column i showing the i-th field.
Imports System.ComponentModel

Namespace GrapeCity.Win.ElTabelle

    Public Class Sheet
        Inherits GridBase
        Implements IHeaderOwner

        Private ReadOnly m_Columns As Columns, m_Rows As Rows
        Private ReadOnly m_Merges As New List(Of Range)

        Public Event LeaveEdit As EventHandler(Of LeaveEditEventArgs)
        Public Event EnteredCell As EventHandler
        Public Event LeaveCell As EventHandler(Of LeaveCellEventArgs)
        Public Event EnterEdit As EventHandler(Of EnterEditEventArgs)
        Public Event CellNotify As EventHandler(Of CellNotifyEventArgs)
        Public Event ValueChanged As EventHandler(Of ValueChangedEventArgs)
        Public Event EnteringCell As EventHandler(Of EnteringCellEventArgs)
        Public Event CellDoubleClick As EventHandler(Of ClickEventArgs)

        Public Sub New()
            m_ColumnHeaders = New ColumnHeaders(1) With {.Owner = Me}
            m_RowHeaders = New RowHeaders(1) With {.Owner = Me}
            m_Columns = New Columns(Me) : m_Rows = New Rows(Me)
        End Sub

#Region "Overridables raising the events"
        Protected Overridable Sub OnLeaveEdit(ByVal e As LeaveEditEventArgs)
            RaiseEvent LeaveEdit(Me, e)
        End Sub
        Protected Overridable Sub OnLeaveCell(ByVal e As LeaveCellEventArgs)
            RaiseEvent LeaveCell(Me, e)
        End Sub
        Protected Overridable Sub OnEnteredCell(ByVal e As EventArgs)
            RaiseEvent EnteredCell(Me, e)
        End Sub
        Protected Overridable Sub OnEnterEdit(ByVal e As EnterEditEventArgs)
            RaiseEvent EnterEdit(Me, e)
        End Sub
        Protected Overridable Sub OnCellValueChanged(ByVal e As ValueChangedEventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub
        Protected Overridable Sub OnEnteringCell(ByVal e As EnteringCellEventArgs)
            RaiseEvent EnteringCell(Me, e)
        End Sub
        Protected Overridable Sub OnCellNotify(ByVal e As CellNotifyEventArgs)
            RaiseEvent CellNotify(Me, e)
        End Sub

        Friend Overrides Function DoLeaveCell(ByRef c As Integer, ByRef r As Integer, ByVal status As MoveStatus) As Boolean
            Dim e As New LeaveCellEventArgs(New Position(c, r), status)
            OnLeaveCell(e)
            c = e.NewPosition.Column : r = e.NewPosition.Row
            Return e.Cancel
        End Function
        Friend Overrides Sub DoEnteringCell(ByVal c As Integer, ByVal r As Integer)
            OnEnteringCell(New EnteringCellEventArgs(New Position(c, r)))
        End Sub
        Friend Overrides Sub DoEnteredCell()
            OnEnteredCell(EventArgs.Empty)
        End Sub
        Friend Overrides Sub DoEnterEdit()
            OnEnterEdit(New EnterEditEventArgs)
        End Sub
        Friend Overrides Sub DoLeaveEdit()
            OnLeaveEdit(New LeaveEditEventArgs)
        End Sub
        Friend Overrides Sub DoValueChanged(ByVal c As Integer, ByVal r As Integer)
            OnCellValueChanged(New ValueChangedEventArgs(New Position(c, r)))
        End Sub
        Friend Overrides Sub DoCellNotify(ByVal name As CellNotifyEvents, ByVal c As Integer, ByVal r As Integer)
            OnCellNotify(New CellNotifyEventArgs(name, New Position(c, r)))
        End Sub
        Friend Overrides Sub DoCellClick(ByVal c As Integer, ByVal r As Integer, ByVal isDouble As Boolean)
            If isDouble Then RaiseEvent CellDoubleClick(Me, New ClickEventArgs(c, r))
        End Sub
        Friend Overrides Sub DoRowHeaderClick(ByVal r As Integer)
            m_RowHeaders.RaiseClick(Me, New ClickEventArgs(0, r))
        End Sub
#End Region

#Region "Layout and cells"
        Friend Overrides Function NewRow(ByVal r As Integer) As Row
            Dim rw As New Row(Me)
            If RowList.Count > 0 Then rw.Height = RowList(Math.Max(0, Math.Min(r, RowList.Count) - 1)).Height
            For Each col As Column In Cols
                rw.Cells.Add(New Cell(Me, col, rw))
            Next
            Return rw
        End Function

        Friend Overrides Function MergeAt(ByVal c As Integer, ByVal r As Integer) As Range
            Return m_Merges.Find(Function(m) m.Contains(c, r))
        End Function

        Public Property MaxRows As Integer
            Get
                Return RowList.Count
            End Get
            Set(ByVal value As Integer)
                SetRowCount(value)
            End Set
        End Property

        Public Property MaxColumns As Integer
            Get
                Return Cols.Count
            End Get
            Set(ByVal value As Integer)
                SetColumnCount(value)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As Cell
            Get
                Return CellAt(column, row)
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return m_Columns
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property ColumnHeaders As ColumnHeaders
            Get
                Return m_ColumnHeaders
            End Get
        End Property

        Public ReadOnly Property RowHeaders As RowHeaders
            Get
                Return m_RowHeaders
            End Get
        End Property

        Public Property ViewMode As ViewMode
        Public Property FreezeRows As Integer

        ''' <summary>The layout (sizes, captions, widths); Nothing leaves the sheet as it is.</summary>
        Public Property Data As SheetData
            Get
                Return New SheetData(Me)
            End Get
            Set(ByVal value As SheetData)
                If value IsNot Nothing Then value.ApplyTo(Me)
            End Set
        End Property

        ''' <summary>
        ''' The info argument is ignored here: every call returns the cell's editor, whatever
        ''' CellInfo is asked for, while the real ElTabelle sheet returns the piece of cell
        ''' information that info names.
        ''' </summary>
        Public Function GetCellInfo(ByVal position As Position, ByVal info As CellInfo) As Object
            Return CellAt(position.Column, position.Row).Editor
        End Function

        Public Function PositionToRectangle(ByVal position As Position) As Rectangle
            Return CellRect(position.Column, position.Row)
        End Function

        Public Function RangeToRectangle(ByVal range As Range) As Rectangle
            Return BlockRect(range.LeftColumn, range.TopRow, range.RightColumn, range.BottomRow)
        End Function
#End Region

#Region "Active cell, scrolling, selection"
        Public ReadOnly Property ActiveCell As Cell
            Get
                Return If(InRange(ActC, ActR), CellAt(ActC, ActR), Nothing)
            End Get
        End Property

        Public Property ActivePosition As Position
            Get
                Return New Position(ActC, ActR)
            End Get
            Set(ByVal value As Position)
                MoveActive(value.Column, value.Row, MoveStatus.Other)
            End Set
        End Property

        Public Property TopLeft As Position
            Get
                Return New Position(LeftCol, TopRow)
            End Get
            Set(ByVal value As Position)
                ScrollTo(value.Row, value.Column)
            End Set
        End Property

        Public ReadOnly Property BottomRight As Position
            Get
                Dim p As Point = BottomRightCell()
                Return New Position(p.X, p.Y)
            End Get
        End Property

        Public Property CellRange As Range

        ''' <summary>SelectAll selects CellRange (the whole sheet when it is not set).</summary>
        Public Property UIAction As UIAction
            Get
                Return UIAction.None
            End Get
            Set(ByVal value As UIAction)
                If value = UIAction.SelectAll Then SetSelection({If(CellRange, New Range(0, 0, Cols.Count - 1, RowList.Count - 1))})
            End Set
        End Property

        ''' <summary>
        ''' The type argument is ignored in this stub, so every BlocksType gives the same blocks
        ''' from the grid engine, unlike the real sheet, where type chooses which kind of blocks
        ''' come back.
        ''' </summary>
        Public Function GetBlocks(ByVal type As BlocksType) As Range()
            Return Blocks()
        End Function

        Public Sub KeyAction(ByVal action As KeyAction)
            DoAction(action)
        End Sub
#End Region

#Region "Structure"
        Public Sub Copy(ByVal source As Range, ByVal target As Position, ByVal mode As DataTransferMode)
            Copy(Me, source, target, mode)
        End Sub

        Public Sub Copy(ByVal sourceSheet As Sheet, ByVal source As Range, ByVal target As Position, ByVal mode As DataTransferMode)
            CopyBlock(sourceSheet, source.LeftColumn, source.TopRow, source.RightColumn, source.BottomRow, target.Column, target.Row, mode = DataTransferMode.All)
        End Sub

        ''' <summary>
        ''' The redraw argument is ignored here and in the other structure methods that take it,
        ''' where the real sheet uses it to choose whether to repaint after the change.
        ''' </summary>
        Public Sub InsertRow(ByVal index As Integer, ByVal redraw As Boolean)
            InsertRows(index, 1)
            ShiftMerges(index, 1, False)
        End Sub

        Public Sub RemoveRow(ByVal index As Integer, ByVal redraw As Boolean)
            RemoveRow(index, 1)
        End Sub

        Public Sub RemoveRow(ByVal index As Integer, ByVal count As Integer)
            RemoveRows(index, count)
            ShiftMerges(index, -count, False)
        End Sub

        Public Sub InsertColumn(ByVal index As Integer, ByVal count As Integer, ByVal redraw As Boolean)
            InsertColumns(index, count)
            ShiftMerges(index, count, True)
        End Sub

        Public Sub RemoveColumn(ByVal index As Integer, ByVal count As Integer, ByVal redraw As Boolean)
            RemoveColumn(index, count)
        End Sub

        Public Sub RemoveColumn(ByVal index As Integer, ByVal count As Integer)
            RemoveColumns(index, count)
            ShiftMerges(index, -count, True)
        End Sub

        ''' <summary>Moves the merges at or after index by delta rows (or columns); removed ones go.</summary>
        Private Sub ShiftMerges(ByVal index As Integer, ByVal delta As Integer, ByVal columns As Boolean)
            For Each m As Range In m_Merges.ToArray()
                Dim first As Integer = If(columns, m.LeftColumn, m.TopRow), last As Integer = If(columns, m.RightColumn, m.BottomRow)
                If delta < 0 AndAlso last >= index AndAlso first < index - delta Then
                    m_Merges.Remove(m)
                ElseIf first >= index Then
                    If columns Then m.LeftColumn += delta : m.RightColumn += delta Else m.TopRow += delta : m.BottomRow += delta
                End If
            Next
        End Sub

        Public Sub Merge(ByVal range As Range)
            UnMerge(range)
            m_Merges.Add(New Range(range.LeftColumn, range.TopRow, range.RightColumn, range.BottomRow))
            If InRange(ActC, ActR) Then SnapToMerge(ActC, ActR)
            Changed()
        End Sub

        Public Sub UnMerge(ByVal range As Range)
            m_Merges.RemoveAll(Function(m) m.LeftColumn <= range.RightColumn AndAlso range.LeftColumn <= m.RightColumn AndAlso m.TopRow <= range.BottomRow AndAlso range.TopRow <= m.BottomRow)
            Changed()
        End Sub
#End Region

#Region "Data binding"
        Public Property DataShowHeadings As Boolean = True

        ''' <summary>Rows = records; columns are made from the fields when the sheet has none; headings are the fields' names when newFields (bound, or the list or its fields reset).</summary>
        Friend Overrides Sub FillFrom(ByVal list As IList, ByVal props As PropertyDescriptorCollection, ByVal newFields As Boolean)
            If Cols.Count = 0 Then SetColumnCount(props.Count)
            SetRowCount(list.Count)
            For c As Integer = 0 To Math.Min(Cols.Count, props.Count) - 1
                If DataShowHeadings AndAlso newFields Then m_ColumnHeaders(c).Caption = props(c).DisplayName
                For r As Integer = 0 To list.Count - 1
                    Dim v As Object = props(c).GetValue(list(r))
                    CellAt(c, r).SetValue(If(IsDBNull(v), Nothing, v))
                Next
            Next
            Changed()
        End Sub
#End Region

#Region "IHeaderOwner"
        Private ReadOnly Property ColumnCount As Integer Implements IHeaderOwner.ColumnCount
            Get
                Return Cols.Count
            End Get
        End Property
        Private ReadOnly Property RowCount As Integer Implements IHeaderOwner.RowCount
            Get
                Return RowList.Count
            End Get
        End Property
        Private Function GetColumnWidth(ByVal i As Integer) As Integer Implements IHeaderOwner.GetColumnWidth
            Return Cols(i).Width
        End Function
        Private Sub SetColumnWidth(ByVal i As Integer, ByVal w As Integer) Implements IHeaderOwner.SetColumnWidth
            Cols(i).Width = w
        End Sub
        Private Function GetRowHeight(ByVal i As Integer) As Integer Implements IHeaderOwner.GetRowHeight
            Return RowList(i).Height
        End Function
        Private Sub SetRowHeight(ByVal i As Integer, ByVal h As Integer) Implements IHeaderOwner.SetRowHeight
            RowList(i).Height = h
        End Sub
        Private Sub HeadersChanged() Implements IHeaderOwner.HeadersChanged
            Changed()
        End Sub
#End Region
    End Class

    ''' <summary>The layout of a Sheet as a designer stores it.</summary>
    <Serializable()> Public Class SheetData
        Private ReadOnly m_Rows As Integer
        Private ReadOnly m_Captions As String(), m_Widths As Integer()
        Private ReadOnly m_Editors As Editors.GridEditor()

        Public Sub New()
            m_Captions = New String() {} : m_Widths = New Integer() {}
        End Sub

        ''' <summary>A layout written out in a designer: the column captions and widths, no rows; editors,
        ''' when given, are the cell types of the first columns (Nothing keeps a text column).</summary>
        Public Sub New(ByVal captions As String(), ByVal widths As Integer(), Optional ByVal editors As Editors.GridEditor() = Nothing)
            m_Captions = captions : m_Widths = widths : m_Editors = editors
        End Sub

        Friend Sub New(ByVal sheet As Sheet)
            m_Rows = sheet.MaxRows
            ReDim m_Captions(sheet.MaxColumns - 1), m_Widths(sheet.MaxColumns - 1)
            For c As Integer = 0 To sheet.MaxColumns - 1
                m_Captions(c) = sheet.ColumnHeaders(c).Caption : m_Widths(c) = sheet.Columns(c).Width
            Next
        End Sub

        Friend Sub ApplyTo(ByVal sheet As Sheet)
            sheet.MaxColumns = m_Captions.Length
            sheet.MaxRows = m_Rows
            For c As Integer = 0 To m_Captions.Length - 1
                sheet.ColumnHeaders(c).Caption = m_Captions(c) : sheet.Columns(c).Width = m_Widths(c)
                If m_Editors IsNot Nothing AndAlso c < m_Editors.Length AndAlso m_Editors(c) IsNot Nothing Then sheet.Columns(c).Editor = m_Editors(c)
            Next
        End Sub
    End Class

    ''' <summary>Container of sheets (tabs are not drawn: each sheet fills the book).</summary>
    Public Class WorkBook
        Inherits Panel
        Public Property ShowTabs As Boolean
        Public Property TabFont As Font
        Public Property ScrollBars As ScrollBars = ScrollBars.Both
        Public Property ProcessTabKey As Boolean
        Public Property AllowTabsResize As Boolean
        Private m_KeepHighlighted As Boolean

        ''' <summary>Keeps the selection shown on the book's sheets while they are not focused.</summary>
        Public Property KeepHighlighted As Boolean
            Get
                Return m_KeepHighlighted
            End Get
            Set(ByVal value As Boolean)
                m_KeepHighlighted = value
                For Each c As Control In Controls
                    If TypeOf c Is GridBase Then DirectCast(c, GridBase).KeepHighlighted = value
                Next
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim sh As GridBase = TryCast(e.Control, GridBase)
            If sh IsNot Nothing Then sh.Dock = DockStyle.Fill : sh.ProcessTabKey = ProcessTabKey : sh.ScrollBars = ScrollBars
        End Sub
    End Class

End Namespace
