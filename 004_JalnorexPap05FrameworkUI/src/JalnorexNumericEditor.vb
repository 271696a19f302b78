' Turns the base Number input control into a numeric editor that can be left blank. The
' constructor fixes formats, default bounds, Enter-key navigation and a custom context menu, and
' the Enter and Leave handlers swap focus colors in and back out. DBValue maps DBNull to an empty
' field and applies an overflow policy when a value is set, while CalculateValue reads an empty
' field as zero for arithmetic. SetError and ClearError share hold-color fields and the IsActived
' flag with the focus handlers. While item-help mode is on in HelpController, mouse clicks and a
' menu item show help instead of editing.
Imports GrapeCity.Win.Input
Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' 数値入力コントロールクラス
''' </summary>
''' <remarks></remarks>
<ClassVersion("10.1.7")> _
<Designer(GetType(JalnorexNumericEditor.Design))> _
Public Class JalnorexNumericEditor
    Inherits GrapeCity.Win.Input.Number
    Implements IJalnorexErrorControl, IJalnorexHelpControl
    ''' <summary>
    ''' 帳票２６　ヘルプのクラス変数
    ''' </summary>
    ''' <remarks></remarks>
    Private m_HelpControl As Control
    '20130920 -S-
    ''' <summary>
    ''' DB値にセットされた時、精度が大きくなった場合例外を発生する。
    ''' </summary>
    Private m_RaiseException As Boolean = False
    ''' <summary>
    ''' DB値にセットされた時、精度が大きくなった場合メッセージを表示する。
    ''' </summary>
    Private m_ShowOverFlowMessage As Boolean = False
    ''' <summary>
    ''' DB値にセットされた時、精度が大きくなった場合表示するメッセージ
    ''' </summary>
    Private m_OverFlowMessage As String = "オーバーフローが発生しました。"
    '20130920 -E-
    Public Sub New()
        ' Every setting below only fills in starting values that designer-serialized properties
        ' can later override; Value starts as Nothing, so a new control shows blank rather than 0.
        MyBase.New()
        ' These two flags must start False: SetError, ClearError and the focus handlers all branch
        ' on them.
        m_IsError = False
        IsActived = False

        '----初期化----
        '空欄
        MyBase.Value = Nothing
        'ドロップダウン使用禁止
        MyBase.DropDown.Enabled = False
        ' The drop-down is hidden and disabled, but the key handler still tests DroppedDown before
        ' rescaling, so the multiply keys do nothing while a drop-down is open.
        MyBase.DropDown.Visible = Visibility.False
        'スピン使用禁止
        MyBase.Spin.Enabled = False
        MyBase.Spin.Visible = Visibility.False
        'Delete,BackSpaceで値クリア
        MyBase.ClearAction = ClearAction.AllCondition
        'IMEモード初期化
        MyBase.ImeMode = ImeMode.Disable
        '表示フォーマット設定
        MyBase.DisplayFormat.Digit = "##,###"     'All.数値フォーマットの指定
        ' An empty Null format lets a Nothing value show as a blank field; ValueChanged relies on
        ' this blank text to reset Value to Nothing.
        MyBase.DisplayFormat.Null = String.Empty
        MyBase.DisplayFormat.Zero = "0"
        '入力データフォーマット設定
        MyBase.Format.Digit = "##,###"     'All.数値フォーマットの指定
        ' The input format repeats the display format so the text does not change shape between
        ' editing and viewing.
        MyBase.Format.Null = String.Empty
        MyBase.Format.Zero = "0"

        '最小値、最大値の仮決め
        MyBase.MinValue = CDec(-99999)
        ' These bounds of -99999 to 99999 are defaults. The DBValue overflow check and the *, /
        ' and [.] key handlers all read MaxValue and MinValue at run time, so changing these
        ' bounds changes what they accept.
        MyBase.MaxValue = CDec(99999)

        '枠線、アクティブカラーの設定
        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ' The same border pair is set again by the ControlEffect setter and OnCreateControl, and
        ' the designer declares it as the default, so the four places must stay in step.
        MyBase.SingleBorderColor = Color.SteelBlue

        ' 選択したテキストが反転表示されるかどうか
        MyBase.HighlightText = True

        'ショートカットコンテキスト変更
        EditContextMenu()
        ' EditContextMenu must run before these lines because it creates the menu items; on a
        ' fresh control these lines leave the alignment items disabled, which matches the False
        ' defaults of the MenuLeftEnabled, MenuRightEnabled and MenuCenterEnabled properties.
        LeftMenu.Enabled = False
        RightMenu.Enabled = False
        CenterMenu.Enabled = False

        'SHIFT+F2での複数行入力状態を禁止
        Shortcuts.Remove(System.Windows.Forms.Keys.F2)

        'Enterキーで次の項目に移動
        Shortcuts.Add(System.Windows.Forms.Keys.Enter, KeyActions.NextControl)
        'Shift+Enterキーで前の項目に移動
        Shortcuts.Add(System.Windows.Forms.Keys.Enter Or System.Windows.Forms.Keys.Shift, KeyActions.PreviousControl)
    End Sub

    ''' <summary>
    ''' True between SetError and ClearError. SetError and ClearError each return early on it, so
    ''' repeated calls do not overwrite the saved colors.
    ''' </summary>
    Private m_IsError As Boolean
    ''' <summary>エラーチップ(ヘルプチップ(詳細説明)は使用せず)</summary>
    Private holdErrTipInfo As GrapeCity.Win.Input.TipInfo
    ''' <summary>
    ''' True from Enter to Leave. While it is set, the visible colors are the focus colors, so error
    ''' handling edits the hold fields instead of the control.
    ''' </summary>
    Protected IsActived As Boolean
    ''' <summary>
    ''' These hold the colors to restore on Leave; Enter fills them, and SetError or ClearError may
    ''' replace them while the control has focus.
    ''' </summary>
    Protected holdForeColor As Color
    Protected holdNegativeColor As Color
    Protected holdBackColor As Color
    ''' <summary>
    ''' These hold the colors that were in use before SetError, so ClearError can put them back,
    ''' either directly or into the hold fields if focused.
    ''' </summary>
    Protected holdErrForeColor As Color
    Protected holdErrNegativeColor As Color
    Protected holdErrBackColor As Color
    ''' <summary>
    ''' Used only by the Enter handler; their initial values match the DefaultValue attributes on
    ''' the matching properties, so the designer does not serialize unchanged values.
    ''' </summary>
    Private m_FocusForeColor As Color = SystemColors.WindowText
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189)
    Private m_FocusNegativeColor As Color = Color.Red
    ''' <summary>
    ''' Read by the [.] key handler together with the global input setting; both must allow it
    ''' before [.] rescales the value.
    ''' </summary>
    Private m_IsUseTenKeyDecimalReplace As Boolean = False

