' Extends the ElTabelle grid with framework key, focus and value handling, and hands most
' navigation and cell-lifecycle work to a JalnorexSheetController built in the constructor around
' this sheet. Most designer properties only store values here, while the overrides send Enter/Tab,
' cell enter and leave, edit start and cell notifications to the controller before calling the
' base handlers. Number cells whose display format shows blank and zero differently share two
' flags. SetZeroFlg is set on cell entry and used when editing starts to insert the zero text.
' NullValueFlg is set when editing ends on blank text and applied when the cell or the control is
' left. GetDBValue and SetDBValue convert between cell values and database values, and
' out-of-range numbers pass through DecimalUtil.CutDecimal.
Option Explicit On 

Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelle.Editors
Imports GrapeCity.Win.ElTabelle

''' <summary>
'''   Jalnorex シートコントロール
''' </summary>
<ClassVersionAttribute("10.0.4")> _
Public Class JalnorexSheet
    Inherits Sheet
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Choices for the EnterMoveDirection property; this class only stores the selected value.
    ''' </summary>
    Public Enum Direction
        Horizontal
        Vertical
    End Enum

    ''' <summary>
    ''' Choices for what LastEnter requests when Enter is pressed on the last cell; this class only
    ''' stores the value.
    ''' </summary>
    Public Enum LastCellEnter
        TopCell
        NextControl
        AddLine
    End Enum

    '---イベント定義--------------------------------------------------------
    '上書モード変更時にパスワード入力サンプル用として定義
    Public Delegate Sub OverWriteCheckedChangedEventHandler(ByVal CellPosition As Position)
    '---変数定義------------------------------------------------------------
    Public Event OverWriteCheckedChanged As OverWriteCheckedChangedEventHandler

    ''' <summary>
    ''' Key-disabling flags for F2, F4 and F5, all True by default; in this class they are only read
    ''' and written through their properties.
    ''' </summary>
    Private m_InvaridF2 As Boolean = True
    Private m_InvaridF4 As Boolean = True
    Private m_InvaridF5 As Boolean = True

    ''' <summary>
    ''' Navigation settings exposed at design time; nothing else in this class reads them.
    ''' </summary>
    Private m_EnterMoveDirection As Direction = Direction.Horizontal
    Private m_LastEnter As LastCellEnter = LastCellEnter.NextControl
    Private m_AutoScroll As Boolean = False

    ''' <summary>
    ''' Colours for the focused cell; unlike the alternating-row colours, their setters don't call
    ''' Invalidate.
    ''' </summary>
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189)
    Private m_FocusForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Alternating-row settings, with separate normal and focused colour pairs for odd and even
    ''' rows; the focused defaults match the single focus colours above.
    ''' </summary>
    Private m_AlterLineColor As Boolean = False
    Private m_OddBackColor As Color = Color.White
    Private m_OddForeColor As Color = SystemColors.WindowText
    Private m_OddFocusBackColor As Color = Color.FromArgb(244, 226, 189)
    Private m_OddFocusForeColor As Color = SystemColors.WindowText
    Private m_EvenBackColor As Color = Color.White
    Private m_EvenForeColor As Color = SystemColors.WindowText
    Private m_EvenFocusBackColor As Color = Color.FromArgb(244, 226, 189)
    Private m_EvenFocusForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Colours for cells that allow overwrite mode (UseOverWrite*) and for cells in overwrite mode
    ''' (OverWrite*); the two background defaults differ only in their blue component.
    ''' </summary>
    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText
    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)
    Private m_OverWriteForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Holds the KeepHighlighted value the caller wants: OnEnter saves the base value here and
    ''' forces the base to True while focused, and OnLeave writes it back.
    ''' </summary>
    Private m_KeepHighlighted As Boolean

    ''' <summary>コントローラ</summary>
    Public Controller As JalnorexSheetController

    '---プロパティ定義------------------------------------------------------
    ''' <summary>自コントロールが含まれるフォーム</summary>
    Dim WithEvents MyForm As Form

    ''' <summary>
    ''' Defaults to SheetHelpKind.All, matching the DefaultValue attribute on HelpKind, so the
    ''' designer doesn't serialise the default.
    ''' </summary>
    Private m_HelpKind As Data.FwkConst.SheetHelpKind = Global.Jalnorex.Pap05.Framework.Data.FwkConst.SheetHelpKind.All

#Region "___コントロールプロパティ"

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプタイプ設定を取得 または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Data.FwkConst.SheetHelpKind), "All"), Description("項目ヘルプの表示タイプを設定を取得 または設定します。")> _
    Public Property HelpKind() As Data.FwkConst.SheetHelpKind
        Get
            Return m_HelpKind
        End Get
        Set(ByVal value As Data.FwkConst.SheetHelpKind)
            m_HelpKind = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' F2キー押下によるセル値削除を無効にする設定を取得または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(True), Description("F2キー押下によるセル値削除を無効にする設定を取得 または設定します。")> _
    Public Property InvaridF2() As Boolean
        Get
            Return m_InvaridF2
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF2 = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' F4キー押下によるドロップダウン表示を無効にする設定を取得または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(True), Description("F4キー押下によるドロップダウン表示を無効にする設定を取得 または設定します。")> _
    Public Property InvaridF4() As Boolean
        Get
            Return m_InvaridF4
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF4 = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' F5キー押下による現在日付入力を無効にする設定を取得または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(True), Description("F5キー押下による現在日付入力を無効にする設定を取得 または設定します。")> _
    Public Property InvaridF5() As Boolean
        Get
            Return m_InvaridF5
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF5 = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' EnterKey押下時のフォーカスの移動方向を取得または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Direction), "Horizontal"), Description("エンターキー押下時のアクティブセルの移動方向を取得 または設定します。")> _
    Public Overloads Property EnterMoveDirection() As Direction
        Get
            Return m_EnterMoveDirection
        End Get
        Set(ByVal value As Direction)
            ' Stored only in this class's field; the setter doesn't write to the base class's
            ' member of the same name, which this Overloads property hides.
            m_EnterMoveDirection = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 最終セルのエンター押下時の動作を取得または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(LastCellEnter), "NextControl"), Description("最終セルでエンターキーを押下した時の動作を取得 または設定します。")> _
    Public Overloads Property LastEnter() As LastCellEnter
        Get
            Return m_LastEnter
        End Get
        Set(ByVal value As LastCellEnter)
            m_LastEnter = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' AutoScrollを取得または設定します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(False), Description("スクロールバーを自動表示する設定を取得 または設定します。")> _
    Public Overloads Property AutoScroll() As Boolean
        Get
            Return m_AutoScroll
        End Get
        Set(ByVal value As Boolean)
            ' Kept only in the local field; the value isn't passed on to the base class's
            ' AutoScroll.
            m_AutoScroll = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択セルの背景色の色を設定して下さい。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "244,226,189"), Description("フォーカスを受取ったセルの背景色を取得 または設定します。")> _
    Public Property FocusBackColor() As Color
        Get
            ' Assigning to the property name sets the Get's return value, just as a Return
            ' statement would.
            FocusBackColor = m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            m_FocusBackColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択セルのフォアカラーを設定して下さい。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("フォーカスを受取ったセルの背景色を取得 または設定します。")> _
    Public Property FocusForeColor() As Color
        Get
            FocusForeColor = m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            m_FocusForeColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時のフラグ
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(False), Description("一行おきにセルの背景色を変更するかの設定を取得 または設定します。")> _
    Public Property AlterLineColor() As Boolean
        Get
            AlterLineColor = m_AlterLineColor
        End Get
        Set(ByVal value As Boolean)
            m_AlterLineColor = value
            ' Repaints at once, so turning alternating-row colouring on or off shows without
            ' waiting for another redraw.
            Invalidate()
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の(あわせて選択されているセルの色)
    ''' 奇数の行におけるセルの背景色
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "White"), Description("行毎の色変更を行う時の、奇数行のセルの背景色を取得 または設定します。")> _
    Public Property OddBackColor() As Color
        Get
            OddBackColor = m_OddBackColor
        End Get
        Set(ByVal value As Color)
            m_OddBackColor = value
            Invalidate()
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の(あわせて選択されているセルのフォアカラー)
    ''' 奇数の行におけるセルのフォアカラー
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("行毎の色変更を行う時の、奇数行のセルのフォアカラーを取得 または設定します。")> _
    Public Property OddForeColor() As Color
        Get
            OddForeColor = m_OddForeColor
        End Get
        Set(ByVal value As Color)
            m_OddForeColor = value
            Invalidate()
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の、セルが選択されている時の色
    ''' 奇数の行におけるセルのフォーカスカラー背景色
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "244,226,189"), Description("行毎の色変更を行う時の、奇数行のセル選択時の背景色を取得 または設定します。")> _
    Public Property OddFocusBackColor() As Color
        Get
            OddFocusBackColor = m_OddFocusBackColor
        End Get
        Set(ByVal value As Color)
            ' Unlike OddBackColor, there's no Invalidate here, so a change shows at the next
            ' repaint.
            m_OddFocusBackColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の、セルが選択されている時の色
    ''' 奇数の行におけるセルのフォーカスカラー前景色
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("行毎の色変更を行う時の、奇数行のセル選択時のフォアカラーを取得 または設定します。")> _
    Public Property OddFocusForeColor() As Color
        Get
            OddFocusForeColor = m_OddFocusForeColor
        End Get
        Set(ByVal value As Color)
            m_OddFocusForeColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の、偶数の行におけるセルの背景色
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "White"), Description("行毎の色変更を行う時の、偶数行のセルの背景色を取得 または設定します。")> _
    Public Property EvenBackColor() As Color
        Get
            Return m_EvenBackColor
        End Get
        Set(ByVal value As Color)
            m_EvenBackColor = value
            Invalidate()
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の、偶数の行におけるセルのフォアカラー
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("行毎の色変更を行う時の、偶数行のセルのフォアカラーを取得 または設定します。")> _
    Public Property EvenForeColor() As Color
        Get
            Return m_EvenForeColor
        End Get
        Set(ByVal value As Color)
            m_EvenForeColor = value
            Invalidate()
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 行毎の色変更を行う時の、偶数行のセルが選択されている時の背景色
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "244,226,189"), Description("行毎の色変更を行う時の、偶数行のセル選択時の背景色を取得 または設定します。")> _
    Public Property EvenFocusBackColor() As Color
        Get
            Return m_EvenFocusBackColor
        End Get
        Set(ByVal value As Color)
            m_EvenFocusBackColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 偶数行のセルが選択されている時のフォアカラー
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("行毎の色変更を行う時の、偶数行のセル選択時のフォアカラーを取得 または設定します。")> _
    Public Property EvenFocusForeColor() As Color
        Get
            Return m_EvenFocusForeColor
        End Get
        Set(ByVal value As Color)
            m_EvenFocusForeColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 上書モード時のフォアカラー
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("上書きモードのフォアカラーの色を選択")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(value As Color)
            ' The overwrite-mode colours are only stored; no repaint is requested when they
            ' change.
            m_OverWriteForeColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 上書モード時のバックカラー
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "216,228,187"), Description("上書きモードのバックカラーの色を選択")> _
    Public Property OverWriteBackColor() As Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(value As Color)
            m_OverWriteBackColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 上書きモード
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText"), Description("上書きモード可能セルのフォアカラーの色を選択")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 上書きモード
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    <Category("Jalnorex"), DefaultValue(GetType(Color), "216,228,248"), Description("上書きモード可能セルのバックカラーの色を選択")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(value As Color)
            m_UseOverWriteBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' バックカラー
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property HoldBackColor As System.Drawing.Color
        Get
            'バックカラーの保持は行わない。
        End Get
        Set(value As System.Drawing.Color)
            'バックカラーの保持は行わない。
        End Set
    End Property

    ''' <summary>
    ''' フォアカラー
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property HoldForeColor As System.Drawing.Color
        Get
            'フォアカラーの保持は行わない。
        End Get
        Set(value As System.Drawing.Color)
            'フォアカラーの保持は行わない。
        End Set
    End Property

    Public Shadows Property KeepHighlighted() As Boolean
        Get
            Return m_KeepHighlighted
        End Get
        Set(value As Boolean)
            m_KeepHighlighted = value
            ' Also applied to the grid immediately; while the sheet has focus this replaces the
            ' True forced by OnEnter until the next OnEnter.
            MyBase.KeepHighlighted = value
        End Set
    End Property
#End Region 'End Region ___コントロールプロパティ

#Region "コントロールプロセス"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' A new sheet starts with ExitOnArrows on and in insert mode; OnKeyDown's Multiply/Divide
        ' shortcuts only run while EditType isn't OverWrite.
        ExitOnArrows = True
        EditType = EditType.Insert
        ' Runs the resize handling once during construction with empty event arguments.
        OnResize(New System.EventArgs())
        ' Starts from the grid's own default, so OnLeave has a value to restore even if the
        ' property is never set.
        m_KeepHighlighted = MyBase.KeepHighlighted

        ' The controller receives this sheet and is used by the key, enter, leave, edit and notify
        ' overrides below, so it has to exist before any of them run.
        Controller = New JalnorexSheetController(Me)
        MyForm = Me.FindForm
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプ対象コントロールの指定
    ''' </summary>
    ''' <param name="HelpControl"></param>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Stores the control that item help should target; GetHelpControl returns it unchanged,
        ' and it stays Nothing until set.
        m_HelpControl = HelpControl
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプ対象コントロールの指定を取得します。
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' Target for item help, set only through SetHelpControl.
    ''' </summary>
    Private m_HelpControl As Control

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 項目ヘルプ時のカーソルをクリアする
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Acts only while item help is active; otherwise the cross cursor is left as it is.
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        Me.CrossCursor = Nothing
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプカーソルをセットする
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Sets the help cursor only when item help is not active.
        If HelpController.Instance.IsItemHelp Then
            Return
        End If
        Me.CrossCursor = Cursors.Help
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' キー押し下げOverride
    ''' </summary>
    ''' <param name="e">イベント引数</param>
    '''------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Without an active cell none of the special handling below applies, so the key goes
        ' straight to the grid.
        If ActiveCell Is Nothing Then
            MyBase.OnKeyDown(e)
            Exit Sub
        End If

        ' Numeric shortcut keys: in a number cell outside overwrite mode, keypad * multiplies the
        ' value by 100 and keypad / multiplies it by 1000, as long as the result stays inside the
        ' editor's range.
        If EditType <> EditType.OverWrite _
           AndAlso TypeOf ActiveCell.Editor Is NumberEditor Then
            Dim MyEditor As NumberEditor = ActiveCell.Editor
            ' Current cell value converted to Decimal through NullReplace.NDec; the product is
            ' compared with the editor's limits before it is written.
            Dim OrgVal As Decimal = NullReplace.NDec(ActiveCell.Value)
            Select Case e.KeyCode
                Case Keys.Multiply '掛ける100
                    If MyEditor.ReadOnly Then
                    Else
                        ' Negative values grow toward MinValue, so only the lower limit is
                        ' checked, while zero and positive values check MaxValue. Example: 12 with
                        ' MaxValue 99999 becomes 1200, but -5 with MinValue -100 stays, because
                        ' -500 is below the limit.
                        If OrgVal < 0 Then
                            If MyEditor.MinValue <= (OrgVal * 100) Then
                                ActiveCell.Value = OrgVal * 100
                                ' Marking the key handled and leaving keeps the grid from also
                                ' processing the key. If the editor is read-only or the range
                                ' check fails, the key falls through to the checks below and
                                ' reaches the base handler.
                                e.Handled = True
                                Exit Sub
                            End If
                        Else
                            If MyEditor.MaxValue >= (OrgVal * 100) Then
                                ActiveCell.Value = OrgVal * 100
                                e.Handled = True
                                Exit Sub
                            End If
                        End If
                    End If
                ' Same as Multiply with a factor of 1000; for example, 3 becomes 3000 if MaxValue
                ' allows it.
                Case Keys.Divide '掛ける1000
                    If MyEditor.ReadOnly Then
                    Else
                        If OrgVal < 0 Then
                            If MyEditor.MinValue <= (OrgVal * 1000) Then
                                ActiveCell.Value = OrgVal * 1000
                                e.Handled = True
                                Exit Sub
                            End If
                        Else
                            If MyEditor.MaxValue >= (OrgVal * 1000) Then
                                ActiveCell.Value = OrgVal * 1000
                                e.Handled = True
                                Exit Sub
                            End If
                        End If
                    End If
            End Select
        End If

        ' Only Enter with controller-enabled focus movement, or Tab with controller-enabled tab
        ' movement, gets custom handling, and any other key goes to the grid unchanged. And/Or
        ' don't short-circuit, so both controller checks are evaluated.
        If (e.KeyCode = Keys.Enter And Controller.IsFocusMoveOnEnter) Or _
            (e.KeyCode = Keys.Tab And Controller.IsMoveOnTab) Then

        Else
            MyBase.OnKeyDown(e)
            Exit Sub
        End If

        ' 項目の改行処理
        If e.Modifiers = Keys.Control And e.KeyCode = Keys.Enter _
            AndAlso TypeOf ActiveCell.Editor Is TextEditor _
            AndAlso DirectCast(ActiveCell.Editor, TextEditor).MultiLine Then
            ' Ctrl+Enter in a multiline text cell returns without calling the controller or the
            ' base handler and without marking the key handled.
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            ' With a combo list open, Enter or Tab is passed to the grid as a plain Enter, so the
            ' open list gets Enter handling instead of the controller moving focus; the original
            ' event isn't marked handled.
            If Controller.IsComboDropDown() Then
                Dim enterKeyDown As New KeyEventArgs(Keys.Enter)
                MyBase.OnKeyDown(enterKeyDown)
            Else
                ' Otherwise the controller performs the move, and Handled stops the grid's own
                ' Enter/Tab behaviour.
                Controller.OnKeyDown(e)
                e.Handled = True
            End If
        End If

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 上書モードチェックの変更
    ''' </summary>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub OverWriteCheckedChange(ByVal CellPos As Position)
        ' Lets code outside the class raise OverWriteCheckedChanged for a cell; with no handler
        ' attached, RaiseEvent does nothing.
        RaiseEvent OverWriteCheckedChanged(CellPos)
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 入力完了
    ''' </summary>
    ''' <param name="e">イベントパラメータ</param>
    '''------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnLeaveEdit(ByVal e As LeaveEditEventArgs)

        ' Cleared at every edit end, so a flag from an earlier cell never carries over.
        NullValueFlg = False

        ' Compares the exact type name, so only editors whose runtime class is named NumberEditor
        ' take this path.
        If ActiveCell.Editor.GetType().Name = "NumberEditor" Then

            Dim NumberEdit As NumberEditor = DirectCast(Me.ActiveCell.Editor, NumberEditor)

            ' Only formats that show blank and zero differently qualify. For them, leaving the
            ' editor with the null display text or with no text means the value was cleared, and
            ' the cell is set to Nothing instead of 0.
            If CheckNumberFormatDistinctNullZero(NumberEdit) Then
                If ActiveCell.Text = NumberEdit.DisplayFormat.Null _
                   Or ActiveCell.Text = "" Then
                    NullValueFlg = True
                    ' NullValueFlg records this, so NullValueSet sets Nothing once more when the
                    ' cell or the control is left.
                    Me.ActiveCell.Value = Nothing
                End If
            End If
        End If

        ' The base leave-edit handling runs after the value has been cleared.
        MyBase.OnLeaveEdit(e)

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' セルフォーカス解除
    ''' </summary>
    ''' <param name="e">イベントパラメータ</param>
    '''------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnLeaveCell(ByVal e As LeaveCellEventArgs)

        'フォーカスを失った時の処理を行っているかチェックし、
        If ActivePosition.Row < 0 Or ActivePosition.Column < 0 Then
            ' With no active row or column there is nothing to finish, and this also skips the
            ' base OnLeaveCell.
            Exit Sub
        End If
        '入力モードがOverWriteか判断
        '引数なしで判断する。
        If EditState Then
            ' Leaves edit mode first, so NullValueSet and the controller work on the cell outside
            ' editing.
            EditState = False
        End If

        ' Applies a pending blank from OnLeaveEdit before the controller's leave processing reads
        ' the cell.
        Call NullValueSet()

        '入力完了処理を行う
        Controller.CellLeaved(ActivePosition)
        ' The base handling comes last, after the controller's CellLeaved for the position being
        ' left.
        MyBase.OnLeaveCell(e)

    End Sub

    ''' <summary>
    ''' Runs when focus leaves the whole sheet. It restores the KeepHighlighted value saved by
    ''' OnEnter, ends editing, applies a pending blank and lets the controller finish the active
    ''' cell, as OnLeaveCell does when moving between cells.
    ''' </summary>
    Protected Overrides Sub OnLeave(e As System.EventArgs)

        'フォーカスを失った時の処理を行っているかチェックし、
        MyBase.KeepHighlighted = m_KeepHighlighted
        '入力モードがOverWriteか判断
        '引数なしで判断する。
        If EditState Then
            EditState = False
        End If

        ' Same order as OnLeaveCell: editing has ended, the pending blank is applied, and then the
        ' controller runs, but only when a row is active, tested with Row <> -1 instead of Row <
        ' 0.
        Call NullValueSet()

        '入力完了処理を行う
        If ActivePosition.Row <> -1 Then
            '入力完了処理を行う
            Controller.CellLeaved(ActivePosition)
        End If
        ' The base leave handling always runs here, unlike in OnLeaveCell, which can exit early.
        MyBase.OnLeave(e)
    End Sub

    ''' <summary>
    ''' Applies and clears NullValueFlg. Without an active row the flag is left as it is until
    ''' OnLeaveEdit resets it.
    ''' </summary>
    Private Sub NullValueSet()
        If (ActivePosition.Row < 0) Then
            Exit Sub
        End If
        If NullValueFlg Then
            ActiveCell.Value = Nothing
        End If
        NullValueFlg = False
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' シートのアクティベート時のイベントハンドラ
    ''' </summary>
    ''' <param name="e">イベントパラメータ</param>
    '''------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)

        'フォーカスを得た時の処理を行っているかチェックし
        m_KeepHighlighted = MyBase.KeepHighlighted
        ' Saves the current highlight setting and forces highlighting while the sheet has focus;
        ' OnLeave restores the saved value.
        MyBase.KeepHighlighted = True
        Dim objDummy As Object = Nothing
        Dim cell As Cell = New Cell
        ' ArgOption is the options array registered with the F4 shortcut, and its single element
        ' is -1.
        Dim ArgOption(0) As Integer
        ArgOption(0) = -1  'セルの行数
        ' Row -1 means there's no active cell; then only the highlight change and the base OnEnter
        ' happen.
        If ActivePosition.Row <> -1 Then

            ' The editor type decides the F4 shortcut: it is added for text and number cells and
            ' removed for all others. While item help and help mode are both on, the shortcut list
            ' is left unchanged.
            objDummy = GetCellInfo(ActivePosition, CellInfo.Editor)

            'ヘルプコントローラがF1ヘルプの場合は、動的なフォーカス設定を行わない
            If HelpController.Instance.IsItemHelp AndAlso SystemCommon.Instance.IsHelpMode Then

            ElseIf TypeOf objDummy Is TextEditor OrElse TypeOf objDummy Is NumberEditor Then
                '-----------------------------------------------------------------------------------------------------------------
                'F1ヘルプも、F4による新画面も、フォーカス時に初回押下でもF4有効とする。
                '-----------------------------------------------------------------------------------------------------------------
                ShortCuts.Add(Keys.F4, ArgOption)
            Else
                '-----------------------------------------------------------------------------------------------------------------
                'その他の場合、フォーカスでは初回押下でのF4無効とする。
                '-----------------------------------------------------------------------------------------------------------------
                ShortCuts.Remove(Keys.F4)
            End If

            ' Records whether this cell holds a zero in a number format that tells zero from
            ' blank, so OnEnterEdit can show the zero text.
            SetZeroFlg = IsSetZeroText(Me.ActiveCell)

            ' The controller sees the entered cell before the base OnEnter runs.
            Call Controller.CellEntered(ActivePosition)

        End If

        'オリジナルのOnEnter処理を呼出し
        MyBase.OnEnter(e)

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' セルの編集開始時のイベントハンドラ
    ''' </summary>
    ''' <param name="e">イベントパラメータ</param>
    '''------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnEnteredCell(ByVal e As System.EventArgs)

        '前処理OnFocusイベントより移動
        Dim objDummy As Object = Nothing
        Dim ArgOption(0) As Integer
        ArgOption(0) = -1  'セルの行数
        '前処理Onfocusイベントより移動
        objDummy = GetCellInfo(ActivePosition, CellInfo.Editor)
        ' Repeats OnEnter's F4 step on every move to a new cell, but without the help-mode
        ' exception, so F4 follows the editor type of each cell.
        If TypeOf objDummy Is TextEditor OrElse TypeOf objDummy Is NumberEditor Then
            '-----------------------------------------------------------------------------------------------------------------
            'F1ヘルプも、F4による新画面も、フォーカス時に初回押下でもF4有効とする。
            '-----------------------------------------------------------------------------------------------------------------
            ShortCuts.Add(Keys.F4, ArgOption)
        Else
            '-----------------------------------------------------------------------------------------------------------------
            'その他の場合、フォーカスでは初回押下でのF4無効とする。
            '-----------------------------------------------------------------------------------------------------------------
            ShortCuts.Remove(Keys.F4)
        End If


        ' Recomputed for each cell, so the previous cell's flag is replaced before editing can
        ' start.
        SetZeroFlg = IsSetZeroText(Me.ActiveCell)

        ' Controller entry processing comes before the base handler, as in OnEnter.
        Call Controller.CellEntered(ActivePosition)

        MyBase.OnEnteredCell(e)

    End Sub

    ''' <summary>
    ''' When editing starts, this shows the zero text if the cell was flagged on entry. It then
    ''' clears the flag, so entering edit mode again in the same cell doesn't insert the text twice,
    ''' and runs the controller's edit-start processing before the base handler.
    ''' </summary>
    Protected Overrides Sub OnEnterEdit(ByVal e As EnterEditEventArgs)

        ' Has to run before SetZeroFlg is cleared, because SetZeroText checks the flag.
        Call SetZeroText()
        SetZeroFlg = False
        Call Controller.EnterEditProcess()
        MyBase.OnEnterEdit(e)

    End Sub

    ''' <summary>
    ''' SetZeroFlg is set on cell entry for a zero value in a number cell that tells zero from
    ''' blank, and OnEnterEdit uses it up. NullValueFlg is set by OnLeaveEdit when such a cell was
    ''' left blank, and NullValueSet uses it up.
    ''' </summary>
    Dim SetZeroFlg As Boolean = False
    Dim NullValueFlg As Boolean = False

    ''' <summary>
    ''' True only for a number cell (exact type name NumberEditor) whose formats pass
    ''' CheckNumberFormatDistinctNullZero and whose value is not Nothing and numerically 0; a
    ''' Nothing cell gives False.
    ''' </summary>
    Private Function IsSetZeroText(ByVal MyCell As Cell) As Boolean

        If MyCell Is Nothing Then
            Return False
        End If

        If MyCell.Editor.GetType().Name = "NumberEditor" Then
            Dim NumberEdit As NumberEditor = DirectCast(MyCell.Editor, NumberEditor)
            If Not CheckNumberFormatDistinctNullZero(NumberEdit) Then
                Return False
            End If

            ' CDbl converts the stored value, so 0, 0.0 and a Decimal 0 all count as zero.
            If MyCell.Value IsNot Nothing AndAlso CDbl(MyCell.Value) = 0 Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Writes the display format's zero text into the number editor when SetZeroFlg is set. The
    ''' cast relies on SetZeroFlg being True only for NumberEditor cells, as IsSetZeroText ensures.
    ''' </summary>
    Private Sub SetZeroText()
        If (ActivePosition.Row < 0) Then
            Exit Sub
        End If

        If SetZeroFlg Then
            Dim NumberEdit As NumberEditor = DirectCast(Me.ActiveCell.Editor, NumberEditor)
            ' The text comes from DisplayFormat.Zero, which CheckNumberFormatDistinctNullZero has
            ' already required to be numeric and equal to 0, for example "0".
            Dim ZeroText As String = NumberEdit.DisplayFormat.Zero
            Try
                NumberEdit.SelectedText = ZeroText
            Catch ex As Exception
                ' If the editor rejects the text, the error is wrapped in
                ' Pap05InvalidOperationException with the original exception kept as the inner
                ' exception.
                Throw New Pap05InvalidOperationException("グリッドコントロールのリテラル文字列に、表示書式が許可しない値が設定されています。", ex)
            End Try
            ' If the controller selects all of the cell text for this position, the selection
            ' length is set to 0, so the inserted zero isn't left selected.
            If Controller.IsCellSelectAll(ActivePosition) Then
                DirectCast(Me.ActiveCell.Editor, NumberEditor).SelectionLength = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a number editor shows blank and zero differently. It returns True only when
    ''' the display Zero text is numeric and equal to 0, differs from the display Null text, and the
    ''' edit format's Digit pattern has no '0' placeholder; an empty Digit skips that last test.
    ''' Example: Zero "0", Null "" and Digit "###,###" give True, while Digit "###,##0" gives False.
    ''' </summary>
    Public Function CheckNumberFormatDistinctNullZero(ByVal NumberEditor As NumberEditor) As Boolean

        Dim EditFormat As NumberFormat = NumberEditor.Format
        Dim DisplayFormat As NumberFormat = NumberEditor.DisplayFormat

        ' IsNumber is checked before CDbl, so a non-numeric Zero text such as "nil" returns False
        ' instead of throwing.
        If Not IsNumber(DisplayFormat.Zero) Then
            Return False
        End If
        If CDbl(DisplayFormat.Zero) <> 0 Then
            Return False
        End If

        If DisplayFormat.Null = DisplayFormat.Zero Then
            Return False
        End If

        If EditFormat.Digit.Length > 0 Then
            If EditFormat.Digit.IndexOf("0") <> -1 Then
                Return False
            End If
        End If

        Return True

    End Function

    '数値チェック
    Private Function IsNumber(ByVal NumStr As String) As Boolean
        ' Thin wrapper over the Visual Basic IsNumeric function.
        Return IsNumeric(NumStr)
    End Function

    Protected Overrides Sub OnCellValueChanged(e As ValueChangedEventArgs)
        ' Is compares object references, so this replaces a value that is the same instance as
        ' String.Empty with Nothing before the base handler runs.
        If Me.Item(e.Position.Column, e.Position.Row).Value Is String.Empty Then
            Me.Item(e.Position.Column, e.Position.Row).Value = Nothing
        End If
        MyBase.OnCellValueChanged(e)
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' IME変換状態制御タイプを変換するイベントハンドラ
    ''' </summary>
    ''' <param name="e"></param>
    '''------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnEnteringCell(ByVal e As EnteringCellEventArgs)
        ' Negative positions are skipped. Otherwise a KanaOn IME sentence mode on the target cell
        ' is changed to NoControl before the cell is entered, and the cell keeps that setting
        ' afterwards.
        If e.NewPosition.Column >= 0 AndAlso e.NewPosition.Row >= 0 Then
            If Me.Item(e.NewPosition.Column, e.NewPosition.Row).ImeSentenceMode = ImeSentenceMode.KanaOn Then
                Me.Item(e.NewPosition.Column, e.NewPosition.Row).ImeSentenceMode = ImeSentenceMode.NoControl
            End If
        End If
        MyBase.OnEnteringCell(e)
    End Sub

    ''' <summary>
    ''' The controller handles the notification before the base handler runs.
    ''' </summary>
    Protected Overrides Sub OnCellNotify(e As CellNotifyEventArgs)
        Controller.CellNotifyProcess(e)
        MyBase.OnCellNotify(e)
    End Sub

    ''' <summary>
    ''' Empty handler on the base LeaveEdit event; OnLeaveEdit above does the leave-edit work.
    ''' </summary>
    Private Sub JalnorexSheet_LeaveEdit(sender As Object, e As LeaveEditEventArgs) Handles MyBase.LeaveEdit
    End Sub

    Private Sub JalnorexSheet_EnteredCell(sender As Object, e As System.EventArgs) Handles MyBase.EnteredCell

    End Sub


    ''' <summary>
    ''' シートからデータベースに値を転送する場合に使用します。
    ''' </summary>
    ''' <param name="Pos">シートデータ取得位置</param>
    ''' <returns>データベースにセットする値</returns>
    Public Function GetDBValue(ByVal Pos As Position) As Object

        ' Nothing, DBNull and the empty string all map to DBNull. A numeric 0 is returned as is, so
        ' blank and zero stay distinct in the database.
        If Me.Item(Pos.Column, Pos.Row).Value Is Nothing OrElse IsDBNull(Me.Item(Pos.Column, Pos.Row).Value) _
            OrElse CStr(Me.Item(Pos.Column, Pos.Row).Value) = "" Then
            Return System.DBNull.Value
        End If
        Return Me.Item(Pos.Column, Pos.Row).Value

    End Function

    ''' <summary>
    ''' データベースから取得した値をシートにセットする場合に使用します。オーバーフローに注意してください
    ''' </summary>
    ''' <param name="Pos">シートデータ取得位置</param>
    ''' <param name="Value">シートにセットするデータベースから取得した値</param>
    ''' <param name="RaiseException">オーバーフロー時例外発生有無（省略可:デフォルト値=False）</param>
    Public Sub SetDBValue(ByVal Pos As Position, ByVal Value As Object, Optional ByVal RaiseException As Boolean = False, Optional ByVal ShowOverFlowMessage As Boolean = False, Optional ByVal OverFlowMessage As String = "オーバーフローが発生しました。")

        ' Only number cells get range handling. Any other editor, and non-numeric values such as
        ' DBNull or Nothing in a number cell, are stored unchanged.
        If TypeOf Me.Item(Pos.Column, Pos.Row).Editor Is NumberEditor Then
            If IsNumeric(Value) Then
                Dim NumEditor As NumberEditor = DirectCast(Me.Item(Pos.Column, Pos.Row).Editor, NumberEditor)
                ' CDec converts numeric strings too, since IsNumeric accepted them.
                Dim Value2 As Decimal = CDec(Value)

                ' Any result other than TargetDecimal means the value doesn't fit the editor's
                ' MaxValue/MinValue.
                Dim Rc As DecimalUtil.checkInfo = DecimalUtil.CheckDecimal(Value2, NumEditor.MaxValue, NumEditor.MinValue)
                If Rc <> DecimalUtil.checkInfo.TargetDecimal Then
                    ' The message comes first and the optional exception second, so both can
                    ' happen; when RaiseException is True, the cell is left unchanged.
                    If ShowOverFlowMessage = True Then Call UIUtil.ShowErrorMessage(OverFlowMessage, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                    If RaiseException = True Then Throw New Pap05Exception("シートのセルに値をセットするときにオーバーフローが発生しました。")
                    ' Without an exception, the value is cut by DecimalUtil.CutDecimal using the
                    ' editor's limits and its display Digit pattern, and the cut value is what
                    ' gets stored.
                    Value2 = DecimalUtil.CutDecimal(Value2, NumEditor.MaxValue, NumEditor.MinValue, NumEditor.DisplayFormat.Digit)
                End If
                Me.Item(Pos.Column, Pos.Row).Value = Value2
            Else
                Me.Item(Pos.Column, Pos.Row).Value = Value
            End If
        Else
            Me.Item(Pos.Column, Pos.Row).Value = Value
        End If

    End Sub

    Private Sub JalnorexSheet_LeaveCell(sender As Object, e As GrapeCity.Win.ElTabelle.LeaveCellEventArgs) Handles MyBase.LeaveCell

    End Sub

    Private Sub JalnorexSheet_EnterEdit(sender As Object, e As GrapeCity.Win.ElTabelle.EnterEditEventArgs) Handles MyBase.EnterEdit

    End Sub

    Private Sub JalnorexSheet_CellNotify(sender As Object, e As GrapeCity.Win.ElTabelle.CellNotifyEventArgs) Handles MyBase.CellNotify

    End Sub

    Private Sub JalnorexSheet_ValueChanged(sender As Object, e As GrapeCity.Win.ElTabelle.ValueChangedEventArgs) Handles MyBase.ValueChanged

    End Sub

    Private Sub JalnorexSheet_EnteringCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.EnteringCellEventArgs) Handles MyBase.EnteringCell

    End Sub
#End Region 'End Region コントロールプロセス

End Class
