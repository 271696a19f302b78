Imports System.ComponentModel
Imports System.Timers

''' <summary>
''' Each of the twelve buttons serves two slots, Fn and Shift+Fn. The fields below keep separate
''' text, enabled and highlight values for both slots. m_IsPuttingShiftKey decides which slot's
''' values sit on the buttons and which event a press raises. Shift changes seen by the form's
''' KeyDown, by Deactivate or by the Timer1 poll all reach the buttons through SetAllFunctionKey,
''' which rebuilds labels, enabled state and highlight together.
''' </summary>
Public Class JalnorexFunctionControl
    Inherits System.Windows.Forms.UserControl

#Region "定数"
    Const GROUPBOX_MARGIN As Integer = 8     'GROUPBOXのマージン
    Const BUTTOMTEXT_SHIFT As String = "SHIFT+" 'シフトキー押下中のボタン表示時のキーテキスト
    ''' <summary>
    ''' SetControlPosition applies this on every paint, overriding the 40 set in the designer.
    ''' </summary>
    Const CONTROL_HEIGHT As Integer = 38     'ファンクションキーコントロールの高さ
    Const LeftMargin As Integer = 4
    Const RightMargin As Integer = 2
#End Region

#Region "イベント宣言"

#Region "F1"
    ''' <summary>
    ''' The events carry no arguments. Each one is raised only while its Enabled flag is True, for
    ''' key presses and button clicks alike.
    ''' </summary>
    Public Event F1KeyDown()
#End Region

#Region "F2"
    ''' <summary>
    ''' F2KeyDown through F12KeyDown follow one rule. SendFunctionKey raises them when the stored
    ''' state is unshifted and the matching m_Fn flag is True. This holds whether the press came
    ''' from the parent form's KeyDown or from a click on the button.
    ''' </summary>
    Public Event F2KeyDown()
#End Region

#Region "F3"
    Public Event F3KeyDown()
#End Region

#Region "F4"
    Public Event F4KeyDown()
#End Region

#Region "F5"
    ''' <summary>
    ''' RaiseEvent runs the form's handlers synchronously inside the KeyDown or Click handler. For a
    ''' keyboard press, a handler that opens a dialog delays the F10 Handled assignment and the
    ''' right Control check until it returns.
    ''' </summary>
    Public Event F5KeyDown()
#End Region

#Region "F6"
    Public Event F6KeyDown()
#End Region

#Region "F7"
    Public Event F7KeyDown()
#End Region

#Region "F8"
    Public Event F8KeyDown()
#End Region

#Region "F9"
    Public Event F9KeyDown()
#End Region

#Region "F10"
    ''' <summary>
    ''' This event is raised by the F10 key, by the F10 button, and by any KeyDown that arrives
    ''' while right Control is held with neither Shift nor Alt down, if CanUseRightControlKeyReplace
    ''' allows it. The right Control path always lands here, never on SF10KeyDown. By then the
    ''' KeyDown handler has already brought the stored shift state in line with e.Shift, which is
    ''' False on that path.
    ''' </summary>
    Public Event F10KeyDown()
#End Region

#Region "F11"
    Public Event F11KeyDown()
#End Region

#Region "F12"
    Public Event F12KeyDown()
#End Region

#Region "SF1"
    ''' <summary>
    ''' The SF events are raised when the key or button is used while the strip shows the Shift set.
    ''' </summary>
    Public Event SF1KeyDown()
#End Region

#Region "SF2"
    ''' <summary>
    ''' A click on button 2 raises SF2KeyDown only while the stored state is shifted, which Timer1
    ''' or a KeyDown sets. m_SF2Enabled is checked for both keyboard and click input before the
    ''' event goes out.
    ''' </summary>
    Public Event SF2KeyDown()
#End Region

#Region "SF3"
    Public Event SF3KeyDown()
#End Region

#Region "SF4"
    Public Event SF4KeyDown()
#End Region

#Region "SF5"
    Public Event SF5KeyDown()
#End Region

#Region "SF6"
    Public Event SF6KeyDown()
#End Region

#Region "SF7"
    Public Event SF7KeyDown()
#End Region

#Region "SF8"
    Public Event SF8KeyDown()
#End Region

#Region "SF9"
    Public Event SF9KeyDown()
#End Region

#Region "SF10"
    ''' <summary>
    ''' SF10KeyDown comes only from keyboard Shift+F10 or a click on button 10 while the Shift set
    ''' is stored, because the right Control path always uses the unshifted branch. Keyboard
    ''' Shift+F10 is also marked handled, since the F10 test in KeyDown looks only at KeyCode.
    ''' </summary>
    Public Event SF10KeyDown()
#End Region

#Region "SF11"
    Public Event SF11KeyDown()
#End Region

#Region "SF12"
    Public Event SF12KeyDown()
#End Region

#End Region

#Region "変数"
    ''' <summary>
    ''' This is taken from ParentForm in Load. Its KeyDown and Deactivate events drive the shift
    ''' display and key dispatch.
    ''' </summary>
    Private WithEvents m_MyParentForm As FormBase
    ''' <summary>
    ''' This is the parent at Load time. Its Resize is used only to trigger a repaint.
    ''' </summary>
    Private WithEvents m_MyparentControl As Control
    'コントロール設置位置（左下）
    Private m_ControlPosFromLeftUnder As Point
    'シフトキー押下フラグ
    Private m_IsPuttingShiftKey As Boolean = False

    ''''' ===== start 横スクロールサイズ調整 ===== '''''
    Private m_MinWidth As Integer

#Region "Enabled"
    ''' <summary>
    ''' m_F1Enabled is never used to raise F1KeyDown. SendFunctionKey reads it only on the unshifted
    ''' button-click path, where True lets F1KeyDownHelp open form help. SetFunctionKeyEnabled
    ''' copies it onto button 1 whenever the unshifted set is applied.
    ''' </summary>
    Private m_F1Enabled As Boolean = True
    Private m_F2Enabled As Boolean = True
    Private m_F3Enabled As Boolean = True
    ''' <summary>
    ''' F4 and Shift+F4 start disabled, unlike the other keys, matching DefaultValue(False) on their
    ''' properties. A form must enable them to receive F4KeyDown or SF4KeyDown.
    ''' </summary>
    Private m_F4Enabled As Boolean = False
    Private m_F5Enabled As Boolean = True
    Private m_F6Enabled As Boolean = True
    Private m_F7Enabled As Boolean = True
    Private m_F8Enabled As Boolean = True
    Private m_F9Enabled As Boolean = True
    Private m_F10Enabled As Boolean = True
    Private m_F11Enabled As Boolean = True
    Private m_F12Enabled As Boolean = True

    ''' <summary>
    ''' Each SF flag is read in two places: by SendFunctionKey before it raises the SF event, and by
    ''' SetFunctionKeyEnabled when the Shift set is put on the buttons. For example, with SF7Enabled
    ''' False and Shift held, button 7 is disabled and keyboard Shift+F7 raises nothing.
    ''' </summary>
    Private m_SF1Enabled As Boolean = True
    Private m_SF2Enabled As Boolean = True
    Private m_SF3Enabled As Boolean = True
    ''' <summary>
    ''' This default matches DefaultValue(False) on SF4Enabled.
    ''' </summary>
    Private m_SF4Enabled As Boolean = False
    Private m_SF5Enabled As Boolean = True
    Private m_SF6Enabled As Boolean = True
    Private m_SF7Enabled As Boolean = True
    Private m_SF8Enabled As Boolean = True
    Private m_SF9Enabled As Boolean = True
    Private m_SF10Enabled As Boolean = True
    Private m_SF11Enabled As Boolean = True
    Private m_SF12Enabled As Boolean = True
#End Region

