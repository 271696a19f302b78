' Keeps one state record per cell of a multi-row sheet and applies that state to the sheet's
' cells: colors for focus, error and overwrite, read-only for result cells, equal-spacing text,
' and a context menu for each cell whose handlers act on the active cell's editor. The records
' live in a three-dimensional table indexed by multi-row index, template column and template row.
' InitSheet or InitCell must run first to read the template and size that table. The row add,
' insert, remove and copy methods rebuild or shift the table so it stays aligned with the sheet,
' and accessors create a missing record on demand through SupplementCellData. The class also
' computes the next cell for Enter and Tab, shows error tips, and places a guide label showing the
' text of the cell under the mouse.
Option Explicit On 

Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports GrapeCity.Win.Input

''' <summary>
''' One instance serves the single sheet passed to the constructor. Every per-cell public method
''' indexes m_ManageTable directly, so InitSheet or InitCell must have sized the table before any of
''' them is called.
''' </summary>
<ClassVersionAttribute("10.3.4")> _
Public Class JalnorexMultiRowSheetControllerEx
#Region "イベント定義"
    Public Event OnShowCellHelp(ByVal CellPosition As MPosition)
#End Region

#Region "プライベート 変数"
'MultiRowSheetオブジェクト
Private m_MySheet As JalnorexMultiRowSheetEx = Nothing

'セルの設定状況を管理するテーブル
Private m_MyCellTemplate As TCells
''' <summary>
''' The dimensions are (sheet MaxMRows, template MaxColumns, template MaxRows), in that order. An
''' entry can be Nothing until SupplementCellData fills it, and the whole table is set to Nothing by
''' Dispose and replaced wholesale whenever rows are added, inserted or removed.
''' </summary>
Private m_ManageTable(,,) As MCellManager

'フォーカスを移動の設定
Private m_IsFocusMoveOnEnter As Boolean = True
'シート内での次のコントロールへのフォーカス移動を制御するプロパティ
Private m_IsMoveOnTab As Boolean = True
'シート内でのセル移動の動作を制御するプロパティ
Private m_IsCellMoveOnTab As Boolean = False

'マスクエディタを標準テキストエディタで代用するプロパティ
Private m_IsSubstituteTextEditor As Boolean = False

'最終状態のIMEMode保持
Private lastImeMode As ImeMode = ImeMode.On

'結果セルエラー情報構造体
Private Structure ErrorCellInfo
    ''' <summary>
    ''' An empty Caption means the cell has no tip. CellEntered, CellLeaved and ShowTip test exactly
    ''' that, so setting only Text has no visible effect.
    ''' </summary>
    Public CellTip As TipInfo
    ''' <summary>
    ''' Holds the hidden editor control that ShowTip creates on the sheet only to display CellTip.
    ''' It is Nothing until ShowTip runs, and it is removed from the sheet and disposed before being
    ''' replaced or when the error is cleared.
    ''' </summary>
    Public TipControl As JalnorexTextEditor
End Structure

'セル情報集約クラス
Private Class MCellManager
    '対象シート
    Private MySheet As JalnorexMultiRowSheetEx

    '基本色
    Public BasicBackColor As Color
    ''' <summary>
    ''' Holds the colors restored when no state event applies. SetInitCellData leaves both at the
    ''' Color default (empty) when the cell's back color equals the sheet's BackColor, so such a
    ''' cell is given the empty color rather than a fixed one captured from the sheet.
    ''' </summary>
    Public BasicForeColor As Color

    'エラー状態
    Public IsError As Boolean

    '上書き状態
    Public IsOverWrite As Boolean

    'テーブル選択されている状態
    Public IsFocus As Boolean

    '最終セルアクション：Focus/Error/OverWrite
    Public LastEvent As String

    '結果セルエラー情報
    Public ErrorInfo As ErrorCellInfo

    '結果セル設定状態
    Public IsResultCell As Boolean

    '上書き許可設定
    Public UseOverWrite As Boolean

    '全選択状態
    Public IsSelectAll As Boolean

    '均等割り
    Public IsEqualizeText As Boolean
    ''' <summary>
    ''' Zero means no explicit length. SetEqualizeCell then falls back to the editor's own limit,
    ''' and a non-zero value is capped by that limit.
    ''' </summary>
    Public EqualizeLength As Integer = 0

    'マスクエディタを標準テキストエディタで代用
    Public IsSubstituteTextEditor As Boolean = False

    '標準右クリックメニュー
    Public WithEvents MyContext As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' These items are rebuilt by SetJalnorexContextMenu. Because the fields are WithEvents,
    ''' assigning a new MenuItem detaches the Click handlers below from the old instance and
    ''' attaches them to the new one.
    ''' </summary>
    Public WithEvents UndoMenu As System.Windows.Forms.MenuItem
    Public WithEvents CutMenu As System.Windows.Forms.MenuItem
    Public WithEvents CopyMenu As System.Windows.Forms.MenuItem
    Public WithEvents PasteMenu As System.Windows.Forms.MenuItem
    Public WithEvents SelectAllMenu As System.Windows.Forms.MenuItem

    '左詰め/中央/右詰め/均等割り/上書き
    Public WithEvents LeftMenu As System.Windows.Forms.MenuItem
    Public WithEvents RightMenu As System.Windows.Forms.MenuItem
    Public WithEvents CenterMenu As System.Windows.Forms.MenuItem
    Public WithEvents EqualizeMenu As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Created only by SetResultCell with Status True, so it stays Nothing for cells that have
    ''' never been made result cells.
    ''' </summary>
    Public WithEvents OverWriteMenu As System.Windows.Forms.MenuItem

    '項目ヘルプ
    Public WithEvents HelpMenu As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Used only in the Popup handler, to decide from the hosting form's user context whether the
    ''' help item is enabled.
    ''' </summary>
    Private m_HelpUtil As HelpUtil

    '初期化
    Public Sub New(ByVal Sheet As JalnorexMultiRowSheetEx)
        ' The handlers below act on the sheet's ActiveCell and ActivePosition, not on the cell
        ' this record belongs to; they rely on the menu being opened over the active cell.
        MySheet = Sheet
        m_HelpUtil = New HelpUtil()
    End Sub

    Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup
        ' Runs just before the menu opens and refreshes the checked and enabled state of each item
        ' from the active cell and its editor, because the items themselves keep no link to the
        ' cell state.
        Dim MySourceCell As MCell = MySheet.ActiveCell

        '右クリック時点の配置の反映
        LeftMenu.Checked = (MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Left And Not IsEqualizeText)
        RightMenu.Checked = (MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Right And Not IsEqualizeText)
        CenterMenu.Checked = (MySheet.ActiveCell.AlignHorizontal = AlignHorizontal.Center And Not IsEqualizeText)

        'テキストがない場合には『すべて選択』を無効に
        If MySourceCell.Text.Length = 0 Then
            SelectAllMenu.Enabled = False
        Else
            SelectAllMenu.Enabled = True
        End If

        ' Dispatches on the exact runtime type name rather than TypeOf, so a subclass of one of
        ' these editors matches no case and its Undo, Cut and Copy items keep whatever state they
        ' had.
        Select Case CType(MySourceCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim MyEditor As TextEditor = CType(MySourceCell.Editor, TextEditor)
                ' Only Text and Mask editor cells have an EqualizeMenu (see
                ' SetJalnorexContextMenu), so only these two branches touch it.
                EqualizeMenu.Checked = IsEqualizeText
                UndoMenu.Enabled = MyEditor.CanUndo
                If MyEditor.SelectionLength = 0 Then
                    CutMenu.Enabled = False
                    CopyMenu.Enabled = False
                Else
                    CutMenu.Enabled = True
                    CopyMenu.Enabled = True
                End If
            Case "MaskEditor"
                Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
                EqualizeMenu.Checked = IsEqualizeText
                UndoMenu.Enabled = MyEditor.CanUndo
                If MyEditor.SelectionLength = 0 Then
                    CutMenu.Enabled = False
                    CopyMenu.Enabled = False
                Else
                    CutMenu.Enabled = True
                    CopyMenu.Enabled = True
                End If
            ' The Number, ComboBox, SuperiorCombo and Date branches leave EqualizeMenu alone
            ' because it is Nothing for those cells.
            Case "NumberEditor"
                Dim MyEditor As NumberEditor = CType(MySourceCell.Editor, NumberEditor)
                UndoMenu.Enabled = MyEditor.CanUndo
                If MyEditor.SelectionLength = 0 Then
                    CutMenu.Enabled = False
                    CopyMenu.Enabled = False
                Else
                    CutMenu.Enabled = True
                    CopyMenu.Enabled = True
                End If
            Case "ComboBoxEditor"
                Dim MyEditor As ComboBoxEditor = CType(MySourceCell.Editor, ComboBoxEditor)
                UndoMenu.Enabled = MyEditor.CanUndo
                If MyEditor.SelectionLength = 0 Then
                    CutMenu.Enabled = False
                    CopyMenu.Enabled = False
                Else
                    CutMenu.Enabled = True
                    CopyMenu.Enabled = True
                End If
            Case "SuperiorComboEditor"
                Dim MyEditor As SuperiorComboEditor = CType(MySourceCell.Editor, SuperiorComboEditor)
                UndoMenu.Enabled = MyEditor.CanUndo
                If MyEditor.SelectionLength = 0 Then
                    CutMenu.Enabled = False
                    CopyMenu.Enabled = False
                Else
                    CutMenu.Enabled = True
                    CopyMenu.Enabled = True
                End If
            Case "DateEditor"
                Dim MyEditor As DateEditor = CType(MySourceCell.Editor, DateEditor)
                UndoMenu.Enabled = MyEditor.CanUndo
                If MyEditor.SelectionLength = 0 Then
                    CutMenu.Enabled = False
                    CopyMenu.Enabled = False
                Else
                    CutMenu.Enabled = True
                    CopyMenu.Enabled = True
                End If
        End Select

        '貼り付けるものがない場合は無効
        If System.Windows.Forms.Clipboard.GetDataObject() Is Nothing Then
            PasteMenu.Enabled = False
        Else
            PasteMenu.Enabled = True
        End If

        'ヘルプ使用設定(role_nameで判断)
        If TypeOf MySheet.FindForm Is FormBase Then
            If Me.m_HelpUtil.getUseSystem(CType(MySheet.FindForm, FormBase).UserContext) Then
                HelpMenu.Enabled = True
            Else
                HelpMenu.Enabled = False
            End If
        Else
            HelpMenu.Enabled = False
        End If

        ' For a mask editor that is not substituted by a text editor, all alignment checks are
        ' cleared and every item except the help item is disabled and hidden. The help item is
        ' found by its caption, so changing that caption in SetJalnorexContextMenu would hide it
        ' too, and hidden items are not shown again until a new menu is built.
        If TypeOf MySourceCell.Editor Is MaskEditor And Not IsSubstituteTextEditor Then
            LeftMenu.Checked = False
            RightMenu.Checked = False
            CenterMenu.Checked = False
            EqualizeMenu.Checked = False
            Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
            For Each MyItem As System.Windows.Forms.MenuItem In MyEditor.ContextMenu.MenuItems
                If Not MyItem.Text.Equals("項目ヘルプ") Then
                    MyItem.Enabled = False
                    MyItem.Visible = False
                End If
            Next
        End If
    End Sub

    '切り取り処理
    Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click
        ' Forwards Cut to the active editor's own implementation. An editor type not listed here
        ' makes the click do nothing.
        Dim MySourceCell As MCell = MySheet.ActiveCell
        Select Case CType(MySourceCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim MyEditor As TextEditor = CType(MySourceCell.Editor, TextEditor)
                MyEditor.Cut()
            Case "MaskEditor"
                Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
                MyEditor.Cut()
            Case "NumberEditor"
                Dim MyEditor As NumberEditor = CType(MySourceCell.Editor, NumberEditor)
                MyEditor.Cut()
            Case "ComboBoxEditor"
                Dim MyEditor As ComboBoxEditor = CType(MySourceCell.Editor, ComboBoxEditor)
                MyEditor.Cut()
            Case "SuperiorComboEditor"
                Dim MyEditor As SuperiorComboEditor = CType(MySourceCell.Editor, SuperiorComboEditor)
                MyEditor.Cut()
            Case "DateEditor"
                Dim MyEditor As DateEditor = CType(MySourceCell.Editor, DateEditor)
                MyEditor.Cut()
        End Select
    End Sub
    'コピー処理
    Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
        ' Same dispatch as Cut: the active editor performs the copy, and unlisted editor types
        ' ignore the click.
        Dim MySourceCell As MCell = MySheet.ActiveCell
        Select Case CType(MySourceCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim MyEditor As TextEditor = CType(MySourceCell.Editor, TextEditor)
                MyEditor.Copy()
            Case "MaskEditor"
                Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
                MyEditor.Copy()
            Case "NumberEditor"
                Dim MyEditor As NumberEditor = CType(MySourceCell.Editor, NumberEditor)
                MyEditor.Copy()
            Case "ComboBoxEditor"
                Dim MyEditor As ComboBoxEditor = CType(MySourceCell.Editor, ComboBoxEditor)
                MyEditor.Copy()
            Case "SuperiorComboEditor"
                Dim MyEditor As SuperiorComboEditor = CType(MySourceCell.Editor, SuperiorComboEditor)
                MyEditor.Copy()
            Case "DateEditor"
                Dim MyEditor As DateEditor = CType(MySourceCell.Editor, DateEditor)
                MyEditor.Copy()
        End Select
    End Sub
    '貼り付け処理
    Private Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
        ' Paste is delegated to the active editor, which decides what clipboard content it
        ' accepts; unlisted editor types ignore the click.
        Dim MySourceCell As MCell = MySheet.ActiveCell
        Select Case CType(MySourceCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim MyEditor As TextEditor = CType(MySourceCell.Editor, TextEditor)
                MyEditor.Paste()
            Case "MaskEditor"
                Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
                MyEditor.Paste()
            Case "NumberEditor"
                Dim MyEditor As NumberEditor = CType(MySourceCell.Editor, NumberEditor)
                MyEditor.Paste()
            Case "ComboBoxEditor"
                Dim MyEditor As ComboBoxEditor = CType(MySourceCell.Editor, ComboBoxEditor)
                MyEditor.Paste()
            Case "SuperiorComboEditor"
                Dim MyEditor As SuperiorComboEditor = CType(MySourceCell.Editor, SuperiorComboEditor)
                MyEditor.Paste()
            Case "DateEditor"
                Dim MyEditor As DateEditor = CType(MySourceCell.Editor, DateEditor)
                MyEditor.Paste()
        End Select
    End Sub

    '全選択処理
    Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
        ' Selects the whole text of the active editor; Popup has already disabled this item when
        ' the cell text is empty.
        Dim MySourceCell As MCell = MySheet.ActiveCell
        Select Case CType(MySourceCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim MyEditor As TextEditor = CType(MySourceCell.Editor, TextEditor)
                MyEditor.SelectAll()
            Case "MaskEditor"
                Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
                MyEditor.SelectAll()
            Case "NumberEditor"
                Dim MyEditor As NumberEditor = CType(MySourceCell.Editor, NumberEditor)
                MyEditor.SelectAll()
            Case "ComboBoxEditor"
                Dim MyEditor As ComboBoxEditor = CType(MySourceCell.Editor, ComboBoxEditor)
                MyEditor.SelectAll()
            Case "SuperiorComboEditor"
                Dim MyEditor As SuperiorComboEditor = CType(MySourceCell.Editor, SuperiorComboEditor)
                MyEditor.SelectAll()
            Case "DateEditor"
                Dim MyEditor As DateEditor = CType(MySourceCell.Editor, DateEditor)
                MyEditor.SelectAll()
        End Select
    End Sub
    '元に戻す処理
    Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
        ' Undo uses the editor's own undo buffer, the same one CanUndo reported when the menu
        ' opened.
        Dim MySourceCell As MCell = MySheet.ActiveCell
        Select Case CType(MySourceCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim MyEditor As TextEditor = CType(MySourceCell.Editor, TextEditor)
                MyEditor.Undo()
            Case "MaskEditor"
                Dim MyEditor As MaskEditor = CType(MySourceCell.Editor, MaskEditor)
                MyEditor.Undo()
            Case "NumberEditor"
                Dim MyEditor As NumberEditor = CType(MySourceCell.Editor, NumberEditor)
                MyEditor.Undo()
            Case "ComboBoxEditor"
                Dim MyEditor As ComboBoxEditor = CType(MySourceCell.Editor, ComboBoxEditor)
                MyEditor.Undo()
            Case "SuperiorComboEditor"
                Dim MyEditor As SuperiorComboEditor = CType(MySourceCell.Editor, SuperiorComboEditor)
                MyEditor.Undo()
            Case "DateEditor"
                Dim MyEditor As DateEditor = CType(MySourceCell.Editor, DateEditor)
                MyEditor.Undo()
        End Select
    End Sub
    '上書きモード切り替え
    Private Sub OverWriteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverWriteMenu.Click
        ' The item is not auto-checked. Checked mirrors the current state because SetCellWriteOnly
        ' sets it, so a checked item turns overwrite off and an unchecked one turns it on.
        If Me.OverWriteMenu.Checked Then
            MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, False)
        Else
            MySheet.Controller.SetCellWriteOnly(MySheet.ActivePosition, True)
        End If
    End Sub
    '右寄せクリック処理
    Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
        ' Equal spacing is switched off first through the controller, which strips the padding
        ' spaces, because explicit alignment and equal spacing cannot both hold.
        If IsEqualizeText Then
            MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
        End If
        Dim CellPos As MPosition = MySheet.ActivePosition
        ' Alignment is written through the sheet indexer, and the redraw action then refreshes the
        ' cell display.
        MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).AlignHorizontal = AlignHorizontal.Right
        MySheet.KeyAction(MKeyAction.CellToRedraw)
    End Sub
    '左寄せクリック処理
    Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
        ' Same sequence as RightMenu_Click: equal spacing is turned off before the alignment
        ' changes.
        If IsEqualizeText Then
            MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
        End If
        Dim CellPos As MPosition = MySheet.ActivePosition
        MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).AlignHorizontal = AlignHorizontal.Left
        MySheet.KeyAction(MKeyAction.CellToRedraw)
    End Sub
    '中央寄せクリック処理
    Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
        ' Same sequence as the other alignment items, here ending in center alignment.
        If IsEqualizeText Then
            MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, False)
        End If
        Dim CellPos As MPosition = MySheet.ActivePosition
        MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).AlignHorizontal = AlignHorizontal.Center
        MySheet.KeyAction(MKeyAction.CellToRedraw)
    End Sub
    '均等割りクリック処理
    Private Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EqualizeMenu.Click
        ' The local flag is set for the next Popup, and the controller stores it and rewrites the
        ' text at once. There is no toggle, so choosing the item again repeats the equalization.
        IsEqualizeText = True
        MySheet.Controller.SetCellEqualizeText(MySheet.ActivePosition, True)
    End Sub
    '項目単体ヘルプクリック処理
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Switches the form into item-help mode and then shows help keyed by the active cell;
        ' ShowAutoHelp chooses between the whole-sheet topic and the item topic from the sheet's
        ' HelpKind.
        HelpController.Instance.SetItemHelpMode(CType(MySheet.FindForm(), FormBase))
        MySheet.Controller.ShowAutoHelp(MySheet.ActiveCell.Key)
    End Sub
End Class
#End Region

#Region " 定数定義 "
'シートのイベントステータス
Private Const ConstEventFocus As String = "Focus"
''' <summary>
''' These strings are the only values LastEvent takes besides the empty string. ClearCellStatus
''' ranks them Focus, then Error, then OverWrite, and SetCellColorByManager maps each one to a color
''' set.
''' </summary>
Private Const ConstEventError As String = "Error"
Private Const ConstEventOverWrite As String = "OverWrite"
#End Region

