' Stand-in for the GrapeCity ElTabelle MultiRowSheet and its templates. A record (MRow) is laid
' out by the template's cells (columns, rows, merges, keys, DataFields) and shown as a run of
' display rows of the shared grid engine (GridBase). Templates are saved to and loaded from a
' stream with the .NET binary formatter.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Namespace GrapeCity.Win.ElTabelle

    Public Class MCell
        Inherits Cell
        Friend Sub New(ByVal grid As GridBase, ByVal col As Column, ByVal row As Row, ByVal key As String)
            MyBase.New(grid, col, row)
            Me.Key = key
        End Sub
        ''' <summary>The template cell's key.</summary>
        Public ReadOnly Property Key As String
        ''' <summary>Caller's data; it moves with its record and is not copied by Copy.</summary>
        Public Property Tag As Object
    End Class

    ''' <summary>One record of a MultiRowSheet.</summary>
    Public Class MRow
        Private ReadOnly m_Sheet As MultiRowSheet, m_Index As Integer
        Friend Sub New(ByVal sheet As MultiRowSheet, ByVal index As Integer)
            m_Sheet = sheet : m_Index = index
        End Sub
        Public ReadOnly Property MaxRows As Integer
            Get
                Return m_Sheet.TRows
            End Get
        End Property
        Public Function GetRowHeight(ByVal row As Integer) As Integer
            Return m_Sheet.RowList(m_Index * m_Sheet.TRows + row).Height
        End Function
        Public Property Hidden As Boolean
            Get
                Return m_Sheet.RowList(m_Index * m_Sheet.TRows).Hidden
            End Get
            Set(ByVal value As Boolean)
                For r As Integer = 0 To m_Sheet.TRows - 1
                    m_Sheet.RowList(m_Index * m_Sheet.TRows + r).Hidden = value
                Next
            End Set
        End Property
        Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As MCell
            Get
                Return m_Sheet(m_Index, column, row)
            End Get
        End Property
    End Class

    Public Class MultiRowSheet
        Inherits GridBase

        Private m_Template As Template
        Private m_AlternateMRowColor As Boolean, m_MRowColorPattern As Color()

        Public Event LeaveEdit As EventHandler(Of MLeaveEditEventArgs)
        Public Event EnteredCell As EventHandler
        Public Event LeaveCell As EventHandler(Of MLeaveCellEventArgs)
        Public Event EnterEdit As EventHandler(Of MEnterEditEventArgs)
        Public Event CellNotify As EventHandler(Of MCellNotifyEventArgs)
        Public Event CellValueChanged As EventHandler(Of MCellValueChangedEventArgs)
        Public Event EnteringCell As EventHandler(Of MEnteringCellEventArgs)
        Public Event CellClick As EventHandler(Of MClickEventArgs)
        Public Event CellDoubleClick As EventHandler(Of MClickEventArgs)
        Public Event RowHeaderClick As EventHandler(Of MClickEventArgs)
        Public Event ColumnHeaderClick As EventHandler(Of ClickEventArgs)

        Public Sub New()
            Template = New Template(1, 1, 1, 1)
        End Sub

        Friend ReadOnly Property TRows As Integer
            Get
                Return m_Template.Cells.MaxRows
            End Get
        End Property

        Private Function ToPos(ByVal c As Integer, ByVal r As Integer) As MPosition
            If c < 0 OrElse r < 0 Then Return MPosition.Empty
            Return New MPosition(r \ TRows, c, r Mod TRows)
        End Function

        Private Function RowOf(ByVal p As MPosition) As Integer
            If p.MRow < 0 Then Return -1
            Return p.MRow * TRows + p.Row
        End Function

#Region "Overridables raising the events"
        Protected Overridable Sub OnLeaveEdit(ByVal e As MLeaveEditEventArgs)
            RaiseEvent LeaveEdit(Me, e)
        End Sub
        Protected Overridable Sub OnLeaveCell(ByVal e As MLeaveCellEventArgs)
            RaiseEvent LeaveCell(Me, e)
        End Sub
        Protected Overridable Sub OnEnteredCell(ByVal e As EventArgs)
            RaiseEvent EnteredCell(Me, e)
        End Sub
        Protected Overridable Sub OnEnterEdit(ByVal e As MEnterEditEventArgs)
            RaiseEvent EnterEdit(Me, e)
        End Sub
        Protected Overridable Sub OnCellValueChanged(ByVal e As MCellValueChangedEventArgs)
            RaiseEvent CellValueChanged(Me, e)
        End Sub
        Protected Overridable Sub OnEnteringCell(ByVal e As MEnteringCellEventArgs)
            RaiseEvent EnteringCell(Me, e)
        End Sub
        Protected Overridable Sub OnCellNotify(ByVal e As MCellNotifyEventArgs)
            RaiseEvent CellNotify(Me, e)
        End Sub

        Friend Overrides Function DoLeaveCell(ByRef c As Integer, ByRef r As Integer, ByVal status As MoveStatus) As Boolean
            Dim e As New MLeaveCellEventArgs(ToPos(c, r), status)
            OnLeaveCell(e)
            c = e.NewPosition.Column : r = RowOf(e.NewPosition)
            Return e.Cancel
        End Function
        Friend Overrides Sub DoEnteringCell(ByVal c As Integer, ByVal r As Integer)
            OnEnteringCell(New MEnteringCellEventArgs(ToPos(c, r)))
        End Sub
        Friend Overrides Sub DoEnteredCell()
            OnEnteredCell(EventArgs.Empty)
        End Sub
        Friend Overrides Sub DoEnterEdit()
            OnEnterEdit(New MEnterEditEventArgs)
        End Sub
        Friend Overrides Sub DoLeaveEdit()
            OnLeaveEdit(New MLeaveEditEventArgs)
        End Sub
        Friend Overrides Sub DoValueChanged(ByVal c As Integer, ByVal r As Integer)
            OnCellValueChanged(New MCellValueChangedEventArgs(ToPos(c, r)))
        End Sub
        Friend Overrides Sub DoCellNotify(ByVal name As CellNotifyEvents, ByVal c As Integer, ByVal r As Integer)
            OnCellNotify(New MCellNotifyEventArgs(name, ToPos(c, r)))
        End Sub
        Friend Overrides Sub DoCellClick(ByVal c As Integer, ByVal r As Integer, ByVal isDouble As Boolean)
            If isDouble Then
                RaiseEvent CellDoubleClick(Me, New MClickEventArgs(ToPos(c, r)))
            Else
                RaiseEvent CellClick(Me, New MClickEventArgs(ToPos(c, r)))
            End If
        End Sub
        Friend Overrides Sub DoRowHeaderClick(ByVal r As Integer)
            RaiseEvent RowHeaderClick(Me, New MClickEventArgs(New MPosition(r \ TRows, 0, r Mod TRows)))
        End Sub
        Friend Overrides Sub HeaderClicked(ByVal c As Integer, ByVal headerRow As Integer)
            MyBase.HeaderClicked(c, headerRow)
            RaiseEvent ColumnHeaderClick(Me, New ClickEventArgs(c, headerRow))
        End Sub
#End Region

#Region "Template and layout"
        ''' <summary>Setting a template lays every record out anew; values of cells the new template still has are kept.</summary>
        Public Property Template As Template
            Get
                For c As Integer = 0 To Cols.Count - 1
                    m_Template.Cells.SetColumnWidth(c, Cols(c).Width)
                Next
                Return m_Template
            End Get
            Set(ByVal value As Template)
                EndEdit(True)
                Dim old As List(Of Row) = New List(Of Row)(RowList)
                Dim oldRows As Integer = If(m_Template Is Nothing, 1, TRows), oldCols As Integer = Cols.Count
                Dim records As Integer = old.Count \ oldRows
                m_Template = value
                m_ColumnHeaders = value.ColumnHeaders : m_RowHeaders = value.RowHeaders
                Dim owner As New TemplateHeaderOwner(Me)
                m_ColumnHeaders.Owner = owner : m_RowHeaders.Owner = owner
                RowList.Clear() : Cols.Clear()
                For c As Integer = 0 To value.Cells.MaxColumns - 1
                    Cols.Add(New Column(Me))
                    Cols(c).Width = value.Cells.GetColumnWidth(c)
                Next
                For d As Integer = 0 To records * TRows - 1
                    RowList.Add(NewRow(d))
                    If d Mod TRows < oldRows Then
                        For c As Integer = 0 To Math.Min(oldCols, Cols.Count) - 1
                            RowList(d).Cells(c).CopyFrom(old((d \ TRows) * oldRows + d Mod TRows).Cells(c), True)
                        Next
                    End If
                Next
                Sel.Clear()
                ActC = If(RowList.Count > 0, 0, -1) : ActR = ActC : TopRow = 0 : LeftCol = 0
                Changed()
            End Set
        End Property

        Public Sub LoadTemplate(ByVal stream As Stream)
            Template = TemplateFileProcessor.Load(stream)
        End Sub

        Friend Overrides Function NewRow(ByVal d As Integer) As Row
            Dim rw As New Row(Me)
            Dim tr As Integer = d Mod TRows
            rw.Height = m_Template.Cells.GetRowHeight(tr)
            For c As Integer = 0 To Cols.Count - 1
                Dim tc As TCell = m_Template.Cells(c, tr)
                Dim cell As New MCell(Me, Cols(c), rw, tc.Key)
                If tc.Font IsNot Nothing Then cell.Font = tc.Font
                If tc.Editor IsNot Nothing Then cell.Editor = DirectCast(tc.Editor.Clone(), Editors.GridEditor)
                rw.Cells.Add(cell)
            Next
            Return rw
        End Function

        Friend Overrides Function MergeAt(ByVal c As Integer, ByVal r As Integer) As Range
            Dim tr As Integer = r Mod TRows, top As Integer = r - tr
            For Each m As TRange In m_Template.Cells.Merges
                If m.Contains(c, tr) Then Return New Range(m.LeftColumn, top + m.TopRow, m.RightColumn, top + m.BottomRow)
            Next
            Return Nothing
        End Function

        Friend Overrides Function RowHeaderSpan(ByVal r As Integer, ByRef text As String) As Integer
            text = (r \ TRows + 1).ToString()
            Return If(r Mod TRows = 0, TRows, 0)
        End Function

        Friend Overrides Function PatternIndex(ByVal r As Integer) As Integer
            Return r \ TRows
        End Function

        Public Property MaxMRows As Integer
            Get
                Return RowList.Count \ TRows
            End Get
            Set(ByVal value As Integer)
                SetRowCount(value * TRows)
            End Set
        End Property

        Public ReadOnly Property MaxColumns As Integer
            Get
                Return Cols.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal position As MPosition) As MCell
            Get
                Return Item(position.MRow, position.Column, position.Row)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal mrow As Integer, ByVal column As Integer, ByVal row As Integer) As MCell
            Get
                If row < 0 OrElse row >= TRows Then Throw New ArgumentOutOfRangeException(NameOf(row))
                Return DirectCast(CellAt(column, mrow * TRows + row), MCell)
            End Get
        End Property

        ''' <summary>The cell of a record whose template key is key, else Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal mrow As Integer, ByVal key As String) As MCell
            Get
                For r As Integer = 0 To TRows - 1
                    For Each cell As MCell In RowList(mrow * TRows + r).Cells
                        If cell.Key = key Then Return cell
                    Next
                Next
                Return Nothing
            End Get
        End Property

        Public Function GetMRow(ByVal index As Integer) As MRow
            Return New MRow(Me, index)
        End Function

        Public Sub SetColumnWidth(ByVal index As Integer, ByVal width As Integer)
            Cols(index).Width = width
        End Sub

        Public Function GetColumnWidth(ByVal index As Integer) As Integer
            Return Cols(index).Width
        End Function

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

        Public Property Data As TemplateData
            Get
                Return New TemplateData With {.Template = Template}
            End Get
            Set(ByVal value As TemplateData)
                If value IsNot Nothing AndAlso value.Template IsNot Nothing Then Template = value.Template
            End Set
        End Property

        Public Property ViewMode As MViewMode
        Public Property SelectableArea As SelectableArea
        Public Property AllowDragDrop As Boolean
        Public Property ActiveBorder As BorderLine

        Friend Overrides ReadOnly Property ActiveBorderColor As Color
            Get
                Return If(ActiveBorder IsNot Nothing, ActiveBorder.Color, MyBase.ActiveBorderColor)
            End Get
        End Property

        ''' <summary>With AlternateMRowColor, records take MRowColorPattern in turn.</summary>
        Public Property AlternateMRowColor As Boolean
            Get
                Return m_AlternateMRowColor
            End Get
            Set(ByVal value As Boolean)
                m_AlternateMRowColor = value : ApplyPattern()
            End Set
        End Property

        Public Property MRowColorPattern As Color()
            Get
                Return m_MRowColorPattern
            End Get
            Set(ByVal value As Color())
                m_MRowColorPattern = value : ApplyPattern()
            End Set
        End Property

        Private Sub ApplyPattern()
            RowColorPattern = If(m_AlternateMRowColor, m_MRowColorPattern, Nothing)
            Changed()
        End Sub

        Public Function PositionToRectangle(ByVal position As MPosition) As Rectangle
            Return CellRect(position.Column, RowOf(position))
        End Function

        Public Function RangeToRectangle(ByVal range As MRange) As Rectangle
            Return BlockRect(range.Start.Column, RowOf(range.Start), range.End.Column, RowOf(range.End))
        End Function