#Region "KeyText"
    ''' <summary>
    ''' This initial text matches DefaultValue("ヘルプ") on F1KeyText, so a form's designer code leaves
    ''' an unchanged F1 label out. It first reaches button 1 in Load, through SetAllFunctionKey,
    ''' unless a KeyText setter runs earlier.
    ''' </summary>
    Private m_F1KeyText As String = "ヘルプ"
    ''' <summary>
    ''' The other unshifted texts start empty, matching DefaultValue(""), so each unset slot passes
    ''' an empty string to its button's FunctionButtonText.
    ''' </summary>
    Private m_F2KeyText As String = ""
    Private m_F3KeyText As String = ""
    Private m_F4KeyText As String = ""
    Private m_F5KeyText As String = ""
    Private m_F6KeyText As String = ""
    Private m_F7KeyText As String = ""
    Private m_F8KeyText As String = ""
    Private m_F9KeyText As String = ""
    Private m_F10KeyText As String = ""
    Private m_F11KeyText As String = ""
    Private m_F12KeyText As String = ""

    ''' <summary>
    ''' Shift texts go to each button's ShiftButtonText, separate from FunctionButtonText. Both sets
    ''' are therefore on every button at once, and ChangeShiftKey selects between them.
    ''' </summary>
    Private m_SF1KeyText As String = ""
    Private m_SF2KeyText As String = ""
    Private m_SF3KeyText As String = ""
    Private m_SF4KeyText As String = ""
    Private m_SF5KeyText As String = ""
    Private m_SF6KeyText As String = ""
    Private m_SF7KeyText As String = ""
    Private m_SF8KeyText As String = ""
    Private m_SF9KeyText As String = ""
    Private m_SF10KeyText As String = ""
    Private m_SF11KeyText As String = ""
    Private m_SF12KeyText As String = ""


#End Region

#Region "ToolTipText"
    ''' <summary>
    ''' These are kept only so the getters can return them. Each setter pushes its text to the
    ''' button at once, and no later step such as a Shift change reapplies them.
    ''' </summary>
    Private m_F1ToolTipText As String = ""
    Private m_F2ToolTipText As String = ""
    Private m_F3ToolTipText As String = ""
    Private m_F4ToolTipText As String = ""
    Private m_F5ToolTipText As String = ""
    Private m_F6ToolTipText As String = ""
    Private m_F7ToolTipText As String = ""
    Private m_F8ToolTipText As String = ""
    Private m_F9ToolTipText As String = ""
    Private m_F10ToolTipText As String = ""
    Private m_F11ToolTipText As String = ""
    Private m_F12ToolTipText As String = ""

#End Region

#Region " Highlight "

    ''' <summary>
    ''' These hold the wanted highlight for each unshifted slot even while the Shift set is showing.
    ''' SetFunctionKeyHighlight copies either this group or the SF group onto the buttons'
    ''' IsHighlight.
    ''' </summary>
    Private _F1Highlight As Boolean = False
    Private _F2Highlight As Boolean = False
    Private _F3Highlight As Boolean = False
    Private _F4Highlight As Boolean = False
    Private _F5Highlight As Boolean = False
    Private _F6Highlight As Boolean = False
    Private _F7Highlight As Boolean = False
    Private _F8Highlight As Boolean = False
    Private _F9Highlight As Boolean = False
    Private _F10Highlight As Boolean = False
    Private _F11Highlight As Boolean = False
    Private _F12Highlight As Boolean = False

    ''' <summary>
    ''' For example, SF3Highlight set True while unshifted only stays here. The next Shift press
    ''' copies it onto button 3, and releasing Shift puts _F3Highlight back on the same button.
    ''' </summary>
    Private _SF1Highlight As Boolean = False
    Private _SF2Highlight As Boolean = False
    Private _SF3Highlight As Boolean = False
    Private _SF4Highlight As Boolean = False
    Private _SF5Highlight As Boolean = False
    Private _SF6Highlight As Boolean = False
    Private _SF7Highlight As Boolean = False
    Private _SF8Highlight As Boolean = False
    Private _SF9Highlight As Boolean = False
    Private _SF10Highlight As Boolean = False
    Private _SF11Highlight As Boolean = False
    Private _SF12Highlight As Boolean = False

    Private m_HighlightColor As Color = Color.OrangeRed

#End Region

#End Region

#Region "ＤＬＬインポート宣言"
    ''' <summary>
    ''' This reads the key state from the calling thread's message queue. Both callers test the
    ''' &amp;H80 bit for a held key.
    ''' </summary>
    Private Declare Function GetKeyState Lib "user32" ( _
ByVal nVirtKey As Integer) As Integer
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Because New docks the strip at the bottom, SetControlPosition only sets the height and
    ''' leaves the width to docking.
    ''' </summary>
    Public Sub New()
        ' The base UserControl is constructed before InitializeComponent. The Dock, TabStop and
        ' Selectable settings below come after it, so they override whatever the designer code
        ' assigns for those three.
        MyBase.New()

        '
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        '
        InitializeComponent()

        '
        ' InitializeComponent() 呼び出しの後で初期化処理を追加してください。
        '
        Me.Dock = DockStyle.Bottom
        ' The strip takes no tab stop, and the designer also turns off focus for each button.
        ' Focus stays on the entry control, and Shift and F-keys keep reaching the form's KeyDown.
        Me.TabStop = False
        ' The control itself is never selectable, so a click on its background does not move focus
        ' to it.
        Me.SetStyle(ControlStyles.Selectable, False)
    End Sub
#End Region

