' A composite date input made of four combo editors for era, year, month and day, each with a
' drop-down button and, apart from era, a small label; it converts between Japanese-era parts and
' a Gregorian Date through one DateUtil instance. The combos' Text is the only store of the date,
' and Value, DBValue and the part properties all read or write that text. Typing is filtered per
' keystroke against the ranges DateUtil returns for the parts to its left. Each combo's list is
' rebuilt when it is entered, and AdjustDate clamps the parts into range when a combo is left or
' Value is read. SetControlSize and then SetControlPosition redo the layout on resize and on
' width, font or visibility changes, while ErrorCheck runs when the whole control loses focus.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Runtime.InteropServices
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports GrapeCity.Win.Input

''' <summary>
''' The nested Design class removes DBValue from the properties the designer works with.
''' </summary>
<Designer(GetType(JalnorexDateTimeEditor2.Design))> _
<ClassVersionAttribute("10.0.0")> _
Public Class JalnorexDateTimeEditor2
    Inherits System.Windows.Forms.UserControl
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Lowest height for the year, month and day buttons in SetControlSize. For example, a control
    ''' 18 high gives CInt(18*2/3)=12, which is at most 14, so those buttons get 14.
    ''' </summary>
    Const MinimumButtonHeight As Integer = 14
    ''' <summary>
    ''' Created in the constructor. Every era lookup, range query and conversion in this control
    ''' goes through this one instance.
    ''' </summary>
    Private m_ObjDateUtil As DateUtil
    ''' <summary>
    ''' When False, SetControlSize does nothing, so the designer layout stays as it is even when
    ''' widths, font size or visibility change.
    ''' </summary>
    Private m_AutoSize As Boolean = True
    ''' <summary>
    ''' Pixel width of each visible drop-down button, and also of the label above it. It is
    ''' subtracted from the total width before the combos are sized.
    ''' </summary>
    Private m_ButtonWidth As Integer = 20
    ''' <summary>
    ''' Not a pixel width: SetControlSize uses this as the era combo's weight when it shares out the
    ''' space left after the buttons.
    ''' </summary>
    Private m_CmbEraWidth As Integer = 30
    ''' <summary>
    ''' Weight shared by the year, month and day combos in the proportional width split.
    ''' </summary>
    Private m_CmbNumWidth As Integer = 20
    ''' <summary>
    ''' Point size of the new Font given to the year, month and day labels on each relayout.
    ''' </summary>
    Private m_LblFontSize As Integer = 6
    ''' <summary>
    ''' When True, Load pre-fills the era, clearing Value keeps the era, and ErrorCheck leaves the
    ''' era out when deciding whether anything was entered.
    ''' </summary>
    Private m_EraSetting As Boolean
    ''' <summary>
    ''' Nothing (Date.MinValue) means no default. Otherwise SetValue copies its parts into the
    ''' hidden combos.
    ''' </summary>
    Private m_DefaultValue As Date = Nothing

    Private WithEvents myContext As System.Windows.Forms.ContextMenu
    Private WithEvents HelpMenu As System.Windows.Forms.MenuItem

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        m_ObjDateUtil = New DateUtil
        ' Runs after InitializeComponent, so the help menu becomes the control's ContextMenu.
        EditContextMenu()
    End Sub

    Private Sub EditContextMenu()
        myContext = New System.Windows.Forms.ContextMenu
        HelpMenu = New System.Windows.Forms.MenuItem("項目ヘルプ")
        myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext
    End Sub

    ''' <summary>
    ''' The menu is enabled only on a FormBase, because HelpMenu_Click casts FindForm() to FormBase.
    ''' </summary>
    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles myContext.Popup
        If TypeOf Me.FindForm() Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub

    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' Help mode is switched on for the hosting form before help for this control is shown.
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm(), FormBase))
        HelpController.Instance.ShowItemHelp(Me)
    End Sub

    '''<summary>
    '''キー入力を終了するときに発生するイベント
    '''</summary>
    Public Event KeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs)

    '''<summary>
    '''日付の取得と設定を行います
    '''</summary>
    '''<remarks>未入力はDateTime.MinValue</remarks>
    <Browsable(False)> _
    Public Property Value() As Date
        Get
            ' AdjustDate runs first so that out-of-range parts are clamped before conversion. It
            ' writes back into the combos, so reading Value can change the displayed text.
            AdjustDate()
            ' Any blank part gives Nothing (Date.MinValue). This holds even when the blank combo
            ' is hidden or its Space flag allows blanks.
            If (Me.cmbEra.Text = "") Or (Me.cmbYear.Text = "") Or (Me.cmbMonth.Text = "") Or (Me.cmbDay.Text = "") Then
                Return Nothing
            End If
            ' The era is resolved to its number by name through EraNumber, and the text parts are
            ' converted with CType.
            Return m_ObjDateUtil.ToChristianEra(Me.EraNumber, CType(Me.cmbYear.Text, Integer), CType(Me.cmbMonth.Text, Integer), CType(Me.cmbDay.Text, Integer))
        End Get
        Set(ByVal Value As Date)
            ' A Value of Nothing clears the parts. The era is kept under EraSetting so the
            ' pre-filled era survives.
            If Value = Nothing Then
                If Not m_EraSetting Then
                    Me.cmbEra.Text = ""
                End If
                Me.cmbYear.Text = ""
                Me.cmbMonth.Text = ""
                Me.cmbDay.Text = ""
                ' After clearing, hidden parts may be filled again from DefaultValue.
                SetValue()
            Else
                ' Dates earlier than the StartDate of entry 0 in DateUtil's era collection are
                ' rejected with Pap05ArgumentException.
                If m_ObjDateUtil.JapaneseEraInfoCollectionInfo(0).StartDate > Value Then
                    Throw New Pap05ArgumentException("指定された日付は日付コントロールの対応範囲外です。")
                End If
                ' Parts are written from era down to day. This is the same order in which the
                ' TextChanging handlers require the earlier parts to be filled.
                Dim JE As JapaneseEra = m_ObjDateUtil.ToJapaneseEra(Value)
                Me.cmbEra.Text = JE.Era
                Me.cmbYear.Text = JE.Year.ToString
                Me.cmbMonth.Text = JE.Month.ToString
                Me.cmbDay.Text = JE.Day.ToString
            End If
        End Set
    End Property

    '''<summary>
    '''DBへ格納するための日付を取得と設定を行います
    '''</summary>
    '''<remarks>未入力はDBNull.Value</remarks>
    <Browsable(False)> _
   Public Property DBValue() As Object
        Get
            ' Reads Value twice, so AdjustDate runs twice per get. An empty date maps to
            ' DBNull.Value.
            If Value = Nothing Then
                Return DBNull.Value
            End If
            Return Value
        End Get
        Set(ByVal Value As Object)
            ' DBNull clears the control. Any other value goes through CDate; a Nothing reference
            ' converts to the default Date and so also clears.
            If (TypeOf (Value) Is DBNull) Then
                Me.Value = Nothing
            Else
                Me.Value = CDate(Value)
            End If
        End Set
    End Property

    '''<summary>
    '''元号を取得と設定を行います
    '''</summary>
    <Browsable(False)> _
    Public Property Era() As String
        Get
            ' Raw combo text with no validation. A name that matches no era is cleared later by
            ' AdjustDate.
            Return Me.cmbEra.Text
        End Get
        Set(ByVal Value As String)
            Me.cmbEra.Text = Value
        End Set
    End Property

    '''<summary>
    '''元号の番号を取得と設定を行います
    '''</summary>
    <Browsable(False)> _
    Public Property EraNumber() As Integer
        Get
            ' Linear search by era name. It returns 0 when the era is blank or matches no entry.
            Dim i As Integer
            For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                If m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Name = Me.cmbEra.Text Then
                    Return m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).EraNumber
                End If
            Next
            Return 0
        End Get
        Set(ByVal Value As Integer)
            ' The era is blanked first, so a number with no matching entry leaves it empty. There
            ' is no Exit For, so if several entries matched, the last would win.
            Me.cmbEra.Text = ""
            Dim i As Integer
            For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                If m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).EraNumber = Value Then
                    Me.cmbEra.Text = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Name
                End If
            Next
        End Set
    End Property

    '''<summary>
    '''年を取得と設定を行います
    '''</summary>
    <Browsable(False)> _
    Public Property Year() As Integer
        Get
            ' No range check here; AdjustDate clamps the year against GetYearRange later.
            Return NullReplace.NInt(Me.cmbYear.Text)
        End Get
        Set(ByVal Value As Integer)
            ' Writes the number as text without clamping or checking the era.
            Me.cmbYear.Text = NullReplace.NStr(Value)
        End Set
    End Property


    '''<summary>
    '''月を取得と設定を行います
    '''</summary>
    <Browsable(False)> _
    Public Property Month() As Integer
        Get
            Return NullReplace.NInt(Me.cmbMonth.Text)
        End Get
        Set(ByVal Value As Integer)
            Me.cmbMonth.Text = NullReplace.NStr(Value)
        End Set
    End Property

    '''<summary>
    '''日を取得と設定を行います
    '''</summary>
    <Browsable(False)> _
    Public Property Day() As Integer
        Get
            Return NullReplace.NInt(Me.cmbDay.Text)
        End Get
        Set(ByVal Value As Integer)
            Me.cmbDay.Text = NullReplace.NStr(Value)
        End Set
    End Property

    '''<summary>
    '''自動サイズを設定するか
    '''</summary>
    <Category("Jalnorex")> _
    <Description("各コントロールの配置を、全体のサイズに応じて自動的に変更します")> _
    <DefaultValue(True)> _
    Public Property AutoSize() As Boolean
        Get
            ' Setting this does not relayout by itself; the new value takes effect on the next
            ' resize, width or visibility change.
            Return Me.m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSize = Value
        End Set
    End Property

    <Category("Jalnorex"), _
    Description("ドロップダウンボタンの幅を設定、取得します。"), _
    DefaultValue(20)> _
    Public Property ButtonWidth() As Integer
        Get
            Return m_ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            ' Each of the layout properties below relayouts at once through SetControlSize.
            m_ButtonWidth = Value
            SetControlSize()
        End Set
    End Property

    <Category("Jalnorex"), _
    Description("元号欄の幅を設定、取得します。"), _
    DefaultValue(30)> _
    Public Property CmbEraWidth() As Integer
        Get
            Return m_CmbEraWidth
        End Get
        Set(ByVal Value As Integer)
            m_CmbEraWidth = Value
            SetControlSize()
        End Set
    End Property

    <Category("Jalnorex"), _
    Description("年月日欄の幅を設定、取得します。"), _
    DefaultValue(20)> _
    Public Property CmbNumWidth() As Integer
        Get
            Return m_CmbNumWidth
        End Get
        Set(ByVal Value As Integer)
            m_CmbNumWidth = Value
            SetControlSize()
        End Set
    End Property

    <Category("Jalnorex"), _
    Description("年月日のフォントサイズを設定、取得します。"), _
    DefaultValue(6)> _
    Public Property LblFontSize() As Integer
        Get
            Return m_LblFontSize
        End Get
        Set(ByVal Value As Integer)
            ' Every relayout builds new label fonts from this size, keeping each label's font
            ' family.
            m_LblFontSize = Value
            SetControlSize()
        End Set
    End Property
    <Category("Jalnorex"), _
    Description("初期状態で元号を表示し、日付エラーチェックの対象外とするかを設定、取得します。"), _
    DefaultValue(False)> _
    Public Property EraSetting() As Boolean
        Get
            Return m_EraSetting
        End Get
        Set(ByVal Value As Boolean)
            ' Read only in Load, the Value setter and ErrorCheck. Changing it after Load does not
            ' pre-fill the era.
            m_EraSetting = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the control is not placed on a FormBase.
    ''' </summary>
    Private ReadOnly Property ParentFormBase() As FormBase
        Get
            If Me.ParentForm IsNot Nothing Then
                Return TryCast(Me.ParentForm, FormBase)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Nothing without a FormBase parent. EraJigyoNendo then falls back to Nothing as well.
    ''' </summary>
    Private ReadOnly Property UserContext() As UserContextData
        Get
            If ParentFormBase IsNot Nothing Then
                Return ParentFormBase.UserContext
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gives Nothing (Date.MinValue) when there is no user context or when DefaultEra is Latest,
    ''' since no Case matches Latest. Load treats Nothing as "use the latest era".
    ''' </summary>
    Private ReadOnly Property EraJigyoNendo() As Date
        Get
            If Me.UserContext Is Nothing Then
                Return Nothing
            End If
            Dim JigyoNendo As Date = Nothing
            Select Case DefaultEra
                Case DefaultEraSetting.FromJigyoNendo
                    JigyoNendo = Me.UserContext.Komonsaki.FromJigyoNendo
                Case DefaultEraSetting.ToJigyoNendo
                    JigyoNendo = Me.UserContext.Komonsaki.ToJigyoNendo
            End Select
            Return JigyoNendo
        End Get
    End Property

    ''' <summary>
    ''' Left uninitialised, so it is 0, the first enum member FromJigyoNendo, which matches the
    ''' DefaultValue attribute below.
    ''' </summary>
    Private _DefaultEra As DefaultEraSetting

    <Category("Jalnorex"), _
     Description("初期表示する元号を選択します。このプロパティはEraSettingがTrueの場合だけ有効です。"), _
     DefaultValue(DefaultEraSetting.FromJigyoNendo)> _
    Public Property DefaultEra() As DefaultEraSetting
        Get
            Return _DefaultEra
        End Get
        Set(ByVal value As DefaultEraSetting)
            _DefaultEra = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing offers every era. Otherwise SetDropDownList and cmbEra_KeyPress keep era i only if
    ''' it is the last era or the next era starts after this date. For example, if the date falls
    ''' inside era k, eras k to the last are offered and the earlier ones are dropped.
    ''' </summary>
    Private _EraRangeDate As Date

    <Category("Jalnorex"), _
     Description("元号欄に指定した日付以降の元号を設定します。指定していない場合は、すべての元号を設定します。")> _
    Public Property EraRangeDate() As Date
        Get
            Return _EraRangeDate
        End Get
        Set(ByVal value As Date)
            _EraRangeDate = value
        End Set
    End Property

    ''' <summary>
    ''' The getters return the combo's Visible, which in WinForms also reads False while the control
    ''' or one of its parents is hidden.
    ''' </summary>
    <Category("Jalnorex")> _
    <DefaultValue(True)> _
    Public Property VisibleEra() As Boolean
        Get
            Return cmbEra.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Showing or hiding a part relayouts, so hidden parts collapse to zero width and
            ' button, combo and label visibility stay in step.
            cmbEra.Visible = Value
            SetControlVisible()
        End Set
    End Property

    <Category("Jalnorex")> _
    <DefaultValue(True)> _
    Public Property VisibleYear() As Boolean
        Get
            Return cmbYear.Visible
        End Get
        Set(ByVal Value As Boolean)
            cmbYear.Visible = Value
            SetControlVisible()
        End Set
    End Property

    <Category("Jalnorex")> _
    <DefaultValue(True)> _
    Public Property VisibleMonth() As Boolean
        Get
            Return cmbMonth.Visible
        End Get
        Set(ByVal Value As Boolean)
            cmbMonth.Visible = Value
            SetControlVisible()
        End Set
    End Property

    <Category("Jalnorex")> _
    <DefaultValue(True)> _
    Public Property VisibleDay() As Boolean
        Get
            Return cmbDay.Visible
        End Get
        Set(ByVal Value As Boolean)
            cmbDay.Visible = Value
            SetControlVisible()
        End Set
    End Property

    ''' <summary>
    ''' Used only by SetValue, on Enter and after Value is cleared, to fill hidden parts.
    ''' </summary>
    <Category("Jalnorex")> _
    Public Property DefaultValue() As Date
        Get
            Return m_DefaultValue
        End Get
        Set(ByVal Value As Date)
            m_DefaultValue = Value
        End Set
    End Property

    ''' <summary>
    ''' 日付エラーチェックで元号のスペースを許可するかを表すプロパティです。False:許可しない、True:許可する
    ''' </summary>
    ''' <value>boolean</value>
    ''' <returns>boolean</returns>
    <Category("Jalnorex")> _
    <DefaultValue(False)> _
    Public Property SpaceEra() As Boolean
        Get
            ' The Space flags are read only by ErrorCheck's blank-part checks. A blank part passes
            ' when its flag is True.
            Return m_SpaceEra
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceEra = Value
        End Set
    End Property
    '''<summary>
    '''日付エラーチェックで年のスペースを許可するかを表すプロパティです。Falseの場合、スペースを許可しない
    '''</summary>
    <Category("Jalnorex")> _
    <DefaultValue(False)> _
    Public Property SpaceYear() As Boolean
        Get
            Return m_SpaceYear
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceYear = Value
        End Set
    End Property
    '''<summary>
    '''日付エラーチェックで月のスペースを許可するかを表すプロパティです。Falseの場合、スペースを許可しない
    '''</summary>
    <Category("Jalnorex")> _
    <DefaultValue(False)> _
    Public Property SpaceMonth() As Boolean
        Get
            Return m_SpaceMonth
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceMonth = Value
        End Set
    End Property

    '''<summary>
    '''日付エラーチェックで日のスペースを許可するかを表すプロパティです。Falseの場合、スペースを許可しない
    '''</summary>
    <Category("Jalnorex")> _
    <DefaultValue(False)> _
    Public Property SpaceDay() As Boolean
        Get
            Return m_SpaceDay
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceDay = Value
        End Set
    End Property
#Region "イベント"
    ''' <summary>
    ''' Groups one date part's combo, label, button and width weight so SetControlSize can size the
    ''' four parts in one loop. The era has no label.
    ''' </summary>
    Private Structure DateObject
        Public partFlg As EnumSetDatePart
        Public cmbObj As JalnorexComboEditorForUserControl
        Public lblObj As JalnorexLabel
        Public btnObj As JalnorexButton
        Public cmbWidth As Integer
    End Structure
    Private m_SpaceEra As Boolean = False
    Private m_SpaceYear As Boolean = False
    Private m_SpaceMonth As Boolean = False
    Private m_SpaceDay As Boolean = False

    '''<summary>
    '''ロード時の処理を行います
    '''</summary>
    Private Sub JalnorexDateTimeEditor2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' InitComboContorl runs before the drop-down widths are set. Each list is made as wide as
        ' its combo plus its button.
        Me.InitComboContorl()
        Me.cmbEra.DropDownWidth = Me.cmbEra.Width + Me.btnEra.Width
        Me.cmbYear.DropDownWidth = Me.cmbYear.Width + Me.btnYear.Width
        Me.cmbMonth.DropDownWidth = Me.cmbMonth.Width + Me.btnMonth.Width
        Me.cmbDay.DropDownWidth = Me.cmbDay.Width + Me.btnDay.Width
        ' With EraSetting, the era is pre-filled. Latest, or a missing date from EraJigyoNendo,
        ' takes the last entry of DateUtil's collection. Otherwise it takes the era of the
        ' FromJigyoNendo or ToJigyoNendo date.
        If m_EraSetting Then
            If (DefaultEra = DefaultEraSetting.Latest) OrElse Me.EraJigyoNendo.Equals(Nothing) Then
                Me.cmbEra.Text = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1).Name
            Else
                Me.cmbEra.Text = m_ObjDateUtil.ToJapaneseEra(Me.EraJigyoNendo).Era
            End If
        End If
    End Sub

    ''' <summary>
    ''' Visibility is saved first and restored afterwards, so each combo's drop-down is opened and
    ''' closed once while all four are hidden, and the designer-set visibility is kept.
    ''' </summary>
    Private Sub InitComboContorl()
        Dim dayvisible As Boolean
        Dim eravisible As Boolean = Me.cmbEra.Visible
        Dim yearvisible As Boolean = Me.cmbYear.Visible
        Dim monthvisible As Boolean = Me.cmbMonth.Visible
        dayvisible = Me.cmbDay.Visible
        Me.cmbEra.Visible = False
        Me.cmbYear.Visible = False
        Me.cmbMonth.Visible = False
        Me.cmbDay.Visible = False
        Me.cmbEra.DroppedDown = True
        Me.cmbEra.DroppedDown = False
        Me.cmbYear.DroppedDown = True
        Me.cmbYear.DroppedDown = False
        Me.cmbMonth.DroppedDown = True
        Me.cmbMonth.DroppedDown = False
        Me.cmbDay.DroppedDown = True
        Me.cmbDay.DroppedDown = False
        Me.cmbEra.Visible = eravisible
        Me.cmbYear.Visible = yearvisible
        Me.cmbMonth.Visible = monthvisible
        Me.cmbDay.Visible = dayvisible
    End Sub

    '''<summary>
    '''元号のボタンクリック時の処理を行います
    '''</summary>
    Private Sub btnEra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEra.Click
        ' Focus comes first so that, when focus moves here from elsewhere, cmbEra_Enter fills the
        ' list before it opens. The toggle lets a second click close it. The other three buttons
        ' work the same way.
        Me.cmbEra.Focus()
        Me.cmbEra.DroppedDown = Not Me.cmbEra.DroppedDown
    End Sub

    '''<summary>
    '''年のボタンクリック時の処理を行います
    '''</summary>
    Private Sub btnYear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYear.Click
        Me.cmbYear.Focus()
        Me.cmbYear.DroppedDown = Not Me.cmbYear.DroppedDown
    End Sub

    '''<summary>
    '''月のボタンクリック時の処理を行います
    '''</summary>
    Private Sub btnMonth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMonth.Click
        Me.cmbMonth.Focus()
        Me.cmbMonth.DroppedDown = Not Me.cmbMonth.DroppedDown
    End Sub

    '''<summary>
    '''日のボタンクリック時の処理を行います
    '''</summary>
    Private Sub btnDay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDay.Click
        Me.cmbDay.Focus()
        Me.cmbDay.DroppedDown = Not Me.cmbDay.DroppedDown

    End Sub

    '''<summary>
    '''元号コンボボックスへ移ったときの処理を行います
    '''</summary>
    Private Sub cmbEra_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEra.Enter
        ' Each Enter handler rebuilds only the entered part's list from the parts to its left.
        Me.SetDropDownList(EnumSetDatePart.Era)
    End Sub

    '''<summary>
    '''年コンボボックスへ移ったときの処理を行います
    '''</summary>
    Private Sub cmbYear_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbYear.Enter
        Me.SetDropDownList(EnumSetDatePart.Year)
    End Sub

    '''<summary>
    '''月コンボボックスへ移ったときの処理を行います
    '''</summary>
    Private Sub cmbMonth_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMonth.Enter
        Me.SetDropDownList(EnumSetDatePart.Month)
    End Sub

    '''<summary>
    '''日コンボボックスへ移ったときの処理を行います
    '''</summary>
    Private Sub cmbDay_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDay.Enter
        Me.SetDropDownList(EnumSetDatePart.Day)
    End Sub

    '''<summary>
    '''選択された日付の範囲によりドロップダウンリストを設定します
    '''</summary>
    Private Sub SetDropDownList(ByVal SetDatePart As EnumSetDatePart)
        Me.cmbEra.Items.Clear()
        Me.cmbYear.Items.Clear()
        Me.cmbMonth.Items.Clear()
        Me.cmbDay.Items.Clear()
        Dim Range As DateUtil.ValueRange
        Dim i As Integer
        If SetDatePart = EnumSetDatePart.Era Then
            For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                ' Keeps the last era always, and any earlier era whose successor starts after
                ' EraRangeDate. With no EraRangeDate, every era is kept.
                If EraRangeDate.Equals(Nothing) OrElse i = m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1 OrElse EraRangeDate < m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i + 1).StartDate Then
                    Me.cmbEra.Items.Add(m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Name)
                End If
            Next
        Else
            Select Case SetDatePart
                Case EnumSetDatePart.Year
                    ' A blank era leaves the year list empty. The lists below likewise stay empty
                    ' until every part to their left has text, and Range.Min to Range.Max is added
                    ' inclusive.
                    If Me.cmbEra.Text <> "" Then
                        Range = m_ObjDateUtil.GetYearRange(Me.cmbEra.Text)
                        For i = Range.Min To Range.Max
                            Me.cmbYear.Items.Add(i)
                        Next
                    End If
                Case EnumSetDatePart.Month
                    If Not (Me.cmbEra.Text = "") And Not (Me.cmbYear.Text = "") Then
                        Range = m_ObjDateUtil.GetMonthRange(Me.cmbEra.Text, NullReplace.NInt(Me.cmbYear.Text))
                        For i = Range.Min To Range.Max
                            Me.cmbMonth.Items.Add(i)
                        Next
                    End If
                Case EnumSetDatePart.Day
                    If Not (Me.cmbEra.Text = "") And Not (Me.cmbYear.Text = "") And Not (Me.cmbMonth.Text = "") Then
                        Range = m_ObjDateUtil.GetDayRange(Me.cmbEra.Text, NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))
                        For i = Range.Min To Range.Max
                            Me.cmbDay.Items.Add(i)
                        Next
                    End If
            End Select
        End If
    End Sub


    '''<summary>
    '''元号コンボボックスにテキストを入力したときの処理を行います
    '''</summary>
    Private Sub cmbEra_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cmbEra.KeyPress
        ' The ReadOnly of cmbYear gates typing in all four combos, here and in each TextChanging
        ' handler.
        If Me.cmbYear.ReadOnly Then
            e.Handled = True

            Return
        End If
        Dim i As Integer
        For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            Dim JE As DateUtil.JapaneseEraInfo = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i)
            If (CStr(e.KeyChar) = CStr(JE.EraNumber)) Or (Char.ToUpper(e.KeyChar) = Char.ToUpper(JE.Symbol)) Then
                If EraRangeDate.Equals(Nothing) OrElse i = m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1 OrElse EraRangeDate < m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i + 1).StartDate Then
                    Me.cmbEra.Text = JE.Name
                End If
                ' A matching key is swallowed even when EraRangeDate filters that era out, so the
                ' era text stays unchanged.
                e.Handled = True
                Exit For
            End If
        Next
    End Sub

    '''<summary>
    '''年コンボボックスのテキスト変化時の処理を行います
    '''</summary>
    Private Sub cmbYear_TextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs) Handles cmbYear.TextChanging
        If Me.cmbYear.ReadOnly Then
            e.Cancel = True
            Return
        End If
        If Not e.Result = "" Then
            If Not IsNumeric(e.Result) Then
                e.Cancel = True
            Else
                If (Me.cmbEra.Text = "") Then
                    e.Cancel = True
                Else
                    Dim Range As DateUtil.ValueRange = m_ObjDateUtil.GetYearRange(Me.cmbEra.Text)
                    ' Start from refused and accept only if some year in range begins with the
                    ' typed text. For example, with range 1 to 31, "3" passes (3, 30, 31), "32" is
                    ' refused and "0" is refused.
                    e.Cancel = True
                    Dim i As Integer
                    For i = Range.Min To Range.Max
                        If CStr(i).StartsWith(e.Result) Then
                            e.Cancel = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    '''<summary>
    '''月コンボボックスのテキスト変化時の処理を行います
    '''</summary>
    Private Sub cmbMonth_TextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs) Handles cmbMonth.TextChanging
        If Me.cmbYear.ReadOnly Then
            e.Cancel = True
            Return
        End If
        If Not e.Result = "" Then
            If Not IsNumeric(e.Result) Then
                e.Cancel = True
            Else
                If (Me.cmbEra.Text = "") Or (Me.cmbYear.Text = "") Then
                    e.Cancel = True
                Else
                    Dim Range As DateUtil.ValueRange = m_ObjDateUtil.GetMonthRange(Me.cmbEra.Text, NullReplace.NInt(Me.cmbYear.Text))
                    e.Cancel = True
                    Dim i As Integer
                    For i = Range.Min To Range.Max
                        If CStr(i).StartsWith(e.Result) Then
                            e.Cancel = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    '''<summary>
    '''日コンボボックスのテキスト変化時の処理を行います
    '''</summary>
    Private Sub cmbDay_TextChanging(ByVal sender As Object, ByVal e As TextChangingEventArgs) Handles cmbDay.TextChanging
        If Me.cmbYear.ReadOnly Then
            e.Cancel = True
            Return
        End If
        If Not e.Result = "" Then
            If Not IsNumeric(e.Result) Then
                e.Cancel = True
            Else
                If (Me.cmbEra.Text = "") Or (Me.cmbYear.Text = "") Or (Me.cmbMonth.Text = "") Then
                    e.Cancel = True
                Else
                    Dim Range As DateUtil.ValueRange = m_ObjDateUtil.GetDayRange(Me.cmbEra.Text, NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))
                    e.Cancel = True
                    Dim i As Integer
                    For i = Range.Min To Range.Max
                        If CStr(i).StartsWith(e.Result) Then
                            e.Cancel = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    '''<summary>
    '''JalnorexDateTimeEditor2に移った時の処理を行います
    '''</summary>
    Private Sub JalnorexDateTimeEditor2_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Enter
        ' Runs each time the control gains focus, so hidden parts pick up DefaultValue before the
        ' user types.
        SetValue()
    End Sub
    '''<summary>
    '''DefaultValueを設定します
    '''</summary>
    Private Sub SetValue()
        If m_DefaultValue = Nothing Then
            Return
        End If
        Dim CmbArray() As JalnorexComboEditor = New JalnorexComboEditor() {cmbEra, cmbYear, cmbMonth, cmbDay}
        Dim flg As Boolean = False
        For Each cmb As JalnorexComboEditor In CmbArray
            If cmb.Visible Then
                flg = True
            ElseIf (Not cmb.Visible) And Not (cmb.Text = "") Then
                flg = False
                Exit For
            End If
        Next
        If Not flg Then
            Return
        End If

        ' Only hidden parts are written; visible parts are left for the user.
        Dim JE As JapaneseEra = m_ObjDateUtil.ToJapaneseEra(Me.DefaultValue)
        If Not Me.cmbEra.Visible Then
            Me.cmbEra.Text = JE.Era
        End If
        If Not Me.cmbYear.Visible Then
            Me.cmbYear.Text = JE.Year.ToString
        End If
        If Not Me.cmbMonth.Visible Then
            Me.cmbMonth.Text = JE.Month.ToString
        End If
        If Not Me.cmbDay.Visible Then
            Me.cmbDay.Text = JE.Day.ToString
        End If
    End Sub

    '''<summary>
    '''この
    '''JalnorexDateTimeEditor2から抜けるときの処理を行います
    '''</summary>
    Private Sub JalnorexDateTimeEditor2_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        ' isLeave=True skips the leading AdjustDate. The result is discarded, but a failing check
        ' moves focus back to the offending combo.
        ErrorCheck(True)
    End Sub

    ''' <summary>
    ''' 日付エラーチェックを行います
    ''' </summary>
    Public Function ErrorCheck() As Boolean
        ' The public form adjusts first, so callers get clamped parts before validation.
        Return ErrorCheck(False)
    End Function


    Private Function ErrorCheck(ByVal isLeave As Boolean) As Boolean
        If Not isLeave Then
            AdjustDate()
        End If
        ' Old error marks are removed before a new check, so at most the one part found below is
        ' marked.
        Me.cmbEra.ClearError()
        Me.cmbYear.ClearError()
        Me.cmbMonth.ClearError()
        Me.cmbDay.ClearError()

        Dim CmbArray() As JalnorexComboEditor = New JalnorexComboEditor() {cmbEra, cmbYear, cmbMonth, cmbDay}
        Dim flg As Boolean = True
        Dim i As Integer
        Dim startIndex As Integer
        ' Under EraSetting the era is pre-filled, so it is skipped when deciding whether anything
        ' was entered.
        If m_EraSetting Then
            startIndex = 1
        Else
            startIndex = 0
        End If
        ' If every visible part from startIndex on is blank, nothing was entered and the check
        ' passes at once.
        For i = startIndex To CmbArray.Length - 1
            Dim cmb As JalnorexComboEditor = CmbArray(i)
            If cmb.Visible And Not (cmb.Text = "") Then
                flg = False
            End If
        Next
        If flg Then
            Return True
        End If
        flg = False
        ' flg ends True only when no visible combo is blank and at least one combo is hidden.
        For Each cmb As JalnorexComboEditor In CmbArray
            If Not cmb.Visible Then
                flg = True
            ElseIf cmb.Visible And cmb.Text = "" Then
                flg = False
                Exit For
            End If
        Next
        If flg Then
            'エラーする項目がなく、隠れている項目を計算できる状態なので計算を行う
            AdjustDate()
        End If
        ' All four blank passes. After that, the checks below look at every combo regardless of
        ' visibility.
        If Me.cmbEra.Text = "" And Me.cmbYear.Text = "" And Me.cmbMonth.Text = "" And Me.cmbDay.Text = "" Then
            Return True
        End If
        ' Parts are checked from era to day. The first blank one whose Space flag is False is
        ' marked, focused and given its tip, and the check stops there.
        If Me.cmbEra.Text = "" And (Not m_SpaceEra) Then
            Me.cmbEra.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbEra.Focus()
            Me.cmbEra.ShowTip()
            Return False
        End If
        If Me.cmbYear.Text = "" And (Not m_SpaceYear) Then
            Me.cmbYear.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbYear.Focus()
            Me.cmbYear.ShowTip()
            Return False
        End If

        If Me.cmbMonth.Text = "" And (Not m_SpaceMonth) Then
            Me.cmbMonth.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbMonth.Focus()
            Me.cmbMonth.ShowTip()
            Return False
        End If

        If Me.cmbDay.Text = "" And (Not m_SpaceDay) Then
            Me.cmbDay.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbDay.Focus()
            Me.cmbDay.ShowTip()
            Return False
        End If
        Return True
    End Function

    '''<summary>
    '''コンボボックスから抜けるときの処理を行います
    '''</summary>
    Private Sub cmb_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEra.Leave, cmbYear.Leave, cmbMonth.Leave, cmbDay.Leave
        ' Every combo's Leave clamps the parts, so a value typed as a prefix is normalised once
        ' focus moves on.
        AdjustDate()
    End Sub
    '''<summary>
    '''入力の整合の調整を行います
    '''</summary>
    Private Sub AdjustDate()
        '元号が指定されていなければ処理を終了する
        If Me.cmbEra.Text = "" Then
            Return
        End If
        ' The era text must exactly match a name in DateUtil's collection. Otherwise it is cleared
        ' and nothing else is adjusted.
        Dim flg As Boolean = False
        Dim i As Integer
        For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            If Me.cmbEra.Text = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Name Then
                flg = True
                Exit For
            End If
        Next
        If Not flg Then
            Me.cmbEra.Text = ""
            Return
        End If
        If Me.cmbYear.Text = "" Then
            Return
        End If
        ' Clamping goes from year down to day and stops at the first blank part. Each range uses
        ' the already clamped parts above it. For example, if GetDayRange gives a maximum of 30, a
        ' day of "31" becomes "30", and a day below the minimum becomes the minimum.
        Dim Range As DateUtil.ValueRange = m_ObjDateUtil.GetYearRange(Me.cmbEra.Text)
        If NullReplace.NInt(Me.cmbYear.Text) > Range.Max Then
            Me.cmbYear.Text = Range.Max.ToString()
        ElseIf NullReplace.NInt(Me.cmbYear.Text) < Range.Min Then
            Me.cmbYear.Text = Range.Min.ToString()
        End If


        If Me.cmbMonth.Text = "" Then
            Return
        End If

        Range = m_ObjDateUtil.GetMonthRange(Me.cmbEra.Text, NullReplace.NInt(Me.cmbYear.Text))
        If NullReplace.NInt(Me.cmbMonth.Text) > Range.Max Then
            Me.cmbMonth.Text = Range.Max.ToString
        ElseIf NullReplace.NInt(Me.cmbMonth.Text) < Range.Min Then
            Me.cmbMonth.Text = Range.Min.ToString
        End If


        If Me.cmbDay.Text = "" Then
            Return
        End If
        Range = m_ObjDateUtil.GetDayRange(Me.cmbEra.Text, NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))
        If NullReplace.NInt(Me.cmbDay.Text) > Range.Max Then
            Me.cmbDay.Text = Range.Max.ToString
        ElseIf NullReplace.NInt(Me.cmbDay.Text) < Range.Min Then
            Me.cmbDay.Text = Range.Min.ToString
        End If
    End Sub

    '''<summary>
    '''エラーをセットします
    '''</summary>
    Public Sub SetError()
        Me.cmbEra.SetError()
        Me.cmbYear.SetError()
        Me.cmbMonth.SetError()
        Me.cmbDay.SetError()
    End Sub

    '''<summary>
    '''エラーをクリアします
    '''</summary>
    Public Sub ClearError()
        Me.cmbEra.ClearError()
        Me.cmbYear.ClearError()
        Me.cmbMonth.ClearError()
        Me.cmbDay.ClearError()
    End Sub

    '''<summary>
    '''ユーザーコントロールの大きさ変化時の処理を行います
    '''</summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' The layout is done before the base call raises Resize, so Resize handlers see the new
        ' sizes.
        SetControlSize()
        MyBase.OnResize(e)
    End Sub

    '''<summary>
    '''コントロールの表示状態変化時の処理を行います
    '''</summary>
    Private Sub SetControlVisible()
        ' A visibility change needs only a new size split, because hidden parts get zero width.
        SetControlSize()
    End Sub
    Private Sub CheckVisibleFormat(ByVal PartVisible As Boolean, ByRef FlgVisible As Boolean, ByRef FlgVisibleEnd As Boolean)
        If PartVisible Then
            If FlgVisibleEnd Then
                Throw New Pap05ArgumentException("日付コントロールの表示形式が不正です。")
            Else
                FlgVisible = True
            End If
        Else
            If FlgVisible Then
                FlgVisibleEnd = True
            End If
        End If
    End Sub
    '''<summary>
    '''コントロールの大きさを設定します
    '''</summary>
    Private Sub SetControlSize()
        ' With AutoSize, combos and the era button take the full height. The year, month and day
        ' buttons take two thirds, at least MinimumButtonHeight, and the labels fill the rest plus
        ' 2. For example, at height 24 the buttons are 16 high and the labels 10, overlapping the
        ' buttons by 2.
        Dim DateArray(3) As DateObject

        If m_AutoSize Then
            Me.cmbEra.Height = Me.Height
            Me.cmbYear.Height = Me.Height
            Me.cmbMonth.Height = Me.Height
            Me.cmbDay.Height = Me.Height
            Me.btnEra.Height = Me.Height
            If CInt(Me.Height * 2 / 3) <= MinimumButtonHeight Then
                Me.btnYear.Height = MinimumButtonHeight
                Me.btnMonth.Height = MinimumButtonHeight
                Me.btnDay.Height = MinimumButtonHeight
            Else
                Me.btnYear.Height = CInt(Me.Height * 2 / 3)
                Me.btnMonth.Height = CInt(Me.Height * 2 / 3)
                Me.btnDay.Height = CInt(Me.Height * 2 / 3)
            End If
            Me.lblYear.Height = Me.Height - Me.btnYear.Height + 2
            Me.lblMonth.Height = Me.Height - Me.btnMonth.Height + 2
            Me.lblDay.Height = Me.Height - Me.btnDay.Height + 2
            Me.lblYear.Font = New Font(Me.lblYear.Font.FontFamily, m_LblFontSize)
            Me.lblMonth.Font = New Font(Me.lblMonth.Font.FontFamily, m_LblFontSize)
            Me.lblDay.Font = New Font(Me.lblDay.Font.FontFamily, m_LblFontSize)
            Dim ComboWidth As Integer = Me.Width
            Dim AllWidth As Integer = 0
            DateArray(0).partFlg = EnumSetDatePart.Era
            DateArray(0).cmbObj = Me.cmbEra
            DateArray(0).lblObj = Nothing
            DateArray(0).btnObj = Me.btnEra
            DateArray(0).cmbWidth = Me.m_CmbEraWidth
            DateArray(1).partFlg = EnumSetDatePart.Year
            DateArray(1).cmbObj = Me.cmbYear
            DateArray(1).lblObj = Me.lblYear
            DateArray(1).btnObj = Me.btnYear
            DateArray(1).cmbWidth = Me.m_CmbNumWidth
            DateArray(2).partFlg = EnumSetDatePart.Month
            DateArray(2).cmbObj = Me.cmbMonth
            DateArray(2).lblObj = Me.lblMonth
            DateArray(2).btnObj = Me.btnMonth
            DateArray(2).cmbWidth = Me.m_CmbNumWidth
            DateArray(3).partFlg = EnumSetDatePart.Day
            DateArray(3).cmbObj = Me.cmbDay
            DateArray(3).lblObj = Me.lblDay
            DateArray(3).btnObj = Me.btnDay
            DateArray(3).cmbWidth = Me.m_CmbNumWidth
            Dim i As Integer
            Dim flg As Integer = 0
            For i = 0 To DateArray.Length - 1
                ' flg is 1 for a visible part and 0 for a hidden one, so a hidden part's button,
                ' label and weight all drop to nothing.
                flg = CInt(IIf(DateArray(i).cmbObj.Visible, 1, 0))
                DateArray(i).btnObj.Visible = DateArray(i).cmbObj.Visible
                DateArray(i).btnObj.Width = flg * m_ButtonWidth
                If DateArray(i).lblObj IsNot Nothing Then
                    DateArray(i).lblObj.Visible = DateArray(i).cmbObj.Visible
                    DateArray(i).lblObj.Width = flg * m_ButtonWidth
                End If
                ' ComboWidth ends as the control width minus one button width per visible part,
                ' and AllWidth as the sum of the visible weights.
                ComboWidth = ComboWidth - (flg * m_ButtonWidth)
                AllWidth = AllWidth + (flg * DateArray(i).cmbWidth)
            Next
            ' Buttons wider than the control would leave a negative width, so it is floored at 0.
            If ComboWidth < 0 Then
                ComboWidth = 0
            End If
            ' Space is split by weight. For example, at width 200 with all four parts visible,
            ' ButtonWidth 20 and the default weights: ComboWidth=120 and AllWidth=90, so era gets
            ' 40 and the others CInt(26.67)=27 each. Rounding can overshoot by a pixel. Division
            ' happens only for visible combos, so AllWidth=0 is never divided by.
            For i = 0 To DateArray.Length - 1
                If DateArray(i).cmbObj.Visible Then
                    DateArray(i).cmbObj.Width = CInt(ComboWidth * DateArray(i).cmbWidth / AllWidth)
                Else
                    DateArray(i).cmbObj.Width = 0
                End If
            Next
            ' Positions depend on the widths just set, so this must follow the size pass.
            SetControlPosition()
        End If

    End Sub

    ''' <summary>
    ''' Combos and labels sit at the top and buttons at the bottom. Parts are placed left to right
    ''' as combo then button, and each label shares its button's Left, sitting above it. Zero-width
    ''' hidden parts leave no gaps. Public, so it can be rerun with the current sizes without a
    ''' resize.
    ''' </summary>
    Public Sub SetControlPosition()
        Me.cmbEra.Top = 0
        Me.cmbYear.Top = 0
        Me.cmbMonth.Top = 0
        Me.cmbDay.Top = 0
        Me.lblYear.Top = 0
        Me.lblMonth.Top = 0
        Me.lblDay.Top = 0
        Me.btnEra.Top = Me.Height - Me.btnEra.Height
        Me.btnYear.Top = Me.Height - Me.btnYear.Height
        Me.btnMonth.Top = Me.Height - Me.btnMonth.Height
        Me.btnDay.Top = Me.Height - Me.btnDay.Height

        Dim lft As Integer = 0
        Me.cmbEra.Left = lft
        lft = lft + Me.cmbEra.Width
        Me.btnEra.Left = lft
        lft = lft + Me.btnEra.Width
        Me.cmbYear.Left = lft
        lft = lft + Me.cmbYear.Width
        Me.btnYear.Left = lft
        Me.lblYear.Left = lft
        lft = lft + Me.btnYear.Width
        Me.cmbMonth.Left = lft
        lft = lft + Me.cmbMonth.Width
        Me.btnMonth.Left = lft
        Me.lblMonth.Left = lft
        lft = lft + Me.btnMonth.Width
        Me.cmbDay.Left = lft
        lft = lft + Me.cmbDay.Width
        Me.btnDay.Left = lft
        Me.lblDay.Left = lft
        lft = lft + Me.btnDay.Width

    End Sub
#End Region

#Region "列挙"
    ''' <summary>
    ''' Tells SetDropDownList which combo's list to rebuild.
    ''' </summary>
    Enum EnumSetDatePart
        ''' <summary>
        ''' 元号
        ''' </summary>
        Era
        ''' <summary>
        ''' 年
        ''' </summary>
        Year
        ''' <summary>
        ''' 月
        ''' </summary>
        Month
        ''' <summary>
        ''' 日
        ''' </summary>
        Day
    End Enum