#End Region

#Region "Active cell, scrolling"
        Public ReadOnly Property ActiveCell As MCell
            Get
                Return If(InRange(ActC, ActR), DirectCast(CellAt(ActC, ActR), MCell), Nothing)
            End Get
        End Property

        Public Property ActivePosition As MPosition
            Get
                Return ToPos(ActC, ActR)
            End Get
            Set(ByVal value As MPosition)
                MoveActive(value.Column, RowOf(value), MoveStatus.Other)
            End Set
        End Property

        Public Property TopLeft As MPosition
            Get
                Return ToPos(LeftCol, TopRow)
            End Get
            Set(ByVal value As MPosition)
                ScrollTo(RowOf(value), value.Column)
            End Set
        End Property

        Public ReadOnly Property BottomRight As MPosition
            Get
                Dim p As Point = BottomRightCell()
                Return ToPos(p.X, p.Y)
            End Get
        End Property

        Public Sub KeyAction(ByVal action As MKeyAction)
            DoMAction(action)
        End Sub
#End Region

#Region "Structure and data"
        Public Sub InsertMRow(ByVal index As Integer, ByVal redraw As Boolean)
            InsertRows(index * TRows, TRows)
        End Sub

        Public Sub RemoveMRow(ByVal index As Integer, ByVal redraw As Boolean)
            RemoveMRow(index, 1, redraw)
        End Sub

        Public Sub RemoveMRow(ByVal index As Integer, ByVal count As Integer, ByVal redraw As Boolean)
            RemoveRows(index * TRows, count * TRows)
        End Sub

        ''' <summary>Copies values and formats (not Tag) of the block onto the block starting at target.</summary>
        Public Sub Copy(ByVal source As MRange, ByVal target As MPosition)
            CopyBlock(Me, source.Start.Column, RowOf(source.Start), source.End.Column, RowOf(source.End), target.Column, RowOf(target), True)
        End Sub

        ''' <summary>One record per item; each template cell with a DataField shows that field.</summary>
        Friend Overrides Sub FillFrom(ByVal list As IList, ByVal props As PropertyDescriptorCollection, ByVal newFields As Boolean)
            MaxMRows = list.Count
            For r As Integer = 0 To TRows - 1
                For c As Integer = 0 To Cols.Count - 1
                    Dim field As String = m_Template.Cells(c, r).DataField
                    Dim pd As PropertyDescriptor = If(field = "", Nothing, props.Find(field, True))
                    If pd Is Nothing Then Continue For
                    For m As Integer = 0 To list.Count - 1
                        Dim v As Object = pd.GetValue(list(m))
                        CellAt(c, m * TRows + r).SetValue(If(IsDBNull(v), Nothing, v))
                    Next
                Next
            Next
        End Sub
