' Keeps a per-cell state table alongside a GrapeCity ElTabelle grid sheet, and uses that state to
' drive the sheet's colors, context menus, read-only flags, error tips and Enter/Tab navigation.
' Each table entry is indexed as (column, row) and records focus, error and overwrite flags, the
' cell's base colors, text-equalizing settings and its own context menu. That menu's click
' handlers act on the sheet's active cell through the sheet's Controller. Colors are recomputed
' from the entry's last event, where focus outranks error and error outranks overwrite. Most
' per-cell methods index the table directly, so InitSheet must have built it first. Structural
' changes follow one order: end editing, change the sheet's rows or columns, shift the table to
' match, then resume editing.
Option Strict On
Imports System.Text
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data
Imports GrapeCity.Win.ElTabelle

<ClassVersion("10.0.2")> Public Class JalnorexSheetController

#Region "定数"
    ''' <summary>
    ''' LastEvent holds one of these three strings or the empty string; SetCellColorByManager picks
    ''' colors by exact match, and ClearCellStatus ranks them Focus, then Error, then OverWrite when
    ''' recomputing.
    ''' </summary>
    Private Const ConstEventFocus As String = "Focus"
    Private Const ConstEventError As String = "Error"
    Private Const ConstEventOverWrite As String = "OverWrite"
#End Region

#Region "構造体"

    ''' <summary>
    ''' エラー表示用情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure ErrorCellInfo
        ''' <summary>ツールチップ情報</summary>
        Public CellTip As GrapeCity.Win.Input.TipInfo

        ''' <summary>表示用コントロール</summary>
        Public TipControl As JalnorexTextEditor
    End Structure

#End Region

#Region "内部クラス"

    ''' <summary>
    ''' セル状態管理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class CellManager

        ''' <summary>管理対象のシート</summary>
        Private MySheet As JalnorexSheet

        ''' <summary>基本背景色</summary>
        Public BasicBackColor As System.Drawing.Color

        ''' <summary>基本文字色</summary>
        Public BasicForeColor As System.Drawing.Color

        ''' <summary>エラーセルか</summary>
        Public IsError As Boolean

        ''' <summary>上書きセルか</summary>
        Public IsOverWrite As Boolean

        ''' <summary>フォーカスがあるか</summary>
        Public IsFocus As Boolean

        ''' <summary>最後に発生したイベント</summary>
        Public LastEvent As String

        ''' <summary>エラー表示用情報</summary>
        Public ErrorInfo As ErrorCellInfo

        ''' <summary>結果セルか</summary>
        Public IsResultCell As Boolean

        ''' <summary>結果セル時の上書き許可</summary>
        Public UseOverWrite As Boolean

        ''' <summary>セル選択方法</summary>
        Public IsSelectAll As Boolean

        ''' <summary>均等書式</summary>
        Public IsEqualizeText As Boolean

        ''' <summary>均等文字数</summary>
        Public EqualizeLength As Integer = 0

        ''' <summary>TextEditorを代用するか</summary>
        Public IsSubstituteTextEditor As Boolean = False

        ''' <summary>ヘルプユーティリティ</summary>
        Private m_HelpUtil As HelpUtil

        ''' <summary>セルコンテキスト</summary>
        Public WithEvents MyContext As System.Windows.Forms.ContextMenu

        ''' <summary>元に戻すメニュー</summary>
        Public WithEvents UndoMenu As System.Windows.Forms.MenuItem

        ''' <summary>切り取りメニュー</summary>
        Public WithEvents CutMenu As System.Windows.Forms.MenuItem

        ''' <summary>コピーメニュー</summary>
        Public WithEvents CopyMenu As System.Windows.Forms.MenuItem

        ''' <summary>貼り付けメニュー</summary>
        Public WithEvents PasteMenu As System.Windows.Forms.MenuItem

        ''' <summary>全選択メニュー</summary>
        Public WithEvents SelectAllMenu As System.Windows.Forms.MenuItem

        ''' <summary>左寄せメニュー</summary>
        Public WithEvents LeftMenu As System.Windows.Forms.MenuItem

        ''' <summary>右寄せメニュー</summary>
        Public WithEvents RightMenu As System.Windows.Forms.MenuItem

        ''' <summary>中央寄せメニュー</summary>
        Public WithEvents CenterMenu As System.Windows.Forms.MenuItem

        ''' <summary>均等書式メニュー</summary>
        Public WithEvents EqualizeMenu As System.Windows.Forms.MenuItem

        ''' <summary>上書きチェックメニュー</summary>
        Public WithEvents OverWriteMenu As System.Windows.Forms.MenuItem

        ''' <summary>ヘルプメニュー</summary>
        Public WithEvents HelpMenu As System.Windows.Forms.MenuItem

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="Sheet">管理対象のシート</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Sheet As JalnorexSheet)
            ' Every handler in this class reads the sheet's active cell or position at event time
            ' rather than a stored coordinate. The menu fields stay Nothing until the controller's
            ' SetJalnorexContextMenu assigns them, and because they are WithEvents each assignment
            ' moves the Handles wiring to the new items.
            MySheet = Sheet
            ' The help utility is consulted only by the Popup handler, to decide whether the help
            ' item is enabled for the owning form's user context.
            m_HelpUtil = New HelpUtil
        End Sub

        ''' <summary>
        ''' コンテキストメニュー
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MyContext_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyContext.Popup
            ' Runs each time the menu opens, so the enabled and checked states reflect the active
            ' editor at that moment rather than when the menu was built.
            Dim MyCell As Cell = MySheet.ActiveCell

            ' The If(..., True, False) wrappers just yield the comparison; with equalizing on,
            ' none of the three alignment items shows a check even though SetEqualizeCell centers
            ' the cell.
            LeftMenu.Checked = If((MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Left _
                                   And Not IsEqualizeText), True, False)
            RightMenu.Checked = If((MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Right _
                                    And Not IsEqualizeText), True, False)
            CenterMenu.Checked = If((MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Center _
                                     And Not IsEqualizeText), True, False)
            ' An empty cell has nothing to select, so select-all is disabled; a cell whose Text is
            ' "" shows the item greyed.
            If MyCell.Text.Length = 0 Then
                SelectAllMenu.Enabled = False
            Else
                SelectAllMenu.Enabled = True
            End If

            ' Dispatch is on the exact runtime type name, so an editor with any other type name,
            ' including a class derived from one of these, matches no case and leaves Undo, Cut,
            ' Copy and the equalize check as they were last set.
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)

                    ' Only the text and mask branches touch EqualizeMenu, because
                    ' SetJalnorexContextMenu creates that item only for those two editor types;
                    ' for the others the field may be Nothing.
                    EqualizeMenu.Checked = IsEqualizeText
                    UndoMenu.Enabled = MyEditor.CanUndo
                    ' Cut and Copy need a selection: with SelectionLength 0 both are disabled, and
                    ' with any selected character both are enabled.
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)

                    EqualizeMenu.Checked = IsEqualizeText
                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                ' Numeric, combo and date editors get no equalize item, so their branches only set
                ' Undo, Cut and Copy.
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)

                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "ComboBoxEditor"
                    Dim MyEditor As Editors.ComboBoxEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)

                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)

                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
                Case "DateEditor"
                    Dim MyEditor As Editors.DateEditor = CType(MyCell.Editor, Editors.DateEditor)

                    UndoMenu.Enabled = MyEditor.CanUndo
                    If MyEditor.SelectionLength = 0 Then
                        CutMenu.Enabled = False
                        CopyMenu.Enabled = False
                    Else
                        CutMenu.Enabled = True
                        CopyMenu.Enabled = True
                    End If
            End Select

            ' Paste is enabled whenever the clipboard holds any data object, whatever its format.
            If Clipboard.GetDataObject() Is Nothing Then
                PasteMenu.Enabled = False
            Else
                PasteMenu.Enabled = True
            End If

            ' Help needs a FormBase host, because HelpMenu_Click casts the form to FormBase; on
            ' any other form, or when HelpUtil.getUseSystem returns False for the form's user
            ' context, the item is disabled.
            If TypeOf MySheet.FindForm Is FormBase Then
                Dim myForm As FormBase = CType(MySheet.FindForm, FormBase)
                If m_HelpUtil.getUseSystem(myForm.UserContext) Then
                    HelpMenu.Enabled = True
                Else
                    HelpMenu.Enabled = False
                End If
            Else
                HelpMenu.Enabled = False
            End If

            'MASKEDITORを用いない場合
            If TypeOf MyCell.Editor Is Editors.MaskEditor Then
                ' For a MaskEditor cell without substitution, every item of the editor's
                ' context menu except the one titled 項目ヘルプ is disabled and hidden. The match
                ' is on the menu text, so that title must stay equal to the HelpMenu caption.
                ' Hidden items stay hidden until SetJalnorexContextMenu builds new ones.
                If Not IsSubstituteTextEditor Then
                    ' The checks set above are cleared for a mask cell that keeps its own editor,
                    ' so none of the hidden alignment or equalize items carries a check.
                    LeftMenu.Checked = False
                    RightMenu.Checked = False
                    CenterMenu.Checked = False
                    EqualizeMenu.Checked = False
                    Dim EditorTemp As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    ' While the editor still carries the menu SetContextMenu attached, hiding
                    ' items here changes the same MenuItem objects this manager holds; separator
                    ' items, whose text is "-", are hidden as well.
                    For Each MyMenuItem As System.Windows.Forms.MenuItem In EditorTemp.ContextMenu.MenuItems
                        'ヘルプ関連のメニュー以外はすべて使えない（見えない）ようにする
                        If Not MyMenuItem.Text.Equals("項目ヘルプ") Then
                            MyMenuItem.Enabled = False
                            MyMenuItem.Visible = False
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' 切り取りコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click
            ' Cutting goes to the active cell's editor, which owns the text selection; editor
            ' types not listed, such as label editors, get no command.
            Dim MyCell As Cell = MySheet.ActiveCell

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.Cut()
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.Cut()
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.Cut()
                Case "ComboBoxEditor"
                    Dim MyEditor As Editors.ComboBoxEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                    MyEditor.Cut()
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                    MyEditor.Cut()
                Case "DateEditor"
                    Dim MyEditor As Editors.DateEditor = CType(MyCell.Editor, Editors.DateEditor)
                    MyEditor.Cut()
            End Select
        End Sub

        ''' <summary>
        ''' コピーコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
            ' Copy mirrors Cut: it uses the active editor's current selection, and Popup disables
            ' the item when SelectionLength is 0.
            Dim MyCell As Cell = MySheet.ActiveCell

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.Copy()
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.Copy()
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.Copy()
                Case "ComboBoxEditor"
                    Dim MyEditor As Editors.ComboBoxEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                    MyEditor.Copy()
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                    MyEditor.Copy()
                Case "DateEditor"
                    Dim MyEditor As Editors.DateEditor = CType(MyCell.Editor, Editors.DateEditor)
                    MyEditor.Copy()
            End Select
        End Sub

        ''' <summary>
        ''' ペーストコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
            ' Paste is delegated to the active editor; editor types not listed do nothing.
            Dim MyCell As Cell = MySheet.ActiveCell

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.Paste()
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.Paste()
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.Paste()
                Case "ComboBoxEditor"
                    Dim MyEditor As Editors.ComboBoxEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                    MyEditor.Paste()
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                    MyEditor.Paste()
                Case "DateEditor"
                    Dim MyEditor As Editors.DateEditor = CType(MyCell.Editor, Editors.DateEditor)
                    MyEditor.Paste()
            End Select
        End Sub

        ''' <summary>
        ''' 全選択コマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
            ' Select-all works on the editor's text selection, not on grid cells; the controller's
            ' EnterEditProcess calls the same SelectAll on number editors when a cell is entered.
            Dim MyCell As Cell = MySheet.ActiveCell

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.SelectAll()
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.SelectAll()
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.SelectAll()
                Case "ComboBoxEditor"
                    Dim MyEditor As Editors.ComboBoxEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                    MyEditor.SelectAll()
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                    MyEditor.SelectAll()
                Case "DateEditor"
                    Dim MyEditor As Editors.DateEditor = CType(MyCell.Editor, Editors.DateEditor)
                    MyEditor.SelectAll()
            End Select
        End Sub

        ''' <summary>
        ''' 元に戻すコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
            ' Undo is delegated to the editor's own history; Popup enabled this item from the
            ' editor's CanUndo.
            Dim MyCell As Cell = MySheet.ActiveCell

            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.Undo()
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.Undo()
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.Undo()
                Case "ComboBoxEditor"
                    Dim MyEditor As Editors.ComboBoxEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                    MyEditor.Undo()
                Case "SuperiorComboEditor"
                    Dim MyEditor As Editors.SuperiorComboEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                    MyEditor.Undo()
                Case "DateEditor"
                    Dim MyEditor As Editors.DateEditor = CType(MyCell.Editor, Editors.DateEditor)
                    MyEditor.Undo()
            End Select
        End Sub

        ''' <summary>
        ''' 上書き
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
            ' A WinForms MenuItem does not toggle Checked on click, so Checked still shows the
            ' state before the click: a checked item turns overwrite off and an unchecked one
            ' turns it on. SetCellWriteOnly then sets Checked to the new value.
            If OverWriteMenu.Checked Then
                MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, False)
            Else
                MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, True)
            End If
        End Sub

        ''' <summary>
        ''' 右寄せコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
            Dim MyCellPos As Position

            ' This tests this manager's own flag, while the controller call clears the flag, and
            ' the equalized text, of the entry at the active position before the alignment
            ' changes.
            If IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If
            MyCellPos = MySheet.ActivePosition
            ' The alignment is set on the sheet's cell itself, the same property Popup reads to
            ' place the check marks.
            MySheet(MyCellPos.Column, MyCellPos.Row).AlignHorizontal = AlignHorizontal.Right
            ' Editing is started again after the alignment change so the user stays in the cell.
            MySheet.KeyAction(KeyAction.BeginEdit)
        End Sub

        ''' <summary>
        ''' 左寄せコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
            Dim MyCellPos As Position

            ' Same sequence as the right-align command: leave equalizing first, then set the
            ' alignment, then resume editing.
            If IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If
            MyCellPos = MySheet.ActivePosition
            MySheet(MyCellPos.Column, MyCellPos.Row).AlignHorizontal = AlignHorizontal.Left
            MySheet.KeyAction(KeyAction.BeginEdit)
        End Sub

        ''' <summary>
        ''' 中央寄せコマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
            Dim MyCellPos As Position

            ' Same sequence as the other alignment commands, with center alignment.
            If IsEqualizeText Then
                MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
            End If
            MyCellPos = MySheet.ActivePosition
            MySheet(MyCellPos.Column, MyCellPos.Row).AlignHorizontal = AlignHorizontal.Center
            MySheet.KeyAction(KeyAction.BeginEdit)
        End Sub

        ''' <summary>
        ''' 均等書式コマンド
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EqualizeMenu.Click
            ' There is no toggle: the item only switches equalizing on, and it stays on until an
            ' alignment item turns it off. Both this manager's flag and the active position's
            ' table entry are set.
            IsEqualizeText = True
            MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, True)
        End Sub

        Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
            ' The cast expects a FormBase host, which Popup requires before enabling this item;
            ' ShowAutoHelp then builds the help ID from the sheet's HelpKind.
            HelpController.Instance.SetItemHelpMode(CType(MySheet.FindForm, FormBase))
            MySheet.Controller.ShowAutoHelp(MySheet.ActivePosition)
        End Sub
    End Class