#Region "コンストラクタ"
''' <summary>
''' 初期化
''' </summary>
''' <param name="MySheet">対象シート</param>
''' <remarks>
''' </remarks>
Public Sub New(ByVal MySheet As JalnorexMultiRowSheetEx)
    ' Only the sheet is stored here; the table and template stay unset until InitSheet or InitCell
    ' runs.
    m_MySheet = Mysheet
End Sub
#End Region

#Region "破棄メソッド"
Public Sub Dispose()
    ' Disposes every record's context menu and its items, then drops the table. Records whose menu
    ' was never built are skipped.
    If Not m_ManageTable Is Nothing Then
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim MUbound As Integer = m_ManageTable.GetLength(0) - 1
        Dim CUbound As Integer = m_ManageTable.GetLength(1) - 1
        Dim RUbound As Integer = m_ManageTable.GetLength(2) - 1
        For i = 0 To MUbound
            For j = 0 To CUbound
                For k = 0 To RUbound
                    Dim MCellMgr As MCellManager = m_ManageTable(i, j, k)
                    If Not MCellMgr Is Nothing Then
                        If Not MCellMgr.MyContext Is Nothing Then
                            Dim MyMenu As System.Windows.Forms.MenuItem
                            ' The items are copied into an ArrayList so the loop does not
                            ' enumerate the live MenuItems collection while disposing its members.
                            For Each MyMenu In New ArrayList(MCellMgr.MyContext.MenuItems)
                                If Not MyMenu Is Nothing Then
                                    MyMenu.Dispose()
                                    MyMenu = Nothing
                                End If
                            Next
                            MCellMgr.MyContext.Dispose()
                            MCellMgr.MyContext = Nothing
                        End If
                    End If
                Next
            Next
        Next
        m_ManageTable = Nothing
    End If
    ' The guide label exists only after InitializeComponent has run, hence the null test.
    If Not Me.guideTipLabel Is Nothing Then
        Me.guideTipLabel.Dispose()
    End If
End Sub
#End Region

#Region "プロパティ"
'フォーカスを移動するかの設定
Public Property IsFocusMoveOnEnter() As Boolean
    Get
        ' Read by OnKeyDown: Enter moves to the next cell only while this is True.
        Return m_IsFocusMoveOnEnter
    End Get
    Set(ByVal Value As Boolean)
        m_IsFocusMoveOnEnter = Value
    End Set
End Property
'シート内でのセル移動の動作を制御するプロパティ
Public Property IsCellMoveOnTab() As Boolean
    Get
        Return m_IsCellMoveOnTab
    End Get
    Set(ByVal Value As Boolean)
        ' Read by OnKeyDown: True makes Tab move between cells, and False makes Tab leave the
        ' sheet for the next control.
        m_IsCellMoveOnTab = Value
    End Set
End Property
'シート内での遷移を制御するプロパティ
Public Property IsMoveOnTab() As Boolean
    Get
        Return m_IsMoveOnTab
    End Get
    Set(ByVal Value As Boolean)
        m_IsMoveOnTab = Value
    End Set
End Property
'マスクエディタを標準テキストエディタで代用するプロパティ
Public Overloads Property IsSubstituteTextEditor() As Boolean
    Get
        Return m_IsSubstituteTextEditor
    End Get
    Set(ByVal Value As Boolean)
        ' The value is copied into new records, only for mask-editor cells, when SetInitCellData
        ' runs; existing records keep their own copy. CellNotifyProcess reads this class-level
        ' value directly.
        m_IsSubstituteTextEditor = Value
    End Set
End Property
#End Region

#Region "セル管理情報の初期化/コピー"
''' <summary>
''' セル管理情報の初期化
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <returns>初期化されたセル管理情報</returns>
''' <remarks>
''' </remarks>
Private Function SetInitCellData(ByVal CellPos As MPosition) As MCellManager
    ' Builds a record with default state for one cell but does not store it; callers assign it
    ' into m_ManageTable.
    Dim CellData As MCellManager = New MCellManager(m_MySheet)
    With CellData
        ' When the cell's back color equals the sheet's back color, the basic colors are left
        ' empty instead of being captured, so later color resets assign the empty color rather
        ' than a fixed one.
        If IsAlternateColor(CellPos) Then
            .BasicBackColor = Nothing
            .BasicForeColor = Nothing
        Else
            .BasicBackColor = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).BackColor
            .BasicForeColor = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).ForeColor
        End If
        .IsError = False
        .IsFocus = False
        .IsOverWrite = False
        .LastEvent = ""
        .ErrorInfo.CellTip = New TipInfo
        .ErrorInfo.TipControl = Nothing
        .IsResultCell = False
        ' Overwrite defaults to allowed and select-all to on. EnterEditProcess reads IsSelectAll,
        ' and only for number editors.
        .UseOverWrite = True
        .IsSelectAll = True
        ' The per-cell substitute flag is inherited from the class setting only for mask editors;
        ' for every other editor it is False, whatever the class setting.
        If TypeOf m_MySheet(CellPos).Editor Is MaskEditor Then
            .IsSubstituteTextEditor = m_IsSubstituteTextEditor
        Else
            .IsSubstituteTextEditor = False
        End If
    End With
    Return CellData
End Function

''' <summary>
''' セル管理情報のコピー
''' </summary>
''' <param name="SourceCellPos">コピー元セル位置</param>
''' <param name="TargetCellPos">コピー先セル位置</param>
''' <remarks>
''' </remarks>
Private Sub CopyCellManager(ByVal SourceCellPos As MPosition, ByVal TargetCellPos As MPosition)
    Dim SourceCell As MCell
    ' Copies the managed state of one cell to another, creating either record first if missing.
    ' Menus are rebuilt for the target instead of shared, and their checked and enabled states are
    ' copied afterward.
    Dim SourceMgr As MCellManager = m_ManageTable(SourceCellPos.MRow, SourceCellPos.Column, SourceCellPos.Row)
    Dim TargetCell As MCell
    Dim TargetMgr As MCellManager = m_ManageTable(TargetCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)
    TargetCell = m_MySheet(TargetCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)
    ' The source cell is addressed with the source MRow and the target's column and row. CopyLine
    ' passes positions that share column and row, so there this is the matching source cell.
    SourceCell = m_MySheet(SourceCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)
    If SourceMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(SourceCellPos)
        SourceMgr = m_ManageTable(SourceCellPos.MRow, SourceCellPos.Column, SourceCellPos.Row)
    End If
    If TargetMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(TargetCellPos)
        TargetMgr = m_ManageTable(TargetCellPos.MRow, TargetCellPos.Column, TargetCellPos.Row)
    End If
    ' Colors and the flags for error, overwrite, equal spacing, substitution and select-all are
    ' copied as plain values.
    TargetMgr.BasicBackColor = SourceMgr.BasicBackColor
    TargetMgr.BasicForeColor = SourceMgr.BasicForeColor
    TargetMgr.IsError = SourceMgr.IsError
    TargetMgr.IsOverWrite = SourceMgr.IsOverWrite
    TargetMgr.IsEqualizeText = SourceMgr.IsEqualizeText
    TargetMgr.IsSubstituteTextEditor = SourceMgr.IsSubstituteTextEditor
    TargetMgr.IsSelectAll = SourceMgr.IsSelectAll
    'フォーカス状態はコピーしない
    If SourceMgr.LastEvent = ConstEventFocus Then
        ' Focus is not copied. The target's own focus flag is cleared, and its LastEvent is
        ' recomputed from the error and overwrite flags just copied. Example: a focused source in
        ' error gives a target whose LastEvent is Error.
        Me.ClearCellStatus(TargetMgr, ConstEventFocus)
    Else
        TargetMgr.LastEvent = SourceMgr.LastEvent
    End If
    If Not SourceMgr.ErrorInfo.CellTip Is Nothing Then
        ' A fresh TipInfo is made so the two cells do not share one tip object. The tip control is
        ' not copied; ShowTip creates one when the target is entered.
        TargetMgr.ErrorInfo.CellTip = New TipInfo
        TargetMgr.ErrorInfo.CellTip.Text = SourceMgr.ErrorInfo.CellTip.Text
        TargetMgr.ErrorInfo.CellTip.Caption = SourceMgr.ErrorInfo.CellTip.Caption
        TargetMgr.ErrorInfo.CellTip.Icon = SourceMgr.ErrorInfo.CellTip.Icon
        TargetMgr.ErrorInfo.TipControl = Nothing
    End If
    'コンテキストメニューの再設定
    Me.SetJalnorexContextMenu(TargetCellPos)
    ' IsResultCell is cleared first so SetResultCell does not take its early exit and does insert
    ' the overwrite item into the fresh menu.
    TargetMgr.IsResultCell = False
    If SourceMgr.IsResultCell Then
        Me.SetResultCell(TargetCellPos, True)
        ' The overwrite check mark is copied only for result cells, the only cells whose menu has
        ' that item.
        TargetMgr.OverWriteMenu.Checked = SourceMgr.OverWriteMenu.Checked
    End If
    TargetMgr.LeftMenu.Checked = SourceMgr.LeftMenu.Checked
    TargetMgr.RightMenu.Checked = SourceMgr.RightMenu.Checked
    TargetMgr.CenterMenu.Checked = SourceMgr.CenterMenu.Checked
    ' The alignment is copied on the sheet cell itself, not only on the menu state.
    TargetCell.AlignHorizontal = SourceCell.AlignHorizontal
    TargetMgr.LeftMenu.Enabled = SourceMgr.LeftMenu.Enabled
    TargetMgr.RightMenu.Enabled = SourceMgr.RightMenu.Enabled
    TargetMgr.CenterMenu.Enabled = SourceMgr.CenterMenu.Enabled
    ' EqualizeMenu exists only for Text and Mask editor cells, so its enabled state is copied only
    ' when both cells have one.
    If Not TargetMgr.EqualizeMenu Is Nothing And Not SourceMgr.EqualizeMenu Is Nothing Then
        TargetMgr.EqualizeMenu.Enabled = SourceMgr.EqualizeMenu.Enabled
    End If
    TargetMgr.EqualizeLength = SourceMgr.EqualizeLength
End Sub
#End Region

#Region "レイアウト再構成イベント発生時処理"

''' <summary>
''' MRow挿入時の処理
''' </summary>
''' <param name="Start">挿入開始行位置</param>
''' <param name="Count">挿入行数</param>
''' <remarks>
''' </remarks>
Friend Sub MRowInserted(ByVal Start As Integer, ByVal Count As Integer)
    ' Called after the sheet has already inserted the rows, so MaxMRows is the new count. Old
    ' records shift down by Count and the inserted positions get fresh ones. Example: three old
    ' rows, Start 1, Count 1 gives new rows 0 from old 0, 1 fresh, 2 from old 1 and 3 from old 2.
    Dim ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1) As MCellManager
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    Dim SrcMTmp As Integer
    For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
        For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
            SrcMTmp = 0
            For MTmp = 0 To m_MySheet.MaxMRows - 1
                ' SrcMTmp advances only for positions outside the inserted block, which is what
                ' shifts the old rows down.
                If MTmp < Start Or MTmp >= (Start + Count) Then
                    ManageTable(MTmp, ColTmp, RowTmp) = m_ManageTable(SrcMTmp, ColTmp, RowTmp)
                    SrcMTmp = SrcMTmp + 1
                Else
                    ManageTable(MTmp, ColTmp, RowTmp) = Me.SetInitCellData(New MPosition(MTmp, ColTmp, RowTmp))
                End If
            Next
        Next
    Next
    m_ManageTable = Nothing
    ReDim m_ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
    ' From here the table matches the sheet's new MRow count.
    m_ManageTable = ManageTable
    Dim MTmp2 As Integer
    Dim ColTmp2 As Integer
    Dim RowTmp2 As Integer
    For MTmp2 = 0 To m_MySheet.MaxMRows - 1
        For ColTmp2 = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowTmp2 = 0 To m_MyCellTemplate.MaxRows - 1
                ' After the shift, the active position may now correspond to a different record,
                ' so focus flags and colors are recomputed for every cell.
                Me.ResetFocusStatusEx(MTmp2, ColTmp2, RowTmp2)
                Me.SetCellColorByManager(New MPosition(MTmp2, ColTmp2, RowTmp2))
            Next
        Next
    Next
    '挿入された行の設定
    Dim MTmp3 As Integer
    Dim ColTmp3 As Integer
    Dim RowTmp3 As Integer
    ' Only the inserted rows need editor formatting and new menus; the shifted rows keep the menus
    ' already held by their records.
    For MTmp3 = Start To Start + Count - 1
        For ColTmp3 = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowTmp3 = 0 To m_MyCellTemplate.MaxRows - 1
                Me.SetCellEditorFormat(New MPosition(MTmp3, ColTmp3, RowTmp3))
                Me.SetJalnorexContextMenu(New MPosition(MTmp3, ColTmp3, RowTmp3))
            Next
        Next
    Next
End Sub
''' <summary>
''' MRowが削除された時の処理
''' </summary>
''' <param name="Start">削除開始行位置</param>
''' <param name="Count">削除行数</param>
''' <remarks>
''' </remarks>
Private Sub MRowRemoved(ByVal Start As Integer, ByVal Count As Integer)
    ' Called after the sheet has removed the rows. Records outside [Start, Start+Count) move up
    ' into a table sized to the new count. Example: four old rows, Start 1, Count 1 gives new rows
    ' 0 from old 0, 1 from old 2 and 2 from old 3.
    Dim ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1) As MCellManager
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    Dim DstMTmp As Integer
    For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
        For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
            DstMTmp = 0
            ' The loop bound comes from the old table, while ManageTable is already sized to the
            ' sheet's reduced count.
            For MTmp = 0 To UBound(m_ManageTable, 1)
                If MTmp < Start Or MTmp >= (Start + Count) Then
                    ManageTable(DstMTmp, ColTmp, RowTmp) = m_ManageTable(MTmp, ColTmp, RowTmp)
                    DstMTmp = DstMTmp + 1
                End If
            Next
        Next
    Next
    m_ManageTable = Nothing
    ReDim m_ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
    m_ManageTable = ManageTable
    Dim MTmp2 As Integer
    Dim ColTmp2 As Integer
    Dim RowTmp2 As Integer
    ' Focus and colors are recomputed for every cell because the active position may now map to a
    ' moved record.
    For MTmp2 = 0 To m_MySheet.MaxMRows - 1
        For ColTmp2 = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowTmp2 = 0 To m_MyCellTemplate.MaxRows - 1
                Me.ResetFocusStatusEx(MTmp2, ColTmp2, RowTmp2)
                Me.SetCellColorByManager(New MPosition(MTmp2, ColTmp2, RowTmp2))
            Next
        Next
    Next
End Sub
''' <summary>
''' MRowが追加された時の処理
''' </summary>
''' <remarks>
''' </remarks>
Private Sub MRowAdded()
    ' Called by AddLine after MaxMRows has been incremented, so EndMRow is the index of the new
    ' last row.
    Dim ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1) As MCellManager
    Dim EndMRow As Integer
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    EndMRow = m_MySheet.MaxMRows - 1
    ' A sheet that now has exactly one row had no usable table before, so InitSheet rebuilds
    ' everything and focus and colors are then reset for all cells.
    If EndMRow = 0 Then
        InitSheet()
        For MTmp = 0 To m_MySheet.MaxMRows - 1
            For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
                For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
                    Me.ResetFocusStatusEx(MTmp, ColTmp, RowTmp)
                    Me.SetCellColorByManager(New MPosition(MTmp, ColTmp, RowTmp))
                Next
            Next
        Next
    Else
        ' In this branch MTmp walks the template-row dimension and RowTmp walks the multi-rows up
        ' to the old last row; the array is still indexed (multi-row, column, template row).
        For MTmp = 0 To UBound(ManageTable, 3)
            For ColTmp = 0 To UBound(ManageTable, 2)
                For RowTmp = 0 To EndMRow - 1
                    If (Not m_ManageTable(RowTmp, ColTmp, MTmp) Is Nothing) Then
                        ManageTable(RowTmp, ColTmp, MTmp) = m_ManageTable(RowTmp, ColTmp, MTmp)
                    End If
                Next
                ' Only the new last row gets fresh records; all earlier records are carried over.
                ManageTable(EndMRow, ColTmp, MTmp) = Me.SetInitCellData(New MPosition(EndMRow, ColTmp, MTmp))
            Next
        Next
        m_ManageTable = Nothing
        ReDim m_ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
        m_ManageTable = ManageTable
        ' Colors are reapplied to every cell; focus flags are not recomputed in this branch.
        For MTmp = 0 To m_MySheet.MaxMRows - 1
            For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
                For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
                    Me.SetCellColorByManager(New MPosition(MTmp, ColTmp, RowTmp))
                Next
            Next
        Next
    End If
    'シートに追加された行をリンク
    For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
        For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
            Me.SetJalnorexContextMenu(New MPosition(m_MySheet.MaxMRows - 1, ColTmp, RowTmp))
        Next
    Next
End Sub

''' <summary>
''' セルに入った場合の処理
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Friend Sub CellEntered(ByVal CellPos As MPosition)
    'テーブルが設定されていない場合(length=0)は再入力処理実行のため、
    '再入力処理を本体で行わせた新しくテーブルが設定された後にここが実行される
    If m_ManageTable Is Nothing Then Exit Sub
    ' A zero-length table means the sheet had no MRows when the table was sized; both guards leave
    ' entry handling until a table exists.
    If m_ManageTable.Length = 0 Then Exit Sub '2009.1.22

    ' 初回の入力から矢印キーでの遷移が機能なかったため移動元をTRUEとする修正を追加
    '入力操作を行ったセルをチェックする(コマンドによるものの場合はActivePosition)
    Me.SupplementCellData(m_MySheet.ActivePosition)

    ' Marks the cell focused with Focus as its last event, which outranks Error and OverWrite when
    ' SetCellColorByManager picks colors.
    With m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        '入力されたセルのチップを表示
        If .ErrorInfo.CellTip.Caption <> "" Then ShowTip(CellPos)
        '入力されたセルのステータスを変更
        .IsFocus = True
        '最終セルアクション = Focus
        .LastEvent = ConstEventFocus
        '入力されたセルの色を設定
        Me.SetCellColorByManager(CellPos)
    End With
    'シート上の IME モードリセット対象のセル
    If m_MySheet.Item(CellPos).ImeMode = ImeMode.NoControl Then
        m_MySheet.Item(CellPos).ImeMode = lastImeMode
    End If
End Sub