#Region "Property..."
    'Formatプロパティを上書き
    Public Overloads Property Format() As NumberFormat
        Get
            ' Reads and writes go to the base Format object, so the formats set in the constructor
            ' are the ones returned here.
            Return MyBase.Format
        End Get
        Set(ByVal Value As NumberFormat)
            'Format.Nullを設定すると値がセットされないため、Ｎｕｌｌでクリアしておく
            MyBase.Value = Nothing
            MyBase.Format = Value
        End Set
    End Property

    ''' <summary>テンキーの [.] キーが入力された場合に入力補助が有効である場合にTrueを返す。</summary>
    <Browsable(True), DefaultValue(False)> _
    <Description("キーボード設定画面で設定する [.] キーの入力補助機能の対象にする場合に True、それ以外は False。")> _
    <Category("Jalnorex")> _
    Public Property IsUseTenKeyDecimalReplace() As Boolean
        Get
            Return m_IsUseTenKeyDecimalReplace
        End Get
        Set(ByVal value As Boolean)
            m_IsUseTenKeyDecimalReplace = value
        End Set
    End Property

    '枠線の効果を上書き
    Public Overrides Property ControlEffect() As ControlEffect
        Get
            Return MyBase.ControlEffect
        End Get
        Set(ByVal value As ControlEffect)
            ' If the control switches back to Standard, the custom border is re-applied; other
            ' effects keep whatever border the base control chose.
            MyBase.ControlEffect = value
            '枠線、アクティブカラーの設定
            If MyBase.ControlEffect = ControlEffect.Standard Then
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                MyBase.SingleBorderColor = Color.SteelBlue
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value is applied in the Enter handler, so a change made while the control already has
    ''' focus shows only on the next Enter.
    ''' </summary>
    <Description("フォーカスを受取った時のフォアカラーの色を選択"), Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property FocusForeColor() As Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            m_FocusForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' This string default is turned into a Color by the Color converter and must stay in step with
    ''' the field initializer.
    ''' </summary>
    <Description("フォーカスを受取った時のバックカラーの色を選択"), Category("Jalnorex"), DefaultValue(GetType(Color), "244,226,189")> _
    Public Property FocusBackColor() As Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            m_FocusBackColor = value
        End Set
    End Property

    <Description("フォーカスを受取った時のネガティブカラーの色を選択"), Category("Jalnorex"), DefaultValue(GetType(Color), "Red")> _
    Public Property FocusNegativeColor() As Color
        Get
            Return m_FocusNegativeColor
        End Get
        Set(ByVal value As Color)
            m_FocusNegativeColor = value
        End Set
    End Property

    'Valueを上書き
    <Description("DBから値を取得する場合に使用"), Category("Jalnorex")> _
    Public Property DBValue() As Object
        Get
            ' An empty field reads as DBNull instead of Nothing, so a caller can pass the result
            ' straight on as a database value.
            If MyBase.Value Is Nothing Then
                Return DBNull.Value
            Else
                Return MyBase.Value
            End If
        End Get
        Set(ByVal Value As Object)
            ' DBNull clears the field and skips all range checks. A plain Nothing is not DBNull,
            ' so it reaches CDec and becomes zero.
            If Value Is DBNull.Value Then
                MyBase.Value = Nothing
                Exit Property
            End If

            ' CDec throws for text that is not numeric, before any overflow handling runs.
            Dim dResult As Decimal = CDec(Value)
            Dim iResult As DecimalUtil.CheckInfo

            ' Any result other than OK counts as overflow, checked against the bounds in force
            ' right now, not against the constructor defaults.
            iResult = DecimalUtil.CheckDecimal(dResult, Me.MaxValue, Me.MinValue)
            If iResult <> DecimalUtil.CheckInfo.OK Then

                ' The message is shown first, so with both flags on the user sees the message and
                ' then the exception is thrown.
                If ShowOverFlowMessage = True Then
                    UIUtil.ShowErrorMessage(OverFlowMessage, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                End If
                ' When this throws, Value keeps its previous content because the assignment below
                ' is never reached.
                If RaiseException Then
                    Throw New Pap05Exception("NumericEditorに値をセットするときにオーバーフローが発生しました。")
                Else
                    ' Without an exception, the value is reduced through CutDecimal using the
                    ' bounds and the display digit format, and that result is stored.
                    dResult = DecimalUtil.CutDecimal(dResult, Me.MaxValue, Me.MinValue, Me.DisplayFormat.Digit)
                End If
            End If

            MyBase.Value = dResult

        End Set
    End Property

    <Description("計算時に値を取得する場合に使用"), Browsable(True), Category("Jalnorex")> _
    Public Property CalculateValue() As Decimal
        Get
            ' An empty field reads as zero, so the key handlers can multiply it safely: blank
            ' times 100 stays 0 and the field then shows "0".
            If MyBase.Value Is Nothing Then
                Return Decimal.Zero
            Else
                Return CDec(MyBase.Value)
            End If
        End Get
        Set(ByVal Value As Decimal)
            ' The setter writes straight to the base Value and skips the DBValue overflow policy;
            ' the key handlers check the bounds themselves before calling it.
            MyBase.Value = Value
        End Set
    End Property

    'IMEモードを上書き
    <Browsable(False), DefaultValue(GetType(System.Windows.Forms.ImeMode), "Disable")> _
    Public Shadows Property ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return MyBase.ImeMode
        End Get
        Set(ByVal Value As System.Windows.Forms.ImeMode)
            ' The incoming value is ignored, so the IME always stays disabled whatever a designer
            ' or caller sets.
            MyBase.ImeMode = ImeMode.Disable
        End Set
    End Property

    ''' <summary>
    ''' エラー状態の場合Trueを返す。
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
        Get
            Return m_IsError
        End Get
    End Property

    ''' <summary>
    ''' フォーカス設定時に選択したテキストを表示する。
    ''' </summary>
    ''' <remarks></remarks>
    <DefaultValue(True)> _
    Public Shadows Property HighlightText() As Boolean
        Get
            Return MyBase.HighlightText
        End Get
        Set(ByVal value As Boolean)
            MyBase.HighlightText = value
        End Set
    End Property

    ''' <summary>
    ''' コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex")> _
    <Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse")> _
    <DefaultValue(False)> _
    Public Property MenuLeftEnabled() As Boolean
        Get
            ' These three properties pass straight through to the menu items created in the
            ' constructor, so they work only after EditContextMenu has run.
            Return LeftMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            LeftMenu.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex")> _
    <Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse")> _
    <DefaultValue(False)> _
    Public Property MenuRightEnabled() As Boolean
        Get
            Return RightMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            RightMenu.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex")> _
    <Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse")> _
    <DefaultValue(False)> _
    Public Property MenuCenterEnabled() As Boolean
        Get
            Return CenterMenu.Enabled
        End Get
        Set(ByVal Value As Boolean)
            CenterMenu.Enabled = Value
        End Set
    End Property

    '20130920 -S-
    ''' <summary>
    ''' 桁数オーバーフロー発生時、例外を起こす場合、True。
    ''' </summary>
    ''' <remarks></remarks>
    <Description("DBValueに値をセット時のエラーで、例外を起こす場合はTrueにする。")> _
    <DefaultValue(False)> _
    <Category("Jalnorex")> _
    Public Property RaiseException() As Boolean
        Get
            Return m_RaiseException
        End Get
        Set(ByVal value As Boolean)
            m_RaiseException = value
        End Set
    End Property
    ''' <summary>
    ''' 桁数オーバーフロー発生時、メッセージを表示する場合にTrue。
    ''' </summary>
    ''' <remarks></remarks>
    <Description("DBValueに値をセット時のエラーで、メッセージを表示する場合はTrue。")> _
    <DefaultValue(False)> _
    <Category("Jalnorex")> _
    Public Property ShowOverFlowMessage() As Boolean
        Get
            Return m_ShowOverFlowMessage
        End Get
        Set(ByVal value As Boolean)
            m_ShowOverFlowMessage = value
        End Set
    End Property
    ''' <summary>
    ''' ShowOverFlowMessageプロパティがTrueの場合に表示するメッセージ
    ''' </summary>
    ''' <remarks></remarks>
    <Description("ShowOverFlowMessageで表示するメッセージを入力してください。")> _
    <DefaultValue(GetType(String), "オーバーフローが発生しました。")> _
    <Category("Jalnorex")> _
    Public Property OverFlowMessage() As String
        Get
            Return m_OverFlowMessage
        End Get
        Set(ByVal value As String)
            m_OverFlowMessage = value
        End Set
    End Property
    '20130920 -E-

#End Region

#Region "フォーカス時の色設定"

    ''' <summary>
    ''' フォーカス取得時にチップを表示し、フォーカス時の色に変更する。
    ''' </summary>
    Private Sub JalnorexNumber_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' A tip is shown only when it has a caption; SetError with a caption is what supplies one.
        If Me.TipInfo.Caption <> "" Then
            Me.ShowTip()
        End If

        ' The current colors are saved before the focus colors replace them. If SetError has
        ' already run, the saved colors are the error colors, so the error colors come back on
        ' Leave.
        holdForeColor = Me.ForeColor
        holdBackColor = Me.BackColor
        holdNegativeColor = Me.NegativeColor

        Me.ForeColor = FocusForeColor
        Me.BackColor = FocusBackColor
        Me.NegativeColor = FocusNegativeColor

        IsActived = True
    End Sub

    ''' <summary>
    ''' フォーカス喪失時にチップを閉じ、元の色に戻す。
    ''' </summary>
    Private Sub JalnorexNumber_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' The colors go back from the hold fields, which SetError or ClearError may have changed
        ' during focus; this is how an error set while focused becomes visible after the user
        ' leaves.
        Me.CloseTip()

        Me.ForeColor = holdForeColor
        Me.BackColor = holdBackColor
        Me.NegativeColor = holdNegativeColor

        IsActived = False
    End Sub

#End Region

#Region "protected methods..."

    ''' <summary>
    ''' 内部コントロールで発生したMouseDownイベントをコントロール自身で発生したものにするメソッド
    ''' </summary>
    ''' <param name="e">イベントの供給元</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' In item-help mode a mouse press shows help for the control given through SetHelpControl,
        ' or for this control if none was given. The base handler is skipped, so the press does
        ' not move the caret or select text.
        If HelpController.Instance.IsItemHelp Then
            '20131209added ItemHelpモード時の起動時の処理を停止する問題の修正
            If m_HelpControl Is Nothing Then
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>
    ''' コントロールがClickされた場合発生するイベントのオーバーライド
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' The Click event is suppressed in help mode, so form code handling Click does not run
        ' while the user is picking an item for help.
        If HelpController.Instance.IsItemHelp Then Return

        MyBase.OnClick(e)
    End Sub

