' Keeps a table of per-cell state objects (CellManager, indexed column then row) next to a grid
' sheet, and uses it to drive cell colors, per-cell context menus, error marking, result/overwrite
' modes and evenly spaced text. Entries are built all at once by InitSheet, or created on first
' use by SupplementCellData after InitCell leaves the table empty. The row and column insert,
' remove, add and copy methods rebuild or update the table so it stays aligned with the sheet's
' cells. Focus, error and overwrite changes update each entry's LastEvent, and
' SetCellColorByManager turns that into colors. The class also handles Enter/Tab movement,
' conversion of cell contents to and from database values, byte-length limits while typing, and a
' floating label tooltip for hovered cells. Per-cell methods index m_ManageTable directly, so
' InitSheet or InitCell has to run before them.
Imports GrapeCity.Win.ElTabelle

Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports GrapeCity.Win.ElTabelle.Editors

''' ************************************************************************                                       
''' <summary>                                                              
'''   JalnorexSheetControllerクラス                                        
''' </summary>                                                             
''' <remarks>                                                              
'''   JalnorexSheetのコントローラ                               
''' </remarks>                                                             
''' ************************************************************************
Public Class JalnorexSheetControllerEx

#Region "##クラス内定数"
    ''' <summary>
    ''' These are the values stored in CellManager.LastEvent. SetCellColorByManager picks a color
    ''' scheme by matching them, and an empty string means the cell is in none of these states.
    ''' </summary>
    Const ConstEventFocus As String = "Focus"
    Const ConstEventError As String = "Error"
    Const ConstEventOverWrite As String = "OverWrite"
#End Region

#Region "##Structure定義"
    ''' <summary>
    ''' Pairs the tip data for a cell's error message with the hidden editor control that displays
    ''' it. ShowTip creates TipControl, and SetCellError and ClearCellError remove it from the sheet
    ''' and dispose it.
    ''' </summary>
    Private Structure ErrorCellInfo
        Dim CellTip As GrapeCity.Win.Input.TipInfo
        Dim TipControl As JalnorexTextEditor
    End Structure
#End Region

#Region "##クラス内変数"

    ''' <summary>
    ''' The sheet this controller manages. It is set once in the constructor, and every method reads
    ''' cells, sizes and focus through it.
    ''' </summary>
    Private m_MySheet As JalnorexSheetEx = Nothing
    ''' <summary>
    ''' Indexed (column, row), with upper bounds MaxColumns - 1 and MaxRows - 1 at the time it was
    ''' last rebuilt. Entries may be Nothing until SupplementCellData creates them. The whole array
    ''' is replaced, not resized, whenever rows or columns change.
    ''' </summary>
    Private m_ManageTable(,) As CellManager
    ''' <summary>
    ''' Read by OnKeyDown. When True, Enter moves the active cell through GetNextCellPosition. When
    ''' False, Enter is left to the sheet.
    ''' </summary>
    Private m_IsFocusMoveOnEnter As Boolean = True
    Private m_IsMoveOnTab As Boolean = True
    ''' <summary>
    ''' When True, Tab moves between cells like Enter. When False, OnKeyDown sends Tab straight to
    ''' the next control on the form.
    ''' </summary>
    Private m_IsCellMoveOnTab As Boolean = False

    ''' <summary>
    ''' The sheet-wide default for treating mask-editor cells as free text. SetInitCellData copies
    ''' it into new managers of mask cells, and CellNotifyProcess reads it directly to decide
    ''' whether to clamp mask text by byte length.
    ''' </summary>
    Private m_IsSubstituteTextEditor As Boolean = False

    '最後に使用していたIMEコントロール
    Private lastImeMode As ImeMode = ImeMode.On

#End Region

    ''' <summary>
    ''' Holds one cell's display state and owns that cell's context menu. The menu handlers act on
    ''' the sheet's ActiveCell and ActivePosition, not on a stored position, so they rely on the
    ''' menu having been opened from the active cell.
    ''' </summary>
    Private Class CellManager
        Private MySheet As JalnorexSheetEx

        ''' <summary>
        ''' These are the colors the cell shows when it is not focused, in error or in overwrite.
        ''' SetCellColorByManager restores them when LastEvent is empty. They are empty colors when
        ''' the cell's back color matched the sheet background at creation.
        ''' </summary>
        Public BasicBackColor As Color
        Public BasicForeColor As Color
        ''' <summary>
        ''' These three flags record states that can overlap. After ClearCellStatus runs, LastEvent
        ''' reflects the highest-priority flag still set, in the order focus, error, overwrite.
        ''' </summary>
        Public IsError As Boolean
        Public IsOverWrite As Boolean
        Public IsFocus As Boolean
        ''' <summary>
        ''' This decides the color scheme in SetCellColorByManager. It holds one of the ConstEvent
        ''' values, or an empty string for the basic colors.
        ''' </summary>
        Public LastEvent As String
        Public ErrorInfo As ErrorCellInfo
        ''' <summary>
        ''' Marks a cell that shows a computed result. SetResultCell makes its editor read-only and
        ''' adds an overwrite item at the top of its context menu.
        ''' </summary>
        Public IsResultCell As Boolean
        ''' <summary>
        ''' Sets whether the overwrite item is enabled, and whether result and overwrite colors are
        ''' shown at all. SetInitCellData starts it at True.
        ''' </summary>
        Public UseOverWrite As Boolean
        ''' <summary>
        ''' When True, EnterEditProcess selects all text as editing starts, but only for number
        ''' editors. SetInitCellData starts it at True.
        ''' </summary>
        Public IsSelectAll As Boolean
        ''' <summary>
        ''' Set when the cell's text is padded to an even spread. EqualizeLength 0 means no explicit
        ''' width, so SetEqualizeCell falls back to the editor's own length limit.
        ''' </summary>
        Public IsEqualizeText As Boolean
        Public EqualizeLength As Integer = 0

#Region "##一時退避"
        ''' <summary>
        ''' Only meaningful for mask-editor cells. When True, GetDBValue returns the mask cell's
        ''' text rather than its value, and the context menu keeps its full item list instead of
        ''' shrinking to the help item.
        ''' </summary>
        Public IsSubstituteTextEditor As Boolean = False
#End Region


        'Contextメニュー
        Public WithEvents MyContext As ContextMenu

        '元に戻す
        Public WithEvents UndoMenu As MenuItem
        '切り取り
        Public WithEvents CutMenu As MenuItem
        'コピー
        Public WithEvents CopyMenu As MenuItem
        '貼り付け
        Public WithEvents PasteMenu As MenuItem
        'すべて選択
        Public WithEvents SelectAllMenu As MenuItem
        '　表示書式関連
        '左詰め
        Public WithEvents LeftMenu As MenuItem
        '右詰め
        Public WithEvents RightMenu As MenuItem
        '中央詰め
        Public WithEvents CenterMenu As MenuItem
        '均等割付
        Public WithEvents EqualizeMenu As MenuItem
        '上書きする
        Public WithEvents OverWriteMenu As MenuItem
        'Help
        Public WithEvents HelpMenu As MenuItem
        'ヘルプUtil
        Private m_HelpUtil As HelpUtil

        ''' <summary>
        ''' Only the sheet and help helper are set here. Every menu field stays Nothing until the
        ''' controller's SetJalnorexContextMenu builds the menu for this cell.
        ''' </summary>
        Public Sub New(ByVal Sheet As JalnorexSheetEx)
            MySheet = Sheet
            m_HelpUtil = New HelpUtil
        End Sub

        ''' <summary>
        ''' Runs each time the menu opens. It recomputes every item's checked and enabled state from
        ''' the active cell's alignment, text, editor selection and undo state, the clipboard, and
        ''' help availability, so nothing stale carries over from the last popup.
        ''' </summary>
        Private Sub MyContext_Popup(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyContext.Popup

            Dim MyCell As Cell = MySheet.ActiveCell

            ' Alignment checks are suppressed while equalized text is on, because SetEqualizeCell
            ' forces center alignment, and Center would otherwise appear checked.
            LeftMenu.Checked = MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Left And Not IsEqualizeText
            RightMenu.Checked = MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Right And Not IsEqualizeText
            CenterMenu.Checked = MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Center And Not IsEqualizeText

            ' Select All is offered only when the cell has text; an empty cell leaves it disabled.
            If MyCell.Text.Length = 0 Then
                SelectAllMenu.Enabled = False
            Else
                SelectAllMenu.Enabled = True
            End If

            '「元に戻す」、「切り取り」、「コピー」のチェック
            Select Case MyCell.Editor.GetType.Name
                ' Branches on the editor's runtime type name, so an editor class with any other
                ' name matches no case. In that case Undo, Cut, Copy and Equalize keep whatever
                ' state they had from the previous popup.
                Case "TextEditor"
                    Dim MyEditor As TextEditor = MyCell.Editor
                    ' Only text and mask cells are given an equalize item by
                    ' SetJalnorexContextMenu, so only these two branches touch EqualizeMenu.
                    EqualizeMenu.Checked = IsEqualizeText
                    UndoMenu.Enabled = MyEditor.CanUndo
                    ' Cut and Copy need a non-empty selection in the editor; a zero-length
                    ' selection disables both.
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "MaskEditor"
                    Dim MyEditor As MaskEditor = MyCell.Editor
                    EqualizeMenu.Checked = IsEqualizeText
                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "NumberEditor"
                    Dim MyEditor As NumberEditor = MyCell.Editor
                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "ComboBoxEditor"
                    Dim MyEditor As ComboBoxEditor = MyCell.Editor
                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = MyCell.Editor
                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "DateEditor"
                    Dim MyEditor As DateEditor = MyCell.Editor
                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
            End Select

            '「貼り付け」のチェック
            If Clipboard.GetDataObject Is Nothing Then
                ' Paste is enabled whenever the clipboard holds any data object, whatever its
                ' format.
                PasteMenu.Enabled = False
            Else
                PasteMenu.Enabled = True
            End If

            '　ヘルプが使用可能な時は、常に表示する
            If TypeOf MySheet.FindForm Is FormBase AndAlso m_HelpUtil.getUseSystem(CType(MySheet.FindForm(), FormBase).UserContext) Then
                ' Help is enabled only when the sheet sits on a FormBase and HelpUtil reports help
                ' in use for that form's user context.
                HelpMenu.Enabled = True
            Else
                HelpMenu.Enabled = False
            End If

            ' Maskの場合は特殊とする
#Region "##一時退避"
            ' Mask には文字列を入力する設定のため、マスク書式にしている項目は、メンテ画面のbtios.xmlの書式でやっかい事になった！
            If TypeOf MyCell.Editor Is MaskEditor AndAlso Not IsSubstituteTextEditor Then
                ' For a mask cell not treated as text, all alignment and equalize checks are
                ' cleared, and every item except the help item is disabled and hidden. The menu
                ' then shows only help.
                LeftMenu.Checked = False
                RightMenu.Checked = False
                CenterMenu.Checked = False
                EqualizeMenu.Checked = False

                Dim MyMaskEditor As MaskEditor = MyCell.Editor
                ' Walks the menu currently attached to the mask editor, which SetContextMenu set
                ' to this manager's MyContext.
                For Each mItem As MenuItem In MyMaskEditor.ContextMenu.MenuItems
                    ' This must match the help item caption set in SetJalnorexContextMenu.
                    If mItem.Text.Equals("項目ヘルプ") Then Continue For
                    mItem.Enabled = False
                    mItem.Visible = False
                Next mItem
            End If
#End Region

        End Sub

        ''' <summary>
        ''' Same type-name dispatch as the popup handler; an editor of any other type is ignored.
        ''' The same holds for the Copy, Paste, Select All and Undo handlers below.
        ''' </summary>
        Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click
            Dim MyCell As Cell = MySheet.ActiveCell
            Dim MyTextEditor As TextEditor
            Dim MyNumberEditor As NumberEditor
            Dim MyComboBoxEditor As ComboBoxEditor
            Dim MySuperiorComboEditor As SuperiorComboEditor
            Dim MyDateEditor As DateEditor
            Dim MyMaskEditor As MaskEditor
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    MyTextEditor = MyCell.Editor
                    MyTextEditor.Cut()
                Case "MaskEditor"
                    MyMaskEditor = MyCell.Editor
                    MyMaskEditor.Cut()
                Case "NumberEditor"
                    MyNumberEditor = MyCell.Editor
                    MyNumberEditor.Cut()
                Case "ComboBoxEditor"
                    MyComboBoxEditor = MyCell.Editor
                    MyComboBoxEditor.Cut()
                Case "SuperiorComboEditor"
                    MySuperiorComboEditor = MyCell.Editor
                    MySuperiorComboEditor.Cut()
                Case "DateEditor"
                    MyDateEditor = MyCell.Editor
                    MyDateEditor.Cut()
            End Select
        End Sub

        ''' <summary>
        ''' Copies the editor's selection; the Copy item is enabled only when the popup found a
        ''' non-empty selection.
        ''' </summary>
        Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
            Dim MyCell As Cell = MySheet.ActiveCell
            Dim MyTextEditor As TextEditor
            Dim MyNumberEditor As NumberEditor
            Dim MyComboBoxEditor As ComboBoxEditor
            Dim MySuperiorComboEditor As SuperiorComboEditor
            Dim MyDateEditor As DateEditor
            Dim MyMaskEditor As MaskEditor

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    MyTextEditor = MyCell.Editor
                    MyTextEditor.Copy()
                Case "MaskEditor"
                    MyMaskEditor = MyCell.Editor
                    MyMaskEditor.Copy()
                Case "NumberEditor"
                    MyNumberEditor = MyCell.Editor
                    MyNumberEditor.Copy()
                Case "ComboBoxEditor"
                    MyComboBoxEditor = MyCell.Editor
                    MyComboBoxEditor.Copy()
                Case "SuperiorComboEditor"
                    MySuperiorComboEditor = MyCell.Editor
                    MySuperiorComboEditor.Copy()
                Case "DateEditor"
                    MyDateEditor = MyCell.Editor
                    MyDateEditor.Copy()
            End Select
        End Sub

        ''' <summary>
        ''' Pastes into the active cell's editor; other editor types are ignored.
        ''' </summary>
        Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
            Dim MyCell As Cell = MySheet.ActiveCell
            Dim MyTextEditor As TextEditor
            Dim MyNumberEditor As NumberEditor
            Dim MyComboBoxEditor As ComboBoxEditor
            Dim MySuperiorComboEditor As SuperiorComboEditor
            Dim MyDateEditor As DateEditor
            Dim MyMaskEditor As MaskEditor

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    MyTextEditor = MyCell.Editor
                    MyTextEditor.Paste()
                Case "MaskEditor"
                    MyMaskEditor = MyCell.Editor
                    MyMaskEditor.Paste()
                Case "NumberEditor"
                    MyNumberEditor = MyCell.Editor
                    MyNumberEditor.Paste()
                Case "ComboBoxEditor"
                    MyComboBoxEditor = MyCell.Editor
                    MyComboBoxEditor.Paste()
                Case "SuperiorComboEditor"
                    MySuperiorComboEditor = MyCell.Editor
                    MySuperiorComboEditor.Paste()
                Case "DateEditor"
                    MyDateEditor = MyCell.Editor
                    MyDateEditor.Paste()
            End Select
        End Sub

        ''' <summary>
        ''' Selects the whole text in the editor; the item is disabled for empty text by the popup
        ''' handler.
        ''' </summary>
        Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
            Dim MyCell As Cell = MySheet.ActiveCell
            Dim MyTextEditor As TextEditor
            Dim MyNumberEditor As NumberEditor
            Dim MyComboBoxEditor As ComboBoxEditor
            Dim MySuperiorComboEditor As SuperiorComboEditor
            Dim MyDateEditor As DateEditor
            Dim MyMaskEditor As MaskEditor

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    MyTextEditor = MyCell.Editor
                    MyTextEditor.SelectAll()
                Case "MaskEditor"
                    MyMaskEditor = MyCell.Editor
                    MyMaskEditor.SelectAll()
                Case "NumberEditor"
                    MyNumberEditor = MyCell.Editor
                    MyNumberEditor.SelectAll()
                Case "ComboBoxEditor"
                    MyComboBoxEditor = MyCell.Editor
                    MyComboBoxEditor.SelectAll()
                Case "SuperiorComboEditor"
                    MySuperiorComboEditor = MyCell.Editor
                    MySuperiorComboEditor.SelectAll()
                Case "DateEditor"
                    MyDateEditor = MyCell.Editor
                    MyDateEditor.SelectAll()
            End Select
        End Sub

        ''' <summary>
        ''' Undoes the editor's last change; the item is enabled only when the editor reported
        ''' CanUndo at popup time.
        ''' </summary>
        Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
            Dim MyCell As Cell = MySheet.ActiveCell
            Dim MyTextEditor As TextEditor
            Dim MyNumberEditor As NumberEditor
            Dim MyComboBoxEditor As ComboBoxEditor
            Dim MySuperiorComboEditor As SuperiorComboEditor
            Dim MyDateEditor As DateEditor
            Dim MyMaskEditor As MaskEditor

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    MyTextEditor = MyCell.Editor
                    MyTextEditor.Undo()
                Case "MaskEditor"
                    MyMaskEditor = MyCell.Editor
                    MyMaskEditor.Undo()
                Case "NumberEditor"
                    MyNumberEditor = MyCell.Editor
                    MyNumberEditor.Undo()
                Case "ComboBoxEditor"
                    MyComboBoxEditor = MyCell.Editor
                    MyComboBoxEditor.Undo()
                Case "SuperiorComboEditor"
                    MySuperiorComboEditor = MyCell.Editor
                    MySuperiorComboEditor.Undo()
                Case "DateEditor"
                    MyDateEditor = MyCell.Editor
                    MyDateEditor.Undo()
            End Select
        End Sub

        ''' <summary>
        ''' The item's Checked still shows the state before this click, so the inverse is passed.
        ''' SetCellWriteOnly then sets Checked to the new value. Example: Checked False, so it calls
        ''' SetCellWriteOnly(pos, True), which ticks the item.
        ''' </summary>
        Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
            If Me.OverWriteMenu.Checked Then
                MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, False)
            Else
                MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, True)
            End If
        End Sub

        ''' <summary>
        ''' Equalized text is turned off first, because SetCellEqualizeText(False) strips the
        ''' padding and would otherwise leave the text centered. Then the alignment is set and edit
        ''' mode is ended so the cell redraws with it. Left and Center follow the same steps.
        ''' </summary>
        Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
            If IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If
            With MySheet.ActivePosition
                MySheet.Item(.Column, .Row).AlignHorizontal = AlignHorizontal.Right
            End With
            MySheet.KeyAction(KeyAction.ExitEditMode)
        End Sub

        ''' <summary>
        ''' Same steps as the right-align handler, with left alignment.
        ''' </summary>
        Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
            If IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If
            With MySheet.ActivePosition
                MySheet.Item(.Column, .Row).AlignHorizontal = AlignHorizontal.Left
            End With
            MySheet.KeyAction(KeyAction.ExitEditMode)
        End Sub

        ''' <summary>
        ''' Same steps as the right-align handler, with center alignment.
        ''' </summary>
        Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
            If IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If
            With MySheet.ActivePosition
                MySheet.Item(.Column, .Row).AlignHorizontal = AlignHorizontal.Center
            End With
            MySheet.KeyAction(KeyAction.ExitEditMode)
        End Sub

        ''' <summary>
        ''' Sets this manager's flag, then the controller's setter stores it in the table entry for
        ''' the active cell and pads the text. The two are the same object when the menu belongs to
        ''' the active cell.
        ''' </summary>
        Private Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EqualizeMenu.Click
            IsEqualizeText = True
            MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, True)
        End Sub

        ''' <summary>
        ''' Switches the help controller to item-help mode for the form, then shows help for the
        ''' active cell through ShowAutoHelp, whose ID depends on the sheet's HelpKind.
        ''' </summary>
        Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
            HelpController.Instance.SetItemHelpMode(CType(MySheet.FindForm, FormBase))
            'HelpMenuを押下された時のShowは項目のヘルプ
            MySheet.Controller.ShowAutoHelp(MySheet.ActivePosition)
        End Sub

    End Class

#Region "##コンストラクタ"
    ''' <summary>
    ''' Only the sheet is stored. The cell table stays Nothing until InitSheet or InitCell runs, and
    ''' CellEntered, CellLeaved and the other event hooks return early while it is Nothing.
    ''' </summary>
    Public Sub New(ByVal MySheet As JalnorexSheetEx)
        m_MySheet = MySheet
    End Sub
#End Region

#Region "###データプロパティ"

    ''' <summary>
    ''' Read by OnKeyDown to decide whether Enter moves the active cell.
    ''' </summary>
    Public Property IsFocusMoveOnEnter() As Boolean
        Get
            Return m_IsFocusMoveOnEnter
        End Get
        Set(ByVal value As Boolean)
            m_IsFocusMoveOnEnter = value
        End Set
    End Property

    ' セル移動が動かないため。
    Public Property IsCellMoveOnTab() As Boolean
        Get
            Return m_IsCellMoveOnTab
        End Get
        Set(ByVal value As Boolean)
            m_IsCellMoveOnTab = value
        End Set
    End Property

    ' 「項目移動がなくなる」ため。
    Public Property IsMoveOnTab() As Boolean
        Get
            Return m_IsMoveOnTab
        End Get
        Set(ByVal value As Boolean)
            m_IsMoveOnTab = value
        End Set
    End Property