#End Region

#Region "イベントデリゲート定義"
    ''' <summary>
    ''' The delegate carries only the cell position to listeners of OnShowCellHelp.
    ''' </summary>
    Public Delegate Sub OnShowCellHelpEventHandler(ByVal CellPosition As Position)
#End Region

#Region "イベント定義"
    Public Event OnShowCellHelp As OnShowCellHelpEventHandler
#End Region

#Region "メンバー変数"
    ''' <summary>対象のシート</summary>
    Private m_MySheet As JalnorexSheet = Nothing

    ''' <summary>各セルの管理情報</summary>
    Private m_ManageTable As CellManager(,)

    ''' <summary>フォーカス移動モード</summary>
    Private m_IsFocusMoveOnEnter As Boolean = True

    ''' <summary>セル間の移動TAB制御に置き換えるか</summary>
    Private m_IsMoveOnTab As Boolean = True

    ''' <summary>セル単位の移動TAB制御を行うか</summary>
    Private m_IsCellMoveOnTab As Boolean = False

    ''' <summary>TextEditorに置き換えるか</summary>
    Private m_IsSubstituteTextEditor As Boolean = False

    ''' <summary>INMEモード</summary>
    Private lastImeMode As System.Windows.Forms.ImeMode = ImeMode.On
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="MySheet">対象のシート</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal MySheet As JalnorexSheet)
        ' Only the sheet is stored here. The state table stays Nothing until InitSheet runs;
        ' CellEntered, CellLeaved, EnterEditProcess, CellNotifyProcess and ValueChangedProcess all
        ' check for that.
        m_MySheet = MySheet
    End Sub
#End Region

#Region "コントロール制御用メソッド"
    ''' <summary>
    ''' フォーカス移動モードの取得/設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsFocusMoveOnEnter() As Boolean
        Get
            ' OnKeyDown reads this flag to decide whether Enter moves to the next cell; with
            ' False, Enter is not handled by this controller.
            Return m_IsFocusMoveOnEnter
        End Get
        Set(ByVal Value As Boolean)
            m_IsFocusMoveOnEnter = Value
        End Set
    End Property

    ''' <summary>
    ''' セル単位の移動TAB制御を行うか取得/設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsCellMoveOnTab() As Boolean
        Get
            ' With True, Tab moves between cells the same way Enter does; with False, OnKeyDown
            ' sends Tab straight to the next control on the form.
            Return m_IsCellMoveOnTab
        End Get
        Set(ByVal value As Boolean)
            m_IsCellMoveOnTab = value
        End Set
    End Property

    ''' <summary>
    ''' セル間の移動TAB制御に置き換えるかの取得/設定
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property IsMoveOnTab() As Boolean
        Get
            Return m_IsMoveOnTab
        End Get
        Set(ByVal value As Boolean)
            m_IsMoveOnTab = value
        End Set
    End Property

    ''' <summary>
    ''' TextEditorに置き換えるか取得/設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsSubstituteTextEditor() As Boolean
        Get
            ' The sheet-wide value is copied into each mask cell's entry when SetInitCellData
            ' builds it, so changing it later reaches existing cells only after InitSheet rebuilds
            ' the table. CellNotifyProcess reads this field directly.
            Return m_IsSubstituteTextEditor
        End Get
        Set(ByVal value As Boolean)
            m_IsSubstituteTextEditor = value
        End Set
    End Property
#End Region