#Region "アクセサメソッド"
#Region "プロパティ"
    ''' <summary>
    ''' This DefaultValue and the initializer of m_F1KeyText must agree. With both set to "ヘルプ", the
    ''' Properties window treats that text as unchanged and no assignment is written into the form's
    ''' code.
    ''' </summary>
    <Description("F1キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("ヘルプ")> _
    Public Property F1KeyText() As String
        Get
            ' After SetFunctionKeyText has run, this field and button 1's FunctionButtonText hold
            ' the same text. Before that, the button still carries whatever text it had when
            ' created.
            Return m_F1KeyText
        End Get
        Set(ByVal Value As String)
            ' The field is written before the call because SetFunctionKeyText reads all 24 text
            ' fields to rebuild the labels. Swapping the two lines would put the old text on the
            ' button.
            m_F1KeyText = Value
            ' This re-applies the text with the current shift state, so setting a text never flips
            ' the strip.
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    ''' <summary>
    ''' F2KeyText through F12KeyText and the SF texts follow the F1 pattern with an empty default.
    ''' Each setter ends by rebuilding every label under the stored shift state.
    ''' </summary>
    <Description("F2キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F2KeyText() As String
        Get
            Return m_F2KeyText
        End Get
        Set(ByVal Value As String)
            m_F2KeyText = Value
            ' Passing m_IsPuttingShiftKey keeps the current set selected. If Shift is held while
            ' F2KeyText is set, the new text is stored on button 2 as FunctionButtonText and
            ' ChangeShiftKey(True) is called again. Button 2 therefore stays on its Shift label
            ' until the state flips.
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F3キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F3KeyText() As String
        Get
            Return m_F3KeyText
        End Get
        Set(ByVal Value As String)
            m_F3KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F4キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F4KeyText() As String
        Get
            ' This reads the button instead of m_F4KeyText. The two match once SetFunctionKeyText
            ' has run, which happens in Load and in every KeyText setter.
            Return btnFunctionKey4.FunctionButtonText
        End Get
        Set(ByVal Value As String)
            ' Setting a text does not enable the key. With m_F4Enabled starting False, this label
            ' sits on a disabled button until F4Enabled is set True.
            m_F4KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F5キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F5KeyText() As String
        Get
            ' F4KeyText reads the button, but this getter and the other getters return their
            ' fields directly. The two sources match as long as every change goes through the
            ' setters.
            Return m_F5KeyText
        End Get
        Set(ByVal Value As String)
            m_F5KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F6キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F6KeyText() As String
        Get
            Return m_F6KeyText
        End Get
        Set(ByVal Value As String)
            m_F6KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F7キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F7KeyText() As String
        Get
            Return m_F7KeyText
        End Get
        Set(ByVal Value As String)
            m_F7KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F8キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F8KeyText() As String
        Get
            Return m_F8KeyText
        End Get
        Set(ByVal Value As String)
            m_F8KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F9キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F9KeyText() As String
        Get
            Return m_F9KeyText
        End Get
        Set(ByVal Value As String)
            m_F9KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F10キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F10KeyText() As String
        Get
            Return m_F10KeyText
        End Get
        Set(ByVal Value As String)
            ' This labels the slot that the right Control key also triggers through F10KeyDown,
            ' when that replacement is allowed. The text therefore describes both inputs.
            m_F10KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F11キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property F11KeyText() As String
        Get
            Return m_F11KeyText
        End Get
        Set(ByVal Value As String)
            m_F11KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F12キーボタンに表示する文字列"), _
     Category("Jalnorex"), _
     DefaultValue("")> _
    Public Property F12KeyText() As String
        Get
            Return m_F12KeyText
        End Get
        Set(ByVal Value As String)
            m_F12KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F1キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF1KeyText() As String
        Get
            Return m_SF1KeyText
        End Get
        Set(ByVal Value As String)
            ' Unlike the unshifted F1, whose button click opens form help, Shift+F1 raises
            ' SF1KeyDown for both keyboard and click. The text set here labels button 1 only while
            ' the Shift set is showing.
            m_SF1KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F2キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF2KeyText() As String
        Get
            Return m_SF2KeyText
        End Get
        Set(ByVal Value As String)
            m_SF2KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F3キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF3KeyText() As String
        Get
            Return m_SF3KeyText
        End Get
        Set(ByVal Value As String)
            m_SF3KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F4キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF4KeyText() As String
        Get
            Return m_SF4KeyText
        End Get
        Set(ByVal Value As String)
            ' m_SF4Enabled starts False, so this label shows on button 4 in the Shift set while
            ' the button stays disabled, until SF4Enabled is set True.
            m_SF4KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F5キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF5KeyText() As String
        Get
            Return m_SF5KeyText
        End Get
        Set(ByVal Value As String)
            m_SF5KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F6キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF6KeyText() As String
        Get
            Return m_SF6KeyText
        End Get
        Set(ByVal Value As String)
            m_SF6KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F7キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF7KeyText() As String
        Get
            Return m_SF7KeyText
        End Get
        Set(ByVal Value As String)
            m_SF7KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F8キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF8KeyText() As String
        Get
            Return m_SF8KeyText
        End Get
        Set(ByVal Value As String)
            m_SF8KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F9キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF9KeyText() As String
        Get
            Return m_SF9KeyText
        End Get
        Set(ByVal Value As String)
            m_SF9KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F10キーボタンに表示する文字列"), _
      Category("Jalnorex"), _
      DefaultValue("")> _
    Public Property SF10KeyText() As String
        Get
            Return m_SF10KeyText
        End Get
        Set(ByVal Value As String)
            m_SF10KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F11キーボタンに表示する文字列"), _
  Category("Jalnorex"), _
  DefaultValue("")> _
        Public Property SF11KeyText() As String
        Get
            Return m_SF11KeyText
        End Get
        Set(ByVal Value As String)
            m_SF11KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SHIFT+F12キーボタンに表示する文字列"), _
       Category("Jalnorex"), _
       DefaultValue("")> _
    Public Property SF12KeyText() As String
        Get
            Return m_SF12KeyText
        End Get
        Set(ByVal Value As String)
            m_SF12KeyText = Value
            SetFunctionKeyText(m_IsPuttingShiftKey)
        End Set
    End Property
#End Region

#Region "ToolTipText"

    ''' <summary>
    ''' Tooltips exist only for the twelve unshifted keys. A tooltip stays the same when Shift flips
    ''' the labels.
    ''' </summary>
    <Description("F1キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F1ToolTipText() As String
        Get
            ' The getter returns the stored text, not anything read back from btnFunctionKey1. A
            ' tooltip set on the button by other means would not appear here.
            Return m_F1ToolTipText
        End Get
        Set(ByVal Value As String)
            ' The field serves only the getter. What the user sees is whatever SetMyToolTip gives
            ' the button on the next line.
            m_F1ToolTipText = Value
            btnFunctionKey1.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F2キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F2ToolTipText() As String
        Get
            Return m_F2ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F2ToolTipText = Value
            btnFunctionKey2.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F3キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F3ToolTipText() As String
        Get
            Return m_F3ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F3ToolTipText = Value
            btnFunctionKey3.SetMyToolTip(Value)
        End Set
    End Property


    <Description("F4キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F4ToolTipText() As String
        Get
            Return m_F4ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F4ToolTipText = Value
            ' Because F4 starts disabled, this tooltip may be attached to a button that cannot be
            ' pressed until F4Enabled is set True.
            btnFunctionKey4.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F5キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F5ToolTipText() As String
        Get
            Return m_F5ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F5ToolTipText = Value
            btnFunctionKey5.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F6キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F6ToolTipText() As String
        Get
            Return m_F6ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F6ToolTipText = Value
            btnFunctionKey6.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F7キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F7ToolTipText() As String
        Get
            Return m_F7ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F7ToolTipText = Value
            btnFunctionKey7.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F8キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F8ToolTipText() As String
        Get
            Return m_F8ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F8ToolTipText = Value
            btnFunctionKey8.SetMyToolTip(Value)
        End Set
    End Property


    <Description("F9キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F9ToolTipText() As String
        Get
            Return m_F9ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F9ToolTipText = Value
            btnFunctionKey9.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F10キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F10ToolTipText() As String
        Get
            Return m_F10ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F10ToolTipText = Value
            btnFunctionKey10.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F11キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F11ToolTipText() As String
        Get
            Return m_F11ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F11ToolTipText = Value
            btnFunctionKey11.SetMyToolTip(Value)
        End Set
    End Property

    <Description("F12キーボタンのツールチップに表示する文字列を設定 または取得する"), _
       DefaultValue(""), _
       Category("Jalnorex")> _
    Public Property F12ToolTipText() As String
        Get
            Return m_F12ToolTipText
        End Get
        Set(ByVal Value As String)
            m_F12ToolTipText = Value
            btnFunctionKey12.SetMyToolTip(Value)
        End Set
    End Property
#End Region

#Region "Enabled"
    ''' <summary>
    ''' DefaultValue(True) matches the initializer of m_F1Enabled, so designer code carries
    ''' F1Enabled only when a form turns it off.
    ''' </summary>
    <Description("F1キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F1Enabled() As Boolean
        Get
            Return m_F1Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' This is applied against the set currently shown. Changing an F flag while Shift is
            ' held leaves the buttons as they are until Shift is released. SendFunctionKey reads
            ' the new flag at once.
            m_F1Enabled = Value
            ' isInvalidate keeps its default True here. Each Enabled setter therefore repaints all
            ' twelve buttons even when only one flag changed.
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F2キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F2Enabled() As Boolean
        Get
            Return m_F2Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F2Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F3キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F3Enabled() As Boolean
        Get
            Return m_F3Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F3Enabled = Value
            ' For example, setting F3Enabled to False while unshifted disables button 3 at once.
            ' SendFunctionKey then also ignores a keyboard F3, which never goes through the
            ' button.
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue(False) here and the False initializer of m_F4Enabled must stay paired. If only
    ''' one of them changes, designer code starts writing or dropping F4Enabled against the value
    ''' the control actually starts with.
    ''' </summary>
    <Description("F4キーボタンが有効であるかを設定 または取得する"), _
          Category("Jalnorex"), _
          DefaultValue(False)> _
      Public Property F4Enabled() As Boolean
        Get
            Return m_F4Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F4Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F5キーボタンが有効であるかを設定 または取得する"), _
   Category("Jalnorex"), _
   DefaultValue(True)> _
    Public Property F5Enabled() As Boolean
        Get
            Return m_F5Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F5Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F6キーボタンが有効であるかを設定 または取得する"), _
          Category("Jalnorex"), _
          DefaultValue(True)> _
      Public Property F6Enabled() As Boolean
        Get
            Return m_F6Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F6Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F7キーボタンが有効であるかを設定 または取得する"), _
         DefaultValue(True), _
         Category("Jalnorex")> _
     Public Property F7Enabled() As Boolean
        Get
            Return m_F7Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F7Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F8キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F8Enabled() As Boolean
        Get
            Return m_F8Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F8Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F9キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F9Enabled() As Boolean
        Get
            Return m_F9Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F9Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F10キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F10Enabled() As Boolean
        Get
            Return m_F10Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F10Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F11キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F11Enabled() As Boolean
        Get
            Return m_F11Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F11Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("F12キーボタンが有効であるかを設定 または取得する"), _
          DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property F12Enabled() As Boolean
        Get
            Return m_F12Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_F12Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    ''' <summary>
    ''' SF1Enabled gates SF1KeyDown for keyboard Shift+F1 and for a click on button 1 while the
    ''' Shift set is stored. Unlike F1Enabled, it has no help path.
    ''' </summary>
    <Description("SF1キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF1Enabled() As Boolean
        Get
            Return m_SF1Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Changing an SF flag while the unshifted set is showing does not touch the buttons
            ' until Shift is pressed.
            m_SF1Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF2キーボタンが有効であるかを設定 または取得する"), _
          DefaultValue(True), _
          Category("Jalnorex")> _
      Public Property SF2Enabled() As Boolean
        Get
            Return m_SF2Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF2Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF3キーボタンが有効であるかを設定 または取得する"), _
  DefaultValue(True), _
  Category("Jalnorex")> _
    Public Property SF3Enabled() As Boolean
        Get
            Return m_SF3Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF3Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    ''' <summary>
    ''' Like F4Enabled, this starts False in both the field and the DefaultValue attribute, so a
    ''' Shift+F4 action must be switched on from code or in the designer.
    ''' </summary>
    <Description("SF4キーボタンが有効であるかを設定 または取得する"), _
        Category("Jalnorex"), _
        DefaultValue(False)> _
    Public Property SF4Enabled() As Boolean
        Get
            Return m_SF4Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF4Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF5キーボタンが有効であるかを設定 または取得する"), _
           Category("Jalnorex"), _
           DefaultValue(True)> _
       Public Property SF5Enabled() As Boolean
        Get
            Return m_SF5Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF5Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF6キーボタンが有効であるかを設定 または取得する"), _
           Category("Jalnorex"), _
           DefaultValue(True)> _
       Public Property SF6Enabled() As Boolean
        Get
            Return m_SF6Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF6Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF7キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF7Enabled() As Boolean
        Get
            Return m_SF7Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF7Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF8キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF8Enabled() As Boolean
        Get
            Return m_SF8Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF8Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF9キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF9Enabled() As Boolean
        Get
            Return m_SF9Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF9Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF10キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF10Enabled() As Boolean
        Get
            Return m_SF10Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF10Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF11キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF11Enabled() As Boolean
        Get
            Return m_SF11Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF11Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property

    <Description("SF12キーボタンが有効であるかを設定 または取得する"), _
        DefaultValue(True), _
        Category("Jalnorex")> _
    Public Property SF12Enabled() As Boolean
        Get
            Return m_SF12Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_SF12Enabled = Value
            SetFunctionKeyEnabled(m_IsPuttingShiftKey)
        End Set
    End Property
#End Region

#Region "Highlight"

    ''' <summary>
    ''' Browsable(False) hides this property from the Properties window, so it can only be set from
    ''' code. DefaultValue still names OrangeRed, matching the initializer of m_HighlightColor.
    ''' </summary>
    <Browsable(False)> _
     <DefaultValue(GetType(Color), "OrangeRed")> _
     Public Property HighlightColor() As Color
        Get
            Return m_HighlightColor
        End Get
        Set(ByVal value As Color)
            ' The color reaches the buttons only when this is set. New and Load do not push the
            ' OrangeRed default, so until then the buttons keep whatever color they had.
            m_HighlightColor = value

            ' Both sets share one color. Each button gets a single HighlightColor here, and only
            ' IsHighlight switches when Shift changes.
            btnFunctionKey1.HighlightColor = value
            btnFunctionKey2.HighlightColor = value
            btnFunctionKey3.HighlightColor = value
            btnFunctionKey4.HighlightColor = value
            btnFunctionKey5.HighlightColor = value
            btnFunctionKey6.HighlightColor = value
            btnFunctionKey7.HighlightColor = value
            btnFunctionKey8.HighlightColor = value
            btnFunctionKey9.HighlightColor = value
            btnFunctionKey10.HighlightColor = value
            btnFunctionKey11.HighlightColor = value
            btnFunctionKey12.HighlightColor = value
        End Set
    End Property

    ''' <summary>
    ''' Like every Highlight property, this is hidden from the Properties window and is meant to be
    ''' set from code at run time.
    ''' </summary>
    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property F1Highlight() As Boolean
        Get
            Return _F1Highlight
        End Get
        Set(ByVal value As Boolean)
            _F1Highlight = value
            ' The value goes to the button only while the unshifted set is showing. Otherwise it
            ' is just stored, and SetFunctionKeyHighlight applies it on the next Shift change.
            If Not m_IsPuttingShiftKey Then
                ' IsHighlight is assigned before Invalidate, so the queued repaint draws the new
                ' value.
                btnFunctionKey1.IsHighlight = _F1Highlight
                ' Only button 1 is repainted here, unlike the KeyText and Enabled setters, which
                ' invalidate all twelve buttons.
                btnFunctionKey1.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
   Public Property F2Highlight() As Boolean
        Get
            Return _F2Highlight
        End Get
        Set(ByVal value As Boolean)
            _F2Highlight = value
            ' For example, setting F2Highlight True while Shift is held only stores True. When
            ' Shift is released, SetAllFunctionKey(False) calls SetFunctionKeyHighlight(False),
            ' which copies the value to button 2, and BtnInvalidate repaints it.
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey2.IsHighlight = _F2Highlight
                btnFunctionKey2.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property F3Highlight() As Boolean
        Get
            Return _F3Highlight
        End Get
        Set(ByVal value As Boolean)
            _F3Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey3.IsHighlight = _F3Highlight
                btnFunctionKey3.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
   <DefaultValue(False)> _
   Public Property F4Highlight() As Boolean
        Get
            Return _F4Highlight
        End Get
        Set(ByVal value As Boolean)
            _F4Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey4.IsHighlight = _F4Highlight
                btnFunctionKey4.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property F5Highlight() As Boolean
        Get
            Return _F5Highlight
        End Get
        Set(ByVal value As Boolean)
            _F5Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey5.IsHighlight = _F5Highlight
                btnFunctionKey5.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property F6Highlight() As Boolean
        Get
            Return _F6Highlight
        End Get
        Set(ByVal value As Boolean)
            _F6Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey6.IsHighlight = _F6Highlight
                btnFunctionKey6.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property F7Highlight() As Boolean
        Get
            Return _F7Highlight
        End Get
        Set(ByVal value As Boolean)
            _F7Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey7.IsHighlight = _F7Highlight
                btnFunctionKey7.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property F8Highlight() As Boolean
        Get
            Return _F8Highlight
        End Get
        Set(ByVal value As Boolean)
            _F8Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey8.IsHighlight = _F8Highlight
                btnFunctionKey8.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property F9Highlight() As Boolean
        Get
            Return _F9Highlight
        End Get
        Set(ByVal value As Boolean)
            _F9Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey9.IsHighlight = _F9Highlight
                btnFunctionKey9.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property F10Highlight() As Boolean
        Get
            Return _F10Highlight
        End Get
        Set(ByVal value As Boolean)
            _F10Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey10.IsHighlight = _F10Highlight
                btnFunctionKey10.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property F11Highlight() As Boolean
        Get
            Return _F11Highlight
        End Get
        Set(ByVal value As Boolean)
            _F11Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey11.IsHighlight = _F11Highlight
                btnFunctionKey11.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property F12Highlight() As Boolean
        Get
            Return _F12Highlight
        End Get
        Set(ByVal value As Boolean)
            _F12Highlight = value
            If Not m_IsPuttingShiftKey Then
                btnFunctionKey12.IsHighlight = _F12Highlight
                btnFunctionKey12.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property SF1Highlight() As Boolean
        Get
            Return _SF1Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF1Highlight = value
            ' The value goes to the button only while the Shift set is showing. Otherwise it is
            ' stored for the next Shift change.
            If m_IsPuttingShiftKey Then
                btnFunctionKey1.IsHighlight = _SF1Highlight
                btnFunctionKey1.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
   Public Property SF2Highlight() As Boolean
        Get
            Return _SF2Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF2Highlight = value
            ' This test is the opposite of the one in F2Highlight. Once SetAllFunctionKey has run
            ' in Load, button 2 carries exactly one of _F2Highlight or _SF2Highlight, never a mix.
            If m_IsPuttingShiftKey Then
                btnFunctionKey2.IsHighlight = _SF2Highlight
                btnFunctionKey2.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
   Public Property SF3Highlight() As Boolean
        Get
            Return _SF3Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF3Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey3.IsHighlight = _SF3Highlight
                btnFunctionKey3.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
   Public Property SF4Highlight() As Boolean
        Get
            Return _SF4Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF4Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey4.IsHighlight = _SF4Highlight
                btnFunctionKey4.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
   Public Property SF5Highlight() As Boolean
        Get
            Return _SF5Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF5Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey5.IsHighlight = _SF5Highlight
                btnFunctionKey5.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
   Public Property SF6Highlight() As Boolean
        Get
            Return _SF6Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF6Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey6.IsHighlight = _SF6Highlight
                btnFunctionKey6.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property SF7Highlight() As Boolean
        Get
            Return _SF7Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF7Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey7.IsHighlight = _SF7Highlight
                btnFunctionKey7.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property SF8Highlight() As Boolean
        Get
            Return _SF8Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF8Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey8.IsHighlight = _SF8Highlight
                btnFunctionKey8.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property SF9Highlight() As Boolean
        Get
            Return _SF9Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF9Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey9.IsHighlight = _SF9Highlight
                btnFunctionKey9.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property SF10Highlight() As Boolean
        Get
            Return _SF10Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF10Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey10.IsHighlight = _SF10Highlight
                btnFunctionKey10.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(False)> _
    Public Property SF11Highlight() As Boolean
        Get
            Return _SF11Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF11Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey11.IsHighlight = _SF11Highlight
                btnFunctionKey11.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)> _