#Region "##一時退避"
    ''' <summary>
    ''' Changing this affects managers created afterwards, because SetInitCellData copies it.
    ''' CellNotifyProcess reads it directly on every text change of a mask cell.
    ''' </summary>
    Public Property IsSubstituteTextEditor() As Boolean
        Get
            Return m_IsSubstituteTextEditor
        End Get
        Set(ByVal value As Boolean)
            m_IsSubstituteTextEditor = value
        End Set
    End Property
#End Region

#End Region

#Region "###セルデータ管理の前処理"

    ''' <summary>
    ''' Builds a manager with default state for one cell. It does not create a context menu; the
    ''' callers call SetJalnorexContextMenu themselves.
    ''' </summary>
    Private Function SetInitCellData(ByVal CellPos As Position) As CellManager
        Dim CellData As New CellManager(m_MySheet)
        With CellData
            ' A cell whose back color equals the sheet's back color counts as following the
            ' sheet's row colors. It stores empty colors instead of copying them.
            If IsAlternateColor(CellPos) Then
                .BasicBackColor = Nothing
                .BasicForeColor = Nothing
            Else
                .BasicBackColor = m_MySheet(CellPos.Column, CellPos.Row).BackColor
                .BasicForeColor = m_MySheet(CellPos.Column, CellPos.Row).ForeColor
            End If
            .IsError = False
            .IsFocus = False
            .IsOverWrite = False
            .LastEvent = ""
            ' ErrorInfo is a structure held in a field of a class, so these member assignments
            ' change the manager's own copy in place. A blank TipInfo means CellEntered and
            ' ShowTip find an empty caption and show nothing.
            .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            .ErrorInfo.TipControl = Nothing
            .IsResultCell = False
            .UseOverWrite = True
            .IsSelectAll = True

#Region "##一時退避"
            ' The substitute-text flag applies only to mask editors; every other cell gets False
            ' whatever the sheet default is.
            If TypeOf m_MySheet(CellPos.Column, CellPos.Row).Editor Is MaskEditor Then
                .IsSubstituteTextEditor = m_IsSubstituteTextEditor
            Else
                .IsSubstituteTextEditor = False
            End If
#End Region

        End With
        Return CellData
    End Function

    '指定テーブルのセル情報のみシート内にコピー
    Private Sub CopyCellManager(ByVal SourceCellPos As Position, ByVal TargetCellPos As Position)
        ' Both entries are read first and created below if missing, so the copy always has a
        ' source and a target manager.
        Dim SourceData As CellManager = m_ManageTable(SourceCellPos.Column, SourceCellPos.Row)
        Dim SourceCell As Cell = m_MySheet(SourceCellPos.Column, SourceCellPos.Row)
        Dim TargetData As CellManager = m_ManageTable(TargetCellPos.Column, TargetCellPos.Row)
        Dim TargetCell As Cell = m_MySheet(TargetCellPos.Column, TargetCellPos.Row)

        If SourceData Is Nothing Then
            SupplementCellData(SourceCellPos)
            SourceData = m_ManageTable(SourceCellPos.Column, SourceCellPos.Row)
        End If
        If TargetData Is Nothing Then
            SupplementCellData(TargetCellPos)
            TargetData = m_ManageTable(TargetCellPos.Column, TargetCellPos.Row)
        End If

        TargetData.BasicBackColor = SourceData.BasicBackColor
        TargetData.BasicForeColor = SourceData.BasicForeColor
        TargetData.IsError = SourceData.IsError
        TargetData.IsOverWrite = SourceData.IsOverWrite
        TargetData.IsEqualizeText = SourceData.IsEqualizeText
        TargetData.IsSubstituteTextEditor = SourceData.IsSubstituteTextEditor
        TargetData.IsSelectAll = SourceData.IsSelectAll
        ' Focus is not copied. The target's focus flag is cleared and LastEvent is recomputed from
        ' its just-copied error and overwrite flags. Example: source focused and in error, so the
        ' target gets LastEvent Error.
        If SourceData.LastEvent = ConstEventFocus Then
            ClearCellStatus(TargetData, ConstEventFocus)
        Else
            TargetData.LastEvent = SourceData.LastEvent
        End If
        ' The tip is copied into a new TipInfo so the two cells do not share one object. The
        ' display control is not copied, so the target's tip appears only when ShowTip runs for
        ' it.
        If Not (SourceData.ErrorInfo.CellTip Is Nothing) Then
            TargetData.ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            TargetData.ErrorInfo.CellTip.Text = SourceData.ErrorInfo.CellTip.Text
            TargetData.ErrorInfo.CellTip.Caption = SourceData.ErrorInfo.CellTip.Caption
            TargetData.ErrorInfo.CellTip.Icon = SourceData.ErrorInfo.CellTip.Icon
            TargetData.ErrorInfo.TipControl = Nothing
        End If
        ' The target gets a freshly built menu, which has no overwrite item. IsResultCell is then
        ' reset so that SetResultCell(True) below does not exit early, and adds the overwrite item
        ' to this new menu.
        SetJalnorexContextMenu(TargetCellPos)
        TargetData.IsResultCell = False

        If SourceData.IsResultCell Then
            SetResultCell(TargetCellPos, True)
            ' The overwrite check is copied only after SetResultCell has created the target's
            ' overwrite item.
            TargetData.OverWriteMenu.Checked = SourceData.OverWriteMenu.Checked
        End If

        ' Alignment checks, the cell's alignment and the enabled states of the alignment items are
        ' copied so the target's menu matches the source.
        TargetData.LeftMenu.Checked = SourceData.LeftMenu.Checked
        TargetData.RightMenu.Checked = SourceData.RightMenu.Checked
        TargetData.CenterMenu.Checked = SourceData.CenterMenu.Checked
        TargetCell.AlignHorizontal = SourceCell.AlignHorizontal
        TargetData.LeftMenu.Enabled = SourceData.LeftMenu.Enabled
        TargetData.RightMenu.Enabled = SourceData.RightMenu.Enabled
        TargetData.CenterMenu.Enabled = SourceData.CenterMenu.Enabled
        ' The equalize item exists only for text and mask cells, so its enabled state is copied
        ' only when both cells have one.
        If Not (TargetData.EqualizeMenu Is Nothing) And Not (SourceData.EqualizeMenu Is Nothing) Then
            TargetData.EqualizeMenu.Enabled = SourceData.EqualizeMenu.Enabled
        End If
        TargetData.EqualizeLength = SourceData.EqualizeLength

    End Sub

#End Region

#Region "###行・列変更制御"

    '行の挿入イベントと連動
    Friend Sub RowInserted(Start As Integer, Count As Integer)

        ' The new table is sized to the sheet as it is now, already including the inserted rows. j
        ' walks the old rows. Example: Start 2, Count 1, MaxRows now 5 gives new rows 0 and 1 from
        ' old 0 and 1, a fresh row 2, and rows 3 and 4 from old 2 and 3.
        Dim TempManageTable(,) As CellManager = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}

        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            Dim j As Integer = 0
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                ' Rows outside the inserted block keep their old managers, shifted down by Count
                ' once past Start.
                If row < Start Or row >= Start + Count Then
                    '挿入するセルよりも上の場合、元のインデックスをコピー
                    TempManageTable(col, row) = m_ManageTable(col, j)
                    j = j + 1
                Else
                    '挿入するセルの場合、設定内容をコピー
                    'カレントから設定内容をコピー
                    m_MySheet.Copy(m_MySheet, _
                                                New Range(col, Start, col, Start), _
                                                New Position(col, row), _
                                                DataTransferMode.ConvertRangeFormulaToPositionFormula)

                    ' The manager is created after the cell format copy, so SetInitCellData reads
                    ' the colors and editor the copy left on the cell.
                    TempManageTable(col, row) = SetInitCellData(New Position(col, row))
                End If
            Next
        Next

        '管理テーブルを行数を変更してコピー
        m_ManageTable = Nothing
        ' The old array reference is replaced; no managers are disposed here.
        m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
        m_ManageTable = TempManageTable

        ' Every cell's focus state and color is refreshed, because rows shifted and the active
        ' position may now belong to a different manager.
        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            For row As Integer = 0 To m_MySheet.MaxRows - 1

                ResetFocusStatusEx(col, row)

                SetCellColorByManager(New Position(col, row))
            Next
        Next

        ' Only the inserted rows get editor settings and a fresh context menu; shifted rows keep
        ' theirs.
        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            ' 上書き不可となる
            For row As Integer = Start To Start + Count - 1
                SetCellEditorFormat(New Position(col, row))
                SetJalnorexContextMenu(New Position(col, row))
            Next

        Next
    End Sub

    '行の削除イベントと連動
    Friend Sub RowRemoved(Start As Integer, Count As Integer)

        ' The new table is sized to the sheet after removal, while the loop runs over the old
        ' table's rows. Example: Start 1, Count 2, old rows 0 to 4 give new 0 from old 0, new 1
        ' from old 3 and new 2 from old 4.
        Dim TempManageTable(,) As CellManager = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}

        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            Dim j As Integer = 0
            For row As Integer = 0 To UBound(m_ManageTable, 2)
                If row < Start Or row >= Start + Count Then
                    TempManageTable(col, j) = m_ManageTable(col, row)
                    j = j + 1
                End If
            Next
        Next

        '管理テーブルを行数を変更してコピー
        m_ManageTable = Nothing
        m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
        m_ManageTable = TempManageTable

        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                ResetFocusStatusEx(col, row)
                SetCellColorByManager(New Position(col, row))
            Next
        Next
    End Sub


    '行追加制御
    Friend Sub RowAdded()
        ' Called by AddLine after MaxRows has been raised by one, so Size is the index of the new
        ' last row.
        Dim Size As Integer = m_MySheet.MaxRows - 1
        Dim row As Integer, Col As Integer
        Dim NewData As CellManager(,) = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}

        ' Size 0 means the sheet went from no rows to one, so there is no previous row to copy
        ' from and the whole table is rebuilt by InitSheet.
        If Size = 0 Then
            InitSheet()
            For col = 0 To m_MySheet.MaxColumns - 1
                For row = 0 To m_MySheet.MaxRows - 1
                    ResetFocusStatusEx(col, row)
                    SetCellColorByManager(New Position(col, row))
                Next
            Next
        Else
            ' Existing managers for rows 0 to Size - 1 carry over unchanged. The new row copies
            ' the cell format of the row above, then takes that row's basic colors, so a focus or
            ' error color on the row above is not copied down.
            For col = 0 To UBound(NewData, 1)
                For row = 0 To Size - 1
                    If m_ManageTable(col, row) IsNot Nothing Then
                        NewData(col, row) = m_ManageTable(col, row)
                    End If
                Next
                m_MySheet.Copy(New Range(col, Size - 1, col, Size - 1), New Position(col, Size), DataTransferMode.ConvertRangeFormulaToPositionFormula)
                'セルのBackColor,ForeColorを最終列セルからコピーする
                If Not (m_ManageTable(col, Size - 1) Is Nothing Or m_MySheet(col, Size) Is Nothing) Then
                    m_MySheet(col, Size).BackColor = m_ManageTable(col, Size - 1).BasicBackColor
                    m_MySheet(col, Size).ForeColor = m_ManageTable(col, Size - 1).BasicForeColor
                End If

                ' The new manager is made after the colors are set, so SetInitCellData records the
                ' row above's basic colors, unless they equal the sheet background.
                NewData(col, Size) = SetInitCellData(New Position(col, Size))
            Next
            m_ManageTable = Nothing
            m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
            m_ManageTable = NewData
            For col = 0 To NewData.GetUpperBound(0)
                For row = 0 To NewData.GetUpperBound(1)
                    SetCellColorByManager(New Position(col, row))
                Next
            Next
        End If

        ' Gives each cell of the last row a context menu, which the new managers created above do
        ' not yet have.
        For Col = 0 To m_MySheet.MaxColumns - 1
            SetJalnorexContextMenu(New Position(Col, m_MySheet.MaxRows - 1))
        Next

    End Sub

    '列の挿入イベントと連動
    Private Sub ColumnInserted(Start As Integer, Count As Integer)

        ' Column counterpart of RowInserted. AddColumn also calls it with Start set to the old
        ' column count. Example: 3 columns plus 2 gives Start 3, so columns 0 to 2 keep their
        ' managers and 3 and 4 get new ones.
        Dim TempManageTable(,) As CellManager = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}

        For row As Integer = 0 To m_MySheet.MaxRows - 1
            Dim j As Integer = 0
            For col As Integer = 0 To m_MySheet.MaxColumns - 1

                If col < Start Or col >= Start + Count Then
                    TempManageTable(col, row) = m_ManageTable(j, row)
                    j = j + 1
                Else
                    ' New cells take the basic colors of the old column at the insertion index.
                    ' When Start lies past the old table, as when appending, this is skipped and
                    ' the cells keep the colors the sheet gave them.
                    If UBound(m_ManageTable, 1) >= Start Then
                        If m_ManageTable(Start, row) IsNot Nothing Then
                            m_MySheet(col, row).BackColor = m_ManageTable(Start, row).BasicBackColor
                            m_MySheet(col, row).ForeColor = m_ManageTable(Start, row).BasicForeColor
                        End If
                    End If
                    ' Created after the color assignment so SetInitCellData records those colors
                    ' as the basic ones.
                    TempManageTable(col, row) = SetInitCellData(New Position(col, row))
                End If
            Next
        Next

        '管理テーブルを列数を変更してコピー
        m_ManageTable = Nothing
        m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
        m_ManageTable = TempManageTable

        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                ResetFocusStatusEx(col, row)
                SetCellColorByManager(New Position(col, row))
            Next
        Next

        ' Only the inserted columns get editor settings and a new context menu.
        For row As Integer = 0 To m_MySheet.MaxRows - 1
            For col As Integer = Start To (Start + Count - 1)

                'セルの編集属性を取得する
                SetCellEditorFormat(New Position(col, row))

                SetJalnorexContextMenu(New Position(col, row))
            Next
        Next

    End Sub

    '列の削除イベントと連動
    Private Sub ColumnRemoved(Start As Integer, Count As Integer)

        ' Column counterpart of RowRemoved. Managers of the removed columns are skipped and the
        ' rest close up to the left in order.
        Dim TempManageTable(,) As CellManager = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}

        For row As Integer = 0 To m_MySheet.MaxRows - 1
            Dim j As Integer = 0
            For col As Integer = 0 To UBound(m_ManageTable, 1)

                If col < Start Or col >= Start + Count Then
                    TempManageTable(j, row) = m_ManageTable(col, row)
                    j = j + 1
                End If
            Next
        Next

        '管理テーブルを列数を変更してコピー
        m_ManageTable = Nothing
        m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
        m_ManageTable = TempManageTable

        ' Refreshes focus and color for every cell, because surviving columns have moved.
        For col As Integer = 0 To TempManageTable.GetUpperBound(0)
            For row As Integer = 0 To TempManageTable.GetUpperBound(1)
                ResetFocusStatusEx(col, row)
                SetCellColorByManager(New Position(col, row))
            Next
        Next

    End Sub