''' <summary>
''' セルを離れる場合の処理
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Friend Sub CellLeaved(ByVal CellPos As MPosition)
    'テーブルが設定されていない、または設定された行数より
    '少ない場合は終了
    If m_ManageTable Is Nothing Then Exit Sub
    If m_ManageTable.Length = 0 Then Exit Sub '2009.1.22
    ' Positions beyond the table's column or template-row bounds are ignored, which covers a leave
    ' event from a layout that no longer matches the table.
    If UBound(m_ManageTable, 3) < CellPos.Row Or _
            UBound(m_ManageTable, 2) < CellPos.Column Then
        '入力されたセル位置が設定テーブルのインデックスを越えている場合、以下の処理をスキップ
        Exit Sub
    End If
    If m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row) Is Nothing Then Exit Sub
    '離れたセルをチェック
    With m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
        '離れたセルのチップがあればクローズ
        If .ErrorInfo.CellTip.Caption <> "" Then CloseTip(CellPos)
        '離れたセルのステータスを更新
        ClearCellStatus(m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row), ConstEventFocus)
        '離れたセルの色を設定
        Me.SetCellColorByManager(CellPos)
    End With
    ' The active cell's IME mode is remembered unless it is Disable or NoControl, so CellEntered
    ' can restore it on the next NoControl cell.
    If m_MySheet.ActiveCell.ImeMode <> ImeMode.Disable AndAlso m_MySheet.ActiveCell.ImeMode <> ImeMode.NoControl Then
        lastImeMode = m_MySheet.ActiveCell.ImeMode
    End If
End Sub
''' <summary>
''' セルのステータスをクリアする
''' </summary>
''' <param name="CellData">CellData</param>
''' <param name="ClearStatus">クリアするステータス</param>
''' <remarks>
''' </remarks>
Private Sub ClearCellStatus(ByVal CellData As MCellManager, ByVal ClearStatus As String)
    ' Clears one flag and then recomputes LastEvent in priority order Focus, Error, OverWrite,
    ' then empty. Example: a focused cell in error that loses focus gets LastEvent Error. An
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
        '最終セルアクションを更新
        If .IsFocus Then
            .LastEvent = ConstEventFocus
        ElseIf .IsError Then
            .LastEvent = ConstEventError
        ElseIf .isOverWrite Then
            .LastEvent = ConstEventOverWrite
        Else
            .LastEvent = ""
        End If
    End With
End Sub

''' <summary>
''' すべてのセルのフォーカスステータスをリセットする
''' </summary>
''' <remarks>
''' </remarks>
Private Sub ResetFocusStatus()
    ' Marks the active cell focused only while the sheet has keyboard focus and clears focus
    ' everywhere else. Every record must exist, because none is checked for Nothing here.
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    For MTmp = 0 To UBound(m_ManageTable, 1)
        For ColTmp = 0 To UBound(m_ManageTable, 2)
            For RowTmp = 0 To UBound(m_ManageTable, 3)
                If m_MySheet.ActivePosition.MRow = MTmp And _
                    m_MySheet.ActivePosition.Column = ColTmp And _
                    m_MySheet.ActivePosition.Row = RowTmp Then

                    If m_MySheet.Focused Then
                        m_ManageTable(MTmp, ColTmp, RowTmp).IsFocus = True
                        m_ManageTable(MTmp, ColTmp, RowTmp).LastEvent = ConstEventFocus
                    End If
                Else
                    If m_ManageTable(MTmp, ColTmp, RowTmp).IsFocus Then
                        ClearCellStatus(m_ManageTable(MTmp, ColTmp, RowTmp), ConstEventFocus)
                    End If
                End If
            Next
        Next
    Next
End Sub
Private Sub ResetFocusStatusEx(ByVal midx As Integer, ByVal cidx As Integer, ByVal ridx As Integer)
    ' Per-cell form of ResetFocusStatus: the active cell's record is created if missing, while
    ' missing records elsewhere are skipped.
    If m_MySheet.ActivePosition.MRow = midx And _
        m_MySheet.ActivePosition.Column = cidx And _
        m_MySheet.ActivePosition.Row = ridx Then
        If m_MySheet.Focused Then
            Me.SupplementCellData(New MPosition(midx, cidx, ridx))
            m_ManageTable(midx, cidx, ridx).IsFocus = True
            m_ManageTable(midx, cidx, ridx).LastEvent = ConstEventFocus
        End If
    Else
        If m_ManageTable(midx, cidx, ridx) Is Nothing Then Exit Sub
        If m_ManageTable(midx, cidx, ridx).IsFocus Then
            ClearCellStatus(m_ManageTable(midx, cidx, ridx), ConstEventFocus)
        End If
    End If
End Sub
''' <summary>
''' データベースからのデータ設定を行った時に、データ更新された部分のステータスと色を設定する
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Private Sub SupplementCellData(ByVal CellPos As MPosition)
    ' Used by every accessor for lazy creation. A missing record is made with defaults, colored,
    ' given a fresh context menu and formatted. An existing record is left untouched, so calling
    ' this more than once has no further effect.
    If m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row) Is Nothing Then
        Dim MyPos As MPosition = New MPosition(CellPos.MRow, CellPos.Column, CellPos.Row)
        m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row) = Me.SetInitCellData(MyPos)
        Me.SetCellColorByManager(MyPos)
        Me.DisposeContextMenu(MyPos)
        Me.SetJalnorexContextMenu(MyPos)
        Me.SetCellEditorFormat(MyPos)
    End If
End Sub
#End Region

#Region "全選択処理"
''' <summary>
''' 全選択設定
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <param name="Status">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetCellSelectAll(ByVal CellPos As MPosition, ByVal Status As Boolean)
    ' Creates the record if needed and stores the flag; EnterEditProcess reads it only for number
    ' editors.
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    CellMgr.IsSelectAll = Status
End Sub
''' <summary>
''' 全選択状態を取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function IsCellSelectAll(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Reading also creates the record, so this getter can attach a menu and format to a cell not
    ' yet managed.
    Return CellMgr.IsSelectAll
End Function
#End Region

#Region "左/中央/右/均等割り 状態"
''' <summary>
''' 均等割り設定
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <param name="Status">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetCellEqualizeText(ByVal CellPos As MPosition, ByVal Status As Boolean)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' The flag is stored first because SetEqualizeCell reads it back through IsEqualizeText to
    ' choose between padding and stripping.
    CellMgr.IsEqualizeText = Status
    SetEqualizeCell(CellPos)
End Sub
''' <summary>
''' 均等割り状態を取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function IsEqualizeText(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Like the other getters, a missing record is created before the value is read, so a fresh
    ' cell reports False.
    Return CellMgr.IsEqualizeText
End Function
''' <summary>
''' 均等割り設定
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Private Sub SetEqualizeCell(ByVal CellPos As MPosition)
    ' Rewrites the cell text for the current equal-spacing flag, and only for Text and Mask
    ' editors; cells with other editors are left unchanged.
    Dim SheetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)

    Dim MaxlengthNumber As Integer

    ' The redraw action runs both before and after the text change.
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    'Editorごとに設定
    Select Case CType(SheetCell.Editor, GridEditor).GetType.Name
        Case "TextEditor"
            Dim TextCell As TextEditor = CType(SheetCell.Editor, TextEditor)

            If Me.IsEqualizeText(CellPos) Then

                Dim m_MyMan As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)

                If m_MyMan Is Nothing Then
                    '未設定のセルの場合、管理情報のみを作成し、現状を取得する
                    Me.SupplementCellData(CellPos)
                    m_MyMan = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
                End If

                ' Choosing the length: EqualizeLength 0 uses the editor's MaxLength, MaxLength 0
                ' uses EqualizeLength, otherwise the smaller of the two. Example: 10 and 6 give 6,
                ' 4 and 6 give 4, and both zero gives 0.
                If m_MyMan.EqualizeLength = 0 Then
                    MaxlengthNumber = TextCell.MaxLength
                ElseIf TextCell.MaxLength = 0 Then
                    MaxlengthNumber = m_MyMan.EqualizeLength
                ElseIf m_MyMan.EqualizeLength > TextCell.MaxLength Then
                    MaxlengthNumber = TextCell.MaxLength
                Else
                    MaxlengthNumber = m_MyMan.EqualizeLength
                End If

                ' The text is rewritten by the library's EqualizeText with the chosen length and
                ' then centered, which is why Popup hides the alignment checks in this mode.
                SheetCell.Text = Strings.EqualizeText(SheetCell.Text, MaxlengthNumber)
                SheetCell.AlignHorizontal = AlignHorizontal.Center
            Else
                ' Turning equal spacing off strips all spaces with RemoveSpace, including spaces
                ' the user typed.
                SheetCell.Text = Strings.RemoveSpace(SheetCell.Text)
            End If
        Case "MaskEditor"
            Dim MaskCell As MaskEditor = CType(SheetCell.Editor, MaskEditor)

            If Me.IsEqualizeText(CellPos) Then

                ' The record is read without a null check because IsEqualizeText on the line above
                ' has already created it if it was missing.
                Dim m_MyMan As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
                Dim m_iLengthCnt As Integer

                m_iLengthCnt = 0
                Dim maskSegments() As String
                Dim ansiStr As String
                Dim AnserStr As String
                ansiStr = MaskCell.Format.Pattern
                ' For a mask, the limit is summed over the segments split at '}', taking the
                ' part after the first comma of each. A segment with no comma, or with its
                ' comma at position 0, adds nothing.
                maskSegments = ansiStr.Split("}"c)

                ' Worked trace: the string "A{3,5}B{2,4}" splits into "A{3,5", "B{2,4" and an
                ' empty piece; the comma indexes 3 and 3 leave "5" and "4", so the count is 9.
                For Each AnserStr In maskSegments
                    Dim Sp As Integer
                    Dim kLen As String
                    Sp = AnserStr.IndexOf(",")
                    If Sp > 0 Then
                        kLen = AnserStr.Remove(0, Sp + 1)
                        m_iLengthCnt = m_iLengthCnt + NullReplace.NInt(kLen)
                    End If
                Next

                ' Same selection rule as the text editor, with the summed count standing in for
                ' MaxLength.
                If m_MyMan.EqualizeLength = 0 Then
                    MaxlengthNumber = m_iLengthCnt
                ElseIf m_iLengthCnt = 0 Then
                    MaxlengthNumber = m_MyMan.EqualizeLength
                ElseIf m_MyMan.EqualizeLength > m_iLengthCnt Then
                    MaxlengthNumber = m_iLengthCnt
                Else
                    MaxlengthNumber = m_MyMan.EqualizeLength
                End If

                SheetCell.Text = Strings.EqualizeText(SheetCell.Text, MaxlengthNumber)
                SheetCell.AlignHorizontal = AlignHorizontal.Center
            Else
                SheetCell.Text = Strings.RemoveSpace(SheetCell.Text)
            End If
    End Select

    m_MySheet.KeyAction(MKeyAction.CellToRedraw)
End Sub

''' <summary>
''' 均等割り文字長さ設定
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <param name="Length">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetCellEqualizeLength(ByVal CellPos As MPosition, ByVal Length As Integer)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Only stored; the text is not rewritten until SetCellEqualizeText runs again.
    CellMgr.EqualizeLength = Length
End Sub
''' <summary>
''' 均等割り文字長さを取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function GetCellEqualizeLength(ByVal CellPos As MPosition) As Integer
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    Return CellMgr.EqualizeLength
End Function

''' <summary>
''' マスクエディタを標準テキストエディタで代用する設定
''' </summary>
''' <param name="CellPos">設定対象のセル位置</param>
''' <param name="Status">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetIsCellSubstituteTextEditor(ByVal CellPos As MPosition, _
              ByVal Status As Boolean)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, _
                                                CellPos.Column, _
                                                CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Read by GetDBValue, where it decides whether a mask cell returns text or value, and copied
    ' by CopyCellManager. CellNotifyProcess uses the class-level flag instead.
    CellMgr.IsSubstituteTextEditor = Status
End Sub
''' <summary>
''' マスクエディタを標準テキストエディタで代用する設定を取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function IsCellSubstituteTextEditor(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, _
                                                CellPos.Column, _
                                                CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, _
                                CellPos.Column, _
                                CellPos.Row)
    End If
    Return CellMgr.IsSubstituteTextEditor
End Function


#End Region
#Region "結果セル設定"
''' <summary>
''' 結果セル設定
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <param name="Status">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetResultCell(ByVal CellPos As MPosition, ByVal Status As Boolean)
    '現状と同じ場合、処理を行わない
    If Me.IsResultCell(CellPos) = Status And Status Then Exit Sub

    ' The early exit above fires only when the cell is already a result cell and Status is True,
    ' so a call with False is always processed and rebuilds the menu even on a normal cell.
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    Dim SheetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    '前に結果セルでなかったセルに設定するか、
    '結果セル設定を外すときにはコンテキストメニューを設定し直す
    If CellMgr.MyContext Is Nothing Or Not Status Then Me.SetJalnorexContextMenu(CellPos)

    ' The overwrite item and a separator go in at positions 0 and 1. When the menu was not
    ' rebuilt, they are inserted into the existing menu that is already attached to the editor.
    If Status Then
        'メニュー項目の設定
        CellMgr.OverWriteMenu = New System.Windows.Forms.MenuItem("上書きする(&W)")
        ' The item starts enabled only if UseOverWrite allows it; SetCellUseOverWrite changes it
        ' later.
        CellMgr.OverWriteMenu.Enabled = CellMgr.UseOverWrite
        CellMgr.MyContext.MenuItems.Add(0, CellMgr.OverWriteMenu)
        CellMgr.MyContext.MenuItems.Add(1, New System.Windows.Forms.MenuItem("-"))
    End If
    'Editorごとにメニューと読み取り専用を設定
    Select Case CType(SheetCell.Editor, GridEditor).GetType.Name
        Case "TextEditor"
            Dim TextCell As New TextEditor
            TextCell = CType(SheetCell.Editor, TextEditor)
            TextCell.ContextMenu = CellMgr.MyContext
            ' A result cell is read-only until SetCellWriteOnly(True) turns overwrite on, which
            ' makes the editor editable again.
            TextCell.ReadOnly = Status
            SheetCell.Editor = TextCell
        Case "NumberEditor"
            Dim NumberCell As New NumberEditor
            NumberCell = CType(SheetCell.Editor, NumberEditor)
            NumberCell.ContextMenu = CellMgr.MyContext
            NumberCell.ReadOnly = Status
            SheetCell.Editor = NumberCell
        Case "MaskEditor"
            Dim MaskCell As New MaskEditor
            MaskCell = CType(SheetCell.Editor, MaskEditor)
            MaskCell.ContextMenu = CellMgr.MyContext
            MaskCell.ReadOnly = Status
            SheetCell.Editor = MaskCell
    End Select
    ' Clearing the result flag also clears the overwrite flag, so LastEvent falls back to Focus,
    ' Error or empty.
    CellMgr.IsResultCell = Status
    If Not Status Then
        Me.ClearCellStatus(CellMgr, ConstEventOverWrite)
    End If
    ' A result cell with no pending event and UseOverWrite on gets the sheet's UseOverWrite colors
    ' in SetCellColorByManager.
    Me.SetCellColorByManager(CellPos)

    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

End Sub
''' <summary>
''' 結果セル設定状態を取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function IsResultCell(ByVal CellPos As MPosition) As Boolean
    ' Reading creates the record if missing, so a cell never set reports False.
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    Return CellMgr.IsResultCell
End Function
#End Region

#Region "上書き状態"
''' <summary>
''' 上書き・上書き禁止設定
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <param name="Value">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetCellWriteOnly(ByVal CellPos As MPosition, ByVal Value As Boolean)
    ' The cell and record are captured first; the record is created if missing before any
    ' comparison.
    Dim SheetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)

    ' The redraw action runs once before the flag comparison and again after the editors change.
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If

    '現状と同じ場合、処理を行わない
    If CellMgr.IsOverWrite = Value Then Exit Sub

    ' Turning overwrite on records OverWrite as the last event unless the cell is focused, because
    ' focus keeps display priority until the cell is left.
    If Value Then
        CellMgr.IsOverWrite = True
        '最終セルアクション = OverWrite;Focus
        If CellMgr.LastEvent <> ConstEventFocus Then CellMgr.LastEvent = ConstEventOverWrite
    Else
        Me.ClearCellStatus(CellMgr, ConstEventOverWrite)
    End If

    'Editorごとに読み取り専用を設定
    Select Case CType(SheetCell.Editor, GridEditor).GetType.Name
        Case "TextEditor"
            Dim TextCell As TextEditor = CType(SheetCell.Editor, TextEditor)
            TextCell.ReadOnly = Not Value
            SheetCell.Editor = TextCell
        Case "NumberEditor"
            Dim NumberCell As NumberEditor = CType(SheetCell.Editor, NumberEditor)
            NumberCell.ReadOnly = Not Value
            SheetCell.Editor = NumberCell
        Case "MaskEditor"
            Dim MaskCell As MaskEditor = CType(SheetCell.Editor, MaskEditor)
            MaskCell.ReadOnly = Not Value
            SheetCell.Editor = MaskCell
    End Select

    ' After the redraw the menu check mark, the colors and the sheet's OverWriteCheckedChange
    ' notification follow. The menu item is expected to exist, as it does for cells made result
    ' cells by SetResultCell.
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    'メニュー項目のステータスを更新
    CellMgr.OverWriteMenu.Checked = Value
    '色を更新
    Me.SetCellColorByManager(CellPos)

    '暫定対応：上書き状態変更イベント発生
    m_MySheet.OverWriteCheckedChange(CellPos)
End Sub
''' <summary>
''' 上書き状態を取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function IsCellWriteOnly(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Returns the overwrite flag, not the editor's ReadOnly state; the two are kept opposite by
    ' SetCellWriteOnly.
    Return CellMgr.IsOverWrite
End Function
''' <summary>
''' 上書き描画制御
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <param name="Enable">設定状態</param>
''' <remarks>
''' </remarks>
Public Sub SetCellUseOverWrite(ByVal CellPos As MPosition, ByVal Enable As Boolean)
    ' For a result cell, Enable controls the menu item and ReadOnly becomes Enable and not
    ' IsOverWrite. Example: Enable False gives ReadOnly False, so the cell is editable without
    ' overwrite; Enable True with overwrite off gives ReadOnly True.
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    If CellMgr.IsResultCell Then
        CellMgr.OverWriteMenu.Enabled = Enable
        'Editorごとに読み取り専用を設定
        Dim SheetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
        Select Case CType(SheetCell.Editor, GridEditor).GetType.Name
            Case "TextEditor"
                Dim TextCell As TextEditor = CType(SheetCell.Editor, TextEditor)
                TextCell.ReadOnly = Enable AndAlso Not CellMgr.IsOverWrite
                SheetCell.Editor = TextCell
            Case "NumberEditor"
                Dim NumberCell As NumberEditor = CType(SheetCell.Editor, NumberEditor)
                NumberCell.ReadOnly = Enable AndAlso Not CellMgr.IsOverWrite
                SheetCell.Editor = NumberCell
            Case "MaskEditor"
                Dim MaskCell As MaskEditor = CType(SheetCell.Editor, MaskEditor)
                MaskCell.ReadOnly = Enable AndAlso Not CellMgr.IsOverWrite
                SheetCell.Editor = MaskCell
        End Select
    End If
    ' The flag is stored for non-result cells too, so a later SetResultCell uses it to enable the
    ' overwrite item, and colors use it to choose between overwrite colors and basic colors.
    CellMgr.UseOverWrite = Enable
    Me.SetCellColorByManager(CellPos)

    m_MySheet.KeyAction(MKeyAction.CellToRedraw)
End Sub
''' <summary>
''' 上書き描画制御を取得
''' </summary>
''' <param name="CellPos">セル位置</param>
''' <remarks>
''' </remarks>
Public Function GetCellUseOverWrite(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Reading creates the record if missing; a fresh record reports True.
    Return CellMgr.UseOverWrite
End Function
#End Region

#Region "コンテキストメニュー設定処理"
''' <summary>
''' コンテキストメニュー設定
''' </summary>
''' <param name="MyMenu">設定するメニュー</param>
''' <param name="MyCell">設定対象のシート上のセル</param>
''' <remarks>
''' </remarks>
Private Sub SetContextMenu(ByVal MyMenu As System.Windows.Forms.ContextMenu, ByVal MyCell As MCell)
    ' Attaches the menu to the editor and writes the editor back to the cell. Only these six
    ' editor types get a menu; any other editor type is left without one.
    Select Case CType(MyCell.Editor, GridEditor).GetType.Name
        Case "TextEditor"
            Dim TextCell As New TextEditor
            TextCell = CType(MyCell.Editor, TextEditor)
            TextCell.ContextMenu = MyMenu
            MyCell.Editor = TextCell
        Case "NumberEditor"
            Dim NumberCell As New NumberEditor
            NumberCell = CType(MyCell.Editor, NumberEditor)
            NumberCell.ContextMenu = MyMenu
            MyCell.Editor = NumberCell
        Case "ComboBoxEditor"
            Dim ComboCell As New ComboBoxEditor
            ComboCell = CType(MyCell.Editor, ComboBoxEditor)
            ComboCell.ContextMenu = MyMenu
            MyCell.Editor = ComboCell
        Case "SuperiorComboEditor"
            Dim SComboCell As New SuperiorComboEditor
            SComboCell = CType(MyCell.Editor, SuperiorComboEditor)
            SComboCell.ContextMenu = MyMenu
            MyCell.Editor = SComboCell
        Case "DateEditor"
            Dim DateCell As New DateEditor
            DateCell = CType(MyCell.Editor, DateEditor)
            DateCell.ContextMenu = MyMenu
            MyCell.Editor = DateCell
        Case "MaskEditor"
            Dim MaskCell As New MaskEditor
            MaskCell = CType(MyCell.Editor, MaskEditor)
            MaskCell.ContextMenu = MyMenu
            MyCell.Editor = MaskCell
    End Select
