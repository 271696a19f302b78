' Stand-in for the GrapeCity ElTabelle grid: the one hand-drawn grid engine behind Sheet and
' MultiRowSheet. It keeps the cells row by row (a MultiRowSheet record is a run of display rows),
' the active cell and the selection, paints cells, headers and merges, scrolls, and edits a cell
' through an in-place TextBox or ComboBox. The sheet classes map their positions onto display
' (column, row) pairs and raise their own typed events from the hooks below.
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelle.Editors

Namespace GrapeCity.Win.ElTabelle

    Public MustInherit Class GridBase
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Cols As New List(Of Column)
        Friend ReadOnly RowList As New List(Of Row)
        Friend ActC As Integer = -1, ActR As Integer = -1
        Friend TopRow As Integer, LeftCol As Integer
        Friend ReadOnly Sel As New List(Of Range)
        Friend m_ColumnHeaders As ColumnHeaders, m_RowHeaders As RowHeaders

        Private m_Redraw As Boolean = True
        Private m_Suspend As Boolean
        Private m_EditCell As Cell
        Private m_Box As EditBox, m_Combo As EditCombo
        Private m_Loading As Boolean
        Private ReadOnly m_VBar As New VScrollBar, m_HBar As New HScrollBar
        Private m_DragCol As Integer = -1, m_DragX As Integer
        Private m_Anchor As Point = New Point(-1, -1)

        Public Event Scroll As EventHandler
        Public Event ColumnWidthChanged As EventHandler(Of ResizedEventArgs)

        Protected Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            m_VBar.Dock = DockStyle.Right : m_HBar.Dock = DockStyle.Bottom
            AddHandler m_VBar.Scroll, Sub(s, e) ScrollTo(m_VBar.Value, LeftCol)
            AddHandler m_HBar.Scroll, Sub(s, e) ScrollTo(TopRow, m_HBar.Value)
            Controls.Add(m_VBar) : Controls.Add(m_HBar)
        End Sub