#End Region


    ''' <summary>
    ''' When the text is emptied, Value is reset to Nothing, so DBValue returns DBNull and
    ''' CalculateValue returns zero rather than a stale number.
    ''' </summary>
    Private Sub JalnorexNumericEditor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ValueChanged
        If Me.Text = "" Then
            MyBase.Value = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 帳票２１６　Numberのレイアウトを担当する関数をオーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitLayout()
        'デザインモード対応で追加
        If Not Me.DesignMode Then
            'オプション参照
            If UIController.Instance.ShowDeltaSign Then
                ' At run time the negative prefix comes from a global option for both formats; in
                ' the designer the prefix keeps whatever the formats hold.
                MyBase.DisplayFormat.NegativePrefix = "▲"
                MyBase.Format.NegativePrefix = "▲"

            Else
                MyBase.DisplayFormat.NegativePrefix = "-"
                MyBase.Format.NegativePrefix = "-"
            End If
        End If
    End Sub

    '----------------------
    ''' <summary>テキスト変更時のエラー表示クリア機能</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub JalnorexNumericEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                                                                        Me.TextChanged
        ' あるなら文字変更時エラー表示をクリア
        ClearError()
    End Sub

    Public Sub ClearError() Implements IJalnorexErrorControl.ClearError
        ' Without an error state there is nothing saved to restore, so the call returns early;
        ' this keeps the TextChanged hook cheap.
        If Not IsError Then Return

        ' While focused, the visible colors are the focus colors, so the pre-error colors go into
        ' the hold fields for Leave to restore. Otherwise they are painted directly.
        If IsActived Then
            holdForeColor = holdErrForeColor
            holdBackColor = holdErrBackColor
            holdNegativeColor = holdErrNegativeColor
        Else
            Me.ForeColor = holdErrForeColor
            Me.BackColor = holdErrBackColor
            Me.NegativeColor = holdErrNegativeColor
        End If

        ' The tip is restored as saved by SetError, which removes the error caption set by the
        ' two-argument overload.
        Me.TipInfo = holdErrTipInfo

        m_IsError = False

    End Sub

    Public Sub SetError() Implements IJalnorexErrorControl.SetError
        ' A second call would overwrite the saved pre-error colors with the red ones, so the call
        ' returns early if the control is already in error.
        If IsError Then Return

        '色の状態を保持しておく
        If IsActived Then
            ' With focus, the error colors are put only into the hold fields. Example: the user is
            ' typing, SetError runs, the field keeps its focus colors, and on Leave it turns white
            ' on red.
            holdErrForeColor = holdForeColor
            holdErrBackColor = holdBackColor
            holdErrNegativeColor = holdNegativeColor
            holdForeColor = Color.White
            holdNegativeColor = Color.White
            holdBackColor = Color.FromArgb(255, 48, 48)
        Else
            ' Without focus, the current colors are saved and the error colors are shown at once.
            holdErrForeColor = Me.ForeColor
            holdErrBackColor = Me.BackColor
            holdErrNegativeColor = Me.NegativeColor
            Me.ForeColor = Color.White
            Me.NegativeColor = Color.White
            Me.BackColor = Color.FromArgb(255, 48, 48)
        End If

        ' Only the tip held at the moment SetError runs is kept for ClearError, not a copy of it.
        holdErrTipInfo = New TipInfo
        holdErrTipInfo = Me.TipInfo

        ' This is set last, after the colors and tip have been saved, so ClearError can rely on
        ' them being filled.
        m_IsError = True
    End Sub

    ''' <summary>
    ''' Colors are saved and changed first, and the tip is replaced afterwards, so holdErrTipInfo
    ''' holds the tip from before the error rather than the error tip.
    ''' </summary>
    Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError
        'エラーの場合の色をセット
        SetError()

        'チップのｾｯﾄ
        If ErrorCaption <> "" Then
            ' An empty caption keeps the existing tip, and the Enter handler shows a tip only when
            ' its caption is not empty.
            Me.TipInfo = New TipInfo
            Me.TipInfo.Caption = ErrorCaption
            Me.TipInfo.Text = ErrorText
            Me.TipInfo.Icon = IconType.Error
        End If

    End Sub

#Region "Numericのコンテキストメニュー編集"

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind the menu's Popup and item Click events; the
    ''' fields stay Nothing until EditContextMenu runs.
    ''' </summary>
    Private WithEvents MyContext As ContextMenu
    Private WithEvents UndoMenu As MenuItem
    Private WithEvents CutMenu As MenuItem
    Private WithEvents CopyMenu As MenuItem
    Private WithEvents PasteMenu As MenuItem
    Private WithEvents SelectAllMenu As MenuItem
    Private WithEvents LeftMenu As MenuItem
    Private WithEvents RightMenu As MenuItem
    Private WithEvents CenterMenu As MenuItem
    Private WithEvents HelpMenu As MenuItem

    ''' <summary>
    ''' A new menu is built for each instance and replaces the base control's context menu. The
    ''' order of adds sets the display order, and "-" entries become separators.
    ''' </summary>
    Private Sub EditContextMenu()
        MyContext = New ContextMenu
        UndoMenu = New MenuItem("元に戻す(&U)")
        CutMenu = New MenuItem("切り取り(&T)")
        CopyMenu = New MenuItem("コピー(&C)")
        PasteMenu = New MenuItem("貼り付け(&P)")
        SelectAllMenu = New MenuItem("すべて選択(&A)")
        LeftMenu = New MenuItem("左寄せ")
        RightMenu = New MenuItem("右寄せ")
        CenterMenu = New MenuItem("中央寄せ")
        HelpMenu = New MenuItem("項目ヘルプ")

        MyContext.MenuItems.Add(LeftMenu)
        MyContext.MenuItems.Add(RightMenu)
        MyContext.MenuItems.Add(CenterMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(UndoMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(CutMenu)
        MyContext.MenuItems.Add(CopyMenu)
        MyContext.MenuItems.Add(PasteMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(SelectAllMenu)
        MyContext.MenuItems.Add("-")
        MyContext.MenuItems.Add(HelpMenu)

        ' Assigning the menu here is what makes the Popup handler below run whenever the user
        ' right-clicks.
        MyBase.ContextMenu = MyContext
    End Sub


    '825 -S-
    '元々毎回イベントが発生するとメニューの反映などを行なっていたため
    'それぞれのメニューの使用可能・不可を行なうように修正

    Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup

        ' The control takes focus before the checks, so the Enter color change also happens when
        ' the menu opens on an unfocused control.
        Me.Focus()

        'Undo
        UndoMenu.Enabled = Me.CanUndo

        '選択されているテキストの有無
        If Me.SelectedText.Length = 0 Then
            ' Cut and Copy are enabled only when some text is selected.
            CutMenu.Enabled = False
            CopyMenu.Enabled = False
        Else
            CutMenu.Enabled = True
            CopyMenu.Enabled = True
        End If
        '取得できるデータがあるかどうか
        If Clipboard.GetDataObject Is Nothing Then
            ' Paste is enabled whenever the clipboard returns any data object; the type of that
            ' data is not checked.
            PasteMenu.Enabled = False
        Else
            PasteMenu.Enabled = True
        End If

        '文字列が存在しているかどうか
        If Me.Text.Length = 0 Then

            ' Select All is disabled for an empty field.
            SelectAllMenu.Enabled = False

        Else
            SelectAllMenu.Enabled = True

        End If


        '現在表示されている画面の種類
        Dim f As Form = Me.FindForm
        ' Only a form of type FormBase enables the help item; HelpMenu_Click relies on this when
        ' it casts the form.
        If TypeOf f Is FormBase Then
            'ヘルプモードの無効設定解除
            HelpMenu.Enabled = True
        Else
            'ヘルプモードを無効に
            HelpMenu.Enabled = False
        End If
    End Sub
    '825 -E-

    Private Sub CutMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutMenu.Click
        Me.Cut()
    End Sub

    Private Sub CopyMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
        Me.Copy()
    End Sub

    Private Sub PasteMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
        Me.Paste()
    End Sub

    Private Sub SelectAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
        Me.SelectAll()
    End Sub

    Private Sub UndoMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
        Me.Undo()
    End Sub

    Private Sub LeftMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
        ' The alignment items only change the horizontal text alignment; they are reachable only
        ' when the matching Menu*Enabled property is True.
        MyBase.TextHAlign = AlignHorizontal.Left
    End Sub

    Private Sub RightMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightMenu.Click
        MyBase.TextHAlign = AlignHorizontal.Right
    End Sub

    Private Sub CenterMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
        MyBase.TextHAlign = AlignHorizontal.Center
    End Sub

    ''' <summary>
    ''' 帳票２６　項目ヘルプモードにする。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' The DirectCast succeeds because Popup enables this item only on a FormBase. Help mode is
        ' switched on for the form before the help is shown.
        HelpController.Instance.SetItemHelpMode(DirectCast(Me.FindForm(), FormBase))
        If m_HelpControl Is Nothing Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub

#End Region

#Region "Essamヘルプ実装(IJalnorexHelpControlを継承)"
    ''' <summary>
    ''' 帳票２６　ヘルプのクラス変数を設定する
    ''' </summary>
    ''' <param name="HelpControl"></param>
    ''' <remarks></remarks>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' The stored control, if set, receives item help in place of this one, both on mouse press
        ' and through the context menu.
        m_HelpControl = HelpControl
    End Sub
    ''' <summary>
    ''' 帳票２６　ヘルプの値を取得する。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function
    ''' <summary>
    ''' 帳票２６　ヘルプモードカーソルを設定する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' This returns early when help mode is already on, so the cursor is set only when help
        ' mode is off.
        If HelpController.Instance.IsItemHelp Then Return

        ' Arrow is set before Help, so the property changes twice in a row.
        Me.Cursor = Cursors.Arrow
        Me.Cursor = Cursors.Help
    End Sub
    ''' <summary>
    ''' 帳票２６　通常モードカーソルにする。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' This resets the cursor only while help mode is on; otherwise it does nothing.
        If Not HelpController.Instance.IsItemHelp Then Return
        ResetCursor()
    End Sub