End Sub

''' <summary>
''' コンテキストメニュー設定
''' </summary>
''' <remarks>
''' </remarks>
Private Sub SetJalnorexContextMenu()
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    ' Builds a fresh menu for every cell of the current table dimensions.
    For MTmp = 0 To m_MySheet.MaxMRows - 1
        For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
                Me.SetJalnorexContextMenu(New MPosition(MTmp, ColTmp, RowTmp))
            Next
        Next
    Next
End Sub
''' <summary>
''' コンテキストメニュー設定
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Private Sub SetJalnorexContextMenu(ByVal CellPos As MPosition)
    ' Each call builds a completely new menu and replaces every item field of the record. Callers
    ' that replace an existing menu call DisposeContextMenu first where needed, as InitSheet does.
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' The editor type name decides whether the equalize item and its separator are created.
    Dim EditorType As String = CType(m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, GridEditor).GetType.Name
    'メニュー項目の設定
    CellMgr.LeftMenu = New System.Windows.Forms.MenuItem("左寄せ")
    CellMgr.LeftMenu.Enabled = False
    CellMgr.RightMenu = New System.Windows.Forms.MenuItem("右寄せ")
    CellMgr.RightMenu.Enabled = False
    CellMgr.CenterMenu = New System.Windows.Forms.MenuItem("中央寄せ")
    CellMgr.CenterMenu.Enabled = False

    ' EqualizeMenu is created only for Text and Mask editors; GetMenuEqualizeEnabled gives
    ' False for other cells.
    If EditorType = "TextEditor" OrElse EditorType = "MaskEditor" Then
        CellMgr.EqualizeMenu = New System.Windows.Forms.MenuItem("均等割り")
        CellMgr.EqualizeMenu.Enabled = False
    End If

    ' The Undo, Cut, Copy, Paste and Select All states are not set here; the Popup handler sets
    ' them each time the menu opens.
    CellMgr.UndoMenu = New System.Windows.Forms.MenuItem("元に戻す(&U)")
    CellMgr.CutMenu = New System.Windows.Forms.MenuItem("切り取り(&T)")
    CellMgr.CopyMenu = New System.Windows.Forms.MenuItem("コピー(&C)")
    CellMgr.PasteMenu = New System.Windows.Forms.MenuItem("貼り付け(&P)")
    CellMgr.SelectAllMenu = New System.Windows.Forms.MenuItem("すべて選択(&A)")

    'ヘルプメニュー追加
    CellMgr.HelpMenu = New System.Windows.Forms.MenuItem("項目ヘルプ")

    '設定項目の追加
    CellMgr.MyContext = New System.Windows.Forms.ContextMenu
    ' Item order: Left, Right, Center, then a separator and Equalize for text and mask cells, then
    ' Undo, Cut, Copy, Paste, Select All and Help between separators. SetResultCell later puts the
    ' overwrite item and a separator in front.
    CellMgr.MyContext.MenuItems.Add(CellMgr.LeftMenu)
    CellMgr.MyContext.MenuItems.Add(CellMgr.RightMenu)
    CellMgr.MyContext.MenuItems.Add(CellMgr.CenterMenu)

    If EditorType = "TextEditor" OrElse EditorType = "MaskEditor" Then
        CellMgr.MyContext.MenuItems.Add("-")
        CellMgr.MyContext.MenuItems.Add(CellMgr.EqualizeMenu)
    End If

    CellMgr.MyContext.MenuItems.Add("-")
    CellMgr.MyContext.MenuItems.Add(CellMgr.UndoMenu)
    CellMgr.MyContext.MenuItems.Add("-")
    CellMgr.MyContext.MenuItems.Add(CellMgr.CutMenu)
    CellMgr.MyContext.MenuItems.Add(CellMgr.CopyMenu)
    CellMgr.MyContext.MenuItems.Add(CellMgr.PasteMenu)
    CellMgr.MyContext.MenuItems.Add("-")
    CellMgr.MyContext.MenuItems.Add(CellMgr.SelectAllMenu)
    CellMgr.MyContext.MenuItems.Add("-")
    'ヘルプメニュー追加
    CellMgr.MyContext.MenuItems.Add(CellMgr.HelpMenu)
    ' The menu is attached last, after all items are in place.
    Me.SetContextMenu(CellMgr.MyContext, m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row))
End Sub

''' <summary>
''' 左寄せが有効であるかを設定する
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <param name="Enabled">有効/無効の設定値</param>
''' <remarks>
''' </remarks>
Public Sub SetMenuLeftEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' A later menu rebuild resets this to disabled, except in CopyCellManager, which copies the
    ' enabled state across.
    CellMgr.LeftMenu.Enabled = Enabled
End Sub
''' <summary>
''' 右寄せが有効であるかを設定する
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <param name="Enabled">有効/無効の設定値</param>
''' <remarks>
''' </remarks>
Public Sub SetMenuRightEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Same lifetime as the left item: rebuilding the menu resets it to disabled.
    CellMgr.RightMenu.Enabled = Enabled
End Sub
''' <summary>
''' 中央寄せが有効であるかを設定する
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <param name="Enabled">有効/無効の設定値</param>
''' <remarks>
''' </remarks>
Public Sub SetMenuCenterEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Same lifetime as the other alignment items.
    CellMgr.CenterMenu.Enabled = Enabled
End Sub
''' <summary>
''' 均等割りが有効であるかを設定する
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <param name="Enabled">有効/無効の設定値</param>
''' <remarks>
''' </remarks>
Public Sub SetMenuEqualizeEnabled(ByVal CellPos As MPosition, ByVal Enabled As Boolean)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Cells whose editor is neither Text nor Mask have no equalize item, so the call is ignored
    ' for them.
    If Not CellMgr.EqualizeMenu Is Nothing Then
        CellMgr.EqualizeMenu.Enabled = Enabled
    End If
End Sub

''' <summary>
''' 左寄せ有効状態取得
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Public Function GetMenuLeftEnabled(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    ' Reading creates the record if missing, which also builds its menu with this item disabled.
    Return CellMgr.LeftMenu.Enabled
End Function
''' <summary>
''' 右寄せ有効状態取得
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Public Function GetMenuRightEnabled(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    Return CellMgr.RightMenu.Enabled
End Function
''' <summary>
''' 中央寄せ有効状態取得
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Public Function GetMenuCenterEnabled(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    Return CellMgr.CenterMenu.Enabled
End Function
''' <summary>
''' 均等割り有効状態取得
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Public Function GetMenuEqualizeEnabled(ByVal CellPos As MPosition) As Boolean
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    If CellMgr.EqualizeMenu Is Nothing Then Return False
    Return CellMgr.EqualizeMenu.Enabled
End Function

''' <summary>
''' コンテキストメニューの開放
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Private Sub DisposeContextMenu(ByVal CellPos As MPosition)
    ' Disposes the menu and every item the record holds. The fields still reference the disposed
    ' objects afterward, so SetJalnorexContextMenu is called next to replace them.
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If Not CellMgr Is Nothing Then
        With CellMgr
            If Not .MyContext Is Nothing Then .MyContext.Dispose()
            If Not .LeftMenu Is Nothing Then .LeftMenu.Dispose()
            If Not .RightMenu Is Nothing Then .RightMenu.Dispose()
            If Not .CenterMenu Is Nothing Then .CenterMenu.Dispose()
            If Not .EqualizeMenu Is Nothing Then .EqualizeMenu.Dispose()
            If Not .UndoMenu Is Nothing Then .UndoMenu.Dispose()
            If Not .CutMenu Is Nothing Then .CutMenu.Dispose()
            If Not .CopyMenu Is Nothing Then .CopyMenu.Dispose()
            If Not .PasteMenu Is Nothing Then .PasteMenu.Dispose()
            If Not .SelectAllMenu Is Nothing Then .SelectAllMenu.Dispose()
            If Not .HelpMenu Is Nothing Then .HelpMenu.Dispose()
        End With
    End If
End Sub

#End Region

#Region "色再構成処理"
''' <summary>
''' すべてのセルについて設定されている色の再構成を行う
''' </summary>
''' <remarks>
''' </remarks>
Private Sub RefreshCellColor()
    ' Reapplies colors to every cell from its record; cells without a record keep their current
    ' colors.
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    For MTmp = 0 To m_MySheet.MaxMRows - 1
        For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
                Me.SetCellColorByManager(New MPosition(MTmp, ColTmp, RowTmp))
            Next
        Next
    Next
End Sub
''' <summary>
''' 管理テーブル上の設定に応じてセル表示色を設定する
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Private Sub SetCellColorByManager(ByVal CellPos As MPosition)
    ' Cells without a record are left as they are. Any LastEvent value other than the four listed
    ' also leaves the colors untouched.
    Dim MyCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If Not CellMgr Is Nothing Then
        With CellMgr
            Select Case .LastEvent
                Case ConstEventFocus
                    If Not m_MySheet.AlterLineColor Then
                        MyCell.BackColor = m_MySheet.FocusBackColor
                        MyCell.ForeColor = m_MySheet.FocusForeColor
                    Else
                        ' With alternate line colors, even MRow indexes take the Odd focus colors
                        ' and odd ones the Even colors, matching InitSheet's pattern where index 0
                        ' uses OddBackColor. Example: MRow 3 gives 3 Mod 2 = 1, so the Even focus
                        ' colors are used.
                        If CellPos.MRow Mod 2 = 0 Then
                            MyCell.BackColor = m_MySheet.OddFocusBackColor
                            MyCell.ForeColor = m_MySheet.OddFocusForeColor
                        Else
                            MyCell.BackColor = m_MySheet.EvenFocusBackColor
                            MyCell.ForeColor = m_MySheet.EvenFocusForeColor
                        End If
                    End If
                ' Error colors are fixed and ignore line alternation.
                Case ConstEventError
                    'エラー背景色
                    MyCell.BackColor = Color.FromArgb(255, 48, 48)
                    MyCell.ForeColor = Color.White
                Case ConstEventOverWrite
                    ' When overwrite display is disabled, the cell shows its basic colors even
                    ' though the overwrite flag is set.
                    If .UseOverWrite Then
                        MyCell.BackColor = m_MySheet.OverWriteBackColor
                        MyCell.ForeColor = m_MySheet.OverWriteForeColor
                    Else
                        MyCell.BackColor = .BasicBackColor
                        MyCell.ForeColor = .BasicForeColor
                    End If
                Case ""
                    '初期表示色、色交互表示などは、テーブルに従う
                    If .IsResultCell And .UseOverWrite Then
                        MyCell.BackColor = m_MySheet.UseOverWriteBackColor
                        MyCell.ForeColor = m_MySheet.UseOverWriteForeColor
                    Else
                        MyCell.BackColor = .BasicBackColor
                        MyCell.ForeColor = .BasicForeColor
                    End If
            End Select
        End With
    End If
End Sub
''' <summary>
''' セルが色交互表示時の代替え色であるかをチェックする
''' </summary>
''' <param name="CellPos">設定対象のシート上のセル位置</param>
''' <remarks>
''' </remarks>
Private Function IsAlternateColor(ByVal CellPos As MPosition) As Boolean
    ' Color.Equals compares the whole structure, so a named color and an ARGB color with the same
    ' value do not count as equal here.
    Dim BasicBackColor As Color = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).BackColor
    Dim AlternateBackColor As Color = m_MySheet.BackColor
    Return BasicBackColor.Equals(AlternateBackColor)
End Function
#End Region

#Region "色操作"
''' <summary>
''' 基本表示色を設定する
''' </summary>
''' <param name="CellPos">設定対象のコントロール上のセル位置</param>
''' <param name="BackColor">設定背景色</param>
''' <remarks>
''' </remarks>
Public Sub SetCellBackColor(ByVal CellPos As MPosition, ByVal BackColor As Color)
    ' The color becomes the basic color and is also painted at once, even on a cell currently
    ' showing focus or error; the next SetCellColorByManager call restores the state color.
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    CellMgr.BasicBackColor = BackColor
    m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).BackColor = BackColor
End Sub
''' <summary>
''' 基本表示色ForeColorを設定する
''' </summary>
''' <param name="CellPos">設定対象のコントロール上のセル位置</param>
''' <param name="ForeColor">設定文字色</param>
''' <remarks>
''' </remarks>
Public Sub SetCellForeColor(ByVal CellPos As MPosition, ByVal ForeColor As Color)
    ' Same as SetCellBackColor, for the text color.
    Dim CellMgr As MCellManager = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    If CellMgr Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(CellPos)
        CellMgr = m_ManageTable(CellPos.MRow, CellPos.Column, CellPos.Row)
    End If
    CellMgr.BasicForeColor = ForeColor
    m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).ForeColor = ForeColor
End Sub
#End Region