#End Region

#Region "デフォルトの元号設定"

    ''' <summary>
    ''' Chosen by DefaultEra for the Load-time pre-fill under EraSetting. The first two read dates
    ''' from UserContext.Komonsaki; Latest takes the last era in DateUtil's collection.
    ''' </summary>
    Public Enum DefaultEraSetting
        ''' <summary>
        ''' 事業年度開始年度の元号
        ''' </summary>
        FromJigyoNendo
        ''' <summary>
        ''' 事業年度修了年度の元号
        ''' </summary>
        ToJigyoNendo
        ''' <summary>
        ''' 最も新しい元号
        ''' </summary>
        Latest
    End Enum

#End Region
#Region "ヘルプ"

    ''' <summary>
    ''' Resets the cursor only while item help mode is active.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If Not HelpController.Instance.IsItemHelp Then
            Return
        End If
        Me.ResetCursor()
    End Sub
    ''' <summary>
    ''' Sets the help cursor only when item help mode is not already active.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp Then
            Return
        End If
        Me.Cursor = Cursors.Arrow
        Me.Cursor = Cursors.Help
    End Sub


    ''' <summary>
    ''' Holds whatever SetHelpControl stored; GetHelpControl returns Nothing until it has been set.
    ''' </summary>
    Dim m_HelpControl As Control
    ''' <summary>
    ''' In item help mode a click shows this control's help, and the base handler, which raises
    ''' MouseDown, is not called.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Private Sub RaiseKeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs) Handles cmbEra.KeyExit, cmbYear.KeyExit, cmbMonth.KeyExit, cmbDay.KeyExit
        Dim LstCmb As JalnorexComboEditor
        Dim CmbArray() As JalnorexComboEditor
        Dim FstCmb As JalnorexComboEditor = Nothing
        LstCmb = Nothing
        CmbArray = New JalnorexComboEditor() {cmbEra, cmbYear, cmbMonth, cmbDay}
        ' FstCmb is the first visible combo. LstCmb is the visible combo just before the first
        ' hidden one after it. For example, with era hidden, year and month visible and day
        ' hidden: FstCmb=cmbYear and LstCmb=cmbMonth.
        For i As Integer = 0 To CmbArray.Length - 1
            If (FstCmb Is Nothing) And CmbArray(i).Visible Then
                FstCmb = CmbArray(i)
            ElseIf (Not FstCmb Is Nothing) And (LstCmb Is Nothing) And Not CmbArray(i).Visible And i > 0 Then
                LstCmb = CmbArray(i - 1)
            End If
        Next

        ' With no hidden combo after the first visible one, the last combo is cmbDay.
        If LstCmb Is Nothing Then
            LstCmb = Me.cmbDay
        End If

        ' And binds tighter than Or, so this reads as (first combo with ExitKeys value 4) Or (last
        ' combo with ExitKeys value 3). Other exits between parts are not forwarded to KeyExit.
        If (sender Is FstCmb) And (e.Key = CType(4, GrapeCity.Win.Input.ExitKeys)) Or (sender Is LstCmb) And (e.Key = CType(3, GrapeCity.Win.Input.ExitKeys)) Then
            RaiseEvent KeyExit(sender, e)
        End If
    End Sub


    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub
#End Region

#Region "デザイン用Class"
    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner
        ''' <summary>
        ''' DBValue is removed from the designer's property set before the base filtering runs.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)

            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub
    End Class
#End Region

End Class