#Region "Typed events of the sheet kinds"
        Friend MustOverride Function DoLeaveCell(ByRef c As Integer, ByRef r As Integer, ByVal status As MoveStatus) As Boolean
        Friend MustOverride Sub DoEnteringCell(ByVal c As Integer, ByVal r As Integer)
        Friend MustOverride Sub DoEnteredCell()
        Friend MustOverride Sub DoEnterEdit()
        Friend MustOverride Sub DoLeaveEdit()
        Friend MustOverride Sub DoValueChanged(ByVal c As Integer, ByVal r As Integer)
        Friend MustOverride Sub DoCellNotify(ByVal name As CellNotifyEvents, ByVal c As Integer, ByVal r As Integer)
        Friend MustOverride Sub DoCellClick(ByVal c As Integer, ByVal r As Integer, ByVal isDouble As Boolean)
        Friend MustOverride Sub DoRowHeaderClick(ByVal r As Integer)
        ''' <summary>A new display row's cells (editors, keys) for row r of the layout.</summary>
        Friend MustOverride Function NewRow(ByVal r As Integer) As Row
        ''' <summary>The merged block holding a display cell, or Nothing.</summary>
        Friend MustOverride Function MergeAt(ByVal c As Integer, ByVal r As Integer) As Range
        ''' <summary>Number of display rows a row header spans from row r (0: r is inside a span).</summary>
        Friend Overridable Function RowHeaderSpan(ByVal r As Integer, ByRef text As String) As Integer
            text = (r + 1).ToString()
            Return 1
        End Function
        Friend Overridable Function PatternIndex(ByVal r As Integer) As Integer
            Return r
        End Function
#End Region

#Region "Properties common to both sheets"
        Public Property ExitOnArrows As Boolean
        Public Property KeepHighlighted As Boolean
        Public Property EditType As EditType
        Public Property CrossCursor As Cursor
        Public Property SelectionType As SelectionType
        Public Property ProcessTabKey As Boolean
        Public Property HighlightColor As Color = Color.FromArgb(200, 220, 250)
        Public Property GrayAreaColor As Color = SystemColors.ControlDark
        Public ReadOnly Property ShortCuts As New ShortcutCollection

        ''' <summary>False suspends painting until set True again.</summary>
        Public Property Redraw As Boolean
            Get
                Return m_Redraw
            End Get
            Set(ByVal value As Boolean)
                m_Redraw = value
                If value Then Changed()
            End Set
        End Property

        ''' <summary>True while the active cell is being edited; False commits the edit.</summary>
        Public Property EditState As Boolean
            Get
                Return m_EditCell IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value Then BeginEdit(Nothing) Else EndEdit(True)
            End Set
        End Property

        Public Property ScrollBars As ScrollBars = ScrollBars.Both
#End Region

#Region "Data binding"
        Private m_DataSource As Object, m_DataMember As String = ""
        Private m_List As IList

        ''' <summary>A DataView, DataTable, DataSet (with DataMember, else its first table) or list; rows follow it.</summary>
        Public Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                m_DataSource = value : Bind()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return m_DataMember
            End Get
            Set(ByVal value As String)
                m_DataMember = If(value, "") : Bind()
            End Set
        End Property

        Private Sub Bind()
            Dim bl As IBindingList = TryCast(m_List, IBindingList)
            If bl IsNot Nothing Then RemoveHandler bl.ListChanged, AddressOf ListChanged
            Dim src As Object = m_DataSource
            If TypeOf src Is DataSet AndAlso m_DataMember = "" AndAlso DirectCast(src, DataSet).Tables.Count > 0 Then src = DirectCast(src, DataSet).Tables(0)
            m_List = If(src Is Nothing, Nothing, TryCast(ListBindingHelper.GetList(src, m_DataMember), IList))
            bl = TryCast(m_List, IBindingList)
            If bl IsNot Nothing Then AddHandler bl.ListChanged, AddressOf ListChanged
            ListChanged(Nothing, Nothing)
        End Sub

        ''' <summary>Reloads every row from the list (after a sort, filter or change of it).</summary>
        Private Sub ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            If m_List Is Nothing Then Return
            EndEdit(True)
            FillFrom(m_List, ListBindingHelper.GetListItemProperties(m_List),
                     e Is Nothing OrElse e.ListChangedType = ListChangedType.Reset OrElse e.ListChangedType >= ListChangedType.PropertyDescriptorAdded)
            Changed()
        End Sub

        Friend MustOverride Sub FillFrom(ByVal list As IList, ByVal props As PropertyDescriptorCollection, ByVal newFields As Boolean)
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Changed()
        End Sub

#Region "Storage"
        Friend Function CellAt(ByVal c As Integer, ByVal r As Integer) As Cell
            Return RowList(r).Cells(c)
        End Function

        Friend Function InRange(ByVal c As Integer, ByVal r As Integer) As Boolean
            Return c >= 0 AndAlso r >= 0 AndAlso c < Cols.Count AndAlso r < RowList.Count
        End Function

        Friend Sub SetColumnCount(ByVal n As Integer)
            If n < 0 Then n = 0
            EndEdit(True)
            While Cols.Count < n
                InsertColumns(Cols.Count, 1)
            End While
            If Cols.Count > n Then RemoveColumns(n, Cols.Count - n)
        End Sub

        Friend Sub SetRowCount(ByVal n As Integer)
            If n < 0 Then n = 0
            EndEdit(True)
            If RowList.Count < n Then
                InsertRows(RowList.Count, n - RowList.Count)
            ElseIf RowList.Count > n Then
                RemoveRows(n, RowList.Count - n)
            End If
        End Sub

        Friend Sub InsertRows(ByVal at As Integer, ByVal count As Integer)
            EndEdit(True)
            For i As Integer = 0 To count - 1
                RowList.Insert(at + i, NewRow(at + i))
            Next
            Sel.Clear()
            FixActive()
        End Sub

        Friend Sub RemoveRows(ByVal at As Integer, ByVal count As Integer)
            EndEdit(True)
            RowList.RemoveRange(at, Math.Min(count, RowList.Count - at))
            Sel.Clear()
            FixActive()
        End Sub

        Friend Overridable Sub InsertColumns(ByVal at As Integer, ByVal count As Integer)
            EndEdit(True)
            For i As Integer = 0 To count - 1
                Dim col As New Column(Me)
                Cols.Insert(at + i, col)
                For Each rw As Row In RowList
                    rw.Cells.Insert(at + i, New Cell(Me, col, rw))
                Next
            Next
            Sel.Clear()
            FixActive()
        End Sub

        Friend Sub RemoveColumns(ByVal at As Integer, ByVal count As Integer)
            EndEdit(True)
            count = Math.Min(count, Cols.Count - at)
            Cols.RemoveRange(at, count)
            For Each rw As Row In RowList
                rw.Cells.RemoveRange(at, count)
            Next
            Sel.Clear()
            FixActive()
        End Sub

        ''' <summary>Copies values (all) or only formats of a block onto the block starting at (tc, tr).</summary>
        Friend Sub CopyBlock(ByVal src As GridBase, ByVal c1 As Integer, ByVal r1 As Integer, ByVal c2 As Integer, ByVal r2 As Integer, ByVal tc As Integer, ByVal tr As Integer, ByVal withValues As Boolean)
            EndEdit(True)
            Dim buf As New List(Of Cell)
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    Dim copy As New Cell
                    copy.CopyFrom(src.CellAt(c, r), True)
                    buf.Add(copy)
                Next
            Next
            Dim k As Integer = 0
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    If InRange(tc + c - c1, tr + r - r1) Then CellAt(tc + c - c1, tr + r - r1).CopyFrom(buf(k), withValues)
                    k += 1
                Next
            Next
            Changed()
        End Sub

        ''' <summary>Keeps the active cell on the grid after a structural change (no events).</summary>
        Private Sub FixActive()
            If Cols.Count = 0 OrElse RowList.Count = 0 Then
                ActC = -1 : ActR = -1
            ElseIf ActR < 0 Then
                ActC = 0 : ActR = 0
            Else
                ActC = Math.Min(ActC, Cols.Count - 1) : ActR = Math.Min(ActR, RowList.Count - 1)
            End If
            TopRow = Math.Max(0, Math.Min(TopRow, RowList.Count - 1))
            LeftCol = Math.Max(0, Math.Min(LeftCol, Cols.Count - 1))
            Changed()
        End Sub

        ''' <summary>Repaints and refits the scroll bars unless Redraw is off.</summary>
        Friend Sub Changed()
            If Not m_Redraw OrElse m_ColumnHeaders Is Nothing Then Return
            UpdateScrollBars()
            If m_EditCell IsNot Nothing Then PlaceHost()
            Invalidate()
        End Sub

        ''' <summary>A cell's value was set by code: notify (unless suspended) and repaint.</summary>
        Friend Sub ValueSetByCode(ByVal cell As Cell)
            If cell Is m_EditCell AndAlso Not m_Loading Then LoadHost()
            If Not m_Suspend Then
                Dim r As Integer = RowList.IndexOf(cell.RowRef)
                If r >= 0 Then DoCellNotify(CellNotifyEvents.ValueChangedProgrammatically, cell.RowRef.Cells.IndexOf(cell), r)
            End If
            If m_Redraw Then Invalidate()
        End Sub
#End Region

#Region "Active cell and selection"
        Friend Function SnapToMerge(ByRef c As Integer, ByRef r As Integer) As Boolean
            Dim m As Range = MergeAt(c, r)
            If m IsNot Nothing Then c = m.LeftColumn : r = m.TopRow
            Return True
        End Function

        ''' <summary>Moves the active cell: LeaveCell (may cancel or redirect), end of edit,
        ''' EnteringCell, the move, EnteredCell. (-1,-1) leaves no active cell.</summary>
        Friend Function MoveActive(ByVal c As Integer, ByVal r As Integer, ByVal status As MoveStatus) As Boolean
            If Not InRange(c, r) AndAlso Not (c = -1 AndAlso r = -1) Then Return False
            If c >= 0 AndAlso r >= 0 Then SnapToMerge(c, r)
            If c = ActC AndAlso r = ActR Then Return True
            If ActR >= 0 Then
                If DoLeaveCell(c, r, status) Then Return False
                EndEdit(True)
                If c >= 0 AndAlso r >= 0 Then SnapToMerge(c, r)
                If c = ActC AndAlso r = ActR Then Return False
            End If
            If Not InRange(c, r) Then
                c = -1 : r = -1
            Else
                DoEnteringCell(c, r)
            End If
            ActC = c : ActR = r
            If r >= 0 Then
                If (ModifierKeys And Keys.Shift) = 0 OrElse m_Anchor.X < 0 Then m_Anchor = New Point(c, r)
                SelectTo(c, r, False)
                EnsureVisible(c, r)
            End If
            Changed()
            If r >= 0 Then
                If Not m_Suspend Then DoCellNotify(CellNotifyEvents.ActiveCellChanged, c, r)
                DoEnteredCell()
                If EditType = EditType.AlwaysEdit AndAlso ContainsFocus Then BeginEdit(Nothing)
            End If
            Return True
        End Function

        ''' <summary>Sets the selection from the anchor to (c, r) by SelectionType; add keeps earlier blocks.</summary>
        Private Sub SelectTo(ByVal c As Integer, ByVal r As Integer, ByVal add As Boolean)
            If Not add Then Sel.Clear()
            Dim ext As Boolean = (ModifierKeys And Keys.Shift) <> 0 AndAlso m_Anchor.X >= 0
            Select Case SelectionType
                Case SelectionType.SingleCell
                    Sel.Clear() : Sel.Add(New Range(c, r, c, r))
                Case SelectionType.Single
                    Sel.Clear() : Sel.Add(New Range(0, r, Cols.Count - 1, r))
                Case SelectionType.MultiRow
                    Sel.Add(New Range(0, If(ext, m_Anchor.Y, r), Cols.Count - 1, r))
                Case Else
                    Sel.Add(If(ext, New Range(m_Anchor.X, m_Anchor.Y, c, r), New Range(c, r, c, r)))
            End Select
        End Sub

        Friend Function IsSelected(ByVal c As Integer, ByVal r As Integer) As Boolean
            Return Sel.Exists(Function(b) b.Contains(c, r))
        End Function

        Friend Sub SetRowSelected(ByVal r As Integer, ByVal value As Boolean)
            Sel.RemoveAll(Function(b) b.TopRow = r AndAlso b.BottomRow = r)
            If value Then Sel.Add(New Range(0, r, Math.Max(0, Cols.Count - 1), r))
            Changed()
        End Sub

        Friend Sub SetSelection(ByVal blocks As IEnumerable(Of Range))
            Sel.Clear() : Sel.AddRange(blocks)
            Changed()
        End Sub

        Friend Function Blocks() As Range()
            If Sel.Count = 0 AndAlso ActR >= 0 Then Return New Range() {New Range(ActC, ActR, ActC, ActR)}
            Return Sel.ToArray()
        End Function
