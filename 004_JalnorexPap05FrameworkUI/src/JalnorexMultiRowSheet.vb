' Extends the MultiRowSheet grid with designer-visible settings and custom key, focus and cell
' handling, and passes cell entry, cell leaving, Enter/Tab keys and cell notifications to a
' JalnorexMultiRowSheetController that the constructor creates with this sheet. On the numeric
' keypad, Multiply and Divide scale the active number editor's value in place, within the editor's
' MinValue and MaxValue. For number editors whose display format tells Null and Zero apart,
' OnEnter and OnEnteredCell note whether the value is zero, and OnEnterEdit then writes the Zero
' text into the editor. OnLeaveEdit marks Null-looking text by setting the value to Nothing and
' setting NullValueFlg, and NullValueSet clears the value again when the cell or the control is
' left. OnEnter forces the base KeepHighlighted to True and OnLeave puts back the value saved in
' m_KeepHighlighted. GetDBValue and SetDBValue convert between cell values and database values,
' with range checks on number cells.
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute


<ClassVersion("10.0.4")> Public Class JalnorexMultiRowSheet
    Inherits MultiRowSheet
    Implements IJalnorexHelpControl

#Region "メンバ変数"

    Private m_InvaridF2 As Boolean = True

    Private m_InvaridF4 As Boolean = True

    Private m_InvaridF5 As Boolean = True

    Private m_EnterMoveDirection As Direction = Direction.Horizontal

    Private m_LastEnter As LastCellEnter = LastCellEnter.NextControl

    Private m_AutoScroll As Boolean = False

    ''' <summary>
    ''' The DefaultValue strings on FocusBackColor, OddFocusBackColor and EvenFocusBackColor repeat
    ''' this triplet, so a change here must also be made there, or the designer will see the initial
    ''' colour as a changed value and serialize it.
    ''' </summary>
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189)

    Private m_FocusForeColor As Color = SystemColors.WindowText

    Private m_AlterLineColor As Boolean = False

    Private m_OddBackColor As Color = Color.White

    Private m_OddForeColor As Color = SystemColors.WindowText

    Private m_OddFocusBackColor As Color = Color.FromArgb(244, 226, 189)

    Private m_OddFocusForeColor As Color = SystemColors.WindowText

    Private m_EvenBackColor As Color = Color.White

    Private m_EvenForeColor As Color = SystemColors.WindowText

    Private m_EvenFocusBackColor As Color = Color.FromArgb(244, 226, 189)

    Private m_EvenFocusForeColor As Color = SystemColors.WindowText

    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)

    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText

    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)

    Private m_OverWriteForeColor As Color = SystemColors.WindowText

    ''' <summary>
    ''' Holds the KeepHighlighted value that callers chose. The base property is forced to True
    ''' while the sheet has focus, so this field is what OnLeave writes back.
    ''' </summary>
    Private m_KeepHighlighted As Boolean

    ''' <summary>
    ''' Created in the constructor with a reference to this sheet, and called from the key, cell
    ''' entry, cell leave, edit and notify overrides below.
    ''' </summary>
    Public Controller As JalnorexMultiRowSheetController

    Private WithEvents MyForm As Form

    ''' <summary>
    ''' Assigning Nothing to an enum field gives that enum's zero-valued member.
    ''' </summary>
    Private m_HelpKind As FwkConst.MultiRowSheetHelpKind = Nothing

    Private m_HelpControl As Control

    ''' <summary>
    ''' Raised by OverWriteCheckedChange with the position passed to it.
    ''' </summary>
    Event OverWriteCheckedChanged(ByVal CellPosition As MPosition)

    ''' <summary>
    ''' Set by OnLeaveEdit when a number cell is left showing its Null text or empty text. It is
    ''' read and reset by NullValueSet when the cell or the control loses focus, and reset at the
    ''' start of every OnLeaveEdit.
    ''' </summary>
    Private NullValueFlg As Boolean = False    '未入力状態の値を保持フラグ
    ''' <summary>
    ''' Worked out by IsSetZeroText each time a cell is entered, and read and cleared by
    ''' OnEnterEdit, so the Zero text is written at most once per cell entry.
    ''' </summary>
    Private SetZeroFlg As Boolean = False    '値を"0"にするフラグ


#End Region

#Region "列挙体"
    Public Enum Direction As Integer
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum LastCellEnter As Integer
        TopCell = 0
        NextControl = 1
        AddLine = 2
    End Enum
