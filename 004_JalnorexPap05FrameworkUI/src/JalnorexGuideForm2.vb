' Shows a pop-up list of code/name rows beside a target control or sheet cell, and reports the
' chosen row back to its owner through events. The constructors or SetGuideData load a DataSet,
' either from the service gateway or from the caller. SetViewData wraps table 0 in m_GuideView and
' builds the narrowing combo table, then InitGuide applies the parent component's settings,
' SetGuideTable filters and binds the grid, ChangeTargetText selects the row matching the typed
' text, and SetGuidePosition places the form on screen. OK, Enter, a double-click on a cell or a
' double-click on the tip label all go through RaiseOKEvent, which raises OkClose with a one-row
' copy only while dgdBook.KeepHighlighted is True. The add button raises GuideAdd and leaves the
' form disabled until the owner calls AddGuideRow. Mouse movement over a cell whose text is cut
' off shows that full text in guideTipLabel, which is placed on the grid's top-level ancestor.
Imports System.Text

Partial Public Class JalnorexGuideForm2

#Region "Constants"
    ''' <summary>
    ''' Pixel gap between the target rectangle and the guide in GetGuideRectangle; it also sizes the
    ''' initial m_GuidePosLevel array to ten entries, the same length as each candidate list in
    ''' SetGuidePosition.
    ''' </summary>
    Private Const ConstGuideMargin As Integer = 10
    ''' <summary>
    ''' Name of the extra table that SetViewData adds to the guide DataSet to feed the narrowing
    ''' combo.
    ''' </summary>
    Private Const ConstNarrowTableName As String = "Narrow"
    ''' <summary>
    ''' Pixel slack in GetMouseOveredZone: text must be at least this much narrower than its column,
    ''' and twice this much narrower than the remaining visible width, to go without a tip.
    ''' </summary>
    Private Const SIZE_AJUSTMENT As Integer = 4
#End Region

#Region "Events"

    ''' <summary>
    ''' Carries a single-row DataSet built by GetActiveGuideData, or Nothing when the grid is empty
    ''' or no row is highlighted.
    ''' </summary>
    Friend Event OkClose(ByVal GuideData As DataSet)
    ''' <summary>
    ''' Carries the text taken from the target plus a one-row DataSet with the narrowing code and
    ''' name filled in; the form stays disabled until the owner calls AddGuideRow.
    ''' </summary>
    Friend Event GuideAdd(ByVal AddText As String, ByVal GuideData As DataSet)
    Friend Event CancelClose()
#End Region

#Region "Member Data"
    ''' <summary>
    ''' Supplies every setting and the target rectangle; it must be assigned before GetViewTable,
    ''' SetViewData and InitGuide run, because all three read it.
    ''' </summary>
    Private m_GuideComponent As JalnorexGuide2
    ''' <summary>
    ''' Table 0 holds the guide rows; when narrowing is on, SetViewData adds the "Narrow" table to
    ''' this same DataSet.
    ''' </summary>
    Private m_GuideGridData As DataSet      '入力ガイドテーブル
    ''' <summary>
    ''' The grid binds to this view; its RowFilter is overwritten by NarrowTable and
    ''' GetNarrowCondition, and its Sort by header clicks and the reset link.
    ''' </summary>
    Private m_GuideView As DataView           'ビュー
    Private m_NarrowView As DataView       '絞込みコンボ用ビュー
    Private m_CodeColName As String         'コード列名(ビューの列名)
    Private m_NameColName As String         '名前列名(ビューの列名)
    ''' <summary>
    ''' Prefix used by both LIKE filters; it is set from InitNarrowText only when narrowing is on,
    ''' and from the trimmed combo text on each combo selection change.
    ''' </summary>
    Private m_NarrowText As String          '絞込み条件文字列
    ''' <summary>
    ''' While True, cmbNarrow_SelectedIndexChanged ignores the events raised as the combo is bound
    ''' and filled; InitGuide clears it once setup is done.
    ''' </summary>
    Private m_Initializing As Boolean = False     '初期化処理中のときTrue
    ''' <summary>
    ''' Candidate positions in priority order, replaced by SetGuidePosition and walked there until
    ''' one fits on screen.
    ''' </summary>
    Private m_GuidePosLevel(ConstGuideMargin - 1) As JalnorexGuide2.GuidePos

    ''' <summary>
    ''' When False, ChangeSelectGuide returns at once, so typed text never moves the selection or
    ''' changes the highlight.
    ''' </summary>
    Private m_isChangeSelectGuide As Boolean = True
    ''' <summary>
    ''' Column and row of the cell under the mouse, set by GetMouseOveredZone; the row is counted
    ''' from the top visible row, not from row 0.
    ''' </summary>
    Private m_CurrentColumn As Integer = -1
    Private m_CurrentRow As Integer = -1
    ''' <summary>
    ''' Key of the tip shown last; putToolTipLabel skips rebuilding the label while the key stays
    ''' the same.
    ''' </summary>
    Private m_CurrentRowItem As String = String.Empty
    ''' <summary>
    ''' Top-level ancestor of the grid that hosts guideTipLabel; putToolTipLabelSub2 casts it to
    ''' Form.
    ''' </summary>
    Private m_BaseForm As Control
    Private m_CellX As Integer
    Private m_CellY As Integer
    ''' <summary>
    ''' Top visible row as last seen, so the wheel handler repositions the tip only after an actual
    ''' scroll.
    ''' </summary>
    Private m_TopLeftRow As Integer = 0
    ''' <summary>
    ''' Size taken from the component in InitGuide, which the reset link restores.
    ''' </summary>
    Private m_DefGuideSize As System.Drawing.Size

    Private m_isFocusChange As Boolean = False

    ''' <summary>
    ''' Read only in the Load handler, so InitGuide must copy it from the component before the form
    ''' is first shown; later changes do not add or remove the header-click handler.
    ''' </summary>
    Private m_isHeaderSort As Boolean = True

    ''' <summary>
    ''' Set once the grid has had focus and never cleared here; after that, OK forces the highlight
    ''' on so the active row is returned.
    ''' </summary>
    Private HasOnceEnteredInSheet As Boolean = False
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The designer needs this constructor; it assigns no component, so a form built this way needs
    ''' SetGuideData before any other member that reads m_GuideComponent is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loads the guide rows through the service gateway, using the component's GuideViewName.
    ''' </summary>
    Friend Sub New(ByVal ParentComponent As JalnorexGuide2, _
            ByVal InitText As String, _
            ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)
        Me.New()
        ' This is set before any data binding so that filling the combo in SetViewData does not
        ' run the narrowing handler; InitGuide resets it.
        m_Initializing = True
        '行ダブルクリックで行選択確定を無効にする
        dgdBook.KeepHighlighted = False
        ' This must come before GetViewTable, which reads the view name and the parent form's user
        ' context from the component.
        m_GuideComponent = ParentComponent
        GetViewTable()
        InitGuide(InitText, InitNarrowText, IsVisible)
    End Sub

    ''' <summary>
    ''' Uses a DataSet from the caller instead of the gateway; SetViewData adds the narrowing table
    ''' to that same DataSet object.
    ''' </summary>
    Friend Sub New(ByVal GuideData As DataSet, _
    ByVal ParentComponent As JalnorexGuide2, _
    ByVal InitText As String, _
    ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)
        Me.New()
        m_Initializing = True
        '行ダブルクリックで行選択確定を無効にする
        dgdBook.KeepHighlighted = False
        m_GuideGridData = GuideData
        m_GuideComponent = ParentComponent
        SetViewData(m_GuideGridData)
        InitGuide(InitText, InitNarrowText, IsVisible)
    End Sub