<DefaultValue(False)> _
    Public Property SF12Highlight() As Boolean
        Get
            Return _SF12Highlight
        End Get
        Set(ByVal value As Boolean)
            _SF12Highlight = value
            If m_IsPuttingShiftKey Then
                btnFunctionKey12.IsHighlight = _SF12Highlight
                btnFunctionKey12.Invalidate()
            End If
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Everything else depends on this handler. m_MyParentForm feeds the KeyDown and Deactivate
    ''' handlers, HelpController calls and Timer1's active-form check, and m_MyparentControl feeds
    ''' SetControlPosition. Until it runs, key handling is not wired to the form.
    ''' </summary>
    Private Sub JalnorexFunctionControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Me.Parent may be a panel or another container inside the form rather than the form
        ' itself. Assigning it to the WithEvents field subscribes its Resize at once, and a later
        ' change of parent is not followed.
        m_MyparentControl = Me.Parent
        ' The control must sit on a FormBase. The CType throws if the parent form is another type.
        ' With no parent form, the KeyPreview line fails on Nothing.
        m_MyParentForm = CType(Me.ParentForm, FormBase)

        ' With KeyPreview on, the form's KeyDown, handled in this class, sees keys before the
        ' focused entry control does.
        m_MyParentForm.KeyPreview = True

        ''''' ===== start 横スクロールサイズ調整 ===== '''''
        m_MinWidth = 640

        'コントロール位置を設定
        SetControlPosition()

        'ファンクションキーの値をセット
        SetAllFunctionKey(m_IsPuttingShiftKey)

    End Sub

#Region "共通メソッド"

    ''' <summary>
    ''' The buttons' Enabled state shows one set only, chosen by IsShiftKey. The flags of the other
    ''' set stay stored until the next Shift change.
    ''' </summary>
    Private Sub SetFunctionKeyEnabled(Optional ByVal IsShiftKey As Boolean = False, Optional ByVal isInvalidate As Boolean = True)

        ' For example, with IsShiftKey True and m_SF6Enabled False, button 6 is disabled even if
        ' m_F6Enabled is True, because the F flags are not read in this branch.
        If Not IsShiftKey Then
            ' Each button's Enabled is set directly. A button disabled here stays so only until
            ' the next Shift change reassigns it from the other group of flags.
            Me.btnFunctionKey1.Enabled = m_F1Enabled
            Me.btnFunctionKey2.Enabled = m_F2Enabled
            Me.btnFunctionKey3.Enabled = m_F3Enabled
            Me.btnFunctionKey4.Enabled = m_F4Enabled
            Me.btnFunctionKey5.Enabled = m_F5Enabled
            Me.btnFunctionKey6.Enabled = m_F6Enabled
            Me.btnFunctionKey7.Enabled = m_F7Enabled
            Me.btnFunctionKey8.Enabled = m_F8Enabled
            Me.btnFunctionKey9.Enabled = m_F9Enabled
            Me.btnFunctionKey10.Enabled = m_F10Enabled
            Me.btnFunctionKey11.Enabled = m_F11Enabled
            Me.btnFunctionKey12.Enabled = m_F12Enabled
        Else
            Me.btnFunctionKey1.Enabled = m_SF1Enabled
            Me.btnFunctionKey2.Enabled = m_SF2Enabled
            Me.btnFunctionKey3.Enabled = m_SF3Enabled
            Me.btnFunctionKey4.Enabled = m_SF4Enabled
            Me.btnFunctionKey5.Enabled = m_SF5Enabled
            Me.btnFunctionKey6.Enabled = m_SF6Enabled
            Me.btnFunctionKey7.Enabled = m_SF7Enabled
            Me.btnFunctionKey8.Enabled = m_SF8Enabled
            Me.btnFunctionKey9.Enabled = m_SF9Enabled
            Me.btnFunctionKey10.Enabled = m_SF10Enabled
            Me.btnFunctionKey11.Enabled = m_SF11Enabled
            Me.btnFunctionKey12.Enabled = m_SF12Enabled
        End If

        '再描画指示は引数によって調整
        If isInvalidate = True Then
            ' SetAllFunctionKey passes False here and repaints once itself, while the Enabled
            ' setters rely on the default True.
            BtnInvalidate()
        End If
    End Sub

    ''' <summary>
    ''' This only marks each button for repainting. Neither the strip itself nor GroupBox1 is
    ''' invalidated, and the buttons draw when their paint messages are next processed.
    ''' </summary>
    Private Sub BtnInvalidate()
        Me.btnFunctionKey1.Invalidate()
        Me.btnFunctionKey2.Invalidate()
        Me.btnFunctionKey3.Invalidate()
        Me.btnFunctionKey4.Invalidate()
        Me.btnFunctionKey5.Invalidate()
        Me.btnFunctionKey6.Invalidate()
        Me.btnFunctionKey7.Invalidate()
        Me.btnFunctionKey8.Invalidate()
        Me.btnFunctionKey9.Invalidate()
        Me.btnFunctionKey10.Invalidate()
        Me.btnFunctionKey11.Invalidate()
        Me.btnFunctionKey12.Invalidate()
    End Sub

    ''' <summary>
    ''' This only assigns IsHighlight and never invalidates. The caller must repaint the buttons.
    ''' </summary>
    Private Sub SetFunctionKeyHighlight(Optional ByVal IsShiftKey As Boolean = False)

        ' This uses the same test as SetFunctionKeyEnabled. Both methods must get the same
        ' IsShiftKey so that enabled state and highlight come from one set, and SetAllFunctionKey
        ' passes a single value to both.
        If Not IsShiftKey Then
            Me.btnFunctionKey1.IsHighlight = _F1Highlight
            Me.btnFunctionKey2.IsHighlight = _F2Highlight
            Me.btnFunctionKey3.IsHighlight = _F3Highlight
            Me.btnFunctionKey4.IsHighlight = _F4Highlight
            Me.btnFunctionKey5.IsHighlight = _F5Highlight
            Me.btnFunctionKey6.IsHighlight = _F6Highlight
            Me.btnFunctionKey7.IsHighlight = _F7Highlight
            Me.btnFunctionKey8.IsHighlight = _F8Highlight
            Me.btnFunctionKey9.IsHighlight = _F9Highlight
            Me.btnFunctionKey10.IsHighlight = _F10Highlight
            Me.btnFunctionKey11.IsHighlight = _F11Highlight
            Me.btnFunctionKey12.IsHighlight = _F12Highlight
        Else
            Me.btnFunctionKey1.IsHighlight = _SF1Highlight
            Me.btnFunctionKey2.IsHighlight = _SF2Highlight
            Me.btnFunctionKey3.IsHighlight = _SF3Highlight
            Me.btnFunctionKey4.IsHighlight = _SF4Highlight
            Me.btnFunctionKey5.IsHighlight = _SF5Highlight
            Me.btnFunctionKey6.IsHighlight = _SF6Highlight
            Me.btnFunctionKey7.IsHighlight = _SF7Highlight
            Me.btnFunctionKey8.IsHighlight = _SF8Highlight
            Me.btnFunctionKey9.IsHighlight = _SF9Highlight
            Me.btnFunctionKey10.IsHighlight = _SF10Highlight
            Me.btnFunctionKey11.IsHighlight = _SF11Highlight
            Me.btnFunctionKey12.IsHighlight = _SF12Highlight
        End If

    End Sub

    ''' <summary>
    ''' This is hooked through the WithEvents field set in Load, so it starts working only after
    ''' Load. A parent resize before then does not reach this control.
    ''' </summary>
    Private Sub m_MyparentControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MyparentControl.Resize
        ' This only invalidates. The size is recomputed in the Paint handler, which this repaint
        ' triggers.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' This is called from Load and from every Paint. When Dock is not Bottom, Top or Fill, it
    ''' reads m_MyparentControl, which Load must already have set.
    ''' </summary>
    Private Sub SetControlPosition()
        ' Height is forced to 38 on every call, docked or not, so the designer's 40 does not
        ' survive. GroupBox1 follows it.
        Me.Height = CONTROL_HEIGHT
        ' GroupBox1's height is tied to the strip's 38 pixels on every call. Its width is set
        ' below only when the strip is not docked along a full edge.
        GroupBox1.Height = Me.Height

        ' Or evaluates all three comparisons, but they have no side effects, so this behaves like
        ' OrElse.
        If Me.Dock = DockStyle.Bottom _
          Or Me.Dock = DockStyle.Top _
          Or Me.Dock = DockStyle.Fill Then

            ' With the Bottom dock set in New, the method ends here and width is left to docking.
            ' The clamp below applies only for other Dock values.
            Exit Sub

        End If

        ' Width follows the parent's display area but never goes below m_MinWidth. A 500-pixel
        ' area gives 640, and an 800-pixel area gives 800.
        Me.Left = m_MyparentControl.DisplayRectangle.Left

        ''''' ===== start 横スクロールサイズ調整 ===== '''''
        If m_MyparentControl.DisplayRectangle.Width >= m_MinWidth Then
            ' This branch covers Dock None, Left and Right. A parent display area of at least 640
            ' pixels gives the strip that full width.
            Me.Width = m_MyparentControl.DisplayRectangle.Width
            GroupBox1.Width = Me.Width
        Else
            ' For example, with Dock None and a parent display width of 600, the strip and
            ' GroupBox1 both become 640 wide, wider than the parent's display area.
            Me.Width = m_MinWidth
            GroupBox1.Width = Me.Width
        End If
    End Sub