#Region "シート情報再構成"
''' <summary>
''' Sheet情報の再構成（起動時にセル情報が再構成されているが、ここでの再構成にてカラム情報等も設定の対象とする）
''' </summary>
''' <remarks>
''' </remarks>
Public Sub InitSheet()
    ' Redraw is suspended during the rebuild and restored at the end only if it was on to begin
    ' with.
    Dim RD_MODE As Boolean = m_MySheet.Redraw
    If RD_MODE Then
        m_MySheet.Redraw = False
    End If
    'Template情報の設定
    m_MyCellTemplate = m_MySheet.Template.Cells

    '色交互表示背景色
    '前件の処理で「前々件の処理を誤って引き継ぐため」を対応するため、２行目を設定するように変更
    Dim Colors(1) As Color
    ' The sheet always runs with a two-entry row color pattern. With alternation off, both entries
    ' are the sheet's BackColor, so the pattern is uniform.
    If m_MySheet.AlterLineColor Then
        Colors(0) = m_MySheet.OddBackColor
        Colors(1) = m_MySheet.EvenBackColor
    Else
        Colors(0) = m_MySheet.BackColor
        Colors(1) = m_MySheet.BackColor
    End If
    m_MySheet.AlternateMRowColor = True
    m_MySheet.MRowColorPattern = Colors

    'Verify用のテキストボックスを設定
    Dim TextBox As System.Windows.Forms.TextBox = Nothing
    ' Holds the control that had focus, so focus can be returned to it after the rebuild.
    Dim CurrentControl As System.Windows.Forms.Control = Nothing

    'フォーカスを控えてからテキストボックスを作成する
    If m_MySheet.FindForm IsNot Nothing Then
        ' Only direct children of the form are scanned; a focused control inside a container is
        ' not found, and then nothing is refocused later.
        For Each MyControl As System.Windows.Forms.Control In m_MySheet.FindForm.Controls
            If MyControl.Focused Then
                CurrentControl = MyControl
                Exit For
            End If
        Next

        ' The hidden text box is added and asked for focus before the rebuild; it is removed and
        ' disposed afterward, and the remembered control is refocused.
        TextBox = New System.Windows.Forms.TextBox
        TextBox.Visible = False
        m_MySheet.FindForm.Controls.Add(TextBox)
        TextBox.Focus()
    End If

    ' The active cell is left on the old table first, so its tip is closed and its focus state
    ' cleared before the records are discarded.
    If m_MySheet.ActivePosition.Row > -1 And Not m_ManageTable Is Nothing Then
        If m_ManageTable.Length > 0 Then
            Me.CellLeaved(m_MySheet.ActivePosition)
        End If
    End If

    ' The old menus are disposed before the table is dropped, because the new records build their
    ' own.
    If Not m_ManageTable Is Nothing Then
        Dim OldM As Integer
        Dim OldC As Integer
        Dim OldR As Integer
        For OldM = 0 To UBound(m_ManageTable, 1)
            For OldC = 0 To UBound(m_ManageTable, 2)
                For OldR = 0 To UBound(m_ManageTable, 3)
                    Me.DisposeContextMenu(New MPosition(OldM, OldC, OldR))
                Next
            Next
        Next
    End If
    '管理テーブルの内容をすべて初期化
    m_ManageTable = Nothing
    ' The table is sized from the sheet's current MaxMRows and the new template. With zero MRows
    ' the first dimension is empty and the loops below do nothing.
    ReDim m_ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
    Dim MTemp As Integer
    Dim ColTemp As Integer
    Dim RowTemp As Integer
    ' Unlike InitCell, every record is created eagerly here, and each gets its colors, a fresh
    ' menu and its editor format.
    For MTemp = 0 To m_MySheet.MaxMRows - 1
        For RowTemp = 0 To m_MyCellTemplate.MaxRows - 1
            For ColTemp = 0 To m_MyCellTemplate.MaxColumns - 1
                Dim MyCellPos As MPosition = New MPosition(MTemp, ColTemp, RowTemp)
                m_ManageTable(MTemp, ColTemp, RowTemp) = Me.SetInitCellData(MyCellPos)
                Me.SetCellColorByManager(MyCellPos)
                'コンテキストメニュー反映
                Me.DisposeContextMenu(MyCellPos)
                Me.SetJalnorexContextMenu(MyCellPos)

                'Editorの設定
                Me.SetCellEditorFormat(MyCellPos)
            Next
        Next
    Next

    'Verify用のテキストボックスを解放
    If m_MySheet.FindForm IsNot Nothing Then
        ' Same condition as the creation above, so the text box is removed only when it was
        ' created.
        m_MySheet.FindForm.Controls.Remove(TextBox)
        TextBox.Dispose()
        If CurrentControl IsNot Nothing Then
            CurrentControl.Focus()
        End If
    End If
    ' Function-key shortcuts are removed again, because this runs after template changes.
    Me.SetFuncKey()

    ' When the sheet has focus, the active cell is entered again so it regains its focus color and
    ' its tip.
    If m_MySheet.Focused Then
        '2009.1.22 ActivePosition.IsFocused=Falseが永久に続く場合があるため追加
        If Not m_MySheet.ActivePosition.MRow = -1 Then
            '現在のセルをチェックする
            Me.CellEntered(m_MySheet.ActivePosition)
        End If
    End If
    If RD_MODE Then
        m_MySheet.Redraw = RD_MODE
    End If
End Sub

''' <summary>
''' Sheet情報の再構成
''' </summary>
''' <remarks>
''' </remarks>
Public Sub InitCell()
    'Template情報の設定
    m_MyCellTemplate = m_MySheet.Template.Cells
    '管理テーブルの内容をすべて初期化
    m_ManageTable = Nothing

    ' Sizes the table but leaves every record Nothing; accessors create records lazily. Old
    ' records and their menus are not disposed here, unlike in InitSheet.
    ReDim m_ManageTable(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
    Me.SetFuncKey()

    '開始時にはセルの初期化を行わないように修正するため以下の処理をスキップする様反転
    If Not (m_MySheet.ActivePosition.MRow = -1 And _
            m_MySheet.ActivePosition.Column = -1 And _
            m_MySheet.ActivePosition.Row = -1) Then
        '現在のセルをチェックする
        Me.SupplementCellData(m_MySheet.ActivePosition)
    End If

End Sub
#End Region

#Region "セルにEditor形式の再構成"
''' <summary>
''' セルにEditor形式の再構成
''' </summary>
''' <param name="CellPos">対象のセル位置</param>
''' <remarks>
''' </remarks>
Private Sub SetCellEditorFormat(ByVal CellPos As MPosition)
    ' Normalizes editor settings: spin-on-keys is turned off for mask, number and date editors,
    ' the spin increment is set to zero for number and date, and date editors get a fixed default
    ' value. The editor is then written back to the cell.
    Dim SheetCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Select Case CType(SheetCell.Editor, GridEditor).GetType.Name
        Case "TextEditor"
            Dim TextCell As TextEditor = CType(SheetCell.Editor, TextEditor)
            SheetCell.Editor = TextCell
        Case "MaskEditor"
            Dim MaskCell As MaskEditor = CType(SheetCell.Editor, MaskEditor)
            MaskCell.SpinOnKeys = False
            SheetCell.Editor = MaskCell
        Case "NumberEditor"
            Dim NumberCell As NumberEditor = CType(SheetCell.Editor, NumberEditor)
            NumberCell.SpinOnKeys = False
            NumberCell.SpinIncrement = 0
            SheetCell.Editor = NumberCell
        Case "ComboBoxEditor"
            Dim ComboCell As ComboBoxEditor = CType(SheetCell.Editor, ComboBoxEditor)
            SheetCell.Editor = ComboCell
        Case "SuperiorComboEditor"
            Dim SComboCell As SuperiorComboEditor = CType(SheetCell.Editor, SuperiorComboEditor)
            SheetCell.Editor = SComboCell
        Case "DateEditor"
            Dim DateCell As DateEditor = CType(SheetCell.Editor, DateEditor)
            DateCell.SpinOnKeys = False
            DateCell.SpinIncrement = 0
            DateCell.DefaultValue = New Date(2000, 1, 1, 0, 0, 0)
            DateCell.UseDefaultValue = True
            SheetCell.Editor = DateCell
    End Select
End Sub
#End Region

#Region "シートのファンクションキー無効"
''' <summary>
''' シートのファンクションキー無効
''' </summary>
''' <remarks>
''' </remarks>
Friend Sub SetFuncKey()
    ' Each flag removes its shortcut; nothing here adds a shortcut back, so clearing a flag later
    ' does not restore the key.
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
#End Region

#Region "項目ヘルプの処理"
''' <summary>
''' 項目ヘルプを表示する
''' </summary>
''' <param name="CellPos">対象のセル位置</param>
''' <remarks>
''' </remarks>
Public Overridable Sub OnDisplayHelp(ByVal CellPos As MPosition)
    ' Acts only in item-help mode, and a cell with an empty Key is skipped. The help ID is the
    ' sheet name joined directly to the key with no separator, unlike ShowAutoHelp.
    If HelpController.Instance.IsItemHelp Then
        Dim Key As String = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row).Key
        If Key <> "" Then
            HelpController.Instance.ShowItemHelpForGrid(CType(m_MySheet.FindForm(), FormBase), m_MySheet.Name + Key)
        End If
    End If
End Sub

''' <summary>
''' 項目ヘルプを表示する(ヘルプ用コード指定)
''' </summary>
''' <param name="HelpID">対象のセルのヘルプ用コード</param>
''' <remarks>
''' </remarks>
Public Sub ShowCellHelp(ByVal HelpID As String)
    ' The hosting form is cast to FormBase, so this expects the sheet to sit on one.
    HelpController.Instance.ShowItemHelpForGrid(CType(m_MySheet.FindForm(), FormBase), HelpID)
End Sub

''' <summary>
''' 自動項目ヘルプ表示
''' </summary>
''' <param name="CellKey">セル項目コード</param>
''' <remarks>
''' </remarks>
Public Sub ShowAutoHelp(ByVal CellKey As String)
    ' Example: a sheet named "Sheet1" and a cell key "Qty" give "Sheet1" for the whole-sheet kind
    ' and "Sheet1_Qty" for the item kind. Any other HelpKind value shows nothing.
    Select Case m_MySheet.HelpKind
        Case FwkConst.MultiRowSheetHelpKind.GridEtc
            '全体ヘルプ
            ShowCellHelp(m_MySheet.Name)
        Case FwkConst.MultiRowSheetHelpKind.GridItem
            '項目ヘルプ
            ShowCellHelp(m_MySheet.Name + "_" + CellKey)
    End Select
End Sub

#End Region

#Region "クリックされたセル位置を返す"
''' <summary>
''' MouseEventArgsからセル位置を返す
''' </summary>
''' <returns>セル位置</returns>
''' <remarks>
''' </remarks>
Public Function GetClickedCell(ByVal e As System.Windows.Forms.MouseEventArgs) As MPosition
    ' Finds the MRow whose full rectangle holds the point first, then the template cell inside it.
    ' A point outside every MRow, or inside one but outside all its cells, returns (-1, -1, -1).
    With m_MySheet
        Dim ColMax As Integer = .Template.Cells.MaxColumns - 1
        Dim RowMax As Integer = .Template.Cells.MaxRows - 1
        Dim inRect As Boolean = False
        Dim ri As Integer
        For ri = 0 To .MaxMRows - 1
            Dim mr As MRange = New MRange(New MPosition(ri, 0, 0), New MPosition(ri, ColMax, RowMax))
            If .RangeToRectangle(mr).Contains(e.X, e.Y) Then
                inRect = True
                Exit For
            End If
        Next
        If inRect = True Then
            Dim ci As Integer, rw As Integer
            For ci = 0 To .Template.Cells.MaxColumns - 1
                For rw = 0 To .Template.Cells.MaxRows - 1
                    Dim mp As MPosition = New MPosition(ri, ci, rw)
                    If .PositionToRectangle(mp).Contains(e.X, e.Y) Then
                        Return mp
                    End If
                Next
            Next
        End If
        Return New MPosition(-1, -1, -1)
    End With
End Function
#End Region

#Region "選択移動・編集開始処理"
''' <summary>
''' 次にアクティブになるセル位置を取得する(単一行)
''' </summary>
''' <param name="NowPos">現在のセル位置</param>
''' <param name="MoveDirect">移動する方向</param>
''' <param name="IsFoward">前進方向</param>
''' <returns>次にアクティブになるセル位置</returns>
''' <remarks>
''' </remarks>
Private Function GetNextCellPosition(ByVal NowPos As MPosition, _
                                     ByVal MoveDirect As JalnorexMultiRowSheetEx.Direction, _
                                     ByVal IsFoward As Boolean) As MPosition
    ' NextPos is recomputed in a GoTo loop that skips cells which cannot take input. MyActivePos
    ' keeps the starting position so the loop stops if it wraps back there.
    Dim NextPos As MPosition
    Dim MyActivePos As MPosition = NowPos
RECURSION:
    '***カーソルがセルに入っていない状態から始める場合***
    If NowPos.IsEmpty Then
        'アクティブセルでないので前からでも後ろからでもOK
        If IsFoward Then
            ' Starting with no active cell, a forward move begins at the first cell; a backward
            ' move targets the last template column and row.
            NextPos = New MPosition(0, 0, 0)
        Else
            NextPos = New MPosition(m_MyCellTemplate.MaxRows - 1, _
                                    m_MyCellTemplate.MaxColumns - 1, _
                                    m_MyCellTemplate.MaxRows - 1)
        End If
        'セル設定範囲の先頭セルベース処理
    ElseIf NowPos.MRow = 0 And NowPos.Column = 0 And NowPos.Row = 0 And Not IsFoward Then
        '先頭位置からSHIFT+TABは前の行の最後のカラムへの移動に、
        Dim VarTmp As JalnorexMultiRowSheetEx.LastCellEnter = m_MySheet.LastEnter
        ' Backward from the very first cell, the NextControl setting moves focus to the previous
        ' control and returns Empty; otherwise the move wraps to the last cell of the last MRow.
        If VarTmp = JalnorexMultiRowSheetEx.LastCellEnter.NextControl Then
            m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
            Return MPosition.Empty
        End If
        NextPos = New MPosition(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)

        '設定範囲の終端セルの場合、LastEnterを確認する
    ElseIf NowPos.MRow = (m_MySheet.MaxMRows - 1) And NowPos.Column = (m_MyCellTemplate.MaxColumns - 1) And NowPos.Row = (m_MyCellTemplate.MaxRows - 1) And IsFoward Then

        ' Forward from the very last cell, LastEnter decides: AddLine appends an MRow and moves
        ' into it, NextControl leaves the sheet, and TopCell wraps to the first cell.
        Dim VarTmp As JalnorexMultiRowSheetEx.LastCellEnter = m_MySheet.LastEnter

        '行追加中のシート入力中のため属性設定を追加
        Select Case VarTmp
            Case JalnorexMultiRowSheetEx.LastCellEnter.AddLine
                AddLine()
                If MoveDirect = JalnorexMultiRowSheetEx.Direction.Horizontal Then
                    ' After AddLine the new MRow is the last one. A horizontal move starts at its
                    ' first cell, and a vertical move keeps the current column and row.
                    NextPos = New MPosition(m_MySheet.MaxMRows - 1, 0, 0)
                Else
                    '移動に、
                    NextPos = New MPosition(m_MySheet.MaxMRows - 1, NowPos.Column, NowPos.Row)
                End If
                Exit Select
            Case JalnorexMultiRowSheetEx.LastCellEnter.NextControl
                m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                Return MPosition.Empty
            Case JalnorexMultiRowSheetEx.LastCellEnter.TopCell
                NextPos = New MPosition(0, 0, 0)
                Exit Select
            Case Else

        End Select
        'その途中のセルの場合
    Else
        ' Horizontal moves step through columns. At the end of a template row they leave the sheet
        ' in Vertical view mode; otherwise they go to the next template row, then to the next
        ' MRow. Example: with 3 columns and 2 rows, (0,2,0) goes to (0,0,1) and (0,2,1) goes to
        ' (1,0,0).
        If MoveDirect = JalnorexMultiRowSheetEx.Direction.Horizontal Then
            If IsFoward Then
                '前進してシート終端の場合
                If NowPos.Column >= m_MyCellTemplate.MaxColumns - 1 Then
                    '縦送りの場合次のマルチの先頭へ
                    If m_MySheet.ViewMode = MViewMode.Vertical Then
                        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                        Return MPosition.Empty
                    End If
                    '横送りの場合
                    If NowPos.Row >= (m_MyCellTemplate.MaxRows - 1) Then
                        NextPos = New MPosition(NowPos.MRow + 1, 0, 0)
                    Else
                        NextPos = New MPosition(NowPos.MRow, 0, NowPos.Row + 1)
                    End If
                Else
                    NextPos = New MPosition(NowPos.MRow, NowPos.Column + 1, NowPos.Row)
                End If
            Else
                '逆方向に移動してシート先頭の処理
                If NowPos.Column <= 0 Then
                    '縦送りの場合前のマルチ最後へ
                    If m_MySheet.ViewMode = MViewMode.Vertical Then
                        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                        Return MPosition.Empty
                    End If
                    '横送りの場合前の行の最後のカラムへの移動に、
                    If NowPos.Row <= 0 Then
                        NextPos = New MPosition(NowPos.MRow - 1, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
                    Else
                        NextPos = New MPosition(NowPos.MRow, m_MyCellTemplate.MaxColumns - 1, NowPos.Row - 1)
                    End If
                Else
                    NextPos = New MPosition(NowPos.MRow, NowPos.Column - 1, NowPos.Row)
                End If
            End If
        Else
            ' Vertical moves step through MRows in the same column. At the last MRow they leave
            ' the sheet in Horizontal view, otherwise wrap to MRow 0 in the next column, then the
            ' next template row. Example: with 3 MRows, (2,1,0) goes to (0,2,0).
            If IsFoward Then
                '最終マルチ行の場合
                If NowPos.MRow >= m_MySheet.MaxMRows - 1 Then
                    '横送りの場合次のコントロールへ
                    If m_MySheet.ViewMode = MViewMode.Horizontal Then
                        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                        Return MPosition.Empty
                    End If
                    If NowPos.Column >= m_MyCellTemplate.MaxColumns - 1 Then
                        NextPos = New MPosition(0, 0, NowPos.Row + 1)
                    Else
                        NextPos = New MPosition(0, NowPos.Column + 1, NowPos.Row)
                    End If
                Else
                    NextPos = New MPosition(NowPos.MRow + 1, NowPos.Column, NowPos.Row)
                End If
            Else
                ' Backward vertical moves mirror this from MRow 0 to the last MRow of the previous
                ' column, or of the last column in the previous template row.
                If NowPos.MRow <= 0 Then
                    '横送りの場合前のコントロールへ
                    If m_MySheet.ViewMode = MViewMode.Horizontal Then
                        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
                        Return MPosition.Empty
                    End If
                    If NowPos.Column <= 0 Then
                        NextPos = New MPosition(m_MySheet.MaxMRows - 1, m_MyCellTemplate.MaxColumns - 1, NowPos.Row - 1)
                    Else
                        NextPos = New MPosition(m_MySheet.MaxMRows - 1, NowPos.Column - 1, NowPos.Row)
                    End If
                Else
                    NextPos = New MPosition(NowPos.MRow - 1, NowPos.Column, NowPos.Row)
                End If
            End If
        End If
    End If
    '結果が現位置と同じであるかのチェック(前進方向に行の最後から先頭位置へ移動し、入力を禁止時)
    If NextPos.Column = MyActivePos.Column And NextPos.MRow = MyActivePos.MRow And NextPos.Row = MyActivePos.Row Then
        ' Returning to the starting position ends the search there, so the loop cannot cycle
        ' forever when every other cell is skipped.
        Return NextPos
    End If

    Dim SheetCell As MCell = m_MySheet(NextPos.MRow, NextPos.Column, NextPos.Row)
    ' Cells that cannot activate, are disabled, sit in a hidden MRow, or use a display-only editor
    ' (label, link label, image, progress bar) are skipped, and the search continues from the
    ' skipped cell.
    If Not SheetCell.CanActivate Or Not SheetCell.Enabled _
        Or m_MySheet.GetMRow(NextPos.MRow).Hidden _
        Or TypeOf SheetCell.Editor Is LabelEditor _
        Or TypeOf SheetCell.Editor Is LinkLabelEditor _
        Or TypeOf SheetCell.Editor Is ImageEditor _
        Or TypeOf SheetCell.Editor Is ProgressBarEditor Then
        NowPos = NextPos
        GoTo RECURSION
    End If
    Return NextPos
End Function


#End Region

#Region "初期設定処理"
''' <summary>
''' 設定セル最終位置にフォーカス可能なセルが配置されている場合
''' </summary>
''' <returns></returns>
''' <remarks></remarks>
Private Function IsExistActiveCell() As Boolean

    ' True as soon as any cell in the sheet can be activated; it scans MRows, then columns, then
    ' template rows.
    Dim MTmp As Integer
    Dim ColTmp As Integer
    Dim RowTmp As Integer
    For MTmp = 0 To m_MySheet.MaxMRows - 1
        For ColTmp = 0 To m_MyCellTemplate.MaxColumns - 1
            For RowTmp = 0 To m_MyCellTemplate.MaxRows - 1
                If m_MySheet(MTmp, ColTmp, RowTmp).CanActivate Then
                    Return True
                End If
            Next
        Next
    Next
    Return False
End Function

''' <summary>
''' 指定されたCellが結合されており、結合セルエリアの左上以外であるかを返す
''' </summary>
''' <param name="CellPos">チェックするセル位置</param>
''' <returns>チェック結果</returns>
''' <remarks></remarks>
Private Function IsMargedUnTopLeftCell(ByVal CellPos As MPosition) As Boolean
    ' Works in template coordinates only, so the answer is the same for every MRow. Example: a
    ' range over rows 0-1 and columns 2-3 gives False for (row 0, column 2), its top-left, and
    ' True for (row 1, column 3). A cell in no range gives False.
    Dim MergedRanges As TRange() = m_MyCellTemplate.GetMergedRanges
    Dim MergedTmp As Integer
    For MergedTmp = 0 To UBound(MergedRanges)
        If CellPos.Row >= MergedRanges(MergedTmp).TopRow And _
            CellPos.Column >= MergedRanges(MergedTmp).LeftColumn And _
            CellPos.Row <= MergedRanges(MergedTmp).BottomRow And _
            CellPos.Column <= MergedRanges(MergedTmp).RightColumn Then
            If CellPos.Row = MergedRanges(MergedTmp).TopRow And _
                CellPos.Column = MergedRanges(MergedTmp).LeftColumn Then
                Return False
            Else
                Return True
            End If
        End If
    Next
    Return False
End Function
#End Region

#Region "行の追加/挿入/削除/コピー等操作"
''' <summary>
''' 行の追加
''' </summary>
''' <remarks>
''' </remarks>
Public Sub AddLine()
    ' Editing is ended before the row count changes, then MRowAdded extends the table to the new
    ' count.
    m_MySheet.KeyAction(MKeyAction.CellExit)

    Dim RD_MODE As Boolean = m_MySheet.Redraw
    If RD_MODE Then
        m_MySheet.Redraw = False
    End If

    m_MySheet.MaxMRows = m_MySheet.MaxMRows + 1
    Me.MRowAdded()

    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    If RD_MODE Then
        m_MySheet.Redraw = RD_MODE
    End If
End Sub
''' <summary>
''' 行の挿入
''' </summary>
''' <param name="RowIndex">挿入位置</param>
''' <remarks>
''' </remarks>
Public Sub InsertLine(ByVal RowIndex As Integer)
    ' RowIndex must name an existing MRow, 0 to MaxMRows-1. The sheet inserts first and the table
    ' follows, because MRowInserted sizes itself from the sheet's new count.
    If (RowIndex < 0 Or m_MySheet.MaxMRows <= RowIndex) Then Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
    Dim RD_MODE As Boolean = m_MySheet.Redraw
    If RD_MODE Then
        m_MySheet.Redraw = False
    End If
    m_MySheet.KeyAction(MKeyAction.CellExit)
    m_MySheet.InsertMRow(RowIndex, False)
    Me.MRowInserted(RowIndex, 1)
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)
    If RD_MODE Then
        m_MySheet.Redraw = RD_MODE
    End If
End Sub
''' <summary>
''' 行の削除
''' </summary>
''' <param name="RowIndex">削除位置</param>
''' <remarks>
''' </remarks>
Public Sub DeleteLine(ByVal RowIndex As Integer)
    ' Same bounds rule as InsertLine. The sheet removes the row before MRowRemoved compacts the
    ' table, since that method sizes the table from the sheet's reduced count.
    If (RowIndex < 0 Or m_MySheet.MaxMRows <= RowIndex) Then Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
    Dim RD_MODE As Boolean = m_MySheet.Redraw
    If RD_MODE Then
        m_MySheet.Redraw = False
    End If
    m_MySheet.KeyAction(MKeyAction.CellExit)
    m_MySheet.RemoveMRow(RowIndex, False)
    Me.MRowRemoved(RowIndex, 1)
    m_MySheet.KeyAction(MKeyAction.CellToRedraw)
    If RD_MODE Then
        m_MySheet.Redraw = RD_MODE
    End If
End Sub
''' <summary>
''' 行のコピー
''' </summary>
''' <param name="SourceMRow">コピー元位置</param>
''' <param name="TargetMRow">コピー先位置</param>
''' <remarks>
''' </remarks>
Public Sub CopyLine(ByVal SourceMRow As Integer, ByVal TargetMRow As Integer)
    ' Both indexes must be existing MRows. The sheet copies cell contents first, then each cell's
    ' record is copied and the target is recolored.
    If (SourceMRow < 0 Or TargetMRow < 0 Or _
        m_MySheet.MaxMRows <= SourceMRow Or _
        m_MySheet.MaxMRows <= TargetMRow) Then Throw New Pap05ArgumentException("シート範囲外のインデックスが指定されました。")
    Dim RD_MODE As Boolean = m_MySheet.Redraw
    If RD_MODE Then
        m_MySheet.Redraw = False
    End If
    m_MySheet.KeyAction(MKeyAction.CellExit)

    '設定内容のすべてをコピー
    Dim SourceRange As MRange
    ' The range covers the whole source MRow, every template column and row, and is pasted at the
    ' start of the target MRow.
    SourceRange = New MRange(SourceMRow, 0, 0, SourceMRow, m_MyCellTemplate.MaxColumns - 1, m_MyCellTemplate.MaxRows - 1)
    m_MySheet.Copy(SourceRange, New MPosition(TargetMRow, 0, 0))

    '色情報その他もコピー
    Dim ColTemp As Integer
    Dim RowTemp As Integer
    For ColTemp = 0 To m_MyCellTemplate.MaxColumns - 1
        For RowTemp = 0 To m_MyCellTemplate.MaxRows - 1
            Dim SourceCelPos As MPosition = New MPosition(SourceMRow, ColTemp, RowTemp)
            Dim TargetCellPos As MPosition = New MPosition(TargetMRow, ColTemp, RowTemp)
            Me.CopyCellManager(SourceCelPos, TargetCellPos)
            Me.SetCellColorByManager(New MPosition(TargetMRow, ColTemp, RowTemp))
        Next
    Next

    m_MySheet.KeyAction(MKeyAction.CellToRedraw)

    If RD_MODE Then
        m_MySheet.Redraw = RD_MODE
    End If
End Sub
#End Region

#Region "データーベース値設定/取得"
''' <summary>
''' データーベース値設定
''' </summary>
''' <param name="CellPos">設定対象のセル位置</param>
''' <param name="Value">設定値</param>
''' <remarks>
''' </remarks>
Public Sub SetDBValue(ByVal CellPos As MPosition, ByVal Value As Object)
    ' A DBNull value clears the cell. Text and mask cells take the value as a string, and number
    ' and other editors take it unchanged.
    Dim MyCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim MyEditor As GridEditor = MyCell.Editor
    Select Case MyEditor.GetType.Name
        Case "TextEditor", "MaskEditor"
            If Value Is System.DBNull.Value Then
                MyCell.Text = Nothing
            Else
                MyCell.Text = CType(Value, String)
            End If
        Case "NumberEditor"
            If Value Is System.DBNull.Value Then
                MyCell.Value = Nothing
            Else
                MyCell.Value = Value
            End If
        Case "DateEditor"
            ' Date cells accept only DateTime values, wrapped for the editor; anything else, such
            ' as a date held in a string, clears the cell.
            If TypeOf Value Is System.DBNull Then
                MyCell.Value = Nothing
            ElseIf TypeOf Value Is System.DateTime Then
                MyCell.Value = New GrapeCity.Win.Input.DateTimeEx(CType(Value, DateTime))
            Else
                MyCell.Value = Nothing
            End If
        Case Else
            If Value Is System.DBNull.Value Then
                MyCell.Value = Nothing
            Else
                MyCell.Value = Value
            End If

    End Select
End Sub
''' <summary>
''' データーベース値取得
''' </summary>
''' <param name="CellPos">取得するセル位置</param>
''' <remarks>
''' </remarks>
Public Function GetDBValue(ByVal CellPos As MPosition) As Object
    ' Text cells return their text, with padding removed when equal spacing is on, so a text cell
    ' never returns DBNull. Other editors return DBNull for a Nothing value.
    Dim MyCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim MyEditor As GridEditor = MyCell.Editor
    Dim Value As Object
    Select Case MyEditor.GetType.Name
        Case "TextEditor"
            If Me.IsEqualizeText(CellPos) Then
                Value = Strings.RemoveSpace(MyCell.Text)
            Else
                Value = MyCell.Text
            End If
        Case "MaskEditor"

            ' A mask cell substituted by a text editor is read as text like a text cell; otherwise
            ' its Value is used, with Nothing mapped to DBNull.
            If Me.IsCellSubstituteTextEditor(CellPos) Then
                '均等割り時は、全てのスペースを取り除く
                If IsEqualizeText(CellPos) Then
                    Value = Strings.RemoveSpace(MyCell.Text)
                Else
                    Value = MyCell.Text
                End If
            Else

                If MyCell.Value Is Nothing Then
                    Value = System.DBNull.Value
                Else
                    Value = MyCell.Value
                End If
            End If
        Case Else
            If MyCell.Value Is Nothing Then
                Value = System.DBNull.Value
            Else
                Value = MyCell.Value
            End If
    End Select
    Return Value
End Function
#End Region

#Region "計算結果設定/取得"
''' <summary>
''' 計算結果設定
''' </summary>
''' <param name="CellPos">設定対象のセル位置</param>
''' <param name="Value">設定値</param>
''' <remarks>
''' </remarks>
Public Sub SetCalculateValue(ByVal CellPos As MPosition, ByVal Value As Decimal)
    ' The Decimal is written straight into Value, whatever the editor type.
    Dim MyCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim MyEditor As GridEditor = MyCell.Editor
    MyCell.Value = Value
End Sub
''' <summary>
''' 計算結果取得
''' </summary>
''' <param name="CellPos">設定対象のセル位置</param>
''' <remarks>
''' </remarks>
Public Function GetCalculateValue(ByVal CellPos As MPosition) As Decimal
    ' An empty cell reads as zero; any other value is converted to Decimal by CType, which throws
    ' if the value cannot be converted.
    Dim MyCell As MCell = m_MySheet(CellPos.MRow, CellPos.Column, CellPos.Row)
    Dim MyEditor As GridEditor = MyCell.Editor
    If MyCell.Value Is Nothing Then
        Return 0D
    Else
        Return CType(MyCell.Value, Decimal)
    End If
End Function
#End Region

#Region "ページスクロール設定"
''' <summary>
''' ページスクロール処理
''' </summary>
''' <param name="IsFoward">スクロールする方向</param>
''' <remarks>
''' </remarks>
Public Sub PageScroll(ByVal IsFoward As Boolean)
    ' Scrolls by one visible page of MRows using the current TopLeft and BottomRight. The column
    ' is kept and the template row resets to 0.
    Dim TmpPos As MPosition
    TmpPos = m_MySheet.TopLeft
    Dim TmpPos2 As MPosition
    TmpPos2 = m_MySheet.BottomRight
    '画面内容がマルチで１つのみの場合スクロールは発生しない
    If (TmpPos.MRow = TmpPos2.MRow And TmpPos.Row = TmpPos2.Row) Then Return
    Dim RD_MODE As Boolean = m_MySheet.Redraw
    If RD_MODE Then
        m_MySheet.Redraw = False
    End If

    ' Forward, the new top is the current bottom MRow, clamped so the page does not run past the
    ' end. Example: 20 MRows with 5..9 visible gives top 9; with 14..18 visible, 18+4 passes 19,
    ' so the top becomes 15.
    If IsFoward Then
        ' 現在の表示位置において次の最終行が最終行を越える場合
        If TmpPos2.MRow >= (m_MySheet.MaxMRows - 1) Then
            ' Redraw is restored on this early exit as well.
            m_MySheet.Redraw = RD_MODE
            Return
        End If

        Dim NextRow As Integer = TmpPos2.MRow

        If NextRow + (TmpPos2.MRow - TmpPos.MRow) > (m_MySheet.MaxMRows - 1) Then
            NextRow = m_MySheet.MaxMRows - 1 - (TmpPos2.MRow - TmpPos.MRow)
        End If
        ' ページ単位の先頭マルチ行
        m_MySheet.TopLeft = New MPosition(NextRow, TmpPos.Column, 0)
    Else
        'カレント表示位置が先頭表示の場合
        If TmpPos2.MRow = 0 Then
            m_MySheet.Redraw = RD_MODE
            Return
        End If
        ' Backward, the top moves up by the visible span and stops at 0. Example: 9..13 visible
        ' gives top 5, and 2..6 visible gives top 0.
        Dim NextRow As Integer = TmpPos.MRow - (TmpPos2.MRow - TmpPos.MRow)
        If NextRow <= 0 Then NextRow = 0
        m_MySheet.TopLeft = New MPosition(NextRow, TmpPos.Column, 0)
    End If

    If RD_MODE Then
        m_MySheet.Redraw = RD_MODE
    End If
End Sub
#End Region

''' <summary>
''' データのクリア
''' </summary>
''' <remarks>
''' </remarks>
Public Sub ClearData()
    '行数が 0 でない場合
    If m_MySheet.MaxMRows > 0 Then
        ' Removes every MRow and then resizes the table with InitCell, which leaves the records to
        ' be created on demand. A sheet that already has no rows is left untouched.
        Dim RD_MODE As Boolean = m_MySheet.Redraw
        If RD_MODE Then
            m_MySheet.Redraw = False
        End If
        '2005/7/21対応
        m_MySheet.RemoveMRow(0, m_MySheet.MaxMRows, False)
        Me.InitCell()
        If RD_MODE Then
            m_MySheet.Redraw = RD_MODE
        End If
    End If
End Sub
#Region "エラーセルに対する処理"
''' <summary>
''' エラーセルの設定
''' </summary>
''' <param name="ErrCellPos">設定するエラーセル位置</param>
''' <remarks>
''' </remarks>
Public Sub SetCellError(ByVal ErrCellPos As MPosition)
    ' A cell already in error is left alone, so its LastEvent does not change. Otherwise the error
    ' becomes the last event even on a focused cell, which then shows red.
    If Not Me.IsCellError(ErrCellPos) Then
        Dim ErrCell As MCellManager = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        If ErrCell Is Nothing Then
            '未設定のセルの場合、管理情報のみを作成し、現状を取得する
            Me.SupplementCellData(ErrCellPos)
            ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        End If
        ErrCell.IsError = True
        ErrCell.LastEvent = ConstEventError
        Me.SetCellColorByManager(ErrCellPos)
    End If
End Sub
''' <summary>
''' エラーセルの設定
''' </summary>
''' <param name="ErrCellPos">設定するエラーセル位置</param>
''' <param name="ErrorCaption">表示するタイトル文字列</param>
''' <param name="ErrorText">表示するメッセージ文字列</param>
''' <remarks>
''' </remarks>
Public Sub SetCellError(ByVal ErrCellPos As MPosition, ByVal ErrorCaption As String, ByVal ErrorText As String)
    ' The overload also replaces the tip. Any earlier tip control is removed and disposed, and an
    ' empty caption leaves no tip at all, because ShowTip and CellEntered test the caption.
    Me.SetCellError(ErrCellPos)
    '将来的に現状と異なる場合、更新しても可
    Dim ErrCell As MCellManager = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    If ErrCell Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(ErrCellPos)
        ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    End If

    If Not ErrCell.ErrorInfo.TipControl Is Nothing Then
        m_MySheet.Controls.Remove(ErrCell.ErrorInfo.TipControl)
        ErrCell.ErrorInfo.TipControl.Dispose()
    End If
    ErrCell.ErrorInfo.CellTip = New TipInfo
    ErrCell.ErrorInfo.TipControl = Nothing
    If ErrorCaption <> "" Then
        With ErrCell.ErrorInfo.CellTip
            .Caption = ErrorCaption
            .Text = ErrorText
            .Icon = IconType.Error
        End With
    End If
    Me.SetCellColorByManager(ErrCellPos)
End Sub
''' <summary>
''' エラーセルの取り消し
''' </summary>
''' <param name="ErrCellPos">取り消すエラーセル位置</param>
''' <remarks>
''' </remarks>
Public Sub ClearCellError(ByVal ErrCellPos As MPosition)
    ' Clears the error flag with LastEvent recomputed, empties the tip, removes the tip control
    ' from the sheet and recolors the cell.
    Dim ErrCell As MCellManager = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    If ErrCell Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(ErrCellPos)
        ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    End If
    With ErrCell
        Me.ClearCellStatus(ErrCell, ConstEventError)
        .ErrorInfo.CellTip.Caption = ""
        .ErrorInfo.CellTip.Text = ""
        m_MySheet.Controls.Remove(.ErrorInfo.TipControl)
        If Not ErrCell.ErrorInfo.TipControl Is Nothing Then ErrCell.ErrorInfo.TipControl.Dispose()
    End With
    Me.SetCellColorByManager(ErrCellPos)
End Sub

''' <summary>
''' エラー内容を表示する
''' </summary>
''' <param name="ErrCellPos">エラー内容を表示するエラーセル位置</param>
''' <remarks>
''' </remarks>
Public Sub ShowTip(ByVal ErrCellPos As MPosition)
    ' Does nothing when the caption is empty. Any previous tip control is replaced with a new one.
    Dim ErrCell As MCellManager = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    If ErrCell Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(ErrCellPos)
        ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    End If

    If ErrCell.ErrorInfo.CellTip.Caption = "" Then
        Exit Sub
    End If

    Dim CellRect As Rectangle = m_MySheet.PositionToRectangle(ErrCellPos)
    ' The tip is anchored at the horizontal middle of the cell's bottom edge. Example: Left 100,
    ' Right 180 and Bottom 60 give the point (140, 59).
    Dim TipPoint As Point = New Point((CellRect.Left + CellRect.Right) \ 2, CellRect.Bottom - 1)
    '以前のError情報がある場合一旦消す
    If Not ErrCell.ErrorInfo.TipControl Is Nothing Then
        m_MySheet.Controls.Remove(ErrCell.ErrorInfo.TipControl)
        ErrCell.ErrorInfo.TipControl.Dispose()
        ErrCell.ErrorInfo.TipControl = Nothing
    End If
    ErrCell.ErrorInfo.TipControl = New JalnorexTextEditor
    m_MySheet.Controls.Add(ErrCell.ErrorInfo.TipControl)
    With ErrCell.ErrorInfo.TipControl
        ' The control is made 1x1 and disabled, handed the tip info, and told to show the tip; it
        ' is then shrunk to zero size while the tip stays on screen.
        .Size = New Size(1, 1)
        .Location = TipPoint
        .Enabled = False
        .TipInfo = ErrCell.ErrorInfo.CellTip
        .ShowTip()
        .Size = New Size(0, 0)
    End With
End Sub

''' <summary>
''' エラー内容を表示しない
''' </summary>
''' <param name="ErrCellPos">エラー内容を表示しないエラーセル位置</param>
''' <remarks>
''' </remarks>
Public Sub CloseTip(ByVal ErrCellPos As MPosition)
    ' Only closes the tip; the control stays on the sheet until ShowTip, SetCellError or
    ' ClearCellError removes it.
    Dim ErrCell As MCellManager = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    If ErrCell Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(ErrCellPos)
        ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    End If
    If Not ErrCell.ErrorInfo.TipControl Is Nothing Then
        ErrCell.ErrorInfo.TipControl.CloseTip()
    End If
End Sub

''' <summary>
''' エラーセル状態を取得する
''' </summary>
''' <param name="ErrCellPos">取得するエラーセル位置</param>
''' <remarks>
''' </remarks>
Public Function IsCellError(ByVal ErrCellPos As MPosition) As Boolean
    ' An index outside the table, or a table that does not exist, throws on the lookup and is
    ' reported as no error.
    Dim ErrCell As MCellManager
    Try
        ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
        ' 例外をキャッチした場合不正な引数を指定した形となるためエラー有無に関わらずFalse
    Catch ex As Exception
        Return False
    End Try
    If ErrCell Is Nothing Then
        '未設定のセルの場合、管理情報のみを作成し、現状を取得する
        Me.SupplementCellData(ErrCellPos)
        ErrCell = m_ManageTable(ErrCellPos.MRow, ErrCellPos.Column, ErrCellPos.Row)
    End If
    Return ErrCell.IsError
End Function
#End Region

#Region "KeyDownイベント(Dllで取得不可な特殊コードの取得)処理"
''' <summary>
''' JalnorexMultiRowSheetEx.KeyDownのエミュレート
''' </summary>
''' <param name="e">KeyEventArgs</param>
''' <remarks>
''' </remarks>
Public Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    '前進方向(IsFoward)
    Dim IsFoward As Boolean = e.Modifiers <> Keys.Shift

    ' With no active MRow, the key always leaves the sheet. Shift alone means backward; any other
    ' modifier combination, such as Ctrl+Shift, counts as forward.
    If m_MySheet.ActivePosition.MRow < 0 Then
        e.Handled = True
        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
        Exit Sub
    End If

    ' Enter moves only while IsFocusMoveOnEnter is set, and Tab only while IsCellMoveOnTab is set.
    ' An Empty result means focus has already gone to another control, so the key is not marked
    ' handled.
    If (e.KeyCode = Keys.Enter And m_IsFocusMoveOnEnter) Or _
        (e.KeyCode = Keys.Tab And m_IsCellMoveOnTab) Then

        '次にフォーカスされるセルの位置を取得
        Dim NextPos As MPosition = Me.GetNextCellPosition(m_MySheet.ActivePosition, _
                                                          m_MySheet.EnterMoveDirection, _
                                                          IsFoward)
        If Not NextPos.IsEmpty Then
            e.Handled = True
            m_MySheet.ActivePosition = NextPos

        End If
    ElseIf e.KeyCode = Keys.Tab And Not m_IsCellMoveOnTab Then
        ' With cell moving off, Tab is consumed and focus leaves the sheet in the Shift-selected
        ' direction.
        e.Handled = True
        'シートを抜ける
        m_MySheet.FindForm.SelectNextControl(m_MySheet, IsFoward, True, True, True)
    End If
End Sub
#End Region


#Region "CellのDropDownCheck"
''' <summary>
''' Cellのドロップダウンの状態
''' </summary>
''' <remarks>
''' </remarks>
Public Function IsComboDropDown() As Boolean
    ' With no active MRow the answer is False. Editor types not listed fall off the end and return
    ' the Boolean default, False.
    Dim MyPos As MPosition
    Dim MyCell As MCell
    Dim MyEditor As GridEditor
    MyPos = m_MySheet.ActivePosition()
    If MyPos.MRow = -1 Then
        Return False
    End If
    MyCell = m_MySheet.ActiveCell()
    MyEditor = MyCell.Editor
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
    End Select
End Function
#End Region

#Region "編集開始処理(上書きか項目を全選択)"
''' <summary>
''' 編集開始時の処理
''' </summary>
''' <remarks>
''' </remarks>
Friend Sub EnterEditProcess()
    ' Only number editors act on the select-all flag when editing starts; every other editor keeps
    ' its own caret behavior.
    If m_ManageTable Is Nothing Then Exit Sub


    Dim CellMgr As MCellManager = m_ManageTable(m_MySheet.ActivePosition.MRow, _
                                                m_MySheet.ActivePosition.Column, _
                                                m_MySheet.ActivePosition.Row)
    If CellMgr IsNot Nothing AndAlso CellMgr.IsSelectAll Then
        'セル全選択
        Dim SheetCell As MCell = m_MySheet.ActiveCell
        Select Case CType(SheetCell.Editor, GridEditor).GetType.Name
            Case "NumberEditor"
                Dim oEditor As NumberEditor = CType(SheetCell.Editor, NumberEditor)
                oEditor.SelectAll()
        End Select
    End If
End Sub
#End Region

#Region "データ入力に伴う数値、文字に関する処理"
''' <summary>
''' データ入力に伴う数値、文字に関する処理
''' </summary>
''' <param name="e">イベント引数</param>
''' <remarks>
''' </remarks>
Friend Sub CellNotifyProcess(ByVal e As MCellNotifyEventArgs)
    ' Any text or value change clears the cell's error state and tip.
    If m_ManageTable Is Nothing Then Exit Sub

    If e.Name = CellNotifyEvents.TextChanged Or _
        e.Name = CellNotifyEvents.ValueChanged Then

        If Me.IsCellError(e.Position) Then
            Me.ClearCellError(e.Position)
        End If
    End If

    'テキスト有る場合の処理
    Dim sheetCell As MCell

    ' The active position is read through ActiveCell, and every other position through the sheet
    ' indexer.
    If e.Position.Equals(m_MySheet.ActivePosition) Then
        sheetCell = m_MySheet.ActiveCell
    Else
        sheetCell = m_MySheet(e.Position.MRow, e.Position.Column, e.Position.Row)
    End If

    'テキスト無い場合の処理もあるのでTextChanged以外が選択できれば最適
    If e.Name = CellNotifyEvents.TextChanged Then

        Select Case CType(sheetCell.Editor, GridEditor).GetType.Name
            Case "ComboBoxEditor"
                'バイト数制限の対応
                Dim oEditor As ComboBoxEditor = CType(sheetCell.Editor, ComboBoxEditor)
                ' ComboBox byte limit: when LengthAsByte is on and MaxLength is positive, text
                ' over the limit in Shift_JIS bytes is cut to MaxLength bytes and the caret is
                ' placed at MaxLength. Example: MaxLength 4 and text of two full-width characters
                ' plus one ASCII letter (5 bytes) is cut to the first 4 bytes.
                If oEditor.LengthAsByte AndAlso oEditor.MaxLength > 0 Then
                    'NEC文字を3バイトに変更対応

                    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_Jis")
                    Dim cText As String = sheetCell.Text
                    Dim bytesCnt As Integer = enc.GetByteCount(cText)
                    If bytesCnt > oEditor.MaxLength Then
                        '入力エラー時にテキストが消える現象に対応(バイト数で文字を減らす)
                        sheetCell.Text = CType(Strings.MidB2(sheetCell.Text, 1, oEditor.MaxLength), String)
                        oEditor.SelectionStart = oEditor.MaxLength
                        Exit Sub
                    End If
                End If
            Case "MaskEditor"
                'バイト数制限の対応
                Dim oEditor As MaskEditor = CType(sheetCell.Editor, MaskEditor)

                ' For mask editors the byte check runs only while the class-level substitute flag
                ' is on.
                If Not m_IsSubstituteTextEditor Then '(回避)
                    Exit Sub
                End If
                Dim sParts As String()
                Dim AnserStr As String
                Dim rtn As Integer = 0
                AnserStr = oEditor.Format.Pattern
                ' Here the number after each comma is summed, as in SetEqualizeCell.
                sParts = AnserStr.Split("}"c)
                For Each sText As String In sParts
                    Dim ip As Integer = sText.IndexOf(",")
                    If 0 < ip Then
                        rtn += NullReplace.NInt(sText.Remove(0, ip + 1))
                    End If
                Next
                Dim MaxLen As Integer
                MaxLen = rtn
                ' A pattern with no counted segments gives 0 and skips the limit entirely.
                If MaxLen > 0 Then
                    'NEC文字を3バイトに変更対応

                    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_Jis")
                    Dim cText As String = sheetCell.Text
                    Dim bytesCnt As Integer = enc.GetByteCount(cText)
                    If bytesCnt > MaxLen Then
                        '入力エラー時にテキストが消える現象に対応(バイト数で文字を減らす)
                        Dim mp As Integer = oEditor.SelectionStart
                        sheetCell.Text = CType(Strings.MidB2(sheetCell.Text, 1, MaxLen), String)
                        oEditor.SelectionStart = mp
                        Exit Sub
                    End If
                End If

        End Select
    End If
End Sub
''' <summary>
''' データ入力後に行う処理
''' </summary>
''' <param name="e">イベント引数</param>
''' <remarks>
''' </remarks>
Friend Sub ValueChangedProcess(ByVal e As MCellValueChangedEventArgs)
    ' Same error clearing as CellNotifyProcess, for value-change notifications.
    If m_ManageTable Is Nothing Then Exit Sub
    If Me.IsCellError(e.Position) Then
        Me.ClearCellError(e.Position)
    End If
End Sub
#End Region

#Region "ToolTipLabel関連"
'v1.0 カスタムツールチップ
'ガイドチップラベルの定義とメソッド

Private Const SIZE_AJUSTMENT As Integer = 4
Private m_CurrentColumn As Integer = -1
Private m_CurrentRow As Integer = -1
''' <summary>
''' Holds the last encoded string the label showed. An equal string means the label already shows
''' that cell, so it is not rebuilt.
''' </summary>
Private m_CurrentRowItem As String = String.Empty

''' <summary>
''' Created by InitializeComponent, added to the sheet's top-level parent when shown, and removed on
''' mouse leave or guideTipClose.
''' </summary>
Private WithEvents guideTipLabel As JalnorexLabel
Private components As System.ComponentModel.IContainer

#Region "ガイドチップラベル初期化"
<System.Diagnostics.DebuggerStepThrough()> _
Friend Sub InitializeComponent()
    Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Me.guideTipLabel = New Jalnorex.Pap05.Framework.UI.JalnorexLabel
    Appearance1.TextVAlign = Infragistics.Win.VAlign.Middle
    Me.guideTipLabel.Appearance = Appearance1
    Me.guideTipLabel.AutoSize = True
    Me.guideTipLabel.BackColor = System.Drawing.SystemColors.Info
    Me.guideTipLabel.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
    Me.guideTipLabel.Location = New System.Drawing.Point(16, 48)
    Me.guideTipLabel.Name = "guideTipLabel"
    Me.guideTipLabel.Size = New System.Drawing.Size(2, 2)
    Me.guideTipLabel.TabIndex = 1
    Me.guideTipLabel.Visible = False
End Sub
#End Region

''' <summary>
''' The sheet's topmost ancestor, found again each time the label is shown. GetColWidth and the
''' label layout code cast it to Form.
''' </summary>
Private m_BaseForm As Control
''' <summary>
''' Together with the two fields below, this holds the cell under the mouse as set by
''' GetMouseOveredZone or GetMouseOveredZone2; GetRowHeight and the label click handler read them.
''' </summary>
Private m_CellMR As Integer
Private m_CellC As Integer
Private m_CellR As Integer
Private Function GetMouseOveredZone(ByVal mx As Integer, ByVal my As Integer) As String
    'v1.0 カスタムツールチップ
    'ガイドチップラベルの表示処理
    Dim cellText As String = Nothing
    '' 表示制御
    ''
    Dim gr As System.Drawing.Graphics = Graphics.FromHwnd(m_MySheet.Handle)
    ' Returns "MRow,column,row,text," for the hovered cell only when its text does not fit, and
    ' returns an empty string when it fits. After an exception it logs and returns Nothing.
    Dim tr As TRange
    Dim trs() As TRange = Nothing
    Dim mergedCell As Boolean = False   'ガイドチップラベル表示サイズの為
    Dim cellHeight As Integer           'ガイドチップラベル表示サイズの為
    Dim row As Integer                  'ガイドチップラベル表示サイズの為
    Dim teditor As TextEditor
    Dim cellTotalHeight As Single

    ''
    Dim sf As New System.Drawing.StringFormat()
    Try
        ' A negative row count means no data, so no label is shown.
        If m_MySheet.MaxMRows < 0 Then Return String.Empty

        ' シートの横の表示セル数：カラム数を計算 = 横座標からカラムの位置を決定
        Dim UMaxColumns As Integer = m_MySheet.MaxColumns

        'マルチレーション行の位置を求める
        Dim height As Integer = 0
        Dim firstmaxrows As Integer = m_MySheet.GetMRow(0).MaxRows
        Dim maxmrows As Integer = m_MySheet.MaxMRows
        Dim headerRows As Integer = m_MySheet.ColumnHeaders.MaxRows
        Dim i, j As Integer

        Dim headerHeight As Integer = 0         'v1.0 カスタムツールチップ
        ' The column-header height is summed first so the mouse Y can be measured from the top of
        ' the data area.
        For i = 0 To headerRows - 1             'v1.0 カスタムツールチップ
            headerHeight = headerHeight + m_MySheet.ColumnHeaders.GetRowHeight(i)    'v1.0 カスタムツールチップ
        Next                                    'v1.0 カスタムツールチップ

        Dim maxmrowtop As Integer               'v1.0 カスタムツールチップ
        Dim maxmheight As Integer               'v1.0 カスタムツールチップ
        ' MRow height is the sum of MRow 0's template row heights, and every MRow is taken to be
        ' that tall. maxmrowtop ends holding the last row's height.
        For j = 0 To firstmaxrows - 1           'v1.0 カスタムツールチップ
            maxmrowtop = m_MySheet.GetMRow(0).GetRowHeight(j)         'v1.0 カスタムツールチップ
            maxmheight = maxmheight + maxmrowtop                    'v1.0 カスタムツールチップ
        Next                                    'v1.0 カスタムツールチップ
        ' Example: header 20, MRow height 40, TopLeft.MRow 3 and my 105 give (85 \ 40) = 2, so
        ' mrow is 5. Results past the last MRow are clamped to it.
        Dim mrow As Integer = (m_MySheet.TopLeft.MRow + (my - headerHeight) \ _
                                            maxmheight)  'v1.0 カスタムツールチップ

        If mrow > maxmrows - 1 Then mrow = maxmrows - 1


        '行追加を行っている時のエラーを防ぐため、カーソルの位置を求める
        Dim mousePos As Point = Control.MousePosition
        ' スクリーン座標をクライアント座標に変換
        Dim pos As Point = m_MySheet.PointToClient(mousePos)
        'カラムの位置を求める
        Dim flg As Boolean
        Dim sumHeight As Integer = 0
        Dim cell_c As Integer = 0
        ' Finds the hovered cell at the live cursor position. When no cell contains it, column and
        ' row stay 0 and the text stays Nothing.
        For j = 0 To firstmaxrows - 1
            For ct As Integer = 0 To UMaxColumns - 1

                ' 最新のカーソル位置で判定
                Dim p As MPosition = New MPosition(mrow, ct, j)
                If m_MySheet.PositionToRectangle(p).Contains(pos) Then
                    cellText = m_MySheet.Item(mrow, ct, j).Text
                    cell_c = ct
                    sumHeight = j
                    flg = True
                    Exit For
                End If
            Next
            If flg Then
                Exit For
            End If
        Next

        m_CellMR = mrow
        m_CellC = cell_c
        m_CellR = sumHeight

        ' Cells of other editors are measured as single-line text.
        teditor = TryCast(m_MySheet(mrow, cell_c, sumHeight).Editor.Clone, TextEditor)
        ' Multi-line text cells compare the wrapped text height with the cell height. When a
        ' merged range starts in this column, the cell height is summed over all template rows.
        If teditor IsNot Nothing AndAlso teditor.MultiLine Then
            '結合セルをチェックする
            trs = m_MySheet.Template.Cells.GetMergedRanges

            If trs IsNot Nothing AndAlso 0 < trs.Length Then

                '結合セルかどうか
                For Each tr In trs
                    If tr.Position.Column = cell_c Then
                        mergedCell = True
                        Exit For
                    End If
                Next
            End If

            If mergedCell Then
                For row = 0 To m_MySheet.Template.Cells.MaxRows - 1
                    cellHeight = cellHeight + m_MySheet.Item(mrow, cell_c, row).Size.Height
                Next
            Else
                cellHeight = m_MySheet.Item(mrow, cell_c, sumHeight).Size.Height
            End If

            '文字列の高さを求める
            If cellText.Replace(vbCrLf, "").Replace("　", "").Replace(" ", "").Length > 0 Then
                ' The text is measured only when something remains after removing line breaks and
                ' half-width and full-width spaces; blank text keeps the measure at 0 and counts
                ' as fitting.
                cellTotalHeight = gr.MeasureString(cellText, _
                                                   m_MySheet.Item(mrow, cell_c, sumHeight).Font, _
                                                   m_MySheet.Item(mrow, cell_c, sumHeight).Size.Width, _
                                                   sf).Height
            End If
        Else
            ' For single-line cells the variables hold widths: the cell width is compared with the
            ' text width measured against the sheet's width.
            cellHeight = m_MySheet.Item(mrow, cell_c, sumHeight).Size.Width
            cellTotalHeight = gr.MeasureString(cellText, _
                                               m_MySheet.Item(mrow, cell_c, sumHeight).Font, _
                                               m_MySheet.Size.Width, _
                                               sf).Width
        End If

        ' Text that fits returns empty, which hides the label in putToolTipLabel.
        If cellTotalHeight <= cellHeight Then
            cellText = String.Empty
        Else
            Dim sb As New System.Text.StringBuilder
            ' The separator is a comma unless the cell text contains one, then a pipe; readers
            ' split on the string's last character. Example: MRow 2, column 1, row 0 and text
            ' "abc" give "2,1,0,abc,"; text "a,b" gives "2|1|0|a,b|".
            If -1 = CStr(m_MySheet.Item(mrow, cell_c, sumHeight).Text).LastIndexOf(",") Then
                sb.Append(mrow)
                sb.Append(",")
                sb.Append(cell_c)
                sb.Append(",")
                sb.Append(sumHeight)
                sb.Append(",")
                sb.Append(cellText)
                sb.Append(",")
            Else
                sb.Append(mrow)
                sb.Append("|")
                sb.Append(cell_c)
                sb.Append("|")
                sb.Append(sumHeight)
                sb.Append("|")
                sb.Append(cellText)
                sb.Append("|")
            End If
            cellText = sb.ToString

            ' The label takes the cell's font so that wrapping measured later matches the cell.
            guideTipLabel.Font = m_MySheet(mrow, cell_c, sumHeight).Font
        End If

        gr.Dispose()

        Return cellText
    Catch ex As Exception
        ' After logging the error nothing is returned, so the function yields Nothing.
        Logger.Instance.WriteLine(LogLevel.Error, ex.Message.ToString + ex.Source.ToString)
    Finally
        gr.Dispose()
    End Try
End Function

Private Function GetMouseOveredZone2(ByVal mx As Integer, ByVal my As Integer) As String
    ' Variant that works from the mx, my arguments rather than the live cursor. It returns the
    ' encoded string for any hovered cell inside the display range, whether or not its text fits.
    Try
        Dim width As Integer = 0

        If m_MySheet.MaxMRows < 0 Then Return String.Empty

        Dim cellHeight As Integer = m_MySheet.GetMRow(0).GetRowHeight(0)
        ' シートの横の表示セル数：カラム数を計算 = 横座標からカラムの位置を決定
        Dim UMaxColumns As Integer = m_MySheet.MaxColumns

        Dim firstmaxrows As Integer = m_MySheet.GetMRow(0).MaxRows

        Dim maxmrows As Integer = m_MySheet.MaxMRows
        Dim headerRows As Integer = m_MySheet.ColumnHeaders.MaxRows
        Dim i, j As Integer

        ' ヘッダーの高さの合計を求める
        Dim headerHeight As Integer = 0
        For i = 0 To headerRows - 1
            headerHeight += m_MySheet.ColumnHeaders.GetRowHeight(i)
        Next

        ' Points over the column headers return empty.
        If my <= headerHeight Then Return String.Empty

        ' 行の高さの合計を求める
        Dim maxmrowtop As Integer
        Dim maxmheight As Integer
        For j = 0 To firstmaxrows - 1
            maxmrowtop = m_MySheet.GetMRow(0).GetRowHeight(j)
            maxmheight = maxmheight + maxmrowtop
        Next

        ' When the top MRow is partly scrolled, the hidden part is subtracted. Example: 3 template
        ' rows of 20 with TopLeft.Row 1 subtract 20 × (3 − 1) = 40.
        Dim marginTop As Integer = my - headerHeight
        '先頭行が途中から表示されている場合は表示されていない行の高さを差し引く
        marginTop -= CInt(IIf(0 < m_MySheet.TopLeft.Row, maxmrowtop * (firstmaxrows - m_MySheet.TopLeft.Row), 0))

        ' One MRow is added when the top MRow is partly shown and the offset exceeds TopLeft.Row,
        ' then whole MRow heights are counted; the result is clamped to the last MRow.
        Dim mrow As Integer = m_MySheet.TopLeft.MRow + _
        CInt(IIf(0 < m_MySheet.TopLeft.Row And m_MySheet.TopLeft.Row < marginTop, 1, 0)) + _
                                     (marginTop \ maxmheight)

        If mrow > maxmrows - 1 Then mrow = maxmrows - 1

        Dim cellText As String
        Dim flg As Boolean
        Dim row As Integer = 0
        Dim column As Integer = 0

        '表示範囲内にある場合のみ判定をする
        If headerHeight < my AndAlso my <= headerHeight + maxmheight * (m_MySheet.BottomRight.MRow - m_MySheet.TopLeft.MRow + 1) + maxmheight Then

            For j = 0 To firstmaxrows - 1
                For ct As Integer = 0 To UMaxColumns - 1
                    Dim p As MPosition = New MPosition(mrow, ct, j)
                    ' If no cell contains the point, the text stays Nothing, and the encoded
                    ' string's fourth field is empty, which makes putCustomToolTipLabel hide the
                    ' label.
                    If m_MySheet.PositionToRectangle(p).Contains(mx, my) Then
                        cellText = m_MySheet.Item(mrow, ct, j).Text
                        column = ct
                        row = j
                        flg = True
                        Exit For
                    End If
                Next
                If flg Then
                    Exit For
                End If
            Next

            m_CellMR = mrow
            m_CellC = column
            m_CellR = row

            '文字列の幅を求める
            Dim gr As System.Drawing.Graphics = Graphics.FromHwnd(m_MySheet.Handle)
            Dim sf As New System.Drawing.StringFormat()
            width = CInt(gr.MeasureString(cellText, _
                                               m_MySheet.Item(mrow, column, row).Font, _
                                               m_MySheet.Width, _
                                               sf).Width)

            Dim sb As New System.Text.StringBuilder
            If -1 = CStr(m_MySheet.Item(mrow, column, row).Text).LastIndexOf(",") Then
                sb.Append(mrow)
                sb.Append(",")
                sb.Append(column)
                sb.Append(",")
                sb.Append(row)
                sb.Append(",")
                sb.Append(cellText)
                sb.Append(",")
            Else
                sb.Append(mrow)
                sb.Append("|")
                sb.Append(column)
                sb.Append("|")
                sb.Append(row)
                sb.Append("|")
                sb.Append(cellText)
                sb.Append("|")
            End If
            cellText = sb.ToString

            guideTipLabel.Font = m_MySheet.Item(mrow, column, row).Font
            gr.Dispose()
            Return cellText
        Else
            Return String.Empty
        End If
    Catch ex As Exception
        Logger.Instance.WriteLine(LogLevel.Error, ex.Message.ToString + ex.Source.ToString)
    End Try
End Function

''' <summary>
''' Shows or hides the guide label for the cell under the mouse. A non-empty string rebuilds the
''' label when it differs from the last one or the label is hidden; an empty string hides it.
''' </summary>
Friend Sub putToolTipLabel(ByVal mx As Integer, ByVal my As Integer)
    Try
        Dim s As String = GetMouseOveredZone(mx, my)

        ' 表示制御
        Dim Control As Control
        Dim CellSize As System.Drawing.Size
        Dim CellWidth As Integer
        Dim CellHeight As Integer

        If 0 < s.Length Then
            If Not m_CurrentRowItem.Equals(s) OrElse Not Me.guideTipLabel.Visible Then
                If Me.guideTipLabel.Visible = True Then
                    Me.guideTipLabel.Visible = False
                End If

                ' The label is added to the topmost parent so it can extend past the sheet's
                ' bounds.
                m_BaseForm = m_MySheet
                While Not m_BaseForm.Parent Is Nothing
                    m_BaseForm = m_BaseForm.Parent
                End While

                ' Visualプロパティで追加するとLabelの見え方がおかしいのでコードで追加
                m_BaseForm.Controls.Add(guideTipLabel)

                ' The offset of the sheet's origin inside the top-level client area, returned as a
                ' Size whose Width and Height are the X and Y offsets.
                CellSize = putToolTipLabelSub1()
                CellWidth = CellSize.Width
                CellHeight = CellSize.Height

                Dim shtis() As String
                ' The string is split on its last character. Example: "2,1,0,abc," gives "2", "1",
                ' "0", "abc" and an empty last field, and the first three form the cell position.
                shtis = s.Split(s.Substring(s.Length - 1))

                Dim pos As New MPosition(NullReplace.NInt(shtis(0)), _
                                         NullReplace.NInt(shtis(1)), _
                                         NullReplace.NInt(shtis(2)))
                Dim CellL As Integer = m_MySheet.PositionToRectangle(pos).Left
                Dim CellT As Integer = m_MySheet.PositionToRectangle(pos).Top

                guideTipLabel.BringToFront()
                ' The label is placed at the cell's top-left in top-level coordinates;
                ' putToolTipLabelSub2 may then move it down by the configured rate.
                guideTipLabel.Top = CellHeight + CellT
                guideTipLabel.Left = CellWidth + CellL

                putToolTipLabelSub2(s)
                m_CurrentRowItem = CStr(s)
            Else
                Exit Sub
            End If
        Else
            ' An empty result hides the label and forgets the last string, so hovering the same
            ' cell again shows it anew.
            guideTipLabel.Visible = False
            m_CurrentRowItem = String.Empty
        End If
        guideTipLabel.Refresh()
        ' Redraw is set to True unconditionally after every pass.
        m_MySheet.Redraw = True
    Catch ex As Exception
        Logger.Instance.WriteLine(LogLevel.Error, ex.Message.ToString + ex.Source.ToString)
    End Try
End Sub

'v2.0.0 RISS対応（罫線が濃く表示される）
''' <summary>
''' RISS対応
''' </summary>
''' <param name="mx"></param>
''' <param name="my"></param>
''' <remarks>改修以外で流用禁止</remarks>
Friend Sub putCustomToolTipLabel(ByVal mx As Integer, ByVal my As Integer)
    Try
        ' Uses GetMouseOveredZone2, so the label appears for any cell with text, and its content
        ' comes from the sheet's custom tooltip data.
        Dim s As String = GetMouseOveredZone2(mx, my)
        Dim sArr As String() = Split(s, ",")


        ' A comma split that does not give exactly five fields means the text itself had commas,
        ' so the pipe separator is used instead.
        If sArr.Length <> 5 Then sArr = Split(s, "|")

        ' 表示制御
        Dim Control As Control
        Dim CellSize As System.Drawing.Size
        Dim CellWidth As Integer
        Dim CellHeight As Integer

        ' Shown only when the text field is non-empty. Unlike putToolTipLabel, only a change of
        ' string triggers a rebuild, not a hidden label.
        If sArr.Length > 3 AndAlso 0 < sArr(3).Length Then
            If Not m_CurrentRowItem.Equals(s) Then
                If Me.guideTipLabel.Visible = True Then
                    Me.guideTipLabel.Visible = False
                End If

                m_BaseForm = m_MySheet
                While Not m_BaseForm.Parent Is Nothing
                    m_BaseForm = m_BaseForm.Parent
                End While

                ' Visualプロパティで追加するとLabelの見え方がおかしいのでコードで追加
                m_BaseForm.Controls.Add(guideTipLabel)

                CellSize = putToolTipLabelSub1()
                CellWidth = CellSize.Width
                CellHeight = CellSize.Height

                Dim shtis() As String
                shtis = s.Split(s.Substring(s.Length - 1))

                Dim pos As New MPosition(NullReplace.NInt(shtis(0)), _
                                         NullReplace.NInt(shtis(1)), _
                                         NullReplace.NInt(shtis(2)))
                Dim CellL As Integer = m_MySheet.PositionToRectangle(pos).Left
                Dim CellT As Integer = m_MySheet.PositionToRectangle(pos).Top

                guideTipLabel.BringToFront()
                guideTipLabel.Top = CellHeight + CellT
                guideTipLabel.Left = CellWidth + CellL

                ' The content is looked up from the cell text rather than taken from it;
                ' putCustomToolTipLabelSub2 hides the label when no entry matches.
                putCustomToolTipLabelSub2(s)
                m_CurrentRowItem = CStr(s)
            Else
                Exit Sub
            End If
        Else
            guideTipLabel.Visible = False
            m_CurrentRowItem = String.Empty
        End If
        guideTipLabel.Refresh()
        m_MySheet.Redraw = True
    Catch ex As Exception
        Logger.Instance.WriteLine(LogLevel.Error, ex.Message.ToString + ex.Source.ToString)
    End Try
End Sub

''' <summary>
''' Converts the sheet's (0,0) to screen coordinates and then into the client coordinates of the
''' topmost parent.
''' </summary>
Private Function putToolTipLabelSub1() As System.Drawing.Size
    Dim point As System.Drawing.Point
    Dim ctrl As Control = m_MySheet
    While Not ctrl.Parent Is Nothing
        ctrl = ctrl.Parent
    End While
    point = ctrl.PointToClient(m_MySheet.PointToScreen(New System.Drawing.Point(0, 0)))
    Return New System.Drawing.Size(point.X, point.Y)
End Function

Private Sub putToolTipLabelSub2(ByVal shti As String)

    ' ラベルの幅を仮で計算するため表示しておく。
    If guideTipLabel.Text = "" Then
        guideTipLabel.Visible = True
        guideTipLabel.Visible = False
    End If

    Dim s As String() = Nothing
    Dim chs As String = shti
    ' The same last-character split as the caller; s(3) is the cell text.
    s = chs.Split(shti.Substring(shti.Length - 1))

    ' The size is reset before AutoSize recomputes it for the new text, so a longer earlier text
    ' does not keep the label wide.
    guideTipLabel.Size = New System.Drawing.Size(2, 2)

    ' Labelの幅を保つ
    guideTipLabel.Text = s(3)
    guideTipLabel.WrapText = False
    guideTipLabel.AutoSize = True

    Dim ColWidth As Integer
    ' -1 unless the label now runs past the right edge of the top-level client area; in that case
    ' it is the width still available from the label's left edge.
    ColWidth = GetColWidth()

    ' ラベルの幅を計算
    If m_MySheet.IsToolTipWrapText OrElse ColWidth > 0 Then
        ' Wrapping is used when the sheet asks for it or the label overflows. The width is capped
        ' to the room available, and the height is the text measured at width minus 8 plus 4.
        ' Example: a measured height of 30.6 gives 31 + 4 = 35.
        guideTipLabel.WrapText = True
        guideTipLabel.AutoSize = False

        ' テキストの幅以上にラベルの幅がある場合は先に調整が必要
        If ColWidth > 0 Then
            guideTipLabel.Width = ColWidth
        End If

        Dim g As System.Drawing.Graphics = Graphics.FromHwnd(guideTipLabel.Handle)
        Dim sf As New System.Drawing.StringFormat()

        If m_MySheet.IsToolTipWrapText Then
            ' In wrap mode the label is anchored to the bottom edge of its parent.
            guideTipLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        End If

        Dim size As System.Drawing.SizeF = g.MeasureString(s(3), guideTipLabel.Font, guideTipLabel.Width - 8, sf)
        guideTipLabel.Height = CInt(size.Height) + 4

        g.Dispose()
    End If

    ' ガイドチップラベル表示位置調整
    If Not m_MySheet.ToolTipDisplayPositionLowerRate = 0 Then
        ' Shifts the label down by the row height times the configured rate. Example: row height
        ' 20 and rate 0.5 move it 10 pixels down.
        guideTipLabel.Top += Convert.ToInt32(New Decimal(GetRowHeight) * m_MySheet.ToolTipDisplayPositionLowerRate)
    End If

    ' 追加文字サイズ調整
    If m_MySheet.IsToolTipWrapText AndAlso guideTipLabel.Font.Name = "ＭＳ ゴシック" Then
        ' For wrapped text in one specific font, the label is clipped to the client height below
        ' its top, and overwright records that it was clipped.
        Dim clientHeight As Integer = CType(m_BaseForm, Form).ClientSize.Height - guideTipLabel.Top
        Dim overwright As Boolean = False
        If clientHeight < guideTipLabel.Height Then
            guideTipLabel.Height = clientHeight
            overwright = True
        End If
        ' Characters per line are estimated as width / (font size + 4); for example 200 / 13
        ' rounds to 15. getCustomWidthMoji may replace the estimate, and 200 at size 9 also gives
        ' 15.
        Dim width As Integer = CInt(guideTipLabel.Width / (guideTipLabel.Font.Size + 4))

        width = getCustomWidthMoji(guideTipLabel.Width, guideTipLabel.Font.Size, width)

        ' Lines that fit are estimated the same way, from height / (font size + 4).
        Dim hight As Integer = CInt(guideTipLabel.Height / (guideTipLabel.Font.Size + 4))

        If overwright Then
            ' When clipped, the text is rebuilt: each line is cut into chunks of at most width × 2
            ' Shift_JIS bytes, until the visible line count is reached. Example: width 5 cuts
            ' "ABCDEFGHIJKL" into "ABCDEFGHIJ" and "KL".
            Dim data As String() = Split(guideTipLabel.Text, vbCrLf)

            Dim viewList As New ArrayList
            Dim rt As Boolean = False

            For i As Integer = 0 To data.Length - 1

                ' Once every visible line is used, any remaining source line marks the text as
                ' truncated.
                If viewList.Count = hight Then
                    rt = True
                    Exit For
                End If

                ' MS ゴシックで枠内にキレイに表示出来る文字数で折り返す
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(data(i)) > width * 2 Then

                    Dim p As Integer = 0
                    Dim shii As String
                    While True
                        ' Inside a long line, text still left when the lines run out also marks
                        ' truncation, and the chunking stops.
                        If viewList.Count = hight Then
                            If p >= data(i).Length Then
                                Exit While
                            Else
                                ' 1文字でも残りが残っていればエクセルの場合みたいに...とする
                                rt = True
                                Exit While
                            End If
                        Else
                            If p >= data(i).Length Then
                                Exit While
                            End If
                        End If

                        shii = ""
                        For index As Integer = p To data(i).Length - 1
                            If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(shii + data(i).Substring(index, 1)) > width * 2 Then
                                Exit For
                            End If
                            shii &= data(i).Substring(index, 1)
                            p += 1
                        Next
                        viewList.Add(shii)
                    End While
                Else
                    viewList.Add(data(i))
                End If

            Next

            If rt Then
                ' The last visible line is replaced entirely by "...", not extended with it.
                viewList(viewList.Count - 1) = "..."
            End If

            Dim listToTextText As String = ""
            For i As Integer = 0 To viewList.Count - 1
                If i >= 1 Then listToTextText &= vbCrLf
                listToTextText &= viewList(i)
            Next

            guideTipLabel.Text = listToTextText
        End If

    End If

    ' The label is made visible at the end whatever path was taken.
    guideTipLabel.Visible = True
End Sub

''' <summary>
''' カスタムツールチップの幅をサイズより取得する
''' </summary>
''' <returns>ガイドチップラベルの幅</returns>
''' <remarks></remarks>
Private Function getCustomWidthMoji(ByVal labelWidth As Integer, ByVal fontSize As Single, ByVal maxWidthChar As Integer) As Integer
    ' Only font size 9 with a label no wider than 228 uses the fixed threshold table; everything
    ' else returns the caller's estimate. Example: width 100 falls in the ≤104 case and returns 7.
    If fontSize = 9 AndAlso labelWidth <= 228 Then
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
    Return maxWidthChar
End Function

''' <summary>
''' ガイドチップラベルを表示するときに使う行の高さを取得する
''' </summary>
''' <returns>表示位置に利用する行の高さ</returns>
''' <remarks></remarks>
Private Function GetRowHeight() As Integer

    ' With the multi-row option on, a merged range starting in the hovered column makes the height
    ' the sum of that column over all template rows; otherwise it is the hovered cell's height.
    ' With the option off, cell (0,0,0) is used.
    Dim h As Integer
    Dim tr As TRange
    Dim trs() As TRange = Nothing

    h = 0

    ' 結合された行の高さ取得指定の時
    If m_MySheet.ToolTipDisplayPositionLowerRateMultiRow Then
        '結合セルをチェックする
        trs = m_MySheet.Template.Cells.GetMergedRanges

        If trs IsNot Nothing AndAlso 0 < trs.Length Then

            '結合セルかどうか
            For Each tr In trs
                If tr.Position.Column = m_CellC Then
                    For row As Integer = 0 To m_MySheet.Template.Cells.MaxRows - 1
                        h += m_MySheet.Item(m_CellMR, m_CellC, row).Size.Height
                    Next
                    Return h
                End If

            Next
        End If

        Return m_MySheet.Item(m_CellMR, m_CellC, m_CellR).Size.Height

    Else
        Return m_MySheet.Item(0, 0, 0).Size.Height
    End If

End Function

Private Sub putCustomToolTipLabelSub2(ByVal shti As String)

    Dim s As String = Nothing
    Dim chs As String = shti
    ' Field 3, the cell text, is the lookup key into the sheet's custom tooltip data.
    Dim labelInfo As String() = chs.Split(shti.Substring(shti.Length - 1))
    Dim displayData As Jalnorex.Pap05.Framework.Data.SheetToolTipData = _
        m_MySheet.CustomToolTipInfo.GetToolTipData(labelInfo(3))

    ' When no entry matches, the label is hidden.
    If displayData IsNot Nothing Then
        ' ラベルの幅を仮で計算するため表示しておく。
        If guideTipLabel.Text = "" Then
            guideTipLabel.Visible = True
            guideTipLabel.Visible = False
        End If

        ' Labelの幅を保つ
        guideTipLabel.Text = displayData.DisplayData
        guideTipLabel.WrapText = False
        guideTipLabel.AutoSize = True

        ' ラベルの幅を計算
        Dim temp As Integer = guideTipLabel.Height
        ' When the label would run past the client's right edge, it wraps at the remaining width,
        ' and its height is the measured text plus 4.
        If CType(m_BaseForm, Form).ClientSize.Width < guideTipLabel.Left + guideTipLabel.Width Then
            guideTipLabel.WrapText = True
            guideTipLabel.AutoSize = False
            guideTipLabel.Width = CType(m_BaseForm, Form).ClientSize.Width - guideTipLabel.Left

            Dim g As System.Drawing.Graphics = Graphics.FromHwnd(guideTipLabel.Handle)
            Dim sf As New System.Drawing.StringFormat()
            Dim size As System.Drawing.SizeF = g.MeasureString(displayData.DisplayData, guideTipLabel.Font, guideTipLabel.Width - 8, sf)
            guideTipLabel.Height = CInt(System.Math.Round(size.Height, 1)) + 4

            g.Dispose()
        End If
        '' ガイドチップラベル表示位置調整
        If Not m_MySheet.ToolTipDisplayPositionLowerRate = 0 Then
            ' Shifts the label by the height of cell (0,0,0) times the rate, regardless of which
            ' cell is hovered.
            guideTipLabel.Top += Convert.ToInt32(New Decimal(m_MySheet.Item(0, 0, 0).Size.Height) * m_MySheet.ToolTipDisplayPositionLowerRate)
        End If

        guideTipLabel.Visible = True
    Else
        guideTipLabel.Visible = False
    End If
End Sub

''' <summary>
''' フォームからはみ出す場合のガイドチップラベルの幅を取得する
''' </summary>
''' <returns>ガイドチップラベルの幅</returns>
''' <remarks></remarks>
Private Function GetColWidth() As Integer
    ' Depends on the label's Left having been set and on AutoSize having sized it for the new
    ' text, as putToolTipLabelSub2 does before calling.
    Dim width As Integer = -1

    If CType(m_BaseForm, Form).ClientSize.Width < guideTipLabel.Left + guideTipLabel.Width Then
        width = CType(m_BaseForm, Form).ClientSize.Width - guideTipLabel.Left
    End If

    Return width

End Function

Private Sub guideTipLabel_MouseLeave(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                            Handles guideTipLabel.MouseLeave
    ' Clearing the remembered string makes the next hover over the same cell show the label again.
    Me.guideTipLabel.Visible = False
    m_CurrentRowItem = String.Empty
    m_BaseForm.Controls.Remove(guideTipLabel)
End Sub

''' <summary>
''' ガイドチップラベルクリック時にセル位置にフォーカスを設定する
''' </summary>
Private Sub guideTipLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles guideTipLabel.Click

    ' 表示セル位置を指定
    m_MySheet.ActivePosition = New MPosition(m_CellMR, m_CellC, m_CellR)

    ' セルクリックの処理を動かし再入力イベントを発生させる
    m_MySheet.JalnorexMultiRowSheetEx_CellClick(m_MySheet, New GrapeCity.Win.ElTabelle.MClickEventArgs(m_MySheet.ActivePosition))
    ' Focus returns to the sheet after the click so keyboard input goes to the cell just
    ' activated.
    m_MySheet.Focus()
End Sub

''' <summary>
''' ガイドチップラベルが表示されていたら非表示にする
''' </summary>

Public Sub guideTipClose()
    ' A visible label was shown by a pass that set m_BaseForm, which is why the removal below can
    ' use it.
    If Me.guideTipLabel.Visible = True Then
        Me.guideTipLabel.Visible = False
        m_CurrentRowItem = String.Empty
        m_BaseForm.Controls.Remove(guideTipLabel)
    End If
End Sub

#End Region
End Class