#End Region

#Region "Editing"
        Friend ReadOnly Property EditingCell As Cell
            Get
                Return m_EditCell
            End Get
        End Property

        ''' <summary>Opens the editor on the active cell (text = the cell's edit text), raises EnterEdit,
        ''' then types the first key if given.</summary>
        Friend Sub BeginEdit(ByVal firstKey As String)
            If m_EditCell IsNot Nothing OrElse Not InRange(ActC, ActR) OrElse EditType = EditType.ReadOnly Then Return
            Dim cell As Cell = CellAt(ActC, ActR)
            Dim ed As GridEditor = cell.Editor
            If Not cell.Enabled OrElse cell.Lock OrElse ed.HostKind = 0 OrElse (ed.HostKind = 2 AndAlso ed.ReadOnly) Then Return
            If firstKey IsNot Nothing AndAlso Not ed.Accepts(firstKey(0), If(EditType = EditType.OverWrite, "", ed.EditText(cell.StoredValue)) & firstKey) Then Return
            Dim host As Control
            If ed.HostKind = 2 Then
                If m_Combo Is Nothing Then m_Combo = New EditCombo(Me) : Controls.Add(m_Combo)
                host = m_Combo
            Else
                If m_Box Is Nothing Then m_Box = New EditBox(Me) : Controls.Add(m_Box)
                m_Box.Multiline = TypeOf ed Is TextEditor AndAlso DirectCast(ed, TextEditor).MultiLine
                m_Box.ReadOnly = ed.ReadOnly
                host = m_Box
            End If
            m_EditCell = cell
            ed.Host = host
            ed.PrepareHost(host)
            host.Font = cell.Font
            host.ContextMenu = ed.ContextMenu
            host.ImeMode = cell.ImeMode
            LoadHost()
            PlaceHost()
            host.Visible = True
            If ContainsFocus OrElse Focused Then host.Focus()
            If firstKey IsNot Nothing AndAlso EditType = EditType.OverWrite Then
                SetHostText("")
            Else
                SelectEnd(host)
            End If
            DoEnterEdit()
            If firstKey IsNot Nothing AndAlso m_EditCell Is cell AndAlso Not ed.ReadOnly Then
                Notify(CellNotifyEvents.KeyPress)
                If TypeOf host Is TextBox Then
                    DirectCast(host, TextBox).SelectedText = firstKey
                ElseIf DirectCast(host, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then
                    DirectCast(host, ComboBox).SelectedText = firstKey
                End If
            End If
        End Sub

        Private Shared Sub SelectEnd(ByVal host As Control)
            If TypeOf host Is TextBox Then
                DirectCast(host, TextBox).Select(host.Text.Length, 0)
            ElseIf DirectCast(host, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then
                DirectCast(host, ComboBox).Select(host.Text.Length, 0)
            End If
        End Sub

        Private Sub LoadHost()
            Dim ed As GridEditor = m_EditCell.Editor
            SetHostText(ed.EditText(m_EditCell.StoredValue))
            m_Typed = False
        End Sub

        ''' <summary>True once the text of the cell being edited was changed by typing.</summary>
        Friend ReadOnly Property EditTyped As Boolean
            Get
                Return m_Typed
            End Get
        End Property
        Private m_Typed As Boolean

        Private Sub SetHostText(ByVal text As String)
            m_Loading = True
            Try
                Dim cb As ComboBox = TryCast(m_EditCell.Editor.Host, ComboBox)
                If cb IsNot Nothing AndAlso cb.DropDownStyle = ComboBoxStyle.DropDownList Then
                    cb.SelectedIndex = -1
                    For i As Integer = 0 To cb.Items.Count - 1
                        If cb.Items(i).ToString() = text Then cb.SelectedIndex = i
                    Next
                Else
                    m_EditCell.Editor.Host.Text = text
                End If
            Finally
                m_Loading = False
            End Try
        End Sub

        Private Sub PlaceHost()
            Dim r As Integer = RowList.IndexOf(m_EditCell.RowRef)
            If r < 0 Then Return
            m_EditCell.Editor.Host.Bounds = CellRect(m_EditCell.RowRef.Cells.IndexOf(m_EditCell), r)
        End Sub

        ''' <summary>Live text of the cell being edited.</summary>
        Friend Function HostText() As String
            Return m_EditCell.Editor.Host.Text
        End Function

        Friend Sub SetEditingText(ByVal text As String)
            SetHostText(text)
        End Sub

        ''' <summary>Closes the editor; commit stores the parsed text. Then LeaveEdit, ValueChanged
        ''' (when the value changed) and the EndEdit/CellLostFocus notices.</summary>
        Friend Sub EndEdit(ByVal commit As Boolean)
            Dim cell As Cell = m_EditCell
            If cell Is Nothing Then Return
            Dim ed As GridEditor = cell.Editor
            Dim host As Control = ed.Host
            Dim text As String = host.Text
            Dim hadFocus As Boolean = host.ContainsFocus
            m_EditCell = Nothing
            ed.Host = Nothing
            host.Visible = False
            If hadFocus Then Focus()
            Dim isNew As Boolean = False
            Dim v As Object = Nothing
            If commit AndAlso Not ed.ReadOnly AndAlso ed.Parse(text, v) AndAlso Not Object.Equals(v, cell.StoredValue) Then
                cell.SetValue(v) : isNew = True
            End If
            Dim r As Integer = RowList.IndexOf(cell.RowRef), c As Integer = cell.RowRef.Cells.IndexOf(cell)
            DoLeaveEdit()
            If r >= 0 Then
                If isNew Then
                    If Not m_Suspend Then DoCellNotify(CellNotifyEvents.ValueChanged, c, r)
                    DoValueChanged(c, r)
                End If
                If Not m_Suspend Then
                    DoCellNotify(CellNotifyEvents.EndEdit, c, r)
                    DoCellNotify(CellNotifyEvents.CellLostFocus, c, r)
                End If
            End If
            Changed()
        End Sub

        Friend Sub EditorKeyPress()
            Notify(CellNotifyEvents.KeyPress)
        End Sub

        Friend Sub EditorTextChanged()
            If Not m_Loading Then m_Typed = True
            If m_Loading OrElse m_Suspend OrElse m_EditCell Is Nothing Then Return
            Notify(CellNotifyEvents.TextChanged)
            Notify(CellNotifyEvents.NotifyChanged)
        End Sub

        Private Sub Notify(ByVal name As CellNotifyEvents)
            If m_EditCell Is Nothing Then Return
            Dim r As Integer = RowList.IndexOf(m_EditCell.RowRef)
            If r >= 0 AndAlso Not m_Suspend Then DoCellNotify(name, m_EditCell.RowRef.Cells.IndexOf(m_EditCell), r)
        End Sub

        ''' <summary>The actions KeyAction/MKeyAction share (see the enumerations).</summary>
        Friend Sub DoAction(ByVal code As Integer)
            ' Only BeginEdit, EndEdit, GotoHome and CancelEdit do anything here, and CancelEdit
            ' just reloads the stored text while the editor stays open. Every other action code
            ' passed in is silently ignored in this stub, whereas ElTabelle carries out each
            ' KeyAction it is given.
            Select Case code
                Case KeyAction.BeginEdit
                    If ContainsFocus Then BeginEdit(Nothing)
                Case KeyAction.EndEdit
                    EndEdit(True)
                Case KeyAction.GotoHome
                    If RowList.Count > 0 AndAlso Cols.Count > 0 Then MoveActive(0, 0, MoveStatus.Other)
                Case KeyAction.CancelEdit, MKeyAction.CancelEdit
                    If m_EditCell IsNot Nothing Then LoadHost()
            End Select
        End Sub

        Friend Sub DoMAction(ByVal code As MKeyAction)
            Select Case code
                Case MKeyAction.SuspendEvents
                    m_Suspend = True
                Case MKeyAction.NotifyChanged
                    m_Suspend = False : Changed()
                Case MKeyAction.CellToRedraw
                    Changed()
                Case MKeyAction.CellExit
                    EndEdit(True)
                Case Else
                    DoAction(code)
            End Select
        End Sub
#End Region

#Region "Keys and mouse"
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Escape, Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Keys typed into the in-place editor reach the sheet's OnKeyDown first.</summary>
        Friend Sub EditorKeyDown(ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim editing As Boolean = m_EditCell IsNot Nothing
            Dim back As Boolean = e.Shift
            Select Case e.KeyCode
                Case Keys.Enter
                    If editing AndAlso e.Control AndAlso TypeOf m_EditCell.Editor Is TextEditor AndAlso DirectCast(m_EditCell.Editor, TextEditor).MultiLine Then Return
                    If editing AndAlso m_EditCell.Editor.DropDown Then m_EditCell.Editor.DropDown = False : e.Handled = True : Return
                    StepActiveCell(Not back, True, If(back, MoveStatus.Prev, MoveStatus.Next), False)
                Case Keys.Tab
                    If ProcessTabKey Then
                        StepActiveCell(Not back, True, If(back, MoveStatus.Prev, MoveStatus.Next), False)
                    Else
                        EndEdit(True)
                        LeaveSheet(Not back)
                    End If
                Case Keys.Escape
                    If Not editing Then Return
                    EndEdit(False)
                Case Keys.Left, Keys.Right
                    If editing Then Return
                    StepActiveCell(e.KeyCode = Keys.Right, True, If(e.KeyCode = Keys.Right, MoveStatus.Next, MoveStatus.Prev), ExitOnArrows)
                Case Keys.Up, Keys.Down
                    If editing AndAlso (m_EditCell.Editor.DropDown OrElse m_Box IsNot Nothing AndAlso m_Box.Visible AndAlso m_Box.Multiline) Then Return
                    StepActiveCell(e.KeyCode = Keys.Down, False, If(e.KeyCode = Keys.Down, MoveStatus.Next, MoveStatus.Prev), ExitOnArrows)
                Case Keys.PageDown, Keys.PageUp
                    Dim page As Integer = Math.Max(1, VisibleRowCount() - 1)
                    ScrollTo(TopRow + If(e.KeyCode = Keys.PageDown, page, -page), LeftCol)
                Case Keys.Home
                    If editing Then Return
                    If e.Control Then MoveActive(0, 0, MoveStatus.Other) Else MoveActive(0, ActR, MoveStatus.Other)
                Case Keys.F2, Keys.F4, Keys.F5
                    If Not ShortCuts.Contains(e.KeyCode) OrElse Not InRange(ActC, ActR) Then Return
                    RunShortcut(e.KeyCode)
                Case Keys.Space
                    If editing OrElse Not InRange(ActC, ActR) OrElse Not TypeOf CellAt(ActC, ActR).Editor Is CheckBoxEditor Then Return
                    ToggleCheck(ActC, ActR)
                Case Keys.Delete
                    If editing OrElse Not InRange(ActC, ActR) Then Return
                    Dim cell As Cell = CellAt(ActC, ActR)
                    If cell.Enabled AndAlso Not cell.Lock AndAlso Not cell.Editor.ReadOnly AndAlso EditType <> EditType.ReadOnly Then cell.Value = Nothing
                Case Else
                    Return
            End Select
            e.Handled = True
        End Sub

        ''' <summary>The default actions of F2 (clear the cell), F4 (open the drop-down) and F5 (today in a date cell).</summary>
        Private Sub RunShortcut(ByVal key As Keys)
            Dim cell As Cell = CellAt(ActC, ActR)
            If Not cell.Enabled OrElse cell.Editor.ReadOnly OrElse EditType = EditType.ReadOnly Then Return
            Select Case key
                Case Keys.F2
                    If m_EditCell IsNot Nothing Then SetHostText("") Else cell.Value = Nothing
                Case Keys.F4
                    BeginEdit(Nothing)
                    If m_EditCell IsNot Nothing Then m_EditCell.Editor.DropDown = True
                Case Keys.F5
                    If TypeOf cell.Editor Is DateEditor Then EndEdit(True) : cell.Value = Date.Today
            End Select
        End Sub

        ''' <summary>A user's tick or untick of a check-box cell, notified as a typed change.</summary>
        Private Sub ToggleCheck(ByVal c As Integer, ByVal r As Integer)
            Dim cell As Cell = CellAt(c, r)
            If Not cell.Enabled OrElse cell.Lock OrElse cell.Editor.ReadOnly OrElse EditType = EditType.ReadOnly Then Return
            cell.SetValue(Not CheckBoxEditor.IsChecked(cell.StoredValue))
            If Not m_Suspend Then DoCellNotify(CellNotifyEvents.ValueChanged, c, r)
            DoValueChanged(c, r)
            Changed()
        End Sub

        ''' <summary>One step of the default navigation; at the sheet's edge the focus leaves when leaveAtEdge.</summary>
        Private Sub StepActiveCell(ByVal forward As Boolean, ByVal horizontal As Boolean, ByVal status As MoveStatus, ByVal leaveAtEdge As Boolean)
            If Not InRange(ActC, ActR) Then Return
            Dim c As Integer = ActC, r As Integer = ActR
            Dim m As Range = MergeAt(c, r)
            Do
                If horizontal Then
                    c += If(forward, If(m IsNot Nothing, m.RightColumn - c + 1, 1), -1)
                    If c >= Cols.Count OrElse c < 0 Then
                        If leaveAtEdge Then Exit Do
                        r += If(forward, 1, -1) : c = If(forward, 0, Cols.Count - 1)
                    End If
                Else
                    r += If(forward, If(m IsNot Nothing, m.BottomRow - r + 1, 1), -1)
                End If
                m = Nothing
                If r < 0 OrElse r >= RowList.Count OrElse c < 0 OrElse c >= Cols.Count Then Exit Do
                If Not Cols(c).Hidden AndAlso Not RowList(r).Hidden AndAlso CellAt(c, r).CanActivate Then
                    MoveActive(c, r, status)
                    Return
                End If
            Loop
            EndEdit(True)
            If leaveAtEdge Then LeaveSheet(forward)
        End Sub

        Private Sub LeaveSheet(ByVal forward As Boolean)
            Dim f As Form = FindForm()
            If f IsNot Nothing Then f.SelectNextControl(Me, forward, True, True, True)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse m_EditCell IsNot Nothing Then Return
            BeginEdit(e.KeyChar.ToString())
            e.Handled = True
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If Not Focused AndAlso Not ContainsFocus Then Focus()
            Dim c, r As Integer
            Select Case HitTest(e.Location, c, r)
                Case 1
                    If e.Button = MouseButtons.Left AndAlso NearColumnBorder(e.X, c) Then
                        m_DragCol = c : m_DragX = e.X
                    Else
                        HeaderClicked(c, r)
                    End If
                Case 2
                    DoRowHeaderClick(r)
                Case 3
                    Dim add As Boolean = (ModifierKeys And Keys.Control) <> 0 AndAlso (SelectionType = SelectionType.MultiRange OrElse SelectionType = SelectionType.MultiRow)
                    Dim before As New List(Of Range)(Sel)
                    If c = ActC AndAlso r = ActR Then
                        SelectTo(c, r, False)
                    ElseIf Not MoveActive(c, r, MoveStatus.Other) Then
                        before.Clear()
                    End If
                    If add Then Sel.InsertRange(0, before)
                    Changed()
                    If e.Button = MouseButtons.Right AndAlso c = ActC AndAlso r = ActR Then
                        Dim menu As ContextMenu = CellAt(c, r).Editor.ContextMenu
                        BeginEdit(Nothing)
                        If menu IsNot Nothing Then menu.Show(Me, e.Location)
                    ElseIf e.Button = MouseButtons.Left Then
                        DoCellClick(c, r, False)
                        If c = ActC AndAlso r = ActR AndAlso TypeOf CellAt(c, r).Editor Is CheckBoxEditor Then ToggleCheck(c, r)
                    End If
            End Select
            MyBase.OnMouseDown(e)
        End Sub

        Friend Overridable Sub HeaderClicked(ByVal c As Integer, ByVal headerRow As Integer)
            m_ColumnHeaders.RaiseClick(Me, New ClickEventArgs(c, headerRow))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If m_DragCol >= 0 Then
                Dim w As Integer = Math.Max(0, Cols(m_DragCol).Width + e.X - m_DragX)
                m_DragX += w - Cols(m_DragCol).Width
                Cols(m_DragCol).Width = w
            Else
                Dim c, r As Integer
                Dim area As Integer = HitTest(e.Location, c, r)
                Cursor = If(area = 1 AndAlso NearColumnBorder(e.X, c), Cursors.VSplit, If(area = 3 AndAlso CrossCursor IsNot Nothing, CrossCursor, Cursors.Default))
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If m_DragCol >= 0 Then
                Dim c As Integer = m_DragCol
                m_DragCol = -1
                RaiseEvent ColumnWidthChanged(Me, New ResizedEventArgs(c))
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            Dim c, r As Integer
            If HitTest(e.Location, c, r) = 3 AndAlso c = ActC AndAlso r = ActR Then
                DoCellClick(c, r, True)
                BeginEdit(Nothing)
            End If
            MyBase.OnMouseDoubleClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            ScrollTo(TopRow - Math.Sign(e.Delta) * 3, LeftCol)
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub
#End Region

#Region "Layout"
        Friend ReadOnly Property HeaderHeight As Integer
            Get
                Return If(m_ColumnHeaders.Visible, m_ColumnHeaders.TotalLines(), 0)
            End Get
        End Property

        Friend ReadOnly Property HeaderWidth As Integer
            Get
                Return If(m_RowHeaders.Visible, m_RowHeaders.TotalLines(), 0)
            End Get
        End Property

        Private ReadOnly Property ViewArea As Rectangle
            Get
                Return New Rectangle(0, 0, ClientSize.Width - If(m_VBar.Visible, m_VBar.Width, 0), ClientSize.Height - If(m_HBar.Visible, m_HBar.Height, 0))
            End Get
        End Property

        Friend Function ColX(ByVal c As Integer) As Integer
            Dim x As Integer = HeaderWidth
            For i As Integer = Math.Min(c, LeftCol) To Math.Max(c, LeftCol) - 1
                If Not Cols(i).Hidden Then x += If(c > LeftCol, Cols(i).Width, -Cols(i).Width)
            Next
            Return x
        End Function

        Friend Function RowY(ByVal r As Integer) As Integer
            Dim y As Integer = HeaderHeight
            For i As Integer = Math.Min(r, TopRow) To Math.Max(r, TopRow) - 1
                If Not RowList(i).Hidden Then y += If(r > TopRow, RowList(i).Height, -RowList(i).Height)
            Next
            Return y
        End Function

        ''' <summary>The on-screen rectangle of a cell (its whole merged block).</summary>
        Friend Function CellRect(ByVal c As Integer, ByVal r As Integer) As Rectangle
            If Not InRange(c, r) Then Return Rectangle.Empty
            Dim m As Range = MergeAt(c, r)
            If m Is Nothing Then m = New Range(c, r, c, r)
            Return BlockRect(m.LeftColumn, m.TopRow, m.RightColumn, m.BottomRow)
        End Function

        Friend Function BlockRect(ByVal c1 As Integer, ByVal r1 As Integer, ByVal c2 As Integer, ByVal r2 As Integer) As Rectangle
            c1 = Math.Max(0, c1) : r1 = Math.Max(0, r1)
            c2 = Math.Min(Cols.Count - 1, c2) : r2 = Math.Min(RowList.Count - 1, r2)
            If c2 < c1 OrElse r2 < r1 Then Return Rectangle.Empty
            Dim w As Integer = 0, h As Integer = 0
            For i As Integer = c1 To c2
                w += VisibleWidth(i)
            Next
            For i As Integer = r1 To r2
                h += VisibleHeight(i)
            Next
            Return New Rectangle(ColX(c1), RowY(r1), w, h)
        End Function

        Private Function VisibleWidth(ByVal c As Integer) As Integer
            Return If(Cols(c).Hidden, 0, Cols(c).Width)
        End Function

        Private Function VisibleHeight(ByVal r As Integer) As Integer
            Return If(RowList(r).Hidden, 0, RowList(r).Height)
        End Function

        ''' <summary>0 nothing, 1 column header, 2 row header, 3 cell.</summary>
        Friend Function HitTest(ByVal p As Point, ByRef c As Integer, ByRef r As Integer) As Integer
            c = -1 : r = -1
            If Not ViewArea.Contains(p) Then Return 0
            Dim x As Integer = HeaderWidth
            For i As Integer = LeftCol To Cols.Count - 1
                If Not Cols(i).Hidden Then
                    If p.X >= x AndAlso p.X < x + Cols(i).Width Then c = i : Exit For
                    x += Cols(i).Width
                End If
            Next
            If p.Y < HeaderHeight Then
                r = m_ColumnHeaders.LineAt(p.Y)
                Return If(c >= 0 AndAlso p.X >= HeaderWidth, 1, 0)
            End If
            Dim y As Integer = HeaderHeight
            For i As Integer = TopRow To RowList.Count - 1
                If Not RowList(i).Hidden Then
                    If p.Y >= y AndAlso p.Y < y + RowList(i).Height Then r = i : Exit For
                    y += RowList(i).Height
                End If
            Next
            If r < 0 Then Return 0
            If p.X < HeaderWidth Then Return 2
            If c < 0 Then Return 0
            SnapToMerge(c, r)
            Return 3
        End Function

        Private Function NearColumnBorder(ByVal x As Integer, ByRef c As Integer) As Boolean
            For i As Integer = LeftCol To Cols.Count - 1
                If Not Cols(i).Hidden AndAlso Math.Abs(ColX(i) + Cols(i).Width - x) <= 3 Then c = i : Return True
            Next
            Return False
        End Function

        Friend Function VisibleRowCount() As Integer
            Dim h As Integer = ViewArea.Height - HeaderHeight, n As Integer = 0
            For i As Integer = TopRow To RowList.Count - 1
                If Not RowList(i).Hidden Then
                    h -= RowList(i).Height
                    If h < 0 Then Exit For
                End If
                n += 1
            Next
            Return Math.Max(n, 1)
        End Function

        ''' <summary>The last fully shown (column, row).</summary>
        Friend Function BottomRightCell() As Point
            Dim c As Integer = LeftCol, w As Integer = ViewArea.Width - HeaderWidth
            For i As Integer = LeftCol To Cols.Count - 1
                If Not Cols(i).Hidden Then w -= Cols(i).Width
                If w < 0 Then Exit For
                c = i
            Next
            Return New Point(c, Math.Min(RowList.Count - 1, TopRow + VisibleRowCount() - 1))
        End Function

        Friend Sub ScrollTo(ByVal r As Integer, ByVal c As Integer)
            r = Math.Max(0, Math.Min(r, RowList.Count - 1)) : c = Math.Max(0, Math.Min(c, Cols.Count - 1))
            If r = TopRow AndAlso c = LeftCol Then Return
            TopRow = r : LeftCol = c
            Changed()
            RaiseEvent Scroll(Me, EventArgs.Empty)
        End Sub

        Friend Sub EnsureVisible(ByVal c As Integer, ByVal r As Integer)
            Dim br As Point = BottomRightCell()
            Dim nr As Integer = TopRow, nc As Integer = LeftCol
            If r < TopRow Then nr = r Else If r > br.Y Then nr = TopRow + r - br.Y
            If c < LeftCol Then nc = c Else If c > br.X AndAlso br.X >= LeftCol Then nc = LeftCol + c - br.X
            ScrollTo(nr, nc)
        End Sub

        Private Sub UpdateScrollBars()
            m_VBar.Visible = (ScrollBars And ScrollBars.Vertical) <> 0 AndAlso RowList.Count > 1
            m_HBar.Visible = (ScrollBars And ScrollBars.Horizontal) <> 0 AndAlso Cols.Count > 1
            m_VBar.Maximum = Math.Max(0, RowList.Count - 1) : m_VBar.LargeChange = 1
            m_HBar.Maximum = Math.Max(0, Cols.Count - 1) : m_HBar.LargeChange = 1
            m_VBar.Value = Math.Min(TopRow, m_VBar.Maximum) : m_HBar.Value = Math.Min(LeftCol, m_HBar.Maximum)
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not m_Redraw Then Return
            Dim g As Graphics = e.Graphics
            Dim view As Rectangle = ViewArea
            g.Clear(GrayAreaColor)
            g.SetClip(view)
            Dim hw As Integer = HeaderWidth, hh As Integer = HeaderHeight
            Dim br As Point = BottomRightCell()
            Dim lastC As Integer = Math.Min(Cols.Count - 1, br.X + 1), lastR As Integer = Math.Min(RowList.Count - 1, br.Y + 1)
            Dim showSel As Boolean = Focused OrElse ContainsFocus OrElse KeepHighlighted
            Using grid As New Pen(Color.LightGray)
                For r As Integer = TopRow To lastR
                    If RowList(r).Hidden Then Continue For
                    For c As Integer = LeftCol To lastC
                        If Cols(c).Hidden Then Continue For
                        Dim m As Range = MergeAt(c, r)
                        If m IsNot Nothing AndAlso (m.LeftColumn <> c AndAlso c > LeftCol OrElse m.TopRow <> r AndAlso r > TopRow) Then Continue For
                        Dim mc As Integer = If(m Is Nothing, c, m.LeftColumn), mr As Integer = If(m Is Nothing, r, m.TopRow)
                        Dim rect As Rectangle = CellRect(mc, mr)
                        PaintCell(g, CellAt(mc, mr), mr, rect, showSel AndAlso IsSelected(mc, mr) AndAlso Not (mc = ActC AndAlso mr = ActR))
                        g.DrawRectangle(grid, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
                    Next
                Next
                If InRange(ActC, ActR) AndAlso (showSel OrElse Focused) Then
                    Dim rect As Rectangle = CellRect(ActC, ActR)
                    Using p As New Pen(ActiveBorderColor, 2)
                        g.DrawRectangle(p, rect.X + 1, rect.Y + 1, rect.Width - 2, rect.Height - 2)
                    End Using
                End If
                g.ResetClip()
                If hh > 0 Then m_ColumnHeaders.Paint(g, Me, New Rectangle(hw, 0, view.Width - hw, hh), grid)
                If hw > 0 Then PaintRowHeaders(g, New Rectangle(0, hh, hw, view.Height - hh), lastR, grid)
                If hh > 0 AndAlso hw > 0 Then
                    g.FillRectangle(SystemBrushes.Control, 0, 0, hw, hh)
                    g.DrawRectangle(grid, 0, 0, hw - 1, hh - 1)
                End If
            End Using
            MyBase.OnPaint(e)
        End Sub

        Friend Overridable ReadOnly Property ActiveBorderColor As Color
            Get
                Return SystemColors.Highlight
            End Get
        End Property

        Private Sub PaintCell(ByVal g As Graphics, ByVal cell As Cell, ByVal r As Integer, ByVal rect As Rectangle, ByVal selected As Boolean)
            Dim back As Color = RowBackColor(r)
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rect)
            End Using
            If Not cell.BackColor.IsEmpty Then
                Using b As New SolidBrush(cell.BackColor)
                    g.FillRectangle(b, rect)
                End Using
            End If
            If selected Then
                Using b As New SolidBrush(Color.FromArgb(128, HighlightColor))
                    g.FillRectangle(b, rect)
                End Using
            End If
            If cell Is m_EditCell Then Return
            Dim fore As Color = If(Not cell.Enabled, SystemColors.GrayText, If(cell.ForeColor.IsEmpty, ForeColor, cell.ForeColor))
            Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
            Select Case cell.AlignHorizontal
                Case AlignHorizontal.Right : flags = flags Or TextFormatFlags.Right
                Case AlignHorizontal.Center : flags = flags Or TextFormatFlags.HorizontalCenter
            End Select
            If TypeOf cell.Editor Is TextEditor AndAlso DirectCast(cell.Editor, TextEditor).MultiLine Then flags = flags Or TextFormatFlags.WordBreak
            Dim text As String = cell.Text
            If TypeOf cell.Editor Is LinkLabelEditor Then
                TextRenderer.DrawText(g, text, New Font(cell.Font, FontStyle.Underline), Rectangle.Inflate(rect, -2, 0), Color.Blue, flags)
            ElseIf TypeOf cell.Editor Is ImageEditor AndAlso TypeOf cell.Value Is Image Then
                g.DrawImage(DirectCast(cell.Value, Image), rect)
            ElseIf TypeOf cell.Editor Is CheckBoxEditor Then
                ControlPaint.DrawCheckBox(g, rect.X + (rect.Width - 13) \ 2, rect.Y + (rect.Height - 13) \ 2, 13, 13,
                                          If(CheckBoxEditor.IsChecked(cell.Value), ButtonState.Checked, ButtonState.Normal) Or If(cell.Enabled, ButtonState.Normal, ButtonState.Inactive))
            ElseIf TypeOf cell.Editor Is ProgressBarEditor Then
                Dim pct As Decimal
                Decimal.TryParse(text, pct)
                g.FillRectangle(SystemBrushes.Highlight, rect.X + 2, rect.Y + 2, CInt((rect.Width - 4) * Math.Max(0, Math.Min(100, pct)) / 100), rect.Height - 4)
            Else
                TextRenderer.DrawText(g, text, cell.Font, Rectangle.Inflate(rect, -2, 0), fore, flags)
            End If
        End Sub

        Public Property RowColorPattern As Color()
        Public Property AlternateColor As AlternateColor

        ''' <summary>The colour under a cell without its own: the row pattern, else the sheet's BackColor.</summary>
        Friend Function RowBackColor(ByVal r As Integer) As Color
            Dim p As Color() = RowColorPattern
            If p IsNot Nothing AndAlso p.Length > 0 Then Return p(PatternIndex(r) Mod p.Length)
            Return BackColor
        End Function

        Private Sub PaintRowHeaders(ByVal g As Graphics, ByVal area As Rectangle, ByVal lastR As Integer, ByVal pen As Pen)
            g.SetClip(area)
            For r As Integer = TopRow To lastR
                Dim text As String = Nothing
                Dim span As Integer = RowHeaderSpan(r, text)
                If span = 0 AndAlso r = TopRow Then
                    Dim first As Integer = r
                    While first > 0 AndAlso RowHeaderSpan(first, text) = 0
                        first -= 1
                    End While
                    span = RowHeaderSpan(first, text) - (r - first)
                End If
                If span <= 0 OrElse RowList(r).Hidden Then Continue For
                Dim rect As Rectangle = BlockRect(0, r, 0, Math.Min(RowList.Count - 1, r + span - 1))
                rect = New Rectangle(area.X, rect.Y, area.Width, rect.Height)
                g.FillRectangle(If(m_RowHeaders.Highlight AndAlso r <= ActR AndAlso ActR < r + span, SystemBrushes.ControlDark, SystemBrushes.Control), rect)
                g.DrawRectangle(pen, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
                TextRenderer.DrawText(g, text, m_RowHeaders.Font, rect, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
            g.ResetClip()
        End Sub
#End Region

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If Cols IsNot Nothing Then Changed()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Changed()
        End Sub
    End Class

#Region "In-place editor controls"
    ''' <summary>The TextBox shown over a Text/Number/Mask/Date cell while it is edited.</summary>
    Friend Class EditBox
        Inherits TextBox
        Private ReadOnly m_Grid As GridBase
        Public Sub New(ByVal grid As GridBase)
            m_Grid = grid : Visible = False : BorderStyle = BorderStyle.None
        End Sub
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Escape, Keys.Up, Keys.Down
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function
        ''' <summary>A key the sheet took (Handled) types no character either.</summary>
        Private m_Taken As Boolean
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            m_Grid.EditorKeyDown(e)
            m_Taken = e.Handled
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If m_Taken Then m_Taken = False : e.Handled = True : Return
            If e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ControlChars.Tab OrElse e.KeyChar = ChrW(27) Then e.Handled = True : Return
            If Not Char.IsControl(e.KeyChar) AndAlso m_Grid.EditingCell IsNot Nothing AndAlso Not m_Grid.EditingCell.Editor.Accepts(e.KeyChar, Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar)) Then e.Handled = True : Return
            If Not Char.IsControl(e.KeyChar) Then m_Grid.EditorKeyPress()
            MyBase.OnKeyPress(e)
        End Sub
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            m_Grid.EditorTextChanged()
        End Sub
    End Class

    ''' <summary>The ComboBox shown over a combo cell while it is edited.</summary>
    Friend Class EditCombo
        Inherits ComboBox
        Private ReadOnly m_Grid As GridBase
        Public Sub New(ByVal grid As GridBase)
            m_Grid = grid : Visible = False
        End Sub
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Enter, Keys.Tab, Keys.Escape
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            m_Grid.EditorKeyDown(e)
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) Then m_Grid.EditorKeyPress()
            MyBase.OnKeyPress(e)
        End Sub
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            m_Grid.EditorTextChanged()
        End Sub
    End Class
#End Region

    ''' <summary>Function keys with a default action (F2 clear, F4 drop-down, F5 today); Remove turns one off.</summary>
    Public Class ShortcutCollection
        Private ReadOnly m_Keys As New Dictionary(Of Keys, Integer()) From {{Keys.F2, Nothing}, {Keys.F4, Nothing}, {Keys.F5, Nothing}}
        ''' <summary>
        ''' The actions array is stored here but never read: RunShortcut gives F2, F4 and F5 fixed
        ''' behaviour, and OnKeyDown checks Contains only for those three keys, so a key added with
        ''' its own actions does nothing in this stub. In ElTabelle, the KeyAction list registered
        ''' for a key runs when that key is pressed.
        ''' </summary>
        Public Sub Add(ByVal key As Keys, ByVal actions As Integer())
            m_Keys(key) = actions
        End Sub
        Public Sub Remove(ByVal key As Keys)
            m_Keys.Remove(key)
        End Sub
        Public Function Contains(ByVal key As Keys) As Boolean
            Return m_Keys.ContainsKey(key)
        End Function
    End Class

End Namespace
