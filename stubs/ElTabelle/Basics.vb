' Stand-in for the GrapeCity ElTabelle grid: positions, ranges, enumerations and event arguments
' shared by Sheet and MultiRowSheet. Written from the callers in the UI part; where the copies of
' the Jalnorex sheets use different names for one action, the names are aliases of one value.
Namespace GrapeCity.Win.ElTabelle

    ''' <summary>A cell of a Sheet. The default value (also New Position() and Nothing) is Empty, (-1,-1).</summary>
    <Serializable()> Public Structure Position
        ' stored one higher, so that the zero-filled default is (-1,-1)
        Private m_Col, m_Row As Integer
        Public Sub New(ByVal column As Integer, ByVal row As Integer)
            m_Col = column + 1 : m_Row = row + 1
        End Sub
        Public Shared ReadOnly Property Empty As Position
            Get
                Return New Position(-1, -1)
            End Get
        End Property
        Public Property Column As Integer
            Get
                Return m_Col - 1
            End Get
            Set(ByVal value As Integer)
                m_Col = value + 1
            End Set
        End Property
        Public Property Row As Integer
            Get
                Return m_Row - 1
            End Get
            Set(ByVal value As Integer)
                m_Row = value + 1
            End Set
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return m_Col = 0 AndAlso m_Row = 0
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & Column & "," & Row & ")"
        End Function
    End Structure

    ''' <summary>A cell of a MultiRowSheet: record (MRow), then column and row inside the template.</summary>
    <Serializable()> Public Structure MPosition
        Private m_MRow, m_Col, m_Row As Integer
        Public Sub New(ByVal mrow As Integer, ByVal column As Integer, ByVal row As Integer)
            m_MRow = mrow + 1 : m_Col = column + 1 : m_Row = row + 1
        End Sub
        Public Shared ReadOnly Property Empty As MPosition
            Get
                Return New MPosition(-1, -1, -1)
            End Get
        End Property
        Public Property MRow As Integer
            Get
                Return m_MRow - 1
            End Get
            Set(ByVal value As Integer)
                m_MRow = value + 1
            End Set
        End Property
        Public Property Column As Integer
            Get
                Return m_Col - 1
            End Get
            Set(ByVal value As Integer)
                m_Col = value + 1
            End Set
        End Property
        Public Property Row As Integer
            Get
                Return m_Row - 1
            End Get
            Set(ByVal value As Integer)
                m_Row = value + 1
            End Set
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return m_MRow = 0 AndAlso m_Col = 0 AndAlso m_Row = 0
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & MRow & "," & Column & "," & Row & ")"
        End Function
    End Structure

    ''' <summary>A block of cells, corners in any order.</summary>
    <Serializable()> Public Class Range
        Public Sub New(ByVal column1 As Integer, ByVal row1 As Integer, ByVal column2 As Integer, ByVal row2 As Integer)
            LeftColumn = Math.Min(column1, column2) : RightColumn = Math.Max(column1, column2)
            TopRow = Math.Min(row1, row2) : BottomRow = Math.Max(row1, row2)
        End Sub
        Public Sub New(ByVal column1 As Integer, ByVal row1 As Integer, ByVal column2 As Integer, ByVal row2 As Integer, ByVal style As RangeStyle)
            Me.New(column1, row1, column2, row2)
        End Sub
        Public Property LeftColumn As Integer
        Public Property RightColumn As Integer
        Public Property TopRow As Integer
        Public Property BottomRow As Integer
        Public ReadOnly Property RowCount As Integer
            Get
                Return BottomRow - TopRow + 1
            End Get
        End Property
        Public ReadOnly Property Position As Position
            Get
                Return New Position(LeftColumn, TopRow)
            End Get
        End Property
        Friend Function Contains(ByVal c As Integer, ByVal r As Integer) As Boolean
            Return c >= LeftColumn AndAlso c <= RightColumn AndAlso r >= TopRow AndAlso r <= BottomRow
        End Function
    End Class

    ''' <summary>A range inside a template (cells or headers).</summary>
    <Serializable()> Public Class TRange
        Inherits Range
        Public Sub New(ByVal column1 As Integer, ByVal row1 As Integer, ByVal column2 As Integer, ByVal row2 As Integer)
            MyBase.New(column1, row1, column2, row2)
        End Sub
    End Class

    ''' <summary>A block of cells of a MultiRowSheet.</summary>
    Public Class MRange
        Public Sub New(ByVal mrow1 As Integer, ByVal column1 As Integer, ByVal row1 As Integer, ByVal mrow2 As Integer, ByVal column2 As Integer, ByVal row2 As Integer)
            Start = New MPosition(mrow1, column1, row1) : [End] = New MPosition(mrow2, column2, row2)
        End Sub
        Public Sub New(ByVal start As MPosition, ByVal [end] As MPosition)
            Me.Start = start : Me.End = [end]
        End Sub
        Public Property Start As MPosition
        Public Property [End] As MPosition
    End Class

    Public Class BorderLine
        Public Sub New(ByVal color As Color, ByVal style As BorderLineStyle)
            Me.Color = color : Me.Style = style
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Style As BorderLineStyle
    End Class

#Region "Enumerations"
    Public Enum BorderLineStyle
        Thin
    End Enum

    ''' <summary>Actions a caller asks of a Sheet. ExitEditMode and InsertLastRow are used by the
    ''' copies exactly where EndEdit is used (around structural edits), so they end the edit too
    ''' and never add a row. 16: discard the editor text and reload it from the cell.</summary>
    Public Enum KeyAction
        BeginEdit = 1
        EndEdit = 2
        ExitEditMode = 2
        InsertLastRow = 2
        GotoHome = 3
        CancelEdit = 16
    End Enum

    ''' <summary>Actions a caller asks of a MultiRowSheet. CellExit, Execute, LeaveSheet, Escape and
    ''' Enter are used before a cell is left or rewritten and commit the edit; SuspendEvents and
    ''' NotifyChanged bracket programmatic changes; CellToRedraw repaints. 18: discard the editor
    ''' text and reload it from the cell.</summary>
    Public Enum MKeyAction
        SuspendEvents = 1
        NotifyChanged = 2
        CellToRedraw = 3
        CellExit = 4
        Execute = 4
        LeaveSheet = 4
        Escape = 4
        Enter = 4
        CancelEdit = 18
    End Enum

    ''' <summary>How editing starts. ReadOnly (2) never edits; AlwaysEdit (1) opens the editor on
    ''' entering a cell; OverWrite (=Tab) replaces the text with the first key typed, the others
    ''' (Normal, Insert, Drag) append it.</summary>
    Public Enum EditType
        Normal = 0
        Insert = 0
        Drag = 0
        AlwaysEdit = 1
        [ReadOnly] = 2
        OverWrite = 3
        Tab = 3
    End Enum

    ''' <summary>All copies values and formats, Formats only formats; the formula variants stand
    ''' where the other copy uses Formats and All (no formulas here).</summary>
    Public Enum DataTransferMode
        All = 0
        Formats = 1
        ConvertRangeFormulaToPositionFormula = 1
        ConvertPositionFormulaToRangeFormula = 0
    End Enum

    Public Enum CellNotifyEvents
        KeyPress
        TextChanged
        NotifyChanged
        ValueChanged
        ValueChangedProgrammatically
        EndEdit
        CellLostFocus
        ActiveCellChanged
    End Enum

    ''' <summary>IME sentence mode of a cell, stored only (no IME here).</summary>
    Public Enum ImeSentenceMode
        NoControl = 0
        [Default] = 0
        KanaOn = 1
        Undecided = 2
        Disable = 3
        Disabled = 3
        Number = 4
        Off = 5
    End Enum

    ''' <summary>Kept in a module: a file importing this namespace and GrapeCity.Win.Input (which has
    ''' its own AlignHorizontal) then takes the InputMan type without an ambiguity error.</summary>
    <HideModuleName()> Public Module CellAlignment
        Public Enum AlignHorizontal
            Left
            Center
            Right
        End Enum
    End Module

    Public Enum ViewMode
        Normal
        PageScroll
        ListBox
    End Enum

    Public Enum MViewMode
        Normal
        Vertical
        Horizontal
        PageByMRow
        PageByCell
    End Enum

    Public Enum AlternateColor
        Row
        Custom
    End Enum

    Public Enum CellInfo
        Editor
    End Enum

    Public Enum RangeStyle
        Cells
    End Enum

    ''' <summary>Why a cell is left: a forward or backward key, Escape, Delete, or another move (click, code).</summary>
    Public Enum MoveStatus
        Other
        [Next]
        Prev
        Cancel
        Delete
    End Enum

    ''' <summary>SingleCell selects cells one at a time, Single one whole row, MultiRow whole rows
    ''' (Ctrl/Shift add), MultiRange blocks of cells (Ctrl/Shift add).</summary>
    Public Enum SelectionType
        SingleCell
        [Single]
        MultiRow
        MultiRange
    End Enum

    Public Enum SelectableArea
        Cells
    End Enum

    Public Enum BlocksType
        SelectionRange = 0
        Selects = 0
    End Enum

    Public Enum UIAction
        None
        SelectAll
    End Enum
#End Region

#Region "Event arguments"
    Public Class ClickEventArgs
        Inherits EventArgs
        Public Sub New(ByVal column As Integer, ByVal row As Integer)
            Me.Column = column : Me.Row = row
        End Sub
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Row As Integer
    End Class

    Public Class MClickEventArgs
        Inherits EventArgs
        Public Sub New(ByVal position As MPosition)
            Me.Position = position
        End Sub
        Public ReadOnly Property Position As MPosition
    End Class

    Public Class LeaveCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal newPosition As Position, ByVal moveStatus As MoveStatus)
            Me.NewPosition = newPosition : Me.MoveStatus = moveStatus
        End Sub
        Public Property NewPosition As Position
        Public ReadOnly Property MoveStatus As MoveStatus
        Public Property Cancel As Boolean
    End Class

    Public Class MLeaveCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal newPosition As MPosition, ByVal moveStatus As MoveStatus)
            Me.NewPosition = newPosition : Me.MoveStatus = moveStatus
        End Sub
        Public Property NewPosition As MPosition
        Public ReadOnly Property MoveStatus As MoveStatus
        Public Property Cancel As Boolean
    End Class

    Public Class EnteringCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal newPosition As Position)
            Me.NewPosition = newPosition
        End Sub
        Public ReadOnly Property NewPosition As Position
    End Class

    Public Class MEnteringCellEventArgs
        Inherits EventArgs
        Public Sub New(ByVal newPosition As MPosition)
            Me.NewPosition = newPosition
        End Sub
        Public ReadOnly Property NewPosition As MPosition
    End Class

    Public Class CellNotifyEventArgs
        Inherits EventArgs
        Public Sub New(ByVal name As CellNotifyEvents, ByVal position As Position)
            Me.Name = name : Me.Position = position
        End Sub
        Public ReadOnly Property Name As CellNotifyEvents
        Public ReadOnly Property Position As Position
    End Class

    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public Sub New(ByVal name As CellNotifyEvents, ByVal position As MPosition)
            Me.Name = name : Me.Position = position
        End Sub
        Public ReadOnly Property Name As CellNotifyEvents
        Public ReadOnly Property Position As MPosition
    End Class

    Public Class ValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal position As Position)
            Me.Position = position
        End Sub
        Public ReadOnly Property Position As Position
    End Class

    Public Class MCellValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal position As MPosition)
            Me.Position = position
        End Sub
        Public ReadOnly Property Position As MPosition
    End Class

    Public Class EnterEditEventArgs
        Inherits EventArgs
    End Class

    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class

    Public Class LeaveEditEventArgs
        Inherits EventArgs
    End Class

    Public Class MLeaveEditEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A column (or row) was resized by dragging its header border.</summary>
    Public Class ResizedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal index As Integer)
            Me.Index = index
            SpanSize = New Span(index, index)
        End Sub
        Public ReadOnly Property Index As Integer
        ''' <summary>The resized columns (here the one dragged).</summary>
        Public ReadOnly Property SpanSize As Span
    End Class

    Public Class Span
        Public Sub New(ByVal start As Integer, ByVal [end] As Integer)
            Me.Start = start : Me.End = [end]
        End Sub
        Public ReadOnly Property Start As Integer
        Public ReadOnly Property [End] As Integer
    End Class
#End Region

End Namespace

' Only imported by the UI part; nothing of them is used.
Namespace GrapeCity.Win.MultiRow
    Public Class NamespaceHolder
    End Class
End Namespace
Namespace GrapeCity.Win.BaseGrid
    Public Class NamespaceHolder
    End Class
End Namespace
Namespace GrapeCity.Win.ElTabelle.Selection
    Public Class NamespaceHolder
    End Class
End Namespace