#End Region

#Region "###フォーカス管理"

    'フォーカス情報を更新する
    Friend Sub CellEntered(ByVal CellPos As Position)
        ' Ignored before a table exists, or when it has zero length, as after ClearRowsData or
        ' ClearColumnsData.
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If

        If m_ManageTable.Length = 0 Then
            Exit Sub
        End If
        ' The position must lie inside the table; the manager is created here if this is the
        ' cell's first use.
        SupplementCellData(CellPos)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)

        'ToolTip
#Region "##ToolTip"
        ' The error tip is shown on entry only when SetCellError stored a caption.
        If MyCellData.ErrorInfo.CellTip.Caption = "" Then
            'NOP
        Else
            ShowTip(CellPos)
        End If
#End Region

        ' Focus takes over LastEvent, so the focus colors show even over an error or overwrite
        ' state while the cell is active.
        MyCellData.IsFocus = True
        MyCellData.LastEvent = ConstEventFocus
        SetCellColorByManager(CellPos)

        '最後に使用していたIMEコントロールを設定する
        If m_MySheet.Item(CellPos.Column, CellPos.Row).ImeMode = ImeMode.NoControl Then
            m_MySheet.Item(CellPos.Column, CellPos.Row).ImeMode = lastImeMode
        End If

    End Sub

    'フォーカス情報を更新する
    Friend Sub CellLeaved(ByVal CellPos As Position)
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If

        If m_ManageTable.Length = 0 Then
            Exit Sub
        End If

        ' After rows or columns are removed, the previously active position can lie outside the
        ' rebuilt table, so it is ignored instead of indexed.
        If UBound(m_ManageTable, 2) < CellPos.Row Or UBound(m_ManageTable, 1) < CellPos.Column Then
            Exit Sub
        End If

        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)

        If MyCellData Is Nothing Then
            Exit Sub
        End If

        'ToolTip
#Region "##ToolTip"
        If MyCellData.ErrorInfo.CellTip.Caption = "" Then
            'NOP
        Else
            CloseTip(CellPos)
        End If
#End Region

        ' Leaving clears only the focus flag. LastEvent falls back to error, overwrite or none,
        ' and the color follows.
        ClearCellStatus(MyCellData, ConstEventFocus)
        SetCellColorByManager(CellPos)

        'フォーカスを失ったときのIMEコントロールを保持する
        If m_MySheet.ActiveCell.ImeMode <> ImeMode.Disable AndAlso m_MySheet.ActiveCell.ImeMode <> ImeMode.NoControl Then
            ' This reads the sheet's ActiveCell, not CellPos. Disable and NoControl are not
            ' recorded, so only an explicit mode is carried to the next NoControl cell.
            lastImeMode = m_MySheet.ActiveCell.ImeMode
        End If
    End Sub

    Private Sub ClearCellStatus(ByVal CellData As CellManager, ByVal ClearStatus As String)
        ' Clears one flag, then recomputes LastEvent by priority: focus, then error, then
        ' overwrite, else empty. Example: a focused cell in error that loses focus gets LastEvent
        ' Error and turns red again. An unknown status clears nothing but still recomputes.
        With CellData
            Select Case ClearStatus
                Case ConstEventFocus
                    .IsFocus = False
                Case ConstEventError
                    .IsError = False
                Case ConstEventOverWrite
                    .IsOverWrite = False
            End Select

            If .IsFocus Then
                .LastEvent = ConstEventFocus
            ElseIf .IsError Then
                .LastEvent = ConstEventError
            ElseIf .IsOverWrite Then
                .LastEvent = ConstEventOverWrite
            Else
                .LastEvent = ""
            End If
        End With
    End Sub

    'すべてのセルについてフォーカス情報を更新する
    Private Sub ResetFocusStatus()
        ' Whole-table form of ResetFocusStatusEx. It indexes every entry without a Nothing check,
        ' so every entry has to exist.
        For col As Integer = 0 To UBound(m_ManageTable, 1)
            For row As Integer = 0 To UBound(m_ManageTable, 2)
                If m_MySheet.ActivePosition.Column = col And m_MySheet.ActivePosition.Row = row Then
                    If CType(m_MySheet, Control).Focused Then
                        m_ManageTable(col, row).IsFocus = True
                        m_ManageTable(col, row).LastEvent = ConstEventFocus
                    End If
                Else
                    If m_ManageTable(col, row).IsFocus Then
                        ClearCellStatus(m_ManageTable(col, row), ConstEventFocus)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Used after the table is rebuilt. The active cell is marked focused, with its manager created
    ''' if needed, only when the sheet control has focus. Any other cell still flagged as focused
    ''' has that flag cleared.
    ''' </summary>
    Private Sub ResetFocusStatusEx(ByVal cidx As Integer, ByVal ridx As Integer)

        If m_MySheet.ActivePosition.Column = cidx And m_MySheet.ActivePosition.Row = ridx Then

            If CType(m_MySheet, Control).Focused Then
                SupplementCellData(New Position(cidx, ridx))
                m_ManageTable(cidx, ridx).IsFocus = True
                m_ManageTable(cidx, ridx).LastEvent = ConstEventFocus
            End If

        Else

            If Not m_ManageTable(cidx, ridx) Is Nothing AndAlso _
                m_ManageTable(cidx, ridx).IsFocus = True Then
                ClearCellStatus(m_ManageTable(cidx, ridx), ConstEventFocus)
            End If

        End If

    End Sub

#End Region

#Region "###セルデータ操作"

    ''' <summary>
    ''' Creates the manager for a cell on first use. The entry is stored before
    ''' SetJalnorexContextMenu runs, so that call finds it and does not come back here. The
    ''' position must lie inside the table, otherwise the array index fails.
    ''' </summary>
    Private Sub SupplementCellData(ByVal CellPos As Position)
        If m_ManageTable(CellPos.Column, CellPos.Row) Is Nothing Then
            Dim MyPos As New Position(CellPos.Column, CellPos.Row)
            m_ManageTable(CellPos.Column, CellPos.Row) = SetInitCellData(MyPos)
            ' Colors are applied from the new entry straight away, then the menu and editor
            ' settings, the same order InitSheet uses for every cell.
            SetCellColorByManager(MyPos)
            DisposeContextMenu(MyPos)
            SetJalnorexContextMenu(MyPos)
            'CellEditor,Format　設定用メソッドの呼び出し処理
            SetCellEditorFormat(MyPos)
        End If
    End Sub

    'すべてが選択された状態で編集を行う
    Public Sub SetCellSelectAll(ByVal CellPos As Position, ByVal Status As Boolean)
        ' Every public accessor from here on follows the same pattern: read the entry, create it
        ' with SupplementCellData if it is missing, then read it again.
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        MyCellData.IsSelectAll = Status
    End Sub

    'すべてが選択された状態で編集を行う
    Public Function IsCellSelectAll(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.IsSelectAll
    End Function

    '指定したセルをEqualizeTextにする
    Public Sub SetCellEqualizeText(ByVal CellPos As Position, ByVal Status As Boolean)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' The flag is stored before SetEqualizeCell runs, because that method reads it back
        ' through IsEqualizeText.
        MyCellData.IsEqualizeText = Status
        SetEqualizeCell(CellPos)
    End Sub

    '指定したセルがEqualizeTextかを返します
    Public Function IsEqualizeText(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.IsEqualizeText
    End Function

    '指定したセルのEqualizeTextを設定します
    Private Sub SetEqualizeCell(ByVal CellPos As Position)
        ' Any edit in progress is ended before the text is rewritten, and again at the end.
        Dim Length As Integer
        Dim MyCell As Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)

        m_MySheet.KeyAction(KeyAction.ExitEditMode)

        ' Only text and mask editors are padded or unpadded; every other editor type is left
        ' unchanged.
        If MyCell.Editor.GetType.Name = "TextEditor" Then
            Dim MyEditor As TextEditor = CType(MyCell.Editor, TextEditor)
            If IsEqualizeText(CellPos) Then
                Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
                If MyCellData Is Nothing Then
                    SupplementCellData(CellPos)
                    MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
                End If

                ' Width rule: no explicit length uses the editor's MaxLength; a MaxLength of 0
                ' uses the explicit length; otherwise the smaller one wins. Example: explicit 6
                ' and MaxLength 4 give 4, while explicit 3 and MaxLength 10 give 3.
                If MyCellData.EqualizeLength = 0 Then
                    Length = MyEditor.MaxLength
                ElseIf MyEditor.MaxLength = 0 Then
                    Length = MyCellData.EqualizeLength
                Else
                    If MyCellData.EqualizeLength > MyEditor.MaxLength Then
                        Length = MyEditor.MaxLength
                    Else
                        Length = MyCellData.EqualizeLength
                    End If
                End If
                ' The text is padded to the chosen width with Library.Strings.EqualizeText and
                ' centered. The later alignment menu handlers turn equalizing off before setting
                ' another alignment.
                m_MySheet.Item(CellPos.Column, CellPos.Row).Text = Library.Strings.EqualizeText(MyCell.Text, Length)
                MyCell.AlignHorizontal = AlignHorizontal.Center
            Else
                ' Turning equalizing off strips spaces from the text with
                ' Library.Strings.RemoveSpace, the same call GetDBValue uses for equalized cells.
                MyCell.Text = Library.Strings.RemoveSpace(MyCell.Text)
            End If
        ElseIf MyCell.Editor.GetType.Name = "MaskEditor" Then
            Dim MyEditor As MaskEditor = CType(MyCell.Editor, MaskEditor)
            If IsEqualizeText(CellPos) Then
                ' No Nothing check is needed here, because the IsEqualizeText call just above has
                ' already created the entry.
                Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)

#Region "##一時退避"
                ' The mask's length is taken from its pattern. The pattern is split at each '}'
                ' and the number after the first comma in each piece is summed. Example: pieces
                ' ending in ",5" and ",3" give 8. A piece with no comma, or a comma at index 0,
                ' adds nothing.
                Dim length2 As Integer = 0
                Dim patterns As String() = MyEditor.Format.Pattern.Split(New Char() {"}"c})
                For Each pattern As String In patterns
                    Dim i As Integer = pattern.IndexOf(","c)
                    If i > 0 Then
                        length2 += NullReplace.NInt(pattern.Remove(0, i + 1))
                    End If
                Next
#End Region

                ' The same smaller-wins rule as for text editors, using the pattern length in
                ' place of MaxLength.
                If MyCellData.EqualizeLength = 0 Then
                    Length = length2
                ElseIf length2 = 0 Then
                    Length = MyCellData.EqualizeLength
                Else
                    If MyCellData.EqualizeLength > length2 Then
                        Length = length2
                    Else
                        Length = MyCellData.EqualizeLength
                    End If
                End If

                m_MySheet.Item(CellPos.Column, CellPos.Row).Text = Library.Strings.EqualizeText(MyCell.Text, Length)
                MyCell.AlignHorizontal = AlignHorizontal.Center
            Else
                MyCell.Text = Library.Strings.RemoveSpace(MyCell.Text)
            End If
        End If