#End Region


    Private Sub JalnorexNumericEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'リードオンリーなら処理しない
        If Me.ReadOnly Then Return

        ' Marking a key handled stops the base control from also handling it. Where a rescale
        ' would break the bounds, the key is left unhandled and the value stays as it was.
        Select Case e.KeyCode
                '---Deleteキー---
            Case Keys.Delete, Keys.Back
                '値が0ならテキストをクリア
                If NullReplace.NDec(Me.Text) = 0 Then
                    ' If the text converts to zero, Delete or Backspace empties the field instead
                    ' of editing digits. Example: "0" plus Delete gives a blank field and a
                    ' Nothing value.
                    Me.Text = CType(Nothing, String)
                    e.Handled = True
                End If
            ' The * key multiplies by 100 if the result stays within the bounds. Example: 12
            ' becomes 1200; 1000 would become 100000, which is more than 99999, so nothing
            ' changes.
            Case Keys.Multiply
                '----[*]キー（値を100倍する）----
                If Not DroppedDown Then
                    ' A negative value is checked against MinValue and a positive one against
                    ' MaxValue. Example: -5 times 100 gives -500, which is at least -99999, so it
                    ' is accepted.
                    If Me.CalculateValue < 0 Then
                        '下回る
                        If Me.MinValue <= Me.CalculateValue * 100 Then
                            Me.CalculateValue = Me.CalculateValue * 100
                            e.Handled = True
                        End If
                    Else
                        If Me.MaxValue >= Me.CalculateValue * 100 Then
                            Me.CalculateValue = Me.CalculateValue * 100
                            e.Handled = True
                            Me.Modified = True
                        End If
                    End If
                End If

            ' The / key works the same way with a factor of 1000. Example: 99 becomes 99000, while
            ' 100 would give 100000 and is rejected.
            Case Keys.Divide
                '----[/]キー（値を1000倍する）----
                If Not DroppedDown Then
                    If Me.CalculateValue < 0 Then
                        Dim Temp As Decimal = Me.CalculateValue * 1000
                        '下回る
                        If Me.MinValue <= Temp Then
                            Me.CalculateValue = Me.CalculateValue * 1000
                            e.Handled = True
                        End If
                    Else
                        If Me.MaxValue >= Me.CalculateValue * 1000 Then
                            Me.CalculateValue = Me.CalculateValue * 1000
                            e.Handled = True
                            Me.Modified = True
                        End If
                    End If

                End If

            ' The [.] key rescales only when this control allows it, the global input setting
            ' permits it, and no drop-down is open. Otherwise it reaches the base control as an
            ' ordinary key.
            Case Keys.Decimal
                '----[.]キー（入力補助の設定に従い値を100倍または1000倍する）----
                If Not DroppedDown AndAlso _
                   IsUseTenKeyDecimalReplace AndAlso _
                   FwkEPapInputControlData.Instance.CanUseTenKeyPadPeriodKeyReplace() Then
                    ' The global setting chooses 100 or 1000, with the same bounds checks as the *
                    ' and / keys. Any other setting value leaves the key to the base control.
                    If FwkEPapInputControlData.Instance.TenKeyPadPeriodKeyReplaceType = FwkEPapInputControlData.TenKeyPadPeriodKeyReplaceTypes.Hundredfold Then
                        '100倍で入力
                        If Me.CalculateValue < 0 Then
                            Dim Temp As Decimal = Me.CalculateValue * 100
                            '下回る
                            If Me.MinValue <= Temp Then
                                Me.CalculateValue = Me.CalculateValue * 100
                                e.Handled = True
                            End If
                        Else
                            If Me.MaxValue >= Me.CalculateValue * 100 Then
                                Me.CalculateValue = Me.CalculateValue * 100
                                e.Handled = True
                                Me.Modified = True
                            End If
                        End If
                    ElseIf FwkEPapInputControlData.Instance.TenKeyPadPeriodKeyReplaceType = FwkEPapInputControlData.TenKeyPadPeriodKeyReplaceTypes.Thousandfold Then
                        '1000倍で入力
                        If Me.CalculateValue < 0 Then
                            Dim Temp As Decimal = Me.CalculateValue * 1000
                            '下回る
                            If Me.MinValue <= Temp Then
                                Me.CalculateValue = Me.CalculateValue * 1000
                                e.Handled = True
                            End If
                        Else
                            If Me.MaxValue >= Me.CalculateValue * 1000 Then
                                Me.CalculateValue = Me.CalculateValue * 1000
                                e.Handled = True
                                Me.Modified = True
                            End If
                        End If
                    End If
                End If
        End Select

    End Sub