#End Region

#Region "コントロール拡張項目"
    <DefaultValue(GetType(FwkConst.MultiRowSheetHelpKind), "All"), Description("項目ヘルプの表示タイプを設定を取得 または設定します。"), Category("Jalnorex")> _
    Public Property HelpKind() As FwkConst.MultiRowSheetHelpKind
        Get
            Return m_HelpKind
        End Get
        Set(ByVal value As FwkConst.MultiRowSheetHelpKind)
            m_HelpKind = value
        End Set
    End Property

    ''' -----------------------------------------
    ''' <summary>
    ''' F2キーが押された時に値を削除を行わない
    ''' </summary>
    ''' -----------------------------------------
    <Category("Jalnorex"), DefaultValue(True), Description("F2キー押下によるセル値削除を無効にする設定を取得 または設定します。")> _
    Public Property InvaridF2() As Boolean
        Get
            Return m_InvaridF2
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF2 = value
        End Set
    End Property

    ''' -----------------------------------------
    ''' <summary>
    ''' F4キーが押された時にドロップダウンを行わない
    ''' </summary>
    ''' -----------------------------------------
    <DefaultValue(True), Description("F4キー押下によるドロップダウン表示を無効にする設定を取得 または設定します。"), Category("Jalnorex")> _
    Public Property InvaridF4() As Boolean
        Get
            Return m_InvaridF4
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF4 = value
        End Set
    End Property

    ''' -----------------------------------------
    ''' <summary>
    ''' F5キーが押された時に値を入力しない
    ''' </summary>
    ''' -----------------------------------------
    <Category("Jalnorex"), DefaultValue(True), Description("F5キー押下による現在日付入力を無効にする設定を取得 または設定します。")> _
    Public Property InvaridF5() As Boolean
        Get
            Return m_InvaridF5
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF5 = value
        End Set
    End Property

    ''' <summary>
    ''' The string is converted to the enum through its type converter, and it must name the same
    ''' member as the field initializer for the designer to treat the default as unchanged.
    ''' </summary>
    <DefaultValue(GetType(Direction), "Horizontal")> _
    <Category("Jalnorex"), Description("エンターキー押下時のアクティブセルの移動方向を取得 または設定します。")> _
    Public Property EnterMoveDirection() As Direction
        Get
            Return m_EnterMoveDirection
        End Get
        Set(ByVal value As Direction)
            m_EnterMoveDirection = value
        End Set
    End Property

    <DefaultValue(GetType(LastCellEnter), "NextControl")> _
    <Category("Jalnorex"), Description("最終セルでエンターキーを押下した時の動作を取得 または設定します。")> _
    Public Property LastEnter() As LastCellEnter
        Get
            Return m_LastEnter
        End Get
        Set(ByVal value As LastCellEnter)
            m_LastEnter = value
        End Set
    End Property

    ''' --------------------------------------------------------------
    ''' <summary>
    ''' スクロールバーを自動表示するかどうかのフラグを返す
    ''' </summary>
    ''' --------------------------------------------------------------
    <DefaultValue(False), Description("スクロールバーを自動表示する設定を取得 または設定します。"), Category("Jalnorex")> _
    Public Property AutoScroll() As Boolean
        Get
            Return m_AutoScroll
        End Get
        Set(ByVal value As Boolean)
            m_AutoScroll = value
        End Set
    End Property

    ''' <summary>
    ''' ColorConverter parses this text into the same colour as the m_FocusBackColor initializer.
    ''' </summary>
    <DefaultValue(GetType(Color), "244,226,189"), Category("Jalnorex"), Description("フォーカスを受取ったセルの背景色を取得 または設定します。")> _
    Public Property FocusBackColor() As Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            m_FocusBackColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("フォーカスを受取ったセルの背景色を取得 または設定します。")> _
    Public Property FocusForeColor() As Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            m_FocusForeColor = value
        End Set
    End Property

    <DefaultValue(False), Category("Jalnorex"), Description("一行おきにセルの背景色を変更するかの設定を取得 または設定します。")> _
    Public Property AlterLineColor() As Boolean
        Get
            Return m_AlterLineColor
        End Get
        Set(ByVal value As Boolean)
            m_AlterLineColor = value
            ' Invalidate repaints the sheet so the row colours apply at once. The focus colour
            ' setters below do not invalidate, so their values show only on the next repaint.
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Color), "White"), Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセルの背景色を取得 または設定します。")> _
    Public Property OddBackColor() As Color
        Get
            Return m_OddBackColor
        End Get
        Set(ByVal value As Color)
            m_OddBackColor = value
            Invalidate()
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセルのフォアカラーを取得 または設定します。")> _
    Public Property OddForeColor() As Color
        Get
            Return m_OddForeColor
        End Get
        Set(ByVal value As Color)
            m_OddForeColor = value
            Invalidate()
        End Set
    End Property
    <DefaultValue(GetType(Color), "244,226,189"), Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセル選択時の背景色を取得 または設定します。")> _
    Public Property OddFocusBackColor() As Color
        Get
            Return m_OddFocusBackColor
        End Get
        Set(ByVal value As Color)
            m_OddFocusBackColor = value
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセル選択時のフォアカラーを取得 または設定します。")> _
    Public Property OddFocusForeColor() As Color
        Get
            Return m_OddFocusForeColor
        End Get
        Set(ByVal value As Color)
            m_OddFocusForeColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "White"), Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセルの背景色を取得 または設定します。")> _
    Public Property EvenBackColor() As Color
        Get
            Return m_EvenBackColor
        End Get
        Set(ByVal value As Color)
            m_EvenBackColor = value
            Invalidate()
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセルのフォアカラーを取得 または設定します。")> _
    Public Property EvenForeColor() As Color
        Get
            Return m_EvenForeColor
        End Get
        Set(ByVal value As Color)
            m_EvenForeColor = value
            Invalidate()
        End Set
    End Property
    <DefaultValue(GetType(Color), "244,226,189"), Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセル選択時の背景色を取得 または設定します。")> _
    Public Property EvenFocusBackColor() As Color
        Get
            Return m_EvenFocusBackColor
        End Get
        Set(ByVal value As Color)
            m_EvenFocusBackColor = value
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセル選択時のフォアカラーを取得 または設定します。")> _
    Public Property EvenFocusForeColor() As Color
        Get
            Return m_EvenFocusForeColor
        End Get
        Set(ByVal value As Color)
            m_EvenFocusForeColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("上書きモードのフォアカラーの色を選択")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteForeColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "216,228,187"), Category("Jalnorex"), Description("上書きモードのバックカラーの色を選択")> _
    Public Property OverWriteBackColor() As Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteBackColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Category("Jalnorex"), Description("上書きモード可能セルのフォアカラーの色を選択")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property

    <DefaultValue(GetType(Color), "216,228,248"), Category("Jalnorex"), Description("上書きモード可能セルのバックカラーの色を選択")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides the base property so that the caller's choice is kept in m_KeepHighlighted
    ''' while OnEnter overrides the base value. The setter writes both so they agree until the next
    ''' focus change.
    ''' </summary>
    Public Shadows Property KeepHighlighted() As Boolean
        Get
            Return m_KeepHighlighted
        End Get
        Set(ByVal value As Boolean)
            m_KeepHighlighted = value
            MyBase.KeepHighlighted = value
        End Set
    End Property