#Region "##一時退避"
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
#End Region

    End Sub

    '指定したセルの均等割りの文字数を設定します。（マスクとテキストエディタで挙動が違う）
    Public Sub SetCellEqualizeLength(ByVal CellPos As Position, ByVal Length As Integer)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' Only stores the width; it takes effect the next time SetEqualizeCell runs for this cell,
        ' through SetCellEqualizeText.
        MyCellData.EqualizeLength = Length
    End Sub

    '指定したセルの均等割りの文字数を返します。（マスクとテキストエディタで挙動が違う）
    Public Function GetCellEqualizeLength(ByVal CellPos As Position) As Integer
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.EqualizeLength
    End Function

    Public Sub SetIsCellSubstituteTextEditor(ByVal CellPos As Position, ByVal Status As Boolean)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' Changes how GetDBValue reads this mask cell and whether its context menu is reduced to
        ' the help item. The sheet-wide flag that CellNotifyProcess reads is not affected.
        MyCellData.IsSubstituteTextEditor = Status
    End Sub

    Public Function IsCellSubstituteTextEditor(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.IsSubstituteTextEditor
    End Function

#End Region

#Region "###上書き制御・計算結果表示制御"

    '指定セルを計算結果表示セルとして設定する
    Public Sub SetResultCell(ByVal CellPos As Position, ByVal Status As Boolean)

        ' Returns early only when the cell is already a result cell and True is asked for again. A
        ' False request always runs and rebuilds the menu, so calling it twice with False is
        ' harmless.
        If IsResultCell(CellPos) = Status And Status Then Exit Sub

        ' Edit mode ends before the editor's menu and ReadOnly state are changed.
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        Dim MyCell As Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If

        ' A new menu built by SetJalnorexContextMenu never contains the overwrite item, so
        ' turning the state off here drops that item from the menu.
        If MyCellData.MyContext Is Nothing Or Status = False Then
            SetJalnorexContextMenu(CellPos)
        End If

        ' A new overwrite item is created on each call and placed at the top of the menu. It is
        ' enabled only if overwrite is usable for the cell.
        If Status Then
            MyCellData.OverWriteMenu = New MenuItem("上書きする(&W)")
            MyCellData.OverWriteMenu.Enabled = MyCellData.UseOverWrite
            ' The overwrite item and its separator go to positions 0 and 1, ahead of the
            ' alignment items that SetJalnorexContextMenu adds first.
            MyCellData.MyContext.MenuItems.Add(0, MyCellData.OverWriteMenu)
            MyCellData.MyContext.MenuItems.Add(1, New MenuItem("-"))
        End If

        ' Only text, number and mask editors are given the menu and made read-only here; other
        ' editor types keep their current menu and state.
        Select Case MyCell.Editor.GetType.Name
            Case "TextEditor"
                Dim InclutedCellEditor As New TextEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyCellData.MyContext
                InclutedCellEditor.ReadOnly = Status

                MyCell.Editor = InclutedCellEditor
            Case "NumberEditor"
                Dim InclutedCellEditor As New NumberEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyCellData.MyContext
                InclutedCellEditor.ReadOnly = Status

                MyCell.Editor = InclutedCellEditor
            Case "MaskEditor"
                Dim InclutedCellEditor As New MaskEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyCellData.MyContext
                InclutedCellEditor.ReadOnly = Status

                MyCell.Editor = InclutedCellEditor
        End Select

        ' The flag is recorded after the editor change, and SetCellColorByManager below uses it to
        ' pick the result-cell colors.
        MyCellData.IsResultCell = Status

        ' Clearing result mode also clears any overwrite state, so LastEvent falls back to focus,
        ' error or none.
        If Not Status Then
            ClearCellStatus(MyCellData, ConstEventOverWrite)
        End If

        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
    End Sub

    '指定セルは計算結果表示セルかを返します
    Public Function IsResultCell(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.IsResultCell
    End Function

    ''' <summary>
    ''' Value True turns overwrite on for the cell and makes its editor editable; False makes it
    ''' read-only again. A call that matches the current state returns early, so the sheet gets no
    ''' OverWriteCheckedChange notice for it.
    ''' </summary>
    Public Sub SetCellWriteOnly(ByVal CellPos As Position, ByVal Value As Boolean)
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        Dim MyCell As Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If

        If MyCellData.IsOverWrite = Value Then
            Exit Sub
        End If

        If Value Then
            MyCellData.IsOverWrite = True
            ' A focused cell keeps LastEvent Focus, so the overwrite color appears only once the
            ' cell loses focus.
            If MyCellData.LastEvent <> ConstEventFocus Then
                MyCellData.LastEvent = ConstEventOverWrite
            End If
        Else
            ClearCellStatus(MyCellData, ConstEventOverWrite)
        End If

        ' ReadOnly is the inverse of the overwrite state, for text, number and mask editors only.
        Select Case MyCell.Editor.GetType.Name
            Case "TextEditor"
                Dim InclutedCellEditor As TextEditor
                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ReadOnly = Not Value
                MyCell.Editor = InclutedCellEditor
            Case "NumberEditor"
                Dim InclutedCellEditor As NumberEditor
                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ReadOnly = Not Value
                MyCell.Editor = InclutedCellEditor
            Case "MaskEditor"
                Dim InclutedCellEditor As MaskEditor
                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ReadOnly = Not Value
                MyCell.Editor = InclutedCellEditor
        End Select
        ' This requires the overwrite item created by SetResultCell(…, True) for this cell.
        MyCellData.OverWriteMenu.Checked = Value
        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        ' The sheet is notified last, after the editor, menu and colors already reflect the new
        ' state.
        m_MySheet.OverWriteCheckedChange(CellPos)
    End Sub

    Public Function IsCellWriteOnly(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.IsOverWrite
    End Function

    '指定セルに上書き可か設定する
    Public Sub SetCellUseOverWrite(ByVal CellPos As Position, ByVal Usable As Boolean)
        ' For result cells the overwrite item's enabled state follows Usable.
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        If MyCellData.IsResultCell Then
            MyCellData.OverWriteMenu.Enabled = Usable

            Dim MyCell As Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim InclutedCellEditor As TextEditor
                    InclutedCellEditor = MyCell.Editor
                    InclutedCellEditor.ReadOnly = Usable AndAlso Not MyCellData.IsOverWrite
                    MyCell.Editor = InclutedCellEditor
                Case "NumberEditor"
                    Dim InclutedCellEditor As NumberEditor
                    InclutedCellEditor = MyCell.Editor
                    InclutedCellEditor.ReadOnly = Usable AndAlso Not MyCellData.IsOverWrite
                    MyCell.Editor = InclutedCellEditor
                Case "MaskEditor"
                    Dim InclutedCellEditor As MaskEditor
                    InclutedCellEditor = MyCell.Editor
                    InclutedCellEditor.ReadOnly = Usable AndAlso Not MyCellData.IsOverWrite
                    MyCell.Editor = InclutedCellEditor
            End Select
        End If
        ' Stored for every cell. SetCellColorByManager reads it to decide whether overwrite and
        ' result-cell colors show, and SetResultCell reads it to enable a newly created overwrite
        ' item.
        MyCellData.UseOverWrite = Usable
        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(KeyAction.ExitEditMode)
    End Sub

    '指定セル上書き可能か返す
    Public Function GetCellUseOverWrite(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.UseOverWrite
    End Function

#End Region

#Region "###コンテキストメニューの処理"

    'セルのコンテキストメニューを初期化する。
    '※2004同一のもの
    Private Sub SetContextMenu(ByVal MyMenu As ContextMenu, ByVal MyCell As Cell)
        ' Attaches the menu to the cell's editor for the six editor types handled by name. A cell
        ' with any other editor gets no menu from this call.
        Select Case MyCell.Editor.GetType.Name
            Case "TextEditor"
                Dim InclutedCellEditor As New TextEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyMenu

                MyCell.Editor = InclutedCellEditor
            Case "NumberEditor"
                Dim InclutedCellEditor As New NumberEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyMenu

                MyCell.Editor = InclutedCellEditor
            Case "ComboBoxEditor"
                Dim InclutedCellEditor As New ComboBoxEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyMenu

                MyCell.Editor = InclutedCellEditor
            Case "SuperiorComboEditor"
                Dim InclutedCellEditor As New SuperiorComboEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyMenu

                MyCell.Editor = InclutedCellEditor
            Case "DateEditor"
                Dim InclutedCellEditor As New DateEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyMenu

                MyCell.Editor = InclutedCellEditor
            Case "MaskEditor"
                Dim InclutedCellEditor As New MaskEditor

                InclutedCellEditor = MyCell.Editor
                InclutedCellEditor.ContextMenu = MyMenu

                MyCell.Editor = InclutedCellEditor
        End Select
    End Sub

    'Sheet内の全てのセルに対し標準のコンテキストメニューを設定する。
    '汎用的に利用される事を前提に切り出したもの
    Private Sub SetJalnorexContextMenu()
        ' Builds a fresh context menu for every cell in the sheet.
        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                SetJalnorexContextMenu(New Position(col, row))
            Next
        Next
    End Sub

    '「元に戻す」、「切り取り」等標準のメニューを有するコンテキストメニューを設定する。
    'セル空間の利用上代入者セルのプロパティ追加がうまくいかない為、Class内変数化した。
    Private Sub SetJalnorexContextMenu(ByVal CellPos As Position)

        ' New menu and item objects are built on every call and replace the references in the
        ' manager. SupplementCellData and InitSheet call DisposeContextMenu just before it.
        Dim targetEditor As String
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If

        targetEditor = m_MySheet.Item(CellPos.Column, CellPos.Row).Editor.GetType.Name

        ' The alignment items start disabled; callers turn them on per cell with
        ' SetMenuLeftEnabled, SetMenuRightEnabled and SetMenuCenterEnabled.
        MyCellData.LeftMenu = New MenuItem("左寄せ")
        MyCellData.LeftMenu.Enabled = False
        MyCellData.RightMenu = New MenuItem("右寄せ")
        MyCellData.RightMenu.Enabled = False
        MyCellData.CenterMenu = New MenuItem("中央寄せ")
        MyCellData.CenterMenu.Enabled = False
        ' Only text and mask cells get an equalize item, so on a fresh manager EqualizeMenu stays
        ' Nothing for other editors, and the equalize accessors check for that.
        If targetEditor = "TextEditor" OrElse targetEditor = "MaskEditor" Then
            MyCellData.EqualizeMenu = New MenuItem("均等割り")
            MyCellData.EqualizeMenu.Enabled = False
        End If

        ' These fields are declared WithEvents, so assigning new items moves the Click handlers
        ' onto the new objects.
        MyCellData.UndoMenu = New MenuItem("元に戻す(&U)")
        MyCellData.CutMenu = New MenuItem("切り取り(&T)")
        MyCellData.CopyMenu = New MenuItem("コピー(&C)")
        MyCellData.PasteMenu = New MenuItem("貼り付け(&P)")
        MyCellData.SelectAllMenu = New MenuItem("すべて選択(&A)")
        MyCellData.HelpMenu = New MenuItem("項目ヘルプ")

        ' Item order: alignment items, then separator and equalize for text and mask cells, then
        ' undo, cut/copy/paste, select all and help, with separators between groups. SetResultCell
        ' later inserts the overwrite item and a separator at positions 0 and 1.
        MyCellData.MyContext = New ContextMenu()
        MyCellData.MyContext.MenuItems.Add(MyCellData.LeftMenu)
        MyCellData.MyContext.MenuItems.Add(MyCellData.RightMenu)
        MyCellData.MyContext.MenuItems.Add(MyCellData.CenterMenu)
        If targetEditor = "TextEditor" OrElse targetEditor = "MaskEditor" Then
            MyCellData.MyContext.MenuItems.Add("-")
            MyCellData.MyContext.MenuItems.Add(MyCellData.EqualizeMenu)
        End If
        MyCellData.MyContext.MenuItems.Add("-")
        MyCellData.MyContext.MenuItems.Add(MyCellData.UndoMenu)
        MyCellData.MyContext.MenuItems.Add("-")
        MyCellData.MyContext.MenuItems.Add(MyCellData.CutMenu)
        MyCellData.MyContext.MenuItems.Add(MyCellData.CopyMenu)
        MyCellData.MyContext.MenuItems.Add(MyCellData.PasteMenu)
        MyCellData.MyContext.MenuItems.Add("-")
        MyCellData.MyContext.MenuItems.Add(MyCellData.SelectAllMenu)
        MyCellData.MyContext.MenuItems.Add("-")
        MyCellData.MyContext.MenuItems.Add(MyCellData.HelpMenu)


        ' The finished menu is attached to the cell's editor last, once all items are in place.
        SetContextMenu(MyCellData.MyContext, m_MySheet.Item(CellPos.Column, CellPos.Row))
    End Sub

    '指定したセルの「左寄せ」メニューのEnabledを設定します
    Public Sub SetMenuLeftEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        ' The left-align item always exists once the menu is built, so no Nothing check is made;
        ' the right and center setters below rely on the same.
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        MyCellData.LeftMenu.Enabled = Enabled
    End Sub

    '指定したセルの「右寄せ」メニューのEnabledを設定します
    Public Sub SetMenuRightEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        MyCellData.RightMenu.Enabled = Enabled
    End Sub

    '指定したセルの「中央寄せ」メニューのEnabledを設定します
    Public Sub SetMenuCenterEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        MyCellData.CenterMenu.Enabled = Enabled
    End Sub

    '指定したセルの「均等割り」メニューのEnabledを設定します
    Public Sub SetMenuEqualizeEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' A cell without an equalize item ignores the request.
        If MyCellData.EqualizeMenu IsNot Nothing Then
            MyCellData.EqualizeMenu.Enabled = Enabled
        End If
    End Sub

    '指定したセルの「左寄せ」メニューのEnabledを返します
    Public Function GetMenuLeftEnabled(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.LeftMenu.Enabled
    End Function

    '指定したセルの「右寄せ」メニューのEnabledを返します
    Public Function GetMenuRightEnabled(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.RightMenu.Enabled
    End Function

    '指定したセルの「中央寄せ」メニューのEnabledを返します
    Public Function GetMenuCenterEnabled(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        Return MyCellData.CenterMenu.Enabled
    End Function

    '指定したセルの「均等割り」メニューのEnabledを返します
    Public Function GetMenuEqualizeEnabled(ByVal CellPos As Position) As Boolean
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' A cell without an equalize item reports False instead of failing.
        If MyCellData.EqualizeMenu Is Nothing Then
            Return False
        End If
        Return MyCellData.EqualizeMenu.Enabled
    End Function

    'コンテキストメニューのインスタンス削除
    Private Sub DisposeContextMenu(ByVal CellPos As Position)
        ' A missing entry has nothing to dispose.
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            Exit Sub
        End If
        With MyCellData

            ' The menu and the listed items are disposed, but the references stay set, so the
            ' manager points at disposed objects until SetJalnorexContextMenu replaces them.
            If .MyContext IsNot Nothing Then
                .MyContext.Dispose()
            End If

            'メニュー
            If .LeftMenu IsNot Nothing Then
                .LeftMenu.Dispose()
            End If
            If .RightMenu IsNot Nothing Then
                .RightMenu.Dispose()
            End If
            If .CenterMenu IsNot Nothing Then
                .CenterMenu.Dispose()
            End If
            If .EqualizeMenu IsNot Nothing Then
                .EqualizeMenu.Dispose()
            End If
            If .UndoMenu IsNot Nothing Then
                .UndoMenu.Dispose()
            End If
            If .CutMenu IsNot Nothing Then
                .CutMenu.Dispose()
            End If
            If .CopyMenu IsNot Nothing Then
                .CopyMenu.Dispose()
            End If
            If .PasteMenu IsNot Nothing Then
                .PasteMenu.Dispose()
            End If
            If .SelectAllMenu IsNot Nothing Then
                .SelectAllMenu.Dispose()
            End If
            If .HelpMenu IsNot Nothing Then
                .HelpMenu.Dispose()
            End If
        End With
    End Sub

#End Region

#Region "###カラーマネージャ"

    ''' <summary>
    ''' Repaints every cell from its manager, skipping entries that do not exist yet.
    ''' </summary>
    Private Sub RefreshCellColor()
        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                SetCellColorByManager(New Position(col, row))
            Next
        Next
    End Sub

    'Essam上のColorを利用し設定された値でsheetのCellColorを設定する。
    Private Sub SetCellColorByManager(ByVal CellPos As Position)

        ' Turns the manager's LastEvent into back and fore colors. A cell with no manager is left
        ' untouched.
        Dim MyCell As Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            Exit Sub
        End If

        Select Case MyCellData.LastEvent
            Case ConstEventFocus
                'フォーカスが入ったセル
                If Not m_MySheet.AlterLineColor Then
                    MyCell.BackColor = m_MySheet.FocusBackColor
                    MyCell.ForeColor = m_MySheet.FocusForeColor

                Else
                    If CellPos.Row Mod 2 = 0 Then
                        MyCell.BackColor = m_MySheet.OddFocusBackColor
                        MyCell.ForeColor = m_MySheet.OddFocusForeColor
                    Else
                        MyCell.BackColor = m_MySheet.EvenFocusBackColor
                        MyCell.ForeColor = m_MySheet.EvenFocusForeColor
                    End If
                End If

            ' The error color is fixed red with white text, whatever the sheet's color settings
            ' are.
            Case ConstEventError
                '   エラー
                MyCell.BackColor = Color.FromArgb(255, 48, 48)
                MyCell.ForeColor = Color.White

            ' Overwrite colors show only while overwrite is usable; otherwise the cell shows its
            ' basic colors.
            Case ConstEventOverWrite
                '   上書き
                If MyCellData.UseOverWrite Then
                    MyCell.BackColor = m_MySheet.OverWriteBackColor
                    MyCell.ForeColor = m_MySheet.OverWriteForeColor
                Else
                    MyCell.BackColor = MyCellData.BasicBackColor
                    MyCell.ForeColor = MyCellData.BasicForeColor
                End If

            ' With no special state, a result cell that allows overwrite shows the sheet's
            ' UseOverWrite colors; any other cell returns to its basic colors.
            Case ""
                '   無処理
                If MyCellData.IsResultCell And MyCellData.UseOverWrite Then
                    MyCell.BackColor = m_MySheet.UseOverWriteBackColor
                    MyCell.ForeColor = m_MySheet.UseOverWriteForeColor
                Else
                    MyCell.BackColor = MyCellData.BasicBackColor
                    MyCell.ForeColor = MyCellData.BasicForeColor
                End If
        End Select

    End Sub

    'セルの色判定:代替色ならTrue
    Private Function IsAlternateColor(ByVal CellPos As Position) As Boolean
        ' True when the cell's back color equals the sheet's back color. SetInitCellData uses this
        ' to decide whether to record the cell's colors.
        Dim CellColor As Color = m_MySheet(CellPos.Column, CellPos.Row).BackColor
        Dim SheetColor As Color = m_MySheet.BackColor
        Return CellColor.Equals(SheetColor)
    End Function

    Public Sub SetCellBackColor(ByVal CellPos As Position, ByVal BackColor As Color)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' Updates the stored basic color and the cell directly. If the cell is focused, in error
        ' or in overwrite, the next SetCellColorByManager call shows that state's color instead,
        ' and this one returns when the state clears.
        MyCellData.BasicBackColor = BackColor
        m_MySheet(CellPos.Column, CellPos.Row).BackColor = BackColor
    End Sub

    Public Sub SetCellForeColor(ByVal CellPos As Position, ByVal ForeColor As Color)
        Dim MyCellData As CellManager = m_ManageTable(CellPos.Column, CellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(CellPos)
            MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        End If
        ' Same as SetCellBackColor, for the text color.
        MyCellData.BasicForeColor = ForeColor
        m_MySheet(CellPos.Column, CellPos.Row).ForeColor = ForeColor
    End Sub

#End Region

#Region "###その他"

    '全てのセルの初期化
    Public Sub InitSheet()
        ' Rebuilds the whole cell table: every menu is disposed and rebuilt, every manager is
        ' reset, and the cell's focus state is restored.
        Dim row As Integer
        Dim col As Integer
        'シートの再描画フラグを退避
        Dim forZorder As Boolean = m_MySheet.Redraw
        '退避した設定がTrueの時のみ一時的に再描画フラグをオフに
        If forZorder Then
            ' Redraw is turned off only if it was on, and restored at the end only in that case,
            ' so a caller that already suspended drawing keeps it suspended.
            m_MySheet.Redraw = False
        End If
        'RowColorPatternを設定した方法の場合、以後追加する行に対してすべて交互色が適用される為、スタティックな値を利用する。
        Dim tempColor(1) As Color
        ' A fixed two-color array is used as the row pattern, so rows added later follow the same
        ' two colors. With alternation off, both entries are the sheet's back color.
        If m_MySheet.AlterLineColor Then
            tempColor(0) = m_MySheet.OddBackColor
            tempColor(1) = m_MySheet.EvenBackColor
        Else
            tempColor(0) = m_MySheet.BackColor
            tempColor(1) = m_MySheet.BackColor
        End If
        m_MySheet.AlternateColor = AlternateColor.Custom
        m_MySheet.RowColorPattern = tempColor
        'シートのカーソルを挙動させるためForcoutとForceEnter処理を行う
        Dim MyTextBox As TextBox = Nothing
        ' When the sheet has focus, focus is moved to a zero-sized TextBox added to the form, so
        ' the sheet loses focus now and regains it after the rebuild.
        If CType(m_MySheet, Control).Focused AndAlso m_MySheet.FindForm IsNot Nothing Then
            MyTextBox = New TextBox
            MyTextBox.Height = 0
            MyTextBox.Width = 0
            MyTextBox.Visible = True
            m_MySheet.FindForm.Controls.Add(MyTextBox)
            MyTextBox.Focus()
        End If
        ' The active cell's focus state is cleared in the old table before that table is
        ' discarded.
        If m_MySheet.ActivePosition.Row > -1 And (m_ManageTable IsNot Nothing AndAlso m_ManageTable.Length > 0) Then
            CellLeaved(m_MySheet.ActivePosition)
        End If

        ' Menus of the old table are disposed before the array is replaced.
        If m_ManageTable IsNot Nothing Then
            For row = 0 To UBound(m_ManageTable, 2)
                For col = 0 To UBound(m_ManageTable, 1)
                    DisposeContextMenu(New Position(col, row))
                Next
            Next
        End If

        m_ManageTable = Nothing
        m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
        ' For each cell, in row order: a new manager, its colors, a fresh menu and editor
        ' settings. The DisposeContextMenu call finds no menu on the new entry.
        For row = 0 To m_MySheet.MaxRows - 1
            For col = 0 To m_MySheet.MaxColumns - 1
                Dim MyPos As New Position(col, row)
                m_ManageTable(col, row) = SetInitCellData(MyPos)
                SetCellColorByManager(MyPos)
                DisposeContextMenu(MyPos)
                SetJalnorexContextMenu(MyPos)
                'CellEditor,Format　設定用メソッドの呼び出し処理
                SetCellEditorFormat(MyPos)
            Next
        Next
        'シートのカーソルを挙動させるためForcoutとForceEnter処理を行う
        If Not MyTextBox Is Nothing Then
            ' Focus returns to the sheet and the helper TextBox is disposed.
            CType(m_MySheet, Control).Focus()
            MyTextBox.Dispose()
            MyTextBox = Nothing
        End If

        ' The active cell is marked focused in the new table only if the sheet regained focus and
        ' has an active row.
        If CType(m_MySheet, Control).Focused And Not (m_MySheet.ActivePosition.Row = -1) Then
            CellEntered(m_MySheet.ActivePosition)
        End If

        'セルのファンクション設定*********************************************************************
        SetFuncKey()
        'シートの再描画フラグを復帰
        '退避した設定がTrueの時のみ再描画フラグを戻す
        If forZorder Then
            ' Redraw is restored only when it was on at entry.
            m_MySheet.Redraw = forZorder
        End If
    End Sub

    '動的変更可能を避けるため、メンバ変数で個数を持たないようにした。
    Public Sub InitCell()
        ' Makes an empty table of the current size, with every entry Nothing. Entries are then
        ' created on first use. With zero rows or columns the array has zero length, which
        ' CellEntered and CellLeaved treat as no table.
        m_ManageTable = Nothing
        m_ManageTable = New CellManager(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) {}
        SetFuncKey()

        With m_MySheet.ActivePosition
            ' An active position of (-1, -1) means no active cell, so no manager is created up
            ' front.
            If .Column = -1 And m_MySheet.ActivePosition.Row = -1 Then
                'NOP
            Else
                SupplementCellData(m_MySheet.ActivePosition)
            End If
        End With

    End Sub
    '------From JalnorexSheetListener------
    Private Sub SetCellEditorFormat(ByVal CellPos As Position)
        ' Adjusts the cell's editor by type name. Text, combo and super-combo editors are assigned
        ' back unchanged.
        Dim MyCell As GrapeCity.Win.ElTabelle.Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)

        Select Case MyCell.Editor.GetType.Name
            Case "TextEditor"
                Dim MyImput As TextEditor = MyCell.Editor
                MyCell.Editor = MyImput
            Case "MaskEditor"
                ' spin処理を停止
                Dim MyImput As MaskEditor = MyCell.Editor
                ' Key-driven spinning is turned off for the mask editor.
                MyImput.SpinOnKeys = False
                MyCell.Editor = MyImput
            Case "NumberEditor"
                ' spin処理を停止
                Dim MyImput As NumberEditor = MyCell.Editor
                MyImput.SpinOnKeys = False
                MyImput.SpinIncrement = 0
                MyCell.Editor = MyImput
            Case "ComboBoxEditor"
                Dim MyImput As ComboBoxEditor = MyCell.Editor
                MyCell.Editor = MyImput
            Case "SuperiorComboEditor"
                Dim MyImput As Editors.SuperiorComboEditor = MyCell.Editor
                MyCell.Editor = MyImput
            Case "DateEditor"
                ' spin処理を停止
#Region "##日付エディタの自動入力停止"
                ' 自動入力を止める＆日付部分が変になる問題対応
                Dim MyImput As DateEditor = MyCell.Editor
                ' For the date editor, key spin is off, the spin step is 0, and a fixed default
                ' value is set and enabled.
                MyImput.SpinOnKeys = False
                MyImput.SpinIncrement = 0
                MyImput.DefaultValue = New DateTime(2000, 1, 1, 0, 0, 0)
#End Region
                MyImput.UseDefaultValue = True
                MyCell.Editor = MyImput
        End Select
    End Sub
    '------From JalnorexSheetListener------

    Friend Sub SetFuncKey()

        '周辺連動処理＊＊ただし、ShortCutの操作により利用されても問題ない物はこちらへ＊＊＊＊＊＊＊＊＊
        If m_MySheet.InvaridF2 Then
            ' Removes the F2, F4 and F5 shortcuts from the sheet when its matching InvaridF flags
            ' are set. Nothing here adds them back, so clearing a flag later has no effect until
            ' the shortcuts are restored elsewhere.
            m_MySheet.ShortCuts.Remove(Keys.F2)
        End If
        If m_MySheet.InvaridF4 Then
            m_MySheet.ShortCuts.Remove(Keys.F4)
        End If
        If m_MySheet.InvaridF5 Then
            m_MySheet.ShortCuts.Remove(Keys.F5)
        End If

    End Sub

#End Region

#Region "フレーム"
#Region "フレーム:ヘルプ"
    ''' <summary>
    ''' Signature for OnShowCellHelp handlers; they receive the cell's position.
    ''' </summary>
    Public Delegate Sub OnShowCellHelpEventHandler(ByVal CellPosition As Position)
    Public Event OnShowCellHelp As OnShowCellHelpEventHandler

    'Help処理
    Public Overridable Sub OnDisplayHelp(ByVal CellPos As Position)
        ' Acts only in item-help mode. The help ID is the sheet name followed by the 1-based
        ' column number. Example: sheet "grdA", column index 2 gives "grdA3".
        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelpForGrid(CType(m_MySheet.FindForm, FormBase), m_MySheet.Name + (CellPos.Column + 1).ToString)
        End If
    End Sub
    '任意のヘルプを表示する。
    Public Sub ShowCellHelp(ByVal HelpID As String)
        HelpController.Instance.ShowItemHelpForGrid(CType(m_MySheet.FindForm, FormBase), HelpID)
    End Sub
    '自動でShowCellHelpを呼ぶようにする。
    Public Sub ShowAutoHelp(ByVal CellPos As Position)
        ' The help ID depends on the sheet's HelpKind: ALL uses the sheet name; COL appends "_Col"
        ' and the 0-based column; ROW appends "_Row" and the 0-based row. Example: COL at column 3
        ' gives name + "_Col3". Other kinds show nothing.
        Select Case m_MySheet.HelpKind
            Case FwkConst.SheetHelpKind.ALL
                ShowCellHelp(m_MySheet.Name)
            Case FwkConst.SheetHelpKind.COL
                ShowCellHelp(m_MySheet.Name + "_Col" + CType(CellPos.Column, String))
            Case FwkConst.SheetHelpKind.ROW
                ShowCellHelp(m_MySheet.Name + "_Row" + CType(CellPos.Row, String))
        End Select

    End Sub
#End Region
#End Region

#Region "フォーカス移動制御"

    Public Function GetClickedCell(ByVal e As System.Windows.Forms.MouseEventArgs) As Position
        Dim pos As Position

        ' Scans every cell and returns the first one whose rectangle contains the mouse point. The
        ' cost grows with rows times columns.
        For i As Integer = 0 To m_MySheet.MaxColumns - 1
            For j As Integer = 0 To m_MySheet.MaxRows - 1
                pos = New Position(i, j)
                If m_MySheet.PositionToRectangle(pos).Contains(e.X, e.Y) Then
                    Return pos
                End If
            Next
        Next

        ' (-1, -1) means the point lies on no cell.
        Return New Position(-1, -1)
    End Function

    ' セル移動が未完了です。
    Private Function GetNextCellPosition(ByVal NowPos As Position, ByVal MoveDirect As JalnorexSheetEx.Direction, ByVal IsFoward As Boolean) As Position

        ' Loops until it finds a cell that can take focus, or comes back to the start. It returns
        ' Position.Empty when it has already handed focus to the next control on the form.
        Dim FocusedPos As Position
        Dim SourcePos As Position
        SourcePos = NowPos

        ' Each pass computes a candidate from NowPos. A cell that cannot take focus becomes the
        ' new NowPos and the loop moves on from it.
        Do While True
            '次の座標を取得
            If NowPos.IsEmpty Then
                '   NowPosがnullの場合
                '       先頭 or 最終行に
                If IsFoward Then    'Shift未使用
                    ' With no current cell, forward starts at the first cell and backward at the
                    ' last.
                    FocusedPos = New Position(0, 0)
                Else                'Shift使用
                    FocusedPos = New Position(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
                End If
            Else
                'NowPosが先頭の場合
                If NowPos.Column = 0 And NowPos.Row = 0 And Not IsFoward Then
                    ' Moving backward from the top-left cell either leaves the sheet, when
                    ' LastEnter is NextControl, or wraps to the last cell.
                    Dim LastMove As JalnorexSheetEx.LastCellEnter = m_MySheet.LastEnter
                    If LastMove = JalnorexSheetEx.LastCellEnter.NextControl Then
                        m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
                        Return Position.Empty
                    End If

                    FocusedPos = New Position(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
                Else
                    'NowPosが最終行の場合
                    If NowPos.Column = m_MySheet.MaxColumns - 1 And NowPos.Row = m_MySheet.MaxRows - 1 And IsFoward Then
                        ' Moving forward from the last cell: AddLine appends a row and moves to
                        ' its first column, or the same column when moving vertically; NextControl
                        ' leaves the sheet; TopCell wraps to (0, 0).
                        Select Case m_MySheet.LastEnter
                            Case JalnorexSheetEx.LastCellEnter.AddLine

                                '改行追加する場合で、カラムが０で無い場合は改行追加してから機能側へ処理を渡す。
                                AddLine()
                                If MoveDirect = JalnorexSheetEx.Direction.Horizontal Then
                                    FocusedPos = New Position(0, m_MySheet.MaxRows - 1)
                                Else
                                    FocusedPos = New Position(NowPos.Column, m_MySheet.MaxRows - 1)
                                End If

                            Case JalnorexSheetEx.LastCellEnter.NextControl

                                m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
                                Return Position.Empty


                            Case JalnorexSheetEx.LastCellEnter.TopCell
                                FocusedPos = New Position(0, 0)
                        End Select

                    ElseIf MoveDirect = JalnorexSheetEx.Direction.Horizontal Then
                        ' Horizontal order goes across a row, then on to the next row. In
                        ' PageScroll view, reaching a row's end leaves the sheet instead of
                        ' wrapping. Example: with 4 columns, forward from (3, 2) gives (0, 3).
                        If IsFoward Then
                            If NowPos.Column >= m_MySheet.MaxColumns - 1 Then
                                If m_MySheet.ViewMode = ViewMode.PageScroll Then
                                    ' 次行は変わらない
                                    m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
                                    Return Position.Empty
                                End If
                                FocusedPos = New Position(0, NowPos.Row + 1)
                            Else
                                FocusedPos = New Position(NowPos.Column + 1, NowPos.Row)
                            End If
                        Else
                            If NowPos.Column <= 0 Then
                                If m_MySheet.ViewMode = ViewMode.PageScroll Then
                                    ' 次項目へ
                                    m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
                                    Return Position.Empty
                                End If
                                FocusedPos = New Position(m_MySheet.MaxColumns - 1, NowPos.Row - 1)
                            Else
                                FocusedPos = New Position(NowPos.Column - 1, NowPos.Row)
                            End If
                        End If
                    Else
                        ' Vertical order goes down a column, then on to the next column. In
                        ' ListBox view, reaching a column's end leaves the sheet instead of
                        ' wrapping.
                        If IsFoward Then
                            If NowPos.Row >= m_MySheet.MaxRows - 1 Then
                                ' 次列へ
                                If m_MySheet.ViewMode = ViewMode.ListBox Then
                                    m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
                                    Return Position.Empty
                                End If
                                FocusedPos = New Position(NowPos.Column + 1, 0)
                            Else
                                ' 次行へ
                                FocusedPos = New Position(NowPos.Column, NowPos.Row + 1)
                            End If
                        Else
                            If NowPos.Row <= 0 Then
                                ' 前列へ
                                If m_MySheet.ViewMode = ViewMode.ListBox Then
                                    m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
                                    Return Position.Empty
                                End If
                                FocusedPos = New Position(NowPos.Column - 1, m_MySheet.MaxRows - 1)
                            Else
                                ' 前行へ
                                FocusedPos = New Position(NowPos.Column, NowPos.Row - 1)
                            End If
                        End If
                    End If
                End If

                '無効なセルならループ、有効なセルならきめた座標を返し処理終了
            End If

            ' Coming back to the starting position returns it, which ends the loop when no other
            ' cell can take focus.
            If FocusedPos.Column = SourcePos.Column And FocusedPos.Row = SourcePos.Row Then
                Return FocusedPos
            End If

            Dim MyCell As Cell = m_MySheet(FocusedPos.Column, FocusedPos.Row)

            ' Skipped are cells that cannot activate, disabled cells, cells in hidden rows or
            ' columns, and display-only editors (label, link label, image, progress bar).
            If Not MyCell.CanActivate Or Not MyCell.Enabled Or m_MySheet.Rows(FocusedPos.Row).Hidden Or m_MySheet.Columns(FocusedPos.Column).Hidden _
                Or TypeOf MyCell.Editor Is LabelEditor Or TypeOf MyCell.Editor Is LinkLabelEditor _
                Or TypeOf MyCell.Editor Is ImageEditor Or TypeOf MyCell.Editor Is ProgressBarEditor Then
                'ここを通った時点でカーソル移動先セルは進入禁止セルだった事になる。
                NowPos = FocusedPos
            Else
                Return FocusedPos
            End If
        Loop

    End Function

#End Region

#Region "###行・列制御"

    'シート内に操作可能なセルが存在するかを返す
    Private Function IsExistActiveCell() As Boolean
        ' True at the first cell with CanActivate; False for a sheet with no such cell, including
        ' an empty sheet.
        For col As Integer = 0 To m_MySheet.MaxColumns - 1
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                If m_MySheet.Item(col, row).CanActivate Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    'データグリッドに行を追加する。
    Public Sub AddLine()
        ' Drawing is suspended while the row is added, and restored only if it was on.
        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        ' Runs the sheet's InsertLastRow key action before the row count changes.
        m_MySheet.KeyAction(KeyAction.InsertLastRow)
        m_MySheet.MaxRows += 1

        ' The new last row copies the whole previous row's cell format, when there is a previous
        ' row. RowAdded then extends the cell table to match.
        If m_MySheet.MaxRows > 1 Then
            m_MySheet.Copy(New Range(0, m_MySheet.MaxRows - 2, m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 2), _
                        New Position(0, m_MySheet.MaxRows - 1), _
                        DataTransferMode.ConvertRangeFormulaToPositionFormula)
        End If

        '最終行追加制御
        RowAdded()

        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub InsertLine(ByVal RowIndex As Integer)
        ' The index is checked before anything changes. After the sheet inserts the row,
        ' RowInserted with a count of 1 shifts the cell table to match.
        If RowIndex < 0 Or RowIndex >= m_MySheet.MaxRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If
        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        m_MySheet.InsertRow(RowIndex, False)

        'シート内の◆行の挿入に伴う処理◆
        RowInserted(RowIndex, 1)

        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub DeleteLine(ByVal RowIndex As Integer)
        ' The index is checked first. After the sheet removes the row, RowRemoved closes the gap
        ' in the cell table.
        If RowIndex < 0 Or RowIndex >= m_MySheet.MaxRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        'テーブルから行削除
        m_MySheet.RemoveRow(RowIndex, False)

        'シート内の◆行の削除に伴う処理◆
        RowRemoved(RowIndex, 1)

        m_MySheet.KeyAction(KeyAction.ExitEditMode)

        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub CopyLine(ByVal SourceRow As Integer, ByVal TargetRow As Integer)
        ' Both indices must lie inside the sheet. The sheet row is copied first, then each cell's
        ' manager state, and the target is recolored from the copied state.
        If SourceRow < 0 Or TargetRow < 0 Or _
            SourceRow >= m_MySheet.MaxRows Or TargetRow >= m_MySheet.MaxRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        'シート内の行コピー
        m_MySheet.Copy(New Range(0, SourceRow, m_MySheet.MaxColumns - 1, SourceRow), New Position(0, TargetRow), DataTransferMode.ConvertPositionFormulaToRangeFormula)

        For i As Integer = 0 To m_MySheet.MaxColumns - 1
            CopyCellManager(New Position(i, SourceRow), New Position(i, TargetRow))
            SetCellColorByManager(New Position(i, TargetRow))
        Next

        m_MySheet.KeyAction(KeyAction.ExitEditMode)

        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub InsertColumn(ByVal ColumnIndex As Integer, ByVal ColumnCount As Integer, ByVal FormatSourceColumn As Integer)

        ' A count below 1 does nothing, even before the indices are checked.
        If ColumnCount < 1 Then
            Exit Sub
        End If

        If ColumnIndex < 0 Or ColumnIndex >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外の挿入先が指定されました。")
        ElseIf FormatSourceColumn < 0 Or FormatSourceColumn >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外の書式取得元が指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        ' The source column's editors and width are captured before insertion, because inserting
        ' at or left of FormatSourceColumn would shift it.
        Dim SourceCellEditor(m_MySheet.MaxRows - 1) As GridEditor
        Dim SourceColumnEditor As GridEditor
        Dim SourceColumnWidth As Integer

        If FormatSourceColumn > -1 Then
            SourceColumnWidth = m_MySheet.Columns(FormatSourceColumn).Width
            SourceColumnEditor = CType(m_MySheet.Columns(FormatSourceColumn).Editor.Clone(), GridEditor)
            For i As Integer = 0 To m_MySheet.MaxRows - 1
                SourceCellEditor(i) = CType(m_MySheet(FormatSourceColumn, i).Editor.Clone(), GridEditor)
            Next
        End If

        ' The two-argument overload does the sheet insertion and the cell table bookkeeping; the
        ' captured editors and widths are applied afterwards.
        InsertColumn(ColumnIndex, ColumnCount)

        If FormatSourceColumn > -1 Then
            ' Every inserted column is given the same cloned editor objects: one column editor and
            ' one editor per row.
            For i As Integer = ColumnIndex To ColumnIndex + ColumnCount - 1
                m_MySheet.Columns(i).Editor = SourceColumnEditor
                For j As Integer = 0 To m_MySheet.MaxRows - 1
                    m_MySheet(i, j).Editor = SourceCellEditor(j)
                Next
            Next

            For i As Integer = ColumnIndex To ColumnIndex + ColumnCount - 1
                m_MySheet.Columns(i).Width = SourceColumnWidth
            Next
        End If

        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub InsertColumn(ByVal ColumnIndex As Integer, ByVal ColumnCount As Integer)

        ' A count below 1 does nothing. The sheet inserts the columns, then ColumnInserted shifts
        ' the table and sets up the new cells.
        If ColumnCount < 1 Then
            Exit Sub
        End If

        If ColumnIndex < 0 Or ColumnIndex >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外の挿入先が指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        'シート内の◆列挿入に伴う処理◆
        m_MySheet.InsertColumn(ColumnIndex, ColumnCount, False)
        ColumnInserted(ColumnIndex, ColumnCount)

        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub InsertColumn(ByVal ColumnIndex As Integer)
        InsertColumn(ColumnIndex, 1)
    End Sub

    Public Sub AddColumn(ByVal ColumnCount As Integer, ByVal FormatSourceColumn As Integer)

        ' A count below 1 does nothing. The format source is validated against the column count
        ' before anything is added.
        If ColumnCount < 1 Then
            Exit Sub
        End If

        If FormatSourceColumn < 0 Or FormatSourceColumn >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外の書式取得元が指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        Dim SourceCellEditor(m_MySheet.MaxRows - 1) As GridEditor
        Dim SourceColumnEditor As GridEditor
        Dim SourceColumnWidth As Integer

        If FormatSourceColumn > -1 Then
            SourceColumnWidth = m_MySheet.Columns(FormatSourceColumn).Width
            SourceColumnEditor = CType(m_MySheet.Columns(FormatSourceColumn).Editor.Clone(), GridEditor)

            For i As Integer = 0 To m_MySheet.MaxRows - 1
                SourceCellEditor(i) = CType(m_MySheet(FormatSourceColumn, i).Editor.Clone(), GridEditor)
            Next
        End If

        ' The old last column index is recorded so the loops below touch only the appended
        ' columns. Example: 3 columns plus 2 gives MaxColumn 2 and loops over columns 3 and 4.
        Dim MaxColumn As Integer = m_MySheet.MaxColumns - 1

        AddColumn(ColumnCount)

        If FormatSourceColumn > -1 Then
            For i As Integer = MaxColumn + 1 To m_MySheet.MaxColumns - 1
                m_MySheet.Columns(i).Editor = SourceColumnEditor
                For j As Integer = 0 To m_MySheet.MaxRows - 1
                    m_MySheet(i, j).Editor = SourceCellEditor(j)
                Next
            Next

            For i As Integer = MaxColumn + 1 To m_MySheet.MaxColumns - 1
                m_MySheet.Columns(i).Width = SourceColumnWidth
            Next
        End If

        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If

    End Sub

    Public Sub AddColumn(ByVal ColumnCount As Integer)

        ' The count is not checked here. With a count of 0, MaxColumns does not change and
        ' ColumnInserted adds no new managers.
        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        'シート内に列追加
        Dim MaxColumn As Integer = m_MySheet.MaxColumns - 1
        ' Raising MaxColumns appends the columns. ColumnInserted then starts at the first new
        ' index, which lies past the old table.
        m_MySheet.MaxColumns += ColumnCount

        '列追加制御
        ColumnInserted(MaxColumn + 1, ColumnCount)


        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub AddColumn()
        AddColumn(1)
    End Sub

    '列の削除
    Public Sub DeleteColumn(ByVal ColumnIndex As Integer, Optional ByVal ColumnCount As Integer = 1)

        ' A count below 1 does nothing. The sheet removes the columns, then ColumnRemoved closes
        ' the gap in the cell table.
        If ColumnCount < 1 Then
            Exit Sub
        End If

        If ColumnIndex < 0 Or ColumnIndex >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外の削除列が指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If
        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        '削除項目の格納
        m_MySheet.RemoveColumn(ColumnIndex, ColumnCount, False)

        ColumnRemoved(ColumnIndex, ColumnCount)

        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

    Public Sub CopyColumn(ByVal SourceColumn As Integer, ByVal TargetColumn As Integer)
        ' Both indices must lie inside the sheet. The column is copied, then each cell's manager
        ' state, and the target is recolored.
        If SourceColumn < 0 Or TargetColumn < 0 Or _
            SourceColumn >= m_MySheet.MaxColumns Or TargetColumn >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.InsertLastRow)

        '列コピー
        m_MySheet.Copy(New Range(SourceColumn, 0, SourceColumn, m_MySheet.MaxRows - 1), New Position(TargetColumn, 0), DataTransferMode.ConvertPositionFormulaToRangeFormula)
        For i As Integer = 0 To m_MySheet.MaxRows - 1
            CopyCellManager(New Position(SourceColumn, i), New Position(TargetColumn, i))
            SetCellColorByManager(New Position(TargetColumn, i))
        Next

        m_MySheet.KeyAction(KeyAction.ExitEditMode)
        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If
    End Sub

#End Region

#Region "***値操作***"

    'データセットの値をcellに格納します。
    Public Sub SetDBValue(ByVal CellPos As Position, ByVal Value As Object)

        '操作対象の特定
        Dim MyCell As GrapeCity.Win.ElTabelle.Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        ' DBNull clears the cell: the text for Text and Mask editors, the value for the others.
        Dim MyEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor = MyCell.Editor

        ' The conversion is chosen by the editor's type name. DBNull clears the cell, and other
        ' values are stored as they are, except for the date branch.
        Select Case MyEditor.GetType.Name

            Case "TextEditor", "MaskEditor"
                If Value Is DBNull.Value Then
                    MyCell.Text = Nothing
                Else
                    MyCell.Text = CType(Value, String)
                End If
            Case "NumberEditor"
                If Value Is DBNull.Value Then
                    MyCell.Value = Nothing
                Else
                    MyCell.Value = Value
                End If
            ' Only a Date value is wrapped in DateTimeEx; anything else clears the cell rather
            ' than being stored.
            Case "DateEditor"
                If TypeOf Value Is DBNull Then
                    MyCell.Value = Nothing
                ElseIf TypeOf Value Is Date Then
                    MyCell.Value = New GrapeCity.Win.Input.DateTimeEx(CDate(Value))
                Else
                    MyCell.Value = Nothing
                End If
            Case Else
                If Value Is DBNull.Value Then
                    MyCell.Value = Nothing
                Else
                    MyCell.Value = Value
                End If
        End Select

    End Sub

    'cellに格納されている値をDB形式で返す
    Public Function GetDBValue(ByVal CellPos As Position) As Object

        Dim CellValue As Object

        '操作対象の特定
        Dim MyCell As GrapeCity.Win.ElTabelle.Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        Dim MyEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor = MyCell.Editor

        ' Reverses SetDBValue. Text cells return their text, with padding stripped when equalized,
        ' so they do not return DBNull. Other cells return their Value, or DBNull when it is
        ' Nothing.
        Select Case MyEditor.GetType.Name

            Case "TextEditor"
                If IsEqualizeText(CellPos) Then
                    CellValue = Library.Strings.RemoveSpace(MyCell.Text)
                Else
                    CellValue = MyCell.Text
                End If
            ' A mask cell treated as text returns its text, like a text editor. Otherwise it
            ' returns its value.
            Case "MaskEditor"
                If IsCellSubstituteTextEditor(CellPos) Then
                    If IsEqualizeText(CellPos) Then
                        CellValue = Library.Strings.RemoveSpace(MyCell.Text)
                    Else
                        CellValue = MyCell.Text
                    End If
                Else
                    If MyCell.Value Is Nothing Then
                        CellValue = DBNull.Value
                    Else
                        CellValue = MyCell.Value
                    End If
                End If
            Case Else
                If MyCell.Value Is Nothing Then
                    CellValue = DBNull.Value
                Else
                    CellValue = MyCell.Value
                End If
        End Select

        Return CellValue
    End Function

    '引数の値を計算用に登録します。
    'セルには元の値を保持します。
    Public Sub SetCalculateValue(ByVal CellPos As Position, ByVal Value As Decimal)

        '操作対象の特定
        Dim MyCell As GrapeCity.Win.ElTabelle.Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        ' Stores the Decimal as the cell value, with no handling by editor type.
        Dim MyEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor = MyCell.Editor

        '値設定
        MyCell.Value = Value

    End Sub

    '計算値を返します。
    Public Function GetCalculateValue(ByVal CellPos As Position) As Decimal

        '操作対象の特定
        Dim MyCell As GrapeCity.Win.ElTabelle.Cell = m_MySheet.Item(CellPos.Column, CellPos.Row)
        Dim MyEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor = MyCell.Editor

        '値設定
        If MyCell.Value Is Nothing Then
            ' An empty cell counts as 0; any other value is converted with CType, so a value that
            ' cannot become a Decimal throws.
            Return 0
        Else
            Return CType(MyCell.Value, Decimal)
        End If


    End Function

#End Region

    Public Sub PageScroll(ByVal IsFoward As Boolean)
        ' Scrolls by the visible span, which is Bottom.Row - Top.Row. With only one row visible,
        ' the span is 0 and nothing happens.
        Dim Top As Position = m_MySheet.TopLeft
        Dim Bottom As Position = m_MySheet.BottomRight
        If Top.Row = Bottom.Row Then
            Exit Sub
        End If
        Dim Repaint As Boolean = m_MySheet.Redraw
        If Repaint Then
            m_MySheet.Redraw = False
        End If

        If IsFoward Then
            If Bottom.Row >= m_MySheet.MaxRows - 1 Then
                m_MySheet.Redraw = Repaint
                Exit Sub
            End If

            ' Forward: the old bottom row becomes the new top, clamped so the last page ends on
            ' the last row. Example: top 10, bottom 19, 25 rows gives span 9 and target 19; 19 + 9
            ' = 28 > 24, so the top becomes 24 - 9 = 15.
            Dim TargetBottom As Integer = Bottom.Row
            If TargetBottom + (Bottom.Row - Top.Row) > m_MySheet.MaxRows - 1 Then
                TargetBottom = m_MySheet.MaxRows - 1 - (Bottom.Row - Top.Row)
            End If

            m_MySheet.TopLeft = New Position(Top.Column, TargetBottom)
        Else
            ' Backward stops when the bottom row is 0. Otherwise the top moves up by the span, no
            ' lower than 0. Example: top 10, span 9 gives 1.
            If Bottom.Row = 0 Then
                m_MySheet.Redraw = Repaint
                Exit Sub
            End If

            Dim TargetTop As Integer = Top.Row - (Bottom.Row - Top.Row)
            If TargetTop <= 0 Then
                TargetTop = 0
            End If

            m_MySheet.TopLeft = New Position(Top.Column, TargetTop)
        End If

        If Repaint Then
            m_MySheet.Redraw = Repaint
        End If

    End Sub

    Public Sub ClearRowsData()
        ' Removes every row and sets MaxRows to 0. InitCell then leaves a zero-length cell table.
        If m_MySheet.Rows.Count > 0 Then
            Dim Repaint As Boolean = m_MySheet.Redraw
            If Repaint Then
                m_MySheet.Redraw = False
            End If
            m_MySheet.RemoveRow(0, m_MySheet.Rows.Count)
            m_MySheet.MaxRows = 0
            InitCell()
            If Repaint Then
                m_MySheet.Redraw = Repaint
            End If
        End If
    End Sub

#Region "##データクリア"
    Public Sub ClearColumnsData()
        ' Removes every column and sets MaxColumns to 0; InitCell then leaves a zero-length cell
        ' table.
        If m_MySheet.Columns.Count > 0 Then
            Dim Repaint As Boolean = m_MySheet.Redraw
            If Repaint Then
                m_MySheet.Redraw = False
            End If
            m_MySheet.RemoveColumn(0, m_MySheet.Columns.Count)
            m_MySheet.MaxColumns = 0
            InitCell()

            If Repaint Then
                m_MySheet.Redraw = Repaint
            End If
        End If
    End Sub

    Public Sub ClearData()
        ' Rows are cleared before columns, and each step rebuilds the empty cell table.
        ClearRowsData()
        ClearColumnsData()
    End Sub
#End Region

#Region "###エラー処理"

    'ユーザーの任意によるエラー情報設定
    '指定されたセルのバックをRedに変更する。
    Public Sub SetCellError(ByVal ErrCellPos As Position)
        ' Acts only when the cell is not already in error, so a repeated call does not reset
        ' LastEvent. It sets LastEvent to Error even on a focused cell, so the red shows over the
        ' focus color until ClearCellStatus recomputes it.
        If Not IsCellError(ErrCellPos) Then
            Dim MyCellData As CellManager = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
            If MyCellData Is Nothing Then
                SupplementCellData(ErrCellPos)
                MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
            End If
            MyCellData.IsError = True
            MyCellData.LastEvent = ConstEventError
            SetCellColorByManager(ErrCellPos)
        End If
    End Sub

    'ユーザーの任意によるエラー情報設定 （エラー発生情報渡し込み）
    'バックカラー遷移処理と、エラー情報（キャプション・テキスト）保持処理も行う
    Public Sub SetCellError(ByVal ErrCellPos As Position, ByVal ErrorCaption As String, ByVal ErrorText As String)
        ' Marks the error first, then replaces the tip. Any previous tip control is removed from
        ' the sheet and disposed.
        SetCellError(ErrCellPos)

        Dim MyCellData As CellManager = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(ErrCellPos)
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        End If
        If MyCellData.ErrorInfo.TipControl IsNot Nothing Then
            CType(m_MySheet, Control).Controls.Remove(MyCellData.ErrorInfo.TipControl)
            MyCellData.ErrorInfo.TipControl.Dispose()
        End If
        MyCellData.ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
        MyCellData.ErrorInfo.TipControl = Nothing
        ' An empty caption leaves a blank TipInfo, so CellEntered and ShowTip show no tip for this
        ' error.
        If ErrorCaption <> "" Then
            With MyCellData.ErrorInfo.CellTip
                .Caption = ErrorCaption
                .Text = ErrorText
                .Icon = GrapeCity.Win.Input.IconType.Warning
            End With
        End If
        SetCellColorByManager(ErrCellPos)
    End Sub

    'ユーザーの任意によるエラー情報削除
    '指定されたセルのエラー解除を何らかの処理により通知する
    Public Sub ClearCellError(ByVal ErrCellPos As Position)
        ' Clears the error flag, so LastEvent falls back to focus, overwrite or none. It also
        ' blanks the tip text so entering the cell shows nothing, and removes and disposes the tip
        ' control.
        Dim MyCellData As CellManager = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(ErrCellPos)
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        End If
        With MyCellData
            ClearCellStatus(MyCellData, ConstEventError)
            .ErrorInfo.CellTip.Caption = ""
            .ErrorInfo.CellTip.Text = ""
            CType(m_MySheet, Control).Controls.Remove(.ErrorInfo.TipControl)
            If Not .ErrorInfo.TipControl Is Nothing Then
                .ErrorInfo.TipControl.Dispose()
            End If
        End With

        SetCellColorByManager(ErrCellPos)
    End Sub

    ''' <summary>
    ''' Shows the error tip by hosting it on a disabled JalnorexTextEditor placed inside the
    ''' sheet. Any earlier host for the cell is removed and disposed first, so a cell has at
    ''' most one.
    ''' </summary>
    Public Sub ShowTip(ByVal ErrCellPos As Position)
        Dim MyCellData As CellManager = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(ErrCellPos)
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        End If

        '未入力もしくは表示項目がない場合は、Tipの表示処理を終了する
        If MyCellData.ErrorInfo.CellTip.Caption = "" Then
            Exit Sub
        End If

        ' The tip is anchored at the middle of the cell's bottom edge. Example: Left 100, Right
        ' 180, Bottom 40 gives the point (140, 39).
        Dim CellRange As Rectangle = m_MySheet.PositionToRectangle(ErrCellPos)
        Dim P As New Point((CellRange.Left + CellRange.Right) \ 2, CellRange.Bottom - 1)
        If Not MyCellData.ErrorInfo.TipControl Is Nothing Then
            CType(m_MySheet, Control).Controls.Remove(MyCellData.ErrorInfo.TipControl)
            MyCellData.ErrorInfo.TipControl.Dispose()
            MyCellData.ErrorInfo.TipControl = Nothing
        End If
        MyCellData.ErrorInfo.TipControl = New JalnorexTextEditor
        CType(m_MySheet, Control).Controls.Add(MyCellData.ErrorInfo.TipControl)
        With MyCellData.ErrorInfo.TipControl
            ' The host control is 1 by 1 pixel and disabled while it shows the tip, then is shrunk
            ' to 0 by 0 after ShowTip.
            .Size = New Size(1, 1)
            .Location = P
            .Enabled = False
            .TipInfo = MyCellData.ErrorInfo.CellTip
            .ShowTip()
            .Size = New Size(0, 0)
        End With
    End Sub

    Public Sub CloseTip(ByVal ErrCellPos As Position)
        Dim MyCellData As CellManager = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        If MyCellData Is Nothing Then
            SupplementCellData(ErrCellPos)
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        End If

        ' Only closes the tip. The host control stays until ShowTip, SetCellError or
        ' ClearCellError removes it.
        If Not MyCellData.ErrorInfo.TipControl Is Nothing Then
            MyCellData.ErrorInfo.TipControl.CloseTip()
        End If
    End Sub

    '指定されたセルがエラーを示すマークアップを表示しているかを返す
    Public Function IsCellError(ByVal ErrCellPos As Position) As Boolean
        Dim MyCellData As CellManager
        ' An index outside the table, as with zero rows, reports no error instead of throwing. A
        ' missing entry inside the table is created by the code below.
        Try
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        Catch e As Exception
            'RowCount=0の場合、ここへ来る
            Return False
        End Try

        If MyCellData Is Nothing Then
            SupplementCellData(ErrCellPos)
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        End If
        Return MyCellData.IsError
    End Function

#End Region

#Region "###操作に対するイベント（Keydown:onenter：buttonvalueChanged）"

    'ユーザーに対してかかっている、Enter操作方針を踏襲し移動（エラーセットなし）
    'shift+エンター　…前セル へ移動
    'エンター 　　 　…次セル へ移動

    'フォーカス移動処理（ユーザーキーに依存するため）
    Public Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Any modifier state other than Shift alone counts as forward. Example: Ctrl+Shift+Enter
        ' moves forward.
        Dim IsFoward As Boolean = (e.Modifiers <> Keys.Shift)
        ' With no active row, focus leaves the sheet at once, in the key's direction.
        If m_MySheet.ActivePosition.Row < 0 Then
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
            Return
        End If

        ' Enter, when enabled, or Tab in cell-move mode moves along the sheet's
        ' EnterMoveDirection. An empty result means focus has already gone to another control, so
        ' the key is left unhandled.
        If (e.KeyCode = Keys.Enter And m_IsFocusMoveOnEnter) _
            Or (e.KeyCode = Keys.Tab And m_IsCellMoveOnTab) Then

            Dim FocusedPos As Position = GetNextCellPosition(m_MySheet.ActivePosition, m_MySheet.EnterMoveDirection, IsFoward)

            If Not FocusedPos.IsEmpty Then
                e.Handled = True
                m_MySheet.ActivePosition = FocusedPos
            End If
        ElseIf e.KeyCode = Keys.Tab And Not m_IsCellMoveOnTab Then
            ' Tab with cell moves off hands focus to the next control. Enter with
            ' m_IsFocusMoveOnEnter off falls through unhandled.
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(CType(m_MySheet, Control), IsFoward, True, True, True)
            Return
        End If

    End Sub

    'ドロップダウンの現在の状態を返す
    Public Function IsComboDropDown() As Boolean

        Dim MyEditor As GridEditor

        ' With no active row, nothing can be dropped down. Otherwise the dropdown state is read
        ' for editors that have one, and any other editor reports False.
        If m_MySheet.ActivePosition.Row = -1 Then
            Return False
        Else
            MyEditor = m_MySheet.ActiveCell.Editor
            Select Case MyEditor.GetType.Name
                Case "ComboBoxEditor"
                    Return CType(MyEditor, ComboBoxEditor).DropDown
                Case "SuperiorComboEditor"
                    Return CType(MyEditor, SuperiorComboEditor).DropDown
                Case "DateEditor"
                    Return CType(MyEditor, DateEditor).DropDown
                Case "TextEditor"
                    Return CType(MyEditor, TextEditor).DropDown
                Case "NumberEditor"
                    Return CType(MyEditor, NumberEditor).DropDown
                Case Else
                    Return False
            End Select
        End If

    End Function

    '生成者用onenterイベント
    Friend Sub EnterEditProcess()
        ' Ignored before a table exists. The active position has to lie inside the table.
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If

        Dim MyCellData As CellManager = m_ManageTable(m_MySheet.ActivePosition.Column, m_MySheet.ActivePosition.Row)
        ' Select-all on entry is applied only to number editors. A cell without a manager gets
        ' nothing.
        If Not MyCellData Is Nothing AndAlso MyCellData.IsSelectAll Then
            Dim MyCell As Cell = m_MySheet.ActiveCell
            Select Case MyCell.Editor.GetType.Name
                Case "NumberEditor"
                    Dim MyEditor As NumberEditor = CType(MyCell.Editor, NumberEditor)
                    MyEditor.SelectAll()
            End Select
        End If
    End Sub

    Friend Sub CellNotifyProcess(ByVal e As CellNotifyEventArgs)
        ' Any text or value change clears the cell's error mark, so typing removes the red color
        ' and the tip.
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If
        If (e.Name = CellNotifyEvents.TextChanged Or e.Name = CellNotifyEvents.ValueChanged) _
            AndAlso IsCellError(e.Position) Then
            ClearCellError(e.Position)
        End If
        ' Reads the active cell through ActiveCell, so the editor whose text is being edited is
        ' the one inspected.
        Dim MyCell As Cell
        If e.Position.Equals(m_MySheet.ActivePosition) Then
            MyCell = m_MySheet.ActiveCell
        Else
            MyCell = m_MySheet(e.Position.Column, e.Position.Row)
        End If

        Select Case MyCell.Editor.GetType.Name
            Case "ComboBoxEditor"
                If e.Name = CellNotifyEvents.TextChanged Then
                    Dim MyCombo As ComboBoxEditor = CType(MyCell.Editor, ComboBoxEditor)
                    Dim CodePage As System.Text.Encoding
                    Dim Str As String
                    Dim ByteCount As Integer

                    ' A combo that counts length in bytes is measured in Shift_JIS. If it goes
                    ' over MaxLength, the text is cut to that many bytes with MidB2. Example:
                    ' MaxLength 4 and three double-byte characters (6 bytes) gives the first 4
                    ' bytes.
                    If MyCombo.LengthAsByte Then
                        If MyCombo.MaxLength > 0 Then
                            CodePage = System.Text.Encoding.GetEncoding("Shift_Jis")
                            Str = MyCell.Text
                            ByteCount = CodePage.GetByteCount(Str)

                            If ByteCount > MyCombo.MaxLength Then
                                '作りすぎな部分が無いか？
                                MyCell.Text = Library.Strings.MidB2(MyCell.Text, 1, MyCombo.MaxLength).Value
                                MyCombo.SelectionStart = MyCombo.MaxLength
                                Exit Sub
                            End If
                        End If
                    End If
                End If

            Case "MaskEditor"
                If e.Name = CellNotifyEvents.TextChanged Then
                    '   MaskEditor系かつIsSubstituteTextEditor=Trueの場合に利用する処理

                    If m_IsSubstituteTextEditor Then
                        ' Only applies when the sheet-wide substitute flag is on, not the cell's
                        ' own flag. The byte limit is summed from the mask pattern the same way
                        ' SetEqualizeCell does; a sum of 0 means no limit.
                        Dim MyMask As MaskEditor = CType(MyCell.Editor, MaskEditor)
                        Dim ByteCount As Integer = 0
                        For Each PatternPart As String In MyMask.Format.Pattern.Split(New Char() {"}"c})
                            Dim CommaIndex As Integer = PatternPart.IndexOf(","c)
                            If CommaIndex > 0 Then
                                ByteCount += NullReplace.NInt(PatternPart.Remove(0, CommaIndex + 1))
                            End If
                        Next
                        If ByteCount > 0 Then
                            Dim CodePage As System.Text.Encoding

                            Dim Chk As String = MyCell.Text
                            Dim Length As Integer

                            CodePage = System.Text.Encoding.GetEncoding("Shift_Jis")
                            Length = CodePage.GetByteCount(Chk)

                            If Length > ByteCount Then

                                '作りすぎな部分が無いか？
                                Dim SelectionStartBuf As Integer = MyMask.SelectionStart
                                ' The caret position is saved before the text is cut and restored
                                ' afterwards, so it does not jump while typing.
                                MyCell.Text = Library.Strings.MidB2(MyCell.Text, 1, ByteCount).Value
                                MyMask.SelectionStart = SelectionStartBuf
                                Exit Sub
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub

    'データセットにて値が設定されたことを検知し情報を更新する
    Friend Sub ValueChangedProcess(ByVal ChangedRange As Range)
        ' Ignored before a table exists. Every cell in the range, bounds included, loses its error
        ' mark. IsCellError creates any missing managers along the way.
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If
        For col As Integer = ChangedRange.LeftColumn To ChangedRange.RightColumn
            For row As Integer = ChangedRange.TopRow To ChangedRange.BottomRow

                Dim ErrCellPos As Position = New Position(col, row)
                If IsCellError(ErrCellPos) Then
                    ClearCellError(ErrCellPos)
                End If
            Next
        Next

    End Sub

#End Region


#Region "ToolTipLabelコントロール関連処理"

    ''' <summary>
    ''' Pixel margin used by the fit test in GetMouseOveredZone.
    ''' </summary>
    Private Const SIZE_AJUSTMENT As Integer = 4
    ''' <summary>
    ''' One label serves every cell. It is added to the sheet's top-level parent while shown and
    ''' removed on mouse leave or guideTipClose.
    ''' </summary>
    Private WithEvents guideTipLabel As JalnorexLabel
    ''' <summary>
    ''' Set by the hover hit tests. m_CurrentRow counts from the top visible row, which
    ''' putToolTipLabel needs for placement.
    ''' </summary>
    Private m_CurrentColumn As Integer = -1
    Private m_CurrentRow As Integer = -1
    ''' <summary>
    ''' Key of the tip now shown. A hover that yields the same key does not move or redraw the
    ''' label.
    ''' </summary>
    Private m_CurrentRowItem As String = String.Empty
    ''' <summary>
    ''' The top-level parent that hosts the label, found by walking up Parent links from the sheet.
    ''' </summary>
    Private m_BaseForm As Control
    ''' <summary>
    ''' The absolute cell of the last hit test. Clicking the label activates this cell.
    ''' </summary>
    Private m_CellX As Integer
    Private m_CellY As Integer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.guideTipLabel = New JalnorexLabel
        '
        'guideTipLabel
        '
        Appearance1.TextVAlign = Infragistics.Win.VAlign.Middle
        Me.guideTipLabel.Appearance = Appearance1
        Me.guideTipLabel.AutoSize = True
        Me.guideTipLabel.BackColor = System.Drawing.SystemColors.Info
        Me.guideTipLabel.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.guideTipLabel.Location = New System.Drawing.Point(16, 48)
        Me.guideTipLabel.Name = "guideTipLabel"
        Me.guideTipLabel.Size = New System.Drawing.Size(2, 2)
        Me.guideTipLabel.TabIndex = 1
        Me.guideTipLabel.Visible = False

    End Sub

    Public Sub Dispose()
        ' Disposes every manager's context menu items and menu, then drops the table.
        If m_ManageTable IsNot Nothing Then
            Dim j As Integer = m_ManageTable.GetLength(1) - 1
            For i As Integer = 0 To m_ManageTable.GetLength(0) - 1
                For y As Integer = 0 To j
                    Dim data As CellManager = m_ManageTable(i, y)
                    If data Is Nothing Then Continue For
                    If data.MyContext IsNot Nothing Then
                        ' The loop walks a copy of the items, because disposing a menu item can
                        ' take it out of its parent's collection.
                        For Each mItem As MenuItem In New ArrayList(data.MyContext.MenuItems)
                            If mItem IsNot Nothing Then
                                mItem.Dispose()
                                mItem = Nothing
                            End If
                        Next
                        data.MyContext.Dispose()
                        data.MyContext = Nothing
                    End If
                Next
            Next
            m_ManageTable = Nothing
        End If

        ' The label is created by InitializeComponent, so that has to have run before Dispose.
        guideTipLabel.Dispose()
    End Sub

    ''' ************************************************************************                                       
    ''' <summary>                                                              
    '''   マウスオーバーしているセル範囲の座標を取得するメソッド              
    ''' </summary>                                                             
    ''' <param name="mx">                                                 
    '''     マウスのX座標
    ''' </param>                                                            
    ''' <param name="my">                                                 
    '''     マウスのY座標
    ''' </param>                                                            
    ''' <remarks>                                                              
    '''   マウスオーバーセルのフォーカスをセルに設定した文字列が無い場合はトリム   
    ''' </remarks>                                                             
    ''' ************************************************************************
    Private Function GetMouseOveredZone(ByVal mx As Integer, ByVal my As Integer) As String
        ' Returns a key for the hovered cell only when its text does not fit, and an empty string
        ' otherwise. Every row is assumed to be as tall as row 0.
        If m_MySheet.Rows.Count = 0 Then
            Return String.Empty
        End If
        Dim rowHeight As Integer = m_MySheet.Rows(0).Height
        Dim colHeaderHeight As Integer = 0
        If m_MySheet.ColumnHeaders.Visible Then
            colHeaderHeight = m_MySheet.ColumnHeaders.GetRow(0).Height
        End If
        ' Points on or above the header's bottom edge, or below the visible rows plus one extra
        ' row height, hit no cell.
        If colHeaderHeight >= my Or my > colHeaderHeight + rowHeight * (m_MySheet.BottomRight.Row - m_MySheet.TopLeft.Row + 1) + rowHeight Then
            Return String.Empty
        End If

        ' The column is found by adding visible column widths to the row header width until the
        ' sum passes the mouse x. Example: header 30 and widths 50, 60 give 80 then 140, so x 100
        ' picks the second visible column.
        Dim x As Integer = m_MySheet.RowHeaders.GetColumn(0).Width
        Dim iCol As Integer
        Dim iRow As Integer
        For iCol = m_MySheet.TopLeft.Column To m_MySheet.MaxColumns - 1
            If Not m_MySheet.Columns(iCol).Hidden Then
                x += m_MySheet.Columns(iCol).Width
            End If
            If (0 < x) And (mx < x) Then
                Exit For
            End If
        Next
        ' The row comes from the y offset below the header. Example: header 20, row height 18, y
        ' 60 gives (60 - 20) \ 18 = 2 rows below the top row.
        iRow = m_MySheet.TopLeft.Row + (my - colHeaderHeight) \ rowHeight

        ' Clamped to the last column and row, for points beyond the sheet's content.
        If m_MySheet.MaxColumns - 1 < iCol Then
            iCol = m_MySheet.MaxColumns - 1
        End If
        If m_MySheet.MaxRows - 1 < iRow Then
            iRow = m_MySheet.MaxRows - 1
        End If
        Dim CellRange As Range = New Range(iCol, iRow, iCol, iRow)
        m_CellX = iCol
        m_CellY = iRow

        If (CellRange.TopRow <> -1) Or (CellRange.BottomRow <> -1) Then
            ' The estimate is confirmed against the sheet's own rectangle for the cell; a miss
            ' returns an empty string.
            If m_MySheet.RangeToRectangle(CellRange).Contains(mx, my) Then

                m_CurrentColumn = iCol
                m_CurrentRow = iRow - m_MySheet.TopLeft.Row

                Dim shti As String = m_MySheet.Item(iCol, CellRange.BottomRow).Text


                ' Width of the visible columns left of the hovered one in the current view, used
                ' for the room to the cell's right.
                Dim fc_width As Integer
                For i As Integer = m_MySheet.TopLeft.Column To m_CurrentColumn - 1
                    If Not m_MySheet.Columns(i).Hidden Then
                        fc_width += m_MySheet.Columns(i).Width
                    End If
                Next

                Dim g As Graphics
                g = System.Drawing.Graphics.FromHwnd(m_MySheet.Handle)
                Dim sf As New StringFormat
                Dim sf_width As Single = g.MeasureString(shti, m_MySheet.Item(iCol, CellRange.BottomRow).Font, m_MySheet.Width, sf).Width

                ' Text that fits in its column, less SIZE_AJUSTMENT pixels, and in the sheet space
                ' to the right, less twice that, gets no tooltip.
                If sf_width < m_MySheet.Columns(iCol).Width - SIZE_AJUSTMENT _
                    And sf_width < m_MySheet.ClientSize.Width - (fc_width - 1) - SIZE_AJUSTMENT * 2 Then
                    shti = String.Empty
                Else
                    ' Key format: column digits, row digits, then the text between two delimiters.
                    ' The delimiter is "," unless this text or column 0's text in the same row has
                    ' a comma, in which case it is "|". Example: column 2, row 5, text ABC gives
                    ' "25,ABC,".
                    Dim sb As New System.Text.StringBuilder
                    sb.Append(iCol)
                    sb.Append(iRow)
                    If (shti.LastIndexOf(",") = -1) And (m_MySheet.Item(0, CellRange.BottomRow).Text.LastIndexOf(",") = -1) Then
                        sb.Append(",")
                        sb.Append(shti)
                        sb.Append(",")
                    Else
                        sb.Append("|")
                        sb.Append(shti)
                        sb.Append("|")
                    End If
                    shti = sb.ToString()
                    guideTipLabel.Font = m_MySheet.Item(iCol, CellRange.BottomRow).Font
                End If
                g.Dispose()
                Return shti
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Same hit test as GetMouseOveredZone without the fit test, so any hovered cell yields a key.
    ''' Custom tooltips are looked up by the cell's text.
    ''' </summary>
    Private Function GetMouseOveredZone2(ByVal mx As Integer, ByVal my As Integer) As String
        If m_MySheet.Rows.Count = 0 Then
            Return String.Empty
        End If
        Dim rowHeight As Integer = m_MySheet.Rows(0).Height
        Dim colHeaderHeight As Integer = 0
        If m_MySheet.ColumnHeaders.Visible Then
            colHeaderHeight = m_MySheet.ColumnHeaders.GetRow(0).Height
        End If
        If colHeaderHeight >= my Or my > colHeaderHeight + rowHeight * (m_MySheet.BottomRight.Row - m_MySheet.TopLeft.Row + 1) + rowHeight Then
            Return String.Empty
        End If

        Dim x As Integer = m_MySheet.RowHeaders.GetColumn(0).Width
        Dim iCol As Integer
        Dim iRow As Integer
        For iCol = m_MySheet.TopLeft.Column To m_MySheet.MaxColumns - 1
            If Not m_MySheet.Columns(iCol).Hidden Then
                x += m_MySheet.Columns(iCol).Width
            End If
            If (0 < x) And (mx < x) Then
                Exit For
            End If
        Next
        iRow = m_MySheet.TopLeft.Row + (my - colHeaderHeight) \ rowHeight

        If m_MySheet.MaxColumns - 1 < iCol Then
            iCol = m_MySheet.MaxColumns - 1
        End If
        If m_MySheet.MaxRows - 1 < iRow Then
            iRow = m_MySheet.MaxRows - 1
        End If
        Dim CellRange As Range = New Range(iCol, iRow, iCol, iRow)
        m_CellX = iCol
        m_CellY = iRow

        If (CellRange.TopRow <> -1) Or (CellRange.BottomRow <> -1) Then
            If m_MySheet.RangeToRectangle(CellRange).Contains(mx, my) Then

                m_CurrentColumn = iCol
                m_CurrentRow = iRow - m_MySheet.TopLeft.Row

                Dim shti As String = m_MySheet.Item(iCol, CellRange.BottomRow).Text
                Dim fc_width As Integer
                For i As Integer = m_MySheet.TopLeft.Column To m_CurrentColumn - 1
                    If Not m_MySheet.Columns(i).Hidden Then
                        fc_width += m_MySheet.Columns(i).Width
                    End If
                Next

                Dim sb As New System.Text.StringBuilder
                sb.Append(iCol)
                sb.Append(iRow)
                If (shti.LastIndexOf(",") = -1) And (m_MySheet.Item(0, CellRange.BottomRow).Text.LastIndexOf(",") = -1) Then
                    sb.Append(",")
                    sb.Append(shti)
                    sb.Append(",")
                Else
                    sb.Append("|")
                    sb.Append(shti)
                    sb.Append("|")
                End If
                shti = sb.ToString()
                guideTipLabel.Font = m_MySheet.Item(iCol, CellRange.BottomRow).Font
                Return shti
            End If
        End If
        Return String.Empty

    End Function

    Friend Sub putToolTipLabel(ByVal mx As Integer, ByVal my As Integer)
        ' An unchanged key leaves the label as it is. Otherwise the label is hidden, placed on the
        ' top-level parent and positioned over the hovered cell.
        Dim shti As String = GetMouseOveredZone(mx, my)
        If 0 < shti.Length Then
            If m_CurrentRowItem.Equals(shti) Then
                Exit Sub
            End If

            If guideTipLabel.Visible Then
                guideTipLabel.Visible = False
            End If

            ' The label is hosted on the outermost parent, which putToolTipLabelSub2 treats as a
            ' Form.
            m_BaseForm = m_MySheet
            While Not m_BaseForm.Parent Is Nothing
                m_BaseForm = m_BaseForm.Parent
            End While
            m_BaseForm.Controls.Add(guideTipLabel)

            Dim baseForm2Sheet As Size
            baseForm2Sheet = putToolTipLabelSub1()
            Dim x As Integer = baseForm2Sheet.Width
            Dim y As Integer = baseForm2Sheet.Height
            Dim fc_width As Integer
            For i As Integer = m_MySheet.TopLeft.Column To m_CurrentColumn - 1
                If Not m_MySheet.Columns(i).Hidden Then
                    fc_width += m_MySheet.Columns(i).Width
                End If
            Next
            Dim fc_height As Integer = 0
            If m_MySheet.ColumnHeaders.Visible Then
                fc_height = m_MySheet.ColumnHeaders.GetRow(0).Height
            End If
            Dim rh_width As Integer = 0
            If m_MySheet.RowHeaders.Visible Then
                rh_width = m_MySheet.RowHeaders.GetColumn(0).Width
            End If
            Dim rowHeight As Integer = m_MySheet.Rows(0).Height

            guideTipLabel.BringToFront()
            ' Top is the sheet's offset plus the header height plus rows above. Example: offset
            ' 50, header 20, row height 18, third visible row gives 50 + 20 + 36 = 106.
            guideTipLabel.Top = y + fc_height + rowHeight * m_CurrentRow
            guideTipLabel.Left = x + rh_width + fc_width

            putToolTipLabelSub2(shti)

            m_CurrentRowItem = shti
        Else
            guideTipLabel.Visible = False
            m_CurrentRowItem = String.Empty
        End If
        guideTipLabel.Refresh()
        ' Redraw is set to True at the end of every call, whatever it was before.
        m_MySheet.Redraw = True
    End Sub

    Friend Sub putCustomToolTipLabel(ByVal mx As Integer, ByVal my As Integer)
        ' Same placement as putToolTipLabel, using the key from GetMouseOveredZone2 and the custom
        ' tooltip text.
        Dim shti As String = GetMouseOveredZone2(mx, my)
        If 0 < shti.Length Then
            If m_CurrentRowItem.Equals(shti) Then
                Exit Sub
            End If

            If guideTipLabel.Visible Then
                guideTipLabel.Visible = False
            End If

            m_BaseForm = m_MySheet
            While Not m_BaseForm.Parent Is Nothing
                m_BaseForm = m_BaseForm.Parent
            End While
            m_BaseForm.Controls.Add(guideTipLabel)

            Dim baseForm2Sheet As Size
            baseForm2Sheet = putToolTipLabelSub1()
            Dim x As Integer = baseForm2Sheet.Width
            Dim y As Integer = baseForm2Sheet.Height
            Dim fc_width As Integer
            For i As Integer = m_MySheet.TopLeft.Column To m_CurrentColumn - 1
                If Not m_MySheet.Columns(i).Hidden Then
                    fc_width += m_MySheet.Columns(i).Width
                End If
            Next

            Dim fc_height As Integer = 0
            If m_MySheet.ColumnHeaders.Visible Then
                fc_height = m_MySheet.ColumnHeaders.GetRow(0).Height
            End If

            Dim rh_width As Integer = 0
            If m_MySheet.RowHeaders.Visible Then
                rh_width = m_MySheet.RowHeaders.GetColumn(0).Width
            End If

            Dim rowHeight As Integer = m_MySheet.Rows(0).Height

            guideTipLabel.BringToFront()
            guideTipLabel.Top = y + fc_height + rowHeight * m_CurrentRow
            guideTipLabel.Left = x + rh_width + fc_width

            putCustomToolTipLabelSub2(shti)

            m_CurrentRowItem = shti
        Else
            guideTipLabel.Visible = False
            m_CurrentRowItem = String.Empty
        End If
        guideTipLabel.Refresh()
        m_MySheet.Redraw = True
    End Sub

    Private Function putToolTipLabelSub1() As Size
        ' Finds the sheet's origin in the top-level parent's client coordinates by converting
        ' through screen coordinates.
        Dim parentForm As Control = m_MySheet
        While Not parentForm.Parent Is Nothing
            parentForm = parentForm.Parent
        End While
        ' Returned as a Size whose Width and Height carry the x and y offsets.
        Dim baseForm2Sheet As Point = parentForm.PointToClient(m_MySheet.PointToScreen(New Point(0, 0)))
        Return New Size(baseForm2Sheet.X, baseForm2Sheet.Y)
    End Function

    Private Sub putToolTipLabelSub2(ByVal shti As String)
        If guideTipLabel.Text = "" Then
            guideTipLabel.Visible = True
            guideTipLabel.Visible = False
        End If

        Dim temp_TBN() As String
        ' The key is split on its last character, the delimiter, giving column and row digits, the
        ' text, and an empty tail, so index 1 is the cell text.
        temp_TBN = shti.Split(shti.Substring(shti.Length - 1))
        guideTipLabel.Text = temp_TBN(1)
        guideTipLabel.WrapText = False
        guideTipLabel.AutoSize = True

        Dim prm_Height As Integer = guideTipLabel.Height
        ' If the label would run past the form's right edge, it wraps and is clipped to that edge.
        ' Its height is measured for width - 8 plus 4 pixels.
        If CType(m_BaseForm, Form).ClientSize.Width < guideTipLabel.Left + guideTipLabel.Width Then
            guideTipLabel.WrapText = True
            guideTipLabel.AutoSize = False

            guideTipLabel.Width = CType(m_BaseForm, Form).ClientSize.Width - guideTipLabel.Left

            Dim g As Graphics = System.Drawing.Graphics.FromHwnd(guideTipLabel.Handle)
            Dim sf As New StringFormat
            Dim sf_size As SizeF = g.MeasureString(temp_TBN(1), guideTipLabel.Font, guideTipLabel.Width - 8, sf)
            guideTipLabel.Height = CInt(sf_size.Height) + 4
            g.Dispose()

        End If
#Region "##Bug"
        ' A nonzero ToolTipDisplayPositionLowerRate moves the label down by that fraction of cell
        ' (0,0)'s height. Example: height 20 and rate 0.5 give 10 pixels.
        If Not m_MySheet.ToolTipDisplayPositionLowerRate = 0 Then
            guideTipLabel.Top += Convert.ToInt32(m_MySheet.Item(0, 0).Size.Height * m_MySheet.ToolTipDisplayPositionLowerRate)
        End If
#End Region

        guideTipLabel.Visible = True
    End Sub

    Private Sub putCustomToolTipLabelSub2(ByVal shti As String)
        Dim temp_TBN() As String
        temp_TBN = shti.Split(shti.Substring(shti.Length - 1))

        ' The cell text is looked up in the sheet's CustomToolTipInfo. When nothing is found the
        ' label is hidden.
        Dim toolTipData As SheetToolTipData = m_MySheet.CustomToolTipInfo.GetToolTipData(temp_TBN(1))

        If Not toolTipData Is Nothing Then

            If guideTipLabel.Text = "" Then
                guideTipLabel.Visible = True
                guideTipLabel.Visible = False
            End If

            guideTipLabel.Text = toolTipData.DisplayData
            guideTipLabel.WrapText = False
            guideTipLabel.AutoSize = True

            Dim prm_Height As Integer = guideTipLabel.Height
            ' The same wrap rule as putToolTipLabelSub2, read from the parent control's ClientSize
            ' without a Form cast.
            If m_BaseForm.ClientSize.Width < guideTipLabel.Left + guideTipLabel.Width Then
                guideTipLabel.WrapText = True
                guideTipLabel.AutoSize = False

                guideTipLabel.Width = m_BaseForm.ClientSize.Width - guideTipLabel.Left

                Dim g As Graphics = System.Drawing.Graphics.FromHwnd(guideTipLabel.Handle)
                Dim sf As New StringFormat
                Dim sf_size As SizeF = g.MeasureString(toolTipData.DisplayData, guideTipLabel.Font, guideTipLabel.Width - 8, sf)
                guideTipLabel.Height = sf_size.Height + 4
                g.Dispose()

            End If
#Region "##Bug"
            If Not m_MySheet.ToolTipDisplayPositionLowerRate = 0 Then
                guideTipLabel.Top += Convert.ToInt32(m_MySheet.Item(0, 0).Size.Height * m_MySheet.ToolTipDisplayPositionLowerRate)
            End If
#End Region

            guideTipLabel.Visible = True
        Else
            guideTipLabel.Visible = False

        End If

    End Sub

    Private Sub guideTipLabel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles guideTipLabel.MouseLeave
        ' Leaving the label hides it, clears the key so the same cell can show it again, and
        ' detaches it from the parent.
        guideTipLabel.Visible = False
        m_CurrentRowItem = String.Empty
        m_BaseForm.Controls.Remove(guideTipLabel)
    End Sub

    Private Sub guideTipLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles guideTipLabel.Click
        'ここにコントロールをSheetにActivatePositionとあれば処理
        m_MySheet.ActivePosition = New Position(m_CellX, m_CellY)
        m_MySheet.JalnorexSheetEx_Click(m_MySheet, New ClickEventArgs(m_CellX, m_CellY))
        m_MySheet.Focus()
    End Sub

    Public Sub guideTipClose()
        ' Acts only while the label is visible. m_BaseForm is the parent chosen at the last
        ' display.
        If guideTipLabel.Visible Then
            guideTipLabel.Visible = False
            m_CurrentRowItem = String.Empty
            m_BaseForm.Controls.Remove(guideTipLabel)
        End If
    End Sub

#End Region

End Class