#End Region

        ''' <summary>Headers of the template are laid along the sheet's columns.</summary>
        Private Class TemplateHeaderOwner
            Implements IHeaderOwner
            Private ReadOnly m_Sheet As MultiRowSheet
            Public Sub New(ByVal sheet As MultiRowSheet)
                m_Sheet = sheet
            End Sub
            Public ReadOnly Property ColumnCount As Integer Implements IHeaderOwner.ColumnCount
                Get
                    Return m_Sheet.Cols.Count
                End Get
            End Property
            Public ReadOnly Property RowCount As Integer Implements IHeaderOwner.RowCount
                Get
                    Return m_Sheet.TRows
                End Get
            End Property
            Public Function GetColumnWidth(ByVal i As Integer) As Integer Implements IHeaderOwner.GetColumnWidth
                Return m_Sheet.Cols(i).Width
            End Function
            Public Sub SetColumnWidth(ByVal i As Integer, ByVal w As Integer) Implements IHeaderOwner.SetColumnWidth
                m_Sheet.Cols(i).Width = w
            End Sub
            Public Function GetRowHeight(ByVal i As Integer) As Integer Implements IHeaderOwner.GetRowHeight
                Return m_Sheet.m_Template.Cells.GetRowHeight(i)
            End Function
            Public Sub SetRowHeight(ByVal i As Integer, ByVal h As Integer) Implements IHeaderOwner.SetRowHeight
                m_Sheet.m_Template.Cells.SetRowHeight(i, h)
                For r As Integer = i To m_Sheet.RowList.Count - 1 Step m_Sheet.TRows
                    m_Sheet.RowList(r).Height = h
                Next
            End Sub
            Public Sub HeadersChanged() Implements IHeaderOwner.HeadersChanged
                m_Sheet.Changed()
            End Sub
        End Class
    End Class

#Region "Templates"
    <Serializable()> Public Class TCell
        Public Property Key As String = ""
        Public Property DataField As String = ""
        Public Property Font As Font
        ''' <summary>The editor each record's cell starts with (kept by Clone, not written to a file).</summary>
        <NonSerialized()> Private m_Editor As Editors.GridEditor
        Public Property Editor As Editors.GridEditor
            Get
                Return m_Editor
            End Get
            Set(ByVal value As Editors.GridEditor)
                m_Editor = value
            End Set
        End Property
    End Class

    ''' <summary>The cells of a template: sizes, keys, DataFields and merges.</summary>
    <Serializable()> Public Class TCells
        Implements IHeaderOwner
        Private ReadOnly m_Widths As New List(Of Integer), m_Heights As New List(Of Integer)
        Private ReadOnly m_Cells As New Dictionary(Of Long, TCell)
        Friend ReadOnly Merges As New List(Of TRange)

        Friend Sub New(ByVal columns As Integer, ByVal rows As Integer)
            For i As Integer = 1 To columns
                m_Widths.Add(64)
            Next
            For i As Integer = 1 To rows
                m_Heights.Add(20)
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As TCell
            Get
                If column < 0 OrElse column >= MaxColumns OrElse row < 0 OrElse row >= MaxRows Then Throw New ArgumentOutOfRangeException()
                Dim key As Long = CLng(column) << 32 Or CUInt(row)
                Dim tc As TCell = Nothing
                If Not m_Cells.TryGetValue(key, tc) Then tc = New TCell : m_Cells(key) = tc
                Return tc
            End Get
        End Property

        Public ReadOnly Property MaxColumns As Integer Implements IHeaderOwner.ColumnCount
            Get
                Return m_Widths.Count
            End Get
        End Property

        Public ReadOnly Property MaxRows As Integer Implements IHeaderOwner.RowCount
            Get
                Return m_Heights.Count
            End Get
        End Property

        Public Function GetColumnWidth(ByVal index As Integer) As Integer Implements IHeaderOwner.GetColumnWidth
            Return m_Widths(index)
        End Function

        Public Sub SetColumnWidth(ByVal index As Integer, ByVal width As Integer) Implements IHeaderOwner.SetColumnWidth
            m_Widths(index) = Math.Max(0, width)
        End Sub

        Public Function GetRowHeight(ByVal index As Integer) As Integer Implements IHeaderOwner.GetRowHeight
            Return m_Heights(index)
        End Function

        Public Sub SetRowHeight(ByVal index As Integer, ByVal height As Integer) Implements IHeaderOwner.SetRowHeight
            m_Heights(index) = Math.Max(0, height)
        End Sub

        Public Sub Merge(ByVal range As TRange)
            Merges.RemoveAll(Function(m) m.LeftColumn <= range.RightColumn AndAlso range.LeftColumn <= m.RightColumn AndAlso m.TopRow <= range.BottomRow AndAlso range.TopRow <= m.BottomRow)
            If range.LeftColumn <> range.RightColumn OrElse range.TopRow <> range.BottomRow Then Merges.Add(New TRange(range.LeftColumn, range.TopRow, range.RightColumn, range.BottomRow))
        End Sub

        Public Function GetMergedRanges() As TRange()
            Return Merges.ToArray()
        End Function

        Private Sub HeadersChanged() Implements IHeaderOwner.HeadersChanged
        End Sub
    End Class

    ''' <summary>The layout of one record of a MultiRowSheet, with its column and row headers.</summary>
    <Serializable()> Public Class Template
        Implements ICloneable

        Public Sub New(ByVal columns As Integer, ByVal rows As Integer, ByVal headerRows As Integer, ByVal headerColumns As Integer)
            Cells = New TCells(columns, rows)
            ColumnHeaders = New ColumnHeaders(headerRows)
            RowHeaders = New RowHeaders(headerColumns)
            Restore(Nothing)
        End Sub

        Public ReadOnly Property Cells As TCells
        Public ReadOnly Property ColumnHeaders As ColumnHeaders
        Public ReadOnly Property RowHeaders As RowHeaders

        <OnDeserialized()> Private Sub Restore(ByVal context As StreamingContext)
            ColumnHeaders.Owner = Cells : RowHeaders.Owner = Cells
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Using ms As New MemoryStream
                TemplateFileProcessor.Save(ms, Me)
                ms.Position = 0
                Dim copy As Template = TemplateFileProcessor.Load(ms)
                For r As Integer = 0 To Cells.MaxRows - 1
                    For c As Integer = 0 To Cells.MaxColumns - 1
                        If Cells(c, r).Editor IsNot Nothing Then copy.Cells(c, r).Editor = DirectCast(Cells(c, r).Editor.Clone(), Editors.GridEditor)
                    Next
                Next
                Return copy
            End Using
        End Function
    End Class

    ''' <summary>A template as a designer stores it.</summary>
    <Serializable()> Public Class TemplateData
        Public Property Template As Template
    End Class

    Public NotInheritable Class TemplateFileProcessor
        Private Sub New()
        End Sub

        Public Shared Sub Save(ByVal stream As Stream, ByVal template As Template)
            Call New BinaryFormatter().Serialize(stream, template)
        End Sub

        ''' <summary>Reads a template; a stream left at its end by Save is read from its start.</summary>
        Public Shared Function Load(ByVal stream As Stream) As Template
            If stream.CanSeek AndAlso stream.Position = stream.Length Then stream.Position = 0
            Return DirectCast(New BinaryFormatter().Deserialize(stream), Template)
        End Function
    End Class
#End Region

End Namespace