#Region "デザイナ更新時"

    ''' <summary>
    ''' When the control is created, the border is set again so the Standard effect shows the custom
    ''' border even if a designer-serialized value applied earlier changed it.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        '枠線、アクティブカラーの設定
        If MyBase.ControlEffect = ControlEffect.Standard Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            MyBase.SingleBorderColor = Color.SteelBlue
        End If

        MyBase.OnCreateControl()
    End Sub

#End Region

    ''' <summary>
    ''' Designer for the control: it changes which properties the designer shows and which defaults
    ''' it uses, and has no effect at run time.
    ''' </summary>
    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner

        ''' <summary>
        ''' The descriptors are replaced after the base filtering, so the new defaults match the
        ''' constructor's border. With matching defaults the designer treats those values as
        ''' unchanged and does not serialize them.
        ''' </summary>
        Protected Overrides Sub PreFilterProperties(ByVal properties As System.Collections.IDictionary)
            MyBase.PreFilterProperties(properties)

            SetDefaultValue(Of JalnorexNumericEditor, BorderStyle)(properties, "BorderStyle", "FixedSingle")
            SetDefaultValue(Of JalnorexNumericEditor, Color)(properties, "SingleBorderColor", "SteelBlue")

        End Sub

        ''' <summary>
        ''' Removing DBValue hides it from the designer, so its database-oriented setter is never
        ''' run from designer-written code.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub

        ''' <summary>
        ''' CreateProperty copies the existing descriptor and adds a DefaultValueAttribute. The
        ''' attribute turns the text into a value of propertyType through that type's converter.
        ''' </summary>
        Private Sub SetDefaultValue(Of componentType, propertyType)(ByVal properties As System.Collections.IDictionary, ByVal propertyName As String, ByVal value As String)
            ' This indexes the existing entry, so the property must already be in the dictionary;
            ' the base PreFilterProperties call fills it.
            properties(propertyName) = TypeDescriptor.CreateProperty(GetType(componentType), _
                                                                     DirectCast(properties(propertyName), _
                                                                                PropertyDescriptor), _
                                                                     New DefaultValueAttribute(GetType(propertyType), _
                                                                                                value))
        End Sub
    End Class

End Class