#Region "内部セル管理用メソッド"
    ''' <summary>
    ''' 指定セルの管理情報を初期化する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Private Function SetInitCellData(ByVal CellPos As Position) As CellManager
        ' Builds a fresh entry from the cell as it currently looks; its menu fields stay Nothing
        ' until SetJalnorexContextMenu runs for the position.
        Dim NewCellData As New CellManager(m_MySheet)
        With NewCellData
            ' A cell painted with the sheet's own BackColor is treated as following the row color
            ' pattern. Its base colors are stored as Nothing, which for a Color structure is
            ' Color.Empty, so later restores write the empty color instead of a fixed one.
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
            ' A fresh TipInfo is stored so that CellEntered and CellLeaved can read Caption
            ' without a null check; the tip's host control is created only by ShowTip.
            .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            .ErrorInfo.TipControl = Nothing
            .IsResultCell = False
            ' New cells allow overwrite and select all text on entry; IsEqualizeText and
            ' EqualizeLength keep their field defaults, False and 0.
            .UseOverWrite = True
            .IsSelectAll = True

            'TextEditorのみ対応とする
            If TypeOf m_MySheet(CellPos.Column, CellPos.Row).Editor Is Editors.MaskEditor Then
                .IsSubstituteTextEditor = m_IsSubstituteTextEditor
            Else
                .IsSubstituteTextEditor = False
            End If
        End With
        Return NewCellData
    End Function

    ''' <summary>
    ''' 指定セルの情報を更新する(コピー)
    ''' </summary>
    ''' <param name="SourceCellPos">コピー元座標</param>
    ''' <param name="TargetCellPos">上書き先座標</param>
    ''' <remarks></remarks>
    Private Sub CopyCellManager(ByVal SourceCellPos As Position, ByVal TargetCellPos As Position)
        ' Copies the source entry's state onto the existing target entry rather than sharing the
        ' entry, and rebuilds the target's menus. UseOverWrite, IsSelectAll and IsFocus are not
        ' copied.
        Dim SourceCellData As CellManager
        Dim TargetCellData As CellManager
        Dim SourceCell As Cell
        Dim TargetCell As Cell

        SourceCellData = m_ManageTable(SourceCellPos.Column, SourceCellPos.Row)
        TargetCellData = m_ManageTable(TargetCellPos.Column, TargetCellPos.Row)
        TargetCell = m_MySheet(TargetCellPos.Column, TargetCellPos.Row)
        SourceCell = m_MySheet(SourceCellPos.Column, SourceCellPos.Row)

        With TargetCellData
            .BasicBackColor = SourceCellData.BasicBackColor
            .BasicForeColor = SourceCellData.BasicForeColor
            .IsError = SourceCellData.IsError
            .IsOverWrite = SourceCellData.IsOverWrite
            .IsEqualizeText = SourceCellData.IsEqualizeText
            .IsSubstituteTextEditor = SourceCellData.IsSubstituteTextEditor
            ' Focus is not copied: when the source is the focused cell, the target's focus flag is
            ' cleared and LastEvent is recomputed. Because IsError and IsOverWrite were already
            ' taken from the source, a focused source in error gives the target LastEvent Error.
            If SourceCellData.LastEvent = ConstEventFocus Then
                ClearCellStatus(TargetCellData, ConstEventFocus)
            Else
                .LastEvent = SourceCellData.LastEvent
            End If
            ' The tip is copied field by field into a new TipInfo, so later changes to one cell's
            ' tip do not touch the other. The host control is not copied; the target shows its own
            ' tip when entered.
            If SourceCellData.ErrorInfo.CellTip IsNot Nothing Then
                .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
                .ErrorInfo.CellTip.Text = SourceCellData.ErrorInfo.CellTip.Text
                .ErrorInfo.CellTip.Caption = SourceCellData.ErrorInfo.CellTip.Caption
                .ErrorInfo.CellTip.Icon = SourceCellData.ErrorInfo.CellTip.Icon
                .ErrorInfo.TipControl = Nothing
            End If
            ' The menu is rebuilt before any check mark is copied, because
            ' SetJalnorexContextMenu replaces every menu item. SetResultCell then adds the
            ' overwrite item.
            SetJalnorexContextMenu(TargetCellPos)
            ' The flag is reset first so that SetResultCell does not take its early exit for a
            ' cell already marked as a result cell. SetResultCell then adds the overwrite item to
            ' the menu just rebuilt and makes the editor read-only.
            .IsResultCell = False
            If SourceCellData.IsResultCell Then
                SetResultCell(TargetCellPos, True)
                .OverWriteMenu.Checked = SourceCellData.OverWriteMenu.Checked
            End If
            ' Check marks are copied after the rebuild, because SetJalnorexContextMenu creates its
            ' items unchecked.
            .LeftMenu.Checked = SourceCellData.LeftMenu.Checked
            .RightMenu.Checked = SourceCellData.RightMenu.Checked
            .CenterMenu.Checked = SourceCellData.CenterMenu.Checked
        End With
        ' The sheet cell's alignment is copied too, so Popup shows the same alignment check for
        ' the target.
        TargetCell.AlignHorizontal = SourceCell.AlignHorizontal
        With TargetCellData
            .LeftMenu.Enabled = SourceCellData.LeftMenu.Enabled
            .RightMenu.Enabled = SourceCellData.RightMenu.Enabled
            .CenterMenu.Enabled = SourceCellData.CenterMenu.Enabled
            ' Only text and mask editors have an equalize item, so its enabled state is copied
            ' only when both cells have one.
            If Not TargetCellData.EqualizeMenu Is Nothing And Not SourceCellData.EqualizeMenu Is Nothing Then
                .EqualizeMenu.Enabled = SourceCellData.EqualizeMenu.Enabled
            End If
            .EqualizeLength = SourceCellData.EqualizeLength
        End With
    End Sub

    ''' <summary>
    ''' 行挿入
    ''' </summary>
    ''' <param name="Start">開始行</param>
    ''' <param name="Count">行数</param>
    ''' <remarks></remarks>
    Friend Sub RowInserted(ByVal Start As Integer, ByVal Count As Integer)
        ' Called after the sheet has inserted the rows, so MaxRows already counts them while
        ' m_ManageTable still has the old size; j walks the old rows and intRow walks the new
        ' ones.
        Dim NewData(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) As CellManager
        Dim i, j As Integer
        For i = 0 To m_MySheet.MaxColumns - 1
            j = 0
            For intRow As Integer = 0 To m_MySheet.MaxRows - 1
                ' Example: with 5 old rows, Start 2 and Count 1, new rows 0 and 1 take old entries
                ' 0 and 1, row 2 gets a new entry, and new rows 3 to 5 take old entries 2 to 4.
                If intRow < Start Or intRow >= Start + Count Then
                    NewData(i, intRow) = m_ManageTable(i, j)
                    j += 1
                Else
                    ' Each inserted cell takes its formats from sheet row Start in the same
                    ' column.
                    Dim Src As Range = New Range(i, Start, i, Start)
                    Dim Dst As New Position(i, intRow)
                    m_MySheet.Copy(m_MySheet, Src, Dst, DataTransferMode.Formats)
                    ' m_ManageTable is still the old table here, so index Start is the entry of
                    ' the row that sat at Start before the insert and has now shifted down by
                    ' Count; the new cells take its base colors.
                    m_MySheet(i, intRow).BackColor = m_ManageTable(i, Start).BasicBackColor
                    m_MySheet(i, intRow).ForeColor = m_ManageTable(i, Start).BasicForeColor
                    ' The entry is built after the colors are written, so SetInitCellData sees the
                    ' copied colors when deciding whether the cell follows the row pattern.
                    NewData(i, intRow) = Me.SetInitCellData(New Position(i, intRow))
                End If
            Next
        Next
        m_ManageTable = Nothing
        ' The table is reallocated at the sheet's current size and filled from NewData, which has
        ' the same bounds.
        ReDim m_ManageTable(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
        For i = 0 To UBound(NewData, 1)
            For intRow As Integer = 0 To UBound(NewData, 2)
                m_ManageTable(i, intRow) = NewData(i, intRow)
            Next
        Next
        ' The shift may have moved the focused entry to another row, so focus is reassigned to the
        ' active position before every cell is recolored.
        ResetFocusStatus()
        RefreshCellColor()
        ' Only the inserted rows need editor settings and menus; the shifted entries keep their
        ' existing menu objects.
        For i = 0 To m_MySheet.MaxColumns - 1
            For intRow As Integer = Start To Start + Count - 1
                Me.SetCellEditorFormat(New Position(i, intRow))
                Me.SetJalnorexContextMenu(New Position(i, intRow))
            Next
        Next
    End Sub

    ''' <summary>
    ''' 行削除
    ''' </summary>
    ''' <param name="Start">開始行</param>
    ''' <param name="Count">行数</param>
    ''' <remarks></remarks>
    Friend Sub RowRemoved(ByVal Start As Integer, ByVal Count As Integer)
        ' Called after the sheet removed the rows, so the loop walks the old table's row bound
        ' while NewData already has the new, smaller size.
        Dim NewData(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) As CellManager
        Dim i, j As Integer

        For i = 0 To m_MySheet.MaxColumns - 1
            j = 0
            For intRow As Integer = 0 To UBound(m_ManageTable, 2)
                ' Example: with 5 old rows, Start 1 and Count 1, old entries 0, 2, 3 and 4 become
                ' new rows 0 to 3, and entry 1 is dropped.
                If intRow < Start Or intRow >= Start + Count Then
                    NewData(i, j) = m_ManageTable(i, intRow)
                    j += 1
                End If
            Next
        Next
        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
        For i = 0 To UBound(NewData, 1)
            For intRow As Integer = 0 To UBound(NewData, 2)
                m_ManageTable(i, intRow) = NewData(i, intRow)
            Next
        Next
        ResetFocusStatus()
        RefreshCellColor()
    End Sub

    ''' <summary>
    ''' 行追加
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub RowAdded()
        ' Called by AddLine after MaxRows has grown by one, so j is the index of the new last row.
        Dim i, j As Integer
        Dim NewData(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) As CellManager
        j = m_MySheet.MaxRows - 1
        ' A j of 0 means the sheet had no rows before, so there is no previous row to copy from
        ' and InitSheet builds the whole table.
        If j = 0 Then
            InitSheet()
            ResetFocusStatus()
            RefreshCellColor()
        Else
            For i = 0 To UBound(NewData, 1)
                For tempRow As Integer = 0 To j - 1
                    NewData(i, tempRow) = m_ManageTable(i, tempRow)
                Next
                ' The new row copies formats and base colors from the previous last row, j - 1,
                ' column by column, before its entry is created from those colors.
                Dim Src As Range = New Range(i, j - 1, i, j - 1)
                Dim Dst As New Position(i, j)
                m_MySheet.Copy(Src, Dst, DataTransferMode.Formats)
                m_MySheet(i, j).BackColor = m_ManageTable(i, j - 1).BasicBackColor
                m_MySheet(i, j).ForeColor = m_ManageTable(i, j - 1).BasicForeColor
                NewData(i, j) = Me.SetInitCellData(New Position(i, j))
            Next
            m_ManageTable = Nothing
            ReDim m_ManageTable(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
            For i = 0 To UBound(NewData, 1)
                For intRow As Integer = 0 To UBound(NewData, 2)
                    m_ManageTable(i, intRow) = NewData(i, intRow)
                Next
            Next
            RefreshCellColor()
        End If
        ' In both branches the new last row gets its menus here; entries built in the else branch
        ' have none yet.
        For i = 0 To m_MySheet.MaxColumns - 1
            Me.SetJalnorexContextMenu(New Position(i, m_MySheet.MaxRows - 1))
        Next
    End Sub

    ''' <summary>
    ''' 列挿入
    ''' </summary>
    ''' <param name="Start">開始行</param>
    ''' <param name="Count">列数</param>
    ''' <remarks></remarks>
    Private Sub ColumnInserted(ByVal Start As Integer, ByVal Count As Integer)
        ' Called after the sheet has grown, with Start at the first new column; j walks the old
        ' columns while i walks the new ones, as in RowInserted.
        Dim NewData(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) As CellManager
        Dim i, j As Integer
        For intRow As Integer = 0 To m_MySheet.MaxRows - 1
            j = 0
            For i = 0 To m_MySheet.MaxColumns - 1
                If i < Start Or i >= Start + Count Then
                    NewData(i, intRow) = m_ManageTable(j, intRow)
                    j += 1
                Else
                    ' The color copy needs an old column at Start. When AddColumn appends, Start
                    ' equals the old column count, so the copy is skipped. For example, with 3 old
                    ' columns and two appended, Start is 3 and UBound is 2, so columns 3 and 4
                    ' keep the sheet's own colors.
                    If UBound(m_ManageTable, 1) >= Start Then
                        ' As in RowInserted, the old entry at Start belongs to the column pushed
                        ' right by the insert, and the new cells take its base colors.
                        m_MySheet(i, intRow).BackColor = m_ManageTable(Start, intRow).BasicBackColor
                        m_MySheet(i, intRow).ForeColor = m_ManageTable(Start, intRow).BasicForeColor
                    End If
                    NewData(i, intRow) = Me.SetInitCellData(New Position(i, intRow))
                End If
            Next
        Next
        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
        For i = 0 To UBound(NewData, 1)
            For intRow As Integer = 0 To UBound(NewData, 2)
                m_ManageTable(i, intRow) = NewData(i, intRow)
            Next
        Next
        ' Focus is reassigned and all cells are recolored because the shift can move the focused
        ' entry; the inserted columns then get editor settings and menus.
        ResetFocusStatus()
        RefreshCellColor()
        For intRow As Integer = 0 To m_MySheet.MaxRows - 1
            For i = Start To Start + Count - 1
                Me.SetCellEditorFormat(New Position(i, intRow))
                Me.SetJalnorexContextMenu(New Position(i, intRow))
            Next
        Next
    End Sub

    ''' <summary>
    ''' 列削除
    ''' </summary>
    ''' <param name="Start">開始行</param>
    ''' <param name="Count">列数</param>
    ''' <remarks></remarks>
    Private Sub ColumnRemoved(ByVal Start As Integer, ByVal Count As Integer)
        ' Called after the sheet removed the columns; the loop walks the old column bound and
        ' compacts the kept entries into NewData, as RowRemoved does for rows.
        Dim NewData(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1) As CellManager

        Dim i, j As Integer
        For intRow As Integer = 0 To m_MySheet.MaxRows - 1
            j = 0
            For i = 0 To UBound(m_ManageTable, 1)
                ' Example: with 4 old columns, Start 1 and Count 2, old entries 0 and 3 become new
                ' columns 0 and 1.
                If i < Start Or i >= Start + Count Then
                    NewData(j, intRow) = m_ManageTable(i, intRow)
                    j += 1
                End If
            Next
        Next
        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
        For i = 0 To UBound(NewData, 1)
            For intRow As Integer = 0 To UBound(NewData, 2)
                m_ManageTable(i, intRow) = NewData(i, intRow)
            Next
        Next
        ResetFocusStatus()
        RefreshCellColor()
    End Sub

    ''' <summary>
    ''' セル入力状態になった後に行うセルの状態設定処理
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Friend Sub CellEntered(ByVal CellPos As Position)
        ' CellEntered can fire before InitSheet builds the table, or after a zero-size table was
        ' built; both cases return without change.
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If
        If m_ManageTable.Length = 0 Then
            Exit Sub
        End If

        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' The error tip is shown each time an error cell with a caption is entered;
            ' SetCellError with an empty caption never produces a tip.
            If .ErrorInfo.CellTip.Caption <> "" Then
                ShowTip(CellPos)
            End If
            ' Setting LastEvent to Focus makes the focus colors win over error or overwrite colors
            ' while the cell is active.
            .IsFocus = True
            .LastEvent = ConstEventFocus
            SetCellColorByManager(CellPos)
            ' A cell with ImeMode.NoControl inherits the IME mode recorded when the previous cell
            ' was left. For example, leaving a cell in ImeMode.Off and entering a NoControl cell
            ' sets that cell to Off. Before any cell is left, lastImeMode is On.
            If m_MySheet(CellPos.Column, CellPos.Row).ImeMode = ImeMode.NoControl Then
                m_MySheet(CellPos.Column, CellPos.Row).ImeMode = lastImeMode
            End If
        End With
    End Sub

    ''' <summary>
    ''' セルがアクティブセルでなくなった時に行うセルの状態設定処理
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <remarks></remarks>
    Friend Sub CellLeaved(ByVal CellPos As Position)
        ' Besides the Nothing and empty checks, the position is bounds-checked, because a position
        ' that no longer exists in the table can be passed, for example after rows or columns were
        ' removed.
        If m_ManageTable Is Nothing Then
            Exit Sub
        End If
        If m_ManageTable.Length = 0 Then
            Exit Sub
        End If
        If UBound(m_ManageTable, 2) < CellPos.Row Or UBound(m_ManageTable, 1) < CellPos.Column Then
            Exit Sub
        End If

        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' Closing hides the tip but keeps its host control, which ShowTip, SetCellError or
            ' ClearCellError removes later.
            If .ErrorInfo.CellTip.Caption <> "" Then
                CloseTip(CellPos)
            End If
            ' Clearing focus recomputes LastEvent from the remaining flags, so an error cell goes
            ' back to the error color and an overwrite cell to the overwrite colors.
            ClearCellStatus(m_ManageTable(CellPos.Column, CellPos.Row), ConstEventFocus)
            SetCellColorByManager(CellPos)
            ' The mode is read from the sheet's active cell at the time of the call, not from
            ' CellPos. Disable and NoControl are never recorded, so CellEntered only ever restores
            ' a concrete mode.
            If m_MySheet.ActiveCell.ImeMode <> ImeMode.Disable AndAlso m_MySheet.ActiveCell.ImeMode <> ImeMode.NoControl Then
                lastImeMode = m_MySheet.ActiveCell.ImeMode
            End If
        End With
    End Sub

    ''' <summary>
    ''' セルステータスをクリアする
    ''' </summary>
    ''' <param name="CellData">対象のセルの状態管理情報</param>
    ''' <param name="ClearStatus">クリアするステータス</param>
    ''' <remarks></remarks>
    Private Sub ClearCellStatus(ByVal CellData As CellManager, ByVal ClearStatus As String)
        ' Clears one flag, then recomputes LastEvent by priority: Focus, Error, OverWrite, then
        ' "". For example, a focused cell in error that loses focus ends with LastEvent Error. An
        ' unknown status string clears nothing but still recomputes.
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
    ''' フォーカスステータスをリセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetFocusStatus()
        ' Sweeps the whole table. The active position gets focus only while the sheet itself is
        ' focused, and any other entry still marked focused is cleared. If the sheet is not
        ' focused, the active entry keeps whatever focus flag it had; with no active row, every
        ' stale focus flag is cleared.
        Dim CurrentPos As Position
        For intColum As Integer = 0 To UBound(m_ManageTable, 1)
            For intRow As Integer = 0 To UBound(m_ManageTable, 2)
                CurrentPos = m_MySheet.ActivePosition
                If CurrentPos.Column = intColum And m_MySheet.ActivePosition.Row = intRow Then
                    If m_MySheet.Focused Then
                        m_ManageTable(intColum, intRow).IsFocus = True
                        m_ManageTable(intColum, intRow).LastEvent = ConstEventFocus
                    End If
                Else
                    If m_ManageTable(intColum, intRow).IsFocus Then
                        ClearCellStatus(m_ManageTable(intColum, intRow), ConstEventFocus)
                    End If
                End If
            Next
        Next
    End Sub
#End Region

#Region "全選択"
    ''' <summary>
    ''' セル全選択状態を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Status">設定値</param>
    ''' <remarks></remarks>
    Public Sub SetCellSelectAll(ByVal CellPos As Position, ByVal Status As Boolean)
        ' The flag matters only to EnterEditProcess, which applies it to number editors.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .IsSelectAll = Status
        End With
    End Sub

    ''' <summary>
    ''' セル全選択状態を取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Public Function IsCellSelectAll(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .IsSelectAll
        End With
    End Function
#End Region

#Region "均等割り付け"
    ''' <summary>
    ''' 均等割り付け状態を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Status">設定値</param>
    ''' <remarks></remarks>
    Public Sub SetCellEqualizeText(ByVal CellPos As Position, ByVal Status As Boolean)
        ' The flag is stored before SetEqualizeCell runs, because SetEqualizeCell reads it back
        ' through IsEqualizeText to choose between equalizing and removing spaces.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .IsEqualizeText = Status
            SetEqualizeCell(CellPos)
        End With
    End Sub

    ''' <summary>
    ''' 均等割り付け状態を取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsEqualizeText(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .IsEqualizeText
        End With
    End Function

    ''' <summary>
    ''' 均等書式設定処理
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Private Sub SetEqualizeCell(ByVal CellPos As Position)
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim MaxLength As Integer

        ' Editing is ended first so the cell's Text holds the committed value before it is
        ' rewritten, and it is restarted at the end so the user stays in the cell.
        m_MySheet.KeyAction(KeyAction.EndEdit)
        ' Only text and mask editors are handled; for any other editor type the flag changes but
        ' the text does not.
        If MyCell.Editor.GetType.Name = "TextEditor" Then
            Dim MyEditor As Editors.TextEditor = CType(MyCell.Editor, Editors.TextEditor)
            If IsEqualizeText(CellPos) Then
                With m_ManageTable(CellPos.Column, CellPos.Row)
                    ' The width is the smaller nonzero value of EqualizeLength and the editor's
                    ' MaxLength, with 0 meaning no limit. Example: EqualizeLength 6 and MaxLength
                    ' 10 give 6; 12 and 10 give 10; 0 and 10 give 10. If both are 0, 0 is passed
                    ' on.
                    If .EqualizeLength = 0 Then
                        MaxLength = MyEditor.MaxLength
                    ElseIf MyEditor.MaxLength = 0 Then
                        MaxLength = .EqualizeLength
                    Else
                        If .EqualizeLength > MyEditor.MaxLength Then
                            MaxLength = MyEditor.MaxLength
                        Else
                            MaxLength = .EqualizeLength
                        End If
                    End If
                End With

                ' The result of Strings.EqualizeText is written back and the cell is centered;
                ' turning equalizing off later does not reset the alignment.
                m_MySheet(CellPos.Column, CellPos.Row).Text = Strings.EqualizeText(MyCell.Text, MaxLength)
                MyCell.AlignHorizontal = AlignHorizontal.Center
            Else
                ' With equalizing off, the text goes through Strings.RemoveSpace, the same helper
                ' GetDBValue applies to equalized text.
                MyCell.Text = Strings.RemoveSpace(MyCell.Text)
            End If
        ElseIf MyCell.Editor.GetType.Name = "MaskEditor" Then
            Dim MyEditor As Editors.MaskEditor = CType(MyCell.Editor, Editors.MaskEditor)
            If IsEqualizeText(CellPos) Then
                With m_ManageTable(CellPos.Column, CellPos.Row)
                    Dim maskMaxLength As Integer = 0
                    ' A mask editor has no MaxLength here, so its length is summed from the format
                    ' pattern. The pattern is split at each '}'; for each piece with a comma after
                    ' its first character, the text after the first comma is converted by
                    ' NullReplace.NInt and added. Example: "X{1,4}Y{1,3}" splits into "X{1,4",
                    ' "Y{1,3" and "", giving 4 + 3 = 7.
                    Dim format As String = MyEditor.Format.Pattern
                    For Each sPartOfMaskString As String In format.Split(New Char() {"}"c})
                        Dim iCommaIndex As Integer = sPartOfMaskString.IndexOf(","c)
                        If iCommaIndex > 0 Then
                            maskMaxLength += NullReplace.NInt(sPartOfMaskString.Remove(0, iCommaIndex + 1))
                        End If
                    Next

                    ' Same choice of width as for text editors, with the summed mask length in
                    ' place of MaxLength.
                    If .EqualizeLength = 0 Then
                        MaxLength = maskMaxLength
                    ElseIf maskMaxLength = 0 Then
                        MaxLength = .EqualizeLength
                    Else
                        If .EqualizeLength > maskMaxLength Then
                            MaxLength = maskMaxLength
                        Else
                            MaxLength = .EqualizeLength
                        End If
                    End If
                End With

                m_MySheet(CellPos.Column, CellPos.Row).Text = Strings.EqualizeText(MyCell.Text, MaxLength)
                MyCell.AlignHorizontal = AlignHorizontal.Center
            Else
                MyCell.Text = Strings.RemoveSpace(MyCell.Text)
            End If
        End If
        m_MySheet.KeyAction(KeyAction.BeginEdit)
    End Sub

    ''' <summary>
    ''' 均等の文字数を設定する
    ''' </summary>
    ''' <param name="CellPos">設定対象のセル</param>
    ''' <param name="Length">設定する文字数</param>
    ''' <remarks></remarks>
    Public Sub SetCellEqualizeLength(ByVal CellPos As Position, ByVal Length As Integer)
        ' Only stores the length. It takes effect the next time SetEqualizeCell runs, through
        ' SetCellEqualizeText or the equalize menu item; 0 means the cell sets no limit of its
        ' own.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .EqualizeLength = Length
        End With
    End Sub

    ''' <summary>
    ''' 均等の文字数を取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCellEqualizeLength(ByVal CellPos As Position) As Integer
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .EqualizeLength
        End With
    End Function
#End Region

#Region "TextEditorを用いるかの設定"
    ''' <summary>
    ''' TextEditorを用いるかを設定する
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <param name="Status"></param>
    ''' <remarks></remarks>
    Public Sub SetIsCellSubstituteTextEditor(ByVal CellPos As Position, ByVal Status As Boolean)
        ' This per-cell value is read by GetDBValue and by the context menu's Popup through the
        ' entry's field; CellNotifyProcess uses the sheet-wide property instead.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .IsSubstituteTextEditor = Status
        End With
    End Sub

    ''' <summary>
    ''' TextEditorを用いるかを取得する
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCellSubstituteTextEditor(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .IsSubstituteTextEditor
        End With
    End Function
#End Region

#Region "結果セル"
    ''' <summary>
    ''' 結果セルフラグを設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Status">ステータス</param>
    ''' <remarks></remarks>
    Public Sub SetResultCell(ByVal CellPos As Position, ByVal Status As Boolean)
        ' Setting True on a cell that is already a result cell returns at once, which keeps a
        ' second overwrite item from being added; setting False always runs.
        If IsResultCell(CellPos) = Status And Status = True Then
            Exit Sub
        End If
        ' Editing is ended before the editor changes and restarted after the recolor.
        m_MySheet.KeyAction(KeyAction.EndEdit)
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' The menu is rebuilt when none exists, and on False, because a rebuilt menu has no
            ' overwrite item; on True with an existing menu, the item is added to that menu.
            If .MyContext Is Nothing Or Status = False Then
                SetJalnorexContextMenu(CellPos)
            End If
            If Status Then
                ' The overwrite item and a separator go at the top, at indexes 0 and 1; the item
                ' is enabled only if the cell allows overwrite.
                .OverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
                .OverWriteMenu.Enabled = .UseOverWrite
                .MyContext.MenuItems.Add(0, .OverWriteMenu)
                .MyContext.MenuItems.Add(1, New System.Windows.Forms.MenuItem("-"))
            End If
            ' Only text, number and mask editors get the menu and the read-only flag here. On True
            ' the editor becomes read-only; SetCellWriteOnly and SetCellUseOverWrite change that
            ' later.
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As New Editors.TextEditor
                    MyEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.ContextMenu = .MyContext
                    MyEditor.ReadOnly = Status
                    MyCell.Editor = MyEditor
                Case "NumberEditor"
                    Dim MyEditor As New Editors.NumberEditor
                    MyEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.ContextMenu = .MyContext
                    MyEditor.ReadOnly = Status
                    MyCell.Editor = MyEditor
                Case "MaskEditor"
                    Dim MyEditor As New Editors.MaskEditor
                    MyEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.ContextMenu = .MyContext
                    MyEditor.ReadOnly = Status
                    MyCell.Editor = MyEditor
            End Select
            ' The flag is set after the editor changes; clearing the result state also clears any
            ' overwrite state and recomputes LastEvent.
            .IsResultCell = Status
            If Not Status Then
                ClearCellStatus(m_ManageTable(CellPos.Column, CellPos.Row), ConstEventOverWrite)
            End If
        End With
        ' With no other event, SetCellColorByManager paints a result cell that allows overwrite in
        ' the sheet's UseOverWrite colors.
        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(KeyAction.BeginEdit)
    End Sub

    ''' <summary>
    ''' 結果セルならTrue
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsResultCell(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .IsResultCell
        End With
    End Function

    ''' <summary>
    ''' 結果セルの上書きモードを設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Value">設定値</param>
    ''' <remarks></remarks>
    Public Sub SetCellWriteOnly(ByVal CellPos As Position, ByVal Value As Boolean)
        ' Switches a result cell between read-only and writable. Callers need SetResultCell with
        ' True first, because OverWriteMenu is created only there and is Nothing before.
        m_MySheet.KeyAction(KeyAction.EndEdit)
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' An unchanged value means no recolor and no OverWriteCheckedChange call, but editing
            ' is still resumed because it was ended above.
            If .IsOverWrite = Value Then
                m_MySheet.KeyAction(KeyAction.BeginEdit)
                Exit Sub
            End If
            If Value Then
                .IsOverWrite = True
                ' A focused cell keeps LastEvent Focus and stays in the focus colors; once it is
                ' left, ClearCellStatus picks OverWrite unless the cell is also in error.
                If .LastEvent <> ConstEventFocus Then
                    .LastEvent = ConstEventOverWrite
                End If
            Else
                ClearCellStatus(m_ManageTable(CellPos.Column, CellPos.Row), ConstEventOverWrite)
            End If
            ' Overwrite on makes the editor writable and overwrite off makes it read-only again,
            ' for text, number and mask editors only.
            Select Case MyCell.Editor.GetType.Name
                Case "TextEditor"
                    Dim MyEditor As Editors.TextEditor
                    MyEditor = CType(MyCell.Editor, Editors.TextEditor)
                    MyEditor.ReadOnly = Not Value
                    MyCell.Editor = MyEditor
                Case "NumberEditor"
                    Dim MyEditor As Editors.NumberEditor
                    MyEditor = CType(MyCell.Editor, Editors.NumberEditor)
                    MyEditor.ReadOnly = Not Value
                    MyCell.Editor = MyEditor
                Case "MaskEditor"
                    Dim MyEditor As Editors.MaskEditor
                    MyEditor = CType(MyCell.Editor, Editors.MaskEditor)
                    MyEditor.ReadOnly = Not Value
                    MyCell.Editor = MyEditor
            End Select
            ' The check mark follows the new state, which is what OverWriteMenu_Click reads on the
            ' next click.
            .OverWriteMenu.Checked = Value
        End With
        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(KeyAction.BeginEdit)
        ' The sheet is told of the change only after the state, colors and edit mode are settled.
        m_MySheet.OverWriteCheckedChange(CellPos)
    End Sub

    ''' <summary>
    ''' 結果セルの上書きモードを取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCellWriteOnly(ByVal CellPos As Position) As Boolean
        ' Returns the stored flag, not the editor's ReadOnly, which SetCellUseOverWrite can change
        ' separately.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .IsOverWrite
        End With
    End Function

#Region "結果セルの上書き許可"
    ''' <summary>
    ''' 上書き許可を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Usable">設定値</param>
    ''' <remarks></remarks>
    Public Sub SetCellUseOverWrite(ByVal CellPos As Position, ByVal Usable As Boolean)
        ' For a result cell, the editor is read-only exactly when Usable is True and overwrite is
        ' off. Example: Usable True with overwrite off gives read-only; Usable True with overwrite
        ' on gives writable; Usable False gives ReadOnly False whatever the overwrite state.
        m_MySheet.KeyAction(KeyAction.EndEdit)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            If .IsResultCell Then
                .OverWriteMenu.Enabled = Usable
                Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
                Select Case MyCell.Editor.GetType.Name
                    Case "TextEditor"
                        Dim MyEditor As Editors.TextEditor
                        MyEditor = CType(MyCell.Editor, Editors.TextEditor)
                        MyEditor.ReadOnly = Usable AndAlso Not .IsOverWrite
                        MyCell.Editor = MyEditor
                    Case "NumberEditor"
                        Dim MyEditor As Editors.NumberEditor
                        MyEditor = CType(MyCell.Editor, Editors.NumberEditor)
                        MyEditor.ReadOnly = Usable AndAlso Not .IsOverWrite
                        MyCell.Editor = MyEditor
                    Case "MaskEditor"
                        Dim MyEditor As Editors.MaskEditor
                        MyEditor = CType(MyCell.Editor, Editors.MaskEditor)
                        MyEditor.ReadOnly = Usable AndAlso Not .IsOverWrite
                        MyCell.Editor = MyEditor
                End Select
            End If
            ' The flag is stored for any cell, result or not. SetResultCell later uses it to
            ' enable the overwrite item, and SetCellColorByManager uses it to choose the overwrite
            ' colors.
            .UseOverWrite = Usable
        End With
        SetCellColorByManager(CellPos)
        m_MySheet.KeyAction(KeyAction.BeginEdit)
    End Sub

    ''' <summary>
    ''' 上書き許可を取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCellUseOverWrite(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .UseOverWrite
        End With
    End Function
#End Region
#End Region

#Region "コンテキストメニューのリセット"
    ''' <summary>
    ''' コンテキストメニュー設定
    ''' </summary>
    ''' <param name="MyMenu">対象のメニュー</param>
    ''' <param name="MyCell">対象のセル</param>
    ''' <remarks></remarks>
    Private Sub SetContextMenu(ByVal MyMenu As ContextMenu, ByVal MyCell As Cell)
        ' Attaches the menu to the cell's editor by exact type name; other editors, such as label
        ' or image editors, get no menu from here.
        Select Case MyCell.Editor.GetType.Name
            Case "TextEditor"
                Dim MyEditor As New Editors.TextEditor
                MyEditor = CType(MyCell.Editor, Editors.TextEditor)
                MyEditor.ContextMenu = MyMenu
                MyCell.Editor = MyEditor
            Case "NumberEditor"
                Dim MyEditor As New Editors.NumberEditor
                MyEditor = CType(MyCell.Editor, Editors.NumberEditor)
                MyEditor.ContextMenu = MyMenu
                MyCell.Editor = MyEditor
            Case "ComboBoxEditor"
                Dim MyEditor As New Editors.ComboBoxEditor
                MyEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                MyEditor.ContextMenu = MyMenu
                MyCell.Editor = MyEditor
            Case "SuperiorComboEditor"
                Dim MyEditor As New Editors.SuperiorComboEditor
                MyEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                MyEditor.ContextMenu = MyMenu
                MyCell.Editor = MyEditor
            Case "DateEditor"
                Dim MyEditor As New Editors.DateEditor
                MyEditor = CType(MyCell.Editor, Editors.DateEditor)
                MyEditor.ContextMenu = MyMenu
                MyCell.Editor = MyEditor
            Case "MaskEditor"
                Dim MyEditor As New Editors.MaskEditor
                MyEditor = CType(MyCell.Editor, Editors.MaskEditor)
                MyEditor.ContextMenu = MyMenu
                MyCell.Editor = MyEditor
        End Select
    End Sub

    ''' <summary>
    ''' コンテキストメニューを作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetJalnorexContextMenu()
        ' Builds menus for every cell of the sheet by calling the per-cell overload for each
        ' position.
        Dim i, j As Integer
        For i = 0 To m_MySheet.MaxColumns - 1
            For j = 0 To m_MySheet.MaxRows - 1
                SetJalnorexContextMenu(New Position(i, j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' 指定セルのコンテキストメニューを作成する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Private Sub SetJalnorexContextMenu(ByVal CellPos As Position)
        ' Creates a new set of items on each call; because the entry's menu fields are WithEvents,
        ' assigning them moves the Handles wiring to the new items. OverWriteMenu is not recreated
        ' here, so a rebuilt menu has no overwrite item until SetResultCell adds one.
        Dim EditorType As String

        With m_ManageTable(CellPos.Column, CellPos.Row)
            EditorType = m_MySheet(CellPos.Column, CellPos.Row).Editor.GetType.Name
            '新しいメニューを作成
            .LeftMenu = New System.Windows.Forms.MenuItem("左寄せ")
            ' The alignment items start disabled; callers enable them per cell through
            ' SetMenuLeftEnabled, SetMenuRightEnabled and SetMenuCenterEnabled.
            .LeftMenu.Enabled = False
            .RightMenu = New System.Windows.Forms.MenuItem("右寄せ")
            .RightMenu.Enabled = False
            .CenterMenu = New System.Windows.Forms.MenuItem("中央寄せ")
            .CenterMenu.Enabled = False
            ' The equalize item exists only for text and mask editors; for any other editor type
            ' the field keeps its previous value, which is Nothing for a fresh entry.
            If EditorType = "TextEditor" OrElse EditorType = "MaskEditor" Then
                .EqualizeMenu = New System.Windows.Forms.MenuItem("均等割り")
                .EqualizeMenu.Enabled = False
            End If
            .UndoMenu = New System.Windows.Forms.MenuItem("元に戻す(&U)")
            .CutMenu = New System.Windows.Forms.MenuItem("切り取り(&T)")
            .CopyMenu = New System.Windows.Forms.MenuItem("コピー(&C)")
            .PasteMenu = New System.Windows.Forms.MenuItem("貼り付け(&P)")
            .SelectAllMenu = New System.Windows.Forms.MenuItem("すべて選択(&A)")
            .HelpMenu = New System.Windows.Forms.MenuItem("項目ヘルプ")

            ' The item order is: the three alignment items; for text and mask editors, a separator
            ' and the equalize item; then groups for undo, cut/copy/paste, select-all and help,
            ' each preceded by a separator.
            .MyContext = New ContextMenu
            .MyContext.MenuItems.Add(.LeftMenu)
            .MyContext.MenuItems.Add(.RightMenu)
            .MyContext.MenuItems.Add(.CenterMenu)
            If EditorType = "TextEditor" OrElse EditorType = "MaskEditor" Then
                .MyContext.MenuItems.Add("-")
                .MyContext.MenuItems.Add(.EqualizeMenu)
            End If
            .MyContext.MenuItems.Add("-")
            .MyContext.MenuItems.Add(.UndoMenu)
            .MyContext.MenuItems.Add("-")
            .MyContext.MenuItems.Add(.CutMenu)
            .MyContext.MenuItems.Add(.CopyMenu)
            .MyContext.MenuItems.Add(.PasteMenu)
            .MyContext.MenuItems.Add("-")
            .MyContext.MenuItems.Add(.SelectAllMenu)
            .MyContext.MenuItems.Add("-")
            .MyContext.MenuItems.Add(.HelpMenu)
        End With
        ' The finished menu goes to the editor, which is where Popup and the click handlers find
        ' it.
        SetContextMenu(m_ManageTable(CellPos.Column, CellPos.Row).MyContext, m_MySheet(CellPos.Column, CellPos.Row))
    End Sub
#End Region

#Region "コンテキストメニュー状態設定用メソッド"
#Region "左寄せ"
    ''' <summary>
    ''' 左寄せ設定メニューの使用可否をセット
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Enabled">状態</param>
    ''' <remarks></remarks>
    Public Sub SetMenuLeftEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' These setters index the entry's items directly, so the menus must already exist;
            ' before SetJalnorexContextMenu has run for the position they fail.
            .LeftMenu.Enabled = Enabled
        End With
    End Sub
#End Region

#Region "右寄せ"
    ''' <summary>
    ''' 右寄せ設定メニューの使用可否をセット
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Enabled">状態</param>
    ''' <remarks></remarks>
    Public Sub SetMenuRightEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .RightMenu.Enabled = Enabled
        End With
    End Sub
#End Region

#Region "中央寄せ"
    ''' <summary>
    ''' 中央寄せ設定メニューの使用可否をセット
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Enabled">状態</param>
    ''' <remarks></remarks>
    Public Sub SetMenuCenterEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .CenterMenu.Enabled = Enabled
        End With
    End Sub
#End Region

#Region "均等割り"
    ''' <summary>
    ''' 均等割り設定メニューの使用可否をセット
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Enabled">状態</param>
    ''' <remarks></remarks>
    Public Sub SetMenuEqualizeEnabled(ByVal CellPos As Position, ByVal Enabled As Boolean)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' Unlike the other setters, this one ignores cells that have no equalize item.
            If .EqualizeMenu IsNot Nothing Then
                .EqualizeMenu.Enabled = Enabled
            End If
        End With
    End Sub
#End Region

#Region "GET-プロパティ"
#Region "左寄せ"
    ''' <summary>
    ''' 指定されたセルの左寄せメニューの使用可否を取得します。
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns>使用可否</returns>
    ''' <remarks></remarks>
    Public Function GetMenuLeftEnabled(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .LeftMenu.Enabled
        End With
    End Function
#End Region

#Region "右寄せ"
    ''' <summary>
    ''' 指定されたセルの右寄せメニューの使用可否を取得します。
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns>使用可否</returns>
    ''' <remarks></remarks>
    Public Function GetMenuRightEnabled(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .RightMenu.Enabled
        End With
    End Function
#End Region

#Region "中央寄せ"
    ''' <summary>
    ''' 指定されたセルの中央寄せメニューの使用可否を取得します。
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns>使用可否</returns>
    ''' <remarks></remarks>
    Public Function GetMenuCenterEnabled(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            Return .CenterMenu.Enabled
        End With
    End Function
#End Region

#Region "均等割り"
    ''' <summary>
    ''' 指定されたセルの均等割りメニューの使用可否を取得します。
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns>使用可否</returns>
    ''' <remarks></remarks>
    Public Function GetMenuEqualizeEnabled(ByVal CellPos As Position) As Boolean
        With m_ManageTable(CellPos.Column, CellPos.Row)
            ' Unlike SetMenuEqualizeEnabled, this getter has no Nothing check, so it expects a
            ' text or mask cell whose menu has been built.
            Return .EqualizeMenu.Enabled
        End With
    End Function
#End Region
#End Region
#End Region

#Region "コンテキストメニュー破棄"
    ''' <summary>
    ''' コンテキストメニューの破棄
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Private Sub DisposeContextMenu(ByVal CellPos As Position)
        ' Disposes the menu and each item it finds; the fields keep the disposed objects until
        ' SetJalnorexContextMenu replaces them. OverWriteMenu is not among the fields disposed
        ' here.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            If .MyContext IsNot Nothing Then .MyContext.Dispose()
            If .LeftMenu IsNot Nothing Then .LeftMenu.Dispose()
            If .RightMenu IsNot Nothing Then .RightMenu.Dispose()
            If .CenterMenu IsNot Nothing Then .CenterMenu.Dispose()
            If .EqualizeMenu IsNot Nothing Then .EqualizeMenu.Dispose()
            If .UndoMenu IsNot Nothing Then .UndoMenu.Dispose()
            If .CutMenu IsNot Nothing Then .CutMenu.Dispose()
            If .CopyMenu IsNot Nothing Then .CopyMenu.Dispose()
            If .PasteMenu IsNot Nothing Then .PasteMenu.Dispose()
            If .SelectAllMenu IsNot Nothing Then .SelectAllMenu.Dispose()
            If .HelpMenu IsNot Nothing Then .HelpMenu.Dispose()
        End With
    End Sub
#End Region

#Region "セル表示状態設定"
    ''' <summary>
    ''' セルの色を再設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshCellColor()
        ' Recolors every cell of the sheet from its entry, so the table must match the sheet's
        ' size when this runs.
        Dim i, j As Integer
        For i = 0 To m_MySheet.MaxColumns - 1
            For j = 0 To m_MySheet.MaxRows - 1
                SetCellColorByManager(New Position(i, j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' 現在の状態に応じたセルの表示設定を行う
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <remarks></remarks>
    Private Sub SetCellColorByManager(ByVal CellPos As Position)
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim MyCellData As CellManager

        MyCellData = m_ManageTable(CellPos.Column, CellPos.Row)
        With MyCell
            ' Colors come only from LastEvent; a value outside the four known ones leaves the
            ' cell's colors unchanged.
            Select Case MyCellData.LastEvent
                Case ConstEventFocus
                    ' With alternating row colors, even row indexes take the Odd focus colors and
                    ' odd indexes the Even ones, matching InitSheet, where pattern entry 0 is
                    ' OddBackColor. Example: row 0 uses OddFocusBackColor and row 1 uses
                    ' EvenFocusBackColor.
                    If Not m_MySheet.AlterLineColor Then
                        .BackColor = m_MySheet.FocusBackColor
                        .ForeColor = m_MySheet.FocusForeColor
                    Else
                        If (CellPos.Row Mod 2) = 0 Then
                            .BackColor = m_MySheet.OddFocusBackColor
                            .ForeColor = m_MySheet.OddFocusForeColor
                        Else
                            .BackColor = m_MySheet.EvenFocusBackColor
                            .ForeColor = m_MySheet.EvenFocusForeColor
                        End If
                    End If
                Case ConstEventError
                    ' An error cell gets a fixed background built from constants and white text,
                    ' regardless of the sheet's color settings.
                    .BackColor = Color.FromArgb(&HFF, &H30, &H30)
                    .ForeColor = Color.White
                Case ConstEventOverWrite
                    ' An overwrite cell uses the sheet's overwrite colors only while overwrite is
                    ' allowed; otherwise it falls back to its base colors.
                    If MyCellData.UseOverWrite Then
                        .BackColor = m_MySheet.OverWriteBackColor
                        .ForeColor = m_MySheet.OverWriteForeColor
                    Else
                        .BackColor = MyCellData.BasicBackColor
                        .ForeColor = MyCellData.BasicForeColor
                    End If
                Case ""
                    ' A cell with no event shows the UseOverWrite colors when it is a result cell
                    ' that allows overwrite; every other such cell shows its base colors.
                    If MyCellData.IsResultCell And MyCellData.UseOverWrite Then
                        .BackColor = m_MySheet.UseOverWriteBackColor
                        .ForeColor = m_MySheet.UseOverWriteForeColor
                    Else
                        .BackColor = MyCellData.BasicBackColor
                        .ForeColor = MyCellData.BasicForeColor
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' 指定されたセルが代替色を使っているかを判定する
    ''' </summary>
    ''' <param name="CellPos">対象のセルの位置</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsAlternateColor(ByVal CellPos As Position) As Boolean
        ' A cell whose BackColor equals the sheet's BackColor counts as following the row color
        ' pattern; SetInitCellData uses this to decide whether to store fixed base colors.
        Return m_MySheet(CellPos.Column, CellPos.Row).BackColor.Equals(m_MySheet.BackColor)
    End Function

#Region "基本背景色"
    ''' <summary>
    ''' 基本背景色を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="BackColor">設定する背景色</param>
    ''' <remarks></remarks>
    Public Sub SetCellBackColor(ByVal CellPos As Position, ByVal BackColor As Color)
        ' The base color is stored and painted at once, even over a focus or error color; the next
        ' SetCellColorByManager for the cell repaints it according to its state.
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .BasicBackColor = BackColor
            m_MySheet(CellPos.Column, CellPos.Row).BackColor = BackColor
        End With
    End Sub
#End Region

#Region "基本文字色"
    ''' <summary>
    ''' 基本文字色を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="ForeColor">設定する文字色</param>
    ''' <remarks></remarks>
    Public Sub SetCellForeColor(ByVal CellPos As Position, ByVal ForeColor As Color)
        With m_ManageTable(CellPos.Column, CellPos.Row)
            .BasicForeColor = ForeColor
            m_MySheet(CellPos.Column, CellPos.Row).ForeColor = ForeColor
        End With
    End Sub
#End Region
#End Region

#Region "セルエディタの初期表示"
    ''' <summary>
    ''' セルエディタの初期表示を行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitSheet()
        ' Rebuilds the whole table, with every cell's menu and editor settings, while redraw is
        ' suspended.
        Dim RedrawTemp As Boolean
        Dim i, j As Integer
        Dim FocusControl As TextBox              '20070827 Add

        RedrawTemp = m_MySheet.Redraw
        ' Redraw is turned off only if it was on, and it is restored at the end only in that case.
        If RedrawTemp Then
            m_MySheet.Redraw = False
        End If

        ' The sheet colors rows from a two-entry pattern. Without alternating colors both entries
        ' are the sheet's BackColor, which is the color IsAlternateColor compares against in
        ' SetInitCellData.
        Dim colorPatterns() As Color = New Color(1) {}
        If m_MySheet.AlterLineColor Then
            colorPatterns(0) = m_MySheet.OddBackColor
            colorPatterns(1) = m_MySheet.EvenBackColor
        Else
            colorPatterns(0) = m_MySheet.BackColor
            colorPatterns(1) = m_MySheet.BackColor
        End If
        m_MySheet.AlternateColor = AlternateColor.Row
        m_MySheet.RowColorPattern = colorPatterns

        '-------------------------------------------------------------------
        '20070827 Add
        '初期表示をする前にフォーカスがあるコントロールを強制的にフォーカスアウト
        FocusControl = Nothing
        ' The temporary TextBox is zero-sized but visible so it can take focus.
        If m_MySheet.Focused = True And m_MySheet.FindForm IsNot Nothing Then
            FocusControl = New TextBox
            FocusControl.Height = 0
            FocusControl.Width = 0
            FocusControl.Visible = True
            m_MySheet.FindForm.Controls.Add(FocusControl)
            FocusControl.Focus()
        End If
        '-------------------------------------------------------------------

        If m_MySheet.ActivePosition.Row > -1 And If(m_ManageTable Is Nothing OrElse m_ManageTable.Length <= 0, 0, 1) = 1 Then
            ' The active cell is left while the old table still exists, so its tip is closed and
            ' its focus state cleared before the table is discarded.
            CellLeaved(m_MySheet.ActivePosition)
        End If

        ' Old menus are disposed before the entries holding them are dropped.
        If m_ManageTable IsNot Nothing Then
            For j = 0 To UBound(m_ManageTable, 2)
                For i = 0 To UBound(m_ManageTable, 1)
                    DisposeContextMenu(New Position(i, j))
                Next
            Next
        End If

        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)

        ' For each cell the order is: new entry, colors from it, menus, then editor settings.
        ' DisposeContextMenu on a fresh entry finds every menu field Nothing.
        For j = 0 To m_MySheet.MaxRows - 1
            For i = 0 To m_MySheet.MaxColumns - 1
                Dim pos As New Position(i, j)
                m_ManageTable(i, j) = SetInitCellData(pos)
                SetCellColorByManager(pos)
                DisposeContextMenu(pos)
                SetJalnorexContextMenu(pos)
                SetCellEditorFormat(pos)
            Next
        Next

        '-------------------------------------------------------------------
        '20070827 Add
        If FocusControl IsNot Nothing Then
            ' Focus goes back to the sheet before the TextBox is disposed.
            m_MySheet.Focus()
            FocusControl.Dispose()
            FocusControl = Nothing
        End If
        ' With the sheet focused and a cell active, the active entry is marked focused again and
        ' its tip, if any, is shown; the earlier CellLeaved had undone both.
        If m_MySheet.Focused = True And m_MySheet.ActivePosition.Row <> -1 Then
            CellEntered(m_MySheet.ActivePosition)
        End If
        '-------------------------------------------------------------------

        '各セル共通設定の変更
        SetFuncKey()

        If RedrawTemp Then
            m_MySheet.Redraw = RedrawTemp
        End If
    End Sub

    ''' <summary>
    ''' エディタタイプに応じた書式の設定をする
    ''' </summary>
    ''' <param name="CellPos"></param>
    ''' <remarks></remarks>
    Private Sub SetCellEditorFormat(ByVal CellPos As Position)
        ' Adjusts the cell's editor by exact type name and assigns it back to the cell. Mask,
        ' number and date editors stop spinning on keys; number and date editors get a spin
        ' increment of 0; date editors get a fixed default value. The other listed types are
        ' reassigned unchanged.
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim EditorType As String

        EditorType = MyCell.Editor.GetType.Name

        Select Case EditorType
            Case "TextEditor"
                Dim CellEditor As Editors.TextEditor

                CellEditor = CType(MyCell.Editor, Editors.TextEditor)
                MyCell.Editor = CellEditor
            Case "MaskEditor"
                Dim CellEditor As Editors.MaskEditor

                CellEditor = CType(MyCell.Editor, Editors.MaskEditor)
                CellEditor.SpinOnKeys = False
                MyCell.Editor = CellEditor
            Case "NumberEditor"
                Dim CellEditor As Editors.NumberEditor

                CellEditor = CType(MyCell.Editor, Editors.NumberEditor)
                CellEditor.SpinOnKeys = False
                CellEditor.SpinIncrement = 0
                MyCell.Editor = CellEditor
            Case "ComboBoxEditor"
                Dim CellEditor As Editors.ComboBoxEditor

                CellEditor = CType(MyCell.Editor, Editors.ComboBoxEditor)
                MyCell.Editor = CellEditor
            Case "SuperiorComboEditor"
                Dim CellEditor As Editors.SuperiorComboEditor

                CellEditor = CType(MyCell.Editor, Editors.SuperiorComboEditor)
                MyCell.Editor = CellEditor
            Case "DateEditor"
                Dim CellEditor As Editors.DateEditor

                CellEditor = CType(MyCell.Editor, Editors.DateEditor)
                CellEditor.SpinOnKeys = False
                CellEditor.SpinIncrement = 0
                CellEditor.DefaultValue = New Date(2000, 1, 1, 0, 0, 0)
                CellEditor.UseDefaultValue = True
                MyCell.Editor = CellEditor
        End Select
    End Sub

#Region "オリジナルショートカット"
    ''' <summary>
    ''' 各セル共通のショートカットキーの設定をする
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SetFuncKey()
        ' Each shortcut is removed only when the sheet's matching InvaridF2, InvaridF4 or
        ' InvaridF5 flag is set; nothing here adds a shortcut back.
        If m_MySheet.InvaridF2 Then
            m_MySheet.ShortCuts.Remove(System.Windows.Forms.Keys.F2)
        End If
        If m_MySheet.InvaridF4 Then
            m_MySheet.ShortCuts.Remove(System.Windows.Forms.Keys.F4)
        End If
        If m_MySheet.InvaridF5 Then
            m_MySheet.ShortCuts.Remove(System.Windows.Forms.Keys.F5)
        End If
    End Sub
#End Region

#End Region

#Region "オンラインマニュアル関連"
    ''' <summary>
    ''' オンラインマニュアルの表示
    ''' </summary>
    ''' <param name="CellPos">選択されているセルの位置</param>
    ''' <remarks></remarks>
    Public Overridable Sub OnDisplayHelp(ByVal CellPos As Position)
        ' Acts only while HelpController is in item help mode. The help ID is the sheet name
        ' followed by the one-based column number, so for a sheet named "S" and column index 2 the
        ' ID is "S3".
        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelpForGrid(CType(m_MySheet.FindForm, FormBase), m_MySheet.Name & (CellPos.Column + 1).ToString())
        End If
    End Sub

    Public Sub ShowCellHelp(ByVal HelpID As String)
        ' The cast expects the sheet to sit on a FormBase; on a form of another type it raises
        ' InvalidCastException.
        HelpController.Instance.ShowItemHelpForGrid(CType(m_MySheet.FindForm, FormBase), HelpID)
    End Sub

    ''' <summary>
    ''' 自動ヘルプ（基本フォームより）の表示
    ''' '0:シートごと、1:列ごと、2:行ごと
    ''' </summary>
    ''' <param name="CellPos">選択されているセルの位置</param>
    ''' <remarks></remarks>
    Public Sub ShowAutoHelp(ByVal CellPos As Position)

        ' The help ID depends on HelpKind, and unlike OnDisplayHelp the column and row numbers are
        ' zero-based. Example: for sheet "S" at column 2, row 5, EachSheet gives "S", EachColumn
        ' gives "S_Col2" and EachRow gives "S_Row5"; any other HelpKind shows nothing.
        If m_MySheet.HelpKind = FwkConst.SheetHelpKind.EachSheet Then    'シートごと
            Call ShowCellHelp(m_MySheet.Name)

        ElseIf m_MySheet.HelpKind = FwkConst.SheetHelpKind.EachColumn Then    '列ごと
            Call ShowCellHelp(m_MySheet.Name & "_Col" & CellPos.Column)

        ElseIf m_MySheet.HelpKind = FwkConst.SheetHelpKind.EachRow Then    '行ごと
            Call ShowCellHelp(m_MySheet.Name & "_Row" & CellPos.Row)

        End If
    End Sub
#End Region

#Region "マウス関連"
    ''' <summary>
    ''' マウス座標に位置するセルを取得
    ''' </summary>
    ''' <param name="e">対象のマウスイベント情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClickedCell(ByVal e As MouseEventArgs) As Position
        ' Scans every cell column by column and returns the first whose rectangle contains the
        ' mouse point, or (-1, -1) when none does; the cost grows with columns times rows.
        Dim CurrentPos As Position

        For i As Integer = 0 To m_MySheet.MaxColumns - 1
            For j As Integer = 0 To m_MySheet.MaxRows - 1
                CurrentPos = New Position(i, j)
                If m_MySheet.PositionToRectangle(CurrentPos).Contains(e.X, e.Y) Then
                    Return CurrentPos
                End If
            Next
        Next
        Return New Position(-1, -1)
    End Function
#End Region


#Region "カーソルコントロール系のメソッド"
    ''' <summary>
    ''' 指定された座標から次のセル座標を取得
    ''' </summary>
    ''' <param name="NowPos">指定座標</param>
    ''' <param name="MoveDirect">移動方向</param>
    ''' <param name="IsFoward">検知方向</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNextCellPosition(ByVal NowPos As Position, ByVal MoveDirect As JalnorexSheet.Direction, ByVal IsFoward As Boolean) As Position

        ' An empty start position means entering from outside: moving forward starts at the first
        ' cell, and moving backward starts at the last.
        If NowPos.IsEmpty Then
            If IsFoward Then
                GetNextCellPosition = New Position(0, 0)
            Else
                GetNextCellPosition = New Position(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
            End If
        Else
            ' Going back from the first cell either leaves the sheet for the previous control,
            ' returning Position.Empty so OnKeyDown does not move, or wraps to the last cell.
            If NowPos.Column = 0 And NowPos.Row = 0 And Not IsFoward Then
                Dim pos As JalnorexSheet.LastCellEnter = m_MySheet.LastEnter
                Select Case pos
                    Case JalnorexSheet.LastCellEnter.NextControl
                        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                        Return Position.Empty
                    Case Else
                        GetNextCellPosition = New Position(m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 1)
                End Select
            ElseIf NowPos.Column = m_MySheet.MaxColumns - 1 And NowPos.Row = m_MySheet.MaxRows - 1 And IsFoward Then
                ' Going forward from the last cell follows LastEnter: AddLine appends a row and
                ' moves into it, NextControl leaves the sheet and returns Position.Empty, and
                ' TopCell wraps to the first cell.
                Select Case m_MySheet.LastEnter
                    Case JalnorexSheet.LastCellEnter.AddLine
                        AddLine()
                        ' After AddLine, MaxRows already counts the new row, so MaxRows - 1 is
                        ' that row: column 0 when moving across, the same column when moving down.
                        If MoveDirect = JalnorexSheet.Direction.Horizontal Then
                            GetNextCellPosition = New Position(0, m_MySheet.MaxRows - 1)
                        Else
                            GetNextCellPosition = New Position(NowPos.Column, m_MySheet.MaxRows - 1)
                        End If
                    Case JalnorexSheet.LastCellEnter.NextControl
                        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                        Return Position.Empty
                    Case JalnorexSheet.LastCellEnter.TopCell
                        GetNextCellPosition = New Position(0, 0)
                End Select
            ElseIf MoveDirect = JalnorexSheet.Direction.Horizontal Then
                ' Horizontal moves wrap at row ends. Example: in a 3-column sheet, forward from
                ' (2, 0) gives (0, 1), and backward from (0, 1) gives (2, 0).
                If IsFoward Then
                    If NowPos.Column >= m_MySheet.MaxColumns - 1 Then
                        GetNextCellPosition = New Position(0, NowPos.Row + 1)
                    Else
                        GetNextCellPosition = New Position(NowPos.Column + 1, NowPos.Row)
                    End If
                Else
                    If NowPos.Column <= 0 Then
                        GetNextCellPosition = New Position(m_MySheet.MaxColumns - 1, NowPos.Row - 1)
                    Else
                        GetNextCellPosition = New Position(NowPos.Column - 1, NowPos.Row)
                    End If
                End If
            Else
                ' Vertical moves wrap at column ends. Example: in a 4-row sheet, forward from (1,
                ' 3) gives (2, 0), and backward from (2, 0) gives (1, 3).
                If IsFoward Then
                    If NowPos.Row >= m_MySheet.MaxRows - 1 Then
                        GetNextCellPosition = New Position(NowPos.Column + 1, 0)
                    Else
                        GetNextCellPosition = New Position(NowPos.Column, NowPos.Row + 1)
                    End If
                Else
                    If NowPos.Row <= 0 Then
                        GetNextCellPosition = New Position(NowPos.Column - 1, m_MySheet.MaxRows - 1)
                    Else
                        GetNextCellPosition = New Position(NowPos.Column, NowPos.Row - 1)
                    End If
                End If
            End If
            'ラベルエディタ・リンクラベルエディタ・ImageEditor・ProgeressBarエディタはスルーする

        End If
        ' GetNextCellPosition here is the function's return variable, not a call; the only
        ' recursion is on the skip line below.
        Dim myCell As Cell = m_MySheet(GetNextCellPosition.Column, GetNextCellPosition.Row)

        Dim editorName As String = myCell.Editor.GetType().Name
        ' A target that cannot be activated, is disabled, sits in a hidden row or column, or uses
        ' a label, link label, image or progress bar editor is skipped by searching again from it
        ' in the same direction. Example: if (0, 1) holds a label editor, forward horizontal
        ' movement from (2, 0) in a 3-column sheet lands on (1, 1), if that cell qualifies.
        If Not myCell.CanActivate Or Not myCell.Enabled Or m_MySheet.Rows(GetNextCellPosition.Row).Hidden Or m_MySheet.Columns(GetNextCellPosition.Column).Hidden Or editorName = "LabelEditor" Or editorName = "LinkLabelEditor" Or editorName = "ImageEditor" Or editorName = "ProgressBarEditor" Then
            GetNextCellPosition = GetNextCellPosition(GetNextCellPosition, MoveDirect, IsFoward)
        End If
    End Function

    ''' <summary>シート中にアクティブセルがあるか判定する</summary>
    Private Function IsExistActiveCell() As Boolean

        ' Returns True as soon as any cell can be activated, scanning column by column.
        For intColumn As Integer = 0 To m_MySheet.MaxColumns - 1
            For intRow As Integer = 0 To m_MySheet.MaxRows - 1
                If m_MySheet(intColumn, intRow).CanActivate Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
#End Region

#Region "行の操作"
    ''' <summary>
    ''' 行を追加する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddLine()
        ' Appends one row at the bottom, formatted like the previous last row, and extends the
        ' table through RowAdded.
        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        m_MySheet.MaxRows += 1
        ' With only the new row, there is no row above to copy formats from.
        If m_MySheet.MaxRows > 1 Then
            m_MySheet.Copy(New Range(0, m_MySheet.MaxRows - 2, m_MySheet.MaxColumns - 1, m_MySheet.MaxRows - 2), New Position(0, m_MySheet.MaxRows - 1), DataTransferMode.Formats)
        End If
        ' RowAdded must follow the MaxRows change, because it sizes the new table from the sheet.
        RowAdded()
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 行を挿入する  (行は最大1行)
    ''' </summary>
    ''' <param name="RowIndex">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub InsertLine(ByVal RowIndex As Integer)
        ' Indexes are checked against the current row count, so a row cannot be inserted after the
        ' last one; AddLine does that.
        If RowIndex < 0 Or RowIndex >= m_MySheet.MaxRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        ' The sheet inserts first, and RowInserted then shifts the table and fills one new entry
        ' at RowIndex.
        m_MySheet.InsertRow(RowIndex, False)
        RowInserted(RowIndex, 1)
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 行を削除する
    ''' </summary>
    ''' <param name="RowIndex">行インデックス</param>
    ''' <remarks></remarks>
    Public Sub DeleteLine(ByVal RowIndex As Integer)
        If RowIndex < 0 Or RowIndex >= m_MySheet.MaxRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        ' The sheet removes the row first; RowRemoved then drops the matching entry and shifts the
        ' rest up.
        m_MySheet.RemoveRow(RowIndex, False)
        RowRemoved(RowIndex, 1)
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 行をコピーする
    ''' </summary>
    ''' <param name="SourceRow">コピー元の行インデックス</param>
    ''' <param name="TargetRow">コピー先の行インデックス</param>
    ''' <remarks></remarks>
    Public Sub CopyLine(ByVal SourceRow As Integer, ByVal TargetRow As Integer)
        If SourceRow < 0 Or TargetRow < 0 Or _
            SourceRow >= m_MySheet.MaxRows Or TargetRow >= m_MySheet.MaxRows Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        Dim Source As Range = New Range(0, SourceRow, m_MySheet.MaxColumns - 1, SourceRow)
        Dim Target As Position = New Position(0, TargetRow)
        ' The sheet copy carries data and formats. CopyCellManager then copies the state entry for
        ' each column, and each target cell is recolored from its new entry.
        m_MySheet.Copy(Source, Target, DataTransferMode.All)
        For i As Integer = 0 To m_MySheet.MaxColumns - 1
            CopyCellManager(New Position(i, SourceRow), New Position(i, TargetRow))
            SetCellColorByManager(New Position(i, TargetRow))
        Next
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub
#End Region

#Region "列の操作"
    ''' <summary>
    ''' 列を挿入する
    ''' </summary>
    ''' <param name="ColumnIndex">開始列インデックス</param>
    ''' <param name="ColumnCount">列数</param>
    ''' <param name="FormatSourceColumn">書式・幅を取得する列インデックス</param>
    ''' <remarks></remarks>
    Public Sub InsertColumn(ByVal ColumnIndex As Integer, ByVal ColumnCount As Integer, ByVal FormatSourceColumn As Integer)
        If ColumnCount < 1 Then
            'ColumnCount=0とすれば挿入数を動的にする事を可能にするため例外を発生させない
            Return
        End If

        If ColumnIndex < 0 Or ColumnIndex >= m_MySheet.MaxColumns Then
            '列挿入先不正
            Throw New Pap05ArgumentException("シート範囲外の挿入先が指定されました。")
        End If

        ' FormatSourceColumn indexes the sheet as it is before the insert.
        If FormatSourceColumn < 0 Or FormatSourceColumn >= m_MySheet.MaxColumns Then
            '書式取得元不正
            Throw New Pap05ArgumentException("シート範囲外の書式取得元が指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        Dim arEditor(m_MySheet.MaxRows - 1) As Editors.GridEditor
        Dim nWidth As Integer
        Dim editor As Editors.GridEditor
        ' Width and editors are captured before inserting, because the insert shifts every column
        ' at or right of ColumnIndex, including the format source itself. Example: inserting at 1
        ' with source column 3 moves the source to 3 + ColumnCount.
        If FormatSourceColumn > -1 Then
            '書式県が指定されている場合

            nWidth = m_MySheet.Columns(FormatSourceColumn).Width  '書式元の幅を取得

            editor = CType(m_MySheet.Columns(FormatSourceColumn).Editor.Clone(), Editors.GridEditor)  '書式用エディタを複製
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                arEditor(row) = CType(m_MySheet(FormatSourceColumn, row).Editor.Clone(), Editors.GridEditor)  '書式用エディタを複製
            Next
        End If

        ' The two-argument overload ends editing, inserts and shifts the table. It sees Redraw
        ' already False, so it leaves redraw off, and this method restores it at the end.
        InsertColumn(ColumnIndex, ColumnCount)

        If FormatSourceColumn > -1 Then

            ' The captured editors replace those in the inserted cells after ColumnInserted has
            ' already applied editor settings and menus to the editors those cells had before.
            For Count As Integer = ColumnIndex To ColumnIndex + ColumnCount - 1

                m_MySheet.Columns(Count).Editor = editor  '書式設定

                For row As Integer = 0 To m_MySheet.MaxRows - 1
                    m_MySheet(Count, row).Editor = arEditor(row)  '書式設定
                Next
            Next Count

            '幅設定
            For Count As Integer = ColumnIndex To ColumnIndex + ColumnCount - 1

                ' Every inserted column gets the captured width of the format source.
                m_MySheet.Columns(Count).Width = nWidth
            Next Count
        End If

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 列を挿入する
    ''' </summary>
    ''' <param name="ColumnIndex">開始列インデックス</param>
    ''' <param name="ColumnCount">列数</param>
    ''' <remarks></remarks>
    Public Sub InsertColumn(ByVal ColumnIndex As Integer, ByVal ColumnCount As Integer)
        If ColumnCount < 1 Then
            'ColumnCount=0とすれば挿入数を動的にする事を可能にするため例外を発生させない
            Return
        End If

        If ColumnIndex < 0 Or ColumnIndex >= m_MySheet.MaxColumns Then
            '列挿入先不正
            Throw New Pap05ArgumentException("シート範囲外の挿入先が指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        ' Editing is ended, the sheet grows, ColumnInserted shifts the table and builds entries
        ' for the new columns, and then editing resumes.
        m_MySheet.KeyAction(KeyAction.EndEdit)
        m_MySheet.InsertColumn(ColumnIndex, ColumnCount, False)
        ColumnInserted(ColumnIndex, ColumnCount)
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 列を挿入する
    ''' </summary>
    ''' <param name="ColumnIndex">開始列インデックス</param>
    ''' <remarks></remarks>
    Public Sub InsertColumn(ByVal ColumnIndex As Integer)
        ' Inserts one column at ColumnIndex.
        InsertColumn(ColumnIndex, 1)
    End Sub

    ''' <summary>
    ''' 列を追加する
    ''' </summary>
    ''' <param name="ColumnCount">列数</param>
    ''' <param name="FormatSourceColumn">書式・幅を取得する列インデックス</param>
    ''' <remarks></remarks>
    Public Sub AddColumn(ByVal ColumnCount As Integer, ByVal FormatSourceColumn As Integer)
        If ColumnCount < 1 Then
            'ColumnCount=0とすれば挿入数を動的にする事を可能にするため例外を発生させない
            Return
        End If

        If FormatSourceColumn < 0 Or FormatSourceColumn >= m_MySheet.MaxColumns Then
            '書式取得元不正
            Throw New Pap05ArgumentException("シート範囲外の書式取得元が指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        Dim arEditor(m_MySheet.MaxRows - 1) As Editors.GridEditor
        Dim nWidth As Integer
        Dim editor As Editors.GridEditor
        If FormatSourceColumn > -1 Then
            '書式県が指定されている場合

            nWidth = m_MySheet.Columns(FormatSourceColumn).Width  '書式元の幅を取得

            editor = CType(m_MySheet.Columns(FormatSourceColumn).Editor.Clone(), Editors.GridEditor)  '書式用エディタを複製
            For row As Integer = 0 To m_MySheet.MaxRows - 1
                arEditor(row) = CType(m_MySheet(FormatSourceColumn, row).Editor.Clone(), Editors.GridEditor)  '書式用エディタを複製
            Next
        End If

        ' This is the last column index before the add, so the new columns run from ColumnIndex +
        ' 1 to the new last index. Example: with 4 columns and ColumnCount 2, ColumnIndex is 3 and
        ' the new columns are 4 and 5.
        Dim ColumnIndex As Integer = m_MySheet.MaxColumns - 1
        ' The inner overload sees redraw already off, so it leaves it off, and this method
        ' restores it at the end.
        AddColumn(ColumnCount)

        If FormatSourceColumn > -1 Then

            For Count As Integer = ColumnIndex + 1 To m_MySheet.MaxColumns - 1

                m_MySheet.Columns(Count).Editor = editor  '書式設定

                For row As Integer = 0 To m_MySheet.MaxRows - 1
                    m_MySheet(Count, row).Editor = arEditor(row)  '書式設定
                Next
            Next Count

            '幅設定
            For Count As Integer = ColumnIndex + 1 To m_MySheet.MaxColumns - 1

                m_MySheet.Columns(Count).Width = nWidth
            Next Count
        End If

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 列を追加する
    ''' </summary>
    ''' <param name="ColumnCount">列数</param>
    ''' <remarks></remarks>
    Public Sub AddColumn(ByVal ColumnCount As Integer)
        ' Appends ColumnCount columns at the right; unlike the other overloads, it does not reject
        ' counts below 1 itself.
        Dim ColumnIndex As Integer
        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        ColumnIndex = m_MySheet.MaxColumns - 1
        m_MySheet.MaxColumns += ColumnCount
        ' Start is the old column count, so ColumnInserted copies every old entry unchanged and
        ' creates entries only for the appended columns.
        ColumnInserted(ColumnIndex + 1, ColumnCount)
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 列を追加する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddColumn()
        ' Appends one column.
        AddColumn(1)
    End Sub

    ''' <summary>
    ''' 列を削除する
    ''' </summary>
    ''' <param name="ColumnIndex">開始列インデックス</param>
    ''' <param name="ColumnCount">列数</param>
    ''' <remarks></remarks>
    Public Sub DeleteColumn(ByVal ColumnIndex As Integer, Optional ByVal ColumnCount As Integer = 1)
        ' Only the start index is checked; ColumnCount defaults to 1, and counts below 1 return
        ' without change.
        If ColumnCount < 1 Then
            Return
        End If
        If ColumnIndex < 0 Or ColumnIndex >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外の削除列が指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        m_MySheet.RemoveColumn(ColumnIndex, ColumnCount, False)
        ' The sheet removes the columns first, then ColumnRemoved compacts the table to match.
        ColumnRemoved(ColumnIndex, ColumnCount)
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub

    ''' <summary>
    ''' 列をコピーする
    ''' </summary>
    ''' <param name="SourceColumn">コピー元の列インデックス</param>
    ''' <param name="TargetColumn">コピー先の列インデックス</param>
    ''' <remarks></remarks>
    Public Sub CopyColumn(ByVal SourceColumn As Integer, ByVal TargetColumn As Integer)
        If SourceColumn < 0 Or TargetColumn < 0 Or _
            SourceColumn >= m_MySheet.MaxColumns Or TargetColumn >= m_MySheet.MaxColumns Then
            Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
        End If

        Dim bRedraw As Boolean = m_MySheet.Redraw

        If bRedraw = True Then
            m_MySheet.Redraw = False
        End If

        m_MySheet.KeyAction(KeyAction.EndEdit)
        Dim Source As Range = New Range(SourceColumn, 0, SourceColumn, m_MySheet.MaxRows - 1)
        Dim Target As Position = New Position(TargetColumn, 0)
        ' Column counterpart of CopyLine: the sheet copies data and formats, then each row's state
        ' entry is copied and the target cell recolored.
        m_MySheet.Copy(Source, Target, DataTransferMode.All)
        For i As Integer = 0 To m_MySheet.MaxRows - 1
            CopyCellManager(New Position(SourceColumn, i), New Position(TargetColumn, i))
            SetCellColorByManager(New Position(TargetColumn, i))
        Next
        m_MySheet.KeyAction(KeyAction.BeginEdit)

        If bRedraw = True Then
            m_MySheet.Redraw = bRedraw
        End If
    End Sub
#End Region

#Region "値の設定・取得"
#Region "DB"
    ''' <summary>
    ''' 指定セルにDBの値を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Value">設定値</param>
    ''' <remarks></remarks>
    Public Sub SetDBValue(ByVal CellPos As Position, ByVal Value As Object)
        ' Writes a database value into the cell according to its editor; DBNull becomes Nothing
        ' for every editor type.
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim MyEditor As Editors.GridEditor = MyCell.Editor
        Select Case MyEditor.GetType.Name
            Case "TextEditor", "MaskEditor"
                If Value Is DBNull.Value Then
                    MyCell.Text = Nothing
                Else
                    ' Text and mask cells take the value through CType to String, so a non-string
                    ' value is converted by Visual Basic's string conversion.
                    MyCell.Text = CType(Value, String)
                End If
            Case "NumberEditor"
                If Value Is DBNull.Value Then
                    MyCell.Value = Nothing
                Else
                    MyCell.Value = Value
                End If
            Case "DateEditor"
                If TypeOf Value Is DBNull Then
                    MyCell.Value = Nothing
                Else
                    ' A date cell accepts only a Date, wrapped in DateTimeEx; any other non-null
                    ' value, such as a string, clears the cell.
                    If TypeOf Value Is Date Then
                        MyCell.Value = New GrapeCity.Win.Input.DateTimeEx(CDate(Value))
                    Else
                        MyCell.Value = Nothing
                    End If
                End If
            Case Else
                If Value Is DBNull.Value Then
                    MyCell.Value = Nothing
                Else
                    MyCell.Value = Value
                End If
        End Select
    End Sub

    ''' <summary>
    ''' 指定セルのDBに登録する値を取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDBValue(ByVal CellPos As Position) As Object
        ' Reads the value to store: text-based cells give their Text, with spaces stripped when
        ' equalized, and value-based cells give Value, or DBNull when it is Nothing.
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim MyEditor As Editors.GridEditor = MyCell.Editor
        Dim DBValue As Object

        ' A text cell returns its Text even when empty, not DBNull; equalized text is passed
        ' through Strings.RemoveSpace first.
        If MyEditor.GetType.Name = "TextEditor" Then
            If IsEqualizeText(CellPos) Then
                DBValue = Strings.RemoveSpace(MyCell.Text)
            Else
                DBValue = MyCell.Text
            End If
        ElseIf MyEditor.GetType.Name = "MaskEditor" Then
            ' A mask cell with substitution is read like a text cell; otherwise its Value is used,
            ' as for the other editors.
            If IsCellSubstituteTextEditor(CellPos) Then
                If IsEqualizeText(CellPos) Then
                    DBValue = Strings.RemoveSpace(MyCell.Text)
                Else
                    DBValue = MyCell.Text
                End If
            Else
                If MyCell.Value Is Nothing Then
                    DBValue = DBNull.Value
                Else
                    DBValue = MyCell.Value
                End If
            End If
        Else
            If MyCell.Value Is Nothing Then
                DBValue = DBNull.Value
            Else
                DBValue = MyCell.Value
            End If
        End If

        Return DBValue
    End Function
#End Region

#Region "計算値"
    ''' <summary>
    ''' 計算値として指定セルに値を設定する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <param name="Value">設定する値</param>
    ''' <remarks></remarks>
    Public Sub SetCalculateValue(ByVal CellPos As Position, ByVal Value As Decimal)
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim MyEditor As Editors.GridEditor = MyCell.Editor

        ' The decimal is assigned to Value whatever the editor type.
        MyCell.Value = Value
    End Sub

    ''' <summary>
    ''' 計算値として指定セルの値を取得する
    ''' </summary>
    ''' <param name="CellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCalculateValue(ByVal CellPos As Position) As Decimal
        Dim MyCell As Cell = m_MySheet(CellPos.Column, CellPos.Row)
        Dim MyEditor As Editors.GridEditor = MyCell.Editor

        ' An empty cell counts as 0; any other value goes through CDec, which throws
        ' InvalidCastException for a value with no decimal conversion, such as non-numeric text.
        If MyCell.Value Is Nothing Then
            Return 0
        Else
            Return CDec(MyCell.Value)
        End If
    End Function
#End Region
#End Region

#Region "ページスクロール"
    ''' <summary>
    ''' ページスクロールを行う
    ''' </summary>
    ''' <param name="IsFoward">スクロール方向 true=上 false=下</param>
    ''' <remarks></remarks>
    Public Sub PageScroll(ByVal IsFoward As Boolean)
        ' Scrolls by one visible page using the rows at TopLeft and BottomRight; IsFoward True
        ' moves toward later rows.
        Dim MySheet_TopLeft As Position
        Dim MySheet_BottomRight As Position
        Dim BufRow As Integer
        Dim RedrawTemp As Boolean
        Dim NewPos As Position

        MySheet_TopLeft = m_MySheet.TopLeft
        MySheet_BottomRight = m_MySheet.BottomRight
        ' With only one visible row the page height is 0, so nothing scrolls.
        If MySheet_TopLeft.Row = MySheet_BottomRight.Row Then
            Exit Sub
        End If

        RedrawTemp = m_MySheet.Redraw
        If RedrawTemp Then
            m_MySheet.Redraw = False
        End If

        If IsFoward Then
            '次のページ
            If MySheet_BottomRight.Row >= m_MySheet.MaxRows - 1 Then
                ' The early exits restore the saved Redraw value directly, because they skip the
                ' restore at the end.
                m_MySheet.Redraw = RedrawTemp
                Exit Sub
            End If
            ' The new top is the old bottom row, pulled back so a full page still fits. Example:
            ' with 100 rows and rows 0 to 19 visible, the new top is 19; with rows 70 to 89
            ' visible, 89 + 19 passes 99, so the top becomes 99 - 19 = 80.
            BufRow = MySheet_BottomRight.Row
            If BufRow + (MySheet_BottomRight.Row - MySheet_TopLeft.Row) > m_MySheet.MaxRows - 1 Then
                BufRow = m_MySheet.MaxRows - 1 - (MySheet_BottomRight.Row - MySheet_TopLeft.Row)
            End If
            m_MySheet.TopLeft = New Position(MySheet_TopLeft.Column, BufRow)
        Else
            '前のページ
            If MySheet_BottomRight.Row = 0 Then
                m_MySheet.Redraw = RedrawTemp
                Exit Sub
            End If
            ' Moving backward, the top moves up by the page height and stops at 0. Example: rows
            ' 40 to 59 visible give a new top of 21; rows 10 to 29 visible give 0.
            BufRow = MySheet_TopLeft.Row - (MySheet_BottomRight.Row - MySheet_TopLeft.Row)
            If BufRow <= 0 Then
                BufRow = 0
            End If
            m_MySheet.TopLeft = New Position(MySheet_TopLeft.Column, BufRow)
        End If

        If RedrawTemp Then
            m_MySheet.Redraw = RedrawTemp
        End If
    End Sub
#End Region

#Region "エラー表示"
#Region "エラー設定"
    ''' <summary>
    ''' セルにエラーを設定する
    ''' </summary>
    ''' <param name="ErrCellPos">エラーにするセル</param>
    ''' <remarks></remarks>
    Public Sub SetCellError(ByVal ErrCellPos As Position)
        ' Only a cell not yet in error changes. The flag is set and LastEvent becomes Error even
        ' if the cell is focused, so a focused cell turns to the error colors at once.
        If Not IsCellError(ErrCellPos) Then
            With m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
                .IsError = True
                .LastEvent = ConstEventError
                SetCellColorByManager(ErrCellPos)
            End With
        End If
    End Sub

    ''' <summary>
    ''' セルにエラーを設定する
    ''' </summary>
    ''' <param name="ErrCellPos">エラーにするセル</param>
    ''' <param name="ErrorCaption">エラーメッセージタイトル</param>
    ''' <param name="ErrorText">エラーメッセージ本文</param>
    ''' <remarks></remarks>
    Public Sub SetCellError(ByVal ErrCellPos As Position, ByVal ErrorCaption As String, ByVal ErrorText As String)
        ' Marks the cell, then replaces any tip: an existing host control is removed from the
        ' sheet and disposed, and a new TipInfo is filled only when ErrorCaption is not empty. The
        ' tip is not shown here; CellEntered shows it when the cell is entered.
        SetCellError(ErrCellPos)
        With m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
            If .ErrorInfo.TipControl IsNot Nothing Then
                m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
                .ErrorInfo.TipControl.Dispose()
            End If
            .ErrorInfo.CellTip = New GrapeCity.Win.Input.TipInfo
            .ErrorInfo.TipControl = Nothing
            If ErrorCaption <> "" Then

                With .ErrorInfo.CellTip
                    .Caption = ErrorCaption
                    .Text = ErrorText
                    .Icon = GrapeCity.Win.Input.IconType.IconError
                End With
            End If
        End With
        SetCellColorByManager(ErrCellPos)
    End Sub
#End Region

#Region "エラー解除"
    ''' <summary>
    ''' セルのエラー状態を解除する
    ''' </summary>
    ''' <param name="ErrCellPos">対象のセル</param>
    ''' <remarks></remarks>
    Public Sub ClearCellError(ByVal ErrCellPos As Position)
        Dim MyCellData As CellManager

        MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        With MyCellData
            ' Clearing recomputes LastEvent, so a focused cell returns to the focus colors and an
            ' overwrite cell to the overwrite colors; blanking the caption stops CellEntered from
            ' showing the tip again.
            ClearCellStatus(m_ManageTable(ErrCellPos.Column, ErrCellPos.Row), ConstEventError)
            .ErrorInfo.CellTip.Caption = ""
            .ErrorInfo.CellTip.Text = ""
            m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
            If .ErrorInfo.TipControl IsNot Nothing Then
                .ErrorInfo.TipControl.Dispose()
            End If
        End With
        SetCellColorByManager(ErrCellPos)
    End Sub
#End Region

#Region "ツールチップ表示"
#Region "表示"
    ''' <summary>
    ''' ツールチップの表示を行う
    ''' </summary>
    ''' <param name="ErrCellPos">表示するセル座標</param>
    ''' <remarks></remarks>
    Public Sub ShowTip(ByVal ErrCellPos As Position)
        ' Shows the tip under the cell's bottom edge at its horizontal middle. Example: a cell
        ' rectangle from x 100 to 180 with bottom 40 gives the point (140, 39).
        Dim MyCellData As CellManager
        Dim MyCellRect As Rectangle
        Dim CellMiddle As Point

        MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        If MyCellData.ErrorInfo.CellTip.Caption = "" Then
            Exit Sub
        End If
        MyCellRect = m_MySheet.PositionToRectangle(ErrCellPos)
        CellMiddle = New Point((MyCellRect.Left + MyCellRect.Right) \ 2, MyCellRect.Bottom - 1)
        With MyCellData.ErrorInfo
            ' Any earlier host control is removed and disposed first, so a cell has at most one
            ' tip control in the sheet.
            If .TipControl IsNot Nothing Then
                m_MySheet.Controls.Remove(.TipControl)
                .TipControl.Dispose()
                .TipControl = Nothing
            End If
            .TipControl = New JalnorexTextEditor
            m_MySheet.Controls.Add(.TipControl)
            ' The host is a disabled JalnorexTextEditor sized 1 by 1 while ShowTip runs and shrunk
            ' to 0 by 0 afterwards; it stays in the sheet's Controls until ShowTip, SetCellError
            ' or ClearCellError removes it.
            With .TipControl
                .Size = New Size(1, 1)
                .Location = CellMiddle
                .Enabled = False
                .TipInfo = MyCellData.ErrorInfo.CellTip
                .ShowTip()
                .Size = New Size(0, 0)
            End With
        End With
    End Sub
#End Region

#Region "非表示"
    ''' <summary>
    ''' ツールチップ表示を停止する
    ''' </summary>
    ''' <param name="ErrCellPos">対象のセル座標</param>
    ''' <remarks></remarks>
    Public Sub CloseTip(ByVal ErrCellPos As Position)
        Dim MyCellData As CellManager

        MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        With MyCellData.ErrorInfo
            ' Only closes the tip; the host control stays in the sheet until ShowTip, SetCellError
            ' or ClearCellError removes it.
            If .TipControl IsNot Nothing Then
                .TipControl.CloseTip()
            End If
        End With
    End Sub
#End Region

#Region "エラーセルか否か"
    ''' <summary>
    ''' エラーセルならTrueを返す
    ''' </summary>
    ''' <param name="ErrCellPos">対象のセル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCellError(ByVal ErrCellPos As Position) As Boolean
        Dim MyCellData As CellManager
        ' Any exception while indexing, such as a table that is Nothing or a position outside it,
        ' yields False instead of propagating.
        Try
            MyCellData = m_ManageTable(ErrCellPos.Column, ErrCellPos.Row)
        Catch ex As Exception
            Return False
        End Try
        Return MyCellData.IsError
    End Function
#End Region
#End Region
#End Region

    ''' <summary>
    ''' シートのキーイベントを制御する
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim BufPos As Position
        Dim IsFoward As Boolean

        '方向判定
        If e.Modifiers = Keys.Shift Then
            ' Only Shift alone reverses the direction; Shift combined with Ctrl or Alt counts as
            ' forward.
            IsFoward = False
        Else
            IsFoward = True
        End If

        ' With no active row there is no cell to move from, so the key is consumed and focus goes
        ' to the next or previous control.
        If m_MySheet.ActivePosition.Row < 0 Then
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
            Exit Sub
        End If

        ' And binds tighter than Or, so this reads (Enter and Enter-moves-focus) or (Tab and cell
        ' movement on Tab).
        If e.KeyCode = Keys.Return And m_IsFocusMoveOnEnter Or e.KeyCode = Keys.Tab And m_IsCellMoveOnTab Then
            'フォーカス移動
            BufPos = GetNextCellPosition(m_MySheet.ActivePosition, m_MySheet.EnterMoveDirection, IsFoward)
            ' An empty result means GetNextCellPosition already moved focus to another control, so
            ' the key is left unhandled and the active position is unchanged.
            If Not BufPos.IsEmpty Then
                e.Handled = True
                'シートにパス
                m_MySheet.ActivePosition = BufPos
            End If
        ElseIf (e.KeyCode = Keys.Tab) And Not m_IsCellMoveOnTab Then
            ' Tab without cell movement leaves the sheet. Other keys, and Enter with
            ' IsFocusMoveOnEnter off, are not handled here.
            e.Handled = True
            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' コンボボックスがドロップダウンされているならばTrueを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsComboDropDown() As Boolean
        ' Returns True only while the active cell's combo, superior combo, date, text or number
        ' editor reports its drop-down open; any other editor, or no active row, gives False.
        If m_MySheet.ActivePosition.Row = -1 Then
            Return False
        End If

        Dim myCell As Cell = m_MySheet(m_MySheet.ActivePosition.Column, m_MySheet.ActivePosition.Row)
        Dim myEditor As Editors.GridEditor = myCell.Editor
        Select Case myEditor.GetType().Name
            Case "ComboBoxEditor"
                Return CType(myEditor, Editors.ComboBoxEditor).DropDown
            Case "SuperiorComboEditor"
                Return CType(myEditor, Editors.SuperiorComboEditor).DropDown
            Case "DateEditor"
                Return CType(myEditor, Editors.DateEditor).DropDown
            Case "TextEditor"
                Return CType(myEditor, Editors.TextEditor).DropDown
            Case "NumberEditor"
                Return CType(myEditor, Editors.NumberEditor).DropDown
        End Select
        Return False
    End Function


    ''' <summary>
    ''' 入力開始時のカーソル位置変更
    ''' </summary>
    ''' <remarks>アクティブセル変更時にセルTextが選択された場合のキー入力で置き換わる動作を行う</remarks>
    Friend Sub EnterEditProcess()
        ' Selects all text in a number editor when the active cell's entry asks for it; other
        ' editor types are left as they are.
        If m_ManageTable Is Nothing Then
            Return
        End If
        Dim MyCellData As CellManager = m_ManageTable(m_MySheet.ActivePosition.Column, m_MySheet.ActivePosition.Row)
        If MyCellData IsNot Nothing AndAlso MyCellData.IsSelectAll Then
            Dim MyCell As Cell = m_MySheet.ActiveCell
            If MyCell.Editor.GetType.Name = "NumberEditor" Then
                Dim MyEditor As Editors.NumberEditor = CType(MyCell.Editor, Editors.NumberEditor)
                MyEditor.SelectAll()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears errors when editing ends or a key is typed, then enforces byte limits measured in
    ''' Shift_JIS for combo cells and for mask cells under substitution.
    ''' </summary>
    Friend Sub CellNotifyProcess(ByVal e As CellNotifyEventArgs)
        If m_ManageTable Is Nothing Then
            Return
        End If

        ' AndAlso binds tighter than Or, so this reads EndEdit, or KeyPress on a cell in error; on
        ' EndEdit, ClearCellError runs whether or not the cell is in error.
        If e.Name = CellNotifyEvents.EndEdit Or e.Name = CellNotifyEvents.KeyPress AndAlso IsCellError(e.Position) Then
            ClearCellError(e.Position)
        End If

#Region "文字数制限"
        Dim myCell As Cell

        ' The cell is taken from ActiveCell when the notified position is the active one, and by
        ' index otherwise.
        If e.Position.Equals(m_MySheet.ActivePosition) Then
            myCell = m_MySheet.ActiveCell
        Else
            myCell = m_MySheet(e.Position.Column, e.Position.Row)
        End If
        If myCell.Editor.GetType().Name = "ComboBoxEditor" AndAlso e.Name = CellNotifyEvents.EndEdit Then
            '先発入力Validate制御
            Dim editor As Editors.ComboBoxEditor = CType(myCell.Editor, Editors.ComboBoxEditor)

            ' Only combos whose MaxLength counts bytes are checked. Example: with MaxLength 4,
            ' three full-width characters take 6 Shift_JIS bytes, so the text is replaced by
            ' Strings.MidB2(text, 1, 4) and the caret is set to index 4.
            If editor.LengthAsByte AndAlso editor.MaxLength > 0 Then
                Dim sjisEncording As Encoding = Encoding.GetEncoding("Shift_Jis")
                Dim enteredValue As String = myCell.Text
                Dim enteredValueByteLength As Integer = sjisEncording.GetByteCount(enteredValue)
                If enteredValueByteLength > editor.MaxLength Then
                    'MaxLengthでの指定が文字数ではなくバイト数である場合は、超過する分は切り捨てる
                    myCell.Text = Strings.MidB2(myCell.Text, 1, editor.MaxLength).Value()

                    editor.SelectionStart = editor.MaxLength

                    Exit Sub
                End If
            End If
        ElseIf myCell.Editor.GetType().Name = "MaskEditor" AndAlso e.Name = CellNotifyEvents.EndEdit AndAlso m_IsSubstituteTextEditor Then
            Dim myEditor As Editors.MaskEditor = CType(myCell.Editor, Editors.MaskEditor)

            Dim maskMaxLength As Integer = 0
            Dim format As String = myEditor.Format.Pattern
            For Each sPartOfMaskString As String In format.Split(New Char() {"}"c})
                Dim iCommaIndex As Integer = sPartOfMaskString.IndexOf(","c)
                If iCommaIndex > 0 Then
                    maskMaxLength += NullReplace.NInt(sPartOfMaskString.Remove(0, iCommaIndex + 1))
                End If
            Next
            If maskMaxLength > 0 Then
                Dim sjisEncording As Encoding = Encoding.GetEncoding("Shift_Jis")
                Dim enteredValue As String = myCell.Text
                Dim enteredValueByteLength As Integer = sjisEncording.GetByteCount(enteredValue)
                If enteredValueByteLength > maskMaxLength Then
                    ' The caret position is saved before the text is shortened and restored
                    ' afterwards.
                    Dim iSavedSelectionStart As Integer = myEditor.SelectionStart
                    myCell.Text = Strings.MidB2(myCell.Text, 1, maskMaxLength).Value()
                    myEditor.SelectionStart = iSavedSelectionStart
                    Exit Sub
                End If
            End If
        End If
#End Region

    End Sub

    ''' <summary>
    ''' Clears the error state of every cell in the changed range, whose column and row bounds are
    ''' inclusive. Cells not in error are left alone, and IsCellError returns False for positions
    ''' outside the table.
    ''' </summary>
    Friend Sub ValueChangedProcess(ByVal ChangedRange As Range)
        If m_ManageTable Is Nothing Then
            Return
        End If

        Dim hidePos As Position
        For i As Integer = ChangedRange.LeftColumn To ChangedRange.RightColumn
            For intRow As Integer = ChangedRange.TopRow To ChangedRange.BottomRow
                hidePos = New Position(i, intRow)
                If IsCellError(hidePos) Then
                    Me.ClearCellError(hidePos)
                End If
            Next
        Next
    End Sub
End Class
