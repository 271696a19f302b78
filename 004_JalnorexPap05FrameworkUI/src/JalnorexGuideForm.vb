' Shows a pick-list of code/name rows next to a target rectangle supplied by the owning
' JalnorexGuide component, and reports the chosen row through events. Each constructor fills the
' DataView m_NarrowTable, either through the guide gateway or from passed-in data. InitGuide then
' places the window, builds a four-column grid template with two zero-width narrow columns, binds
' the filtered view and selects the row matching the initial text. The owner drives selection with
' ChangeTargetText, MoveSelectRow and PageScroll. OK, double-click and Enter raise OkClose; the
' add button raises GuideAdd and leaves the form disabled until AddGuideRow runs.
Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter
Imports Infragistics.Win.UltraWinTree
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Library.DB

<ClassVersion("10.4.0")> _
Partial Public Class JalnorexGuideForm

    ''' <summary>
    ''' Serves two roles: the pixel gap between the target rectangle and the guide, and the size of
    ''' m_GuidePosLevel (10 slots). Ten slots also matches the ten candidate positions built in
    ''' SetGuidePosition.
    ''' </summary>
    Private Const ConstGuideMargin As Integer = 10

    ''' <summary>
    ''' Grid column indices. AddGuideRow sizes its item array by ConstNameColumnIndex and fills it
    ''' in this order, so the underlying table's columns must follow the same order.
    ''' </summary>
    Private Const ConstNarrowNameColumnIndex As Integer = 0
    Private Const ConstNarrowCodeColumnIndex As Integer = 1
    Private Const ConstCodeColumnIndex As Integer = 2
    Private Const ConstNameColumnIndex As Integer = 3

    ''' <summary>
    ''' Used both as grid DataField names and in RowFilter expressions, so they must match the
    ''' column names of the first table in GuideView.
    ''' </summary>
    Private Const ConstNarrowNameColumnName As String = "NarrowName"
    Private Const ConstNarrowCodeColumnName As String = "NarrowCode"
    Private Const ConstNameColumnName As String = "Name"
    Private Const ConstCodeColumnName As String = "Code"

    ''' <summary>
    ''' OkClose carries the active row, or all-empty strings when the grid has no rows. GuideAdd's
    ''' handler is expected to call AddGuideRow, which re-enables the form that btnAddGuide_Click
    ''' disabled.
    ''' </summary>
    Public Event OkClose(ByVal GuideData As JalnorexGuide.GuideRowData)
    Public Event GuideAdd(ByVal AddText As String, ByVal GuideData As JalnorexGuide.GuideRowData)
    Public Event CancelClose()

    Private m_GuideComponent As JalnorexGuide
    ''' <summary>
    ''' Its RowFilter is shared state: NarrowTable, the two NarrowTableBy functions and
    ''' GetNarrowCondition all overwrite it. The grid is bound to this same view.
    ''' </summary>
    Private m_NarrowTable As DataView
    Private m_NarrowText As String
    ''' <summary>
    ''' While True, cmbNarrow_SelectedIndexChanged is ignored, so binding and setting the combo
    ''' during construction do not re-filter the table early.
    ''' </summary>
    Private m_Initializing As Boolean = False

    ''' <summary>
    ''' Candidate positions in order of preference. SetGuidePosition fills it, and entry 0 is the
    ''' fallback when no candidate fits on screen.
    ''' </summary>
    Private m_GuidePosLevel(ConstGuideMargin - 1) As JalnorexGuide.GuidePos
    ''' <summary>
    ''' Set once the grid has received focus; after that, btnOK_Click turns the highlight on before
    ''' confirming.
    ''' </summary>
    Private HasOnceEnteredInSheet As Boolean = False

    Public Sub New()

        MyBase.New()


        ' Must run before the other constructors touch dgdGuide or cmbNarrow, which is why they
        ' call MyClass.New first.
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' m_GuideComponent must be assigned before GetViewTable, because the data request reads the
    ''' view name, the narrow flag and the parent form from it.
    ''' </summary>
    Public Sub New(ByVal ParentComponent As JalnorexGuide, ByVal InitText As String, ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)
        MyClass.New()

        m_Initializing = True

        dgdGuide.KeepHighlighted = False

        m_GuideComponent = ParentComponent
        GetViewTable()
        InitGuide(InitText, InitNarrowText, IsVisible)

    End Sub

    ''' <summary>
    ''' Uses already-fetched data instead of calling the gateway; the rest of the setup is the same
    ''' as in the other constructor.
    ''' </summary>
    Public Sub New(ByVal ViewData As GuideResultData, ByVal ParentComponent As JalnorexGuide, ByVal InitText As String, ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)
        MyClass.New()

        m_Initializing = True
        'SelectionBackColor を使わないので改変
        dgdGuide.ColumnHeaders.Highlight = False
        m_GuideComponent = ParentComponent
        SetViewData(ViewData)
        InitGuide(InitText, InitNarrowText, IsVisible)
    End Sub

    ''' <summary>
    ''' The order matters. The size is set before positioning because GetGuideRectangle uses
    ''' Me.Width and Me.Height. The template is loaded before binding so the DataFields map. The
    ''' table is bound before ChangeTargetText because the search scans grid rows. With IsVisible
    ''' False, the form only hides and returns, leaving the grid without template or data.
    ''' </summary>
    Private Sub InitGuide(ByVal InitText As String, ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)

        Me.Visible = False
        If Not IsVisible Then
            Exit Sub
        End If

        With m_GuideComponent
            Me.Owner = .ParentForm
            Me.Text = .GuideTitle
            ' m_NarrowText is only stored when narrowing is on; otherwise it stays Nothing, which
            ' Trim$ treats as empty, so no filter is applied.
            If Not .IsNarrow Then
                Me.cmbNarrow.Visible = False
            Else
                Me.cmbNarrow.Visible = True
                m_NarrowText = InitNarrowText
                Me.cmbNarrow.Enabled = Not .NarrowLock
            End If
            Me.btnAddGuide.Enabled = .IsAddGuide
        End With
        Me.Size = m_GuideComponent.GuideSize
        SetGuidePosition()

        SetGuideTemplate()

        SetGuideTable()

        ChangeTargetText(InitText)

        Me.Visible = True

        m_Initializing = False

        'SelectionBackColor を使わないので改変
        dgdGuide.ColumnHeaders.Highlight = False

    End Sub

    ''' <summary>
    ''' Builds m_GuidePosLevel and moves the form to the first candidate that lies fully on the
    ''' monitor. In AutoPosition mode the ten fixed positions are used in order. Otherwise the
    ''' chosen position goes first and the rest follow in the same order without it. Example:
    ''' TopRight gives TopRight, RightDown, BottomRight, RightUp, LeftDown, BottomLeft, LeftUp,
    ''' TopLeft, BottomMiddle, TopMiddle.
    ''' </summary>
    Public Sub SetGuidePosition()

        Dim GuideRect As Rectangle

        'SET POSITION
        Const pos1 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.RightDown
        Const pos2 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.BottomRight
        Const pos3 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.RightUp
        Const pos4 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.TopRight
        Const pos5 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.LeftDown
        Const pos6 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.BottomLeft
        Const pos7 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.LeftUp
        Const pos8 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.TopLeft
        Const pos9 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.BottomMiddle
        Const pos10 As JalnorexGuide.GuidePos = JalnorexGuide.GuidePos.TopMiddle
        Dim GuidePosAuto(9) As JalnorexGuide.GuidePos
        GuidePosAuto = New JalnorexGuide.GuidePos() {pos1, pos2, pos3, pos4, pos5, pos6, pos7, pos8, pos9, pos10}

        Dim i, k As Integer
        If m_GuideComponent.GuidePosition = JalnorexGuide.GuidePos.AutoPosition Then
            ' Replaces the field's array with the local ten-element one.
            m_GuidePosLevel = GuidePosAuto
        Else
            m_GuidePosLevel(0) = m_GuideComponent.GuidePosition
            k = 0
            ' When the auto entry equals the chosen one, decrementing i makes the next pass fill
            ' the same slot from the next k. This skips the duplicate while k keeps advancing.
            For i = 1 To m_GuidePosLevel.Length - 1
                If GuidePosAuto(k) <> m_GuidePosLevel(0) Then
                    m_GuidePosLevel(i) = GuidePosAuto(k)
                Else
                    i -= 1
                End If
                k += 1
            Next
        End If

        Dim IsOK As Boolean
        ' The first rectangle fully inside the monitor wins. If none fits, the preferred entry 0
        ' is used even though it extends past the screen.
        For i = 0 To UBound(m_GuidePosLevel)
            GuideRect = GetGuideRectangle(m_GuidePosLevel(i))

            IsOK = CheckRectInScreen(GuideRect)
            If IsOK Then
                Exit For
            ElseIf i = UBound(m_GuidePosLevel) Then
                GuideRect = GetGuideRectangle(m_GuidePosLevel(0))
                Exit For
            End If
        Next

        Me.Location = GuideRect.Location

    End Sub

    ''' <summary>
    ''' Computes the guide's bounds for one position relative to TargetRect, with the form's current
    ''' size. Example with target (100,200) 80x20 and form 300x150: RightDown gives X=100+80+10=190,
    ''' Y=200. RightUp gives Y=200-(150-20)=70, aligning the bottoms at 220. TopMiddle gives
    ''' X=100+(80-300)\2=-10 and Y=200-(150+10)=40. A position not listed in a Select, such as
    ''' AutoPosition, leaves that coordinate at 0.
    ''' </summary>
    Private Function GetGuideRectangle(ByVal Position As JalnorexGuide.GuidePos) As Rectangle
        Dim tmpPoint As New Point
        Dim TargetRect As Rectangle = m_GuideComponent.TargetRect
        Dim tmpRect As Rectangle

        'X POSITION
        Select Case Position
            Case JalnorexGuide.GuidePos.RightDown, JalnorexGuide.GuidePos.RightUp
                tmpPoint.X = TargetRect.Right + ConstGuideMargin
            Case JalnorexGuide.GuidePos.LeftDown, JalnorexGuide.GuidePos.LeftUp
                tmpPoint.X = TargetRect.Left - (Me.Width + ConstGuideMargin)
            Case JalnorexGuide.GuidePos.TopRight, JalnorexGuide.GuidePos.BottomRight
                tmpPoint.X = TargetRect.Right - Me.Width
            Case JalnorexGuide.GuidePos.TopLeft, JalnorexGuide.GuidePos.BottomLeft
                tmpPoint.X = TargetRect.Left
            Case JalnorexGuide.GuidePos.TopMiddle, JalnorexGuide.GuidePos.BottomMiddle
                ' Integer division centres the guide horizontally on the target; the result goes
                ' left of the target when the guide is wider.
                tmpPoint.X = TargetRect.Left + (TargetRect.Width - Me.Width) \ 2
        End Select

        'Y POSITION
        Select Case Position
            Case JalnorexGuide.GuidePos.RightDown, JalnorexGuide.GuidePos.LeftDown
                tmpPoint.Y = TargetRect.Top
            Case JalnorexGuide.GuidePos.RightUp, JalnorexGuide.GuidePos.LeftUp
                tmpPoint.Y = TargetRect.Top - (Me.Height - TargetRect.Height)
            Case JalnorexGuide.GuidePos.BottomLeft, JalnorexGuide.GuidePos.BottomMiddle, JalnorexGuide.GuidePos.BottomRight
                tmpPoint.Y = TargetRect.Bottom + ConstGuideMargin
            Case JalnorexGuide.GuidePos.TopLeft, JalnorexGuide.GuidePos.TopMiddle, JalnorexGuide.GuidePos.TopRight
                tmpPoint.Y = TargetRect.Top - (Me.Height + ConstGuideMargin)
        End Select

        tmpRect = New Rectangle(tmpPoint, Me.Size)

        GetGuideRectangle = tmpRect
    End Function

    ''' <summary>
    ''' True only when all four edges lie within the bounds of the monitor GetNearestMonitor returns
    ''' for this form. Edges touching the monitor edge still count as inside.
    ''' </summary>
    Private Function CheckRectInScreen(ByVal GuideRect As Rectangle) As Boolean

        Dim ScreenRect As Rectangle = MonitorController.GetNearestMonitor(Me).Bounds

        If (GuideRect.Top >= ScreenRect.Top And _
            GuideRect.Bottom <= ScreenRect.Bottom And _
            GuideRect.Left >= ScreenRect.Left And _
            GuideRect.Right <= ScreenRect.Right) Then
            CheckRectInScreen = True
        Else
            CheckRectInScreen = False
        End If

    End Function

    ''' <summary>
    ''' Requests the guide view named by the component, passing the narrow flag and the parent
    ''' form's user context, which may be Nothing. It then hands the result to SetViewData.
    ''' </summary>
    Private Sub GetViewTable()
        Dim ResultData As New GuideResultData
        Dim UserContext As UserContextData
        Dim GuideGW As FwkGuideLogicGW

        UserContext = GetUserContext()
        GuideGW = New FwkGuideLogicGW
        ResultData = GuideGW.GetGuideData(UserContext, m_GuideComponent.GuideViewName, m_GuideComponent.IsNarrow)

        SetViewData(ResultData)

    End Sub

    ''' <summary>
    ''' Only the first table of GuideView is used. When GuideView is Nothing, m_NarrowTable stays
    ''' Nothing and SetGuideTable leaves the grid unbound. The combo's Value holds the narrow name
    ''' and its Description the narrow code; btnAddGuide_Click reads them back that way.
    ''' </summary>
    Private Sub SetViewData(ByVal ViewData As GuideResultData)

        If Not (ViewData.GuideView Is Nothing) Then
            m_NarrowTable = New DataView(ViewData.GuideView.Tables(0))
        End If
        If m_GuideComponent.IsNarrow And Not (ViewData.NarrowList Is Nothing) Then
            Me.cmbNarrow.DataSource = ViewData.NarrowList
            Me.cmbNarrow.ValueMember = "Narrow.NarrowName"
            Me.cmbNarrow.DescriptionMember = "Narrow.NarrowCode"
        End If

    End Sub

    ''' <summary>
    ''' Builds a one-row, four-column template in code, serialises it into a memory stream and loads
    ''' it into the grid. The two narrow columns get width 0, so they are hidden but their cell text
    ''' is still readable by GetActiveGuideData and SetGuideTable. The code and name widths come
    ''' from the component, which dgdGuide_ColumnWidthChanged keeps up to date.
    ''' </summary>
    Private Sub SetGuideTemplate()

        Dim gridTemplate As New GrapeCity.Win.ElTabelle.Template(4, 1, 1, 1)
        gridTemplate.ColumnHeaders.Merge(New GrapeCity.Win.ElTabelle.TRange(0, 0, 0, 0))
        gridTemplate.ColumnHeaders(ConstNarrowNameColumnIndex, 0).Caption = ""
        gridTemplate.ColumnHeaders(ConstNarrowCodeColumnIndex, 0).Caption = ""
        gridTemplate.ColumnHeaders(ConstCodeColumnIndex, 0).Caption = "コード"
        gridTemplate.ColumnHeaders(ConstNameColumnIndex, 0).Caption = "名称"
        gridTemplate.ColumnHeaders(ConstNarrowCodeColumnIndex, 0).Caption = ""
        gridTemplate.ColumnHeaders(ConstCodeColumnIndex, 0).Caption = "コード"
        gridTemplate.ColumnHeaders(ConstNameColumnIndex, 0).Caption = "名称"
        gridTemplate.ColumnHeaders.BackColor = Me.BackColor
        gridTemplate.RowHeaders.Visible = False

        gridTemplate.Cells.Merge(New GrapeCity.Win.ElTabelle.TRange(0, 0, 0, 0))
        gridTemplate.Cells(ConstNarrowNameColumnIndex, 0).DataField = ConstNarrowNameColumnName
        gridTemplate.Cells(ConstNarrowCodeColumnIndex, 0).DataField = ConstNarrowCodeColumnName
        gridTemplate.Cells(ConstCodeColumnIndex, 0).DataField = ConstCodeColumnName
        gridTemplate.Cells(ConstNameColumnIndex, 0).DataField = ConstNameColumnName

        gridTemplate.Cells.SetColumnWidth(ConstNarrowNameColumnIndex, 0)
        gridTemplate.Cells.SetColumnWidth(ConstNarrowCodeColumnIndex, 0)
        gridTemplate.Cells.SetColumnWidth(ConstCodeColumnIndex, m_GuideComponent.GridCodeWidth)
        gridTemplate.Cells.SetColumnWidth(ConstNameColumnIndex, m_GuideComponent.GridNameWidth)

        Dim MS As New System.IO.MemoryStream()

        Call GrapeCity.Win.ElTabelle.TemplateFileProcessor.Save(MS, gridTemplate)
        dgdGuide.LoadTemplate(MS)

    End Sub

    ''' <summary>
    ''' Applies the narrow filter, then binds the view. OK is enabled only when at least one row is
    ''' shown. When filtering is active and rows remain, the combo text is replaced with the first
    ''' visible row's narrow name. Example: typing a code prefix shows that row's name in the combo.
    ''' </summary>
    Private Sub SetGuideTable()
        If m_NarrowTable Is Nothing Then
            Exit Sub
        End If

        NarrowTable()

        dgdGuide.DataSource = m_NarrowTable
        If dgdGuide.MaxMRows > 0 Then
            Me.btnOK.Enabled = True
        Else
            Me.btnOK.Enabled = False
        End If

        If Trim$(m_NarrowText) = "" Or m_NarrowTable.Count = 0 Or dgdGuide.MaxMRows = 0 Then
            Me.cmbNarrow.Text = ""
        Else
            Me.cmbNarrow.Text = dgdGuide.GetMRow(0)( _
                     ConstNarrowNameColumnIndex, _
                     0).Text
        End If

    End Sub

    Private Sub NarrowTable()

        ' With blank narrow text the RowFilter is reset, so a filter set earlier, including
        ' the one GetNarrowCondition leaves, no longer applies.
        If m_GuideComponent.IsNarrow And Trim$(m_NarrowText) <> "" Then
            ' Code-prefix matching takes priority. The name-prefix filter is tried only when no
            ' code matches; if that also matches nothing, the view is left empty under the name
            ' filter.
            If NarrowTableByNarrowCode() = 0 Then
                NarrowTableByName()
            End If
        Else
            m_NarrowTable.RowFilter = ""
        End If

    End Sub

    ''' <summary>
    ''' Sets a prefix filter on the narrow code and returns the visible count. Single quotes are
    ''' doubled for the filter syntax, e.g. O'B becomes "NarrowCode Like 'O''B*'". It returns 0
    ''' without filtering when narrowing is off.
    ''' </summary>
    Private Function NarrowTableByNarrowCode() As Integer

        Dim filter As String

        If Not m_GuideComponent.IsNarrow Then
            NarrowTableByNarrowCode = 0
            Exit Function
        End If
        filter = ConstNarrowCodeColumnName & " Like '" & Replace(m_NarrowText, "'", "''") & "*'"
        m_NarrowTable.RowFilter = filter
        NarrowTableByNarrowCode = m_NarrowTable.Count

    End Function

    ''' <summary>
    ''' Same as NarrowTableByNarrowCode, but matches on the narrow name column.
    ''' </summary>
    Private Function NarrowTableByName() As Integer

        Dim filter As String

        If Not m_GuideComponent.IsNarrow Then
            NarrowTableByName = 0
            Exit Function
        End If
        filter = ConstNarrowNameColumnName & " Like '" & Replace(m_NarrowText, "'", "''") & "*'"
        m_NarrowTable.RowFilter = filter
        NarrowTableByName = m_NarrowTable.Count

    End Function

    ''' <summary>
    ''' Empty input activates the first row with no highlight. Otherwise a code-prefix search runs
    ''' first, then a name-prefix search. A hit is highlighted; a miss falls back to the first row
    ''' without highlight. Example: "12" matches a row whose code is "123".
    ''' </summary>
    Private Sub ChangeSelectGuide(ByVal InputText As String)

        Dim tmpPosition As GrapeCity.Win.ElTabelle.MPosition

        If dgdGuide.MaxMRows = 0 Then
            Exit Sub
        End If

        If InputText.Length = 0 Then
            dgdGuide.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(0, 0, 0)
            dgdGuide.KeepHighlighted = False

        Else
            tmpPosition = SearchRowByCode(InputText)
            If tmpPosition.IsEmpty Then
                tmpPosition = SearchRowByName(InputText)
            End If

            If tmpPosition.IsEmpty Then
                dgdGuide.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(0, 0, 0)
                dgdGuide.KeepHighlighted = False
            Else
                dgdGuide.ActivePosition = tmpPosition
                dgdGuide.KeepHighlighted = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scans grid rows in display order, so only rows passing the current filter are searched, and
    ''' the first prefix match wins. A key longer than the cell text never matches. The hit is
    ''' returned in the name column, so the cursor lands there even for a code match. An empty
    ''' MPosition means no match.
    ''' </summary>
    Public Function SearchRowByCode(ByVal KeyText As String) As GrapeCity.Win.ElTabelle.MPosition

        Dim i As Integer
        Dim ListText As String

        If dgdGuide.MaxMRows = 0 Then
            SearchRowByCode = New GrapeCity.Win.ElTabelle.MPosition
            Exit Function
        End If

        For i = 0 To dgdGuide.MaxMRows - 1
            ListText = dgdGuide.GetMRow(i)(ConstCodeColumnIndex, 0).Text
            If KeyText.Length <= ListText.Length Then
                If KeyText = Strings.Left(ListText, KeyText.Length) Then
                    SearchRowByCode = New GrapeCity.Win.ElTabelle.MPosition(i, ConstNameColumnIndex, 0)
                    Exit Function
                End If
            End If
        Next

        SearchRowByCode = New GrapeCity.Win.ElTabelle.MPosition

    End Function

    ''' <summary>
    ''' Same as SearchRowByCode, but compares against the name column.
    ''' </summary>
    Public Function SearchRowByName(ByVal KeyText As String) As GrapeCity.Win.ElTabelle.MPosition

        Dim i As Integer
        Dim ListText As String

        If dgdGuide.MaxMRows = 0 Then
            SearchRowByName = New GrapeCity.Win.ElTabelle.MPosition
            Exit Function
        End If

        For i = 0 To dgdGuide.MaxMRows - 1
            ListText = dgdGuide.GetMRow(i)(ConstNameColumnIndex, 0).Text
            If KeyText.Length <= ListText.Length Then
                If KeyText = Strings.Left(ListText, KeyText.Length) Then
                    SearchRowByName = New GrapeCity.Win.ElTabelle.MPosition(i, ConstNameColumnIndex, 0)
                    Exit Function
                End If
            End If
        Next

        SearchRowByName = New GrapeCity.Win.ElTabelle.MPosition

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If HasOnceEnteredInSheet Then
            dgdGuide.KeepHighlighted = True
        End If
        RaiseOKEvent()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent CancelClose()
    End Sub

    ''' <summary>
    ''' Takes the text to register from the first target that is set, in this order: the control,
    ''' then the worksheet cell, then the multi-row sheet cell. With none set, it shows a message
    ''' and stops. Code and Name are sent empty, and the narrow values come from the combo's current
    ''' selection.
    ''' </summary>
    Private Sub btnAddGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddGuide.Click

        Dim RegistraText As String
        Dim tmpGuide As JalnorexGuide.GuideRowData

        If Not m_GuideComponent.TargetControl Is Nothing Then
            RegistraText = m_GuideComponent.TargetControl.Text
        ElseIf Not m_GuideComponent.TargetWorkSheet Is Nothing Then
            RegistraText = m_GuideComponent.TargetWorkSheet(
                                        m_GuideComponent.TargetWorkSheetPosition.Column,
                                        m_GuideComponent.TargetWorkSheetPosition.Row).Text
        ElseIf Not m_GuideComponent.TargetMRowSheet Is Nothing Then
            RegistraText = m_GuideComponent.TargetMRowSheet( _
                                        m_GuideComponent.TargetMRowSheetPosition).Text
        Else
            MsgBox("登録するデータが入力されていません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        'ガイドテーブルに存在しない場合 Name と Value を分けて登録を行う
        'テーブルのキーがコード（Value）であることを前提としている
        tmpGuide.Name = ""

        tmpGuide.Code = ""

        If cmbNarrow.SelectedItem Is Nothing Then
            tmpGuide.NarrowName = ""
            tmpGuide.NarrowCode = ""
        Else
            tmpGuide.NarrowName = cmbNarrow.SelectedItem.Value.ToString
            tmpGuide.NarrowCode = cmbNarrow.SelectedItem.Description.ToString
        End If
        ' The form stays disabled with a wait cursor until AddGuideRow restores it, so the
        ' GuideAdd handler must call it on every path.
        Me.Enabled = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        RaiseEvent GuideAdd(RegistraText, tmpGuide)
    End Sub

    ''' <summary>
    ''' Adds a row to the underlying table rather than the view, so the current RowFilter still
    ''' decides whether the row is shown. Rows whose code and name are both blank are skipped.
    ''' Example: Code "  " with Name "" adds nothing. Either way, the form, the cursor and the OK
    ''' button state are restored.
    ''' </summary>
    Public Sub AddGuideRow(ByVal AddData As JalnorexGuide.GuideRowData)

        Dim NewRow As DataRow

        Dim NewRowItems(ConstNameColumnIndex) As String
        NewRowItems(ConstNarrowNameColumnIndex) = AddData.NarrowName
        NewRowItems(ConstNarrowCodeColumnIndex) = AddData.NarrowCode
        NewRowItems(ConstCodeColumnIndex) = AddData.Code
        NewRowItems(ConstNameColumnIndex) = AddData.Name

        'CODE,NAMEともに空の場合は、登録しない
        If Trim$(AddData.Code) <> "" Or Trim$(AddData.Name) <> "" Then
            'データのコピー
            NewRow = m_NarrowTable.Table.NewRow
            ' The item array follows the column-index order of the constants, not the column
            ' names.
            NewRow.ItemArray = NewRowItems

            m_NarrowTable.Table.Rows.Add(NewRow)
            If dgdGuide.MaxMRows > 0 Then

                ' Activates the last grid row in the name column.
                dgdGuide.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(dgdGuide.MaxMRows - 1, ConstNameColumnIndex, 0)
            End If
        End If

        dgdGuide.ScrollBars = ScrollBars.Both

        Me.Enabled = True
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If dgdGuide.MaxMRows > 0 Then
            Me.btnOK.Enabled = True
        Else
            Me.btnOK.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Entry point for the owner to re-sync the selection whenever the target's text changes.
    ''' </summary>
    Public Sub ChangeTargetText(ByVal NewText As String)
        ChangeSelectGuide(NewText)
    End Sub

    ''' <summary>
    ''' Returns every row whose code equals TargetText, or else every row whose name equals it, each
    ''' with its narrow values. The result is an empty array when nothing matches or no rows are
    ''' visible. The early check uses the count under whatever RowFilter is current. Example: A'1
    ''' becomes "Code='A''1'". The last filter tried stays on the view, so the grid shows the same
    ''' rows.
    ''' </summary>
    Public Function GetNarrowCondition(ByVal TargetText As String) As JalnorexGuide.GuideRowData()

        Dim filter As String
        Dim ConditionList() As JalnorexGuide.GuideRowData

        If m_NarrowTable Is Nothing OrElse m_NarrowTable.Count = 0 Then
            ReDim ConditionList(-1)
            Return ConditionList
        End If

        filter = ConstCodeColumnName & "='" & Replace(TargetText, "'", "''") & "'"
        m_NarrowTable.RowFilter = filter
        If m_NarrowTable.Count = 0 Then
            filter = ConstNameColumnName & "='" & Replace(TargetText, "'", "''") & "'"
            m_NarrowTable.RowFilter = filter
            If m_NarrowTable.Count = 0 Then
                ReDim ConditionList(-1)
                Return ConditionList
            End If
        End If

        ReDim ConditionList(m_NarrowTable.Count - 1)

        For i As Integer = 0 To m_NarrowTable.Count - 1
            ConditionList(i).Name = m_NarrowTable(i)(ConstNameColumnName).ToString
            ConditionList(i).Code = m_NarrowTable(i)(ConstCodeColumnName).ToString
            ConditionList(i).NarrowName = m_NarrowTable(i)(ConstNarrowNameColumnName).ToString
            ConditionList(i).NarrowCode = m_NarrowTable(i)(ConstNarrowCodeColumnName).ToString
        Next

        Return ConditionList

    End Function

    ''' <summary>
    ''' A resize starting at column 0 can expose the hidden narrow columns, so both are forced back
    ''' to width 0. The code and name widths are then stored in the component, and SetGuideTemplate
    ''' reuses them.
    ''' </summary>
    Private Sub dgdGuide_ColumnWidthChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ResizedEventArgs) Handles dgdGuide.ColumnWidthChanged
        If e.SpanSize.Start = 0 Then
            dgdGuide.SetColumnWidth(ConstNarrowNameColumnIndex, 0)
            dgdGuide.SetColumnWidth(ConstNarrowCodeColumnIndex, 0)
        End If
        m_GuideComponent.GridCodeWidth = dgdGuide.GetColumnWidth(ConstCodeColumnIndex)
        m_GuideComponent.GridNameWidth = dgdGuide.GetColumnWidth(ConstNameColumnIndex)
    End Sub

    ''' <summary>
    ''' Reads the four cells of the active row. With no rows, the structure is returned unfilled;
    ''' RaiseOKEvent handles that case itself with empty strings.
    ''' </summary>
    Public Function GetActiveGuideData() As JalnorexGuide.GuideRowData

        Dim tmpGuideRow As JalnorexGuide.GuideRowData
        If dgdGuide.MaxMRows = 0 Then
            Return tmpGuideRow
        End If

        tmpGuideRow.Name = dgdGuide.GetMRow(dgdGuide.ActivePosition.MRow)(ConstNameColumnIndex, dgdGuide.ActivePosition.Row).Text
        tmpGuideRow.Code = dgdGuide.GetMRow(dgdGuide.ActivePosition.MRow)(ConstCodeColumnIndex, dgdGuide.ActivePosition.Row).Text
        tmpGuideRow.NarrowName = dgdGuide.GetMRow(dgdGuide.ActivePosition.MRow)(ConstNarrowNameColumnIndex, dgdGuide.ActivePosition.Row).Text
        tmpGuideRow.NarrowCode = dgdGuide.GetMRow(dgdGuide.ActivePosition.MRow)(ConstNarrowCodeColumnIndex, dgdGuide.ActivePosition.Row).Text

        Return tmpGuideRow

    End Function

    Private Sub dgdGuide_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles dgdGuide.CellDoubleClick
        dgdGuide.KeepHighlighted = True
        RaiseOKEvent()
    End Sub

    ''' <summary>
    ''' Sends the active row's data, or four empty strings when the grid is empty, so handlers never
    ''' get an unfilled structure from here.
    ''' </summary>
    Private Sub RaiseOKEvent()
        Dim GuideData As JalnorexGuide.GuideRowData
        If dgdGuide.MaxMRows > 0 Then
            GuideData = GetActiveGuideData()
        Else
            GuideData.NarrowName = ""
            GuideData.NarrowCode = ""
            GuideData.Name = ""
            GuideData.Code = ""
        End If

        RaiseEvent OkClose(GuideData)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the component has no parent form; GetViewTable passes that value on to
    ''' the gateway unchanged.
    ''' </summary>
    Private Function GetUserContext() As UserContextData
        If m_GuideComponent.ParentForm Is Nothing Then
            Return Nothing
        End If
        Return m_GuideComponent.ParentForm.UserContext
    End Function

    ''' <summary>
    ''' Stores the size in the component so the next guide opens at the same size. The guard covers
    ''' size changes raised before a constructor assigns m_GuideComponent.
    ''' </summary>
    Private Sub JalnorexGuideForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        If Not m_GuideComponent Is Nothing Then
            m_GuideComponent.GuideSize = Me.Size
        End If

    End Sub

    ''' <summary>
    ''' Enter confirms the active row, the same way as OK and double-click.
    ''' </summary>
    Private Sub dgdGuide_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgdGuide.KeyDown
        If e.KeyCode = Keys.Enter Then
            dgdGuide.KeepHighlighted = True
            RaiseOKEvent()
        End If
    End Sub

    ''' <summary>
    ''' The first call after the highlight was off only turns it on, without moving. Later calls
    ''' move one row up or down, keeping the column and inner row, and stop at either end. Example:
    ''' with 5 rows and the active row at 4, Down stays at 4. Other keys leave the position
    ''' unchanged.
    ''' </summary>
    Public Sub MoveSelectRow(ByVal MoveKey As Keys)
        'SelectionBackColor を使わないので改変
        Dim tmpPosition As GrapeCity.Win.ElTabelle.MPosition

        If Not dgdGuide.KeepHighlighted Then
            dgdGuide.KeepHighlighted = True
            Exit Sub
        End If

        If dgdGuide.MaxMRows = 0 Then
            Exit Sub
        End If

        tmpPosition = dgdGuide.ActivePosition

        Select Case MoveKey
            Case Keys.Down
                If dgdGuide.ActivePosition.MRow < dgdGuide.MaxMRows - 1 Then
                    tmpPosition = New GrapeCity.Win.ElTabelle.MPosition(dgdGuide.ActivePosition.MRow + 1, dgdGuide.ActivePosition.Column, dgdGuide.ActivePosition.Row)
                End If
            Case Keys.Up
                If dgdGuide.ActivePosition.MRow > 0 Then
                    tmpPosition = New GrapeCity.Win.ElTabelle.MPosition(dgdGuide.ActivePosition.MRow - 1, dgdGuide.ActivePosition.Column, dgdGuide.ActivePosition.Row)
                End If
        End Select
        dgdGuide.ActivePosition = tmpPosition
    End Sub

    Private Sub cmbNarrow_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNarrow.SelectedIndexChanged

        ' Ignored during construction so the binding in SetViewData does not re-filter before
        ' InitGuide finishes.
        If m_Initializing Then Exit Sub

        m_NarrowText = Trim$(cmbNarrow.Text) '2008.09.16
        SetGuideTable()

    End Sub

    ''' <summary>
    ''' Scrolls by one visible page: span = last visible row minus first visible row. Forward, the
    ''' old bottom row becomes the top, clamped so the last row ends at the bottom. Example: 20 rows
    ''' with 10..17 visible gives a top of 17, clamped to 19-7=12. Backward, the top moves up by the
    ''' span, not below 0; 10..17 gives 3. Redraw is turned back on at every exit after it was
    ''' switched off.
    ''' </summary>
    Friend Sub PageScroll(ByVal IsFoward As Boolean)
        Dim StartPos, EndPos As GrapeCity.Win.ElTabelle.MPosition

        StartPos = dgdGuide.TopLeft
        EndPos = dgdGuide.BottomRight
        If StartPos.MRow = EndPos.MRow Then
            '1行の場合は何もしない
            Exit Sub
        Else
            dgdGuide.Redraw = False
        End If

        '下に移動
        If IsFoward Then

            'すでにシートの最後行まで下にスクロールされている場合は何もしない
            If EndPos.MRow = dgdGuide.MaxMRows - 1 Then
                dgdGuide.Redraw = True
                Exit Sub
            End If

            Dim StartMRow As Integer
            StartMRow = EndPos.MRow '下端行を表示開始行にする

            'EndPosがシートの最終行ではない場合
            'シート最終行 = (EndPos行 + シートの行ページ数) - 1
            '下端が最終行まで下がる前に最終行で止めるため、最終行を下端にした場合の開始行を求める
            ' -1は0オリジンを1オリジンにする
            If StartMRow + (EndPos.MRow - StartPos.MRow) > (dgdGuide.MaxMRows - 1) Then
                StartMRow = (dgdGuide.MaxMRows - 1) - (EndPos.MRow - StartPos.MRow)
            End If

            dgdGuide.TopLeft = New GrapeCity.Win.ElTabelle.MPosition(StartMRow, EndPos.Column, EndPos.Row)

            '上に移動
        Else

            'すでにシートの先頭行まで上にスクロールされている場合は何もしない
            If EndPos.MRow = 0 Then
                dgdGuide.Redraw = True
                Exit Sub
            End If


            Dim StartMRow As Integer
            ' Moves up by the same span as a forward page; the next line keeps the top from going
            ' below the first row.
            StartMRow = StartPos.MRow - (EndPos.MRow - StartPos.MRow)
            If StartMRow <= 0 Then StartMRow = 0

            dgdGuide.TopLeft = New GrapeCity.Win.ElTabelle.MPosition(StartMRow, EndPos.Column, EndPos.Row)

        End If
        dgdGuide.Redraw = True
    End Sub

    ''' <summary>
    ''' Any focus on the grid turns the highlight on and marks it as entered, which later changes
    ''' how btnOK_Click confirms.
    ''' </summary>
    Private Sub dgdGuide_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdGuide.Enter
        dgdGuide.KeepHighlighted = True
        HasOnceEnteredInSheet = True
    End Sub
End Class
