' Keeps per-cell control state for a multi-row sheet and drives the sheet's colours, editors,
' context menus, navigation, data transfer and hover tooltips from it. Each cell's Tag holds an
' MCellManager with base colours, focus, error and overwrite flags, result-cell and equalize
' settings, and the cell's own context menu. The state is created lazily: GetMCellManagerData
' calls SupplementCellData whenever a Tag is empty, so public getters and setters work on cells
' that were never set up. Grid events enter through the Friend methods (CellEntered, CellLeaved,
' CellNotifyProcess, MRowInserted), which update the flags and then call SetCellColorByManager,
' whose colour choice follows LastEvent. Changes to the active cell's editor are bracketed by
' KeyAction(Enter), and row operations also suspend and restore Redraw around their work.
Imports System.Text
Imports System.Windows.Forms
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data
Imports JalnorexMultiSheet = Jalnorex.Pap05.Framework.UI.JalnorexMultiRowSheetEx2
''' <summary>
''' One controller serves the one sheet passed to its constructor. The Friend methods take grid
''' events and key, value and mouse notifications, while the nested MCellManager reaches back into
''' the controller through MySheet.Controller from its menu handlers.
''' </summary>
Public Class JalnorexMultiRowSheetControllerEx2

    '**************************************************************************
    '運用時の定数
    '* CellManagerのLastEventの設定に使用します。
    '* 運用時、追加設定する場合は新規に定数を定義して、設置してください。
    '* 「Click」イベントは使用しないでください。セル位置変更時に変わり、不正になります。
    Private Const ConstEventFocus As String = "Focus"
    ''' <summary>
    ''' LastEvent holds one of these three values or an empty string, and SetCellColorByManager
    ''' picks colours from it alone. ClearCellStatus recomputes it with Focus taking priority over
    ''' Error, and Error over OverWrite.
    ''' </summary>
    Private Const ConstEventError As String = "Error"
    Private Const ConstEventOverWrite As String = "OverWrite"

    ''' <summary>
    ''' Set once by the constructor and not replaced afterwards; the cell lookups in this class go
    ''' through it.
    ''' </summary>
    Private m_MySheet As JalnorexMultiRowSheetEx2 = Nothing     'セル制御対象のEssamMultiRowSheetEx
    ''' <summary>
    ''' Read by OnKeyDown on each key press: when True, Return moves the active cell through
    ''' GetNextCellPosition instead of being left to the sheet.
    ''' </summary>
    Private m_IsFocusMoveOnEnter As Boolean = True        'セルフォーカスの移動を制御するフラグ（TRUE:EnterキーでフォーカスがMultiRowSheet内を移動する）
    Private m_IsMoveOnTab As Boolean = True               'セルフォーカスの移動を制御するフラグ（TABキーでフォーカスをMultiRowSheet内を移動する）
    ''' <summary>
    ''' OnKeyDown reads this: True sends Tab through GetNextCellPosition inside the sheet, False
    ''' marks Tab handled and moves focus to the next control on the form.
    ''' </summary>
    Private m_IsCellMoveOnTab As Boolean = False          'セルフォーカスの移動を制御するフラグ（TABキーでフォーカスをMultiRowSheetを移動する）
    ''' <summary>
    ''' Copied into each new MCellManager by SetInitCellData, but only for MaskEditor cells;
    ''' CellNotifyProcess also reads it directly to decide whether to trim mask input by byte
    ''' length.
    ''' </summary>
    Private m_IsSubstituteTextEditor As Boolean = False   'TextBoxを使うMultiRowSheet（全セル）を制御するフラグ TextMaskプロパティでも代替

    ''' <summary>
    ''' 制御対象セルのアクティブ前のイメージモードを記憶（Enter制御時）
    ''' </summary>
    ''' <remarks></remarks>
    Private lastImeMode As ImeMode = ImeMode.On

    ''' <summary>
    ''' ヘルプ押下時イベント
    ''' </summary>
    ''' <param name="CellPosition"></param>
    ''' <remarks></remarks>
    Public Event OnShowCellHelp(ByVal CellPosition As MPosition)

    'セル制御で使用するフィールド。基本的にこの制御で定義する
    Private Const SIZE_AJUSTMENT As Integer = 4

    Private m_CurrentColumn As Integer = -1
    Private m_CurrentRow As Integer = -1
    ''' <summary>
    ''' Last encoded hover string shown in guideTipLabel. The tooltip methods compare against it to
    ''' avoid repositioning the label for the same cell and text, and reset it to empty when the
    ''' label is hidden.
    ''' </summary>
    Private m_CurrentRowItem As String = String.Empty
    ''' <summary>
    ''' Top-most ancestor of the sheet, found by walking Parent links. guideTipLabel is added to its
    ''' Controls, and GetColWidth and the wrap logic cast it to Form to read ClientSize.
    ''' </summary>
    Private m_BaseForm As Control
    ''' <summary>
    ''' MRow, column and row of the cell last found under the pointer by the mouse-over methods. The
    ''' label's Click handler activates this cell and GetRowHeight measures from it; when no cell is
    ''' hit, column and row are left at 0.
    ''' </summary>
    Private m_CellMR As Integer
    Private m_CellC As Integer
    Private m_CellR As Integer

    ''' <summary>
    ''' Created and styled in InitializeComponent; declared WithEvents so guideTipLabel_MouseLeave
    ''' and guideTipLabel_Click are bound to it.
    ''' </summary>
    Private WithEvents guideTipLabel As JalnorexLabel
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Template cells describe one logical row (MRow). Loops over a whole MRow run column 0 to
    ''' MaxColumns - 1 and row 0 to MaxRows - 1 of this template, so a 3-column, 2-row template
    ''' gives 6 cells per MRow.
    ''' </summary>
    Private ReadOnly Property m_MyCellTemplate() As TCells
        Get
            Return m_MySheet.Template.Cells
        End Get
    End Property


    '*************************Instance**************************************
    Public Sub New(ByVal MySheet As JalnorexMultiSheet)

        ' Only stores the sheet. No MCellManager exists until InitSheet, a row insert or add, or
        ' the first lookup through GetMCellManagerData creates one.
        m_MySheet = MySheet

    End Sub

    ''' <summary>
    ''' Shadows rather than overrides and releases only the hover label. The per-cell context menus
    ''' are released separately through DisposeContextMenu.
    ''' </summary>
    Public Shadows Sub Dispose()

        If Me.guideTipLabel IsNot Nothing Then
            Me.guideTipLabel.Dispose()
        End If

    End Sub

    '*************************Property**************************************
    ''' <summary>
    ''' EnterでFocusがMultiRowSheet内を移動するかを設定します。
    ''' </summary>
    ''' <value>TRUE：移動する</value>
    ''' <returns>TRUE：移動する</returns>
    ''' <remarks></remarks>
    Public Property IsFocusMoveOnEnter() As Boolean
        Get
            Return m_IsFocusMoveOnEnter
        End Get
        Set(ByVal Status As Boolean)
            ' Takes effect on the next key press, since OnKeyDown reads the field each time.
            m_IsFocusMoveOnEnter = Status
        End Set
    End Property

    ''' <summary>
    ''' TabでFocusがMultiRowSheet外に保留されるかを設定します。
    ''' </summary>
    ''' <value>TRUE：保留される</value>
    ''' <returns>TRUE：保留される</returns>
    ''' <remarks></remarks>
    Public Property IsCellMoveOnTab() As Boolean
        Get
            Return m_IsCellMoveOnTab
        End Get
        Set(ByVal Status As Boolean)
            ' Read by OnKeyDown: True keeps Tab inside the sheet, False passes focus to the next
            ' control.
            m_IsCellMoveOnTab = Status
        End Set
    End Property

    'Tab移動を変更された場合の処理がない。
    Public Property IsMoveOnTab() As Boolean
        Get
            Return m_IsMoveOnTab
        End Get
        Set(ByVal Status As Boolean)
            m_IsMoveOnTab = Status
        End Set
    End Property
    ''' <summary>
    ''' TextBoxを使うかを設定します。
    ''' </summary>
    ''' <value>TRUE:使用する</value>
    ''' <returns>Boolean</returns>
    ''' <remarks>TextMaskプロパティもTEXT制御を代替します</remarks>
    Public Property IsSubstituteTextEditor() As Boolean
        Get
            Return m_IsSubstituteTextEditor
        End Get
        Set(ByVal Status As Boolean)
            ' Affects MaskEditor cells whose managers are created after the change, because
            ' SetInitCellData copies the value at creation; CellNotifyProcess reads the field
            ' directly, so its byte trimming changes at once.
            m_IsSubstituteTextEditor = Status
        End Set
    End Property

    'セルの初期化は必ずSetInitCellData関数を通じて行われる
    ''' <summary>
    ''' 新セルを作成する時、初期化する。
    ''' </summary>
    ''' <param name="CellPos">初期化するセルの位置</param>
    ''' <remarks></remarks>
    Private Function SetInitCellData(ByVal CellPos As MPosition) As MCellManager

        ' Builds and returns a fresh manager without storing it; callers assign the result to the
        ' cell's Tag themselves before any colour or menu call that reads the Tag.
        Return SetInitCellData(m_MySheet.Item(CellPos))

    End Function

    ''' <summary>
    ''' 新セルを作成する時、初期化する。（論理行をまたぐセル結合でのCellPositionがとれないとき）
    ''' </summary>
    ''' <param name="mRowIndex"></param>
    ''' <param name="cellKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetInitCellData(ByVal mRowIndex As Integer,
                                     ByVal cellKey As String) As MCellManager

        ' Addresses the cell by key inside an MRow, for merged cells that span logical rows and
        ' have no single MPosition.
        Return SetInitCellData(m_MySheet(mRowIndex, cellKey))

    End Function

    'セルの初期化は必ずSetInitCellData関数を通じて行われる
    ''' <summary>
    ''' 新セルを作成する時、初期化する。
    ''' </summary>
    ''' <param name="MyMCell">初期化するセル</param>
    ''' <remarks></remarks>
    Private Function SetInitCellData(ByVal MyMCell As MCell) As MCellManager

        ' The sheet reference lets the manager's menu handlers reach ActiveCell and the
        ' controller.
        Dim work As New MCellManager(m_MySheet)

        With work

            ' When the cell's back colour equals the sheet's own back colour, Color.Empty is
            ' stored as the base pair instead of that colour; the empty-event branch of
            ' SetCellColorByManager then writes Color.Empty back, and InitSheet sets the sheet's
            ' alternating MRow colour pattern.
            If IsAlternateColor(MyMCell) Then
                .BasicBackColor = Color.Empty
                .BasicForeColor = Color.Empty
            Else
                .BasicBackColor = MyMCell.BackColor
                .BasicForeColor = MyMCell.ForeColor
            End If
            ' Defaults: no error, focus or overwrite and an empty LastEvent, so the first repaint
            ' uses the base colours. The empty TipInfo matters because CellEntered and CellLeaved
            ' read CellTip.Caption without a null check.
            .IsError = False
            .IsFocus = False
            .IsOverWrite = False
            .LastEvent = ""
            .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            .ErrorInfo.TipControl = Nothing
            .IsResultCell = False
            ' UseOverWrite starts True, so a cell later made a result cell shows the UseOverWrite
            ' colours and an enabled overwrite menu item unless SetCellUseOverWrite turns it off.
            .UseOverWrite = True
            '見てくれるかどうかのフラグ
            .IsSelectAll = True

            ' Only MaskEditor cells inherit the controller-wide substitute flag; other editors
            ' start False. GetDBValue consults the flag for MaskEditor cells to return Text
            ' instead of Value.
            If TypeOf (MyMCell.Editor) Is Editors.MaskEditor Then
                .IsSubstituteTextEditor = IsSubstituteTextEditor
            Else
                .IsSubstituteTextEditor = False
            End If

        End With

        Return work

    End Function
    ''' <summary>
    ''' Copies per-cell control state from one position to another; CopyLine calls it for each cell
    ''' after the sheet has copied the cell contents. Both managers come from GetMCellManagerData,
    ''' so either side is created on demand.
    ''' </summary>
    Private Sub CopyCellManager(ByVal SourceCellPos As MPosition, ByVal TargetCellPos As MPosition)

        Dim BaseCell As MCell
        Dim BaseCellData As MCellManager = GetMCellManagerData(SourceCellPos)
        Dim TargetCell As MCell
        Dim TargetCellData As MCellManager = GetMCellManagerData(TargetCellPos)

        '一部説があるため、ソースと順序を変えてはいけない
        TargetCell = m_MySheet.Item(TargetCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)
        ' BaseCell takes the source MRow with the target column and row; CopyLine passes the same
        ' column and row for both positions, so this is the source cell at that spot.
        BaseCell = m_MySheet.Item(SourceCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)

        With TargetCellData

            .BasicBackColor = BaseCellData.BasicBackColor
            .BasicForeColor = BaseCellData.BasicForeColor
            .IsError = BaseCellData.IsError
            .IsOverWrite = BaseCellData.IsOverWrite
            .IsEqualizeText = BaseCellData.IsEqualizeText
            .IsSubstituteTextEditor = BaseCellData.IsSubstituteTextEditor
            .IsSelectAll = BaseCellData.IsSelectAll

            ' Focus is not copied: the target's IsFocus is cleared and LastEvent recomputed from
            ' the error and overwrite flags just copied. A source with IsError True and LastEvent
            ' Focus therefore gives the target LastEvent Error.
            If BaseCellData.LastEvent = ConstEventFocus Then
                Me.ClearCellStatus(TargetCellData, ConstEventFocus)
            Else
                .LastEvent = BaseCellData.LastEvent
            End If
            ' A new TipInfo is built and caption, text and icon copied, so the two cells do not
            ' share one TipInfo object. TipControl stays Nothing; ShowTip creates one when the
            ' target cell is entered and has a caption.
            If BaseCellData.ErrorInfo.CellTip IsNot Nothing Then
                .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
                .ErrorInfo.CellTip.Text = BaseCellData.ErrorInfo.CellTip.Text
                .ErrorInfo.CellTip.Caption = BaseCellData.ErrorInfo.CellTip.Caption
                .ErrorInfo.CellTip.Icon = BaseCellData.ErrorInfo.CellTip.Icon
                .ErrorInfo.TipControl = Nothing
            End If
            ' Menus are rebuilt for the target before their Checked and Enabled states are copied,
            ' so the copied values land on the new items.
            Me.SetJalnorexContextMenu(TargetCellPos)
            ' IsResultCell is cleared first because SetResultCell returns at once when the cell is
            ' already a result cell and Status is True; clearing it lets SetResultCell insert the
            ' overwrite item into the freshly built menu.
            .IsResultCell = False
            If BaseCellData.IsResultCell Then
                Me.SetResultCell(TargetCellPos, True)
                ' OverWriteMenu exists only after SetResultCell has created it, which is why this
                ' copy sits inside the result-cell branch.
                .OverWriteMenu.Checked = BaseCellData.OverWriteMenu.Checked
            End If
            .LeftMenu.Checked = BaseCellData.LeftMenu.Checked
            .RightMenu.Checked = BaseCellData.RightMenu.Checked
            .CenterMenu.Checked = BaseCellData.CenterMenu.Checked
            ' Alignment is copied from the source cell object itself, not from the manager.
            TargetCell.AlignHorizontal = BaseCell.AlignHorizontal
            .LeftMenu.Enabled = BaseCellData.LeftMenu.Enabled
            .RightMenu.Enabled = BaseCellData.RightMenu.Enabled
            .CenterMenu.Enabled = BaseCellData.CenterMenu.Enabled

            ' EqualizeMenu is created only for TextEditor and MaskEditor cells, so both sides are
            ' checked before copying.
            If ((Not .EqualizeMenu Is Nothing) And
               (Not BaseCellData.EqualizeMenu Is Nothing)) Then
                .EqualizeMenu.Enabled = BaseCellData.EqualizeMenu.Enabled
            End If
            .EqualizeLength = BaseCellData.EqualizeLength

        End With

    End Sub

#Region "    ROW ADD & DELETE to EDIT CELL EVENT"

    ''' <summary>
    ''' Called by InsertLine after the sheet has inserted MRows. Each cell of each inserted MRow
    ''' gets a new manager, even if its Tag already held one, followed by colour, editor format and
    ''' context menu. With Start 3 and Count 1 only MRow 3 is touched.
    ''' </summary>
    Friend Sub MRowInserted(ByVal Start As Integer, ByVal Count As Integer)

        Dim MCol As Integer, MRow As Integer, Row As Integer
        Dim InitCell As MPosition

        For i As Integer = Start To Start + Count - 1
            For Row = 0 To m_MyCellTemplate.MaxRows - 1
                For MCol = 0 To m_MyCellTemplate.MaxColumns - 1
                    InitCell = New MPosition(i, MCol, Row)
                    ' The Tag is assigned first because SetCellColorByManager and
                    ' SetJalnorexContextMenu both read it.
                    m_MySheet.Item(InitCell).Tag = SetInitCellData(InitCell)
                    SetCellColorByManager(InitCell)
                    SetCellEditorFormat(InitCell)
                    SetJalnorexContextMenu(InitCell)
                Next
            Next
        Next

    End Sub

    Private Sub MRowRemoved(ByVal Start As Integer, ByVal Count As Integer)

    End Sub

    ''' <summary>
    ''' Called by AddLine after MaxMRows has been raised by one, so the new MRow is the last index.
    ''' </summary>
    Private Sub MRowAdded()

        Dim CellData As MCellManager
        Dim ActiveMRowIndex As Integer = m_MySheet.MaxMRows - 1
        Dim Row As Integer, MCol As Integer, MRow As Integer
        Dim InitCell As MPosition

        ' An index of 0 means the sheet now has exactly one MRow, so it was empty before; the
        ' whole sheet is then set up by InitSheet and each cell's focus flags are synced with the
        ' active position.
        If ActiveMRowIndex = 0 Then 'SheetInit

            InitSheet()
            ' ResetFocusStatusEx marks the active cell focused only when the sheet itself has
            ' focus, and clears IsFocus on the other cells.
            For MRow = 0 To m_MySheet.MaxMRows - 1
                For MCol = 0 To Me.m_MyCellTemplate.MaxColumns - 1
                    For Row = 0 To m_MyCellTemplate.MaxRows - 1

                        'Init SheetするとActiveCellの位置が変わってしまい、
                        'データが混ざってしまいます。
                        Me.ResetFocusStatusEx(MRow, MCol, Row)
                        Me.SetCellColorByManager(New MPosition(MRow, MCol, Row))

                    Next
                Next
            Next

        Else
            'シートの外観を保つためだけ。
            For Row = 0 To m_MyCellTemplate.MaxRows - 1
                ' For a sheet that already had rows only the new last MRow is set up, and an
                ' existing manager is kept rather than replaced.
                For MCol = 0 To m_MyCellTemplate.MaxColumns - 1

                    InitCell = New MPosition(ActiveMRowIndex, MCol, Row)

                    If m_MySheet.Item(InitCell).Tag Is Nothing Then
                        m_MySheet.Item(InitCell).Tag = SetInitCellData(InitCell)
                    End If

                    Me.SetCellColorByManager(InitCell)

                Next
            Next

        End If

        '追加したセルにコンテキストメニューがないので、それを。
        For MCol = 0 To m_MyCellTemplate.MaxColumns - 1
            ' Runs after both branches, rebuilding the menus of each cell in the last MRow.
            For Row = 0 To m_MyCellTemplate.MaxRows - 1
                Me.SetJalnorexContextMenu(New MPosition(m_MySheet.MaxMRows - 1, MCol, Row))
            Next
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Called when a cell is entered. The active position is supplemented first, so the cell
    ''' holding focus owns a manager before the focus flags are written.
    ''' </summary>
    Friend Sub CellEntered(ByVal CellPos As MPosition)

        'フォーカスがある時は必ずフォーカスセルの設定を行う。
        SupplementCellData(m_MySheet.ActivePosition)

        ' Read after the supplement step; when CellPos is the active position the Tag is already
        ' filled here.
        Dim CellData As MCellManager = m_MySheet.Item(CellPos).Tag

        If CellData Is Nothing Then
            CellData = SetInitCellData(CellPos)
        End If

        ' A tip appears only when SetCellError was given a non-empty caption; ShowTip builds a
        ' fresh tip host control each time the cell is entered.
        If CellData.ErrorInfo.CellTip.Caption <> "" Then
            Me.ShowTip(CellPos)     'ToolTipボタンを出すのはこのタイミング
        End If

        ' Focus outranks error and overwrite while the cell is active, so SetCellColorByManager
        ' paints the focus colours.
        CellData.IsFocus = True
        CellData.LastEvent = ConstEventFocus


        Me.SetCellColorByManager(CellPos)

        ' A NoControl cell takes the IME mode remembered from the last cell left; for example,
        ' entering such a cell after leaving one set to Hiragana sets it to Hiragana. Before any
        ' cell has been left the remembered mode is On.
        If m_MySheet.Item(CellPos).ImeMode = ImeMode.NoControl Then
            m_MySheet.Item(CellPos).ImeMode = Me.lastImeMode
        End If

    End Sub

    ''' <summary>
    ''' Cells that never received a manager are left untouched.
    ''' </summary>
    Friend Sub CellLeaved(ByVal CellPos As MPosition)


        Dim CellData As MCellManager = CType(m_MySheet.Item(CellPos).Tag, MCellManager)


        If CellData Is Nothing Then
            Exit Sub
        End If

        ' Closes the tip that CellEntered opened through ShowTip; the host control stays attached
        ' until ShowTip or an error change replaces it.
        If CellData.ErrorInfo.CellTip.Caption <> "" Then
            Me.CloseTip(CellPos)        'ToolTipボタンは不要
        End If
        ' Clearing focus recomputes LastEvent, so a cell with an error or in overwrite mode
        ' returns to that colour after the repaint.
        Me.ClearCellStatus(CellData, ConstEventFocus)
        Me.SetCellColorByManager(CellPos)
        ' The IME mode is read from ActiveCell, not from the cell at CellPos. Disable and
        ' NoControl are not remembered, so lastImeMode keeps the last usable mode.
        If m_MySheet.ActiveCell.ImeMode <> ImeMode.Disable AndAlso m_MySheet.ActiveCell.ImeMode <> ImeMode.NoControl Then
            Me.lastImeMode = m_MySheet.ActiveCell.ImeMode
        End If


    End Sub

    ''' <summary>
    ''' Clears one status flag and recomputes LastEvent by the priority Focus, Error, OverWrite,
    ''' empty. With IsError and IsOverWrite both True, clearing Error leaves LastEvent OverWrite. An
    ''' unknown ClearStatus clears nothing and only recomputes.
    ''' </summary>
    Private Sub ClearCellStatus(ByVal CellData As MCellManager, ByVal ClearStatus As String)

        Select Case ClearStatus

            Case ConstEventFocus

                CellData.IsFocus = False

            Case ConstEventError

                CellData.IsError = False

            Case ConstEventOverWrite

                CellData.IsOverWrite = False

        End Select

        If CellData.IsFocus Then
            CellData.LastEvent = ConstEventFocus
        ElseIf CellData.IsError Then
            CellData.LastEvent = ConstEventError
        ElseIf CellData.IsOverWrite Then
            CellData.LastEvent = ConstEventOverWrite
        Else
            CellData.LastEvent = ""
        End If

    End Sub

    ''' <summary>
    ''' Walks the whole sheet and syncs IsFocus with the active position; ResetFocusStatusEx does
    ''' the same for one cell.
    ''' </summary>
    Private Sub ResetFocusStatus()

        Dim MCol As Integer, MRow As Integer, Row As Integer
        Dim BeFocusCelldata As MCellManager
        Dim NewFocusCelldata As MCellManager
        Dim setCellPos As MPosition

        ' Columns come from the sheet's MaxColumns here, while rows come from the template.
        For MRow = 0 To m_MySheet.MaxMRows - 1
            For MCol = 0 To m_MySheet.MaxColumns - 1
                For Row = 0 To m_MyCellTemplate.MaxRows - 1

                    setCellPos = New MPosition(MRow, MCol, Row)

                    ' Only the active cell may be marked focused, and only while the sheet control
                    ' itself has focus.
                    If m_MySheet.ActivePosition.MRow = MRow And
                        m_MySheet.ActivePosition.Column = MCol And
                        m_MySheet.ActivePosition.Row = Row Then

                        'フォーカスを得る前に、まず自分が保存しているFocus状態を
                        'フォーカス解放前の状態に移動する
                        If m_MySheet.Focused Then
                            ' This path expects each cell to already own a manager in its Tag.
                            BeFocusCelldata = DirectCast(m_MySheet.Item(setCellPos).Tag, MCellManager)
                            BeFocusCelldata.IsFocus = True
                            BeFocusCelldata.LastEvent = ConstEventFocus
                            m_MySheet.Item(setCellPos).Tag = BeFocusCelldata
                        End If

                    Else
                        NewFocusCelldata = DirectCast(m_MySheet.Item(setCellPos).Tag, MCellManager)

                        If NewFocusCelldata.IsFocus Then
                            ClearCellStatus(NewFocusCelldata, ConstEventFocus)
                        End If

                    End If

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Single-cell form used by MRowAdded. The active cell is supplemented before being marked
    ''' focused; other cells without a manager are skipped rather than created.
    ''' </summary>
    Private Sub ResetFocusStatusEx(ByVal midx As Integer, ByVal cidx As Integer, ByVal ridx As Integer)

        Dim BeFocusCelldata As MCellManager
        Dim NewFocusCelldata As MCellManager
        Dim setCellPos As MPosition
        Dim check As MPosition

        ' Only the MRow is read from this copy; column and row are read from ActivePosition again.
        check = m_MySheet.ActivePosition
        If check.MRow = midx And
            m_MySheet.ActivePosition.Column = cidx And
            m_MySheet.ActivePosition.Row = ridx Then

            If m_MySheet.Focused = True Then
                setCellPos = New MPosition(midx, cidx, ridx)
                SupplementCellData(setCellPos)
                BeFocusCelldata = DirectCast(m_MySheet.Item(setCellPos).Tag, MCellManager)
                BeFocusCelldata.IsFocus = True
                BeFocusCelldata.LastEvent = ConstEventFocus
                m_MySheet.Item(setCellPos).Tag = BeFocusCelldata
            End If
        Else
            setCellPos = New MPosition(midx, cidx, ridx)
            If m_MySheet.Item(setCellPos).Tag IsNot Nothing Then
                NewFocusCelldata = DirectCast(m_MySheet.Item(setCellPos).Tag, MCellManager)
                If NewFocusCelldata.IsFocus Then
                    ClearCellStatus(NewFocusCelldata, ConstEventFocus)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills in missing control data by position; the MRow index is passed along for the colour
    ''' parity test.
    ''' </summary>
    Private Sub SupplementCellData(ByVal CellPos As MPosition)

        SupplementCellData(m_MySheet.Item(CellPos), CellPos.MRow)

    End Sub

    ''' <summary>
    ''' 論理行をまたぐセル結合での制御データがないセルを制御する
    ''' </summary>
    ''' <param name="mRowIndex"></param>
    ''' <param name="cellKey"></param>
    ''' <remarks></remarks>
    Private Sub SupplementCellData(ByVal mRowIndex As Integer, _
                                   ByVal cellKey As String)

        ' Key-based form for merged cells that span logical rows.
        SupplementCellData(m_MySheet.Item(mRowIndex, cellKey), mRowIndex)

    End Sub

    ''' <summary>
    ''' コントロールデータの補足
    ''' </summary>
    ''' <param name="MyMCell"></param>
    ''' <remarks></remarks>
    Private Sub SupplementCellData(ByVal MyMCell As MCell, ByVal mRowIndex As Integer)

        ' Does nothing when the Tag already holds a manager, so repeated calls are cheap and never
        ' reset existing flags.
        If MyMCell.Tag Is Nothing Then 'データが入っている時は、フォーカスデータがあるのだから、初期化するものない
            '通常この分岐はCellInit(の前の状態)と値の変化時のみ

            MyMCell.Tag = SetInitCellData(MyMCell)
            ' The Tag is filled before the colour, menu and editor-format calls because each of
            ' them looks the manager up through the Tag; GetMCellManagerData inside
            ' SetJalnorexContextMenu therefore finds it and does not come back here.
            Me.SetCellColorByManager(MyMCell, mRowIndex)
            Me.DisposeContextMenu(MyMCell)
            Me.SetJalnorexContextMenu(MyMCell, mRowIndex)
            Me.SetCellEditorFormat(MyMCell)

        End If


    End Sub

    ''' <summary>
    ''' Lookup behind the public getters and setters: returns the cell's manager, creating and fully
    ''' initialising one when the Tag is empty, so these members can be called on cells never set up
    ''' before.
    ''' </summary>
    Private Function GetMCellManagerData(ByVal CellPos As MPosition) As MCellManager

        Return GetMCellManagerData(m_MySheet.Item(CellPos), CellPos.MRow)

    End Function

    ''' <summary>
    ''' 論理行をまたぐセル結合での制御データを取得する
    ''' </summary>
    ''' <param name="mRowIndex"></param>
    ''' <param name="cellKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMCellManagerData(ByVal mRowIndex As Integer, _
                                         ByVal cellKey As String) As MCellManager

        Return GetMCellManagerData(m_MySheet.Item(mRowIndex, cellKey), mRowIndex)

    End Function

    Private Function GetMCellManagerData(ByVal MyMCell As MCell, ByVal mRowIndex As Integer) As MCellManager

        Dim CellData As MCellManager

        ' Tag is typed Object and converted implicitly here.
        CellData = MyMCell.Tag

        If CellData Is Nothing Then
            Me.SupplementCellData(MyMCell, mRowIndex)
            CellData = MyMCell.Tag
        End If

        Return CellData

    End Function

    ''' <summary>
    ''' MRowのクリックや追加でセル移動があった時セル内の値を全選択するかを設定します。
    ''' </summary>
    ''' <param name="CellPos">制御下のセル</param>
    ''' <param name="Status">True:全選択する（デフォルト)</param>
    ''' <remarks></remarks>
    Public Sub SetCellSelectAll(ByVal CellPos As MPosition, ByVal Status As Boolean)
        ' Stored only; EnterEditProcess reads it, and there it acts only on NumberEditor cells.
        Dim CellData As MCellManager

        CellData = GetMCellManagerData(CellPos)

        CellData.IsSelectAll = Status

    End Sub

    ''' <summary>
    ''' セル内の値を全選択するか取得します。
    ''' </summary>
    ''' <param name="CellPos">制御下のセル</param>
    ''' <returns>全選択されているか</returns>
    ''' <remarks></remarks>
    Public Function IsCellSelectAll(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        Return CellData.IsSelectAll

    End Function

    ''' <summary>
    ''' セル内の入力値を均等割りするかを設定します
    ''' </summary>
    ''' <param name="CellPos">制御下のセル</param>
    ''' <param name="Status">均等割りの設定</param>
    ''' <remarks></remarks>
    Public Sub SetCellEqualizeText(ByVal CellPos As MPosition, ByVal Status As Boolean)

        ' Sets the flag and rewrites the cell text at once through SetEqualizeCell, which uses
        ' Strings.EqualizeText when on and Strings.RemoveSpace when off.
        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        CellData.IsEqualizeText = Status
        Me.SetEqualizeCell(CellPos)

    End Sub

    ''' <summary>
    ''' セル内の入力値を均等割りしているかを取得します。
    ''' </summary>
    ''' <param name="CellPos">制御下のセル</param>
    ''' <returns>均等割りされているか</returns>
    ''' <remarks></remarks>
    Public Function IsEqualizeText(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        Return CellData.IsEqualizeText

    End Function

    ''' <summary>
    ''' セル内の入力値を均等割りしているかを取得します。
    ''' </summary>
    ''' <param name="mRowIndex"></param>
    ''' <param name="cellKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsEqualizeText(ByVal mRowIndex As Integer, _
                                   ByVal cellKey As String) As Boolean

        Return GetMCellManagerData(mRowIndex, cellKey).IsEqualizeText

    End Function

    ''' <summary>
    ''' Private form used by GetDBValue, which already holds the MCell.
    ''' </summary>
    Private Function IsEqualizeText(ByVal MyMCell As MCell, ByVal mRowIndex As Integer) As Boolean

        Return GetMCellManagerData(MyMCell, mRowIndex).IsEqualizeText

    End Function

    ''' <summary>
    ''' セル内の値を均等割りします
    ''' </summary>
    ''' <param name="CellPos">均等割りしたセルの位置</param>
    ''' <remarks>このメソッドは主に設定値取得時、画面表示時を想定しています</remarks>
    Private Sub SetEqualizeCell(ByVal CellPos As MPosition)
        ' Rewrites the displayed text of one cell according to its equalize setting; only
        ' TextEditor and MaskEditor cells are changed.
        Dim MyCell As MCell
        MyCell = m_MySheet.Item(CellPos)
        ' For the active cell the Enter key action is sent before and after the text change, the
        ' same bracket used by SetResultCell, SetCellWriteOnly and the row methods.
        If m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

        '対象セルのカレントサイズを一時保持
        Dim iEqlength As Int32
        Dim textEd As Editors.TextEditor
        Dim msEd As Editors.MaskEditor

        ' Editors are matched by simple type name, so a subclass with another name falls through
        ' both branches.
        If MyCell.Editor.GetType.Name = "TextEditor" Then
            textEd = DirectCast(MyCell.Editor, Editors.TextEditor)
            If Me.IsEqualizeText(CellPos) Then

                Dim MyCellData As MCellManager = Me.GetMCellManagerData(CellPos)

                ' Length rule: 0 in EqualizeLength means use the editor's MaxLength, 0 in
                ' MaxLength means use EqualizeLength, otherwise the smaller wins. EqualizeLength
                ' 10 with MaxLength 6 gives 6; EqualizeLength 4 with MaxLength 6 gives 4.
                If MyCellData.EqualizeLength = 0 Then
                    iEqlength = textEd.MaxLength
                Else
                    If textEd.MaxLength = 0 Then
                        iEqlength = MyCellData.EqualizeLength
                    Else
                        If MyCellData.EqualizeLength > textEd.MaxLength Then
                            iEqlength = textEd.MaxLength
                        Else
                            iEqlength = MyCellData.EqualizeLength
                        End If
                    End If

                End If

                ' Text and chosen length go to Strings.EqualizeText and the cell is centred; the
                ' context-menu popup shows no alignment check while equalize is on.
                MyCell.Text = Strings.EqualizeText(MyCell.Text, iEqlength)
                MyCell.AlignHorizontal = AlignHorizontal.Center
            Else
                ' With equalize off the text passes through Strings.RemoveSpace; alignment is not
                ' restored here.
                MyCell.Text = Strings.RemoveSpace(MyCell.Text)
            End If

        ElseIf MyCell.Editor.GetType.Name = "MaskEditor" Then

            msEd = DirectCast(MyCell.Editor, Editors.MaskEditor)

            If Me.IsEqualizeText(CellPos) Then

                ' Read straight from the Tag, relying on IsEqualizeText above having created the
                ' manager if it was missing.
                Dim MyCellData As MCellManager = CType(m_MySheet.Item(CellPos).Tag, MCellManager)

                Dim msEl As Integer = 0
                ' The mask width is summed over the pattern's "}"-separated pieces. Each piece
                ' whose first comma is after index 0 contributes NullReplace.NInt of the text
                ' after that comma. Pieces without a comma add nothing.
                Dim mstr() As String = msEd.Format.Pattern.Split("}")
                ' For a pattern that splits into the pieces "A,3", "B,2" and "", the first two
                ' have a comma past index 0, so msEl is NullReplace.NInt("3") plus
                ' NullReplace.NInt("2"); the empty last piece adds nothing.
                Dim commaIndex As Integer
                For Each str As String In mstr
                    commaIndex = str.IndexOf(",")
                    If commaIndex > 0 Then
                        msEl += NullReplace.NInt(str.Remove(0, commaIndex + 1))
                    End If
                Next

                ' Same length rule as the TextEditor branch, with the summed mask width taking the
                ' place of MaxLength.
                If MyCellData.EqualizeLength = 0 Then
                    iEqlength = msEl
                Else
                    If msEl = 0 Then
                        iEqlength = MyCellData.EqualizeLength
                    Else
                        If MyCellData.EqualizeLength > msEl Then
                            iEqlength = msEl
                        Else
                            iEqlength = MyCellData.EqualizeLength
                        End If
                    End If
                End If
                MyCell.Text = Strings.EqualizeText(MyCell.Text, iEqlength)
                MyCell.AlignHorizontal = AlignHorizontal.Center
            Else
                MyCell.Text = Strings.RemoveSpace(MyCell.Text)
            End If
        End If

        If m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

    End Sub

    ''' <summary>
    ''' セル内の値を均等割りする時の長さを明示します。
    ''' </summary>
    ''' <param name="CellPos">制御下のセルの位置。テキストボックスのみ</param>
    ''' <param name="Length">均等割りする長さ(無ければデフォルト）</param>
    ''' <remarks></remarks>
    Public Sub SetCellEqualizeLength(ByVal CellPos As MPosition, ByVal Length As Integer)

        ' Stores the length only; the text is not redrawn until SetCellEqualizeText or
        ' SetEqualizeCell runs again.
        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        CellData.EqualizeLength = Length

    End Sub

    ''' <summary>
    ''' セルの時定義している均等割りをする長さを返します
    ''' </summary>
    ''' <param name="CellPos">取得するセルの位置</param>
    ''' <returns>均等割りする長さ</returns>
    ''' <remarks></remarks>
    Public Function GetCellEqualizeLength(ByVal CellPos As MPosition) As Integer
        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        Return CellData.EqualizeLength

    End Function

    ''' <summary>
    ''' textboxを使用するかを設定する
    ''' </summary>
    ''' <param name="CellPos">制御下にあるセル</param>
    ''' <param name="Status">代替するかどうか</param>
    ''' <remarks></remarks>
    Public Sub SetIsCellSubstituteTextEditor(ByVal CellPos As MPosition, ByVal Status As Boolean)

        ' Per-cell override of the controller-wide flag. Any editor may hold it, but GetDBValue
        ' and the context-menu popup consult it only for MaskEditor cells.
        Dim CellData As MCellManager

        CellData = GetMCellManagerData(CellPos)

        CellData.IsSubstituteTextEditor = Status

    End Sub

    ''' <summary>
    ''' セルが編集コントロール(Editorに関わらず),を使わずTextbox(テキストマスク)を使うかを取得する
    ''' </summary>
    ''' <param name="CellPos">制御下にある対象のセル位置
    ''' </param>
    ''' <returns>True:Textboxに置き換えている場合</returns>
    ''' <remarks></remarks>
    Public Function IsCellSubstituteTextEditor(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager

        CellData = GetMCellManagerData(CellPos)

        Return CellData.IsSubstituteTextEditor

    End Function

    Public Function IsCellSubstituteTextEditor(ByVal mRowIndex As Integer, _
                                               ByVal cellKey As String) As Boolean

        Return GetMCellManagerData(mRowIndex, cellKey).IsSubstituteTextEditor


    End Function

    Private Function IsCellSubstituteTextEditor(ByVal MyMCell As MCell, ByVal mRowIndex As Integer) As Boolean
        Return GetMCellManagerData(MyMCell, mRowIndex).IsSubstituteTextEditor
    End Function

    ''' <summary>
    '''読み取り専用セルかを設定するのと、色を塗る
    ''' </summary>
    ''' <param name="CellPos">制御下にあるセルの位置'</param>
    ''' <param name="Status">状態（TRUE:読み取り専用、初期値FALSE)</param>
    ''' <remarks></remarks>
    Public Sub SetResultCell(ByVal CellPos As MPosition, ByVal Status As Boolean)

        ' Returns early only when asking for True on a cell that is already a result cell; a call
        ' with False runs in full, rebuilding the menu.
        If (Me.IsResultCell(CellPos) = Status) And Status Then
            Exit Sub
        End If

        Dim cell As MCell
        Dim CellData As MCellManager
        Dim textEd As Editors.TextEditor
        Dim numEd As Editors.NumberEditor
        Dim msEd As Editors.MaskEditor

        If Me.m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

        cell = Me.m_MySheet.Item(CellPos)
        CellData = Me.GetMCellManagerData(CellPos)

        ' The menu is rebuilt when missing or when clearing the flag; a new ContextMenu has no
        ' overwrite item, which drops the one added when the cell became a result cell.
        If (CellData.MyContext Is Nothing) Or Not Status Then
            Me.SetJalnorexContextMenu(CellPos)
        End If


        If Status Then
            ' The overwrite item and a separator are inserted at positions 0 and 1, above the
            ' alignment items; its Enabled follows UseOverWrite.
            CellData.OverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
            CellData.OverWriteMenu.Enabled = CellData.UseOverWrite
            CellData.MyContext.MenuItems.Add(0, CellData.OverWriteMenu)
            CellData.MyContext.MenuItems.Add(1, New MenuItem("-"))
        End If

        ' ReadOnly and the context menu are set only for TextEditor, NumberEditor and MaskEditor;
        ' other editors keep their ReadOnly state. The cell's existing editor object is changed
        ' and assigned back to the cell.
        Select Case cell.Editor.GetType.Name

            Case "TextEditor"

                textEd = New Editors.TextEditor()
                textEd = DirectCast(cell.Editor, Editors.TextEditor)
                textEd.ContextMenu = CellData.MyContext
                textEd.ReadOnly = Status
                cell.Editor = textEd
            Case "NumberEditor"
                numEd = New Editors.NumberEditor()
                numEd = DirectCast(cell.Editor, Editors.NumberEditor)
                numEd.ContextMenu = CellData.MyContext
                numEd.ReadOnly = Status
                cell.Editor = numEd
            Case "MaskEditor"

                msEd = New Editors.MaskEditor
                msEd = DirectCast(cell.Editor, Editors.MaskEditor)
                msEd.ContextMenu = CellData.MyContext
                msEd.ReadOnly = Status
                cell.Editor = msEd

        End Select

        ' Clearing the flag also clears overwrite mode, so LastEvent falls back to focus, error or
        ' empty.
        CellData.IsResultCell = Status
        If Not Status Then
            Me.ClearCellStatus(CellData, ConstEventOverWrite)
        End If

        ' Repainted before the closing Enter action so the colour matches the new state.
        Me.SetCellColorByManager(CellPos)

        If Me.m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

    End Sub

    ''' <summary>
    ''' 読み取り専用セルかを取得する
    ''' </summary>
    ''' <param name="CellPos">制御下にあるセルの位置</param>
    ''' <returns>True:読み取り専用</returns>
    ''' <remarks>読み取り位置にればTRUE(たとえOverWriteでも
    ''' </remarks>
    Public Function IsResultCell(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager = Me.GetMCellManagerData(CellPos)

        Return CellData.IsResultCell

    End Function

    Public Function IsResultCell(ByVal mRowIndex As Integer, _
                                  ByVal cellKey As String) As Boolean

        Return Me.GetMCellManagerData(mRowIndex, cellKey).IsResultCell

    End Function

    Private Function IsResultCell(ByVal MyMCell As MCell, ByVal mRowIndex As Integer) As Boolean

        Return GetMCellManagerData(MyMCell, mRowIndex).IsResultCell

    End Function

    ''' <summary>
    ''' セルに値の書き込みを行うかを設定します。
    ''' </summary>
    ''' <param name="CellPos">制御下にあるセルの位置</param>
    ''' <param name="Value">TRUEならば書込み可。FALSEならば不可</param>
    ''' <remarks></remarks>
    Public Sub SetCellWriteOnly(ByVal CellPos As MPosition, ByVal Value As Boolean)

        ' Switches a cell into or out of overwrite mode: IsOverWrite True makes the editor
        ' writable, False read-only again. The overwrite menu item serves as the checked
        ' indicator.
        Dim cell As MCell
        Dim CellData As MCellManager
        Dim textEd As Editors.TextEditor
        Dim numEd As Editors.NumberEditor
        Dim msEd As Editors.MaskEditor

        cell = Me.m_MySheet.Item(CellPos)
        CellData = Me.GetMCellManagerData(CellPos)

        If Me.m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

        ' A call that does not change IsOverWrite returns here.
        If CellData.IsOverWrite = Value Then Exit Sub

        ' Focus keeps priority: a focused cell keeps LastEvent Focus and shows the overwrite
        ' colour only after CellLeaved recomputes LastEvent.
        If Value Then
            CellData.IsOverWrite = True
            If CellData.LastEvent <> ConstEventFocus Then
                CellData.LastEvent = ConstEventOverWrite
            End If
        Else
            Me.ClearCellStatus(CellData, ConstEventOverWrite)
        End If

        Select Case cell.Editor.GetType.Name

            Case "TextEditor"

                textEd = DirectCast(cell.Editor, Editors.TextEditor)
                ' ReadOnly is the inverse of Value: overwrite on makes the cell editable.
                textEd.ReadOnly = Not (Value)
                cell.Editor = textEd

            Case "NumberEditor"

                numEd = DirectCast(cell.Editor, Editors.NumberEditor)
                numEd.ReadOnly = Not (Value)
                cell.Editor = numEd

            Case "MaskEditor"

                msEd = DirectCast(cell.Editor, Editors.MaskEditor)
                msEd.ReadOnly = Not (Value)
                cell.Editor = msEd

        End Select

        If Me.m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

        ' OverWriteMenu must already exist, which SetResultCell(True), InitSheet or
        ' CopyCellManager arrange for result cells; the sheet is then notified through
        ' OverWriteCheckedChange.
        CellData.OverWriteMenu.Checked = Value
        Me.SetCellColorByManager(CellPos)
        Me.m_MySheet.OverWriteCheckedChange(CellPos)

    End Sub

    ''' <summary>
    ''' セルに値の書き込みを行っているかを取得します。
    ''' </summary>
    ''' <param name="CellPos">制御下にあるセルの位置</param>
    ''' <returns>True:読み書き的に可</returns>
    ''' <remarks></remarks>
    Public Function IsCellWriteOnly(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager = Me.GetMCellManagerData(CellPos)

        Return CellData.IsOverWrite

    End Function

    Public Function IsCellWriteOnly(ByVal mRowIndex As Integer, _
                                    ByVal cellKey As String) As Boolean

        Return Me.GetMCellManagerData(mRowIndex, cellKey).IsOverWrite

    End Function

    ''' <summary>
    ''' セルに上書きモードを適用するかを設定します。
    ''' </summary>
    ''' <param name="CellPos">制御下にあるセルの位置</param>
    ''' <param name="Enable">TRUE:有効</param>
    ''' <remarks></remarks>
    Public Sub SetCellUseOverWrite(ByVal CellPos As MPosition, ByVal Enable As Boolean)

        ' Sets whether a result cell may be switched into overwrite mode, updating its menu item,
        ' editor and colour.
        If Me.m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

        Dim cell As MCell
        Dim CellData As MCellManager = GetMCellManagerData(CellPos)
        Dim textEd As Editors.TextEditor
        Dim numEd As Editors.NumberEditor
        Dim msEd As Editors.MaskEditor

        ' Editor ReadOnly and the menu item change only for result cells; for other cells only the
        ' stored flag and the colour change.
        If CellData.IsResultCell Then

            CellData.OverWriteMenu.Enabled = Enable

            cell = Me.m_MySheet.Item(CellPos)

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    textEd = DirectCast(cell.Editor, Editors.TextEditor)
                    ' ReadOnly follows Enable, but an overwritten cell stays writable. SetCellWriteOnly, by contrast,
                    ' inverts its argument.
                    textEd.ReadOnly = Enable AndAlso Not CellData.IsOverWrite
                    cell.Editor = textEd

                Case "NumberEditor"

                    numEd = DirectCast(cell.Editor, Editors.NumberEditor)
                    ' Enable True with IsOverWrite False gives ReadOnly True; Enable True with
                    ' IsOverWrite True gives False; Enable False gives False whatever IsOverWrite
                    ' holds.
                    numEd.ReadOnly = Enable AndAlso Not CellData.IsOverWrite
                    cell.Editor = numEd

                Case "MaskEditor"

                    msEd = DirectCast(cell.Editor, Editors.MaskEditor)
                    msEd.ReadOnly = Enable AndAlso Not CellData.IsOverWrite
                    cell.Editor = msEd

            End Select

        End If


        ' Stored even for ordinary cells; SetCellColorByManager uses it for result cells and for
        ' the OverWrite event.
        CellData.UseOverWrite = Enable
        Me.SetCellColorByManager(CellPos)

        If Me.m_MySheet.ActivePosition.Equals(CellPos) Then
            m_MySheet.KeyAction(MKeyAction.Enter)
        End If

    End Sub

    Public Function GetCellUseOverWrite(ByVal CellPos As MPosition) As Boolean

        Dim Celldata As MCellManager
        Celldata = GetMCellManagerData(CellPos)

        Return Celldata.UseOverWrite

    End Function

    Public Function GetCellUseOverWrite(ByVal mRowIndex As Integer, _
                                        ByVal cellKey As String) As Boolean

        Return GetMCellManagerData(mRowIndex, cellKey).UseOverWrite

    End Function


    ''' <summary>
    ''' Attaches a context menu to the cell's editor for six editor types, keeping the cell value
    ''' across the editor reassignment.
    ''' </summary>
    Private Sub SetContextMenu(ByVal MyMenu As ContextMenu, ByVal MyCell As MCell)

        ' The value is read before the editor is reassigned and written back at the end.
        Dim MyValue As Object = MyCell.Value

        Select Case MyCell.Editor.GetType.Name

            Case "TextEditor"

                Dim textEd As New Editors.TextEditor
                textEd = DirectCast(MyCell.Editor, Editors.TextEditor)
                textEd.ContextMenu = MyMenu
                MyCell.Editor = textEd

            Case "NumberEditor"

                Dim numEd As New Editors.NumberEditor
                numEd = DirectCast(MyCell.Editor, Editors.NumberEditor)
                numEd.ContextMenu = MyMenu
                MyCell.Editor = numEd

            Case "ComboBoxEditor"

                Dim cmbBoxEd As Editors.ComboBoxEditor
                cmbBoxEd = DirectCast(MyCell.Editor, Editors.ComboBoxEditor)
                cmbBoxEd.ContextMenu = MyMenu
                MyCell.Editor = cmbBoxEd

            Case "SuperiorComboEditor"

                Dim suCmbBoxEd As Editors.SuperiorComboEditor
                suCmbBoxEd = DirectCast(MyCell.Editor, Editors.SuperiorComboEditor)
                suCmbBoxEd.ContextMenu = MyMenu
                MyCell.Editor = suCmbBoxEd

            Case "DateEditor"

                Dim dateEd As New Editors.DateEditor
                dateEd = DirectCast(MyCell.Editor, Editors.DateEditor)
                dateEd.ContextMenu = MyMenu
                MyCell.Editor = dateEd

            Case "MaskEditor"

                Dim msEd As New Editors.MaskEditor
                msEd = DirectCast(MyCell.Editor, Editors.MaskEditor)
                msEd.ContextMenu = MyMenu
                MyCell.Editor = msEd

            Case Else

                ' Unsupported editors return before the value is written back, leaving the cell
                ' untouched.
                Exit Sub

        End Select


        MyCell.Value = MyValue


    End Sub

    ''' <summary>
    ''' Rebuilds the menus of each cell in the sheet.
    ''' </summary>
    Private Sub SetJalnorexContextMenu()

        Dim MCol As Integer, MRow As Integer, Row As Integer

        For MRow = 0 To m_MySheet.MaxMRows - 1
            For MCol = 0 To m_MyCellTemplate.MaxColumns - 1
                For Row = 0 To m_MyCellTemplate.MaxRows - 1
                    Me.SetJalnorexContextMenu(New MPosition(MRow, MCol, Row))
                Next
            Next
        Next

    End Sub

    Private Sub SetJalnorexContextMenu(ByVal CellPos As MPosition)

        SetJalnorexContextMenu(m_MySheet.Item(CellPos), CellPos.MRow)

    End Sub

    ''' <summary>
    ''' 論理行をまたぐセル結合でのコンテキストメニューを設定する
    ''' </summary>
    ''' <param name="mRowIndex"></param>
    ''' <param name="cellKey"></param>
    ''' <remarks></remarks>
    Private Sub SetJalnorexContextMenu(ByVal mRowIndex As Integer, _
                                    ByVal cellKey As String)

        SetJalnorexContextMenu(m_MySheet.Item(mRowIndex, cellKey), mRowIndex)

    End Sub

    ''' <summary>
    ''' 編集のコンテキストメニューを設定する
    ''' </summary>
    ''' <param name="MyMCell">設定するセル</param>
    ''' <remarks></remarks>
    Private Sub SetJalnorexContextMenu(ByVal MyMCell As MCell, ByVal mRowIndex As Integer)

        Dim CellData As MCellManager

        ' The lookup creates the manager if missing; when called from SupplementCellData the Tag
        ' is already set, so no second manager is made.
        CellData = GetMCellManagerData(MyMCell, mRowIndex)

        Dim TypeName As String = MyMCell.Editor.GetType.Name


        ' Alignment items start disabled on each rebuild, and SetMenuLeftEnabled and its siblings
        ' enable them. A later rebuild, such as InitSheet or SetResultCell(False), resets them to
        ' disabled.
        CellData.LeftMenu = New MenuItem("左寄せ")
        CellData.LeftMenu.Enabled = False

        CellData.RightMenu = New MenuItem("右寄せ")
        CellData.RightMenu.Enabled = False

        CellData.CenterMenu = New MenuItem("中央寄せ")
        CellData.CenterMenu.Enabled = False

        ' Only TextEditor and MaskEditor cells get an equalize item; for other editors the field
        ' keeps its earlier value, Nothing on a new manager.
        If TypeName = "TextEditor" OrElse TypeName = "MaskEditor" Then
            CellData.EqualizeMenu = New MenuItem("均等割り")
            CellData.EqualizeMenu.Enabled = False
        End If

        CellData.UndoMenu = New MenuItem("元に戻す(&U)")

        CellData.CutMenu = New MenuItem("切り取り(&T)")
        CellData.CopyMenu = New MenuItem("コピー(&C)")
        CellData.PasteMenu = New MenuItem("貼り付け(&P)")

        CellData.SelectAllMenu = New MenuItem("すべて選択(&A)")

        CellData.HelpMenu = New MenuItem("項目ヘルプ")

        ' A new ContextMenu is built on each call. A text or mask cell gets 15 entries: three
        ' alignment items, separator and equalize, separator and undo, separator with cut, copy
        ' and paste, separator and select-all, separator and help; other editors get 13.
        CellData.MyContext = New ContextMenu

        CellData.MyContext.MenuItems.Add(CellData.LeftMenu)
        CellData.MyContext.MenuItems.Add(CellData.RightMenu)
        CellData.MyContext.MenuItems.Add(CellData.CenterMenu)
        If TypeName = "TextEditor" OrElse TypeName = "MaskEditor" Then
            CellData.MyContext.MenuItems.Add("-")
            CellData.MyContext.MenuItems.Add(CellData.EqualizeMenu)
        End If
        CellData.MyContext.MenuItems.Add("-")
        CellData.MyContext.MenuItems.Add(CellData.UndoMenu)

        CellData.MyContext.MenuItems.Add("-")
        CellData.MyContext.MenuItems.Add(CellData.CutMenu)
        CellData.MyContext.MenuItems.Add(CellData.CopyMenu)
        CellData.MyContext.MenuItems.Add(CellData.PasteMenu)

        CellData.MyContext.MenuItems.Add("-")
        CellData.MyContext.MenuItems.Add(CellData.SelectAllMenu)

        CellData.MyContext.MenuItems.Add("-")
        CellData.MyContext.MenuItems.Add(CellData.HelpMenu)

        ' The menu is attached to the editor, not the cell, through SetContextMenu.
        Me.SetContextMenu(CellData.MyContext, MyMCell)

    End Sub

    Public Sub SetMenuLeftEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        ' GetMCellManagerData builds the menus together with a new manager, so LeftMenu exists
        ' here.
        CellData.LeftMenu.Enabled = Enabled

    End Sub

    Public Sub SetMenuRightEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        CellData.RightMenu.Enabled = Enabled

    End Sub

    Public Sub SetMenuCenterEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        CellData.CenterMenu.Enabled = Enabled

    End Sub

    Public Sub SetMenuEqualizeEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        ' Cells other than TextEditor and MaskEditor have no equalize item, so the call is ignored
        ' for them.
        If CellData.EqualizeMenu IsNot Nothing Then
            CellData.EqualizeMenu.Enabled = Enabled
        End If

    End Sub

    Public Function GetMenuLeftEnabled(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)


        Return CellData.LeftMenu.Enabled

    End Function

    Public Function GetMenuRightEnabled(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        Return CellData.RightMenu.Enabled

    End Function

    Public Function GetMenuCenterEnabled(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        Return CellData.CenterMenu.Enabled

    End Function

    Public Function GetMenuEqualizeEnabled(ByVal CellPos As MPosition) As Boolean

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        ' Only text and mask cells have an EqualizeMenu; other cells give False.
        If CellData.EqualizeMenu Is Nothing Then Return False
        Return CellData.EqualizeMenu.Enabled

    End Function

    Private Sub DisposeContextMenu(ByVal CellPos As MPosition)

        DisposeContextMenu(m_MySheet.Item(CellPos))
    End Sub

    Private Sub DisposeContextMenu(ByVal MyMCell As MCell)

        ' Cells without a manager are skipped.
        Dim CellData As MCellManager = MyMCell.Tag

        If CellData IsNot Nothing Then

            With CellData

                ' Each menu object is disposed but the fields keep their references; both callers
                ' replace them straight after through SetJalnorexContextMenu.
                If Not (.MyContext Is Nothing) Then
                    .MyContext.Dispose()
                End If
                If Not (.LeftMenu Is Nothing) Then
                    .LeftMenu.Dispose()
                End If
                If Not (.RightMenu Is Nothing) Then
                    .RightMenu.Dispose()
                End If
                If Not (.CenterMenu Is Nothing) Then
                    .CenterMenu.Dispose()
                End If
                If Not (.EqualizeMenu Is Nothing) Then
                    .EqualizeMenu.Dispose()
                End If
                If Not (.UndoMenu Is Nothing) Then
                    .UndoMenu.Dispose()
                End If

                If Not (.CutMenu Is Nothing) Then
                    .CutMenu.Dispose()
                End If

                If Not (.CopyMenu Is Nothing) Then
                    .CopyMenu.Dispose()
                End If

                If Not (.PasteMenu Is Nothing) Then
                    .PasteMenu.Dispose()
                End If

                If Not (.SelectAllMenu Is Nothing) Then
                    .SelectAllMenu.Dispose()
                End If

                If Not (.HelpMenu Is Nothing) Then
                    .HelpMenu.Dispose()
                End If

            End With
        End If

    End Sub


    ''' <summary>
    ''' Repaints the whole sheet from the managers; cells without a manager keep their colours.
    ''' </summary>
    Private Sub RefreshCellColor()

        Dim MRow As Integer, MCol As Integer, Row As Integer

        For MRow = 0 To m_MySheet.MaxMRows - 1
            For MCol = 0 To m_MyCellTemplate.MaxColumns - 1
                For Row = 0 To m_MyCellTemplate.MaxRows - 1
                    Me.SetCellColorByManager(New MPosition(MRow, MCol, Row))
                Next

            Next
        Next

    End Sub

    Private Sub SetCellColorByManager(ByVal CellPos As MPosition)
        ' Position form; the MRow index is passed on for the alternating focus colours.
        Me.SetCellColorByManager(m_MySheet.Item(CellPos), CellPos.MRow)
    End Sub

    Private Sub SetCellColorByManager(ByVal MyMCell As MCell, ByVal mRowIndex As Integer)

        Dim CellData As MCellManager

        With MyMCell

            CellData = CType(.Tag, MCellManager)

            ' A cell without a manager keeps whatever colours it has.
            If CellData Is Nothing = False Then

                ' Colour depends on LastEvent alone; IsFocus, IsError and IsOverWrite matter only
                ' through the value ClearCellStatus derived from them.
                Select Case CellData.LastEvent

                    Case ConstEventFocus

                        ' A focused result cell shows the overwrite colours when overwrite is
                        ' allowed and its base colours otherwise; this branch never gives it the
                        ' focus colours.
                        If CellData.IsResultCell Then
                            '参照行というものは消え
                            'ただ上書いているか否かのみが違う。
                            If CellData.UseOverWrite Then
                                .BackColor = Me.m_MySheet.OverWriteBackColor
                                .ForeColor = Me.m_MySheet.OverWriteForeColor
                            Else
                                .BackColor = CellData.BasicBackColor
                                .ForeColor = CellData.BasicForeColor
                            End If
                        Else
                            ' With AlterLineColor, an even MRow index takes the Odd focus colours
                            ' and an odd index the Even ones: MRow 0 uses OddFocusBackColor, MRow
                            ' 1 uses EvenFocusBackColor.
                            If Not (Me.m_MySheet.AlterLineColor) Then

                                .BackColor = Me.m_MySheet.FocusBackColor
                                .ForeColor = Me.m_MySheet.FocusForeColor
                            Else
                                If mRowIndex Mod 2 = 0 Then

                                    .BackColor = Me.m_MySheet.OddFocusBackColor
                                    .ForeColor = Me.m_MySheet.OddFocusForeColor

                                Else

                                    .BackColor = Me.m_MySheet.EvenFocusBackColor
                                    .ForeColor = Me.m_MySheet.EvenFocusForeColor

                                End If
                            End If

                        End If

                    ' Errors use a fixed red background with white text, regardless of the sheet's
                    ' colour settings.
                    Case ConstEventError

                        .BackColor = Color.FromArgb(255, 48, 48)
                        .ForeColor = Color.White

                    Case ConstEventOverWrite

                        ' Overwrite colours appear only while UseOverWrite is True; otherwise the
                        ' base pair is restored.
                        If CellData.UseOverWrite Then
                            .BackColor = Me.m_MySheet.OverWriteBackColor
                            .ForeColor = Me.m_MySheet.OverWriteForeColor
                        Else
                            .BackColor = CellData.BasicBackColor
                            .ForeColor = CellData.BasicForeColor
                        End If

                    Case ""


                        ' With no event, result cells that allow overwrite take the UseOverWrite
                        ' colours and other cells return to their base pair. A LastEvent value not
                        ' listed here leaves the colours unchanged.
                        If CellData.IsResultCell And CellData.UseOverWrite Then
                            .BackColor = Me.m_MySheet.UseOverWriteBackColor
                            .ForeColor = Me.m_MySheet.UseOverWriteForeColor
                        Else
                            .BackColor = CellData.BasicBackColor
                            .ForeColor = CellData.BasicForeColor
                        End If

                End Select

            End If

        End With

    End Sub

    ''' <summary>
    ''' True when the cell's back colour equals the sheet's. Color.Equals also compares how a colour
    ''' was made, so a named colour and the same ARGB built with FromArgb are not equal.
    ''' </summary>
    Private Function IsAlternateColor(ByVal MyMCell As MCell) As Boolean

        Dim Col1 As Color = MyMCell.BackColor
        Dim Col2 As Color = m_MySheet.BackColor

        Return Col1.Equals(Col2)

    End Function

    Public Sub SetCellBackColor(ByVal CellPos As MPosition, ByVal BackColor As Color)

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        ' Stored as the base colour so later repaints return to it; the immediate write gives way
        ' at the next SetCellColorByManager if the cell is in a focus, error or overwrite state.
        CellData.BasicBackColor = BackColor
        m_MySheet.Item(CellPos).BackColor = BackColor

    End Sub

    Public Sub SetCellForeColor(ByVal CellPos As MPosition, ByVal ForeColor As Color)

        Dim CellData As MCellManager
        CellData = GetMCellManagerData(CellPos)

        CellData.BasicForeColor = ForeColor
        m_MySheet.Item(CellPos).ForeColor = ForeColor

    End Sub

    Public Sub InitSheet()

        ' Redraw is turned off during the rebuild and restored at the end only if it had been on.
        Dim redr As Boolean = m_MySheet.Redraw

        If redr = True Then
            m_MySheet.Redraw = False
        End If

        '行の交互色
        Dim MCellColorPattern(1) As Color
        ' Two-entry pattern for MRow alternation: the sheet's odd and even colours when
        ' AlterLineColor is set, the sheet back colour twice otherwise.
        If m_MySheet.AlterLineColor Then
            MCellColorPattern(0) = m_MySheet.OddBackColor
            MCellColorPattern(1) = m_MySheet.EvenBackColor
        Else
            MCellColorPattern(0) = m_MySheet.BackColor
            MCellColorPattern(1) = m_MySheet.BackColor
        End If
        ' Alternation is switched on in both cases; without AlterLineColor both entries match, so
        ' rows look uniform.
        m_MySheet.AlternateMRowColor = True
        m_MySheet.MRowColorPattern = MCellColorPattern

        Dim tmpTextbox As TextBox = Nothing
        Dim UsinedControl As Control = Nothing
        ' Focus is parked on a hidden temporary TextBox while the cells are rebuilt, then returned
        ' to the control that had it. Only direct children of the form are searched, and
        ' Control.Focused is True only for the control holding focus itself.
        If Not m_MySheet.FindForm Is Nothing Then

            For Each Ctl As Control In m_MySheet.FindForm.Controls

                If Ctl.Focused Then

                    UsinedControl = Ctl
                    Exit For

                End If

            Next

            tmpTextbox = New TextBox

            tmpTextbox.Visible = False
            m_MySheet.FindForm.Controls.Add(tmpTextbox)
            tmpTextbox.Focus()

        End If

        ' The active cell is left first, clearing its focus state and closing any tip before the
        ' rebuild.
        If m_MySheet.ActivePosition.Row > -1 Then
            Me.CellLeaved(m_MySheet.ActivePosition)
        End If

        Dim MCol As Integer, MRow As Integer, Row As Integer
        Dim InitCell As MPosition
        For MRow = 0 To m_MySheet.MaxMRows - 1
            For Row = 0 To m_MyCellTemplate.MaxRows - 1
                For MCol = 0 To m_MyCellTemplate.MaxColumns - 1
                    InitCell = New MPosition(MRow, MCol, Row)
                    ' Existing managers are kept, so error, result, overwrite and equalize
                    ' settings survive InitSheet; only missing ones are created.
                    If m_MySheet.Item(InitCell).Tag Is Nothing Then
                        m_MySheet.Item(InitCell).Tag = SetInitCellData(InitCell)
                    End If


                    Me.SetCellColorByManager(InitCell)
                    ' The old menu objects are disposed before SetJalnorexContextMenu replaces
                    ' them with new ones.
                    Me.DisposeContextMenu(InitCell)
                    Me.SetJalnorexContextMenu(InitCell)
                    Dim InitCellData As MCellManager = DirectCast(m_MySheet.Item(InitCell).Tag, MCellManager)
                    ' A rebuilt menu lacks the overwrite item, so result cells get it back at
                    ' positions 0 and 1 with Checked restored from IsOverWrite.
                    If InitCellData.IsResultCell Then
                        InitCellData.OverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
                        InitCellData.OverWriteMenu.Enabled = InitCellData.UseOverWrite
                        InitCellData.OverWriteMenu.Checked = InitCellData.IsOverWrite
                        InitCellData.MyContext.MenuItems.Add(0, InitCellData.OverWriteMenu)
                        InitCellData.MyContext.MenuItems.Add(1, New MenuItem("-"))
                    End If
                    Me.SetCellEditorFormat(InitCell)

                Next
            Next
        Next

        ' The temporary TextBox is removed and disposed, then focus goes back to the saved
        ' control.
        If Not m_MySheet.FindForm Is Nothing Then
            m_MySheet.FindForm.Controls.Remove(tmpTextbox)
            tmpTextbox.Dispose()
            If UsinedControl IsNot Nothing Then
                UsinedControl.Focus()
            End If

        End If

        ' Function-key shortcuts are removed before the active cell is re-entered.
        Me.SetFuncKey()
        ' With the sheet focused and an active cell present, the cell is entered again, restoring
        ' its focus colours and error tip.
        If m_MySheet.Focused And m_MySheet.ActivePosition.MRow <> -1 Then
            CellEntered(m_MySheet.ActivePosition)
        End If

        If redr = True Then
            m_MySheet.Redraw = redr
        End If

    End Sub

    ''' <summary>
    ''' Light reset used by ClearData: reapplies the function-key settings and gives the active cell
    ''' a manager when any of its coordinates is not -1.
    ''' </summary>
    Public Sub InitCell()

        Me.SetFuncKey()

        If Not (m_MySheet.ActivePosition.MRow = -1 AndAlso
            m_MySheet.ActivePosition.Column = -1 AndAlso
            m_MySheet.ActivePosition.Row = -1) Then
            Me.SupplementCellData(m_MySheet.ActivePosition)
        End If

    End Sub

    ''' <summary>
    ''' Cellに従ったEditor形式をとるためのSub。Cellを作ったら必ず実行のこと
    ''' ただし、基本的に必ず予め用意したものを使う場合は、使用しなくてもよい
    ''' </summary>
    ''' <param name="CellPos">確認するセルの位置。</param>
    ''' <remarks>
    ''' DynamicComboBoxEditor
    ''' </remarks>
    Private Sub SetCellEditorFormat(ByVal CellPos As MPosition)

        SetCellEditorFormat(m_MySheet.Item(CellPos))

    End Sub

    ''' <summary>
    ''' Cellに従ったEditor形式をとるためのSub。Cellを作ったら必ず実行のこと
    ''' ただし、基本的に必ず予め用意したものを使う場合は、使用しなくてもよい
    ''' </summary>
    ''' <param name="MyMCell">確認するセル</param>
    ''' <remarks>
    ''' DynamicComboBoxEditor
    ''' </remarks>
    Private Sub SetCellEditorFormat(ByVal MyMCell As MCell)

        Dim textEd As Editors.TextEditor
        Dim mskEd As Editors.MaskEditor
        Dim numEd As Editors.NumberEditor
        Dim cmbEd As Editors.ComboBoxEditor
        Dim suCmbEd As Editors.SuperiorComboEditor
        Dim dteEd As Editors.DateEditor

        ' Spin keys are turned off for MaskEditor, NumberEditor and DateEditor, with a spin
        ' increment of 0 for number and date; TextEditor, ComboBoxEditor and SuperiorComboEditor
        ' are only assigned back.
        Select Case MyMCell.Editor.GetType.Name

            Case "TextEditor"

                textEd = DirectCast(MyMCell.Editor, Editors.TextEditor)
                MyMCell.Editor = textEd

            Case "MaskEditor"

                mskEd = DirectCast(MyMCell.Editor, Editors.MaskEditor)
                mskEd.SpinOnKeys = False
                MyMCell.Editor = mskEd

            Case "NumberEditor"

                numEd = DirectCast(MyMCell.Editor, Editors.NumberEditor)
                numEd.SpinOnKeys = False
                numEd.SpinIncrement = 0
                MyMCell.Editor = numEd

            Case "ComboBoxEditor"

                cmbEd = DirectCast(MyMCell.Editor, Editors.ComboBoxEditor)
                MyMCell.Editor = cmbEd

            Case "SuperiorComboEditor"

                suCmbEd = DirectCast(MyMCell.Editor, Editors.SuperiorComboEditor)
                MyMCell.Editor = suCmbEd


            Case "DateEditor"

                dteEd = DirectCast(MyMCell.Editor, Editors.DateEditor)
                dteEd.SpinOnKeys = False
                dteEd.SpinIncrement = 0
                'DateEditorはUseDefaultValueプロパティを設定し、DefaultValueで値を設定した場合、
                'validate()やダブルクリック時にその値を自動的に設定し、それ以後編集可能です。
                'FWではDateEditorは日付のみということで、DefaultValueに2000年1月1日を設定してあります。
                dteEd.DefaultValue = New Date(2000, 1, 1, 0, 0, 0)
                dteEd.UseDefaultValue = True

                MyMCell.Editor = dteEd

        End Select

    End Sub

    ''' <summary>
    ''' Removes the F2, F4 and F5 shortcuts when the matching sheet flags are set; nothing here adds
    ''' them back when a flag is later cleared.
    ''' </summary>
    Friend Sub SetFuncKey()

        If m_MySheet.InvaridF2 Then
            m_MySheet.Shortcuts.Remove(Keys.F2)
        End If

        If m_MySheet.InvaridF4 Then
            m_MySheet.Shortcuts.Remove(Keys.F4)
        End If

        If m_MySheet.InvaridF5 Then
            m_MySheet.Shortcuts.Remove(Keys.F5)
        End If

    End Sub
#Region " ヘルプ制御系 "


    ''' <summary>
    ''' セルのキーをもとにヘルプを表示する
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <remarks></remarks>
    Public Overridable Sub OnDisplayHelp(ByVal CellPos As MPosition)

        ' The help key is the sheet name followed directly by the cell key with no separator, so
        ' sheet "grid1" and key "Code" give "grid1Code"; ShowAutoHelp joins them with an
        ' underscore instead. A cell with an empty key shows nothing.
        If HelpController.Instance.IsItemHelp Then
            Dim strKey As String = m_MySheet.Item(CellPos).Key

            If strKey <> "" Then
                ' DirectCast throws InvalidCastException when the form is some type other than
                ' FormBase.
                HelpController.Instance.ShowItemHelpForGrid(DirectCast(m_MySheet.FindForm, FormBase), m_MySheet.Name & strKey)
            End If
        End If

    End Sub

    ''' <summary>
    ''' 初期設定されたヘルプを表示する
    ''' </summary>
    ''' <param name="HelpID"></param>
    ''' <remarks></remarks>
    Public Sub ShowCellHelp(ByVal HelpID As String)

        HelpController.Instance.ShowItemHelpForGrid(DirectCast(m_MySheet.FindForm(), FormBase), HelpID)

    End Sub


    Public Sub ShowAutoHelp(ByVal CellKey As String)
        ' One sheet-wide help entry or one per cell named sheet name, underscore, cell key; other
        ' HelpKind values show nothing.
        Select Case m_MySheet.HelpKind
            Case FwkConst.MultiRowSheetHelpKind.HelpKindOneSheetForOne
                ShowCellHelp(m_MySheet.Name)

            Case FwkConst.MultiRowSheetHelpKind.HelpKindOneCellForOne
                ShowCellHelp(m_MySheet.Name & "_" & CellKey)

        End Select

    End Sub

#End Region


#Region "     Click Event of the CELL"

    ''' <summary>
    ''' Maps a mouse point to a cell in two passes: first the MRow whose full rectangle contains the
    ''' point, then each template cell inside it. A point outside every MRow, or inside one but on
    ''' no cell, returns (-1, -1, -1).
    ''' </summary>
    Public Function GetClickedCell(ByVal e As MouseEventArgs) As MPosition

        Dim c As Integer     '列
        Dim r As Integer     '行
        Dim MR As Integer   '論理行

        Dim maxC As Integer = m_MySheet.Template.Cells.MaxColumns - 1
        Dim maxR As Integer = m_MySheet.Template.Cells.MaxRows - 1
        Dim MyRect As Rectangle
        Dim Col As MRange
        Dim inRect As Boolean = False

        '行判定
        For i As Integer = 0 To m_MySheet.MaxMRows - 1

            ' The range spans column 0 to maxC and row 0 to maxR of MRow i, the whole logical row.
            Col = New MRange(New MPosition(i, 0, 0), New MPosition(i, maxC, maxR))
            MyRect = m_MySheet.RangeToRectangle(Col)

            If MyRect.Contains(e.X, e.Y) Then
                inRect = True
                '行合わせ
                MR = i
                Exit For
            End If

        Next

        If inRect Then

            For c = 0 To m_MySheet.Template.Cells.MaxColumns - 1
                For r = 0 To m_MySheet.Template.Cells.MaxRows - 1

                    ' The function name doubles as the working variable; a hit is returned at
                    ' once.
                    GetClickedCell = New MPosition(MR, c, r)

                    If m_MySheet.PositionToRectangle(GetClickedCell).Contains(e.X, e.Y) Then
                        Return GetClickedCell
                    End If
                Next
            Next
        End If

        GetClickedCell = New MPosition(-1, -1, -1)

    End Function

    ''' <summary>
    ''' 現在のセルから次のセルの位置を返します。
    ''' </summary>
    ''' <param name="NowPos">現在のセルの位置</param>
    ''' <param name="MoveDirect">移動方向</param>
    ''' <returns>次のセルのポジション</returns>
    ''' <remarks></remarks>
    Private Function GetNextCellPosition(ByVal NowPos As MPosition, ByVal MoveDirect As JalnorexMultiSheet.Direction, ByVal IsFoward As Boolean) As MPosition

        ' Steps one cell at a time in the given direction, wrapping within and across MRows, until
        ' it reaches a cell that can take focus or comes back to the start. It returns
        ' MPosition.Empty when it has moved focus out of the sheet instead.
        Dim NextPos As MPosition  '帰り値

        ' FirstPos stops the loop when each candidate is skipped and the walk returns to the
        ' start.
        Dim FirstPos As MPosition = NowPos

        '変更した場合、無限ループブレイクのため必須
        While True

            If NowPos.IsEmpty Then

                ' With no start position, moving forward begins at the first cell (0, 0, 0).
                If IsFoward Then
                    NextPos = New MPosition(0, 0, 0)
                Else

                    NextPos = New MPosition(m_MyCellTemplate.MaxRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)

                End If

            Else

                ' Moving backward from the very first cell: with LastEnter NextControl focus
                ' leaves the sheet; otherwise the walk wraps to the last cell of the last MRow.
                If NowPos.MRow = 0 And
                    NowPos.Column = 0 And
                    NowPos.Row = 0 And
                    Not IsFoward Then

                    Dim ret As JalnorexMultiSheet.LastCellEnter = m_MySheet.LastEnter

                    Select Case ret
                        Case JalnorexMultiSheet.LastCellEnter.NextControl
                            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                            Return MPosition.Empty
                        Case Else
                            NextPos = New MPosition(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
                    End Select

                ElseIf NowPos.MRow = m_MySheet.MaxMRows - 1 And
                    NowPos.Column = m_MyCellTemplate.MaxColumns - 1 And
                    NowPos.Row = m_MyCellTemplate.MaxRows - 1 And
                    IsFoward Then

                    ' Moving forward from the last cell: AddLine appends an MRow and the walk goes
                    ' to its first cell (horizontal) or the same column and row (vertical);
                    ' NextControl leaves the sheet; TopCell wraps to (0, 0, 0).
                    Dim ret As JalnorexMultiSheet.LastCellEnter = m_MySheet.LastEnter
                    Select Case ret

                        Case JalnorexMultiSheet.LastCellEnter.AddLine '

                            '行の追加。
                            Me.AddLine()
                            If MoveDirect = JalnorexMultiSheet.Direction.Horizontal Then
                                NextPos = New MPosition(m_MySheet.MaxMRows - 1, 0, 0)
                            Else
                                NextPos = New MPosition(m_MySheet.MaxMRows - 1, NowPos.Column, NowPos.Row)
                            End If

                        Case JalnorexMultiSheet.LastCellEnter.NextControl
                            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                            Return MPosition.Empty

                        Case JalnorexMultiSheet.LastCellEnter.TopCell
                            NextPos = New MPosition(0, 0, 0)

                    End Select


                ElseIf MoveDirect = JalnorexMultiSheet.Direction.Horizontal Then

                    '行数が変わる
                    If IsFoward Then
                        ' Horizontal forward at the last column: in PageByMRow view focus leaves
                        ' the sheet; otherwise the walk goes to the next template row of the same
                        ' MRow or the first cell of the next MRow. With 3 columns and 2 rows, (0,
                        ' 2, 0) goes to (0, 0, 1) and (0, 2, 1) to (1, 0, 0).
                        If NowPos.Column >= m_MyCellTemplate.MaxColumns - 1 Then

                            'MSheetの最終行ならば終わり
                            If m_MySheet.ViewMode = MViewMode.PageByMRow Then
                                m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                                Return MPosition.Empty

                            Else


                                If NowPos.Row >= m_MyCellTemplate.MaxRows - 1 Then
                                    NextPos = New MPosition(NowPos.MRow + 1, 0, 0)
                                Else
                                    NextPos = New MPosition(NowPos.MRow, 0, NowPos.Row + 1)
                                End If
                            End If
                        Else
                            NextPos = New MPosition(NowPos.MRow, NowPos.Column + 1, NowPos.Row)
                        End If
                    Else

                        ' Horizontal backward mirrors this: (1, 0, 0) goes to (0, last column,
                        ' last row) and (1, 0, 1) to (1, last column, 0).
                        If NowPos.Column <= 0 Then

                            If m_MySheet.ViewMode = MViewMode.PageByMRow Then
                                m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                                Return MPosition.Empty
                            Else

                                If NowPos.Row <= 0 Then
                                    NextPos = New MPosition(NowPos.MRow - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
                                Else
                                    NextPos = New MPosition(NowPos.MRow, m_MyCellTemplate.MaxColumns - 1, NowPos.Row - 1)
                                End If
                            End If
                        Else
                            NextPos = New MPosition(NowPos.MRow, NowPos.Column - 1, NowPos.Row)
                        End If
                    End If

                Else        '行移動

                    ' Vertical forward keeps column and row and moves to the next MRow. From the
                    ' last MRow, PageByCell view leaves the sheet; otherwise the walk returns to
                    ' MRow 0 one column right, or to column 0 of the next template row after the
                    ' last column. With 3 MRows and 3 columns, (2, 1, 0) goes to (0, 2, 0) and (2,
                    ' 2, 0) to (0, 0, 1).
                    If IsFoward Then
                        If NowPos.MRow >= m_MySheet.MaxMRows - 1 Then

                            If m_MySheet.ViewMode = MViewMode.PageByCell Then
                                m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                                Return MPosition.Empty
                            Else

                                '変わる  - 論理行に関してではない
                                If NowPos.Column >= m_MyCellTemplate.MaxColumns - 1 Then
                                    NextPos = New MPosition(0, 0, NowPos.Row + 1)
                                Else
                                    NextPos = New MPosition(0, NowPos.Column + 1, NowPos.Row)
                                End If

                            End If
                        Else
                            NextPos = New MPosition(NowPos.MRow + 1, NowPos.Column, NowPos.Row)
                        End If
                    Else
                        ' Vertical backward mirrors this, continuing from the last MRow one column
                        ' to the left.
                        If NowPos.MRow <= 0 Then

                            If m_MySheet.ViewMode = MViewMode.PageByCell Then
                                m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                                Return MPosition.Empty
                            Else

                                '変わる
                                If NowPos.Column <= 0 Then
                                    NextPos = New MPosition(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, NowPos.Row - 1)
                                Else
                                    NextPos = New MPosition(m_MySheet.MaxMRows - 1, NowPos.Column - 1, NowPos.Row)
                                End If

                            End If
                        Else
                            NextPos = New MPosition(NowPos.MRow - 1, NowPos.Column, NowPos.Row)
                        End If

                    End If

                End If
            End If


            '無限ループをブレイク。
            If NextPos.Column = FirstPos.Column And NextPos.MRow = FirstPos.MRow And NextPos.Row = FirstPos.Row Then
                ' Coming back to the start cell returns it unchanged, so a sheet with no focusable
                ' cell does not loop forever.
                Return NextPos
            End If

            Dim nextCell As MCell = m_MySheet.Item(NextPos.MRow, NextPos.Column, NextPos.Row)

            'Enter制御での活性セルは選択する。
            'ロックされている場合、FocusすらControlされない
            If nextCell.CanActivate = False Or
                nextCell.Enabled = False Or
                m_MySheet.GetMRow(NextPos.MRow).Hidden Or
                TypeOf nextCell.Editor Is Editors.LabelEditor Or
                TypeOf nextCell.Editor Is Editors.LinkLabelEditor Or
                TypeOf nextCell.Editor Is Editors.ImageEditor Or
                TypeOf nextCell.Editor Is Editors.ProgressBarEditor Then

                ' Skipped: cells that cannot activate, disabled cells, cells in hidden MRows and
                ' display-only editors (label, link label, image, progress bar). The walk
                ' continues from the skipped cell.
                NowPos = NextPos
            Else

                Return NextPos

            End If

        End While

    End Function

    ''' <summary>
    ''' セル内にCellData管理下のセルがあるならばTrue。なければFalse。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsExistActiveCell() As Boolean

        ' Returns True at the first cell that can activate; a sheet with no MRows gives False.
        For MRow As Integer = 0 To m_MySheet.MaxMRows - 1
            For MCol As Integer = 0 To Me.m_MyCellTemplate.MaxColumns - 1
                For Row As Integer = 0 To Me.m_MyCellTemplate.MaxRows - 1

                    If m_MySheet.Item(MRow, MCol, Row).CanActivate Then
                        Return True
                    End If

                Next
            Next
        Next

        Return False

    End Function

    ''' <summary>
    ''' セル結合されたセルの左上にないのか見る
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <returns></returns>
    ''' <remarks>もしセル結合があれば、左上の座標をとる</remarks>
    Private Function IsMargedUnTopLeftCell(ByVal CellPos As MPosition) As Boolean

        ' Merged ranges come from the template, so only column and row are compared and the MRow
        ' is ignored. An empty array gives UBound -1 and the loop does not run.
        Dim MC As TRange() = m_MyCellTemplate.GetMergedRanges()

        For i As Integer = 0 To UBound(MC)
            If (CellPos.Row >= MC(i).TopRow And
                CellPos.Column >= MC(i).LeftColumn And
                CellPos.Row <= MC(i).BottomRow And
                CellPos.Column <= MC(i).RightColumn) Then

                ' For a range covering rows 0-1 and columns 2-3, (row 0, column 2) is its top-left
                ' and gives False, (row 1, column 3) gives True, and (row 0, column 4) lies
                ' outside and moves on to the next range.
                If CellPos.Row = MC(i).TopRow And
                    CellPos.Column = MC(i).LeftColumn Then
                    Return False
                Else
                    Return True

                End If
            End If
        Next

        Return False

    End Function

#End Region

#Region "      行制御"

    ''' <summary>
    ''' 行追加を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddLine()

        'EscでActiveCellをもとに戻す為、処理予め確定
        m_MySheet.KeyAction(MKeyAction.Escape)

        ' Any pending edit is settled with Escape first, then Redraw is suspended while the row
        ' count grows.
        Dim mR As Boolean = m_MySheet.Redraw

        If mR Then
            m_MySheet.Redraw = False
        End If

        ' Raising MaxMRows creates the row; MRowAdded then builds its managers, colours and menus,
        ' and sets up the whole sheet when this is the first row.
        m_MySheet.MaxMRows = m_MySheet.MaxMRows + 1
        Me.MRowAdded()


        'EscでActiveCellをもとに戻す為の処理、ON
        m_MySheet.KeyAction(MKeyAction.Enter)

        If mR Then
            m_MySheet.Redraw = mR
        End If

    End Sub

    ''' <summary>
    ''' 行挿入を行う
    ''' </summary>
    ''' <param name="RowIndex">追加するインデックス</param>
    ''' <remarks></remarks>
    Public Sub InsertLine(ByVal RowIndex As Integer)

        ' Valid indices are 0 to MaxMRows - 1, so inserting after the last row is not possible
        ' here and AddLine covers that case. An empty sheet rejects every index.
        If RowIndex < 0 Or RowIndex >= m_MySheet.MaxMRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        '行単位処理内部でなされるが、保持しておくこと
        Dim mR As Boolean = m_MySheet.Redraw

        If mR Then
            m_MySheet.Redraw = False
        End If

        'EscでActiveCellをもとに戻す為、処理予め確定
        m_MySheet.KeyAction(MKeyAction.Escape)


        Me.m_MySheet.InsertMRow(RowIndex, False)
        ' The inserted MRow at RowIndex gets fresh managers, colours, editor formats and menus.
        MRowInserted(RowIndex, 1)

        'EscでActiveCellをもとに戻す為の処理、ON
        m_MySheet.KeyAction(MKeyAction.Enter)

        If mR Then
            m_MySheet.Redraw = mR
        End If


    End Sub

    ''' <summary>
    ''' 行削除を行う
    ''' </summary>
    ''' <param name="RowIndex">削除する行Index</param>
    ''' <remarks></remarks>
    Public Sub DeleteLine(ByVal RowIndex As Integer)

        ' Same index check as InsertLine; an out-of-range index throws before Redraw is touched.
        If RowIndex < 0 Or RowIndex >= m_MySheet.MaxMRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        '行単位処理内部でなされるが、保持しておくこと
        Dim mR As Boolean = m_MySheet.Redraw

        If mR Then
            m_MySheet.Redraw = False
        End If

        'EscでActiveCellをもとに戻す為、処理予め確定
        m_MySheet.KeyAction(MKeyAction.Escape)

        Me.m_MySheet.RemoveMRow(RowIndex, False)
        MRowRemoved(RowIndex, 1)

        'EscでActiveCellをもとに戻す為の処理、ON
        m_MySheet.KeyAction(MKeyAction.Enter)

        If mR Then
            m_MySheet.Redraw = mR
        End If

    End Sub

    ''' <summary>
    ''' 行のコピーを行う
    ''' </summary>
    ''' <param name="SourceMRow">コピー元行インデックス</param>
    ''' <param name="TargetMRow">コピー先行インデックス</param>
    ''' <remarks>上書きコピー</remarks>
    Public Sub CopyLine(ByVal SourceMRow As Integer, ByVal TargetMRow As Integer)

        ' Both indices must lie in 0 to MaxMRows - 1.
        If SourceMRow < 0 Or TargetMRow < 0 Or
            SourceMRow >= m_MySheet.MaxMRows Or
            TargetMRow >= m_MySheet.MaxMRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim mR As Boolean = m_MySheet.Redraw

        If mR Then
            m_MySheet.Redraw = False
        End If

        'EscでActiveCellをもとに戻す為、処理予め確定
        m_MySheet.KeyAction(MKeyAction.Escape)

        ' The range covers the whole source MRow; SourceMPos is the top-left of the target MRow,
        ' where the copy lands.
        Dim SourceMRange As MRange = New MRange(SourceMRow, 0, 0, SourceMRow, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
        Dim SourceMPos As New MPosition(TargetMRow, 0, 0)

        ' The sheet copy moves cell contents; managers, menus and colours are then copied cell by
        ' cell through CopyCellManager.
        m_MySheet.Copy(SourceMRange, SourceMPos)

        '該当論理行の全セルに対して行う
        For MCol As Integer = 0 To m_MyCellTemplate.MaxColumns - 1
            For Row As Integer = 0 To m_MyCellTemplate.MaxRows - 1

                ' Each target cell receives the source cell's state and is repainted.
                Me.CopyCellManager(New MPosition(SourceMRow, MCol, Row), New MPosition(TargetMRow, MCol, Row))
                Me.SetCellColorByManager(New MPosition(TargetMRow, MCol, Row))

            Next
        Next

        'EscでActiveCellをもとに戻す為の処理、ON
        m_MySheet.KeyAction(MKeyAction.Enter)

        If mR Then
            m_MySheet.Redraw = mR
        End If

    End Sub

#End Region

#Region "        SET,GET　DBVALUE"

    ''' <summary>
    ''' DBの値をMultiRowSheetExに設定する処理。
    ''' </summary>
    ''' <param name="CellPos">セット先のMultiRowSheetExセル</param>
    ''' <param name="Value">DB取得値(NOT Value.IsNothing)</param>
    ''' <remarks>CellPosを元に、DataSourceより
    ''' DB取得値をマスタセルに設定する処理</remarks>
    Public Sub SetDBValue(ByVal CellPos As MPosition, ByVal Value As Object)

        ' Writes a database value by position; DBNull clears the cell.
        SetDBValue(m_MySheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row), CellPos.MRow, Value)

    End Sub

    ''' <summary>
    ''' 論理行をまたぐセル結合でのデータの設定を行う。
    ''' </summary>
    ''' <param name="mRowIndex">対象の論理行</param>
    ''' <param name="cellKey">対象のセルのキー名</param>
    ''' <param name="Value">セットする値</param>
    ''' <remarks></remarks>
    Public Sub SetDBValue(ByVal mRowIndex As Integer, _
                          ByVal cellKey As String, _
                          ByVal Value As Object)

        SetDBValue(m_MySheet.Item(mRowIndex, cellKey), mRowIndex, Value)

    End Sub

    Private Sub SetDBValue(ByVal MyMCell As MCell, ByVal mRowIndex As Integer, _
                           ByVal Value As Object)

        ' Fetched so the cell has a manager before its value changes.
        Dim CellData As MCellManager = GetMCellManagerData(MyMCell, mRowIndex)
        Dim EditorObj As Editors.GridEditor = MyMCell.Editor
        ' Editor type is decided by simple type name.
        Dim TypeName As String = EditorObj.GetType.Name

        '※CellValueの設定だけはMyMCell.Value = Valueとし、
        '決してEditorにはSetさせない。
        If TypeName = "TextEditor" OrElse TypeName = "MaskEditor" Then

            ' Text and mask cells take the value as Text, with DBNull clearing it.
            If Value Is System.DBNull.Value Then
                MyMCell.Text = Nothing
            Else

                'キャストしないと、数値を設定するとマスクが消えてしまう。
                MyMCell.Text = CType(Value, String)

            End If

        ElseIf TypeName = "NumberEditor" Then
            ' Number cells take the raw value; DBNull becomes Nothing.
            If Value Is System.DBNull.Value Then
                MyMCell.Value = Nothing
            Else
                MyMCell.Value = Value
            End If
        ElseIf TypeName = "DateEditor" Then
            ' Date cells accept only Date values, wrapped in DateTimeEx; any other value,
            ' including a String holding a date, clears the cell.
            If TypeOf Value Is System.DBNull Then
                MyMCell.Value = Nothing
            ElseIf TypeOf Value Is Date Then
                MyMCell.Value = New GrapeCity.Win.Input.DateTimeEx(CType(Value, Date))
            Else
                MyMCell.Value = Nothing
            End If
        Else
            ' Other editors take the raw value; DBNull becomes Nothing.
            If Value Is System.DBNull.Value Then
                MyMCell.Value = Nothing
            Else
                MyMCell.Value = Value
            End If
        End If

    End Sub


    Public Function GetDBValue(ByVal CellPos As MPosition) As Object

        ' Reads the value back for storage by position.
        Return GetDBValue(m_MySheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row), CellPos.MRow)

    End Function

    ''' <summary>
    ''' 論理行をまたぐセル結合でのデータの取得を行う。
    ''' </summary>
    ''' <param name="mRowIndex">対象の論理行</param>
    ''' <param name="cellKey">対象のセルのキー名</param>
    ''' <returns>取得データ</returns>
    ''' <remarks></remarks>
    Public Function GetDBValue(ByVal mRowIndex As Integer, _
                               ByVal cellKey As String) As Object

        Return GetDBValue(m_MySheet.Item(mRowIndex, cellKey), mRowIndex)

    End Function


    ''' <summary>
    ''' CollIn後の実際のDataSource値を取得するProperty
    ''' </summary>
    ''' <param name="MyMCell"></param>
    ''' <returns>DataSource値</returns>
    ''' <remarks></remarks>
    Private Function GetDBValue(ByVal MyMCell As MCell, ByVal mRowIndex As Integer) As Object

        Dim CellData As MCellManager = GetMCellManagerData(MyMCell, mRowIndex)
        Dim EditorObj As Editors.GridEditor = MyMCell.Editor


        ' TextEditor cells return Text, with spaces removed when equalize is on; an empty cell
        ' gives its Text rather than DBNull.
        If EditorObj.GetType.Name = "TextEditor" Then
            If Me.IsEqualizeText(MyMCell, mRowIndex) Then
                GetDBValue = Strings.RemoveSpace(MyMCell.Text)
            Else
                GetDBValue = MyMCell.Text
            End If

        ElseIf EditorObj.GetType.Name = "MaskEditor" Then

            ' MaskEditor cells return Text when the cell's substitute flag is set, otherwise Value
            ' with Nothing mapped to DBNull.
            If Me.IsCellSubstituteTextEditor(MyMCell, mRowIndex) Then

                If Me.IsEqualizeText(MyMCell, mRowIndex) Then
                    GetDBValue = Strings.RemoveSpace(MyMCell.Text)
                Else
                    GetDBValue = MyMCell.Text
                End If

            Else

                If MyMCell.Value Is Nothing Then
                    GetDBValue = System.DBNull.Value
                Else
                    GetDBValue = MyMCell.Value
                End If

            End If

        Else
            ' Other editors return Value with Nothing mapped to DBNull, so a value written by
            ' SetDBValue as DBNull reads back as DBNull.
            If MyMCell.Value Is Nothing Then
                GetDBValue = System.DBNull.Value
            Else
                GetDBValue = MyMCell.Value
            End If
        End If

    End Function

#End Region

#Region "        GET,SET CalculateValue"
    ''' <summary>
    ''' Calculation値をMultiRowSheetExに設定する処理
    ''' </summary>
    ''' <param name="CellPos">セット先のMultiRowSheetExセル</param>
    ''' <param name="Value">Calculate値(Decimal型なので以外はキャスト)</param>
    ''' <remarks>CellPosを元に、DataSource値に必要なCalculate値を格納する際の処理</remarks>
    Public Sub SetCalculateValue(ByVal CellPos As MPosition, ByVal Value As Decimal)

        ' Writes a Decimal straight into Value, whatever the editor.
        SetCalculateValue(m_MySheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row), CellPos.MRow, Value)

    End Sub

    ''' <summary>
    ''' 論理行をまたぐセル結合でのCalculate値格納処理を行う。
    ''' </summary>
    ''' <param name="mRowIndex">論理行</param>
    ''' <param name="cellKey">対象のキー</param>
    ''' <param name="Value">DB取得値</param>
    ''' <remarks></remarks>
    Public Sub SetCalculateValue(ByVal mRowIndex As Integer, _
                                 ByVal cellKey As String, _
                                 ByVal Value As Decimal)

        SetCalculateValue(m_MySheet.Item(mRowIndex, cellKey), mRowIndex, Value)

    End Sub

    Private Sub SetCalculateValue(ByVal MyMCell As MCell, ByVal mRowIndex As Integer, _
                                  ByVal Value As Decimal)

        ' The manager lookup only makes sure the cell is initialised; the value goes into
        ' MyMCell.Value unchanged.
        Dim CellData As MCellManager = GetMCellManagerData(MyMCell, mRowIndex)
        Dim EditorObj As Editors.GridEditor = MyMCell.Editor

        '※CellValueの設定だけはMyMCell.Value = Valueとする。
        MyMCell.Value = Value

    End Sub

    ''' <summary>
    ''' CollIn後の実際のDataSource値に必要な値を取得するProperty
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <returns>DataSource値(Decimal)</returns>
    ''' <remarks></remarks>
    Public Function GetCalculateValue(ByVal CellPos As MPosition) As Decimal

        Return GetCalculateValue(m_MySheet.Item(CellPos), CellPos.MRow)

    End Function

    ''' <summary>
    ''' 論理行をまたぐセル結合でのVALUE取得を行う
    ''' </summary>
    ''' <param name="mRowIndex">対象の論理行</param>
    ''' <param name="cellKey">対象のキー</param>
    ''' <returns>Decimal型の値</returns>
    ''' <remarks></remarks>
    Public Function GetCalculateValue(ByVal mRowIndex As Integer, _
                                      ByVal cellKey As String) As Decimal

        Return GetCalculateValue(m_MySheet.Item(mRowIndex, cellKey), mRowIndex)

    End Function

    Private Function GetCalculateValue(ByVal MyMCell As MCell, ByVal mRowIndex As Integer) As Decimal

        Dim CellData As MCellManager = GetMCellManagerData(MyMCell, mRowIndex)
        Dim EditorObj As Editors.GridEditor = MyMCell.Editor

        ' Nothing reads as zero; other values go through CDec, which throws InvalidCastException
        ' for text that is not a number.
        If MyMCell.Value Is Nothing Then
            Return Decimal.Zero
        Else
            Return CDec(MyMCell.Value)
        End If

    End Function

#End Region

#Region "        SCROLL 関係"

    Public Sub PageScroll(ByVal IsFoward As Boolean)

        ' Scrolls by one page of MRows, the page size being BottomRight.MRow minus TopLeft.MRow.
        Dim TopLeft As MPosition = m_MySheet.TopLeft
        Dim BottomRight As MPosition = m_MySheet.BottomRight

        ' Nothing happens when the visible area is a single row of a single MRow.
        If TopLeft.MRow = BottomRight.MRow And
            TopLeft.Row = BottomRight.Row Then
            Exit Sub        'スキップ条件
        End If

        Dim BeforeRedraw As Boolean = m_MySheet.Redraw

        If BeforeRedraw Then
            'スクリーンのちらつきを避ける
            m_MySheet.Redraw = False
        End If

        Dim NextMRow As Integer
        Dim TempMRow As Integer

        ' Forward: the old bottom MRow becomes the new top, clamped so the last page ends on the
        ' last MRow. With 20 MRows, top 5 and bottom 9 give a span of 4 and a new top of 9; with
        ' top 14 and bottom 18, 18 + 4 exceeds 19, so the new top is 15.
        If IsFoward Then
            'スキップ条件
            If BottomRight.MRow >= m_MySheet.MaxMRows - 1 Then
                m_MySheet.Redraw = BeforeRedraw
                Exit Sub        'スキップ条件
            End If

            NextMRow = BottomRight.MRow     '可視中最終行を一旦退避
            If NextMRow + (BottomRight.MRow - TopLeft.MRow) > m_MySheet.MaxMRows - 1 Then   '表示行単位で動かしている
                NextMRow = m_MySheet.MaxMRows - 1 - (BottomRight.MRow - TopLeft.MRow)
            End If
            ' The column is kept and the template row reset to 0.
            m_MySheet.TopLeft = New MPosition(NextMRow, TopLeft.Column, 0)
        Else
            'スキップ条件
            If BottomRight.MRow = 0 Then
                m_MySheet.Redraw = BeforeRedraw
                Exit Sub        'スキップ条件
            End If
            ' Backward: the top moves up by the span but not below 0; top 5 and bottom 9 give a
            ' new top of 1, top 2 and bottom 6 give 0.
            TempMRow = (TopLeft.MRow - (BottomRight.MRow - TopLeft.MRow))
            If TempMRow <= 0 Then
                TempMRow = 0
            End If
            m_MySheet.TopLeft = New MPosition(TempMRow, TopLeft.Column, 0)
        End If

        'keyActionはスクロールを行ってもイベントを呼んでくれない

        If BeforeRedraw Then
            'スクリーンのちらつきを避ける
            m_MySheet.Redraw = BeforeRedraw
        End If
    End Sub

#End Region

    ''' <summary>
    ''' MultiRowSheetExを初期状態に戻す
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData()

        ' An empty sheet is left as it is.
        If Me.m_MySheet.MaxMRows > 0 Then

            Dim mR As Boolean = m_MySheet.Redraw

            If mR Then
                m_MySheet.Redraw = False
            End If

            ' All MRows are removed in one call, then the active cell, if any, is given a manager
            ' again.
            Me.m_MySheet.RemoveMRow(0, m_MySheet.MaxMRows, False)
            Me.InitCell()

            If mR Then
                m_MySheet.Redraw = mR
            End If

        End If

    End Sub

#Region "        セルエラー制御"

    ''' <summary>
    ''' エラーセルの設定を行います
    ''' </summary>
    ''' <param name="ErrCellPos">制御下にあるエラーセルの位置</param>
    ''' <remarks></remarks>
    Public Sub SetCellError(ByVal ErrCellPos As MPosition)

        ' No effect on a cell already in error. LastEvent becomes Error even on the focused cell,
        ' so the error colour replaces the focus colour at once.
        If Not Me.IsCellError(ErrCellPos) Then
            Dim CellData As MCellManager = Me.GetMCellManagerData(ErrCellPos)
            CellData.IsError = True
            CellData.LastEvent = ConstEventError
            Me.SetCellColorByManager(ErrCellPos)

        End If

    End Sub

    ''' <summary>
    ''' エラーの設定を行います。ヒント用文言つき
    ''' </summary>
    ''' <param name="ErrCellPos"></param>
    ''' <param name="ErrorCaption"></param>
    ''' <param name="ErrorText"></param>
    ''' <remarks></remarks>
    Public Sub SetCellError(ByVal ErrCellPos As MPosition, _
            ByVal ErrorCaption As String, _
            ByVal ErrorText As String)

        ' The plain overload marks and paints the cell first, then the tip data is replaced. An
        ' empty caption leaves an empty tip, and CellEntered shows nothing for it.
        Me.SetCellError(ErrCellPos)
        Dim CellData As MCellManager = Me.GetMCellManagerData(ErrCellPos)
        With CellData

            ' A previous tip host control is removed from the sheet and disposed before the new
            ' tip data is stored.
            If .ErrorInfo.TipControl IsNot Nothing Then
                Me.m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
                .ErrorInfo.TipControl.Dispose()
            End If
            .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            .ErrorInfo.TipControl = Nothing

            If ErrorCaption <> "" Then
                With .ErrorInfo.CellTip
                    .Caption = ErrorCaption
                    .Text = ErrorText
                    .Icon = GrapeCity.Win.Input.IconType.WarningInfo
                End With
            End If

        End With

        SetCellColorByManager(ErrCellPos)

    End Sub

    Public Sub ClearCellError(ByVal ErrCellPos As MPosition)

        Dim CellData As MCellManager = Me.GetMCellManagerData(ErrCellPos)
        With CellData

            ' Recomputes LastEvent without the error, so the cell falls back to focus, overwrite
            ' or base colours.
            Me.ClearCellStatus(CellData, ConstEventError)
            .ErrorInfo.CellTip.Caption = ""
            .ErrorInfo.CellTip.Text = ""
            Me.m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
            If .ErrorInfo.TipControl IsNot Nothing Then
                .ErrorInfo.TipControl.Dispose()
            End If

        End With

        Me.SetCellColorByManager(ErrCellPos)

    End Sub

    Public Sub ShowTip(ByVal ErrCellPos As MPosition)

        Dim CellData As MCellManager = Me.GetMCellManagerData(ErrCellPos)
        With CellData

            ' Without a caption there is nothing to show.
            If .ErrorInfo.CellTip.Caption = "" Then
                Exit Sub
            End If

            '対象となるセルの情報取得
            Dim MyRectangle As Rectangle = m_MySheet.PositionToRectangle(ErrCellPos)
            'ボタンの表示左上をセルの位置へ移動
            Dim ToolTipLocation As Point = New Point((MyRectangle.Left + MyRectangle.Right) \ 2, MyRectangle.Bottom - 1)

            ' An earlier host control is removed and disposed, so each call creates a fresh one.
            If .ErrorInfo.TipControl IsNot Nothing Then
                Me.m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
                .ErrorInfo.TipControl.Dispose()
                .ErrorInfo.TipControl = Nothing
            End If

            ' The tip is hosted by a disabled 1 x 1 editor placed at the middle of the cell's
            ' bottom edge; a cell rectangle with Left 100, Right 160 and Bottom 40 puts it at
            ' (130, 39). After ShowTip it is shrunk to 0 x 0.
            .ErrorInfo.TipControl = New JalnorexTextEditor

            Me.m_MySheet.Controls.Add(.ErrorInfo.TipControl)

            With .ErrorInfo.TipControl
                .Size = New Size(1, 1)
                .Location = ToolTipLocation
                .Enabled = False

                .TipInfo = CellData.ErrorInfo.CellTip
                .ShowTip()
                .Size = New Size(0, 0)

            End With
        End With


    End Sub

    ''' <summary>
    ''' Closes the tip but keeps the host control; ShowTip replaces it next time.
    ''' </summary>
    Public Sub CloseTip(ByVal ErrCellPos As MPosition)

        Dim CellData As MCellManager = Me.GetMCellManagerData(ErrCellPos)
        With CellData
            If Not (.ErrorInfo.TipControl Is Nothing) Then
                .ErrorInfo.TipControl.CloseTip()
            End If
        End With

    End Sub

    Public Function IsCellError(ByVal ErrCellPos As MPosition) As Boolean

        Dim CellData As MCellManager = Me.GetMCellManagerData(ErrCellPos)

        Return CellData.IsError

    End Function

#End Region


    ''' <summary>
    ''' シートのキーダウンイベントの動作チェック
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub OnKeyDown(ByVal e As Windows.Forms.KeyEventArgs)

        ' Backward only when Shift is the sole modifier: Shift+Tab moves back, while
        ' Ctrl+Shift+Tab counts as forward.
        Dim IsFoward As Boolean = (e.Modifiers <> Keys.Shift)

        ' With no active cell, the key moves focus to the next or previous control.
        If m_MySheet.ActivePosition.MRow < 0 Then
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
        ElseIf (e.KeyCode = Keys.Return And m_IsFocusMoveOnEnter) Or (e.KeyCode = Keys.Tab And m_IsCellMoveOnTab) Then

            ' Return moves within the sheet when IsFocusMoveOnEnter is set, Tab when
            ' IsCellMoveOnTab is set.
            Dim nextPos As MPosition = GetNextCellPosition(m_MySheet.ActivePosition, m_MySheet.EnterMoveDirection, IsFoward)

            ' An empty result means GetNextCellPosition already passed focus out of the sheet, and
            ' the key is then left unhandled.
            If nextPos.IsEmpty = False Then
                e.Handled = True
                m_MySheet.ActivePosition = nextPos
            End If
        ElseIf e.KeyCode = Keys.Tab And m_IsCellMoveOnTab = False Then
            ' Tab with IsCellMoveOnTab off leaves the sheet.
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)

        End If

    End Sub

    ''' <summary>
    ''' Reports whether the active cell's drop-down is open for combo, date, text and number
    ''' editors; other editors, or no active cell, give False.
    ''' </summary>
    Public Function IsComboDropDown() As Boolean

        Dim pos As MPosition = m_MySheet.ActivePosition

        If pos.MRow = -1 Then
            Return False
        End If

        Dim cell As MCell = m_MySheet.ActiveCell
        Dim cellEd As Editors.GridEditor = cell.Editor
        Dim typeStr As String = cellEd.GetType.Name

        Select Case typeStr
            Case "ComboBoxEditor"
                Dim CB As Editors.ComboBoxEditor = DirectCast(cellEd, Editors.ComboBoxEditor)
                Return CB.DropDown
            Case "SuperiorComboEditor"
                Dim CB As Editors.SuperiorComboEditor = DirectCast(cellEd, Editors.SuperiorComboEditor)
                Return CB.DropDown
            Case "DateEditor"
                Dim CB As Editors.DateEditor = DirectCast(cellEd, Editors.DateEditor)
                Return CB.DropDown
            Case "TextEditor"
                Dim CB As Editors.TextEditor = DirectCast(cellEd, Editors.TextEditor)
                Return CB.DropDown
            Case "NumberEditor"
                Dim CB As Editors.NumberEditor = DirectCast(cellEd, Editors.NumberEditor)
                Return CB.DropDown
            Case Else
                Return False

        End Select

    End Function

    Friend Sub EnterEditProcess()

        ' Indexing the sheet with a position returns the cell; a cell with no manager is ignored.
        Dim CellData As MCellManager = DirectCast(m_MySheet(m_MySheet.ActivePosition).Tag, MCellManager)

        If CellData IsNot Nothing Then

            If CellData.IsSelectAll Then

                Dim myCell As MCell = m_MySheet.ActiveCell

                ' Only NumberEditor cells select their contents here, and only when IsSelectAll is
                ' set.
                If myCell.Editor.GetType.Name = "NumberEditor" Then
                    Dim numED As Editors.NumberEditor = DirectCast(myCell.Editor, Editors.NumberEditor)
                    numED.SelectAll()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' CellNotifyイベントが来たとき制御を行う
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub CellNotifyProcess(ByVal e As MCellNotifyEventArgs)
        ' A value change, by the user or by code, clears an error on that cell.
        If e.Name = CellNotifyEvents.ValueChanged Or _
            e.Name = CellNotifyEvents.ValueChangedProgrammatically Then

            If IsCellError(e.Position) Then
                Me.ClearCellError(e.Position)

            End If
        End If


        Dim cell As MCell
        ' The active cell is read through ActiveCell, other positions through Item.
        If e.Position.Equals(m_MySheet.ActivePosition) Then
            cell = m_MySheet.ActiveCell
        Else
            cell = m_MySheet.Item(e.Position.MRow, _
                                  e.Position.Column, _
                                  e.Position.Row)

        End If

        ' Combo input is limited in Shift_JIS bytes when LengthAsByte is set, full-width
        ' characters counting 2. With MaxLength 4, three full-width characters (6 bytes) are cut
        ' back with Strings.MidB2 and the caret is moved to 4.
        If cell.Editor.GetType.Name = "ComboBoxEditor" AndAlso _
            e.Name = CellNotifyEvents.ValueChanged Then
            Dim CmbEd As Editors.ComboBoxEditor = DirectCast(cell.Editor, Editors.ComboBoxEditor)

            If CmbEd.LengthAsByte AndAlso CmbEd.MaxLength > 0 Then
                Dim byteLength As Integer
                Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_Jis")
                Dim testStr As String = cell.Text
                byteLength = enc.GetByteCount(testStr)
                If byteLength > CmbEd.MaxLength Then
                    cell.Text = Strings.MidB2(cell.Text, 1, CmbEd.MaxLength).Value
                    CmbEd.SelectionStart = CmbEd.MaxLength
                    Exit Sub
                End If
            End If

        ElseIf cell.Editor.GetType.Name = "MaskEditor" AndAlso _
        e.Name = CellNotifyEvents.ValueChanged AndAlso m_IsSubstituteTextEditor Then
            ' Mask input is limited in Shift_JIS bytes to the width summed from the pattern, as in
            ' SetEqualizeCell, but only while the controller-wide substitute flag is on; the caret
            ' position is saved and restored around the cut.
            Dim maskEd As Editors.MaskEditor = DirectCast(cell.Editor, Editors.MaskEditor)
            Dim msEl As Integer = 0
            Dim mstr() As String = maskEd.Format.Pattern.Split("}")
            Dim commaIndex As Integer
            For Each str As String In mstr
                commaIndex = str.IndexOf(",")
                If commaIndex > 0 Then

                    'SplitされたものからMaxLengthを取得する。
                    msEl += NullReplace.NInt(str.Remove(0, commaIndex + 1))

                End If

            Next

            ' A pattern with no width pieces sums to 0 and is not limited.
            If msEl > 0 Then
                Dim byteLength As Integer
                Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_Jis")
                Dim testStr As String = cell.Text
                byteLength = enc.GetByteCount(testStr)
                If byteLength > msEl Then
                    Dim pos As Integer = maskEd.SelectionStart
                    cell.Text = Strings.MidB2(cell.Text, 1, msEl).Value
                    maskEd.SelectionStart = pos
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears an error as soon as the cell's value changes.
    ''' </summary>
    Friend Sub ValueChangedProcess(ByVal e As MCellValueChangedEventArgs)

        If IsCellError(e.Position) Then
            Me.ClearCellError(e.Position)

        End If
    End Sub


    ''' <summary>
    ''' コントロールの初期化メソッドです。
    ''' このメソッドは変更しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Friend Sub InitializeComponent()
        Dim apperd As New Infragistics.Win.Appearance()
        Me.guideTipLabel = New JalnorexLabel()
        apperd.TextVAlign = Infragistics.Win.VAlign.Middle
        Me.guideTipLabel.Appearance = apperd
        Me.guideTipLabel.AutoSize = True
        Me.guideTipLabel.BackColor = System.Drawing.SystemColors.Info
        Me.guideTipLabel.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.guideTipLabel.Location = New System.Drawing.Point(16, 48)
        Me.guideTipLabel.Name = "guideTipLabel"
        Me.guideTipLabel.Size = New System.Drawing.Size(2, 2)
        Me.guideTipLabel.TabIndex = 1
        Me.guideTipLabel.Visible = False
    End Sub


    ''' <summary>
    ''' マウスオーバー時処理
    ''' </summary>
    ''' <param name="mx">マウスx座標</param>
    ''' <returns>テキスト色</returns>
    Private Function GetMouseOveredZone(ByVal mx As Integer, ByVal my As Integer) As String

        ' Finds the cell under the pointer and returns an encoded MRow, column, row and text
        ' string when the text overflows the cell, or an empty string otherwise. The Graphics on
        ' the sheet handle measures the text.
        Dim g As Graphics = Graphics.FromHwnd(Me.m_MySheet.Handle)
        Dim RangeList As TRange()
        Dim RangeData As TRange = Nothing
        Dim r As Integer
        Dim ReturnData As String = String.Empty
        Dim MultiLineFlag As Boolean = False
        Dim MultiLineHight As Integer
        Dim ToolDummy As Editors.TextEditor
        Dim strMushi As New StringFormat
        Dim strMushiHight As Single

        RangeList = Nothing
        MultiLineHight = 0

        ' On an exception the message is logged and the function ends without a Return, which
        ' gives Nothing.
        Try

            '行ヘッダーの行数を取得する
            If Me.m_MySheet.MaxMRows < 0 Then
                '行が無い場合は何もしない
                Return String.Empty
            End If

            Dim columnCnt As Integer = Me.m_MySheet.MaxColumns       'セルの列数を取得
            Dim rowCnt As Integer = Me.m_MySheet.GetMRow(0).MaxRows   'セルの行数を取得
            Dim ln As Integer = Me.m_MySheet.MaxMRows       'セルの論理行数
            Dim ch As Integer = Me.m_MySheet.ColumnHeaders.MaxRows      '列ヘッダーの行数

            'クリックしたXY座標がどの論理行にあるかを調べる
            '列ヘッダーの行分の高さを取得
            Dim chHeight As Integer = 0
            For i As Integer = 0 To ch - 1
                chHeight += Me.m_MySheet.ColumnHeaders.GetRowHeight(i)
            Next

            'セル一行の高さを取得
            Dim rHeight As Integer = 0
            Dim r_Height As Integer = 0
            ' One MRow's height is the sum of the template row heights of MRow 0, so MRows are
            ' taken as equally tall.
            For i As Integer = 0 To rowCnt - 1
                r_Height = Me.m_MySheet.GetMRow(0).GetRowHeight(i)
                rHeight += r_Height
            Next
            'クリックしたY座標からクリックした座標の上に有るセルの行数を（抜けている分を）取得する
            Dim DepartureCell As Integer = Me.m_MySheet.TopLeft.MRow + (my - chHeight) \ rHeight

            ' The MRow is estimated as TopLeft.MRow plus the pointer's distance below the header
            ' divided by the MRow height, then clamped: header 20, MRow height 40, my 105 and
            ' TopLeft 3 give 3 + 85 \ 40 = 5.
            If DepartureCell > ln - 1 Then
                'セルの行数を取り除く
                DepartureCell = ln - 1
            End If

            '行判定
            Dim mpos As Point = Control.MousePosition               'マウスポインタのスクリーン座標
            ' The cell hit test uses the current mouse position converted to sheet coordinates,
            ' not the mx and my arguments.
            Dim mpos2 As Point = Me.m_MySheet.PointToClient(mpos)      'スクリーン座標をこのコントロール上の座標へ変換

            Dim bFound As Boolean = False
            Dim HitPosX As Integer = 0
            Dim HitPosY As Integer = 0

            'ROW判定
            For countY As Integer = 0 To rowCnt - 1
                For countX As Integer = 0 To columnCnt - 1
                    Dim ApPos As New MPosition(DepartureCell, countX, countY)

                    ' The first cell of the estimated MRow whose rectangle holds the pointer wins,
                    ' and its text becomes the candidate tip.
                    If Me.m_MySheet.PositionToRectangle(ApPos).Contains(mpos2.X, mpos2.Y) Then
                        ReturnData = Me.m_MySheet.Item(DepartureCell, countX, countY).Text

                        HitPosX = countX
                        HitPosY = countY

                        bFound = True
                        Exit For
                    End If
                Next

                If bFound Then
                    Exit For
                End If
            Next

            ' Recorded for the label's Click handler and GetRowHeight; without a hit, column and
            ' row stay 0.
            Me.m_CellMR = DepartureCell
            Me.m_CellC = HitPosX
            Me.m_CellR = HitPosY


            ' Only multi-line TextEditor cells take the height test; the clone is used just to
            ' read MultiLine.
            ToolDummy = TryCast(Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Editor.Clone, Editors.TextEditor)

            If ToolDummy IsNot Nothing AndAlso ToolDummy.MultiLine = True Then

                ' If a merged template range starts in the hit column, the available height is the
                ' sum of that column's cell heights across the template rows of the MRow.
                RangeList = Me.m_MySheet.Template.Cells.GetMergedRanges()
                If RangeList IsNot Nothing AndAlso RangeList.Length > 0 Then
                    For Each RangeData In RangeList
                        If RangeData.Position.Column = HitPosX Then
                            MultiLineFlag = True
                            Exit For
                        End If
                    Next
                End If
                If MultiLineFlag = True Then
                    For r = 0 To Me.m_MySheet.Template.Cells.MaxRows - 1
                        MultiLineHight += Me.m_MySheet.Item(DepartureCell, HitPosX, r).Size.Height
                    Next
                Else
                    MultiLineHight = Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Size.Height
                End If
                ' Text made only of line breaks and spaces is not measured, leaving the measured
                ' height at 0, so no tip appears.
                If ReturnData.Replace(ControlChars.CrLf, "").Replace("　", "").Replace(" ", "").Length > 0 Then
                    strMushiHight = g.MeasureString(ReturnData, Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Font, Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Size.Width, strMushi).Height
                End If
            Else
                ' Single-line cells compare widths despite the variable names: the cell width
                ' against the text width measured with the sheet width as limit.
                MultiLineHight = Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Size.Width
                strMushiHight = g.MeasureString(ReturnData, Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Font, Me.m_MySheet.Size.Width, strMushi).Width
            End If

            ' A tip appears only when the text is larger than the cell; a cell 80 px wide with
            ' text measuring 120 px gets one.
            If strMushiHight <= MultiLineHight Then
                ReturnData = String.Empty
            Else

                Dim has As New Text.StringBuilder
                ' Fields are separated by a comma unless the cell text contains one, then by a
                ' vertical bar, and the separator also ends the string so readers can take it from
                ' the last character. MRow 2, column 1, row 0 and text "abc" give "2,1,0,abc,";
                ' text "a,b" gives "2|1|0|a,b|".
                If Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Text.LastIndexOf(",") = -1 Then
                    '見出し文字
                    has.Append(DepartureCell)
                    has.Append(",")
                    has.Append(HitPosX)
                    has.Append(",")
                    has.Append(HitPosY)
                    has.Append(",")
                    has.Append(ReturnData)
                    has.Append(",")
                Else
                    '見出し文字
                    has.Append(DepartureCell)
                    has.Append("|")
                    has.Append(HitPosX)
                    has.Append("|")
                    has.Append(HitPosY)
                    has.Append("|")
                    has.Append(ReturnData)
                    has.Append("|")
                End If
                ReturnData = has.ToString

                '文字のフォント名を取得し値をセットする
                Me.guideTipLabel.Font = Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Font
            End If

            g.Dispose()

            Return ReturnData

        Catch ex As Exception

            Logger.Instance.WriteLine(LogLevel.Don_t_Know, ex.Message.ToString + ex.Source.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Variant used by putCustomToolTipLabel: it hit-tests at mx and my directly and returns the
    ''' encoded string for the cell under the pointer without checking for overflow.
    ''' </summary>
    Private Function GetMouseOveredZone2(ByVal mx As Integer, ByVal my As Integer) As String

        Try


            If Me.m_MySheet.MaxMRows < 0 Then
                '行が無い場合は何もしない
                GetMouseOveredZone2 = String.Empty
                Exit Function
            End If

            Dim raH As Integer = Me.m_MySheet.GetMRow(0).GetRowHeight(0)    'セル一行の高さを取得

            Dim columnCnt As Integer = Me.m_MySheet.MaxColumns     'セルの列数を取得
            Dim rowCnt As Integer = Me.m_MySheet.GetMRow(0).MaxRows   'セルの行数を取得

            Dim ln As Integer = Me.m_MySheet.MaxMRows                 'セルの論理行数
            Dim ch As Integer = Me.m_MySheet.ColumnHeaders.MaxRows   '列ヘッダーの行数

            'クリックしたXY座標がどの論理行にあるかを調べる
            '列ヘッダーの行分の高さを取得
            Dim chHeight As Integer = 0
            For i As Integer = 0 To ch - 1
                chHeight += Me.m_MySheet.ColumnHeaders.GetRowHeight(i)
            Next
            ' A pointer over the column header returns an empty string.
            If my <= chHeight Then
                GetMouseOveredZone2 = String.Empty
                Exit Function
            End If

            'セル一行の高さを取得
            Dim rHeight As Integer = 0
            Dim r_Height As Integer = 0
            For i As Integer = 0 To rowCnt - 1
                r_Height = Me.m_MySheet.GetMRow(0).GetRowHeight(i)
                rHeight += r_Height
            Next

            'クリックしたY座標からクリックした座標の上に有るセルの行数を（抜けている分を）取得する
            '最終行座標演算
            Dim chkGyo As Integer = my - chHeight
            ' When the view is scrolled part-way into an MRow, the hidden part is subtracted using
            ' the last template row's height times the rows from TopLeft.Row to the end: 3 rows,
            ' TopLeft.Row 1 and height 20 subtract 40.
            If Me.m_MySheet.TopLeft.Row > 0 Then
                chkGyo = chkGyo - (r_Height * (rowCnt - Me.m_MySheet.TopLeft.Row))
            End If

            Dim DepartureCell As Integer
            Dim addcnt As Integer = 0
            ' In that partly scrolled case one extra MRow is added when the adjusted offset
            ' exceeds TopLeft.Row.
            If Me.m_MySheet.TopLeft.Row > 0 Then
                If chkGyo > Me.m_MySheet.TopLeft.Row Then
                    addcnt = 1
                End If
            End If
            ' Same estimate as GetMouseOveredZone, then clamped to the last MRow.
            DepartureCell = Me.m_MySheet.TopLeft.MRow + addcnt + chkGyo \ rHeight

            If DepartureCell > ln - 1 Then
                'セルの行数を取り除く
                DepartureCell = ln - 1
            End If

            'ROW判定
            Dim MousePos As MPosition                                       'マウスポインタ座標をセル座標Point

            Dim TextColor As String
            Dim bFound As Boolean = False
            Dim HitPosX As Integer = 0
            Dim HitPosY As Integer = 0
            If chHeight < my Then
                ' The pointer must lie within the header plus the visible MRows and one extra MRow
                ' height; below that the result is empty.
                If my <= chHeight + (rHeight * (Me.m_MySheet.BottomRight.MRow - Me.m_MySheet.TopLeft.MRow + 1)) + rHeight Then
                    'ROW判定
                    For countY As Integer = 0 To rowCnt - 1
                        For countX As Integer = 0 To columnCnt - 1
                            MousePos = New MPosition(DepartureCell, countX, countY)

                            ' Hit test at the mx and my arguments.
                            If Me.m_MySheet.PositionToRectangle(MousePos).Contains(mx, my) Then
                                TextColor = Me.m_MySheet.Item(DepartureCell, countX, countY).Text

                                HitPosX = countX
                                HitPosY = countY

                                bFound = True
                                Exit For
                            End If
                        Next

                        If bFound Then
                            Exit For
                        End If
                    Next

                    Me.m_CellMR = DepartureCell
                    Me.m_CellC = HitPosX
                    Me.m_CellR = HitPosY

                    Dim g As Graphics = Graphics.FromHwnd(Me.m_MySheet.Handle)
                    Dim strMushi As New StringFormat
                    Dim strMushiWidth As Single

                    strMushiWidth = g.MeasureString(TextColor, Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Font, Me.m_MySheet.Width, strMushi).Width


                    Dim has As New Text.StringBuilder
                    ' Same separator rule and field order as GetMouseOveredZone.
                    If Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Text.LastIndexOf(",") = -1 Then
                        '見出し文字
                        has.Append(DepartureCell)
                        has.Append(",")
                        has.Append(HitPosX)
                        has.Append(",")
                        has.Append(HitPosY)
                        has.Append(",")
                        has.Append(TextColor)
                        has.Append(",")
                    Else
                        '見出し文字
                        has.Append(DepartureCell)
                        has.Append("|")
                        has.Append(HitPosX)
                        has.Append("|")
                        has.Append(HitPosY)
                        has.Append("|")
                        has.Append(TextColor)
                        has.Append("|")
                    End If
                    TextColor = has.ToString

                    '文字のフォント名を取得し値をセットする
                    Me.guideTipLabel.Font = Me.m_MySheet.Item(DepartureCell, HitPosX, HitPosY).Font
                    g.Dispose()

                    Return TextColor
                End If
            End If
            ' A pointer outside the MRow band gives an empty string.
            Return String.Empty


        Catch ex As Exception

            Logger.Instance.WriteLine(LogLevel.Don_t_Know, ex.Message.ToString + ex.Source.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Shows or hides the overflow tooltip for the pointer position, using the encoded string from
    ''' GetMouseOveredZone.
    ''' </summary>
    Friend Sub putToolTipLabel(ByVal mx As Integer, ByVal my As Integer)

        Try

            '名前を決める
            Dim strHoldItem As String
            strHoldItem = Me.GetMouseOveredZone(mx, my)

            If 0 < strHoldItem.Length Then

                ' The label is repositioned only when the hovered string differs from the last one
                ' or the label is hidden; otherwise the method returns before the refresh below.
                If Not Me.m_CurrentRowItem.Equals(strHoldItem) OrElse
                    Me.guideTipLabel.Visible = False Then

                    If Me.guideTipLabel.Visible = True Then
                        Me.guideTipLabel.Visible = False
                    End If

                    ' The label is added to the top-most ancestor of the sheet, reached by walking
                    ' Parent links, and is placed in that control's coordinates.
                    Me.m_BaseForm = Me.m_MySheet

                    'PanelButtonとPanelエリアは必ずしも同一のForm上でない時があるので注意
                    '親をたどる
                    While (Me.m_BaseForm.Parent IsNot Nothing)
                        Me.m_BaseForm = Me.m_BaseForm.Parent
                    End While

                    '親にさせる
                    Me.m_BaseForm.Controls.Add(Me.guideTipLabel)

                    ' Sheet origin in the ancestor's client coordinates, returned as a Size whose
                    ' Width is X and Height is Y.
                    Dim sizeHenkan As Size = Me.putToolTipLabelSub1()

                    Dim XKOMA As Integer = sizeHenkan.Width
                    Dim YKOMA As Integer = sizeHenkan.Height

                    Dim pos As MPosition
                    ' The last character is the separator, so splitting on it gives MRow, column,
                    ' row, text and a trailing empty entry: "2,1,0,abc," splits into "2", "1",
                    ' "0", "abc" and "".
                    Dim sp() As String = strHoldItem.Split(strHoldItem.Substring(strHoldItem.Length - 1))

                    Dim bX As Integer
                    Dim bY As Integer
                    pos = New MPosition(NullReplace.NInt(sp(0)), NullReplace.NInt(sp(1)), NullReplace.NInt(sp(2)))
                    bX = Me.m_MySheet.PositionToRectangle(pos).Left
                    bY = Me.m_MySheet.PositionToRectangle(pos).Top

                    Me.guideTipLabel.BringToFront()
                    ' Placed at the cell's top-left in ancestor coordinates; putToolTipLabelSub2
                    ' then moves it down by a row height.
                    Me.guideTipLabel.Top = YKOMA + bY
                    Me.guideTipLabel.Left = XKOMA + bX

                    Me.putToolTipLabelSub2(strHoldItem)

                    Me.m_CurrentRowItem = strHoldItem
                Else
                    Exit Sub    'スキップ条件
                End If
            Else
                Me.guideTipLabel.Visible = False
                Me.m_CurrentRowItem = String.Empty
            End If

            Me.guideTipLabel.Refresh()
            ' Redraw ends up True on every path that reaches here, whatever it was before.
            Me.m_MySheet.Redraw = True

        Catch ex As Exception

            Logger.Instance.WriteLine(LogLevel.Don_t_Know, ex.Message.ToString + ex.Source.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the custom tooltip that the sheet's CustomToolTipInfo defines for the cell text under
    ''' the pointer.
    ''' </summary>
    Friend Sub putCustomToolTipLabel(ByVal mx As Integer, ByVal my As Integer)

        Try
            Dim shti As String
            '名前を決める
            shti = Me.GetMouseOveredZone2(mx, my)

            ' A comma-format string splits into five parts; anything else is split again on the
            ' bar. Text "a,b" in bar format gives six comma parts and so falls back to the bar
            ' split.
            Dim ary() As String = Split(shti, ",")
            If ary.Length <> 5 Then
                ary = Split(shti, "|")
            End If

            ' The text part must be non-empty.
            If ary.Length > 3 AndAlso 0 < ary(3).Length Then

                ' Only a change in the hovered string repositions the label; visibility is not
                ' checked here.
                If Not Me.m_CurrentRowItem.Equals(shti) Then
                    If Me.guideTipLabel.Visible Then
                        Me.guideTipLabel.Visible = False
                    End If

                    Me.m_BaseForm = Me.m_MySheet

                    'PanelButtonとPanelエリアは必ずしも同一のForm上でない時があるので注意
                    '親をたどる
                    While (Me.m_BaseForm.Parent IsNot Nothing)
                        Me.m_BaseForm = Me.m_BaseForm.Parent
                    End While

                    '親にさせる
                    Me.m_BaseForm.Controls.Add(Me.guideTipLabel)

                    Dim sizeHenkan As Size = Me.putToolTipLabelSub1()

                    Dim XKOMA As Integer = sizeHenkan.Width
                    Dim YKOMA As Integer = sizeHenkan.Height

                    Dim pos As MPosition
                    Dim sp() As String = shti.Split(shti.Substring(shti.Length - 1))

                    Dim bX As Integer
                    Dim bY As Integer
                    pos = New MPosition(NullReplace.NInt(sp(0)), NullReplace.NInt(sp(1)), NullReplace.NInt(sp(2)))
                    bX = Me.m_MySheet.PositionToRectangle(pos).Left
                    bY = Me.m_MySheet.PositionToRectangle(pos).Top

                    Me.guideTipLabel.BringToFront()
                    ' The sheet's Y adjustment is added here, and putCustomToolTipLabelSub2 does
                    ' not add a row height.
                    Me.guideTipLabel.Top = YKOMA + bY + Me.m_MySheet.ToolTipDisplayAdjustYPosition
                    Me.guideTipLabel.Left = XKOMA + bX

                    Me.putCustomToolTipLabelSub2(shti)

                    Me.m_CurrentRowItem = shti
                Else
                    Exit Sub    'スキップ条件
                End If
            Else
                Me.guideTipLabel.Visible = False
                Me.m_CurrentRowItem = String.Empty
            End If


            Me.guideTipLabel.Refresh()
            Me.m_MySheet.Redraw = True

        Catch ex As Exception

            Logger.Instance.WriteLine(LogLevel.Don_t_Know, ex.Message.ToString + ex.Source.ToString)

        End Try
    End Sub

    'ToolTip座標をシート座標ではなくフォーム座標に変える。
    Private Function putToolTipLabelSub1() As Size

        '位置
        Dim wP As Point

        ' Walks to the top-most ancestor, the same control the label is added to.
        Dim wB As Control = Me.m_MySheet
        While (wB.Parent IsNot Nothing)
            wB = wB.Parent
        End While

        '位置を見る
        wP = wB.PointToClient(Me.m_MySheet.PointToScreen(New Point(0, 0)))

        Return New Size(wP.X, wP.Y)

    End Function

    Private Sub putToolTipLabelSub2(ByVal shti As String)

        'ちらつき防止かもしれない
        If Me.guideTipLabel.Text = "" Then
            Me.guideTipLabel.Visible = True
            Me.guideTipLabel.Visible = False
        End If

        ' Split as in putToolTipLabel; part 3 is the cell text shown in the label.
        Dim sp() As String = shti.Split(shti.Substring(shti.Length - 1))

        Me.guideTipLabel.Size = New Size(2, 2)
        Me.guideTipLabel.Text = sp(3)
        Me.guideTipLabel.WrapText = False
        ' Auto-size first to get the unwrapped width.
        Me.guideTipLabel.AutoSize = True

        '幅制御
        Dim fixWidth As Integer = Me.GetColWidth()
        ' GetColWidth gives the room left to the form's right edge when the label would overflow
        ' it, and -1 otherwise. Wrapping is used when the sheet asks for it or the label
        ' overflows, with height measured at width less 8 and padded by 4. Client width 500, Left
        ' 420 and width 150 give fixWidth 80, measured at 72.
        If Me.m_MySheet.IsToolTipWrapText OrElse fixWidth > 0 Then
            Me.guideTipLabel.WrapText = True
            Me.guideTipLabel.AutoSize = False
            If fixWidth > 0 Then
                Me.guideTipLabel.Width = fixWidth
            End If
            Dim g As Graphics = Graphics.FromHwnd(Me.guideTipLabel.Handle)
            Dim strMushi As New StringFormat
            If Me.m_MySheet.IsToolTipWrapText Then
                Me.guideTipLabel.Anchor = AnchorStyles.Bottom
            End If
            Dim ret As SizeF = g.MeasureString(sp(3), Me.guideTipLabel.Font, Me.guideTipLabel.Width - 8, strMushi)
            Me.guideTipLabel.Height = CType(ret.Height, Integer) + 4

            g.Dispose()
        End If

        ' A non-zero lower rate moves the label down by that fraction of the row height: height 20
        ' and rate 0.5 add 10.
        If Me.m_MySheet.ToolTipDisplayPositionLowerRate <> 0 Then
            Me.guideTipLabel.Top += CInt(Me.GetRowHeight * Me.m_MySheet.ToolTipDisplayPositionLowerRate)
        End If

        'このポジションをシート上のセルの位置あたりにおくこととする
        Me.guideTipLabel.Top += Me.GetRowHeight + Me.m_MySheet.ToolTipDisplayAdjustYPosition

        ' Truncation runs only with wrapping on and the label font named as below; the height is
        ' cut to what remains of the form's client area below the label.
        If Me.m_MySheet.IsToolTipWrapText = True AndAlso _
            Me.guideTipLabel.Font.Name = "ＭＳ ゴシック" Then
            '表示しきれない場合は、状況に応じてカットも行う。

            Dim clSize As Size = DirectCast(Me.m_BaseForm, Form).ClientSize
            Dim tipH As Integer = clSize.Height - Me.guideTipLabel.Top

            Dim flg As Boolean = False
            If tipH < Me.guideTipLabel.Height Then
                Me.guideTipLabel.Height = tipH
                flg = True
            End If

            'MultiLine書式の一行あたりの既定値を設定する。
            Dim width As Integer = CType(Me.guideTipLabel.Width / (Me.guideTipLabel.Font.Size + 4), Integer)
            ' Characters per line start as label width divided by font size plus 4, rounded, and
            ' getCustomWidthMoji may replace that: width 100 at size 9 gives 100 / 13 rounded to
            ' 8, and the table gives 7.
            width = Me.getCustomWidthMoji(Me.guideTipLabel.Width, Me.guideTipLabel.Font.Size, width)

            ' Number of lines that fit, using the same per-line height of font size plus 4.
            Dim hight As Integer = CType(Me.guideTipLabel.Height / (Me.guideTipLabel.Font.Size + 4), Integer)

            If flg = True Then
                Dim lineTxt() As String = Split(Me.guideTipLabel.Text, ControlChars.CrLf)
                Dim lineList As New ArrayList

                Dim getP As Boolean = False

                For cnt As Integer = 0 To lineTxt.Length - 1
                    ' Lines longer than width * 2 Shift_JIS bytes are cut into chunks of at most
                    ' that many bytes, full-width characters counting 2; collection stops once
                    ' hight lines are held, and getP records that text was left over.
                    If lineList.Count = hight Then
                        getP = True
                        Exit For
                    Else
                        'CRLFに、半角全角の判断を行って配列に取り出す
                        If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(lineTxt(cnt)) > width * 2 Then
                            Dim pos As Integer = 0
                            While True

                                If lineList.Count = hight Then
                                    If lineTxt(cnt).Length > pos Then
                                        getP = True
                                    End If
                                    Exit While
                                End If

                                If lineTxt(cnt).Length > pos Then
                                    Dim MojiAry As String = ""
                                    For j As Integer = pos To lineTxt(cnt).Length - 1
                                        If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(MojiAry + lineTxt(cnt).Substring(j, 1)) > width * 2 Then
                                            Exit For
                                        End If
                                        MojiAry = MojiAry + lineTxt(cnt).Substring(j, 1)
                                        pos += 1
                                    Next
                                    lineList.Add(MojiAry)
                                Else
                                    Exit While
                                End If
                            End While

                        Else
                            lineList.Add(lineTxt(cnt))
                        End If
                    End If
                Next

                If getP Then
                    ' When text was dropped, the last kept line is replaced by an ellipsis.
                    lineList(lineList.Count - 1) = "..."
                End If

                '取り出した配列から、文字列を組み立てる
                Dim setC As String = ""
                ' Kept lines are joined again with CRLF.
                For cnt As Integer = 0 To lineList.Count - 1
                    If 1 <= cnt Then
                        setC = setC + ControlChars.CrLf
                    End If
                    setC = setC + CStr(lineList(cnt))

                Next
                Me.guideTipLabel.Text = setC
            End If
        End If

        '設定が終わったところで表示
        Me.guideTipLabel.Visible = True

    End Sub

    ''' <summary>
    ''' For font size 9 and labels up to 228 px wide a fixed step table gives the characters per
    ''' line, so 100 px gives 7 and 150 px gives 11; other sizes and wider labels return
    ''' maxWidthChar unchanged.
    ''' </summary>
    Private Function getCustomWidthMoji(ByVal labelWidth As Integer, ByVal fontSize As Single, ByVal maxWidthChar As Integer) As Integer

        If fontSize = 9 Then
            If labelWidth <= 228 Then
                Select Case labelWidth
                    Case Is <= 43
                        Return 2
                    Case Is <= 55
                        Return 3
                    Case Is <= 67
                        Return 4
                    Case Is <= 80
                        Return 5
                    Case Is <= 92
                        Return 6
                    Case Is <= 104
                        Return 7
                    Case Is <= 117
                        Return 8
                    Case Is <= 131
                        Return 9
                    Case Is <= 144
                        Return 10
                    Case Is <= 154
                        Return 11
                    Case Is <= 167
                        Return 12
                    Case Is <= 178
                        Return 13
                    Case Is <= 191
                        Return 14
                    Case Is <= 203
                        Return 15
                    Case Is <= 217
                        Return 16
                    Case Is <= 228
                        Return 17

                End Select
            End If
        End If

        Return maxWidthChar

    End Function

    Private Function GetRowHeight() As Integer

        Dim range As TRange
        Dim rangeList As TRange() = Nothing
        GetRowHeight = 0

        ' With the multi-row option, a merged range in the hovered column makes the height the sum
        ' of that column's cells over the template rows, otherwise the hovered cell's own height;
        ' without the option cell (0, 0, 0) is used. The hovered position comes from the fields
        ' set by the mouse-over methods.
        If Me.m_MySheet.ToolTipDisplayPositionLowerRateMultiRow Then
            rangeList = Me.m_MySheet.Template.Cells.GetMergedRanges()
            If rangeList IsNot Nothing AndAlso rangeList.Length > 0 Then
                For Each range In rangeList
                    If range.Position.Column = Me.m_CellC Then
                        For r As Integer = 0 To Me.m_MySheet.Template.Cells.MaxRows - 1
                            GetRowHeight += Me.m_MySheet.Item(Me.m_CellMR, Me.m_CellC, r).Size.Height
                        Next
                        Return GetRowHeight
                    End If
                Next
            End If
            GetRowHeight = Me.m_MySheet.Item(Me.m_CellMR, Me.m_CellC, Me.m_CellR).Size.Height
        Else
            GetRowHeight = Me.m_MySheet.Item(0, 0, 0).Size.Height
        End If

    End Function

    Private Sub putCustomToolTipLabelSub2(ByVal shti As String)

        Dim sp() As String = shti.Split(shti.Substring(shti.Length - 1))

        ' The cell text is the key into the sheet's custom tooltip table; with no entry the label
        ' is hidden.
        Dim customData As SheetToolTipData = Me.m_MySheet.CustomToolTipInfo.GetToolTipData(sp(3))

        If customData IsNot Nothing Then

            'ちらつき防止かもしれない
            If Not Me.guideTipLabel.Visible Then
                Me.guideTipLabel.Visible = True
                Me.guideTipLabel.Visible = False
            End If

            ' The label shows the table's DisplayData, not the cell text.
            Me.guideTipLabel.Text = customData.DisplayData

            Me.guideTipLabel.WrapText = False
            Me.guideTipLabel.AutoSize = True

            Dim orgHeight As Integer = Me.guideTipLabel.Height

            ' When the label would run past the form's right edge it wraps to the remaining width,
            ' and its height is measured at that width less 8 and padded by 4.
            If Me.m_BaseForm.ClientSize.Width < Me.guideTipLabel.Left + Me.guideTipLabel.Width Then
                Me.guideTipLabel.WrapText = True
                Me.guideTipLabel.AutoSize = False
                Me.guideTipLabel.Width = Me.m_BaseForm.ClientSize.Width - Me.guideTipLabel.Left
                Dim g As Graphics = Graphics.FromHwnd(Me.guideTipLabel.Handle)
                Dim strMushi As New StringFormat
                Dim ret As SizeF = g.MeasureString(customData.DisplayData, Me.guideTipLabel.Font, Me.guideTipLabel.Width - 8, strMushi)
                Me.guideTipLabel.Height = CType(ret.Height, Integer) + 4

                g.Dispose()
            End If

            If Me.m_MySheet.ToolTipDisplayPositionLowerRate <> 0 Then
                ' The lower rate here uses the height of cell (0, 0, 0).
                Me.guideTipLabel.Top += CInt(Me.m_MySheet.Item(0, 0, 0).Size.Height * Me.m_MySheet.ToolTipDisplayPositionLowerRate)
            End If
            Me.guideTipLabel.Visible = True
        Else
            Me.guideTipLabel.Visible = False
        End If

    End Sub

    Private Function GetColWidth() As Integer

        Dim retWidth As Integer = -1

        ' Returns -1 when the label fits inside the form's client width.
        If DirectCast(Me.m_BaseForm, Form).ClientSize.Width < Me.guideTipLabel.Left + Me.guideTipLabel.Width Then
            retWidth = DirectCast(Me.m_BaseForm, Form).ClientSize.Width - Me.guideTipLabel.Left
        End If

        Return retWidth

    End Function

    ''' <summary>
    ''' Hides and detaches the label and forgets the last hovered string, so the next hover shows it
    ''' again.
    ''' </summary>
    Private Sub guideTipLabel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles guideTipLabel.MouseLeave

        Me.guideTipLabel.Visible = False
        Me.m_CurrentRowItem = String.Empty

        Me.m_BaseForm.Controls.Remove(Me.guideTipLabel)

    End Sub

    Private Sub guideTipLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles guideTipLabel.Click
        ' Activates the hovered cell, replays the sheet's cell-click handler for it, then gives
        ' the sheet focus.
        Me.m_MySheet.ActivePosition = New MPosition(Me.m_CellMR, Me.m_CellC, Me.m_CellR)
        Me.m_MySheet.JalnorexMultiRowSheetEx_CellClick(Me.m_MySheet, New MClickEventArgs(Me.m_MySheet.ActivePosition))
        Me.m_MySheet.Focus()

    End Sub

    Public Sub guideTipClose()

        ' Only a visible label is hidden and detached.
        If Me.guideTipLabel.Visible Then
            Me.guideTipLabel.Visible = False
            Me.m_CurrentRowItem = String.Empty
            Me.m_BaseForm.Controls.Remove(Me.guideTipLabel)
        End If

    End Sub

    ''' <summary>
    ''' Per-cell control state kept in MCell.Tag: base colours, status flags and LastEvent for
    ''' painting, error tip data, equalize and result-cell settings, and the cell's own context menu
    ''' with its handlers. The handlers act on the sheet's active cell and call back into the
    ''' controller through MySheet.Controller.
    ''' </summary>
    Private Class MCellManager

        Private MySheet As JalnorexMultiSheet
        'デフォルトカラー保存variable
        Public BasicBackColor As Color
        ''' <summary>
        ''' Base colours restored when no focus, error or overwrite state applies; Color.Empty when
        ''' the cell used the sheet's own back colour.
        ''' </summary>
        Public BasicForeColor As Color

        Public IsError As Boolean
        Public IsOverWrite As Boolean
        Public IsFocus As Boolean
        ''' <summary>
        ''' One of the controller's event constants or an empty string; set by the controller, not
        ''' by this class.
        ''' </summary>
        Public LastEvent As String

        ''' <summary>
        ''' A Structure held in a field, so assignments through ErrorInfo.CellTip and
        ''' ErrorInfo.TipControl change the stored value rather than a copy.
        ''' </summary>
        Public ErrorInfo As ErrorCellInfo
        '参照行か
        Public IsResultCell As Boolean
        '上書きモードでいいセルかどうか
        Public UseOverWrite As Boolean
        'Focus移った時に全選択するかどうか
        Public IsSelectAll As Boolean

        '均等割りするかどうか
        Public IsEqualizeText As Boolean
        '均等割りする長さ
        Public EqualizeLength As Int32 = 0

        'textboxを使用するかの設定
        Public IsSubstituteTextEditor As Boolean = False

        '以下ContextMenu関係
        Public WithEvents MyContext As ContextMenu

        Public WithEvents UndoMenu As MenuItem

        Public WithEvents CutMenu As MenuItem
        Public WithEvents CopyMenu As MenuItem
        Public WithEvents PasteMenu As MenuItem

        Public WithEvents SelectAllMenu As MenuItem

        Public WithEvents LeftMenu As MenuItem
        Public WithEvents RightMenu As MenuItem
        Public WithEvents CenterMenu As MenuItem
        ''' <summary>
        ''' Nothing for editors other than TextEditor and MaskEditor.
        ''' </summary>
        Public WithEvents EqualizeMenu As MenuItem

        ''' <summary>
        ''' Created only for result cells, by SetResultCell and InitSheet.
        ''' </summary>
        Public WithEvents OverWriteMenu As MenuItem

        'ヘルプメニュー
        Public WithEvents HelpMenu As MenuItem
        ''' <summary>
        ''' Used by the popup to decide whether the help item is enabled.
        ''' </summary>
        Private m_HelpUtil As HelpUtil

        Public Sub New(ByVal Sheet As JalnorexMultiSheet)
            MySheet = Sheet
            m_HelpUtil = New HelpUtil
        End Sub

        '以下ContextMenu記載
        Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MyContext.Popup

            ' Menu state is taken from the sheet's active cell, not from the cell this manager
            ' belongs to.
            Dim cell As MCell = Me.MySheet.ActiveCell

            ' No alignment item is checked while equalize is on.
            Me.LeftMenu.Checked = (Me.MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Left) And Not (Me.IsEqualizeText)
            Me.RightMenu.Checked = (Me.MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Right) And Not (Me.IsEqualizeText)
            Me.CenterMenu.Checked = (Me.MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Center) And Not (Me.IsEqualizeText)

            ' Select-all is disabled for an empty cell.
            If cell.Text.Length = 0 Then
                Me.SelectAllMenu.Enabled = False
            Else
                Me.SelectAllMenu.Enabled = True
            End If

            Dim TextEdData As Editors.TextEditor
            Dim MaskEdData As Editors.MaskEditor
            Dim NumEdData As Editors.NumberEditor
            Dim ComboBoxEdData As Editors.ComboBoxEditor
            Dim SuperiorComboBoxEdData As Editors.SuperiorComboEditor
            Dim DateEdData As Editors.DateEditor

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    TextEdData = DirectCast(cell.Editor, Editors.TextEditor)

                    ' Only text and mask cells reach here, and those are the ones with an equalize
                    ' item.
                    Me.EqualizeMenu.Checked = Me.IsEqualizeText
                    Me.UndoMenu.Enabled = TextEdData.CanUndo


                    If TextEdData.SelectionLength = 0 Then
                        Me.CutMenu.Enabled = False
                        Me.CopyMenu.Enabled = False
                    Else
                        Me.CutMenu.Enabled = True
                        Me.CopyMenu.Enabled = True
                    End If

                Case "MaskEditor"

                    MaskEdData = DirectCast(cell.Editor, Editors.MaskEditor)

                    Me.EqualizeMenu.Checked = Me.IsEqualizeText
                    Me.UndoMenu.Enabled = MaskEdData.CanUndo

                    If MaskEdData.SelectionLength = 0 Then
                        Me.CutMenu.Enabled = False
                        Me.CopyMenu.Enabled = False
                    Else
                        Me.CutMenu.Enabled = True
                        Me.CopyMenu.Enabled = True
                    End If

                Case "NumberEditor"

                    NumEdData = DirectCast(cell.Editor, Editors.NumberEditor)

                    Me.UndoMenu.Enabled = NumEdData.CanUndo

                    If NumEdData.SelectionLength = 0 Then
                        Me.CutMenu.Enabled = False
                        Me.CopyMenu.Enabled = False
                    Else
                        Me.CutMenu.Enabled = True
                        Me.CopyMenu.Enabled = True
                    End If

                Case "ComboBoxEditor"

                    ComboBoxEdData = DirectCast(cell.Editor, Editors.ComboBoxEditor)
                    Me.UndoMenu.Enabled = ComboBoxEdData.CanUndo

                    If ComboBoxEdData.SelectionLength = 0 Then
                        Me.CutMenu.Enabled = False
                        Me.CopyMenu.Enabled = False
                    Else
                        Me.CutMenu.Enabled = True
                        Me.CopyMenu.Enabled = True
                    End If

                Case "SuperiorComboEditor"

                    SuperiorComboBoxEdData = DirectCast(cell.Editor, Editors.SuperiorComboEditor)
                    Me.UndoMenu.Enabled = SuperiorComboBoxEdData.CanUndo

                    If SuperiorComboBoxEdData.SelectionLength = 0 Then
                        Me.CutMenu.Enabled = False
                        Me.CopyMenu.Enabled = False
                    Else
                        Me.CutMenu.Enabled = True
                        Me.CopyMenu.Enabled = True
                    End If

                Case "DateEditor"

                    DateEdData = DirectCast(cell.Editor, Editors.DateEditor)
                    Me.UndoMenu.Enabled = DateEdData.CanUndo

                    If DateEdData.SelectionLength = 0 Then
                        Me.CutMenu.Enabled = False
                        Me.CopyMenu.Enabled = False
                    Else
                        Me.CutMenu.Enabled = True
                        Me.CopyMenu.Enabled = True
                    End If

            End Select

            ' Paste is enabled whenever the clipboard holds any data object, whatever its format.
            If Clipboard.GetDataObject Is Nothing Then
                Me.PasteMenu.Enabled = False
            Else
                Me.PasteMenu.Enabled = True
            End If

            ' The help item needs a FormBase whose user context passes HelpUtil.getUseSystem.
            If TypeOf Me.MySheet.FindForm Is FormBase AndAlso
                Me.m_HelpUtil.getUseSystem(CType(Me.MySheet.FindForm(), FormBase).UserContext) Then
                Me.HelpMenu.Enabled = True
            Else
                Me.HelpMenu.Enabled = False
            End If

            ' Mask cells not in substitute mode hide and disable each item except help, with
            ' alignment and equalize checks cleared. Nothing in this handler shows them again, so
            ' they stay hidden until the menu is rebuilt.
            If TypeOf (cell.Editor) Is Editors.MaskEditor AndAlso Not Me.IsSubstituteTextEditor Then
                Me.LeftMenu.Checked = False
                Me.RightMenu.Checked = False
                Me.CenterMenu.Checked = False
                Me.EqualizeMenu.Checked = False
                Dim MyMask As Editors.MaskEditor = DirectCast(cell.Editor, Editors.MaskEditor)
                For Each mnu As MenuItem In MyMask.ContextMenu.MenuItems
                    ' Items are matched by their text, which must equal the HelpMenu caption
                    ' set in SetJalnorexContextMenu.
                    If Not mnu.Text.Equals("項目ヘルプ") Then
                        mnu.Enabled = False
                        mnu.Visible = False
                    End If
                Next

            End If

        End Sub

        Private Sub CutMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutMenu.Click

            ' Cuts from the active cell's editor for the six supported editor types; other editors
            ' ignore the click.
            Dim cell As MCell = Me.MySheet.ActiveCell


            Dim TextEdData As Editors.TextEditor
            Dim MaskEdData As Editors.MaskEditor
            Dim NumEdData As Editors.NumberEditor
            Dim ComboBoxEdData As Editors.ComboBoxEditor
            Dim SuperiorComboBoxEdData As Editors.SuperiorComboEditor
            Dim DateEdData As Editors.DateEditor

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    TextEdData = DirectCast(cell.Editor, Editors.TextEditor)

                    TextEdData.Cut()

                Case "MaskEditor"
                    MaskEdData = DirectCast(cell.Editor, Editors.MaskEditor)

                    MaskEdData.Cut()

                Case "NumberEditor"
                    NumEdData = DirectCast(cell.Editor, Editors.NumberEditor)

                    NumEdData.Cut()

                Case "ComboBoxEditor"
                    ComboBoxEdData = DirectCast(cell.Editor, Editors.ComboBoxEditor)

                    ComboBoxEdData.Cut()

                Case "SuperiorComboEditor"
                    SuperiorComboBoxEdData = DirectCast(cell.Editor, Editors.SuperiorComboEditor)

                    SuperiorComboBoxEdData.Cut()

                Case "DateEditor"
                    DateEdData = DirectCast(cell.Editor, Editors.DateEditor)
                    DateEdData.Cut()

            End Select


        End Sub

        Private Sub CopyMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMenu.Click

            ' Copies from the active cell's editor, dispatched by type name like the cut handler.
            Dim cell As MCell = Me.MySheet.ActiveCell
            Dim TextEdData As Editors.TextEditor
            Dim MaskEdData As Editors.MaskEditor
            Dim NumEdData As Editors.NumberEditor
            Dim ComboBoxEdData As Editors.ComboBoxEditor
            Dim SuperiorComboBoxEdData As Editors.SuperiorComboEditor
            Dim DateEdData As Editors.DateEditor

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    TextEdData = DirectCast(cell.Editor, Editors.TextEditor)
                    TextEdData.Copy()

                Case "MaskEditor"

                    MaskEdData = DirectCast(cell.Editor, Editors.MaskEditor)
                    MaskEdData.Copy()

                Case "NumberEditor"

                    NumEdData = DirectCast(cell.Editor, Editors.NumberEditor)
                    NumEdData.Copy()

                Case "ComboBoxEditor"

                    ComboBoxEdData = DirectCast(cell.Editor, Editors.ComboBoxEditor)
                    ComboBoxEdData.Copy()

                Case "SuperiorComboEditor"

                    SuperiorComboBoxEdData = DirectCast(cell.Editor, Editors.SuperiorComboEditor)
                    SuperiorComboBoxEdData.Copy()

                Case "DateEditor"

                    DateEdData = DirectCast(cell.Editor, Editors.DateEditor)
                    DateEdData.Copy()

            End Select


        End Sub

        Private Sub PasteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteMenu.Click

            ' Pastes into the active cell's editor; unsupported editor types do nothing.
            Dim cell As MCell = Me.MySheet.ActiveCell
            Dim TextEdData As Editors.TextEditor
            Dim MaskEdData As Editors.MaskEditor
            Dim NumEdData As Editors.NumberEditor
            Dim ComboBoxEdData As Editors.ComboBoxEditor
            Dim SuperiorComboBoxEdData As Editors.SuperiorComboEditor
            Dim DateEdData As Editors.DateEditor

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    TextEdData = DirectCast(cell.Editor, Editors.TextEditor)
                    TextEdData.Paste()

                Case "MaskEditor"

                    MaskEdData = DirectCast(cell.Editor, Editors.MaskEditor)
                    MaskEdData.Paste()

                Case "NumberEditor"

                    NumEdData = DirectCast(cell.Editor, Editors.NumberEditor)
                    NumEdData.Paste()

                Case "ComboBoxEditor"

                    ComboBoxEdData = DirectCast(cell.Editor, Editors.ComboBoxEditor)
                    ComboBoxEdData.Paste()

                Case "SuperiorComboEditor"

                    SuperiorComboBoxEdData = DirectCast(cell.Editor, Editors.SuperiorComboEditor)
                    SuperiorComboBoxEdData.Paste()

                Case "DateEditor"

                    DateEdData = DirectCast(cell.Editor, Editors.DateEditor)
                    DateEdData.Paste()

            End Select


        End Sub

        Private Sub SelectAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click

            ' Selects the whole content of the active cell's editor for the six supported types.
            Dim cell As MCell = Me.MySheet.ActiveCell
            Dim TextEdData As Editors.TextEditor
            Dim MaskEdData As Editors.MaskEditor
            Dim NumEdData As Editors.NumberEditor
            Dim ComboBoxEdData As Editors.ComboBoxEditor
            Dim SuperiorComboBoxEdData As Editors.SuperiorComboEditor
            Dim DateEdData As Editors.DateEditor

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    TextEdData = DirectCast(cell.Editor, Editors.TextEditor)
                    TextEdData.SelectAll()

                Case "MaskEditor"

                    MaskEdData = DirectCast(cell.Editor, Editors.MaskEditor)
                    MaskEdData.SelectAll()

                Case "NumberEditor"

                    NumEdData = DirectCast(cell.Editor, Editors.NumberEditor)
                    NumEdData.SelectAll()

                Case "ComboBoxEditor"

                    ComboBoxEdData = DirectCast(cell.Editor, Editors.ComboBoxEditor)
                    ComboBoxEdData.SelectAll()

                Case "SuperiorComboEditor"

                    SuperiorComboBoxEdData = DirectCast(cell.Editor, Editors.SuperiorComboEditor)
                    SuperiorComboBoxEdData.SelectAll()

                Case "DateEditor"

                    DateEdData = DirectCast(cell.Editor, Editors.DateEditor)
                    DateEdData.SelectAll()

            End Select

        End Sub

        Private Sub UndoMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
            ' Undoes the last edit in the active cell's editor; unsupported editor types do
            ' nothing.
            Dim cell As MCell = Me.MySheet.ActiveCell
            Dim TextEdData As Editors.TextEditor
            Dim MaskEdData As Editors.MaskEditor
            Dim NumEdData As Editors.NumberEditor
            Dim ComboBoxEdData As Editors.ComboBoxEditor
            Dim SuperiorComboBoxEdData As Editors.SuperiorComboEditor
            Dim DateEdData As Editors.DateEditor

            Select Case cell.Editor.GetType.Name

                Case "TextEditor"

                    TextEdData = DirectCast(cell.Editor, Editors.TextEditor)
                    TextEdData.Undo()

                Case "MaskEditor"

                    MaskEdData = DirectCast(cell.Editor, Editors.MaskEditor)
                    MaskEdData.Undo()

                Case "NumberEditor"

                    NumEdData = DirectCast(cell.Editor, Editors.NumberEditor)
                    NumEdData.Undo()

                Case "ComboBoxEditor"

                    ComboBoxEdData = DirectCast(cell.Editor, Editors.ComboBoxEditor)
                    ComboBoxEdData.Undo()

                Case "SuperiorComboEditor"

                    SuperiorComboBoxEdData = DirectCast(cell.Editor, Editors.SuperiorComboEditor)
                    SuperiorComboBoxEdData.Undo()

                Case "DateEditor"

                    DateEdData = DirectCast(cell.Editor, Editors.DateEditor)
                    DateEdData.Undo()

            End Select
        End Sub


        '上書きするをセットした場合
        Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OverWriteMenu.Click

            ' Toggles overwrite: a checked item turns it off. SetCellWriteOnly then updates
            ' Checked.
            If Me.OverWriteMenu.Checked Then
                Me.MySheet.Controller.SetCellWriteOnly(Me.MySheet.ActivePosition, False)
            Else
                Me.MySheet.Controller.SetCellWriteOnly(Me.MySheet.ActivePosition, True)
            End If

        End Sub

        Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RightMenu.Click
            ' Choosing an alignment first turns equalize off, which strips spaces through
            ' SetEqualizeCell, then aligns the active cell and sends the Enter key action.
            If Me.IsEqualizeText Then
                Me.MySheet.Controller.SetCellEqualizeText(Me.MySheet.ActivePosition, False)
            End If
            With Me.MySheet.ActivePosition
                Me.MySheet.Item(.MRow, .Column, .Row).AlignHorizontal = AlignHorizontal.Right
            End With
            Me.MySheet.KeyAction(MKeyAction.Enter)

        End Sub

        Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LeftMenu.Click
            ' Same sequence as the right-align handler, with left alignment.
            If Me.IsEqualizeText Then
                Me.MySheet.Controller.SetCellEqualizeText(Me.MySheet.ActivePosition, False)
            End If
            With Me.MySheet.ActivePosition
                Me.MySheet.Item(.MRow, .Column, .Row).AlignHorizontal = AlignHorizontal.Left
            End With
            Me.MySheet.KeyAction(MKeyAction.Enter)

        End Sub

        Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CenterMenu.Click
            ' Same sequence as the right-align handler, with centre alignment.
            If Me.IsEqualizeText Then
                Me.MySheet.Controller.SetCellEqualizeText(Me.MySheet.ActivePosition, False)
            End If
            With Me.MySheet.ActivePosition
                Me.MySheet.Item(.MRow, .Column, .Row).AlignHorizontal = AlignHorizontal.Center
            End With
            Me.MySheet.KeyAction(MKeyAction.Enter)

        End Sub

        Private Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EqualizeMenu.Click

            ' Turns equalize on; choosing it again does not turn it off. The owner's flag is set
            ' and the controller then sets the active cell's flag and rewrites its text.
            Me.IsEqualizeText = True
            Me.MySheet.Controller.SetCellEqualizeText(Me.MySheet.ActivePosition, True)

        End Sub

        Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click

            ' Switches the form into item-help mode, then shows help for the active cell's key
            ' through ShowAutoHelp.
            HelpController.Instance.SetItemHelpMode(DirectCast(Me.MySheet.FindForm(), FormBase))
            Me.MySheet.Controller.ShowAutoHelp(Me.MySheet.ActiveCell.Key)


        End Sub

    End Class

    ''' <summary>
    ''' セルにつけるToolTipのデータ
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure ErrorCellInfo
        ''' <summary>
        ''' Caption, text and icon of the error tip; an empty caption means no tip is shown.
        ''' </summary>
        Public CellTip As GrapeCity.Win.Input.TipInfo
        ''' <summary>
        ''' Host control created by ShowTip and added to the sheet; Nothing until then.
        ''' </summary>
        Public TipControl As JalnorexTextEditor
    End Structure

End Class