#End Region

#Region "コンストラクタ"
    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' コンストラクタ。
    ''' </summary>
    ''' --------------------------------------------------
    Sub New()
        ExitOnArrows = True
        ' Overwrite editing is the starting mode. The keypad scaling in OnKeyDown runs in every
        ' EditType except ReadOnly.
        Me.EditType = EditType.Overwrite
        Me.OnResize(New EventArgs)
        ' Copies the base default before any focus event, so OnLeave has a value to restore even
        ' if OnEnter never ran.
        m_KeepHighlighted = MyBase.KeepHighlighted

        ' The controller is built after the sheet settings above are applied and keeps this sheet
        ' as its target.
        Controller = New JalnorexMultiRowSheetController(Me)
        MyForm = FindForm()
    End Sub
#End Region

#Region "IJalnorexHelpControlの実装"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプコントロールをセットする
    ''' </summary>
    ''' <param name="HelpControl">ヘルプを表示させるコントロール</param>
    ''' -------------------------------------------------------------------------
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' GetHelpControl returns this same reference. Nothing is stored unchanged.
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' The CrossCursor is reset only when HelpController.Instance reports IsItemHelp as True.
        If Not HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        'マウスカーソルを初に戻す
        Me.CrossCursor = Nothing
    End Sub

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' This returns without change when IsItemHelp is True, so the help cursor is set only
        ' while IsItemHelp is False.
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        Me.CrossCursor = Cursors.Help
    End Sub

#End Region

#Region "オーバーライド"

    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' キーダウン時の処理を行う
    ''' </summary>
    ''' <param name="e">キーイベントクラス</param>
    ''' --------------------------------------------------
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'アクティブセルが無効な時は、親クラスのコードを実行し、処理を抜ける
        If ActiveCell Is Nothing Then
            ' Without an active cell, none of the sheet's own key handling runs and the base class
            ' gets the key unchanged.
            MyBase.OnKeyDown(e)
            Return
        End If

        'テンキーで「×１００」「÷１０００」の入力をサポート
        If Me.EditType <> EditType.ReadOnly Then
            ' Example: a value of 12 with Multiply becomes 1200 if MaxValue is at least 1200, and
            ' with Divide it becomes 12000 (the Divide key also multiplies, by 1000). A value of
            ' -5 with Divide becomes -5000 only if MinValue is -5000 or lower. If the result is
            ' out of range, the key falls through to the normal handling below.
            If TypeOf ActiveCell.Editor Is NumberEditor Then
                Dim MyNumberEditor As NumberEditor
                Dim ActiveNumber As Decimal

                MyNumberEditor = CType(ActiveCell.Editor, NumberEditor)
                ActiveNumber = NullReplace.NDec(ActiveCell.Value)

                Select Case e.KeyCode
                    Case Keys.Multiply
                        ' With a read-only editor, Exit Select leaves the key to the Enter/Tab
                        ' test below, which passes any other key to the base class.
                        If MyNumberEditor.ReadOnly Then Exit Select

                        If ActiveNumber < Decimal.Zero Then
                            If MyNumberEditor.MinValue <= (ActiveNumber * 100) Then
                                ActiveCell.Value = ActiveNumber * 100
                                ' Marking the key handled and returning keeps the base class from
                                ' also treating the keystroke as typed input.
                                e.Handled = True
                                Return
                            End If
                        Else
                            If MyNumberEditor.MaxValue >= (ActiveNumber * 100) Then
                                ActiveCell.Value = ActiveNumber * 100
                                e.Handled = True
                                Return
                            End If

                        End If

                    Case Keys.Divide
                        If MyNumberEditor.ReadOnly Then Exit Select

                        ' Negative values are checked against MinValue and other values against
                        ' MaxValue, because scaling moves a number away from zero in its own
                        ' direction. A value of 0 stays 0 and passes whenever MaxValue is 0 or
                        ' more.
                        If ActiveNumber < Decimal.Zero Then
                            If MyNumberEditor.MinValue <= (ActiveNumber * 1000) Then
                                ActiveCell.Value = ActiveNumber * 1000
                                e.Handled = True
                                Return
                            End If
                        Else
                            If MyNumberEditor.MaxValue >= (ActiveNumber * 1000) Then
                                ActiveCell.Value = ActiveNumber * 1000
                                e.Handled = True
                                Return
                            End If

                        End If
                End Select
            End If
        End If

        'コントローラが処理を行うべきキーの時にのみ、コントローラのコードを動作させる

        ' 20131025 new feature
        If ((e.KeyCode = Keys.Enter) And Controller.IsFocusMoveOnEnter) _
        Or ((e.KeyCode = Keys.Tab) And Controller.IsMoveOnTab) Then
            'この処理の後、キー押下時の規定の処理が実行される
            'ここでTab/Enter以外の処理をした場合、Tab/Enter以外の時に本オーバーライドルーチンに飛ばしてしまう
        Else
            ' Every key other than Enter (when the controller's IsFocusMoveOnEnter is set) and Tab
            ' (when IsMoveOnTab is set) goes only to the base class. Both controller properties
            ' are read on every key press because And does not short-circuit.
            MyBase.OnKeyDown(e)
            Return
        End If

        ' In a multiline TextEditor, Ctrl+Enter returns here, so neither the controller's move nor
        ' the base Enter handling is called and the key is not marked handled.
        If (e.Modifiers = Keys.Control) And (e.KeyCode = Keys.Enter) Then
            If TypeOf Me.ActiveCell.Editor Is TextEditor Then
                If CType(Me.ActiveCell.Editor, TextEditor).MultiLine Then
                    Exit Sub
                End If
            End If
        End If

        If (e.KeyCode = Keys.Enter) Or _
           (e.KeyCode = Keys.Tab) Then
            ' While the controller reports an open combo drop-down, the base class gets a new
            ' Enter key event whether Tab or Enter was pressed, and e stays unhandled. Otherwise
            ' the controller does the move and the key is marked handled so the base class does
            ' not act on it again.
            If Controller.IsComboDropDown Then
                Dim MyEvent As New System.Windows.Forms.KeyEventArgs(Keys.Enter)
                MyBase.OnKeyDown(MyEvent)
            Else
                Controller.OnKeyDown(e)
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lets other code raise OverWriteCheckedChanged for a given cell position.
    ''' </summary>
    Sub OverWriteCheckedChange(ByVal CellPos As MPosition)
        RaiseEvent OverWriteCheckedChanged(CellPos)
    End Sub
    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' セルエディット終了時の処理を行う
    ''' </summary>
    ''' <param name="e">LeaveEditイベントクラス</param>
    ''' --------------------------------------------------
    Protected Overrides Sub OnLeaveEdit(ByVal e As MLeaveEditEventArgs)
        ' Reset first so that only this edit's text decides whether the Null state is kept.
        NullValueFlg = False    '未入力値保持フラグの初期化
        '数値データエディタ
        If ActiveCell.Editor.GetType.Name = "NumberEditor" Then
            '表示形式が「Null」と「0」のときは未入力値を「Null」に上書きしない。
            Dim numberCell As NumberEditor = CType(ActiveCell.Editor, NumberEditor)
            ' This runs only for number editors whose format passes
            ' CheckNumberFormatDistinctNullZero. Text equal to DisplayFormat.Null, or empty text,
            ' clears the cell value and sets NullValueFlg before the base LeaveEdit runs.
            If CheckNumberFormatDistinctNullZero(numberCell) Then
                If ActiveCell.Text = numberCell.DisplayFormat.Null _
           Or ActiveCell.Text = "" Then
                    NullValueFlg = True
                    ActiveCell.Value = Nothing
                End If
            End If
        End If
        MyBase.OnLeaveEdit(e)
    End Sub

    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' セル離脱時の処理を行う
    ''' </summary>
    ''' <param name="e">LeaveCellイベントクラス</param>
    ''' --------------------------------------------------
    Protected Overrides Sub OnLeaveCell(ByVal e As MLeaveCellEventArgs)
        ' A negative MRow, Row or Column means there is no valid active cell. This exits before
        ' the base OnLeaveCell as well, so the LeaveCell event is not raised from here.
        If Me.ActivePosition.MRow < 0 Or Me.ActivePosition.Row < 0 Or Me.ActivePosition.Column < 0 Then Exit Sub

        ' 2013/11/26 add start
        ' 一部の画面でレベルの高い固定表示吹き出しが表示されてしまう
        If Me.EditState Then
            ' When an edit is open, the LeaveSheet key action runs first, so NullValueSet and the
            ' controller see the cell after that action.
            Me.KeyAction(MKeyAction.LeaveSheet)
        End If
        ' 2013/11/26 add end

        NullValueSet()  'マルチロウシートの未入力値を編集
        ' The controller learns which position is being left before the base class raises
        ' LeaveCell.
        Me.Controller.CellLeaved(Me.ActivePosition)
        MyBase.OnLeaveCell(e)
    End Sub

    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' コントロールがフォーカスを失った時の処理を行う
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    ''' --------------------------------------------------
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        'セル選択状態を保持するコードが実行されないよう一旦保存
        MyBase.KeepHighlighted = m_KeepHighlighted

        ' 2013/11/26 add start
        ' 一部の画面でレベルの高い固定表示吹き出しが表示されてしまう
        If Me.EditState Then
            Me.KeyAction(MKeyAction.LeaveSheet)
        End If
        ' 2013/11/26 add end

        NullValueSet()  'マルチロウシートの未入力値を編集

        ' Only MRow is checked here, and -1 means there is no active cell, so the controller is
        ' not called.
        If Not (Me.ActivePosition.MRow = -1) Then
            Me.Controller.CellLeaved(Me.ActivePosition)
        End If

        ' The base OnLeave runs last, after KeepHighlighted is restored and the Null state is
        ' applied.
        MyBase.OnLeave(e)
    End Sub

    ''' <summary>
    ''' Shared by OnLeaveCell and OnLeave. It clears the active cell's value when OnLeaveEdit
    ''' flagged Null-looking text, then resets the flag.
    ''' </summary>
    Private Sub NullValueSet()
        ' With no active multi-row, the method returns before resetting NullValueFlg, so the flag
        ' stays set until the next OnLeaveEdit or a later call with a valid row.
        If Me.ActivePosition.MRow < 0 Then Exit Sub

        '未入力状態の値をクリアー
        If NullValueFlg = True Then   '入力エラー発生後にコントロールからフォーカスが外れた時
            ActiveCell.Value = Nothing
        End If
        NullValueFlg = False    '未入力値保持フラグの初期化

    End Sub


    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' コントロールがフォーカスを得た時の処理を行う
    ''' </summary>
    ''' <param name="e">イベントクラス</param>
    ''' --------------------------------------------------
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        'セルの選択状態が非活性時も残るよう状態を控える
        m_KeepHighlighted = MyBase.KeepHighlighted
        ' Forced True while the sheet has focus. OnLeave writes back the value saved in
        ' m_KeepHighlighted.
        MyBase.KeepHighlighted = True

        'F4を保持（ドロップダウン対策）
        Dim shortcutParam As Integer() = New Integer() {CType(-1, Integer)}
        Dim ThisCell As Object
        ' The F4 shortcut, zero detection and controller notice run only when a cell is active.
        ' Focus can arrive with MRow set to -1.
        If Me.ActivePosition.MRow <> -1 Then
            ThisCell = Me.Item(Me.ActivePosition.MRow, Me.ActivePosition.Column, Me.ActivePosition.Row).Editor
            If ((TypeOf (ThisCell) Is TextEditor) Or (TypeOf (ThisCell) Is NumberEditor)) = True Then
                ' TextEditor and NumberEditor cells get an F4 shortcut entry with a parameter
                ' array holding -1. For any other editor type the F4 entry is removed.
                MyBase.Shortcuts.Add(Keys.F4, shortcutParam)
            Else
                MyBase.Shortcuts.Remove(Keys.F4)
            End If

            ' Worked out on entry, before any edit starts, so OnEnterEdit can tell whether the
            ' cell held zero when it was entered.
            SetZeroFlg = IsSetZeroText(ActiveCell)   '値に"0"かを判定（トレード対応）

            'アクティブセルの移動を行う
            Me.Controller.CellEntered(Me.ActivePosition)
        End If

        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnEnteredCell(ByVal e As EventArgs)
        'F4を保持（ドロップダウン対策）
        Dim shortcutParam As Integer() = New Integer() {CType(-1, Integer)}
        ' This repeats the OnEnter sequence for each move between cells inside the sheet, without
        ' OnEnter's check for MRow -1.
        Dim ThisCell As Object = Me.Item(Me.ActivePosition.MRow, Me.ActivePosition.Column, Me.ActivePosition.Row).Editor
        If ((TypeOf (ThisCell) Is TextEditor) Or (TypeOf (ThisCell) Is NumberEditor)) = True Then
            MyBase.Shortcuts.Add(Keys.F4, shortcutParam)
        Else
            MyBase.Shortcuts.Remove(Keys.F4)
        End If

        SetZeroFlg = IsSetZeroText(ActiveCell)   '値に"0"かを判定（トレード対応）

        'アクティブセルの移動を行う
        Me.Controller.CellEntered(Me.ActivePosition)

        MyBase.OnEnteredCell(e)
    End Sub

    ''' --------------------------------------------------
    ''' 
    ''' <summary>
    ''' セルエディット開始時の処理を行う
    ''' </summary>
    ''' <param name="e">EnterEditイベントクラス</param>
    ''' --------------------------------------------------
    Protected Overrides Sub OnEnterEdit(ByVal e As MEnterEditEventArgs)
        'Enter処理
        SetZeroText()
        ' Cleared after use, so a second edit in the same cell does not write the Zero text again.
        SetZeroFlg = False

        '更新可能セル用編集
        Me.Controller.EnterEditProcess()

        MyBase.OnEnterEdit(e)
    End Sub

    ''' <summary>
    ''' Returns True only for a NumberEditor cell whose format passes
    ''' CheckNumberFormatDistinctNullZero and whose value converts to a Double of 0. For example, 0
    ''' gives True, while 5 or Nothing gives False. A null cell gives False.
    ''' </summary>
    Private Function IsSetZeroText(ByVal MyCell As MCell) As Boolean
        '数値データエディタ
        If MyCell Is Nothing Then Return False

        ' The editor is matched by its type name string, so only a type named exactly NumberEditor
        ' passes.
        If MyCell.Editor.GetType.Name = "NumberEditor" Then
            '表示形式が「Null」と「0」の時"0"をセットする
            Dim numberCell As NumberEditor = CType(MyCell.Editor, NumberEditor)
            If Not CheckNumberFormatDistinctNullZero(numberCell) Then Return False

            If Not MyCell.Value Is Nothing Then
                If CType(MyCell.Value, Double) = 0 Then   '"0"の時
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes the editor's DisplayFormat.Zero text as its selected text when SetZeroFlg is set. An
    ''' error from the editor is rethrown as Pap05InvalidOperationException with the original as the
    ''' inner exception.
    ''' </summary>
    Private Sub SetZeroText()
        If Me.ActivePosition.MRow < 0 Then Exit Sub

        '値に"0"をセット
        If SetZeroFlg = True Then
            ' The cast relies on SetZeroFlg, which comes from IsSetZeroText and is True only when
            ' the active cell's editor is a NumberEditor.
            Dim numCell As NumberEditor = CType(ActiveCell.Editor, NumberEditor)
            Dim zeroStr As String = numCell.DisplayFormat.Zero
            Try
                numCell.SelectedText = zeroStr
            Catch ex As Exception
                Throw New Pap05InvalidOperationException("グリッドコントロールのリテラル文字列に、表示書式が許可しない値が設定されています。", ex)
            End Try
            ' When the controller reports select-all for this position, the selection length is
            ' set to 0 after the Zero text is written.
            If Controller.IsCellSelectAll(ActivePosition) Then
                CType(ActiveCell.Editor, NumberEditor).SelectionLength = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when all three hold: the display Zero text is numeric and equals 0, the
    ''' display Null text differs from it, and the input Format.Digit is empty or contains no "0".
    ''' Example: Zero "0", Null "-" and Digit "#,###" pass. Digit "#,##0" fails. Zero "-" fails at
    ''' the first test.
    ''' </summary>
    Function CheckNumberFormatDistinctNullZero(ByVal NumberEditor As NumberEditor) As Boolean
        '   Multirowに数字フォーマットある場合、この関数は使う
        'MMC+での当該処理の説明
        'マルチロウシート操作オブジェクトのForm.Zeroに0以外の数字文字列がある時
        '場合、テキスト表示ができません。
        '（ただし"0"に読み替えられて表示はされ、
        'マルチロウがデータにNullをセットすることもない）
        'Formが0を認めないのは、数値として扱えないからです。0以外を数値ではない
        '「記号」に読み替え、場合によっては数値演算を行います。
        'そのため０千円表示のOn/Offに対し他の文字列の入力は適しません。

        Dim inputFormat As NumberFormat = NumberEditor.Format
        ' OrElse short-circuits, so the Double conversion of the Zero text runs only after
        ' IsNumber has accepted it.
        Dim displayFormat As NumberFormat = NumberEditor.DisplayFormat

        'ZeroがnothingでもNothing文字列でも − それ以外の文字列がヌルでもゼロでもない
        If Not IsNumber(displayFormat.Zero) OrElse CType(displayFormat.Zero, Double) <> 0 Then
            Return False
        End If
        'NullとZeroの置き換えが同じだ。つまり千円単位表示Onでないといけない。
        If displayFormat.Null = displayFormat.Zero Then
            ' Equal Null and Zero texts would make a Null cell and a zero cell look the same,
            ' which this check rules out.
            Return False
        End If
        'Formatが千円単位。すなわち１０００で割り算表示がOnでないといけない。
        If inputFormat.Digit.Length > 0 AndAlso inputFormat.Digit.IndexOf("0") <> -1 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Relies on the Visual Basic IsNumeric function. For example, "0" and "0.0" are numeric, and
    ''' Nothing is not.
    ''' </summary>
    Private Function IsNumber(ByVal NumStr As String) As Boolean
        Return IsNumeric(NumStr)
    End Function

    Protected Overrides Sub OnCellNotify(ByVal e As MCellNotifyEventArgs)

        ' The controller handles the notification before the base class raises CellNotify to
        ' subscribers.
        Controller.CellNotifyProcess(e)

        MyBase.OnCellNotify(e)
    End Sub

    Protected Overrides Sub OnCellValueChanged(ByVal e As MCellValueChangedEventArgs)
        ' Any string value equal to String.Empty is replaced by Nothing before the base
        ' event runs, so empty text and an unset value are stored alike.
        If String.Empty.Equals(Me.Item(e.Position.MRow, e.Position.Column, e.Position.Row).Value) Then
            Me.Item(e.Position.MRow, e.Position.Column, e.Position.Row).Value = Nothing
        End If
        MyBase.OnCellValueChanged(e)
    End Sub

    Protected Overrides Sub OnEnteringCell(ByVal e As MEnteringCellEventArgs)
        ' Only a valid target cell is changed. AndAlso keeps Item from being read with a negative
        ' Row.
        If e.NewPosition.MRow >= 0 _
        AndAlso e.NewPosition.Column >= 0 Then

            If e.NewPosition.Row >= 0 AndAlso Me.Item(e.NewPosition).ImeSentenceMode = ImeSentenceMode.Disable Then
                ' A cell whose ImeSentenceMode is Disable is switched to NoControl when it is
                ' entered, and the change stays on that cell afterwards.
                Me.Item(e.NewPosition).ImeSentenceMode = ImeSentenceMode.NoControl
            End If
        End If

        MyBase.OnEnteringCell(e)
    End Sub

