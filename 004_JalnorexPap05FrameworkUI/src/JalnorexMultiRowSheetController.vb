' Keeps a table of per-cell state next to a multi-row grid sheet and uses it to drive cell
' colours, read-only behaviour, error tips, equalized text and a right-click menu for each cell.
' After InitSheet runs, each cell has one MCellManager in m_ManageTable, indexed (MRow, Column,
' Row). InitSheet builds that table from the sheet's template and must run before any per-cell
' method. The row insert, remove, add and copy paths rebuild or copy entries so the table stays
' aligned with the sheet's rows. Cell colour comes only from each entry's LastEvent through
' SetCellColorByManager, and ClearCellStatus recomputes that value with focus ranked above error
' and error above overwrite. The sheet forwards focus, key, notify and value events to the
' handlers at the bottom, which move between cells, clear errors and trim over-long input.
Imports GrapeCity.Win
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports GrapeCity.Win.BaseGrid
Imports System.Text
Imports Jalnorex.Pap05.Framework.Data

Public Class JalnorexMultiRowSheetController

    ''' <summary>
    ''' Holds one cell's state and owns that cell's context menu. The menu handlers act on the
    ''' sheet's active cell, not on a stored position, so they rely on the menu being opened on the
    ''' cell that is currently active.
    ''' </summary>
    Private Class MCellManager

        Private MySheet As JalnorexMultiRowSheet

        ''' <summary>
        ''' The colours a cell returns to when no focus, error or overwrite state applies. They are
        ''' taken from the sheet cell when the entry is created, or set to empty Color values when
        ''' that cell shares the sheet's own back colour.
        ''' </summary>
        Public BasicBackColor As System.Drawing.Color
        Public BasicForeColor As System.Drawing.Color
        ''' <summary>
        ''' IsError, IsOverWrite and IsFocus are the three state flags that ClearCellStatus ranks to
        ''' decide LastEvent.
        ''' </summary>
        Public IsError As Boolean
        Public IsOverWrite As Boolean
        Public IsFocus As Boolean
        ''' <summary>
        ''' Holds one of the ConstEvent strings or an empty string. SetCellColorByManager chooses
        ''' colours from this value alone, not from the flags.
        ''' </summary>
        Public LastEvent As String
        Public ErrorInfo As ErrorCellInfo
        ''' <summary>
        ''' Set by SetResultCell. While it is True the editor is read-only and the menu carries an
        ''' overwrite item followed by a separator at its top.
        ''' </summary>
        Public IsResultCell As Boolean
        ''' <summary>
        ''' Starts True. When False, the overwrite colours are not used and the overwrite item is
        ''' disabled.
        ''' </summary>
        Public UseOverWrite As Boolean
        ''' <summary>
        ''' Starts True. EnterEditProcess reads it to select all the text of a number editor when
        ''' editing begins.
        ''' </summary>
        Public IsSelectAll As Boolean
        ''' <summary>
        ''' The popup reads this to clear the alignment checks. SetEqualizeCell reads the same flag
        ''' through the controller to pad or strip the text.
        ''' </summary>
        Public IsEqualizeText As Boolean
        ''' <summary>
        ''' 0 means the editor's own length limit is used. Otherwise SetEqualizeCell uses the
        ''' smaller non-zero value of this and the limit.
        ''' </summary>
        Public EqualizeLength As Int32 = 0
        ''' <summary>
        ''' Matters only for mask editors. When it is False, the popup hides every item except help,
        ''' and GetDBValue returns the cell Value instead of its text.
        ''' </summary>
        Public IsSubstituteTextEditor As Boolean = False

        ''' <summary>
        ''' Declared WithEvents, so assigning a new menu or item to one of these fields moves
        ''' the Handles subscriptions to the new object. SetJalnorexContextMenu relies on this
        ''' when it rebuilds the items.
        ''' </summary>
        Public WithEvents MyContext As ContextMenu
        Public WithEvents UndoMenu As System.Windows.Forms.MenuItem
        Public WithEvents CutMenu As System.Windows.Forms.MenuItem
        Public WithEvents CopyMenu As System.Windows.Forms.MenuItem
        Public WithEvents PasteMenu As System.Windows.Forms.MenuItem
        Public WithEvents SelectAllMenu As System.Windows.Forms.MenuItem

        Public WithEvents LeftMenu As System.Windows.Forms.MenuItem
        Public WithEvents RightMenu As System.Windows.Forms.MenuItem
        Public WithEvents CenterMenu As System.Windows.Forms.MenuItem
        Public WithEvents EqualizeMenu As System.Windows.Forms.MenuItem

        Public WithEvents OverWriteMenu As System.Windows.Forms.MenuItem

        Public WithEvents HelpMenu As System.Windows.Forms.MenuItem

        ''' <summary>
        ''' Asked on each popup whether the help system is in use, which decides whether the help
        ''' item is enabled.
        ''' </summary>
        Dim m_HelpUtil As Library.HelpUtil

        Public Sub New(ByVal Sheet As JalnorexMultiRowSheet)
            MySheet = Sheet
            m_HelpUtil = New Library.HelpUtil()
        End Sub


        ''' <summary>
        ''' Refreshes checks and enabled states from the active cell just before the menu opens. The
        ''' editor switch matches the exact runtime type name, so a class derived from one of these
        ''' editors matches no case and leaves undo, cut and copy as they were.
        ''' </summary>
        Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup
            Dim MyCell As MCell = MySheet.ActiveCell
            ' Alignment checks are cleared while equalizing is on. Equalizing forces centre
            ' alignment, so otherwise the centre item would always show as checked.
            LeftMenu.Checked = ((MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Left) And (Not IsEqualizeText))
            RightMenu.Checked = ((MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Right) And (Not IsEqualizeText))
            CenterMenu.Checked = (MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Center And (Not IsEqualizeText))

            ' Select all is offered only when the cell holds text, since an empty cell has nothing
            ' to select.
            If MyCell.Text.Length = 0 Then
                SelectAllMenu.Enabled = False
            Else
                SelectAllMenu.Enabled = True
            End If

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(MyCell.Editor, TextEditor)
                    ' Only text and mask editors check the equalize item, because
                    ' SetJalnorexContextMenu gives the item to those two editor types only.
                    EqualizeMenu.Checked = IsEqualizeText
                    UndoMenu.Enabled = txt.CanUndo
                    ' Cut and copy need a selection. A SelectionLength of 0 disables both items,
                    ' and any selected text enables both.
                    If txt.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    EqualizeMenu.Checked = IsEqualizeText
                    UndoMenu.Enabled = txt.CanUndo
                    If txt.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(MyCell.Editor, NumberEditor)
                    UndoMenu.Enabled = txt.CanUndo
                    If txt.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "ComboBoxEditor"
                    Dim txt As ComboBoxEditor = TryCast(MyCell.Editor, ComboBoxEditor)
                    UndoMenu.Enabled = txt.CanUndo
                    If txt.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "SuperiorComboEditor"
                    Dim txt As SuperiorComboEditor = TryCast(MyCell.Editor, SuperiorComboEditor)
                    UndoMenu.Enabled = txt.CanUndo
                    If txt.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "DateEditor"
                    Dim txt As DateEditor = TryCast(MyCell.Editor, DateEditor)
                    UndoMenu.Enabled = txt.CanUndo
                    If txt.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
            End Select

            ' Paste is enabled whenever the clipboard holds any data object, whatever its format.
            ' What the editor then does with that data is left to the editor's Paste.
            If Clipboard.GetDataObject Is Nothing Then
                PasteMenu.Enabled = False
            Else
                PasteMenu.Enabled = True
            End If

            ' Help is enabled only when the sheet sits on a FormBase and the help utility reports
            ' help in use for that form's user context. On any other form, or with no form, the
            ' item stays disabled.
            If TryCast(MySheet.FindForm(), FormBase) IsNot Nothing Then
                If m_HelpUtil.getUseSystem(TryCast(MySheet.FindForm(), FormBase).UserContext) Then
                    HelpMenu.Enabled = True
                Else
                    HelpMenu.Enabled = False
                End If
            Else
                HelpMenu.Enabled = False
            End If

            ' A mask editor that is not acting as a substitute text editor shows only the help
            ' item. That item is found by comparing its caption with the text given in
            ' SetJalnorexContextMenu, so the two strings must stay identical.
            If TypeOf MyCell.Editor Is MaskEditor Then
                If IsSubstituteTextEditor = False Then
                    'マスクエディタの場合は右クリックなし
                    LeftMenu.Checked = False
                    RightMenu.Checked = False
                    CenterMenu.Checked = False
                    EqualizeMenu.Checked = False

                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    ' The loop walks the editor's ContextMenu, which SetContextMenu set to this
                    ' cell's MyContext, so the same menu object is changed. Items stay hidden on
                    ' later popups, and they are hidden again on each popup while the flag stays
                    ' False.
                    For Each mi As MenuItem In txt.ContextMenu.MenuItems
                        If mi.Text.Equals("項目ヘルプ") = False Then
                            'ヘルプメニュー以外無効
                            mi.Enabled = False
                            mi.Visible = False
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Cut, copy, paste, select all and undo each go to the active cell's editor, chosen by
        ''' exact type name. An editor of any type not listed is silently left alone.
        ''' </summary>
        Private Sub CutMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutMenu.Click
            Dim MyCell As MCell = MySheet.ActiveCell
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(MyCell.Editor, TextEditor)
                    txt.Cut()
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    txt.Cut()
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(MyCell.Editor, NumberEditor)
                    txt.Cut()
                Case "ComboBoxEditor"
                    Dim txt As ComboBoxEditor = TryCast(MyCell.Editor, ComboBoxEditor)
                    txt.Cut()
                Case "SuperiorComboEditor"
                    Dim txt As SuperiorComboEditor = TryCast(MyCell.Editor, SuperiorComboEditor)
                    txt.Cut()
                Case "DateEditor"
                    Dim txt As DateEditor = TryCast(MyCell.Editor, DateEditor)
                    txt.Cut()
            End Select
        End Sub

        ''' <summary>
        ''' Copy does not change the cell text, so no change notification is raised. The popup
        ''' enabled this item only when text was selected.
        ''' </summary>
        Private Sub CopyMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
            Dim MyCell As MCell = MySheet.ActiveCell
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(MyCell.Editor, TextEditor)
                    txt.Copy()
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    txt.Copy()
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(MyCell.Editor, NumberEditor)
                    txt.Copy()
                Case "ComboBoxEditor"
                    Dim txt As ComboBoxEditor = TryCast(MyCell.Editor, ComboBoxEditor)
                    txt.Copy()
                Case "SuperiorComboEditor"
                    Dim txt As SuperiorComboEditor = TryCast(MyCell.Editor, SuperiorComboEditor)
                    txt.Copy()
                Case "DateEditor"
                    Dim txt As DateEditor = TryCast(MyCell.Editor, DateEditor)
                    txt.Copy()
            End Select
        End Sub

        ''' <summary>
        ''' The paste goes through the editor. Any byte-length trimming is done afterwards by
        ''' CellNotifyProcess, when the sheet reports the change as NotifyChanged.
        ''' </summary>
        Private Sub PasteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
            Dim MyCell As MCell = MySheet.ActiveCell
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(MyCell.Editor, TextEditor)
                    txt.Paste()
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    txt.Paste()
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(MyCell.Editor, NumberEditor)
                    txt.Paste()
                Case "ComboBoxEditor"
                    Dim txt As ComboBoxEditor = TryCast(MyCell.Editor, ComboBoxEditor)
                    txt.Paste()
                Case "SuperiorComboEditor"
                    Dim txt As SuperiorComboEditor = TryCast(MyCell.Editor, SuperiorComboEditor)
                    txt.Paste()
                Case "DateEditor"
                    Dim txt As DateEditor = TryCast(MyCell.Editor, DateEditor)
                    txt.Paste()
            End Select
        End Sub

        Private Sub SelectAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
            Dim MyCell As MCell = MySheet.ActiveCell
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(MyCell.Editor, TextEditor)
                    txt.SelectAll()
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    txt.SelectAll()
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(MyCell.Editor, NumberEditor)
                    txt.SelectAll()
                Case "ComboBoxEditor"
                    Dim txt As ComboBoxEditor = TryCast(MyCell.Editor, ComboBoxEditor)
                    txt.SelectAll()
                Case "SuperiorComboEditor"
                    Dim txt As SuperiorComboEditor = TryCast(MyCell.Editor, SuperiorComboEditor)
                    txt.SelectAll()
                Case "DateEditor"
                    Dim txt As DateEditor = TryCast(MyCell.Editor, DateEditor)
                    txt.SelectAll()
            End Select
        End Sub

        ''' <summary>
        ''' Reverts within the editor's own undo history. The popup enabled this item from CanUndo
        ''' at the time the menu opened.
        ''' </summary>
        Private Sub UndoMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
            Dim MyCell As MCell = MySheet.ActiveCell
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(MyCell.Editor, TextEditor)
                    txt.Undo()
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(MyCell.Editor, MaskEditor)
                    txt.Undo()
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(MyCell.Editor, NumberEditor)
                    txt.Undo()
                Case "ComboBoxEditor"
                    Dim txt As ComboBoxEditor = TryCast(MyCell.Editor, ComboBoxEditor)
                    txt.Undo()
                Case "SuperiorComboEditor"
                    Dim txt As SuperiorComboEditor = TryCast(MyCell.Editor, SuperiorComboEditor)
                    txt.Undo()
                Case "DateEditor"
                    Dim txt As DateEditor = TryCast(MyCell.Editor, DateEditor)
                    txt.Undo()
            End Select
        End Sub

        ''' <summary>
        ''' Checked is read before it changes: checked means overwrite is on, so a click turns it
        ''' off, and the reverse. SetCellWriteOnly then sets Checked to match the new state.
        ''' </summary>
        Private Sub OverWriteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
            If OverWriteMenu.Checked Then
                MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, False)
            Else
                MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, True)
            End If
        End Sub


        ''' <summary>
        ''' The right, left and centre handlers first turn equalizing off, which strips the padding
        ''' spaces from the text. They then set the alignment and notify the sheet. Without the
        ''' first step the padding spaces would remain in the text after the alignment change.
        ''' </summary>
        Private Sub RightMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightMenu.Click
            If Me.IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If

            Dim CurActiveCell As MPosition = MySheet.ActivePosition
            MySheet.Item(CurActiveCell.MRow, CurActiveCell.Column, CurActiveCell.Row).AlignHorizontal = AlignHorizontal.Right
            MySheet.KeyAction(MKeyAction.NotifyChanged)
        End Sub

        Private Sub LeftMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
            If Me.IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If

            Dim CurActiveCell As MPosition = MySheet.ActivePosition
            MySheet(CurActiveCell.MRow, CurActiveCell.Column, CurActiveCell.Row).AlignHorizontal = AlignHorizontal.Left
            MySheet.KeyAction(MKeyAction.NotifyChanged)
        End Sub

        Private Sub CenterMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
            If Me.IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If

            Dim CurActiveCell As MPosition = MySheet.ActivePosition
            MySheet(CurActiveCell.MRow, CurActiveCell.Column, CurActiveCell.Row).AlignHorizontal = AlignHorizontal.Center
            MySheet.KeyAction(MKeyAction.NotifyChanged)
        End Sub

        ''' <summary>
        ''' The flag is set here first. The controller's SetCellEqualizeText then sets the same
        ''' field again, pads the text to the equalize length and centres it.
        ''' </summary>
        Private Sub EqualizeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EqualizeMenu.Click
            Me.IsEqualizeText = True
            MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, True)
        End Sub

        ''' <summary>
        ''' Item-help mode is switched on for the form before help is shown. ShowAutoHelp then picks
        ''' a sheet-wide or per-cell help id from the active cell's key.
        ''' </summary>
        Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
            HelpController.Instance.SetItemHelpMode(TryCast(MySheet.FindForm(), FormBase))
            MySheet.Controller.ShowAutoHelp(MySheet.ActiveCell.Key)
        End Sub

    End Class

    ''' <summary>
    ''' CellTip holds the message shown for an error cell, and TipControl is the hidden editor
    ''' ShowTip creates to display it. TipControl stays Nothing until ShowTip runs. Being a
    ''' structure, this is stored inline in each MCellManager and changed in place through that
    ''' field.
    ''' </summary>
    Private Structure ErrorCellInfo
        Public CellTip As GrapeCity.Win.Input.TipInfo
        Public TipControl As JalnorexTextEditor
    End Structure

    ''' <summary>
    ''' The values LastEvent can hold. An empty string means none of the three states applies.
    ''' </summary>
    Private Const ConstEventFocus As String = "Focus"
    Private Const ConstEventError As String = "Error"
    Private Const ConstEventOverWrite As String = "OverWrite"

    ''' <summary>
    ''' The sheet whose cells are managed. Every position passed to this class refers to that
    ''' sheet's cells.
    ''' </summary>
    Private m_MySheet As JalnorexMultiRowSheet = Nothing
    ''' <summary>
    ''' Taken from the sheet's template by InitSheet. Its MaxColumns and MaxRows give the table's
    ''' second and third dimensions, so none of the loops that use them work before InitSheet.
    ''' </summary>
    Private m_MyCellTemplate As TCells       'セルテンプレート
    ''' <summary>
    ''' Indexed (MRow, Column, Row). The first dimension must equal the sheet's MaxMRows, which is
    ''' why every row insert, remove and add reallocates it.
    ''' </summary>
    Private m_ManageTable As MCellManager(,,)
    ''' <summary>
    ''' When True, OnKeyDown moves Enter to the next cell.
    ''' </summary>
    Private m_IsFocusMoveOnEnter As Boolean = True  'EnterキーでControl外に移動できるか
    Private m_IsMoveOnTab As Boolean = True
    ''' <summary>
    ''' When True, Tab moves between cells. When False, Tab leaves the sheet for the next control on
    ''' the form.
    ''' </summary>
    Private m_IsCellMoveOnTab As Boolean = False
    ''' <summary>
    ''' The default copied into new mask-editor cells by SetInitCellData. CellNotifyProcess also
    ''' reads it directly, in place of the per-cell flag, to decide byte trimming for mask editors.
    ''' </summary>
    Private m_IsSubstituteTextEditor As Boolean = False

    Public Event OnShowCellHelp(ByVal CellPosition As MPosition)

    ''' <summary>
    ''' One value for the whole sheet. CellLeaved stores the active cell's mode, and CellEntered
    ''' gives it to cells whose mode is NoControl, so the input mode follows the user from cell to
    ''' cell.
    ''' </summary>
    Private lastImeMode As ImeMode = ImeMode.On

    Public Sub New(ByVal MySheet As JalnorexMultiRowSheet)
        m_MySheet = MySheet
    End Sub

    Public Property IsFocusMoveOnEnter() As Boolean
        Get
            Return m_IsFocusMoveOnEnter
        End Get
        Set(ByVal value As Boolean)
            m_IsFocusMoveOnEnter = value
        End Set
    End Property

    Public Property IsCellMoveOnTab() As Boolean
        Get
            Return m_IsCellMoveOnTab
        End Get
        Set(ByVal value As Boolean)
            m_IsCellMoveOnTab = value
        End Set
    End Property

    Public Property IsMoveOnTab() As Boolean
        Get
            Return m_IsMoveOnTab
        End Get
        Set(ByVal value As Boolean)
            m_IsMoveOnTab = value
        End Set
    End Property

    Public Property IsSubstituteTextEditor() As Boolean
        Get
            Return m_IsSubstituteTextEditor
        End Get
        Set(ByVal value As Boolean)
            m_IsSubstituteTextEditor = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh entry from the sheet cell's current colours. Callers must set those colours
    ''' first, which is why the insert and add paths copy colours onto a new row before calling
    ''' this. Menus are not built here; SetJalnorexContextMenu does that afterwards.
    ''' </summary>
    Private Function SetInitCellData(ByVal CellPos As MPosition) As MCellManager
        Dim ReturnValue As New MCellManager(m_MySheet)
        With ReturnValue
            ' When the cell's back colour equals the sheet's own back colour, both basic colours
            ' are stored as empty Color values instead of the cell's actual colours.
            If IsAlternateColor(CellPos) Then
                .BasicBackColor = New Color
                .BasicForeColor = New Color
            Else
                .BasicBackColor = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).BackColor
                .BasicForeColor = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).ForeColor
            End If
            .IsError = False
            .IsFocus = False
            .IsOverWrite = False
            .LastEvent = ""
            ' A TipInfo always exists, so CellEntered and CellLeaved can compare its Caption with
            ' an empty string without a null check. An empty caption means no tip is set.
            .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            .ErrorInfo.TipControl = Nothing
            .IsResultCell = False
            .UseOverWrite = True
            .IsSelectAll = True
            ' Only a mask-editor cell takes the sheet-wide substitute flag. A cell with any other
            ' editor gets False.
            If TypeOf m_MySheet(CellPos).Editor Is MaskEditor Then
                .IsSubstituteTextEditor = m_IsSubstituteTextEditor
            Else
                .IsSubstituteTextEditor = False
            End If
        End With
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Copies one cell's state onto another existing entry after the sheet has copied the cell
    ''' content, as CopyLine does. Focus is never carried over, the tip control is not shared, and
    ''' the target gets a menu of its own.
    ''' </summary>
    Private Sub CopyCellManager(ByVal SourceCellPos As MPosition, ByVal TargetCellPos As MPosition)
        Dim SourceCellData As MCellManager = m_ManageTable(SourceCellPos.MRow, SourceCellPos.Column, SourceCellPos.Row)
        Dim TargetCellData As MCellManager = m_ManageTable(TargetCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)

        Dim TargetMCell As MCell = m_MySheet(TargetCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)
        Dim SourceMCell As MCell = m_MySheet(SourceCellPos.MRow, SourceCellPos.Column, SourceCellPos.Row)

        With TargetCellData
            .BasicBackColor = SourceCellData.BasicBackColor
            .BasicForeColor = SourceCellData.BasicForeColor
            .IsError = SourceCellData.IsError
            .IsOverWrite = SourceCellData.IsOverWrite
            .IsEqualizeText = SourceCellData.IsEqualizeText
            .IsSubstituteTextEditor = SourceCellData.IsSubstituteTextEditor

            ' A focused source does not pass its focus on. The target's own focus flag is cleared
            ' and LastEvent is recomputed from the error and overwrite flags just copied. For
            ' example, a focused source with IsError True gives the target LastEvent Error.
            If SourceCellData.LastEvent = ConstEventFocus Then
                'フォーカスの場合はフォーカス情報をクリア
                ClearCellStatus(TargetCellData, ConstEventFocus)
            Else
                .LastEvent = SourceCellData.LastEvent
            End If

            ' Caption, text and icon are copied into a new TipInfo so the two cells do not share
            ' one object. TipControl is left Nothing, so ShowTip creates a separate control for
            ' the target.
            If SourceCellData.ErrorInfo.CellTip IsNot Nothing Then
                .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
                .ErrorInfo.CellTip.Text = SourceCellData.ErrorInfo.CellTip.Text
                .ErrorInfo.CellTip.Caption = SourceCellData.ErrorInfo.CellTip.Caption
                .ErrorInfo.CellTip.Icon = SourceCellData.ErrorInfo.CellTip.Icon
                .ErrorInfo.TipControl = Nothing
            End If

            ' The menu is rebuilt before the result and alignment states are copied, because those
            ' states are stored on the new menu items.
            SetJalnorexContextMenu(TargetCellPos)
            ' IsResultCell is reset first so that SetResultCell does not take its early exit when
            ' the target was already a result cell. SetResultCell then adds the overwrite item to
            ' the freshly built menu.
            .IsResultCell = False
            If SourceCellData.IsResultCell Then
                SetResultCell(TargetCellPos, True)
                .OverWriteMenu.Checked = SourceCellData.OverWriteMenu.Checked
            End If
            .LeftMenu.Checked = SourceCellData.LeftMenu.Checked
            .RightMenu.Checked = SourceCellData.RightMenu.Checked
            .CenterMenu.Checked = SourceCellData.CenterMenu.Checked
            ' Alignment is copied onto the sheet cell as well as onto the menu checks, so the two
            ' stay in agreement.
            TargetMCell.AlignHorizontal = SourceMCell.AlignHorizontal

            .LeftMenu.Enabled = SourceCellData.LeftMenu.Enabled
            .RightMenu.Enabled = SourceCellData.RightMenu.Enabled
            .CenterMenu.Enabled = SourceCellData.CenterMenu.Enabled
            ' Only text and mask editors have an equalize item, so its enabled state is copied
            ' only when both cells have one.
            If (.EqualizeMenu Is Nothing) = False And (SourceCellData.EqualizeMenu Is Nothing) = False Then
                .EqualizeMenu.Enabled = SourceCellData.EqualizeMenu.Enabled
            End If

            .EqualizeLength = SourceCellData.EqualizeLength
        End With


    End Sub

    ''' <summary>
    ''' Rebuilds the table after the sheet has already inserted Count rows at Start, so MaxMRows
    ''' already holds the new count. Rows outside [Start, Start+Count) take the old entries in
    ''' order, and each inserted row gets a fresh entry, editor format and menu. Example: 4 rows
    ''' become 5 with Start 1 and Count 1; new rows 0, 2, 3 and 4 take old entries 0, 1, 2 and 3,
    ''' and row 1 is new.
    ''' </summary>
    Friend Sub MRowInserted(ByVal Start As Integer, ByVal Count As Integer)
        Dim TempManageTable(m_MySheet.MaxMRows - 1, _
                            m_MyCellTemplate.MaxColumns - 1, _
                            m_MyCellTemplate.MaxRows - 1) As MCellManager
        Dim CurMRowIndex As Integer
        Dim CurRowIndex As Integer
        Dim CurColumnIndex As Integer

        For CurColumnIndex = 0 To m_MyCellTemplate.MaxColumns - 1
            For CurRowIndex = 0 To m_MyCellTemplate.MaxRows - 1
                ' CurMRowIndex counts old rows and advances only when an entry is copied, so old
                ' entries past the insertion point land Count rows lower.
                CurMRowIndex = 0
                For CurMRowCountIndex As Integer = 0 To m_MySheet.MaxMRows - 1
                    If CurMRowCountIndex < Start Or _
                    CurMRowCountIndex >= Start + Count Then
                        TempManageTable(CurMRowCountIndex, CurColumnIndex, CurRowIndex) = _
                            m_ManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex)
                        CurMRowIndex += 1
                    Else
                        ' Inserted cells take the basic colours of the old entry at Start, the row
                        ' now pushed below them. This happens before SetInitCellData reads the
                        ' colours from the sheet cell.
                        m_MySheet(CurMRowCountIndex, _
                                  CurColumnIndex, _
                                  CurRowIndex).BackColor = m_ManageTable(Start, _
                                                                        CurColumnIndex, _
                                                                        CurRowIndex).BasicBackColor
                        m_MySheet(CurMRowCountIndex, _
                                  CurColumnIndex, _
                                  CurRowIndex).ForeColor = m_ManageTable(Start, _
                                                                        CurColumnIndex, _
                                                                        CurRowIndex).BasicForeColor
                        TempManageTable(CurMRowCountIndex, CurColumnIndex, CurRowIndex) = _
                            SetInitCellData( _
                                    New MPosition(CurMRowCountIndex, CurColumnIndex, CurRowIndex))
                    End If

                Next
            Next
        Next

        ' The table is reallocated at the new size and filled from the temporary table.
        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxMRows - 1, _
                            m_MyCellTemplate.MaxColumns - 1, _
                            m_MyCellTemplate.MaxRows - 1)

        For CurMRowIndex = 0 To UBound(TempManageTable, 1)
            For CurColumnIndex = 0 To UBound(TempManageTable, 2)
                For CurRowIndex = 0 To UBound(TempManageTable, 3)
                    m_ManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex) = _
                        TempManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex)
                Next
            Next
        Next

        ' After the shift, a focus flag can sit on the wrong row. Focus is therefore re-derived
        ' from the active position, and every cell is repainted.
        ResetFocusStatus()
        RefreshCellColor()

        ' Editor format and menus are set only for the inserted rows. Shifted rows keep the
        ' entries and menus they already had.
        For CurMRowIndex = Start To Start + Count - 1
            For CurColumnIndex = 0 To m_MyCellTemplate.MaxColumns - 1
                For CurRowIndex = 0 To m_MyCellTemplate.MaxRows - 1
                    SetCellEditorFormat(New MPosition(CurMRowIndex, CurColumnIndex, CurRowIndex))

                    'コンテキストメニューの初期化
                    SetJalnorexContextMenu(New MPosition(CurMRowIndex, CurColumnIndex, CurRowIndex))
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the table after the sheet has already removed Count rows at Start. Old rows outside
    ''' the removed range are packed upwards in order, and entries of removed rows are dropped.
    ''' Example: 5 rows with Start 1 and Count 1; old rows 0, 2, 3 and 4 become rows 0, 1, 2 and 3.
    ''' </summary>
    Private Sub MRowRemoved(ByVal Start As Integer, ByVal Count As Integer)
        ' The temporary table uses the new, smaller MaxMRows, while the loop reads the old table's
        ' full first dimension. CurMRowCount is the write index into the new table.
        Dim TempManageTable(m_MySheet.MaxMRows - 1, _
                            m_MyCellTemplate.MaxColumns - 1, _
                            m_MyCellTemplate.MaxRows - 1) As MCellManager
        Dim CurColumnIndex As Integer
        Dim CurRowIndex As Integer
        Dim CurMRowIndex As Integer
        Dim CurMRowCount As Integer

        For CurColumnIndex = 0 To m_MyCellTemplate.MaxColumns - 1
            For CurRowIndex = 0 To m_MyCellTemplate.MaxRows - 1
                CurMRowCount = 0
                For CurMRowIndex = 0 To UBound(m_ManageTable, 1)
                    If CurMRowIndex < Start Or _
                    CurMRowIndex >= Start + Count Then
                        TempManageTable(CurMRowCount, CurColumnIndex, CurRowIndex) = _
                            m_ManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex)
                        CurMRowCount += 1
                    End If
                Next
            Next
        Next

        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxMRows - 1, _
                            m_MyCellTemplate.MaxColumns - 1, _
                            m_MyCellTemplate.MaxRows - 1)

        For CurMRowIndex = 0 To UBound(TempManageTable, 1)
            For CurColumnIndex = 0 To UBound(TempManageTable, 2)
                For CurRowIndex = 0 To UBound(TempManageTable, 3)
                    m_ManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex) = _
                        TempManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex)
                Next
            Next
        Next

        ' As after an insert, focus is re-derived and all colours repainted, because the active
        ' cell's entry may have moved.
        ResetFocusStatus()
        RefreshCellColor()

    End Sub

    ''' <summary>
    ''' Called after MaxMRows has been raised by one. Extends the table with an entry for the new
    ''' last row, or builds the whole sheet when that row is the only one.
    ''' </summary>
    Private Sub MRowAdded()
        Dim CurMRowIndex As Integer
        Dim CurColumnIndex As Integer
        Dim CurRowIndex As Integer

        Dim TempManageTable(m_MySheet.MaxMRows - 1, _
                            m_MyCellTemplate.MaxColumns - 1, _
                            m_MyCellTemplate.MaxRows - 1) As MCellManager

        CurMRowIndex = m_MySheet.MaxMRows - 1
        ' CurMRowIndex 0 means the sheet had no rows before, so no usable table exists yet.
        ' InitSheet builds it from scratch.
        If CurMRowIndex = 0 Then
            InitSheet()
            ResetFocusStatus()
            RefreshCellColor()
        Else
            ' Old entries are copied for rows 0 to CurMRowIndex - 1. The new row then takes the
            ' basic colours of the row above before its entry is made, so it starts with the same
            ' base colours.
            For CurRowIndex = 0 To UBound(TempManageTable, 3)
                For CurColumnIndex = 0 To UBound(TempManageTable, 2)
                    For CurMRowCountIndex As Integer = 0 To CurMRowIndex - 1
                        TempManageTable(CurMRowCountIndex, CurColumnIndex, CurRowIndex) = _
                            m_ManageTable(CurMRowCountIndex, CurColumnIndex, CurRowIndex)
                    Next
                    If CurMRowIndex > 0 Then
                        m_MySheet(CurMRowIndex, _
                                  CurColumnIndex, _
                                  CurRowIndex).BackColor = m_ManageTable(CurMRowIndex - 1, _
                                                                        CurColumnIndex, _
                                                                        CurRowIndex).BasicBackColor
                        m_MySheet(CurMRowIndex, _
                                  CurColumnIndex, _
                                  CurRowIndex).ForeColor = m_ManageTable(CurMRowIndex - 1, _
                                                                        CurColumnIndex, _
                                                                        CurRowIndex).BasicForeColor
                    End If
                    TempManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex) = _
                        SetInitCellData( _
                                New MPosition(CurMRowIndex, CurColumnIndex, CurRowIndex))

                Next
            Next

            m_ManageTable = Nothing
            ReDim m_ManageTable(m_MySheet.MaxMRows - 1, _
                                m_MyCellTemplate.MaxColumns - 1, _
                                m_MyCellTemplate.MaxRows - 1)

            For CurMRowIndex = 0 To UBound(TempManageTable, 1)
                For CurColumnIndex = 0 To UBound(TempManageTable, 2)
                    For CurRowIndex = 0 To UBound(TempManageTable, 3)
                        m_ManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex) = _
                            TempManageTable(CurMRowIndex, CurColumnIndex, CurRowIndex)
                    Next
                Next
            Next

            RefreshCellColor()

        End If

        ' Menus are built for the new last row on both branches, including after InitSheet has
        ' already built them.
        For CurColumnIndex = 0 To m_MyCellTemplate.MaxColumns - 1
            For CurRowIndex = 0 To m_MyCellTemplate.MaxRows - 1
                'コンテキストメニューの初期化
                SetJalnorexContextMenu(New MPosition(m_MySheet.MaxMRows - 1, CurColumnIndex, CurRowIndex))
            Next
        Next

    End Sub


    ''' <summary>
    ''' Marks the cell focused and repaints it, and does nothing until InitSheet has built the
    ''' table. Focus is set even on an error cell, so focus colours take over from the error colour
    ''' while the cell is active. An error tip is shown first when its caption is set.
    ''' </summary>
    Friend Sub CellEntered(ByVal CellPos As MPosition)
        If m_ManageTable IsNot Nothing AndAlso m_ManageTable.Length <> 0 Then
            'ErrorCellTip用
            Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
            If CurCellData.ErrorInfo.CellTip.Caption <> "" Then
                ShowTip(CellPos)
            End If

            CurCellData.IsFocus = True
            CurCellData.LastEvent = ConstEventFocus
            SetCellColorByManager(CellPos)

            '入力モードを前回のものにする
            If m_MySheet(CellPos).ImeMode = ImeMode.NoControl Then
                m_MySheet(CellPos).ImeMode = lastImeMode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the tip, clears the focus flag and repaints. LastEvent falls back to error, overwrite
    ''' or none, in that order.
    ''' </summary>
    Friend Sub CellLeaved(ByVal CellPos As MPosition)
        If m_ManageTable IsNot Nothing AndAlso m_ManageTable.Length <> 0 Then
            ' A position whose column or row lies outside the table is ignored. The MRow index is
            ' not checked here.
            If UBound(m_ManageTable, 3) < CellPos.Row Or _
            UBound(m_ManageTable, 2) < CellPos.Column Then
                Exit Sub
            End If
            Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
            If CurCellData.ErrorInfo.CellTip.Caption <> "" Then
                CloseTip(CellPos)
            End If

            ClearCellStatus(CurCellData, ConstEventFocus)
            SetCellColorByManager(CellPos)

            '入力モードの記憶（入力不可は記憶しない)
            If m_MySheet.ActiveCell.ImeMode <> ImeMode.Disable AndAlso _
                     m_MySheet.ActiveCell.ImeMode <> ImeMode.NoControl Then
                lastImeMode = m_MySheet.ActiveCell.ImeMode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears one flag, then recomputes LastEvent from the flags that remain, in the order focus,
    ''' error, overwrite, none. Example: a focused error cell losing focus gets Error; an overwrite
    ''' cell whose error is cleared gets OverWrite. It does not repaint; callers follow it with
    ''' SetCellColorByManager.
    ''' </summary>
    Private Sub ClearCellStatus(ByVal CellData As MCellManager, ByVal ClearStatus As String)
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

    ''' <summary>
    ''' Used after the table has been rebuilt. The entry at the active position is marked focused if
    ''' the sheet has focus, and focus is cleared on every other entry, so at most one cell keeps
    ''' focus colours. Nothing is repainted here.
    ''' </summary>
    Private Sub ResetFocusStatus()
        Dim CurMRow As Integer
        Dim CurRow As Integer
        Dim CurColumn As Integer

        For CurMRow = 0 To UBound(m_ManageTable, 1)
            For CurColumn = 0 To UBound(m_ManageTable, 2)
                For CurRow = 0 To UBound(m_ManageTable, 3)
                    'フォーカスセルの初期化処理
                    If m_MySheet.ActivePosition.MRow = CurMRow And _
                        m_MySheet.ActivePosition.Column = CurColumn And _
                        m_MySheet.ActivePosition.Row = CurRow Then
                        '現在POSTION＝ManageTable(MROW,COLUMN,ROW)(フォーカス状態)の場合
                        If m_MySheet.Focused = True Then
                            '初期化対象(フォーカス状態)
                            m_ManageTable(CurMRow, CurColumn, CurRow).IsFocus = True
                            m_ManageTable(CurMRow, CurColumn, CurRow).LastEvent = ConstEventFocus
                        End If
                    Else
                        'フォーカスである場合は初期化
                        If m_ManageTable(CurMRow, CurColumn, CurRow).IsFocus = True Then
                            ClearCellStatus(m_ManageTable(CurMRow, CurColumn, CurRow), ConstEventFocus)
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only stores the flag. It takes effect the next time EnterEditProcess runs on this cell.
    ''' </summary>
    Public Sub SetCellSelectAll(ByVal CellPos As MPosition, ByVal Status As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .IsSelectAll = Status
        End With
    End Sub
    Public Function IsCellSelectAll(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.IsSelectAll
    End Function

    ''' <summary>
    ''' Stores the flag and applies it to the text immediately, through SetEqualizeCell.
    ''' </summary>
    Public Sub SetCellEqualizeText(ByVal CellPos As MPosition, ByVal Status As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .IsEqualizeText = Status
            SetEqualizeCell(CellPos)
        End With
    End Sub
    Public Function IsEqualizeText(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.IsEqualizeText
    End Function

    '均等割する
    Private Sub SetEqualizeCell(ByVal CellPos As MPosition)
        Dim MyMCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)

        Dim Len As Int32

        'すべてのイベント抑止
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)
        If MyMCell.Editor.GetType.Name = "TextEditor" Then
            Dim txt As TextEditor = TryCast(MyMCell.Editor, TextEditor)
            If IsEqualizeText(CellPos) Then
                With MyMCell
                    Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)

                    ' The length is chosen like this: EqualizeLength 0 uses MaxLength; MaxLength 0
                    ' uses EqualizeLength; otherwise the smaller of the two. Example:
                    ' EqualizeLength 10 with MaxLength 8 gives 8, and EqualizeLength 6 with
                    ' MaxLength 8 gives 6.
                    If CurCellData.EqualizeLength = 0 Then
                        Len = txt.MaxLength
                    Else
                        If txt.MaxLength = 0 Then
                            Len = CurCellData.EqualizeLength
                        Else
                            If CurCellData.EqualizeLength > txt.MaxLength Then
                                Len = txt.MaxLength
                            Else
                                Len = CurCellData.EqualizeLength
                            End If
                        End If

                    End If

                    ' Equalizing also forces centre alignment, which is why the popup clears the
                    ' alignment checks while equalizing is on.
                    .Text = Library.Strings.EqualizeText(.Text, Len)
                    .AlignHorizontal = AlignHorizontal.Center
                End With
            Else
                ' With equalizing off, RemoveSpace undoes the padding. GetDBValue does the same
                ' when it reads an equalized cell.
                With MyMCell
                    .Text = Library.Strings.RemoveSpace(.Text)
                End With
            End If
        ElseIf MyMCell.Editor.GetType.Name = "MaskEditor" Then
            Dim txt As MaskEditor = TryCast(MyMCell.Editor, MaskEditor)
            If IsEqualizeText(CellPos) Then
                With MyMCell
                    Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)

                    ' 13文字(00000,0000の様な数値)を想定している
                    Dim Max As Integer
                    ' The mask width is a sum over the pieces of the pattern split at each
                    ' closing brace. Each piece adds the NInt value of its text after the
                    ' first comma. Pieces whose comma is missing or in first position add
                    ' nothing.
                    Max = 0
                    ' Example: a pattern whose pieces end in ",5" and ",4" gives Max 9. A pattern
                    ' with no comma gives 0, and then EqualizeLength alone sets the length.
                    Dim slist() As String = txt.Format.Pattern.Split(New Char() {"}"c})
                    Dim MaxLen As String
                    Dim c As Integer
                    For Each MaxLen In slist
                        c = MaxLen.IndexOf(","c)
                        If c > 0 Then
                            Max = Max + Library.NullReplace.NInt(MaxLen.Remove(0, c + 1))
                        End If
                    Next

                    ' The same choice as for text editors, with the mask width in place of
                    ' MaxLength.
                    If CurCellData.EqualizeLength = 0 Then
                        Len = Max
                    Else
                        If Max = 0 Then
                            Len = CurCellData.EqualizeLength
                        Else
                            If CurCellData.EqualizeLength > Max Then
                                Len = Max
                            Else
                                Len = CurCellData.EqualizeLength
                            End If
                        End If

                    End If

                    .Text = Library.Strings.EqualizeText(.Text, Len)
                    .AlignHorizontal = AlignHorizontal.Center
                End With
            Else
                With MyMCell
                    .Text = Library.Strings.RemoveSpace(.Text)
                End With
            End If
        End If

        '抑止されているイベント再開
        m_MySheet.KeyAction(MKeyAction.NotifyChanged)

    End Sub

    '均等割する
    Public Sub SetCellEqualizeLength(ByVal CellPos As MPosition, ByVal Length As Integer)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .EqualizeLength = Length
        End With
    End Sub
    Public Function GetCellEqualizeLength(ByVal CellPos As MPosition) As Integer
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.EqualizeLength
    End Function


    ''' <summary>
    ''' Overrides, for one cell, the flag that SetInitCellData copied from the sheet-wide default.
    ''' The popup and GetDBValue read this per-cell value, but CellNotifyProcess reads the
    ''' sheet-wide field instead.
    ''' </summary>
    Public Sub SetIsCellSubstituteTextEditor(ByVal CellPos As MPosition, ByVal Status As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .IsSubstituteTextEditor = Status
        End With
    End Sub
    Public Function IsCellSubstituteTextEditor(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.IsSubstituteTextEditor
    End Function

    '書込専用ステータスをセットする。　書込専用はユーザーインプットを不可とする。
    Public Sub SetResultCell(ByVal CellPos As MPosition, ByVal Status As Boolean)
        If IsResultCell(CellPos) = Status And Status Then
            Exit Sub
        End If

        m_MySheet.KeyAction(MKeyAction.SuspendEvents)
        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        ' The menu is rebuilt when none exists or when result mode is turned off, because only a
        ' fresh build drops an overwrite item and separator added earlier.
        If CurCellData.MyContext Is Nothing Or Status = False Then
            SetJalnorexContextMenu(CellPos)
        End If

        If Status Then
            ' The item and separator go in at indexes 0 and 1 so the overwrite item heads the
            ' menu. Its enabled state follows UseOverWrite.
            CurCellData.OverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
            CurCellData.OverWriteMenu.Enabled = CurCellData.UseOverWrite
            CurCellData.MyContext.MenuItems.Add(0, CurCellData.OverWriteMenu)
            CurCellData.MyContext.MenuItems.Add(1, New MenuItem("-"))
        End If

        ' Only text, number and mask editors get the menu and read-only state here. Editors of
        ' other types are left unchanged by this switch.
        Select Case TargetCell.Editor.GetType.Name
            Case "TextEditor"
                Dim txt As New TextEditor
                txt = TryCast(TargetCell.Editor, TextEditor)
                txt.ContextMenu = CurCellData.MyContext
                txt.ReadOnly = Status
                TargetCell.Editor = txt
            Case "NumberEditor"
                Dim txt As New NumberEditor
                txt = TryCast(TargetCell.Editor, NumberEditor)
                txt.ContextMenu = CurCellData.MyContext
                txt.ReadOnly = Status
                TargetCell.Editor = txt
            Case "MaskEditor"
                Dim txt As New MaskEditor
                txt = TryCast(TargetCell.Editor, MaskEditor)
                txt.ContextMenu = CurCellData.MyContext
                txt.ReadOnly = Status
                TargetCell.Editor = txt
        End Select
        CurCellData.IsResultCell = Status
        If Status = False Then
            ' Turning result mode off also drops any overwrite state, so the cell stops showing
            ' overwrite colours.
            ClearCellStatus(CurCellData, ConstEventOverWrite)
        End If

        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(MKeyAction.NotifyChanged)

    End Sub
    Public Function IsResultCell(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.IsResultCell
    End Function

    '上書き保護設定ステータスをセットする。　上書き保護設定はユーザーインプットを可能とする
    Public Sub SetCellWriteOnly(ByVal CellPos As MPosition, ByVal Value As Boolean)
        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        If CurCellData.IsOverWrite = Value Then
            Exit Sub
        End If
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)

        If Value Then
            CurCellData.IsOverWrite = True
            ' While the cell is focused, LastEvent stays Focus so focus colours win. The overwrite
            ' colour shows once CellLeaved recomputes LastEvent.
            If CurCellData.LastEvent <> ConstEventFocus Then
                CurCellData.LastEvent = ConstEventOverWrite
            End If
        Else
            ClearCellStatus(CurCellData, ConstEventOverWrite)
        End If

        Select Case TargetCell.Editor.GetType.Name
            Case "TextEditor"
                Dim txt As TextEditor = TryCast(TargetCell.Editor, TextEditor)
                txt.ReadOnly = Not Value
                TargetCell.Editor = txt
            Case "NumberEditor"
                Dim txt As NumberEditor = TryCast(TargetCell.Editor, NumberEditor)
                txt.ReadOnly = Not Value
                TargetCell.Editor = txt
            Case "MaskEditor"
                Dim txt As MaskEditor = TryCast(TargetCell.Editor, MaskEditor)
                txt.ReadOnly = Not Value
                TargetCell.Editor = txt
        End Select
        m_MySheet.KeyAction(MKeyAction.NotifyChanged)
        ' The overwrite check is updated after events resume, then the cell is repainted and the
        ' sheet is told through OverWriteCheckedChange.
        CurCellData.OverWriteMenu.Checked = Value
        SetCellColorByManager(CellPos)
        m_MySheet.OverWriteCheckedChange(CellPos)
    End Sub
    Public Function IsCellWriteOnly(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.IsOverWrite
    End Function

    '上書き保護を可能にする
    Public Sub SetCellUseOverWrite(ByVal CellPos As MPosition, ByVal Enable As Boolean)
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        If CurCellData.IsResultCell Then
            CurCellData.OverWriteMenu.Enabled = Enable
            Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)

            Select Case TargetCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim txt As TextEditor = TryCast(TargetCell.Editor, TextEditor)
                    txt.ReadOnly = Enable AndAlso Not CurCellData.IsOverWrite
                    TargetCell.Editor = txt
                Case "NumberEditor"
                    Dim txt As NumberEditor = TryCast(TargetCell.Editor, NumberEditor)
                    txt.ReadOnly = Enable AndAlso Not CurCellData.IsOverWrite
                    TargetCell.Editor = txt
                Case "MaskEditor"
                    Dim txt As MaskEditor = TryCast(TargetCell.Editor, MaskEditor)
                    txt.ReadOnly = Enable AndAlso Not CurCellData.IsOverWrite
                    TargetCell.Editor = txt
            End Select

        End If

        CurCellData.UseOverWrite = Enable
        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(MKeyAction.NotifyChanged)
    End Sub

    Public Function GetCellUseOverWrite(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.UseOverWrite
    End Function

    ''' <summary>
    ''' Attaches the menu to the cell's editor for six editor types and writes the editor back to
    ''' the cell. A cell with any other editor type gets no menu.
    ''' </summary>
    Private Sub SetContextMenu(ByVal MyMenu As ContextMenu, ByVal MyCell As MCell)
        Select Case MyCell.Editor.GetType.Name
            Case "TextEditor"
                Dim txt As New TextEditor
                txt = TryCast(MyCell.Editor, TextEditor)
                txt.ContextMenu = MyMenu
                MyCell.Editor = txt
            Case "NumberEditor"
                Dim txt As New NumberEditor
                txt = TryCast(MyCell.Editor, NumberEditor)
                txt.ContextMenu = MyMenu
                MyCell.Editor = txt
            Case "ComboBoxEditor"
                Dim txt As New ComboBoxEditor
                txt = TryCast(MyCell.Editor, ComboBoxEditor)
                txt.ContextMenu = MyMenu
                MyCell.Editor = txt
            Case "SuperiorComboEditor"
                Dim txt As New SuperiorComboEditor
                txt = TryCast(MyCell.Editor, SuperiorComboEditor)
                txt.ContextMenu = MyMenu
                MyCell.Editor = txt
            Case "DateEditor"
                Dim txt As New DateEditor
                txt = TryCast(MyCell.Editor, DateEditor)
                txt.ContextMenu = MyMenu
                MyCell.Editor = txt
            Case "MaskEditor"
                Dim txt As New MaskEditor
                txt = TryCast(MyCell.Editor, MaskEditor)
                txt.ContextMenu = MyMenu
                MyCell.Editor = txt
        End Select
    End Sub

    ''' <summary>
    ''' Builds a menu for every cell of every row. It needs m_MyCellTemplate and a full-sized table,
    ''' which InitSheet provides.
    ''' </summary>
    Private Sub SetJalnorexContextMenu()
        Dim CurMRow As Integer
        Dim CurColumn As Integer
        Dim CurRow As Integer

        For CurMRow = 0 To m_MySheet.MaxMRows - 1
            For CurColumn = 0 To m_MyCellTemplate.MaxColumns - 1
                For CurRow = 0 To m_MyCellTemplate.MaxRows - 1
                    SetJalnorexContextMenu(New MPosition(CurMRow, CurColumn, CurRow))
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates a new menu and new items on each call and stores them in the entry, so the
    ''' WithEvents fields move the click handlers to the new items. Alignment and equalize items
    ''' start disabled until the SetMenu setters enable them. Any overwrite item added by
    ''' SetResultCell is not part of the new menu.
    ''' </summary>
    Private Sub SetJalnorexContextMenu(ByVal CellPos As MPosition)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim EditorName As String = m_MySheet(CellPos.MRow, _
                                                        CellPos.Column, _
                                                        CellPos.Row).Editor.GetType.Name

        CurCellData.LeftMenu = New System.Windows.Forms.MenuItem("左寄せ")
        CurCellData.LeftMenu.Enabled = False
        CurCellData.RightMenu = New System.Windows.Forms.MenuItem("右寄せ")
        CurCellData.RightMenu.Enabled = False
        CurCellData.CenterMenu = New System.Windows.Forms.MenuItem("中央寄せ")
        CurCellData.CenterMenu.Enabled = False
        ' Only text and mask editors get an equalize item. For other editors the field is left
        ' unassigned, which is why its setter, getter and the copy path all check for Nothing.
        If EditorName = "TextEditor" OrElse EditorName = "MaskEditor" Then
            CurCellData.EqualizeMenu = New System.Windows.Forms.MenuItem("均等割り")
            CurCellData.EqualizeMenu.Enabled = False
        End If

        CurCellData.UndoMenu = New System.Windows.Forms.MenuItem("元に戻す(&U)")
        CurCellData.CutMenu = New System.Windows.Forms.MenuItem("切り取り(&T)")
        CurCellData.CopyMenu = New System.Windows.Forms.MenuItem("コピー(&C)")
        CurCellData.PasteMenu = New System.Windows.Forms.MenuItem("貼り付け(&P)")
        CurCellData.SelectAllMenu = New System.Windows.Forms.MenuItem("すべて選択(&A)")
        ' The popup finds this item by comparing its caption with this same string, so the two
        ' must match.
        CurCellData.HelpMenu = New System.Windows.Forms.MenuItem("項目ヘルプ")


        ' Menu order: alignment items, equalize for text and mask editors, undo, cut, copy, paste,
        ' select all and help, with separators between the groups.
        CurCellData.MyContext = New ContextMenu
        CurCellData.MyContext.MenuItems.Add(CurCellData.LeftMenu)
        CurCellData.MyContext.MenuItems.Add(CurCellData.RightMenu)
        CurCellData.MyContext.MenuItems.Add(CurCellData.CenterMenu)
        If EditorName = "TextEditor" OrElse EditorName = "MaskEditor" Then
            CurCellData.MyContext.MenuItems.Add("-")
            CurCellData.MyContext.MenuItems.Add(CurCellData.EqualizeMenu)
        End If
        CurCellData.MyContext.MenuItems.Add("-")
        CurCellData.MyContext.MenuItems.Add(CurCellData.UndoMenu)
        CurCellData.MyContext.MenuItems.Add("-")
        CurCellData.MyContext.MenuItems.Add(CurCellData.CutMenu)
        CurCellData.MyContext.MenuItems.Add(CurCellData.CopyMenu)
        CurCellData.MyContext.MenuItems.Add(CurCellData.PasteMenu)
        CurCellData.MyContext.MenuItems.Add("-")
        CurCellData.MyContext.MenuItems.Add(CurCellData.SelectAllMenu)
        CurCellData.MyContext.MenuItems.Add("-")
        CurCellData.MyContext.MenuItems.Add(CurCellData.HelpMenu)
        SetContextMenu(CurCellData.MyContext, m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row))
    End Sub

    ''' <summary>
    ''' These setters change only the current items. SetJalnorexContextMenu creates new, disabled
    ''' items, so enabled states must be set again after any rebuild, such as InitSheet, a row
    ''' insert or add, or SetResultCell with False.
    ''' </summary>
    Public Sub SetMenuLeftEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .LeftMenu.Enabled = Enabled
        End With
    End Sub
    Public Sub SetMenuRightEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .RightMenu.Enabled = Enabled
        End With
    End Sub
    Public Sub SetMenuCenterEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            .CenterMenu.Enabled = Enabled
        End With
    End Sub
    Public Sub SetMenuEqualizeEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            If (.EqualizeMenu Is Nothing) = False Then
                .EqualizeMenu.Enabled = Enabled
            End If
        End With
    End Sub

    Public Function GetMenuLeftEnabled(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.LeftMenu.Enabled
    End Function
    Public Function GetMenuRightEnabled(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.RightMenu.Enabled
    End Function
    Public Function GetMenuCenterEnabled(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Return CurCellData.CenterMenu.Enabled
    End Function
    ''' <summary>
    ''' A cell without an equalize item reports it as disabled.
    ''' </summary>
    Public Function GetMenuEqualizeEnabled(ByVal CellPos As MPosition) As Boolean
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        If CurCellData.EqualizeMenu Is Nothing Then Return False
        Return CurCellData.EqualizeMenu.Enabled
    End Function

    ''' <summary>
    ''' Disposes the menu and each item that exists. The references stay in the entry. InitSheet
    ''' calls this for every old entry before the table is replaced.
    ''' </summary>
    Private Sub DisposeContextMenu(ByVal CellPos As MPosition)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        With CurCellData
            If .MyContext Is Nothing = False Then
                .MyContext.Dispose()
            End If
            If .LeftMenu Is Nothing = False Then
                .LeftMenu.Dispose()
            End If
            If .RightMenu Is Nothing = False Then
                .RightMenu.Dispose()
            End If
            If .CenterMenu Is Nothing = False Then
                .CenterMenu.Dispose()
            End If
            If .EqualizeMenu Is Nothing = False Then
                .EqualizeMenu.Dispose()
            End If
            If .UndoMenu Is Nothing = False Then
                .UndoMenu.Dispose()
            End If
            If .CutMenu Is Nothing = False Then
                .CutMenu.Dispose()
            End If
            If .CopyMenu Is Nothing = False Then
                .CopyMenu.Dispose()
            End If
            If .PasteMenu Is Nothing = False Then
                .PasteMenu.Dispose()
            End If
            If .SelectAllMenu Is Nothing = False Then
                .SelectAllMenu.Dispose()
            End If
            If .HelpMenu Is Nothing = False Then
                .HelpMenu.Dispose()
            End If

        End With

    End Sub

    ''' <summary>
    ''' Repaints every cell from its entry. It is used after the table changes shape, when focus and
    ''' row positions may have moved.
    ''' </summary>
    Private Sub RefreshCellColor()
        Dim CurMRow As Integer
        Dim CurRow As Integer
        Dim CurColumn As Integer

        For CurMRow = 0 To m_MySheet.MaxMRows - 1
            For CurColumn = 0 To m_MyCellTemplate.MaxColumns - 1
                For CurRow = 0 To m_MyCellTemplate.MaxRows - 1
                    SetCellColorByManager(New MPosition(CurMRow, CurColumn, CurRow))
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets colours from LastEvent only. For focus with alternating colours, an even MRow index
    ''' gets the Odd colours and an odd index the Even colours, so MRow 0 and 2, the first and third
    ''' rows, use Odd. Error uses a fixed colour with white text. With no state, a result cell that
    ''' allows overwrite gets the UseOverWrite colours, and any other cell gets its basic colours.
    ''' </summary>
    Private Sub SetCellColorByManager(ByVal CellPos As MPosition)
        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim ManageCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        Select Case ManageCellData.LastEvent
            Case ConstEventFocus
                If Not m_MySheet.AlterLineColor Then
                    TargetCell.BackColor = m_MySheet.FocusBackColor
                    TargetCell.ForeColor = m_MySheet.FocusForeColor
                Else
                    If CellPos.MRow Mod 2 = 0 Then
                        TargetCell.BackColor = m_MySheet.OddFocusBackColor
                        TargetCell.ForeColor = m_MySheet.OddFocusForeColor
                    Else
                        TargetCell.BackColor = m_MySheet.EvenFocusBackColor
                        TargetCell.ForeColor = m_MySheet.EvenFocusForeColor
                    End If
                End If

            Case ConstEventError
                TargetCell.BackColor = Color.FromArgb(255, 48, 48)
                TargetCell.ForeColor = Color.White
            Case ConstEventOverWrite
                If ManageCellData.UseOverWrite Then
                    TargetCell.BackColor = m_MySheet.OverWriteBackColor
                    TargetCell.ForeColor = m_MySheet.OverWriteForeColor
                Else
                    TargetCell.BackColor = ManageCellData.BasicBackColor
                    TargetCell.ForeColor = ManageCellData.BasicForeColor
                End If
            Case ""
                If ManageCellData.IsResultCell And ManageCellData.UseOverWrite Then
                    TargetCell.BackColor = m_MySheet.UseOverWriteBackColor
                    TargetCell.ForeColor = m_MySheet.UseOverWriteForeColor
                Else
                    TargetCell.BackColor = ManageCellData.BasicBackColor
                    TargetCell.ForeColor = ManageCellData.BasicForeColor
                End If
        End Select
    End Sub

    ''' <summary>
    ''' True when the cell's back colour equals the sheet's own back colour. SetInitCellData then
    ''' stores empty basic colours for that cell.
    ''' </summary>
    Private Function IsAlternateColor(ByVal CellPos As MPosition) As Boolean
        Dim C0 As Color = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).BackColor
        Dim C1 As Color = m_MySheet.BackColor

        Return C0.Equals(C1)
    End Function

    ''' <summary>
    ''' Updates both the stored basic colour and the cell. Setting only the cell would be undone at
    ''' the next repaint of a cell in the no-state case, which reapplies BasicBackColor.
    ''' </summary>
    Public Sub SetCellBackColor(ByVal CellPos As MPosition, ByVal BackColor As Color)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        CurCellData.BasicBackColor = BackColor
        m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).BackColor = BackColor
    End Sub
    Public Sub SetCellForeColor(ByVal CellPos As MPosition, ByVal ForeColor As Color)
        Dim CurCellData As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        CurCellData.BasicForeColor = ForeColor
        m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).ForeColor = ForeColor
    End Sub

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    Public Sub InitSheet()

        ' Rebuilds the whole table, each cell's menu and its editor settings from the sheet's
        ' current template and MaxMRows. Redraw is off meanwhile, and focus moves to a hidden
        ' TextBox so the sheet is not focused during the rebuild, then returns to the control that
        ' had it. This must run before any per-cell method, and MRowAdded calls it when the first
        ' row is added.
        Dim MRowIndex As Integer
        Dim RowIndex As Integer
        Dim ColumnIndex As Integer
        Dim ActiveWindow As Control
        Dim Dummy As TextBox

        ' Redraw is turned back on at the end only if it was on here.
        Dim Redraw = m_MySheet.Redraw
        If Redraw Then m_MySheet.Redraw = False

        m_MyCellTemplate = m_MySheet.Template.Cells

        '交互色の指定

        Dim MRowColorPattern(1) As Color
        ' Two-colour row pattern: the odd and even colours when AlterLineColor is set, otherwise
        ' the sheet back colour twice, so alternation is switched on but has no visible effect.
        If m_MySheet.AlterLineColor Then
            MRowColorPattern(0) = m_MySheet.OddBackColor
            MRowColorPattern(1) = m_MySheet.EvenBackColor
        Else
            MRowColorPattern(0) = m_MySheet.BackColor
            MRowColorPattern(1) = m_MySheet.BackColor
        End If

        m_MySheet.AlternateMRowColor = True
        m_MySheet.MRowColorPattern = MRowColorPattern

        Dummy = Nothing
        ActiveWindow = Nothing

        ' Only the form's direct child controls are searched for the focused one. A focused
        ' control inside a container is not found, so focus is not given back to it.
        If m_MySheet.FindForm IsNot Nothing Then    'DESIGN時は計算しない
            '現在のActiveコントロールを取得
            For Each Ctrl As Control In m_MySheet.FindForm.Controls
                If Ctrl.Focused Then
                    ActiveWindow = Ctrl
                    Exit For
                End If
            Next
            'ダミーのテキストボックスを作成(DESIGN時は作成しない)
            Dummy = New TextBox
            Dummy.Visible = False
            m_MySheet.FindForm.Controls.Add(Dummy)
            ' The hidden TextBox takes focus before the table is replaced, so the sheet is not the
            ' focused control while its cells are rebuilt.
            Dummy.Focus()
        End If

        'フォーカス取得前データをFLG=TRUEとする

        If (m_MySheet.ActivePosition.Row > -1) And (Not m_ManageTable Is Nothing) AndAlso (m_ManageTable.Length > 0) Then
            ' The old active cell is left through the old table, which closes its tip and stores
            ' its IME mode, before that table is discarded.
            CellLeaved(m_MySheet.ActivePosition)
        End If

        If m_ManageTable IsNot Nothing Then
            ' The old entries' menus are disposed. This step is skipped on the first call, when no
            ' table exists yet.
            For MRowIndex = 0 To UBound(m_ManageTable, 1)
                For ColumnIndex = 0 To UBound(m_ManageTable, 2)
                    For RowIndex = 0 To UBound(m_ManageTable, 3)
                        DisposeContextMenu(New MPosition(MRowIndex, ColumnIndex, RowIndex))
                    Next
                Next
            Next
        End If

        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxMRows - 1, _
                            m_MyCellTemplate.MaxColumns - 1, _
                            m_MyCellTemplate.MaxRows - 1)

        For MRowIndex = 0 To m_MySheet.MaxMRows - 1
            For RowIndex = 0 To m_MyCellTemplate.MaxRows - 1
                For ColumnIndex = 0 To m_MyCellTemplate.MaxColumns - 1
                    '初期化セルデータ
                    Dim CellPos As New MPosition( _
                            MRowIndex, _
                            ColumnIndex, _
                            RowIndex)
                    ' Order per cell: the entry first, because it reads the cell's colours, then
                    ' the repaint, the menu and the editor format.
                    m_ManageTable(MRowIndex, ColumnIndex, RowIndex) = SetInitCellData(CellPos)

                    SetCellColorByManager(CellPos)   '色設定の再設定

                    DisposeContextMenu(CellPos)  'コンテキストメニューの廃棄

                    'コンテキストメニューの初期化
                    SetJalnorexContextMenu(CellPos)

                    'セルエディタの書式フォーマット
                    SetCellEditorFormat(CellPos)

                Next
            Next
        Next

        If m_MySheet.FindForm IsNot Nothing Then    'DESIGN時は計算しない

            'ダミーのテキストボックスを消去
            m_MySheet.FindForm.Controls.Remove(Dummy)
            Dummy.Dispose()

            'ダミーテキストボックスの消去でシートのフォーカスが消えるため再度取得
            If ActiveWindow IsNot Nothing Then _
                ActiveWindow.Focus()
        End If

        ' The F2, F4 and F5 shortcuts are removed again after the rebuild, according to the
        ' sheet's flags.
        SetFuncKey()    'SPREAD対応

        'フォーカス中のセルのイベント操作
        If m_MySheet.Focused And (Not m_MySheet.ActivePosition.MRow = -1) Then
            ' The active cell is entered again if the sheet still has focus, so its focus colour
            ' and tip come back. An MRow of -1 means there is no active cell.
            Me.CellEntered(m_MySheet.ActivePosition)
        End If

        If Redraw Then m_MySheet.Redraw = Redraw
    End Sub

    ''' <summary>
    ''' Turns off spin by keys for mask, number and date editors, and sets the spin increment to 0
    ''' for number and date editors. Date editors also get a fixed default value with
    ''' UseDefaultValue on. Text and combo editors are only written back to the cell.
    ''' </summary>
    Private Sub SetCellEditorFormat(ByVal CellPos As MPosition)
        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)

        'エディタの取得
        Select Case TargetCell.Editor.GetType.Name
            Case "TextEditor"
                Dim txt As TextEditor = TryCast(TargetCell.Editor, TextEditor)
                TargetCell.Editor = txt

            Case "MaskEditor"
                Dim txt As MaskEditor = TryCast(TargetCell.Editor, MaskEditor)
                txt.SpinOnKeys = False
                TargetCell.Editor = txt

            Case "NumberEditor"
                Dim txt As NumberEditor = TryCast(TargetCell.Editor, NumberEditor)
                txt.SpinOnKeys = False
                txt.SpinIncrement = 0
                TargetCell.Editor = txt
            Case "ComboBoxEditor"
                Dim txt As ComboBoxEditor = TryCast(TargetCell.Editor, ComboBoxEditor)
                TargetCell.Editor = txt
            Case "SuperiorComboEditor"
                Dim txt As SuperiorComboEditor = TryCast(TargetCell.Editor, SuperiorComboEditor)
                TargetCell.Editor = txt
            Case "DateEditor"
                Dim txt As DateEditor = TryCast(TargetCell.Editor, DateEditor)
                txt.SpinOnKeys = False
                txt.SpinIncrement = 0
                txt.DefaultValue = New DateTime(2000, 1, 1)
                txt.UseDefaultValue = True
                TargetCell.Editor = txt
        End Select
    End Sub


    ''' <summary>
    ''' Removes the F2, F4 and F5 shortcuts when the sheet's matching flags are set. This method
    ''' never adds them back, so clearing a flag later does not restore a shortcut.
    ''' </summary>
    Friend Sub SetFuncKey()
        'Refresh SPREAD Alone Key's Action  
        'SubClassなしでFunctionKey
        'Shortcutの依存無し設定

        If m_MySheet.InvaridF2 Then m_MySheet.Shortcuts.Remove(Keys.F2)
        If m_MySheet.InvaridF4 Then m_MySheet.Shortcuts.Remove(Keys.F4)
        If m_MySheet.InvaridF5 Then m_MySheet.Shortcuts.Remove(Keys.F5)

    End Sub


    ''' <summary>
    ''' Acts only in item-help mode. The help id is the sheet name followed directly by the cell
    ''' key, with no separator, and a cell with an empty key shows nothing.
    ''' </summary>
    Public Overridable Sub OnDisplayHelp(ByVal CellPos As MPosition)
        If HelpController.Instance.IsItemHelp Then
            Dim cellKey As String = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).Key
            If Not cellKey = "" Then
                HelpController.Instance.ShowItemHelpForGrid(TryCast(m_MySheet.FindForm(), FormBase), m_MySheet.Name + cellKey)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The form is passed through TryCast, so a form that is not a FormBase is passed as Nothing.
    ''' </summary>
    Public Sub ShowCellHelp(ByVal HelpID As String)
        HelpController.Instance.ShowItemHelpForGrid(TryCast(m_MySheet.FindForm(), FormBase), HelpID)
    End Sub

    ''' <summary>
    ''' SHEET shows help under the sheet name. CELL shows it under the name, an underscore and the
    ''' key; for example a sheet named "Sheet1" and key "Qty" give "Sheet1_Qty". Any other help kind
    ''' shows nothing.
    ''' </summary>
    Public Sub ShowAutoHelp(ByVal CellKey As String)
        Select Case m_MySheet.HelpKind
            Case FwkConst.MultiRowSheetHelpKind.SHEET
                ShowCellHelp(m_MySheet.Name)
            Case FwkConst.MultiRowSheetHelpKind.CELL
                ShowCellHelp(m_MySheet.Name + "_" + CellKey)
        End Select
    End Sub

    '指定されたMSheetのPositionの取得
    Public Function GetClickedCell(ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    As MPosition
        ' Scans each cell's rectangle in MRow, column, row order and returns the first one
        ' containing the mouse point, or (-1, -1, -1) when none does. The work grows with rows
        ' times template cells.
        Dim CellPos As MPosition
        Dim TestRect As Rectangle
        Dim MRowIndex As Integer
        Dim RowIndex As Integer
        Dim ColumnIndex As Integer

        For MRowIndex = 0 To m_MySheet.MaxMRows - 1
            For ColumnIndex = 0 To m_MySheet.Template.Cells.MaxColumns - 1
                For RowIndex = 0 To m_MySheet.Template.Cells.MaxRows - 1
                    CellPos = New MPosition(MRowIndex, ColumnIndex, RowIndex)
                    TestRect = m_MySheet.PositionToRectangle(CellPos)
                    If TestRect.Contains(e.X, e.Y) Then Return CellPos
                Next
            Next
        Next

        Return New MPosition(-1, -1, -1)
    End Function

    '移動先のセルを取得する
    Private Function GetNextCellPosition(ByVal NowPos As MPosition, _
                                    ByVal MoveDirect As JalnorexMultiRowSheet.Direction, _
                                    ByVal IsFoward As Boolean) As MPosition


        ' Finds the next cell in the given direction, then skips cells that cannot take input by
        ' recursing in the same direction. At the ends of the sheet, LastEnter decides between
        ' leaving the sheet, adding a row and wrapping. An empty result means focus has already
        ' been moved to another control.
        Dim MyMPosition As New MPosition
        If NowPos.IsEmpty Then
            If IsFoward Then
                MyMPosition = New MPosition(0, _
                                            0, _
                                            0)
            Else
                MyMPosition = New MPosition(m_MySheet.MaxMRows - 1, _
                                            m_MyCellTemplate.MaxColumns - 1, _
                                            m_MyCellTemplate.MaxRows - 1)
            End If

        ElseIf NowPos.MRow = 0 And _
               NowPos.Column = 0 And _
               NowPos.Row = 0 And _
               IsFoward = False Then

            ' At the first cell going backward, only NextControl leaves the sheet, towards the
            ' previous control since IsFoward is False. Any other LastEnter wraps to the last
            ' cell.
            Dim TF As JalnorexMultiRowSheet.LastCellEnter = m_MySheet.LastEnter
            Select Case TF

                Case JalnorexMultiRowSheet.LastCellEnter.NextControl
                    m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                    Return MPosition.Empty
                Case Else
                    MyMPosition = New MPosition(m_MySheet.MaxMRows - 1, _
                                                m_MyCellTemplate.MaxColumns - 1, _
                                                m_MyCellTemplate.MaxRows - 1)

            End Select

        ElseIf NowPos.MRow = m_MySheet.MaxMRows - 1 And _
               NowPos.Column = m_MyCellTemplate.MaxColumns - 1 And _
               NowPos.Row = m_MyCellTemplate.MaxRows - 1 And _
               IsFoward Then

            Dim TF As JalnorexMultiRowSheet.LastCellEnter = m_MySheet.LastEnter
            Select Case TF
                ' After AddLine grows the sheet by one row, a horizontal move goes to the new
                ' row's first cell, and a vertical move goes to the same column and row in the new
                ' row.
                Case JalnorexMultiRowSheet.LastCellEnter.AddLine
                    AddLine()
                    If MoveDirect = JalnorexMultiRowSheet.Direction.Horizontal Then
                        MyMPosition = New MPosition(m_MySheet.MaxMRows - 1, 0, 0)
                    Else
                        MyMPosition = New MPosition(m_MySheet.MaxMRows - 1, NowPos.Column, NowPos.Row)
                    End If

                Case JalnorexMultiRowSheet.LastCellEnter.NextControl
                    m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                    Return MPosition.Empty
                Case JalnorexMultiRowSheet.LastCellEnter.TopCell
                    MyMPosition = New MPosition(0, 0, 0)
                ' Any other LastEnter leaves MyMPosition as the default value built at the top of
                ' the function.
                Case Else

            End Select
        Else

            '水平移動
            If MoveDirect = JalnorexMultiRowSheet.Direction.Horizontal Then

                'Forward移動
                If IsFoward Then
                    ' Horizontal forward goes to the next column, then to the first column of the
                    ' next template row, then to the first cell of the next MRow. Example with 3
                    ' columns and 2 rows: (0,2,0) goes to (0,0,1), and (0,2,1) goes to (1,0,0).
                    If NowPos.Column < m_MyCellTemplate.MaxColumns - 1 Then
                        MyMPosition = New MPosition(NowPos.MRow, _
                                                    NowPos.Column + 1, _
                                                    NowPos.Row)

                    Else
                        If NowPos.Row < m_MyCellTemplate.MaxRows - 1 Then
                            MyMPosition = New MPosition(NowPos.MRow, _
                                                        0, _
                                                        NowPos.Row + 1)
                        Else
                            MyMPosition = New MPosition(NowPos.MRow + 1, _
                                                        0, _
                                                        0)
                        End If
                    End If

                Else
                    ' Horizontal backward mirrors this. Example with 3 columns and 2 rows: (1,0,0)
                    ' goes to (0,2,1).
                    If NowPos.Column > 0 Then
                        MyMPosition = New MPosition(NowPos.MRow, _
                                                    NowPos.Column - 1, _
                                                    NowPos.Row)
                    Else
                        If NowPos.Row > 0 Then
                            MyMPosition = New MPosition(NowPos.MRow, _
                                                        m_MyCellTemplate.MaxColumns - 1, _
                                                        NowPos.Row - 1)
                        Else
                            MyMPosition = New MPosition(NowPos.MRow - 1, _
                                                        m_MyCellTemplate.MaxColumns - 1, _
                                                        m_MyCellTemplate.MaxRows - 1)
                        End If
                    End If
                End If

            Else

                'Forward移動
                If IsFoward Then
                    ' Vertical forward goes down through the MRows in the same cell first, then
                    ' back to MRow 0 in the next column, then to column 0 of the next template
                    ' row. Example with 3 MRows and 2 columns: (2,0,0) goes to (0,1,0), and
                    ' (2,1,0) goes to (0,0,1).
                    If NowPos.MRow < m_MySheet.MaxMRows - 1 Then
                        MyMPosition = New MPosition(NowPos.MRow + 1, _
                                                    NowPos.Column, _
                                                    NowPos.Row)
                    Else
                        If NowPos.Column < m_MyCellTemplate.MaxColumns - 1 Then
                            MyMPosition = New MPosition(0, _
                                                        NowPos.Column + 1, _
                                                        NowPos.Row)
                        Else
                            MyMPosition = New MPosition(0, _
                                                        0, _
                                                        NowPos.Row + 1)
                        End If
                    End If


                Else
                    ' Vertical backward mirrors this. Example with 3 MRows and 2 columns: (0,1,0)
                    ' goes to (2,0,0), and (0,0,1) goes to (2,1,0).
                    If NowPos.MRow > 0 Then
                        MyMPosition = New MPosition(NowPos.MRow - 1, _
                                                    NowPos.Column, _
                                                    NowPos.Row)
                    Else
                        If NowPos.Column > 0 Then
                            MyMPosition = New MPosition(m_MySheet.MaxMRows - 1, _
                                                        NowPos.Column - 1, _
                                                        NowPos.Row)
                        Else
                            MyMPosition = New MPosition(m_MySheet.MaxMRows - 1, _
                                                        m_MyCellTemplate.MaxColumns - 1, _
                                                        NowPos.Row - 1)
                        End If
                    End If

                End If

            End If
        End If

        Dim CurCell As MCell = m_MySheet(MyMPosition.MRow, MyMPosition.Column, MyMPosition.Row)
        Dim EditorName As String = CurCell.Editor.GetType.Name
        ' A cell is skipped when it cannot be activated, is disabled, uses a label, link label,
        ' image or progress-bar editor, or sits in a hidden MRow. The recursive call applies the
        ' same end-of-sheet rules when the skip reaches an end.
        If (CurCell.CanActivate = False) Or _
        (CurCell.Enabled = False) Or _
        (CurCell.Editor.GetType.Name = "LabelEditor") Or _
        (m_MySheet.GetMRow(MyMPosition.MRow).Hidden = True) Or _
        (EditorName = "LabelEditor") Or _
        (EditorName = "LinkLabelEditor") Or _
        (EditorName = "ImageEditor") Or _
        (EditorName = "ProgressBarEditor") Then
            MyMPosition = GetNextCellPosition(MyMPosition, MoveDirect, IsFoward)
        End If
        Return MyMPosition

    End Function

    ''' <summary>
    ''' True as soon as any cell of any row can be activated.
    ''' </summary>
    Private Function IsExistActiveCell() As Boolean
        Dim CurMRow As Integer
        Dim CurRow As Integer
        Dim CurColumn As Integer
        For CurMRow = 0 To m_MySheet.MaxMRows - 1
            For CurColumn = 0 To m_MyCellTemplate.MaxColumns - 1
                For CurRow = 0 To m_MyCellTemplate.MaxRows - 1
                    If m_MySheet(CurMRow, CurColumn, CurRow).CanActivate = True Then Return True
                Next
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' True only for a cell inside a merged range that is not that range's top-left cell. The check
    ''' uses template column and row, so it gives the same answer in every MRow, and the first range
    ''' containing the cell decides.
    ''' </summary>
    Private Function IsMargedUnTopLeftCell(ByVal CellPos As MPosition) As Boolean
        Dim CheckDimSource As TRange()
        Dim CurDimIndex As Integer

        CheckDimSource = m_MyCellTemplate.GetMergedRanges()
        For CurDimIndex = 0 To UBound(CheckDimSource)
            If CellPos.Row >= CheckDimSource(CurDimIndex).TopRow And _
                CellPos.Column >= CheckDimSource(CurDimIndex).LeftColumn And _
                CellPos.Row <= CheckDimSource(CurDimIndex).BottomRow And _
                CellPos.Column <= CheckDimSource(CurDimIndex).RightColumn Then
                If CellPos.Row = CheckDimSource(CurDimIndex).TopRow And _
                    CellPos.Column = CheckDimSource(CurDimIndex).LeftColumn Then

                    Return False
                Else

                    Return True
                End If
            End If
        Next

        Return False

    End Function


    '行を追加する
    Public Sub AddLine()
        ' MaxMRows grows before MRowAdded runs, because MRowAdded sizes the new table from that
        ' count. Events are suspended and redraw is off for both steps.
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)

        Dim MyRedraw As Boolean             'ロードはREDRAW=FALSE

        MyRedraw = m_MySheet.Redraw
        If MyRedraw Then m_MySheet.Redraw = False

        m_MySheet.MaxMRows += 1

        MRowAdded()

        m_MySheet.KeyAction(MKeyAction.NotifyChanged)
        If MyRedraw Then m_MySheet.Redraw = MyRedraw
    End Sub

    '行を挿入する
    Public Sub InsertLine(ByVal RowIndex As Integer)
        ' The index must name an existing row, from 0 to MaxMRows - 1; anything else throws. The
        ' sheet inserts its row first so that MRowInserted sees the new count.
        If RowIndex < 0 Or _
        RowIndex >= m_MySheet.MaxMRows Then
            Throw New Library.Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim MyRedraw As Boolean             'ロードはREDRAW=FALSE

        MyRedraw = m_MySheet.Redraw
        If MyRedraw Then m_MySheet.Redraw = False
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)

        m_MySheet.InsertMRow(RowIndex, False)
        MRowInserted(RowIndex, 1)


        m_MySheet.KeyAction(MKeyAction.NotifyChanged)
        If MyRedraw Then m_MySheet.Redraw = MyRedraw
    End Sub
    '行を削除する
    Public Sub DeleteLine(ByVal RowIndex As Integer)
        ' Same range check as InsertLine. The sheet removes its row before MRowRemoved rebuilds
        ' the table at the smaller size.
        If RowIndex < 0 Or _
        RowIndex >= m_MySheet.MaxMRows Then
            Throw New Library.Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim MyRedraw As Boolean             'ロードはREDRAW=FALSE
        MyRedraw = m_MySheet.Redraw
        If MyRedraw Then m_MySheet.Redraw = False
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)

        m_MySheet.RemoveMRow(RowIndex, False)
        MRowRemoved(RowIndex, 1)

        m_MySheet.KeyAction(MKeyAction.NotifyChanged)
        If MyRedraw Then m_MySheet.Redraw = MyRedraw
    End Sub

    '行のコピー
    Public Sub CopyLine(ByVal SourceMRow As Integer, ByVal TargetMRow As Integer)

        ' Both indexes must name existing rows. The sheet copies the whole source row over all
        ' template columns and rows, then each cell's entry is copied and the target cell
        ' repainted.
        If SourceMRow < 0 Or _
        TargetMRow < 0 Or _
        SourceMRow >= m_MySheet.MaxMRows Or _
        TargetMRow >= m_MySheet.MaxMRows Then
            Throw New Library.Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim MyRedraw As Boolean             'ロードはREDRAW=FALSE
        MyRedraw = m_MySheet.Redraw
        If MyRedraw Then m_MySheet.Redraw = False
        m_MySheet.KeyAction(MKeyAction.SuspendEvents)

        Dim SourceMRange As New MRange( _
                                    SourceMRow, _
                                    0, _
                                    0, _
                                    SourceMRow, _
                                    m_MyCellTemplate.MaxColumns - 1, _
                                    m_MyCellTemplate.MaxRows - 1)

        Dim TargetPosition As New MPosition( _
                                    TargetMRow, _
                                    0, _
                                    0)
        m_MySheet.Copy(SourceMRange, TargetPosition)

        'SUB Copy Manage Datas
        Dim ColumnIndex As Integer
        Dim RowIndex As Integer

        For ColumnIndex = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowIndex = 0 To m_MyCellTemplate.MaxRows - 1
                CopyCellManager(New MPosition(SourceMRow, ColumnIndex, RowIndex), _
                                New MPosition(TargetMRow, ColumnIndex, RowIndex))
                SetCellColorByManager(New MPosition(TargetMRow, ColumnIndex, RowIndex))
            Next
        Next
        m_MySheet.KeyAction(MKeyAction.NotifyChanged)
        If MyRedraw Then m_MySheet.Redraw = MyRedraw
    End Sub

    ''' <summary>
    ''' Writes a database value into the cell. DBNull becomes Nothing, text and mask cells get CStr
    ''' of the value, date cells accept only Date values, and any other editor takes the value as it
    ''' is.
    ''' </summary>
    Public Sub SetDBValue(ByVal CellPos As MPosition, ByVal Value As Object)

        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim TargetEditor As GridEditor = TargetCell.Editor

        Select Case TargetEditor.GetType.Name

            Case "TextEditor", "MaskEditor"
                If Value Is System.DBNull.Value Then
                    TargetCell.Text = Nothing
                Else
                    TargetCell.Text = CStr(Value)
                End If

            Case "NumberEditor"
                If Value Is System.DBNull.Value Then
                    TargetCell.Value = Nothing
                Else
                    TargetCell.Value = Value
                End If

            Case "DateEditor"
                ' A value that is not a Date, for example a date held as a string, clears the date
                ' cell instead of being parsed.
                If TypeOf Value Is System.DBNull Then
                    TargetCell.Value = Nothing
                Else
                    If TypeOf Value Is Date Then
                        TargetCell.Value = New GrapeCity.Win.Input.DateTimeEx(CType(Value, System.DateTime))
                    Else
                        TargetCell.Value = Nothing
                    End If
                End If

            Case Else
                If Value Is System.DBNull.Value Then
                    TargetCell.Value = Nothing
                Else
                    TargetCell.Value = Value
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Reverses SetDBValue. A text cell always returns its text, never DBNull, with padding removed
    ''' when equalized. A mask cell returns its text when it is a substitute text editor, otherwise
    ''' its Value. Any other cell returns its Value, or DBNull for Nothing.
    ''' </summary>
    Public Function GetDBValue(ByVal CellPos As MPosition) As Object

        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim TargetEditor As GridEditor = TargetCell.Editor
        Dim Ret As Object

        If TargetEditor.GetType.Name = "TextEditor" Then
            If IsEqualizeText(CellPos) Then
                Ret = Library.Strings.RemoveSpace(TargetCell.Text)
            Else
                Ret = TargetCell.Text
            End If

        ElseIf TargetEditor.GetType.Name = "MaskEditor" Then
            If IsCellSubstituteTextEditor(CellPos) Then
                ' 代替TextEditor状態なのか、自然な状態なのかを上書き保護の値で変える
                ' 代替TextEditorは、上書き保護であった場合に、値をDBに保存することで代替TextEditorを行う
                If IsEqualizeText(CellPos) Then
                    ' 均等割の場合
                    Ret = Library.Strings.RemoveSpace(TargetCell.Text)
                Else
                    ' 通常テキスト
                    Ret = TargetCell.Text
                End If
            Else
                If TargetCell.Value Is Nothing Then
                    Ret = System.DBNull.Value
                Else
                    Ret = TargetCell.Value
                End If
            End If

        Else
            If TargetCell.Value Is Nothing Then
                Ret = System.DBNull.Value
            Else
                Ret = TargetCell.Value
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Writes the decimal to Value for every editor type, without checking which editor the cell
    ''' has.
    ''' </summary>
    Public Sub SetCalculateValue(ByVal CellPos As MPosition, ByVal Value As Decimal)

        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim TargetEditor As GridEditor = TargetCell.Editor

        TargetCell.Value = Value

    End Sub

    ''' <summary>
    ''' An empty cell reads as 0. Any other value is converted with CType, which throws for a value
    ''' that cannot become a Decimal.
    ''' </summary>
    Public Function GetCalculateValue(ByVal CellPos As MPosition) As Decimal

        Dim TargetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Dim TargetEditor As GridEditor = TargetCell.Editor

        If TargetCell.Value Is Nothing Then
            Return 0
        Else
            Return CType(TargetCell.Value, Decimal)
        End If

    End Function

    Public Sub PageScroll(ByVal IsFoward As Boolean)
        Dim topLeftMRow As MPosition
        Dim bottomRightMRow As MPosition
        Dim MyRedraw As Boolean             'スクロール中REDRAW不可

        ' Scrolls by one visible page measured in MRows. A view whose top-left and bottom-right
        ' are the same cell is not scrolled.
        topLeftMRow = m_MySheet.TopLeft
        bottomRightMRow = m_MySheet.BottomRight

        '見えてる行数ため
        If topLeftMRow.MRow = bottomRightMRow.MRow And _
           topLeftMRow.Row = bottomRightMRow.Row Then
            Exit Sub
        End If


        MyRedraw = m_MySheet.Redraw
        If MyRedraw Then m_MySheet.Redraw = False

        Dim ScrollMRow As Integer
        If IsFoward Then '    ' スクロール下、
            If bottomRightMRow.MRow >= m_MySheet.MaxMRows - 1 Then 'たまりの一番後行をみてるなら
                ' The early exits restore Redraw to its saved value themselves, since they skip
                ' the restore at the end.
                m_MySheet.Redraw = MyRedraw
                Exit Sub
            End If
            ' Forward: the current bottom row becomes the new top, pulled back so a full page
            ' still fits. Example: top 10, bottom 14 and 20 rows give a top of 14; with 16 rows,
            ' 14 + 4 exceeds 15, so the top is 15 - 4 = 11.
            ScrollMRow = bottomRightMRow.MRow
            If ScrollMRow + (bottomRightMRow.MRow - topLeftMRow.MRow) > m_MySheet.MaxMRows - 1 Then
                ScrollMRow = m_MySheet.MaxMRows - 1 - (bottomRightMRow.MRow - topLeftMRow.MRow)
            End If
            m_MySheet.TopLeft = New MPosition(ScrollMRow, topLeftMRow.Column, 0)
        Else '  スクロール上、
            ' Backward scrolling stops only when the bottom visible row is row 0.
            If bottomRightMRow.MRow = 0 Then 'たまりの一番先行をみてるなら
                m_MySheet.Redraw = MyRedraw
                Exit Sub
            End If
            ' Backward: the top moves up by the visible span, clamped at 0. Example: top 10 and
            ' bottom 14 give 10 - 4 = 6; top 2 and bottom 6 give -2, clamped to 0.
            ScrollMRow = topLeftMRow.MRow - (bottomRightMRow.MRow - topLeftMRow.MRow)
            If ScrollMRow <= 0 Then
                ScrollMRow = 0
            End If
            m_MySheet.TopLeft = New MPosition(ScrollMRow, topLeftMRow.Column, 0)
        End If

        If MyRedraw Then m_MySheet.Redraw = MyRedraw
    End Sub

    ''' <summary>
    ''' Does nothing when the cell is already in error. Otherwise LastEvent becomes Error even on a
    ''' focused cell, so the error colour shows while the cell stays active.
    ''' </summary>
    Public Sub SetCellError(ByVal ErrCellPos As MPosition)
        If IsCellError(ErrCellPos) Then Exit Sub
        With m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
            .IsError = True
            .LastEvent = ConstEventError
            SetCellColorByManager(ErrCellPos)
        End With

    End Sub

    ''' <summary>
    ''' Marks the error through the first overload, then replaces the tip. Any old tip control is
    ''' removed and disposed, and a new TipInfo is filled only when the caption is not empty. The
    ''' tip is displayed later, when CellEntered finds a caption, not by this call.
    ''' </summary>
    Public Sub SetCellError(ByVal ErrCellPos As MPosition, _
                            ByVal ErrorCaption As String, _
                            ByVal ErrorText As String)


        Dim CurCellManage As MCellManager

        SetCellError(ErrCellPos)

        CurCellManage = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        If CurCellManage.ErrorInfo.TipControl IsNot Nothing Then
            m_MySheet.Controls.Remove(CurCellManage.ErrorInfo.TipControl)
            CurCellManage.ErrorInfo.TipControl.Dispose()
        End If
        CurCellManage.ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
        CurCellManage.ErrorInfo.TipControl = Nothing
        If ErrorCaption <> "" Then
            With CurCellManage.ErrorInfo.CellTip
                .Caption = ErrorCaption
                .Text = ErrorText
                .Icon = GrapeCity.Win.Input.IconType.Error
            End With

        End If

        SetCellColorByManager(ErrCellPos)

    End Sub

    ''' <summary>
    ''' Clears the error flag, recomputes LastEvent from the remaining flags, empties the tip
    ''' caption and text, removes the tip control from the sheet and repaints the cell.
    ''' </summary>
    Public Sub ClearCellError(ByVal ErrCellPos As MPosition)

        With m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)

            ClearCellStatus(m_ManageTable(ErrCellPos.MRow, _
                                                ErrCellPos.Column, _
                                                ErrCellPos.Row), ConstEventError)

            .ErrorInfo.CellTip.Caption = ""
            .ErrorInfo.CellTip.Text = ""
            m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
            If .ErrorInfo.TipControl IsNot Nothing Then .ErrorInfo.TipControl.Dispose()
        End With

        SetCellColorByManager(ErrCellPos)
    End Sub

    ''' <summary>
    ''' Shows the error tip at the horizontal middle of the cell's bottom edge. Example: a cell with
    ''' Left 100, Right 180 and Bottom 40 anchors at (140, 39). A caption that is not set means
    ''' nothing is shown.
    ''' </summary>
    Public Sub ShowTip(ByVal ErrCellPos As MPosition)
        Dim EditorPos As System.Drawing.Point
        Dim CellArea As Rectangle

        Dim CurCellManage As MCellManager
        CurCellManage = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        If CurCellManage.ErrorInfo.CellTip.Caption = "" Then Exit Sub
        CellArea = m_MySheet.PositionToRectangle(ErrCellPos)

        EditorPos = New System.Drawing.Point((CellArea.Left + CellArea.Right) \ 2, _
                                              CellArea.Bottom - 1)

        ' Any previous tip control is removed and disposed before a new one is added, so a cell
        ' has at most one tip control on the sheet.
        If CurCellManage.ErrorInfo.TipControl IsNot Nothing Then
            m_MySheet.Controls.Remove(CurCellManage.ErrorInfo.TipControl)
            CurCellManage.ErrorInfo.TipControl.Dispose()
            CurCellManage.ErrorInfo.TipControl = Nothing
        End If

        CurCellManage.ErrorInfo.TipControl = New JalnorexTextEditor()
        m_MySheet.Controls.Add(CurCellManage.ErrorInfo.TipControl)

        With CurCellManage.ErrorInfo.TipControl
            ' The control is disabled and given a size of 1 by 1 at the anchor while the tip is
            ' shown, then shrunk to 0 by 0, so only the tip itself is seen.
            .Size = New Size(1, 1)
            .Location = EditorPos
            .Enabled = False
            .TipInfo = CurCellManage.ErrorInfo.CellTip

            .ShowTip()
            .Size = New Size(0, 0)
        End With
    End Sub

    ''' <summary>
    ''' Closes the tip but keeps the control. ShowTip or SetCellError disposes it later.
    ''' </summary>
    Public Sub CloseTip(ByVal ErrCellPos As MPosition)
        Dim CurCellManage As MCellManager
        CurCellManage = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        If CurCellManage.ErrorInfo.TipControl IsNot Nothing Then
            CurCellManage.ErrorInfo.TipControl.CloseTip()
        End If
    End Sub

    ''' <summary>
    ''' Any exception on the lookup gives False, for example when the table is not built or the
    ''' position is outside it.
    ''' </summary>
    Public Function IsCellError(ByVal ErrCellPos As MPosition) As Boolean
        Dim CurCellManage As MCellManager
        Try
            CurCellManage = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        Catch ex As Exception
            Return False
        End Try
        Return CurCellManage.IsError
    End Function

    ''' <summary>
    ''' Shift alone reverses the direction; no modifier, or any other combination, moves forward.
    ''' With no active cell, any key passes focus to the next or previous control. Enter, when
    ''' enabled, and Tab, when cell moves are on, go to the next cell; an empty result leaves the
    ''' key unhandled, because GetNextCellPosition has already moved focus away.
    ''' </summary>
    Public Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim IsFowardDirect As Boolean
        Select Case e.Modifiers
            Case Keys.Shift
                IsFowardDirect = False
            Case Else
                IsFowardDirect = True
        End Select

        If m_MySheet.ActivePosition.MRow < 0 Then
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(Me.m_MySheet, _
                                                    IsFowardDirect, _
                                                    True, _
                                                    True, _
                                                    True)
        ElseIf (e.KeyCode = Keys.Enter And m_IsFocusMoveOnEnter) Or _
        (e.KeyCode = Keys.Tab And m_IsCellMoveOnTab) Then

            Dim NextPosition As MPosition = GetNextCellPosition(m_MySheet.ActivePosition, _
                                                                m_MySheet.EnterMoveDirection, _
                                                                IsFowardDirect)
            If NextPosition.IsEmpty = False Then
                e.Handled = True
                m_MySheet.ActivePosition = NextPosition
            End If
        ElseIf e.KeyCode = Keys.Tab And (m_IsCellMoveOnTab = False) Then
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(Me.m_MySheet, _
                                                    IsFowardDirect, _
                                                    True, _
                                                    True, _
                                                    True)
        End If

    End Sub

    ''' <summary>
    ''' Returns False when there is no active cell. Otherwise it reports DropDown for five editor
    ''' types; any other editor type reaches the end of the function and returns the default False.
    ''' </summary>
    Public Function IsComboDropDown() As Boolean
        Dim CurPos As MPosition

        CurPos = m_MySheet.ActivePosition
        If CurPos.MRow = -1 Then
            Return False
        Else
            Dim CurCell As MCell = m_MySheet.ActiveCell
            Dim CurEditor As GridEditor = CurCell.Editor
            Select Case CurEditor.GetType.Name
                Case "ComboBoxEditor"
                    Return CType(CurEditor, ComboBoxEditor).DropDown
                Case "SuperiorComboEditor"
                    Return CType(CurEditor, SuperiorComboEditor).DropDown
                Case "DateEditor"
                    Return CType(CurEditor, DateEditor).DropDown
                Case "TextEditor"
                    Return CType(CurEditor, TextEditor).DropDown
                Case "NumberEditor"
                    Return CType(CurEditor, NumberEditor).DropDown
            End Select
        End If
    End Function

    ''' <summary>
    ''' Selects all the text of a number editor when the cell's IsSelectAll flag is on. Other editor
    ''' types are not touched here.
    ''' </summary>
    Friend Sub EnterEditProcess()
        If m_ManageTable Is Nothing Then Exit Sub

        Dim CurCellData As MCellManager = m_ManageTable(m_MySheet.ActivePosition.MRow, m_MySheet.ActivePosition.Column, m_MySheet.ActivePosition.Row)

        If CurCellData IsNot Nothing Then
            If CurCellData.IsSelectAll Then
                Dim CurCell As MCell
                Dim Txt As Editors.NumberEditor
                CurCell = m_MySheet.ActiveCell
                If CurCell.Editor.GetType.Name = "NumberEditor" Then
                    Txt = CType(CurCell.Editor, NumberEditor)
                    Txt.SelectAll()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' A change or a loss of focus clears the cell's error state. After that, the new text is held
    ''' to a byte limit for combo-box editors and, when substitution is on, for mask editors.
    ''' </summary>
    Friend Sub CellNotifyProcess(ByVal e As MCellNotifyEventArgs)
        If m_ManageTable Is Nothing Then Exit Sub

        'UPDATE ERROR Caption 発生種別確認
        '本来はNotifyChangeでもErrorのCaptionクリアの必要あるが、
        'CellLostFocus時移動先がEssamEditorのPreviewKeyDownの後に処理されるため、
        'Controller側の制御が不可。
        '暫定対処として、Cell移動時にFocusNotifyでCaptionクリアを行う（CellEntered起動時）
        If (e.Name = CellNotifyEvents.NotifyChanged Or _
            e.Name = CellNotifyEvents.CellLostFocus) Then
            If IsCellError(e.Position) Then
                ClearCellError(e.Position)
            End If
        End If

        'ComboBoxEditor時、入力が指定バイト数を越えた場合に元に戻す処理
        Dim curCell As MCell
        ' The active cell object is used when the notification is for the active position, and the
        ' indexed cell otherwise.
        If e.Position.Equals(m_MySheet.ActivePosition) = True Then
            curCell = m_MySheet.ActiveCell
        Else
            curCell = m_MySheet(e.Position.MRow, e.Position.Column, e.Position.Row)
        End If
        If curCell.Editor.GetType.Name = "ComboBoxEditor" Then
            If e.Name = CellNotifyEvents.NotifyChanged Then
                Dim curEditor As ComboBoxEditor = CType(curCell.Editor, ComboBoxEditor)
                ' Applies only when the combo counts length in bytes with a MaxLength above 0.
                ' Bytes are counted in Shift_JIS, and longer text is cut to MaxLength bytes with
                ' the caret placed at MaxLength. Example: MaxLength 10 and six full-width
                ' characters (12 bytes) get cut.
                If curEditor.LengthAsByte AndAlso curEditor.MaxLength > 0 Then
                    Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_Jis")
                    Dim currentText As String = curCell.Text
                    Dim byteCount As Integer = sjisEnc.GetByteCount(currentText)
                    If byteCount > curEditor.MaxLength Then
                        curCell.Text = Library.Strings.MidB2(curCell.Text, 1, curEditor.MaxLength).Value
                        curEditor.SelectionStart = curEditor.MaxLength
                    End If
                End If
            End If

        ElseIf curCell.Editor.GetType.Name = "MaskEditor" Then
            If e.Name = CellNotifyEvents.NotifyChanged Then
                '入力されたデータのバイト数計算
                If m_IsSubstituteTextEditor = True Then
                    Dim length As Integer = 0
                    Dim curMaskEditor As MaskEditor = CType(curCell.Editor, MaskEditor)
                    For Each s1 As String In curMaskEditor.Format.Pattern.Split("}"c)
                        Dim digitNo As Integer = s1.IndexOf(","c)
                        If digitNo > 0 Then
                            length += Library.NullReplace.NInt(s1.Remove(0, digitNo + 1))
                        End If
                    Next
                    If length > 0 Then
                        Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_Jis")
                        Dim currentText As String = curCell.Text
                        Dim byteCount As Integer = sjisEnc.GetByteCount(currentText)
                        If byteCount > length Then
                            Dim p As Integer = curMaskEditor.SelectionStart
                            curCell.Text = Library.Strings.MidB2(curCell.Text, 1, length).Value
                            curMaskEditor.SelectionStart = p
                            Return
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any change of value clears the cell's error state, error colour and tip.
    ''' </summary>
    Friend Sub ValueChangedProcess(ByVal e As MCellValueChangedEventArgs)
        If m_ManageTable Is Nothing Then Exit Sub


        '入力時、データエラー確認
        '事前入力チェックでエラー時は入力前にメッセージ表示

        If IsCellError(e.Position) Then
            ClearCellError(e.Position)
        End If

    End Sub

End Class