#Region "キーイベントの処理"

    ''' <summary>
    ''' This runs for every KeyDown of the form, including plain typing. The shift sync and the
    ''' right Control check below are therefore evaluated on every key, not only on F-keys.
    ''' </summary>
    Private Sub m_MyParentForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_MyParentForm.KeyDown

        ' While the form reports a modal child, keys do not flip the labels and raise no event.
        If m_MyParentForm.HasModal Then
            ' Returning here also skips the shift sync. The labels can keep showing the old set
            ' until a later key, or the Timer1 poll once this form is active again.
            Return
        End If

        'シフト状態に変更があった場合、ボタンを変更
        If e.Shift <> m_IsPuttingShiftKey Then
            ' This must run before the dispatch below. SendFunctionKey reads m_IsPuttingShiftKey,
            ' and only SetFunctionKeyText changes it, so Shift+F5 raises SF5KeyDown on the same
            ' press that flips the labels. Pressing Shift alone flips them here. This handler
            ' never sees the release; Timer1_Elapsed or the next KeyDown picks it up.
            SetAllFunctionKey(e.Shift)
        End If

        '任意のFキーが押された場合
        Select Case e.KeyCode
            ' e.KeyCode carries no modifier bits, so Shift+F5 also lands in this case as Keys.F5.
            ' SendFunctionKey then picks F5 or SF5 from the stored state, which was just synced.
            Case Keys.F1 To Keys.F12
                ' Passing False means a keyboard F1 in the unshifted state raises nothing. Only
                ' the F1 button click opens form help. Shift+F1 from the keyboard still raises
                ' SF1KeyDown.
                SendFunctionKey(e.KeyCode, False)
                ' This test runs after SendFunctionKey whether or not F10 or SF10 was enabled.
                ' Even a disabled F10 press is therefore marked handled.
                If e.KeyCode = Keys.F10 Then
                    ' Only F10 is marked handled. The other function keys still go on to the
                    ' focused control after their event is raised.
                    e.Handled = True
                End If
        End Select

        '右Controlキーの処理
        If Not e.Shift AndAlso Not e.Alt AndAlso (GetKeyState(Windows.Forms.Keys.RControlKey) And &H80) <> 0 AndAlso FwkEPapInputControlData.Instance.CanUseRightControlKeyReplace() Then
            ' The default F1KeyClickFlg of False is used, and the call takes the unshifted branch
            ' because the stored state was synced to e.Shift, which is False. F10Enabled still
            ' gates the event. AndAlso in the condition calls CanUseRightControlKeyReplace only
            ' after the Shift, Alt and right Control tests pass.
            SendFunctionKey(Keys.F10)
            ' Setting Handled in the previewing form's KeyDown keeps this key from the focused
            ' control's own KeyDown.
            e.Handled = True
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Apart from the field initializer, this is the only place that writes m_IsPuttingShiftKey.
    ''' Any caller that passes a state also switches the strip to it. Both text sets are always
    ''' assigned, and ChangeShiftKey tells each button which one to show. Because of this, every
    ''' KeyText setter rewrites all 24 texts and repaints all twelve buttons.
    ''' </summary>
    Private Sub SetFunctionKeyText(ByVal IsShiftKey As Boolean, Optional ByVal isInvalidate As Boolean = True)

        Me.btnFunctionKey1.FunctionButtonText = m_F1KeyText
        Me.btnFunctionKey2.FunctionButtonText = m_F2KeyText
        Me.btnFunctionKey3.FunctionButtonText = m_F3KeyText
        Me.btnFunctionKey4.FunctionButtonText = m_F4KeyText
        Me.btnFunctionKey5.FunctionButtonText = m_F5KeyText
        Me.btnFunctionKey6.FunctionButtonText = m_F6KeyText
        Me.btnFunctionKey7.FunctionButtonText = m_F7KeyText
        Me.btnFunctionKey8.FunctionButtonText = m_F8KeyText
        Me.btnFunctionKey9.FunctionButtonText = m_F9KeyText
        Me.btnFunctionKey10.FunctionButtonText = m_F10KeyText
        Me.btnFunctionKey11.FunctionButtonText = m_F11KeyText
        Me.btnFunctionKey12.FunctionButtonText = m_F12KeyText

        Me.btnFunctionKey1.ShiftButtonText = m_SF1KeyText
        Me.btnFunctionKey2.ShiftButtonText = m_SF2KeyText
        Me.btnFunctionKey3.ShiftButtonText = m_SF3KeyText
        Me.btnFunctionKey4.ShiftButtonText = m_SF4KeyText
        Me.btnFunctionKey5.ShiftButtonText = m_SF5KeyText
        Me.btnFunctionKey6.ShiftButtonText = m_SF6KeyText
        Me.btnFunctionKey7.ShiftButtonText = m_SF7KeyText
        Me.btnFunctionKey8.ShiftButtonText = m_SF8KeyText
        Me.btnFunctionKey9.ShiftButtonText = m_SF9KeyText
        Me.btnFunctionKey10.ShiftButtonText = m_SF10KeyText
        Me.btnFunctionKey11.ShiftButtonText = m_SF11KeyText
        Me.btnFunctionKey12.ShiftButtonText = m_SF12KeyText

        ' ChangeShiftKey is called after both texts are in place, so each button switches between
        ' values that are already current. The stored state is written only after all twelve
        ' buttons have been told.
        Me.btnFunctionKey1.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey2.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey3.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey4.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey5.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey6.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey7.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey8.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey9.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey10.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey11.ChangeShiftKey(IsShiftKey)
        Me.btnFunctionKey12.ChangeShiftKey(IsShiftKey)

        'シフトキーの状態を保持
        m_IsPuttingShiftKey = IsShiftKey

        '再描画指示は引数によって調整
        If isInvalidate = True Then
            BtnInvalidate()
        End If

    End Sub

    'ボタンクリックによる処理

    Private Sub btnFunctionKey1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey1.Click
        ' Only the F1 button passes True.
        SendFunctionKey(Keys.F1, True)
    End Sub

    ''' <summary>
    ''' Buttons 2 to 12 pass no flag and reach SendFunctionKey just as their keyboard keys do. The
    ''' stored shift state alone decides between the F and SF event.
    ''' </summary>
    Private Sub btnFunctionKey2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey2.Click
        SendFunctionKey(Keys.F2)
    End Sub
    Private Sub btnFunctionKey3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey3.Click
        SendFunctionKey(Keys.F3)
    End Sub
    Private Sub btnFunctionKey4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey4.Click
        SendFunctionKey(Keys.F4)
    End Sub
    Private Sub btnFunctionKey5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey5.Click
        SendFunctionKey(Keys.F5)
    End Sub
    Private Sub btnFunctionKey6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey6.Click
        SendFunctionKey(Keys.F6)
    End Sub
    Private Sub btnFunctionKey7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey7.Click
        SendFunctionKey(Keys.F7)
    End Sub
    Private Sub btnFunctionKey8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey8.Click
        SendFunctionKey(Keys.F8)
    End Sub
    Private Sub btnFunctionKey9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey9.Click
        SendFunctionKey(Keys.F9)
    End Sub
    ''' <summary>
    ''' Unlike the keyboard F10 in KeyDown, a click here has nothing to mark handled. It raises
    ''' F10KeyDown or SF10KeyDown according to the stored state.
    ''' </summary>
    Private Sub btnFunctionKey10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey10.Click
        SendFunctionKey(Keys.F10)
    End Sub

    Private Sub btnFunctionKey11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey11.Click
        SendFunctionKey(Keys.F11)
    End Sub
    Private Sub btnFunctionKey12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFunctionKey12.Click
        SendFunctionKey(Keys.F12)
    End Sub


    ''' <summary>
    '''ダウンされたキーに対応するイベントを発生させる
    ''' </summary>
    Private Sub SendFunctionKey(ByVal DownKey As Keys, Optional ByVal F1KeyClickFlg As Boolean = False)
        ' The set is chosen by the stored shift state, not by the caller. A click while Shift is
        ' held raises the SF event only once Timer1 or KeyDown has flipped the strip. A disabled
        ' key raises nothing. That check matters for keyboard presses, which do not go through a
        ' disabled button. Keys outside F1 to F12 have no effect.
        If m_IsPuttingShiftKey Then
            ' For example, with Shift held and the strip already flipped by Timer1, a click on
            ' button 6 arrives as Keys.F6. If m_SF6Enabled is True, SF6KeyDown is raised.
            Select Case DownKey
                Case Keys.F1
                    If m_SF1Enabled Then
                        RaiseEvent SF1KeyDown()
                    End If
                Case Keys.F2
                    If m_SF2Enabled Then
                        RaiseEvent SF2KeyDown()
                    End If
                Case Keys.F3
                    If m_SF3Enabled Then
                        RaiseEvent SF3KeyDown()
                    End If
                Case Keys.F4
                    If m_SF4Enabled Then
                        RaiseEvent SF4KeyDown()
                    End If
                Case Keys.F5
                    If m_SF5Enabled Then
                        RaiseEvent SF5KeyDown()
                    End If
                Case Keys.F6
                    If m_SF6Enabled Then
                        RaiseEvent SF6KeyDown()
                    End If
                Case Keys.F7
                    If m_SF7Enabled Then
                        RaiseEvent SF7KeyDown()
                    End If
                Case Keys.F8
                    If m_SF8Enabled Then
                        RaiseEvent SF8KeyDown()
                    End If
                Case Keys.F9
                    If m_SF9Enabled Then
                        RaiseEvent SF9KeyDown()
                    End If
                Case Keys.F10
                    If m_SF10Enabled Then
                        RaiseEvent SF10KeyDown()
                    End If
                Case Keys.F11
                    If m_SF11Enabled Then
                        RaiseEvent SF11KeyDown()
                    End If
                Case Keys.F12
                    If m_SF12Enabled Then
                        RaiseEvent SF12KeyDown()
                    End If
            End Select
        Else
            Select Case DownKey
                Case Keys.F1
                    ' Unshifted F1 opens form help only when it came from the button click.
                    ' F1KeyDown is not raised on this path.
                    If F1KeyClickFlg Then
                        ' Help needs both the click flag and F1Enabled. With F1Enabled False, a
                        ' click on button 1 does nothing here, and a keyboard F1 does nothing
                        ' whatever the flag.
                        If m_F1Enabled Then
                            Call F1KeyDownHelp()
                        End If
                    End If
                Case Keys.F2
                    If m_F2Enabled Then
                        RaiseEvent F2KeyDown()
                    End If
                Case Keys.F3
                    If m_F3Enabled Then
                        RaiseEvent F3KeyDown()
                    End If
                Case Keys.F4
                    If m_F4Enabled Then
                        RaiseEvent F4KeyDown()
                    End If
                Case Keys.F5
                    If m_F5Enabled Then
                        RaiseEvent F5KeyDown()
                    End If
                Case Keys.F6
                    If m_F6Enabled Then
                        RaiseEvent F6KeyDown()
                    End If
                Case Keys.F7
                    If m_F7Enabled Then
                        RaiseEvent F7KeyDown()
                    End If
                Case Keys.F8
                    If m_F8Enabled Then
                        RaiseEvent F8KeyDown()
                    End If
                Case Keys.F9
                    If m_F9Enabled Then
                        RaiseEvent F9KeyDown()
                    End If
                Case Keys.F10
                    If m_F10Enabled Then
                        RaiseEvent F10KeyDown()
                    End If
                Case Keys.F11
                    If m_F11Enabled Then
                        RaiseEvent F11KeyDown()
                    End If
                Case Keys.F12
                    If m_F12Enabled Then
                        RaiseEvent F12KeyDown()
                    End If
            End Select
        End If
    End Sub

#End Region

    ''' <summary>
    ''' 親フォームがデアクティブとなる際の処理
    ''' </summary>
    Private Sub m_MyParentForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MyParentForm.Deactivate

        ' A Shift release that happens while another window is active never reaches this control,
        ' and Timer1 skips inactive forms. So the strip is forced back to the unshifted set when
        ' the form is left.
        SetAllFunctionKey(False)

        '戻してファンクションキー等の表示をもとに戻す
    End Sub

    ''' <summary>
    ''' SetControlPosition runs on every paint. If it changes Height or Width here, Resize fires and
    ''' the buttons are laid out again.
    ''' </summary>
    Private Sub JalnorexFunctionControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        'コントロール位置セット
        SetControlPosition()

        '子コントロールの再ペイント指示
        Me.btnFunctionKey1.Invalidate()
        ' Buttons 2 to 12 are invalidated in the same way as button 1, so every paint of the strip
        ' queues a repaint of all twelve buttons after any size change made by SetControlPosition.
        Me.btnFunctionKey2.Invalidate()
        Me.btnFunctionKey3.Invalidate()
        Me.btnFunctionKey4.Invalidate()
        Me.btnFunctionKey5.Invalidate()
        Me.btnFunctionKey6.Invalidate()
        Me.btnFunctionKey7.Invalidate()
        Me.btnFunctionKey8.Invalidate()
        Me.btnFunctionKey9.Invalidate()
        Me.btnFunctionKey10.Invalidate()
        Me.btnFunctionKey11.Invalidate()
        Me.btnFunctionKey12.Invalidate()


    End Sub

    ''' <summary>
    ''' This runs whenever the strip's size changes, including the height and width set by
    ''' SetControlPosition and the width given by docking. Only Left and Width of the buttons are
    ''' set here; their Top and Height stay as created.
    ''' </summary>
    Private Sub JalnorexFunctionControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' This local hides the control's own Width property inside this method, so every Width
        ' below is the slot size, not the strip's width.
        Dim Width As Integer

        ' This makes twelve equal slots from the display width minus 6. Integer division leaves
        ' the remainder unused at the right. For example, 688 gives (688 - 6) \ 12 = 56, so F12
        ' starts at 4 + 56 * 11 = 620 and ends at 676. At 640 the slot is 52, and F12 ends at 628.
        ' Below 18 pixels the slot width is 0. These values replace the designer's Location and
        ' Size for every button.
        Width = (Me.DisplayRectangle.Width - 3 * 2) \ 12

        ' Button 1 starts 4 pixels in, and each later button starts exactly one slot further on.
        ' Neighbouring buttons therefore touch, with no gap between them.
        Me.btnFunctionKey1.Left = 4
        Me.btnFunctionKey2.Left = 4 + Width
        Me.btnFunctionKey3.Left = 4 + Width * 2
        Me.btnFunctionKey4.Left = 4 + Width * 3
        Me.btnFunctionKey5.Left = 4 + Width * 4
        Me.btnFunctionKey6.Left = 4 + Width * 5
        Me.btnFunctionKey7.Left = 4 + Width * 6
        Me.btnFunctionKey8.Left = 4 + Width * 7
        Me.btnFunctionKey9.Left = 4 + Width * 8
        Me.btnFunctionKey10.Left = 4 + Width * 9
        Me.btnFunctionKey11.Left = 4 + Width * 10
        Me.btnFunctionKey12.Left = 4 + Width * 11

        ' For example, at a display width of 1024 each button is (1024 - 6) \ 12 = 84 pixels wide.
        ' F6 starts at 4 + 84 * 5 = 424, and F12 ends at 4 + 84 * 12 = 1012.
        Me.btnFunctionKey1.Width = Width
        Me.btnFunctionKey2.Width = Width
        Me.btnFunctionKey3.Width = Width
        Me.btnFunctionKey4.Width = Width
        Me.btnFunctionKey5.Width = Width
        Me.btnFunctionKey6.Width = Width
        Me.btnFunctionKey7.Width = Width
        Me.btnFunctionKey8.Width = Width
        Me.btnFunctionKey9.Width = Width
        Me.btnFunctionKey10.Width = Width
        Me.btnFunctionKey11.Width = Width
        Me.btnFunctionKey12.Width = Width
    End Sub

    ''' <summary>
    ''' This is called only from SendFunctionKey, on an unshifted click of button 1 while
    ''' m_F1Enabled is True.
    ''' </summary>
    Private Sub F1KeyDownHelp()
        ' Help is shown for the parent form, so Load must already have set m_MyParentForm.
        Call HelpController.Instance.ShowFormHelp(m_MyParentForm)
    End Sub

    Private Sub SF1KeyDownHelp()
        ' This toggles item help mode for the parent form based on HelpController's current state.
        If HelpController.Instance.IsItemHelp Then
            Call HelpController.Instance.ClearItemHelpMode(m_MyParentForm)
        Else
            Call HelpController.Instance.SetItemHelpMode(m_MyParentForm)
        End If
    End Sub

    ''' <summary>
    ''' シフトキーリアルタイム反映用
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        ' Timer1 has SynchronizingObject = Me, so this runs on the UI thread and may touch the
        ' buttons. No Interval is set, so it uses the System.Timers.Timer default of 100 ms.
        ' Form.ActiveForm is Nothing while another application is active, so polling also stops
        ' then.
        If Form.ActiveForm IsNot m_MyParentForm Then
            ' 親フォームがアクティブでない場合は、何もしない
            Exit Sub
        End If

        '現在の状況がSHIFTキーのON状態であればTrue
        Dim currentState As Boolean
        ' GetKeyState gives the key state as of the messages this thread has processed, not the
        ' physical keyboard. A held key has the &H80 bit set.
        currentState = (GetKeyState(Keys.ShiftKey) And &H80) <> 0

        '前回の状況と異なるばあい
        If (currentState <> m_IsPuttingShiftKey) Then
            ' The comparison comes first so that an unchanged state does not repaint all twelve
            ' buttons on every tick.
            SetAllFunctionKey(currentState)
        End If

    End Sub

#Region "ファンクションボタンの一括処理"

    ''' <summary>
    ''' The order matters. SetFunctionKeyText stores the new shift state, then enabled and highlight
    ''' follow the same set. The first two calls skip their own repaint, so the buttons are
    ''' invalidated once here instead of three times.
    ''' </summary>
    Private Sub SetAllFunctionKey(ByVal isShift As Boolean)

        ' The callers are Load, the KeyDown handler, Deactivate and Timer1_Elapsed. Each passes
        ' the shift state it observed, and this call makes that state the stored one.
        SetFunctionKeyText(isShift, False)
        ' This uses the same isShift as the text call, so enabled state matches the labels.
        ' SendFunctionKey checks the flags on its own, so clicks and keys stay gated by the stored
        ' flags either way.
        SetFunctionKeyEnabled(isShift, False)
        ' SetFunctionKeyHighlight has no repaint option, so the BtnInvalidate below is what makes
        ' the new highlight appear.
        SetFunctionKeyHighlight(isShift)

        BtnInvalidate()
    End Sub

#End Region

End Class