#End Region

#Region "Property"
    Public Property GuideView() As System.Data.DataView
        Get
            Return Me.m_GuideView
        End Get
        Set(ByVal Value As System.Data.DataView)
            ' Only the reference is replaced; the grid picks up a new view the next time
            ' SetGuideTable binds it.
            m_GuideView = Value
        End Set
    End Property

    Public Property isChangeSelectGuide() As Boolean
        Get
            Return m_isChangeSelectGuide
        End Get
        Set(ByVal value As Boolean)
            m_isChangeSelectGuide = value
        End Set
    End Property

    Public Property isHeaderSort() As Boolean
        Get
            Return m_isHeaderSort
        End Get
        Set(ByVal value As Boolean)
            m_isHeaderSort = value
        End Set
    End Property

    ''' <summary>
    ''' Showing the form does not take activation, so focus and typing stay on the target control.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The header-click sort handler is attached here once, so isHeaderSort only matters at first
    ''' load.
    ''' </summary>
    Private Sub JalnorexGuideForm2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'シートHeaderClick で行ソート
        If m_isHeaderSort Then
            AddHandler dgdGuide.ColumnHeaders.HeaderClick, AddressOf dgdGuide_HeadersClick
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing unless a row is highlighted. Otherwise it returns a new DataSet with a
    ''' schema clone of table 0 and one row made from the displayed cell texts of the grid's active
    ''' row, copied column by column in grid order.
    ''' </summary>
    Friend Function GetActiveGuideData() As DataSet
        Dim TempData As DataSet = Nothing

        If dgdBook.KeepHighlighted Then
            TempData = New DataSet
            TempData.Tables.Add(m_GuideGridData.Tables(0).Clone)
            Dim MyRow As DataRow
            ' The array has one slot per grid column and is given to ItemArray as a whole, so the
            ' grid's column order must match the table's.
            Dim TempArray(dgdGuide.Columns.Count - 1) As String
            ' With no rows or no active row, the array stays all Nothing and an empty row is still
            ' added.
            If dgdGuide.MaxRows > 0 Then
                If dgdGuide.ActivePosition.Row >= 0 Then
                    For intCount As Integer = 0 To dgdGuide.Columns.Count - 1
                        TempArray(intCount) = dgdGuide(intCount, dgdGuide.ActivePosition.Row).Text
                    Next
                End If
            End If
            MyRow = TempData.Tables(0).NewRow
            MyRow.ItemArray = TempArray
            TempData.Tables(0).Rows.Add(MyRow)
        End If

        Return TempData
    End Function

#End Region

#Region "Private Sub"
    '初期化処理
    Private Sub InitGuide(ByVal InitText As String, ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)

        ' The default size is stored before the visibility exit. When IsVisible is False the
        ' method ends here: the form stays hidden, the grid stays unbound and m_Initializing stays
        ' True.
        m_DefGuideSize = m_GuideComponent.GuideSize
        Me.Visible = False
        If Not IsVisible Then Exit Sub
        With m_GuideComponent
            ' The parent form becomes the owner, so the guide stays above it.
            Me.Owner = CType(.ParentForm, Form)
            'ガイドのタイトルを指定する
            Me.Text = .GuideTitle
            'ガイドを絞り込んで表示する場合
            If Not .IsNarrow Then
                Me.cmbNarrow.Visible = False
            Else
                Me.cmbNarrow.Visible = True
                m_NarrowText = InitNarrowText
                ' NarrowLock disables the combo, so the narrowing text passed in cannot be changed
                ' by the user.
                Me.cmbNarrow.Enabled = Not .NarrowLock
            End If
            '登録ボタン
            Me.btnAddGuide.Enabled = .IsAddGuide

            '拡大表示する場合
            If .IsBigGuide Then
                Me.cmbNarrow.Visible = False
                Me.btnAddGuide.Visible = False
                Me.dgdBook.Top -= dgdGuide.ColumnHeaders(0, 0).Size.Height * 2
                Me.dgdBook.Height += dgdGuide.ColumnHeaders(0, 0).Size.Height * 2
            End If
        End With
        'ガイドサイズ, フォントの指定
        Me.Size = m_GuideComponent.GuideSize
        Me.dgdGuide.Font = m_GuideComponent.Font
        Me.isChangeSelectGuide = m_GuideComponent.isChangeSelectGuide
        Me.isHeaderSort = m_GuideComponent.isHeaderSort

        ' The grid must be filtered and bound before ChangeTargetText, because the row search
        ' reads grid cells.
        SetGuideTable()

        ChangeTargetText(InitText)

        ' This is cleared only after the combo text and selection are set, so those steps cannot
        ' re-trigger the filter.
        m_Initializing = False
        dgdGuide.ColumnHeaders.HighLight = False

        ' Positioning comes last because it depends on the final form size.
        SetGuidePosition()
    End Sub

    ''' <summary>
    ''' Picks a ten-entry candidate order starting with the configured position, then takes the
    ''' first candidate whose rectangle lies fully on screen. If none fits, it uses the first
    ''' candidate anyway. Example: RightDown next to a target at the right screen edge fails, so
    ''' BottomRight is tried next.
    ''' </summary>
    Public Sub SetGuidePosition()

        Dim rect As Rectangle

        'ガイドを一番有効な位置に表示する場合
        Select Case m_GuideComponent.GuidePosition
            Case JalnorexGuide2.GuidePos.AutoPosition
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.TopLeft _
                , JalnorexGuide2.GuidePos.BottomMiddle _
                , JalnorexGuide2.GuidePos.TopMiddle _
                }
            Case JalnorexGuide2.GuidePos.BottomLeft
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.BottomMiddle _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.TopLeft _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                , JalnorexGuide2.GuidePos.TopRight _
                 , JalnorexGuide2.GuidePos.RightDown _
                 , JalnorexGuide2.GuidePos.RightUp _
                 , JalnorexGuide2.GuidePos.LeftDown _
                 , JalnorexGuide2.GuidePos.LeftUp _
                   }
            Case JalnorexGuide2.GuidePos.BottomMiddle
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.BottomMiddle _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.TopLeft _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                , JalnorexGuide2.GuidePos.TopRight _
                 , JalnorexGuide2.GuidePos.RightDown _
                 , JalnorexGuide2.GuidePos.RightUp _
                 , JalnorexGuide2.GuidePos.LeftDown _
                 , JalnorexGuide2.GuidePos.LeftUp _
                   }
            Case JalnorexGuide2.GuidePos.BottomRight
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.BottomMiddle _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.TopLeft _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                , JalnorexGuide2.GuidePos.TopRight _
                 , JalnorexGuide2.GuidePos.RightDown _
                 , JalnorexGuide2.GuidePos.RightUp _
                 , JalnorexGuide2.GuidePos.LeftDown _
                 , JalnorexGuide2.GuidePos.LeftUp _
                   }
            Case JalnorexGuide2.GuidePos.LeftDown
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                 , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.TopLeft _
                 , JalnorexGuide2.GuidePos.BottomMiddle _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                   }
            Case JalnorexGuide2.GuidePos.LeftUp
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                 , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.TopLeft _
                 , JalnorexGuide2.GuidePos.BottomMiddle _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                        }
            Case JalnorexGuide2.GuidePos.RightDown
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.TopLeft _
                , JalnorexGuide2.GuidePos.BottomMiddle _
                , JalnorexGuide2.GuidePos.TopMiddle _
                        }
            Case JalnorexGuide2.GuidePos.RightUp
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.TopLeft _
                , JalnorexGuide2.GuidePos.BottomMiddle _
                , JalnorexGuide2.GuidePos.TopMiddle _
                        }
            Case JalnorexGuide2.GuidePos.TopLeft
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.TopLeft _
                , JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                 , JalnorexGuide2.GuidePos.BottomMiddle _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                        }
            Case JalnorexGuide2.GuidePos.TopMiddle
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.TopMiddle _
                , JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.TopLeft _
                , JalnorexGuide2.GuidePos.BottomMiddle _
                        }
            Case JalnorexGuide2.GuidePos.TopRight
                m_GuidePosLevel = New JalnorexGuide2.GuidePos() _
                 {JalnorexGuide2.GuidePos.TopRight _
                , JalnorexGuide2.GuidePos.RightDown _
                , JalnorexGuide2.GuidePos.BottomRight _
                 , JalnorexGuide2.GuidePos.RightUp _
                , JalnorexGuide2.GuidePos.LeftDown _
                , JalnorexGuide2.GuidePos.BottomLeft _
                , JalnorexGuide2.GuidePos.LeftUp _
                , JalnorexGuide2.GuidePos.TopLeft _
                 , JalnorexGuide2.GuidePos.BottomMiddle _
                 , JalnorexGuide2.GuidePos.TopMiddle _
                        }
        End Select
        ' The last-index check makes the loop fall back to entry 0 rather than the last candidate
        ' it tested.
        For intCount As Integer = 0 To UBound(m_GuidePosLevel)
            rect = GetGuideRectangle(m_GuidePosLevel(intCount))
            If CheckRectInScreen(rect) Then
                Exit For
            End If
            If intCount = UBound(m_GuidePosLevel) Then
                rect = GetGuideRectangle(m_GuidePosLevel(0))
                Exit For
            End If
        Next
        Me.Location = rect.Location
    End Sub

    ''' <summary>
    ''' Works out X and Y separately from the target rectangle. Example with target Left 100, Top
    ''' 200, Width 80, Height 20 and a 300x150 guide: RightDown gives (190, 200); RightUp gives Y =
    ''' 200 - (150 - 20) = 70, so the bottom edges line up; BottomMiddle gives X = 100 + (80 - 300)
    ''' \ 2 = -10 and Y = 230; TopLeft gives (100, 40).
    ''' </summary>
    Private Function GetGuideRectangle(ByVal Position As JalnorexGuide2.GuidePos) As Rectangle
        Dim TempPoint As Point
        Dim refRect As Rectangle
        refRect = m_GuideComponent.TargetRect       '呼び出し元コントロールの座標、大きさを指定
        Select Case Position
            Case JalnorexGuide2.GuidePos.RightDown, _
                 JalnorexGuide2.GuidePos.RightUp
                TempPoint.X = refRect.Right + ConstGuideMargin
            Case JalnorexGuide2.GuidePos.LeftDown, _
                 JalnorexGuide2.GuidePos.LeftUp
                TempPoint.X = refRect.Left - (Me.Width + ConstGuideMargin)
            Case JalnorexGuide2.GuidePos.TopRight, _
                JalnorexGuide2.GuidePos.BottomRight
                TempPoint.X = refRect.Right - Me.Width
            Case JalnorexGuide2.GuidePos.TopLeft, _
                JalnorexGuide2.GuidePos.BottomLeft
                TempPoint.X = refRect.Left
            Case JalnorexGuide2.GuidePos.TopMiddle, _
                JalnorexGuide2.GuidePos.BottomMiddle
                TempPoint.X = refRect.Left + (refRect.Width - Me.Width) \ 2
        End Select
        Select Case Position
            Case JalnorexGuide2.GuidePos.RightDown, _
                 JalnorexGuide2.GuidePos.LeftDown
                TempPoint.Y = refRect.Top
            Case JalnorexGuide2.GuidePos.RightUp, _
                JalnorexGuide2.GuidePos.LeftUp
                TempPoint.Y = refRect.Top - (Me.Height - refRect.Height)
            Case JalnorexGuide2.GuidePos.BottomLeft, _
                JalnorexGuide2.GuidePos.BottomMiddle, _
                JalnorexGuide2.GuidePos.BottomRight
                TempPoint.Y = refRect.Bottom + ConstGuideMargin
            Case JalnorexGuide2.GuidePos.TopLeft, _
                JalnorexGuide2.GuidePos.TopMiddle, _
                JalnorexGuide2.GuidePos.TopRight
                TempPoint.Y = refRect.Top - (Me.Height + ConstGuideMargin)
        End Select
        ' The width and height come from the form's current Size, so the candidate has the same
        ' dimensions as the form.
        Dim MyRect As Rectangle = New Rectangle(TempPoint, Size)

        Return MyRect

    End Function

    ''' <summary>
    ''' True only when all four edges lie inside the bounds of the monitor that MonitorController
    ''' picks for this form; that choice depends on where the form is now, not on the candidate
    ''' rectangle.
    ''' </summary>
    Private Function CheckRectInScreen(ByVal GuideRect As Rectangle) As Boolean

        Dim ScreenRect As Rectangle = MonitorController.GetNearestMonitor(Me).Bounds

        '入力ガイドがスクリーンに入るかを確認
        If (GuideRect.Top >= ScreenRect.Top) And (GuideRect.Bottom <= ScreenRect.Bottom) And _
            (GuideRect.Left >= ScreenRect.Left) And (GuideRect.Right <= ScreenRect.Right) Then

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' The user context is Nothing when the component has no parent form; the gateway call receives
    ''' it as is.
    ''' </summary>
    Private Sub GetViewTable()
        Dim userctx As Data.UserContextData = GetUserContext()
        Dim GuideLogic As New ServiceGateway.FwkGuideLogicGW
        m_GuideGridData = GuideLogic.GetGuideDataSet(userctx, m_GuideComponent.GuideViewName)

        SetViewData(m_GuideGridData)
    End Sub

    ''' <summary>
    ''' Wraps table 0 in a new view. When narrowing is on, it checks that both narrowing column
    ''' indexes are set and named, then builds the "Narrow" table: a blank first row followed by one
    ''' row per code.
    ''' </summary>
    Private Sub SetViewData(ByVal GuideData As DataSet)
        m_GuideView = New DataView(GuideData.Tables(0))

        If GuideData Is Nothing = False And m_GuideComponent.IsNarrow Then
            '名称絞込み用コラムテーブル作成
            If m_GuideComponent.DataIndexNarrowName < 0 Or m_GuideComponent.DataIndexNarrowCode < 0 Then
                Throw New Framework.Library.Pap05ArgumentException("入力ガイド表示データセットの絞込条件列が指定されていません。")
            End If
            m_NameColName = GuideData.Tables(0).Columns(m_GuideComponent.DataIndexNarrowName).ColumnName
            m_CodeColName = GuideData.Tables(0).Columns(m_GuideComponent.DataIndexNarrowCode).ColumnName
            If m_CodeColName = "" Or m_NameColName = "" Then
                Throw New Framework.Library.Pap05InvalidOperationException("入力ガイド情報にカラム名が設定されていません。")
            End If

            '絞込みコンボ用のテーブル作成
            Dim TempTable As DataTable
            Dim TempText As String
            Dim NewRow As DataRow
            Dim ComboName As String

            ' The new table is added to the DataSet that was passed in, so that DataSet ends up
            ' with a second table.
            GuideData.Tables.Add(ConstNarrowTableName)
            With GuideData.Tables(ConstNarrowTableName)
                .Columns.Add(m_CodeColName)
                .Columns.Add(m_NameColName)
            End With
            TempTable = GuideData.Tables(0).Copy
            TempTable.Select("", m_CodeColName)
            TempText = ""
            ' The blank first entry lets the user clear narrowing: empty text gives the filter
            ' "Like '*'", which matches every non-null code.
            NewRow = GuideData.Tables(ConstNarrowTableName).NewRow
            NewRow(m_CodeColName) = ""
            NewRow(m_NameColName) = ""
            GuideData.Tables(ConstNarrowTableName).Rows.Add(NewRow)
            ' Rows are taken in code order and consecutive equal codes are merged, so each code
            ' appears once. Example: codes A, A, B, A give combo entries A, B. Rows with an
            ' empty code are left out, and a DBNull in that column makes CStr throw.
            For Each MyRow As DataRow In TempTable.Select("", m_CodeColName)
                ComboName = CStr(MyRow(m_GuideComponent.DataIndexNarrowCode))
                If Not (ComboName = "") Then
                    If Not TempText = ComboName Then
                        NewRow = GuideData.Tables(ConstNarrowTableName).NewRow
                        NewRow(m_CodeColName) = MyRow(m_CodeColName)
                        NewRow(m_NameColName) = MyRow(m_NameColName)
                        GuideData.Tables(ConstNarrowTableName).Rows.Add(NewRow)
                        TempText = CStr(MyRow(m_GuideComponent.DataIndexNarrowCode))
                    End If
                End If
            Next
            m_NarrowView = New DataView(GuideData.Tables(ConstNarrowTableName))
            ' The combo shows the name column as Value and the code column as Description;
            ' btnAddGuide_Click reads them back in that pairing.
            cmbNarrow.DataSource = m_NarrowView
            cmbNarrow.ValueMember = m_NameColName
            cmbNarrow.DescriptionMember = m_CodeColName
        End If
    End Sub

    ''' <summary>
    ''' Applies ColumnFormats entry by entry to grid columns with the same index, setting caption,
    ''' visibility and width. ColumnFormats needs at least MaxColumns entries, and the method throws
    ''' when every column is hidden.
    ''' </summary>
    Private Sub SetGuideFormat()
        Dim index As Integer
        Dim firstColumnIndex As Integer = -1
        For index = 0 To dgdGuide.MaxColumns - 1
            With m_GuideComponent.ColumnFormats(index)
                dgdGuide.ColumnHeaders(index).Caption = .Name

                dgdGuide.Columns(index).Hidden = Not .Visible

                If .Visible And firstColumnIndex = -1 Then
                    firstColumnIndex = index
                End If

                dgdGuide.Columns(index).Width = .ColumnWidth
            End With
        Next
        If firstColumnIndex = -1 Then
            '表示する列が設定されていない場合
            Throw New Framework.Library.Pap05ArgumentException("入力ガイドに表示する列がありません。")
        End If
    End Sub

    Private Sub SetGuideTable()
        If m_GuideView Is Nothing Then Exit Sub
        ' Redraw stays off while the filter and binding change, so the grid repaints once at the
        ' end.
        dgdGuide.Redraw = False
        NarrowTable()
        dgdGuide.DataSource = m_GuideView

        ' OK is enabled only when the filtered view leaves at least one row.
        If dgdGuide.MaxRows > 0 Then
            Me.btnOK.Enabled = True
        Else
            Me.btnOK.Enabled = False
        End If

        '文字列が入っていればその行を選択状態にする
        If Trim(m_NarrowText) = "" Or m_GuideView.Count = 0 Or dgdGuide.MaxRows = 0 Then
            cmbNarrow.Text = ""
        Else
            cmbNarrow.Text = dgdGuide(m_GuideComponent.DataIndexNarrowName, 0).Text
        End If
        ' Formats are applied again after each rebind, so column captions, widths and visibility
        ' survive the data source change.
        SetGuideFormat()
        dgdGuide.Redraw = True
    End Sub

    Private Sub NarrowTable()
        'コンポーネントの絞込み条件がTrueの場合
        If m_GuideComponent.IsNarrow Then
            If NarrowTableByNarrowCode() = 0 Then
                Call NarrowTableByName()
            End If
        End If
        Exit Sub
    End Sub

    '戻り値はRowの行数
    Private Function NarrowTableByNarrowCode() As Integer
        If Not m_GuideComponent.IsNarrow Then
            Return 0
        End If
        Dim strFilter As String

        ' Single quotes are doubled so they are literal inside the filter string, and the trailing
        ' * makes a prefix match: O'Neil becomes 'O''Neil*'.
        strFilter = m_CodeColName & " Like " & "'" & Replace(m_NarrowText, "'", "''") & "*" & "'"

        ' An exception from setting this filter returns 0, so the name filter decides. The name
        ' filter below has no such guard.
        Try
            m_GuideView.RowFilter = strFilter
        Catch ex As Exception
            Return 0
        End Try
        Return m_GuideView.Count
    End Function

    Private Function NarrowTableByName() As Integer
        If Not m_GuideComponent.IsNarrow Then
            Return 0
        End If
        Dim strFilter As String

        strFilter = m_NameColName & " Like " & "'" & Replace(m_NarrowText, "'", "''") & "*" & "'"

        m_GuideView.RowFilter = strFilter
        Return m_GuideView.Count
    End Function

    ''' <summary>
    ''' With empty text, or when neither code nor name matches, the method selects cell (0,0) and
    ''' clears the highlight, so OK then returns Nothing. On a match it selects that cell, sets the
    ''' highlight and scrolls the match to the top.
    ''' </summary>
    Private Sub ChangeSelectGuide(ByVal InputText As String)
        If Not m_isChangeSelectGuide Then Exit Sub

        If dgdGuide.MaxRows = 0 Then Exit Sub

        If InputText.Length = 0 Then
            dgdGuide.ActivePosition = New Grapecity.Win.ElTabelle.Position(0, 0)
            dgdBook.KeepHighlighted = False
        Else
            Dim TempPosition As Grapecity.Win.ElTabelle.Position = SearchRowByCode(InputText)
            If TempPosition.IsEmpty Then
                TempPosition = SearchRowByName(InputText)
            End If
            If TempPosition.IsEmpty Then
                dgdGuide.ActivePosition = New Grapecity.Win.ElTabelle.Position(0, 0)
                dgdBook.KeepHighlighted = False
            Else
                dgdGuide.ActivePosition = TempPosition
                dgdBook.KeepHighlighted = True
            End If
            dgdGuide.TopLeft = dgdGuide.ActivePosition
        End If
    End Sub

    ''' <summary>
    ''' Walks the grid rows in display order and returns the code-column position of the first
    ''' match, or Nothing, which the caller tests with IsEmpty. In prefix mode, key "12" matches
    ''' "1203"; otherwise only an equal string matches.
    ''' </summary>
    Friend Function SearchRowByCode(ByVal KeyText As String) As Grapecity.Win.ElTabelle.Position
        Dim TempText As String
        Dim RowIndex As Integer

        If dgdGuide.MaxRows = 0 Then Return Nothing

        If m_GuideComponent.isPrefixSearch Then
            For RowIndex = 0 To dgdGuide.MaxRows - 1
                TempText = dgdGuide(m_GuideComponent.DataIndexTargetCode, RowIndex).Text
                If KeyText.Length <= TempText.Length Then
                    If KeyText = Strings.Left(TempText, KeyText.Length) Then
                        Return New Grapecity.Win.ElTabelle.Position(m_GuideComponent.DataIndexTargetCode, RowIndex)
                    End If
                End If
            Next
        Else
            For RowIndex = 0 To dgdGuide.MaxRows - 1
                TempText = dgdGuide(m_GuideComponent.DataIndexTargetCode, RowIndex).Text
                If KeyText = TempText Then
                    Return New Grapecity.Win.ElTabelle.Position(m_GuideComponent.DataIndexTargetCode, RowIndex)
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same search as SearchRowByCode, but on the name column, and it returns positions in that
    ''' column.
    ''' </summary>
    Friend Function SearchRowByName(ByVal KeyText As String) As Grapecity.Win.ElTabelle.Position
        Dim RowIndex As Integer
        Dim TempText As String

        If dgdGuide.MaxRows = 0 Then Return Nothing


        If m_GuideComponent.isPrefixSearch Then
            For RowIndex = 0 To dgdGuide.MaxRows - 1
                TempText = dgdGuide(m_GuideComponent.DataIndexTargetName, RowIndex).Text
                If KeyText.Length <= TempText.Length Then
                    If KeyText = Strings.Left(TempText, KeyText.Length) Then
                        Return New Grapecity.Win.ElTabelle.Position(m_GuideComponent.DataIndexTargetName, RowIndex)
                    End If
                End If
            Next
        Else
            For RowIndex = 0 To dgdGuide.MaxRows - 1
                TempText = dgdGuide(m_GuideComponent.DataIndexTargetName, RowIndex).Text
                If KeyText = TempText Then
                    Return New Grapecity.Win.ElTabelle.Position(m_GuideComponent.DataIndexTargetName, RowIndex)
                End If
            Next
        End If


        Return Nothing
    End Function