#End Region

#Region "Handle"

    Private Sub JalnorexMultiRowSheet_LeaveEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveEditEventArgs) Handles Me.LeaveEdit

    End Sub
    Private Sub JalnorexMultiRowSheet_EnteredCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnteredCell

    End Sub
    Private Sub JalnorexMultiRowSheet_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles Me.LeaveCell

    End Sub
    Private Sub JalnorexMultiRowSheet_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles Me.EnterEdit

    End Sub
    Private Sub JalnorexMultiRowSheet_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) Handles Me.CellNotify

    End Sub

    Private Sub JalnorexMultiRowSheet_CellValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs) Handles Me.CellValueChanged

    End Sub

    Private Sub JalnorexMultiRowSheet_EnteringCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnteringCellEventArgs) Handles Me.EnteringCell

    End Sub
#End Region

#Region "JalnorexMultiRowSheetが持つデータの値取得/設定関数群"

    '-----2011/10/14-----
    Public Function GetDBValue(ByVal [pos] As MPosition) As Object
        ' Nothing, DBNull or empty text becomes DBNull for the database.
        If Me.Item([pos]).Value Is Nothing OrElse IsDBNull(Me.Item([pos]).Value) OrElse CType(Me.Item([pos]).Value, String) = "" Then
            Return System.DBNull.Value
        Else
            ' Other values are returned as stored. For example, a cell holding 0 returns 0,
            ' because its string form is "0" and not empty.
            Return Me.Item([pos]).Value
        End If
    End Function

    ''' <summary>
    ''' For a NumberEditor cell with a numeric value, the value is converted to Decimal and checked
    ''' against the editor's MaxValue and MinValue. Any other editor, or a value that is not
    ''' numeric, is assigned unchanged.
    ''' </summary>
    Public Sub SetDBValue(ByVal [Pos] As MPosition, ByVal Value As Object, Optional ByVal RaiseException As Boolean = False, Optional ByVal ShowOverFlowMessage As Boolean = False, Optional ByVal OverFlowMessage As String = "オーバーフローが発生しました。")
        If TypeOf Me.Item([Pos]).Editor Is NumberEditor AndAlso IsNumeric(Value) Then
            Dim NumCell As NumberEditor = CType(Me.Item([Pos]).Editor, NumberEditor)
            ' IsNumeric also accepts numeric strings, so a Value of "12" is stored as the Decimal
            ' 12 rather than as text.
            Dim val As Decimal = CType(Value, Decimal)
            If DecimalUtil.CheckDecimal(val, NumCell.MaxValue, NumCell.MinValue) <> DecimalUtil.checkInfo.OK Then
                ' The optional message is shown before the exception is thrown, so callers that
                ' ask for both see the message first.
                If ShowOverFlowMessage Then
                    UIUtil.ShowErrorMessage(OverFlowMessage, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                End If
                If RaiseException Then
                    Throw New Pap05Exception("シートのセルに値をセットするときにオーバーフローが発生しました。")
                Else
                    ' When no exception is requested, the value is passed through
                    ' DecimalUtil.CutDecimal with the editor's limits and its display format's
                    ' Digit text, and the result is stored.
                    val = DecimalUtil.CutDecimal(val, NumCell.MaxValue, NumCell.MinValue, NumCell.DisplayFormat.Digit)
                End If
            End If
            ' The cell always gets a Decimal on this branch, whatever type Value had.
            Me.Item(Pos).Value = val
        Else
            Me.Item(Pos).Value = Value
        End If
    End Sub

#End Region

End Class