#End Region

#Region "Event Processing"
    '「OK」ボタンクリックイベント
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        '確定によるガイド閉じる時にキーハイライト行を維持する
        If HasOnceEnteredInSheet Then
            ' Once the grid has had focus, OK returns the active row even if typed text earlier
            ' cleared the highlight.
            dgdBook.KeepHighlighted = True
        End If
        RaiseOKEvent()
    End Sub
    'Cancel click event
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent CancelClose()
    End Sub
    '入力行追加ボタンクリックイベント
    Private Sub btnAddGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddGuide.Click
        Dim AddText As String
        Dim AddData As DataSet
        Dim AddRow As DataRow
        ' The text to register is taken from TargetControl first, then the worksheet cell, then
        ' the multi-row sheet cell; if none is set, a message is shown and the method exits before
        ' the form is disabled.
        Try
            AddData = New DataSet

            If m_GuideComponent.TargetControl IsNot Nothing Then
                'Textboxの場合
                AddText = m_GuideComponent.TargetControl.Text
            ElseIf m_GuideComponent.TargetWorkSheet IsNot Nothing Then
                'WorkSheetの場合
                With m_GuideComponent
                    AddText = .TargetWorkSheet(.TargetWorkSheetPosition.Column, .TargetWorkSheetPosition.Row).Text
                End With
            ElseIf m_GuideComponent.TargetMRowSheet IsNot Nothing Then
                'マルチロウのシートの場合
                AddText = m_GuideComponent.TargetMRowSheet(m_GuideComponent.TargetMRowSheetPosition).Text
            Else
                MsgBox("登録するデータが入力されていません。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The row uses table 0's schema. Code and name are filled only when the selected combo
            ' item has a non-blank name, so the blank combo entry produces an empty row.
            AddData.Tables.Add(m_GuideGridData.Tables(0).Clone)

            With AddData.Tables(0)
                AddRow = .NewRow
                If Not cmbNarrow.SelectedItem Is Nothing Then
                    If Not Trim(CStr(cmbNarrow.SelectedItem.Value)) = "" Then
                        AddRow(m_CodeColName) = (CType(cmbNarrow.SelectedItem.Description, System.Object)).ToString
                        AddRow(m_NameColName) = (CType(cmbNarrow.SelectedItem.Value, System.Object)).ToString
                    End If
                End If
                .Rows.Add(AddRow)
            End With
            ' The form stays disabled with a wait cursor until AddGuideRow runs; the catch block
            ' below restores both if building the data or a GuideAdd handler throws.
            Me.Enabled = False
            Cursor.Current = Cursors.WaitCursor

            RaiseEvent GuideAdd(AddText, AddData)
        Catch ex As Exception
            Me.Enabled = True
            Cursor.Current = Cursors.Default
            UIUtil.ShowErrorMessage("ガイド登録処理でエラーが発生しました。" + ControlChars.CrLf + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the first row of AddData into the view's table by column position; the new row shows
    ''' only if it passes the current RowFilter. Whatever AddData holds, it always re-enables the
    ''' form, restores the cursor and resets the OK button, so the owner must call it to end the
    ''' wait state.
    ''' </summary>
    Friend Sub AddGuideRow(ByVal AddData As DataSet)
        If Not AddData Is Nothing AndAlso AddData.Tables(0).Rows.Count > 0 Then
            Dim MyRow As DataRow = m_GuideView.Table.NewRow
            For Count As Integer = 0 To m_GuideView.Table.Columns.Count - 1
                MyRow(Count) = AddData.Tables(0).Rows(0)(Count)
            Next
            m_GuideView.Table.Rows.Add(MyRow)
            If dgdGuide.MaxRows > 0 Then
                ' This activates the last displayed row, which under a sort or filter need not be
                ' the row just added.
                dgdGuide.ActivePosition = New Grapecity.Win.ElTabelle.Position(0, dgdGuide.MaxRows - 1)
            End If
        End If
        Me.Enabled = True
        dgdBook.ScrollBars = Windows.Forms.ScrollBars.Both
        Cursor.Current = Cursors.Default
        If dgdGuide.MaxRows > 0 Then
            Me.btnOK.Enabled = True
        Else
            Me.btnOK.Enabled = False
        End If
    End Sub
    '外部開示関数
    Friend Sub ChangeTargetText(ByVal NewText As String)
        ' Entry point for the owner as the target text changes; nothing happens when
        ' isChangeSelectGuide is False.
        ChangeSelectGuide(NewText)
    End Sub

    ''' <summary>
    ''' Finds rows whose code, or failing that whose name, equals TargetText exactly, and returns
    ''' copies of them. Returns Nothing when the view is empty or nothing matches. The exact-match
    ''' filter stays on m_GuideView afterwards, so the grid shows only those rows until
    ''' SetGuideTable runs again.
    ''' </summary>
    Friend Function GetNarrowCondition(ByVal TargetText As String) As DataSet
        Dim strFilter As String
        Dim rowCou As Integer
        Dim FilterResult As New DataSet
        Dim ColCou As Integer
        Dim resultRow As DataRow

        FilterResult.Tables.Add(m_GuideView.Table.Clone)

        If m_GuideView Is Nothing Then Return Nothing
        If m_GuideView.Count = 0 Then Return Nothing
        strFilter = m_CodeColName & "='" & Replace(TargetText, "'", "''") & "'"
        m_GuideView.RowFilter = strFilter

        If m_GuideView.Count = 0 Then
            strFilter = m_NameColName & "='" & Replace(TargetText, "'", "''") & "'"
            m_GuideView.RowFilter = strFilter

            If m_GuideView.Count = 0 Then Return Nothing
        End If

        For rowCou = 0 To m_GuideView.Count - 1
            resultRow = FilterResult.Tables(0).NewRow
            For ColCou = 0 To resultRow.ItemArray.Length - 1
                ' Each value is copied through ToString, so DBNull becomes an empty string and
                ' every column holds text.
                resultRow(ColCou) = m_GuideView(rowCou)(ColCou).ToString
            Next
            FilterResult.Tables(0).Rows.Add(resultRow)
        Next

        Return FilterResult
    End Function

    '行選択(OnClick)イベント
    Private Sub dgdGuide_CellDoubleClick1(ByVal sender As Object, ByVal e As Grapecity.Win.ElTabelle.ClickEventArgs) Handles dgdGuide.CellDoubleClick
        ' The highlight is forced on, so the double-clicked row is returned even if no typed text
        ' had matched it.
        dgdBook.KeepHighlighted = True
        RaiseOKEvent()
    End Sub
    'OKイベント用内部関数
    Private Sub RaiseOKEvent()
        ' With no rows, OkClose is still raised, with Nothing, so the owner can close the guide
        ' either way.
        Dim SelectedRows As DataSet = Nothing

        If dgdGuide.MaxRows > 0 Then
            SelectedRows = Me.GetActiveGuideData
        End If

        RaiseEvent OkClose(SelectedRows)
    End Sub
    'シート行選択なし状態のときのクリック処理
    Friend Sub SenderCellClick()
        ' Lets the owner confirm the current active row even when no row had been matched by typed
        ' text.
        dgdBook.KeepHighlighted = True
        RaiseOKEvent()
    End Sub

    'フォームのUserContextデータ取得
    Private Function GetUserContext() As Data.UserContextData
        ' Nothing here makes GetViewTable pass a Nothing user context to the gateway.
        If m_GuideComponent.ParentForm Is Nothing Then
            Return Nothing
        Else
            Return m_GuideComponent.ParentForm.UserContext
        End If

    End Function

    Private Sub dgdGuide_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgdGuide.KeyDown
        ' Enter confirms like OK, but it always forces the highlight on, whether or not the grid
        ' has been entered before.
        If e.KeyCode = Keys.Enter Then
            '確定によるガイド閉時にキーハイライト行を維持する
            dgdBook.KeepHighlighted = True
            RaiseOKEvent()
        End If
    End Sub

    ''' <summary>
    ''' When the highlight is off, the first arrow press only turns it on, so the row already active
    ''' becomes the selection without moving. Later presses move one row, keep the column, and stop
    ''' at the first and last rows.
    ''' </summary>
    Friend Sub MoveSelectRow(ByVal MoveKey As System.Windows.Forms.Keys)
        If Not dgdBook.KeepHighlighted Then
            dgdBook.KeepHighlighted = True
            Exit Sub
        End If
        If dgdGuide.MaxRows = 0 Then Exit Sub
        Dim MovePosition As Grapecity.Win.ElTabelle.Position = dgdGuide.ActivePosition
        Select Case MoveKey
            Case Keys.Down
                If dgdGuide.ActivePosition.Row < dgdGuide.MaxRows - 1 Then
                    MovePosition = New Grapecity.Win.ElTabelle.Position(dgdGuide.ActivePosition.Column, dgdGuide.ActivePosition.Row + 1)
                End If
            Case Keys.Up
                If dgdGuide.ActivePosition.Row > 0 Then
                    MovePosition = New Grapecity.Win.ElTabelle.Position(dgdGuide.ActivePosition.Column, dgdGuide.ActivePosition.Row - 1)
                End If
        End Select
        dgdGuide.ActivePosition = MovePosition
    End Sub

    Private Sub cmbNarrow_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbNarrow.SelectedIndexChanged
        If m_Initializing Then Exit Sub
        ' The trimmed combo text becomes the new prefix, and SetGuideTable then refilters and
        ' rebinds the grid.
        m_NarrowText = Trim(cmbNarrow.Text)
        SetGuideTable()

        'ツールチップの表示を行う
        Dim mePos As Point
        ' The rows under the mouse have changed, so the tip is refreshed at the current cursor
        ' position and the top row is recorded.
        mePos = dgdGuide.PointToClient(Control.MousePosition)
        putToolTipLabel(mePos.X, mePos.Y)

        m_TopLeftRow = dgdGuide.TopLeft.Row
    End Sub
#End Region

#Region "guideTipLabel表示関連"

    'シートでのマウスホイール入力イベント
    Friend Sub PageScroll(ByVal IsFoward As Boolean)
        ' Moves the top visible row by PageSize = (grid height - 18) \ 18; a 198-pixel grid gives
        ' 10, so forward scrolling from top row 5 goes to 15. Redraw is turned back on at each
        ' early exit.
        Dim TopPos As Grapecity.Win.ElTabelle.Position = dgdGuide.TopLeft
        Dim ButtomPos As Grapecity.Win.ElTabelle.Position = dgdGuide.BottomRight

        dgdGuide.Redraw = False
        Dim PageSize As Integer = (dgdGuide.Height - 18) \ 18
        If IsFoward Then
            If ButtomPos.Row = dgdGuide.MaxRows - 1 Then
                dgdGuide.Redraw = True
                Exit Sub
            End If
            ' A top row past the last row is replaced with MaxRows - 1 - PageSize.
            Dim NewRow As Integer = TopPos.Row + PageSize
            If NewRow > dgdGuide.MaxRows - 1 Then
                NewRow = dgdGuide.MaxRows - 1 - PageSize
            End If
            dgdGuide.TopLeft = New Grapecity.Win.ElTabelle.Position(0, NewRow)
        Else
            If ButtomPos.Row <= 0 Then
                dgdGuide.Redraw = True
                Exit Sub
            End If
            Dim NewRow As Integer = TopPos.Row - PageSize
            ' Backward scrolling stops at row 0.
            If NewRow <= 0 Then NewRow = 0
            dgdGuide.TopLeft = New Grapecity.Win.ElTabelle.Position(0, NewRow)
        End If
        dgdGuide.Redraw = True
    End Sub

    'シートにフォーカスがあたったときのイベント
    Private Sub dgdGuide_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgdGuide.Enter
        ' Entering the grid turns the highlight on and sets the flag that OK checks.
        dgdBook.KeepHighlighted = True
        HasOnceEnteredInSheet = True
    End Sub

    'シートでのマウスの移動イベント
    Private Sub dgdGuide_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgdGuide.MouseMove

        ' With no rows there is nothing to hit-test, so no tip is shown.
        If dgdGuide.MaxRows <= 0 Then Exit Sub

        putToolTipLabel(e.X, e.Y)

        m_TopLeftRow = dgdGuide.TopLeft.Row
    End Sub

    ''' <summary>
    ''' Hit-tests the mouse against the grid. Returns "" when there is no cell under it or the
    ''' cell's text fits. Otherwise it returns the column and row index digits followed by the text
    ''' wrapped in commas, or in pipes when the text or the first column's text contains a comma.
    ''' Example: column 2, row 15 with text "Long name" gives "215,Long name,". putToolTipLabelSub2
    ''' splits on the last character and takes the second part.
    ''' </summary>
    Private Function GetMouseOveredZone(ByVal mx As Integer, ByVal my As Integer) As String
        Dim Result As String = String.Empty

        If dgdGuide.Rows.Count = 0 Then Return Result
        Dim CellHeight As Integer = dgdGuide.Rows(0).Height
        '列ヘッダー
        Dim HeightCount As Integer = 0
        If dgdGuide.ColumnHeaders.Visible Then
            HeightCount = dgdGuide.ColumnHeaders.GetRow(0).Height
        End If
        ' The vertical test skips the header and allows one row beyond the visible range.
        If HeightCount < my And my <= HeightCount + CellHeight * (dgdGuide.BottomRight.Row - dgdGuide.TopLeft.Row + 1) + CellHeight Then
            '列
            Dim WidthCount As Integer = 0
            Dim ColumnIndex As Integer
            ' Visible column widths are added from the left visible column until the total passes
            ' mx. If it never does, the loop ends one past the last column, and the clamp below
            ' brings it back.
            For ColumnIndex = dgdGuide.TopLeft.Column To dgdGuide.MaxColumns - 1
                If Not dgdGuide.Columns(ColumnIndex).Hidden Then
                    WidthCount += dgdGuide.Columns(ColumnIndex).Width
                End If
                If 0 < WidthCount And mx < WidthCount Then
                    Exit For
                End If
            Next
            '行
            Dim RowIndex As Integer = dgdGuide.TopLeft.Row + (my - HeightCount) \ CellHeight
            If dgdGuide.MaxColumns - 1 < ColumnIndex Then
                ColumnIndex = dgdGuide.MaxColumns - 1
            End If
            If dgdGuide.MaxRows - 1 < RowIndex Then
                RowIndex = dgdGuide.MaxRows - 1
            End If
            Dim TargetCellRange As Grapecity.Win.ElTabelle.Range = New Grapecity.Win.ElTabelle.Range(ColumnIndex, RowIndex, ColumnIndex, RowIndex)
            m_CellX = ColumnIndex
            m_CellY = RowIndex
            If Not TargetCellRange.TopRow = -1 Or Not TargetCellRange.BottomRow = -1 Then
                ' The computed cell rectangle is checked against the mouse point, so points in the
                ' extra row or past the last column return nothing.
                If dgdGuide.RangeToRectangle(TargetCellRange).Contains(mx, my) Then
                    m_CurrentColumn = ColumnIndex
                    m_CurrentRow = RowIndex - dgdGuide.TopLeft.Row
                    Result = dgdGuide(ColumnIndex, TargetCellRange.BottomRow).Text

                    '現在の列の手前の長さをカウント
                    Dim BeforeFieldsWidth As Integer
                    For BeforeFieldsIndex As Integer = dgdGuide.TopLeft.Column To m_CurrentColumn - 1
                        If Not dgdGuide.Columns(BeforeFieldsIndex).Hidden Then
                            BeforeFieldsWidth += dgdGuide.Columns(BeforeFieldsIndex).Width
                        End If
                    Next
                    Dim CurrentGraphics As Graphics = Graphics.FromHwnd(dgdGuide.Handle)
                    Dim CurrentStringFormat As New System.Drawing.StringFormat
                    Dim MeasureResultSize As SizeF = CurrentGraphics.MeasureString(Result, dgdGuide(ColumnIndex, TargetCellRange.BottomRow).Font, dgdGuide.Width, CurrentStringFormat)
                    ' No tip is shown when the text fits both inside its column and inside the
                    ' visible space right of the earlier columns. Example with a 100-pixel column:
                    ' text measured at 90 gets no tip, text at 97 does.
                    If MeasureResultSize.Width < dgdGuide.Columns(ColumnIndex).Width - SIZE_AJUSTMENT And
                        MeasureResultSize.Width < dgdGuide.ClientSize.Width - (BeforeFieldsWidth - 1) - SIZE_AJUSTMENT * 2 Then

                        Result = String.Empty
                    Else
                        Dim CodeString As StringBuilder = New StringBuilder()
                        CodeString.Append(ColumnIndex)
                        CodeString.Append(RowIndex)
                        ' The wrapper character must not appear in the text, because
                        ' putToolTipLabelSub2 splits on it.
                        If Result.LastIndexOf(",") = -1 And dgdGuide(0, TargetCellRange.BottomRow).Text.LastIndexOf(",") = -1 Then
                            CodeString.Append(",")
                            CodeString.Append(Result)
                            CodeString.Append(",")
                        Else
                            CodeString.Append("|")
                            CodeString.Append(Result)
                            CodeString.Append("|")
                        End If
                        Result = CodeString.ToString()
                        'ガイドテキストラベルのフォントにシートのフォントを設定
                        guideTipLabel.Font = dgdGuide(ColumnIndex, TargetCellRange.BottomRow).Font
                    End If
                    CurrentGraphics.Dispose()
                    Return Result
                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' 入力ガイドの要素にマウスカーソルがあたったときに文字列全体を表示するための
    ''' ツールチップラベルを配置する
    ''' </summary>
    ''' <param name="mx">マウス位置x座標</param>
    ''' <param name="my">マウス位置y座標</param>
    Public Sub putToolTipLabel(ByVal mx As Integer, ByVal my As Integer)

        ' A key equal to the previous one returns early, so the label is not rebuilt while the
        ' mouse stays over the same cell.
        Dim localMousedOverZone As String = GetMouseOveredZone(mx, my)

        If 0 < localMousedOverZone.Length Then

            If m_CurrentRowItem.Equals(localMousedOverZone) Then
                Exit Sub
            End If

            ' The label is placed on the outermost ancestor so it can extend past the grid's
            ' edges.
            m_BaseForm = dgdGuide
            While Not m_BaseForm.Parent Is Nothing
                m_BaseForm = m_BaseForm.Parent
            End While
            m_BaseForm.Controls.Add(guideTipLabel)

            Dim guideViewLeft As Integer
            Dim guideViewTop As Integer
            Dim sizeFromClient As Drawing.Size = putToolTipLabelSub1()
            guideViewLeft = sizeFromClient.Width
            guideViewTop = sizeFromClient.Height
            '現在の列の手前の長さをカウント
            Dim BeforeFieldsWidth As Integer
            For BeforeFieldsIndex As Integer = dgdGuide.TopLeft.Column To m_CurrentColumn - 1
                If Not dgdGuide.Columns(BeforeFieldsIndex).Hidden Then
                    BeforeFieldsWidth += dgdGuide.Columns(BeforeFieldsIndex).Width
                End If
            Next

            '列ヘッダーの高さ
            Dim SheetHeadersArea = 0

            If dgdGuide.ColumnHeaders.Visible Then
                SheetHeadersArea = dgdGuide.ColumnHeaders.GetRow(0).Height
            End If

            Dim SheetRowHeadersWidthArea As Integer = 0
            If dgdGuide.RowHeaders.Visible Then SheetRowHeadersWidthArea = dgdGuide.RowHeaders.GetColumn(0).Width
            Dim SheetRowHeight As Integer = dgdGuide.Rows(0).Height
            guideTipLabel.BringToFront()
            ' Coordinates are in the ancestor's client space: grid origin plus header height plus
            ' row height times the visible row. Example: origin Y 40, header 20, row height 18 and
            ' visible row 3 give Top 114.
            guideTipLabel.Top = guideViewTop + SheetHeadersArea + SheetRowHeight * m_CurrentRow
            guideTipLabel.Left = guideViewLeft + SheetRowHeadersWidthArea + BeforeFieldsWidth

            '自動改行, サイズ, テキスト設定
            putToolTipLabelSub2(localMousedOverZone)

            m_CurrentRowItem = localMousedOverZone

        Else
            ' An empty key only hides the label; it stays in the ancestor's controls until the
            ' MouseLeave handler removes it.
            guideTipLabel.Visible = False
            m_CurrentRowItem = String.Empty
        End If

        guideTipLabel.Refresh()
        dgdGuide.Redraw = True
    End Sub

    ''' <summary>
    ''' Converts the grid's (0,0) point to the client coordinates of its outermost ancestor and
    ''' returns them as a Size, with Width holding X and Height holding Y.
    ''' </summary>
    Private Function putToolTipLabelSub1() As Drawing.Size

        Dim inputpnl As Control = dgdGuide

        While inputpnl.Parent IsNot Nothing
            inputpnl = inputpnl.Parent
        End While

        Dim sheetPointZero As System.Drawing.Point
        sheetPointZero = inputpnl.PointToClient(dgdGuide.PointToScreen(New System.Drawing.Point(0, 0)))
        Return New Drawing.Size(sheetPointZero.X, sheetPointZero.Y)

    End Function

    ''' <summary>
    ''' Sets the label to the text between the first two delimiters of the key and shows it
    ''' auto-sized on one line. If it runs past the base form's client width, the label switches to
    ''' wrapping at a fixed width up to that edge. Its height is measured with 8 pixels less width,
    ''' plus 4. The base control must be a Form, or the cast throws.
    ''' </summary>
    Private Sub putToolTipLabelSub2(ByVal shti As String)

        '文字列から表示対象文字列を抽出
        Dim keyParts() As String = shti.Split(CChar(shti.Substring(shti.Length - 1)))
        guideTipLabel.Text = keyParts(1)

        '折り返しテキストにならないよう設定
        guideTipLabel.WrapText = False
        'ラベルの自動リサイズをオンに
        guideTipLabel.AutoSize = True

        'ラベル表示
        guideTipLabel.Visible = True
        Dim tipHeight As Integer = guideTipLabel.Height
        'ラベルの幅がform幅を越えていたら折り返しテキストとリサイズ調整の設定を行う
        If CType(m_BaseForm, Form).ClientSize.Width < guideTipLabel.Left + guideTipLabel.Width Then
            guideTipLabel.WrapText = True
            guideTipLabel.AutoSize = False
            ' Example: client width 600 and label Left 450 give width 150, measured at 142, with
            ' the height set to the measured height plus 4.
            guideTipLabel.Width = CType(m_BaseForm, Form).ClientSize.Width - guideTipLabel.Left

            Dim measureCompatibleGraphics As Graphics = Graphics.FromHwnd(guideTipLabel.Handle)
            Dim measureStringFormat As New System.Drawing.StringFormat
            Dim measureResultSize As SizeF = measureCompatibleGraphics.MeasureString(keyParts(1), guideTipLabel.Font, guideTipLabel.Width - 8, measureStringFormat)
            guideTipLabel.Height = CInt(measureResultSize.Height) + 4
            measureCompatibleGraphics.Dispose()
        End If

    End Sub

    Private Sub guideTipLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles guideTipLabel.MouseLeave
        ' Clearing the key makes the next hover rebuild the label, even over the same cell.
        guideTipLabel.Visible = False
        m_CurrentRowItem = String.Empty
        m_BaseForm.Controls.Remove(guideTipLabel)
    End Sub

    Private Sub guideTipLabel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles guideTipLabel.DoubleClick
        dgdBook.KeepHighlighted = True
        RaiseOKEvent()
    End Sub

    Private Sub guideTipLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles guideTipLabel.Click
        ' Activates column 0 of the row under the label and focuses the grid, which runs the
        ' grid's Enter handler when focus moves there.
        Me.dgdGuide.ActivePosition = New Grapecity.Win.ElTabelle.Position(0, dgdGuide.TopLeft.Row + m_CurrentRow)
        dgdGuide.Focus()

    End Sub

    Private Sub dgdGuide_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgdGuide.MouseWheel
        ' The tip is repositioned only when the wheel actually changed the top row.
        If Not dgdGuide.TopLeft.Row.Equals(m_TopLeftRow) Then
            putToolTipLabel(e.X, e.Y)            'ツールチップの表示を行う
        End If
        m_TopLeftRow = dgdGuide.TopLeft.Row
    End Sub

    ''' <summary>
    ''' Toggles a single-column sort on the clicked column. If the current sort starts with this
    ''' column's name and ends in "ASC", it becomes " DESC"; anything else gives " ASC". Example:
    ''' "Name ASC" becomes "Name DESC". Clicking another column replaces the earlier sort, and the
    ''' column is looked up in the view's table by the grid's column index.
    ''' </summary>
    Private Sub dgdGuide_HeadersClick(ByVal sender As Object, ByVal e As Grapecity.Win.ElTabelle.ClickEventArgs)
        Dim SortColumnName As String = m_GuideView.Table.Columns(e.Column).ColumnName
        Dim currentSortStatus As String = m_GuideView.Sort
        Dim SortStringBuilder As New System.Text.StringBuilder()
        Dim descAscKey As String = String.Empty
        dgdGuide.Redraw = False
        SortStringBuilder.Append(descAscKey)
        SortStringBuilder.Append(SortColumnName)
        If currentSortStatus.StartsWith(SortColumnName & " ", StringComparison.Ordinal) Then
            If (currentSortStatus.Length - 3).Equals(currentSortStatus.LastIndexOf("ASC")) Then
                SortStringBuilder.Append(" DESC")
            Else
                SortStringBuilder.Append(" ASC")
            End If
        Else
            SortStringBuilder.Append(" ASC")
        End If

        m_GuideView.Sort = SortStringBuilder.ToString
        dgdGuide.Redraw = True
    End Sub

    ''' <summary>
    ''' Clears the sort, restores the initial size, reapplies column formats and repositions the
    ''' form; the narrowing RowFilter is left unchanged.
    ''' </summary>
    Private Sub lblReset_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblReset.LinkClicked
        dgdGuide.Redraw = False
        m_GuideView.Sort = String.Empty
        Me.Size = m_DefGuideSize
        SetGuideFormat()
        SetGuidePosition()
        dgdGuide.Redraw = True
    End Sub

#End Region

#Region "テンプレート関連"

    ''' <summary>
    ''' Reuses an existing form with new data. With GuideData Nothing it loads through the gateway;
    ''' otherwise it wraps the given DataSet. It then runs InitGuide, like the constructors.
    ''' </summary>
    Friend Sub SetGuideData(ByVal GuideData As DataSet, ByVal ParentComponent As JalnorexGuide2, _
ByVal InitText As String, _
ByVal InitNarrowText As String, Optional ByVal IsVisible As Boolean = True)
        m_Initializing = True
        '行ダブルクリックで行選択確定を無効にする
        dgdBook.KeepHighlighted = False
        m_GuideComponent = ParentComponent
        If GuideData Is Nothing Then
            GetViewTable()
        Else
            m_GuideGridData = GuideData
            SetViewData(m_GuideGridData)

        End If
        InitGuide(InitText, InitNarrowText, IsVisible)
    End Sub

#End Region

End Class
