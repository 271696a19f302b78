' Edits a date as four combo editors for era, year, month and day, each with a drop-down button,
' plus a small label above the button for year, month and day. The TextChanging handlers accept
' only text that is the start of a number in the range DateUtil gives for the fields to its left.
' AdjustDate clamps year, then month, then day into those ranges whenever a field is left or Value
' is read. Value and DBValue convert between a Date and the four texts through DateUtil's
' ToJapaneseEra and ToChristianEra. ErrorCheck reports the first required field left empty, and
' SetValue fills hidden fields from DefaultValue. SetControlSize and SetControlPosition redo the
' layout on resize and on any width or visibility change.
#Region " Imports "
Imports Jalnorex.Pap05.Framework.Library
Imports System.ComponentModel
#End Region

''' <summary>
''' The Designer attribute links the nested Design class, which hides DBValue from the designer's
''' property grid.
''' </summary>
<Global.Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("10.0.0"), Global.System.ComponentModel.Designer(GetType(Jalnorex.Pap05.Framework.UI.JalnorexDateTimeEditor3.Design))> _
Public Class JalnorexDateTimeEditor3
    Implements IJalnorexHelpControl

#Region " Friend Declaration "

    ''' <summary>フォーム上に共通に存在するデータを取得するためのインターフェースです</summary>
    Private ReadOnly Property ParentFormBase() As FormBase
        Get
            ' Any other form type gives Nothing.
            If Not Me.ParentForm Is Nothing Then Return TryCast(Me.ParentForm, FormBase)
            ' Also reached when the control has no parent form yet, for example before it is added
            ' to one; UserContext and EraJigyoNendo then yield Nothing in turn.
            Return Nothing
        End Get
    End Property

    ''' <summary>ログインしているユーザーの情報です。</summary>
    Private ReadOnly Property UserContext() As Framework.Data.UserContextData
        Get
            ' Passes on the login data only while the parent form is a FormBase; with any other
            ' form this is Nothing.
            If Not ParentFormBase Is Nothing Then Return ParentFormBase.UserContext
            Return Nothing
        End Get
    End Property

    ''' <summary>ユーザーの事業年度から開始日付を返却します。</summary>
    Private ReadOnly Property EraJigyoNendo() As Date
        Get
            ' Returns the default Date when there is no login context. The Load handler treats
            ' that default value as "use the latest era".
            If UserContext Is Nothing Then Return Nothing

            'デフォルト設定
            Select Case DefaultEra
                ' Only the two fiscal-year settings select a date. Latest matches no case, so the
                ' getter falls through and returns the default Date, which the Load handler also
                ' reads as "use the latest era".
                Case DefaultEraSetting.FromJigyoNendo
                    Return UserContext.Komonsaki.FromJigyoNendo
                Case DefaultEraSetting.ToJigyoNendo
                    Return UserContext.Komonsaki.ToJigyoNendo
            End Select

        End Get
    End Property

#End Region

    ''' <summary>EraSettingの時のデフォルトセット設定です。</summary>
    <Description("初期表示する元号を選択します。このプロパティはEraSettingがTrueの場合だけ有効です。"), Category("Jalnorex"), DefaultValue(DefaultEraSetting.FromJigyoNendo)> _
    Public Property DefaultEra() As DefaultEraSetting
        Get
            ' Only the Load handler reads this, and only when EraSetting is True, to choose the
            ' era shown at start.
            Return _DefaultEra
        End Get
        Set(ByVal Value As DefaultEraSetting)
            ' A change after Load has no effect on the era already shown.
            _DefaultEra = Value
        End Set
    End Property
    ''' <summary>EraSettingの時のデフォルトセット設定値です。</summary>
    Private _DefaultEra As DefaultEraSetting

    ''' <summary>元号欄に設定する元号の基準日付です。</summary>
    <Description("元号欄に指定した日付以降の元号を設定します。指定していない場合は、すべての元号を設定します。"), Category("Jalnorex")> _
    Public Property EraRangeDate() As Date
        Get
            ' Read by SetDropDownList and cmbEra_KeyPress to limit which eras can be chosen; the
            ' default Date value means no limit.
            Return _EraRangeDate
        End Get
        Set(ByVal Value As Date)
            ' Takes effect the next time the era field gains focus or a key is pressed in it; eras
            ' already selected are not cleared.
            _EraRangeDate = Value
        End Set
    End Property
    ''' <summary>元号欄に設定する元号の基準日付値です。</summary>
    Private _EraRangeDate As Date

#Region " Friend Struct "

    ''' <summary>EraSettingの時の初期表示元号の選択値です。</summary>
    Public Enum DefaultEraSetting
        ''' <summary>
        ''' Selects the user's fiscal-year start date, whose era becomes the initial era.
        ''' </summary>
        FromJigyoNendo = 0
        ''' <summary>
        ''' Selects the user's fiscal-year end date instead.
        ''' </summary>
        ToJigyoNendo = 1
        ''' <summary>
        ''' Skips the fiscal year and picks the last entry of the DateUtil era collection.
        ''' </summary>
        Latest = 2
    End Enum

    ''' <summary>日付要素の表示対象設定選択値です。</summary>
    Public Enum EnumSetDatePart
        ''' <summary>
        ''' The values double as indexes into the four-part arrays built in SetControlSize, from Era
        ''' at 0 to Day at 3.
        ''' </summary>
        Era = 0
        Year = 1
        Month = 2
        Day = 3
    End Enum

#End Region

#Region " Friend Structure "

    ''' <summary>
    ''' Describes one date part for layout: its combo, its optional label, its button and its width
    ''' weight. SetControlSize builds four of these in display order.
    ''' </summary>
    Private Structure DateObject
        ''' <summary>
        ''' Set in SetControlSize but not read by the layout loops.
        ''' </summary>
        Public partFlg As EnumSetDatePart
        ''' <summary>
        ''' The combo whose Visible flag decides whether the part takes any width.
        ''' </summary>
        Public cmbObj As JalnorexComboEditorForUserControl
        ''' <summary>
        ''' Left as Nothing for the era part, which has no label above its button.
        ''' </summary>
        Public lblObj As JalnorexLabel
        ''' <summary>
        ''' Gets the fixed ButtonWidth when its part is visible and width zero otherwise.
        ''' </summary>
        Public btnObj As JalnorexButton
        ''' <summary>
        ''' A weight, not a pixel width: the space left after the buttons is shared among visible
        ''' combos in proportion to this value.
        ''' </summary>
        Public cmbWidth As Integer

    End Structure

#End Region

#Region " Framework Method "

    ''' <summary>コンストラクタ</summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_ObjDateUtil = New DateUtil
        ' Runs after DateUtil is created and builds the item-help context menu, so every instance
        ' has the menu before it is shown.
        EditContextMenu()
    End Sub

    ''' <summary>コントロールの初期化（イベント実装）</summary>
    Private Sub EditContextMenu()
        ' Assigning the WithEvents fields attaches the Popup and Click handlers declared below.
        ' Setting Me.ContextMenu replaces any menu set on the control beforehand.
        myContext = New ContextMenu()    ' コンテキストメニューの作成
        ' Enabled or disabled by mycontext_popup each time the menu opens.
        HelpMenu = New MenuItem("項目ヘルプ")    ' メニューアイテムの作成

        ' メニューへの追加
        myContext.MenuItems.Add(HelpMenu)

        ' 項目ヘルプをコンテキストメニューに登録
        Me.ContextMenu = myContext
    End Sub

#End Region

    ''' <summary>ボタンの縦サイズの最小値</summary>
    Private Const MinimumButtonHeight As Integer = 12

    ''' <summary>日付計算オブジェクト</summary>
    Private m_ObjDateUtil As DateUtil

#Region " Private Value "
    ''' <summary>自動配置を行うかどうか</summary>
    Private m_AutoSize As Boolean = True
#End Region

    ''' <summary>方向キーボタンの横サイズ</summary>
    Private m_ButtonWidth As Integer = 10

    ''' <summary>元号用コンボボックスの横サイズ</summary>
    Private m_CmbEraWidth As Integer = 20

    ''' <summary>年月日用コンボボックスの横サイズ</summary>
    Private m_CmbNumWidth As Integer = 20
    ''' <summary>
    ''' Point size used for the three labels; SetControlSize rebuilds their fonts from it.
    ''' </summary>
    Private m_LblFontSize As Integer = 6
    ''' <summary>
    ''' When True, the Load handler pre-fills the era, clearing Value keeps the era, and
    ''' ErrorCheck's emptiness test skips the era field.
    ''' </summary>
    Private m_EraSetting As Boolean

    ''' <summary>ヘルプ用コントロール</summary>
    Private m_HelpControl As Windows.Forms.Control
    ''' <summary>
    ''' The default Date value means "no default"; SetValue then does nothing.
    ''' </summary>
    Private m_DefaultValue As Date = Nothing
    ''' <summary>
    ''' WithEvents lets mycontext_popup and HelpMenu_Click bind by Handles clauses once
    ''' EditContextMenu assigns these fields.
    ''' </summary>
    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem

#Region " Property "

    ''' <summary>日付値</summary>
    <Browsable(False)> Public Property Value() As Date
        Get
            ' Reading Value first runs AdjustDate, which can rewrite the field texts. For example,
            ' a day of 31 in a month whose range ends at 30 is shown as 30 after the read.
            Call AdjustDate()

            ' A single empty field makes the whole value the default Date, so a partly entered
            ' date is never returned.
            If cmbEra.Text = "" Or cmbYear.Text = "" Or cmbMonth.Text = "" Or cmbDay.Text = "" Then
                Return Nothing
            Else
                ' AdjustDate has just cleared any era text that matches no abbreviation, so by
                ' here the era is known to the collection and EraNumber finds it.
                Return m_ObjDateUtil.ToChristianEra(EraNumber, CInt(cmbYear.Text), CInt(cmbMonth.Text), CInt(cmbDay.Text))
            End If
        End Get
        Set(ByVal Value As Date)
            ' Comparing with Nothing tests for the default Date. That value means "clear the
            ' fields".
            If Value = Nothing Then
                ' With EraSetting on, the pre-selected era survives a clear, so only year, month
                ' and day are blanked.
                If m_EraSetting = False Then Me.cmbEra.Text = ""
                Me.cmbYear.Text = ""
                Me.cmbMonth.Text = ""
                Me.cmbDay.Text = ""
                ' Clearing refills hidden fields from DefaultValue, so a control that shows only
                ' some parts still keeps a full date.
                Call SetValue()
            Else
                ' Entry 0 is taken as the earliest era. Any date before its start cannot be shown
                ' in era form and is rejected before conversion.
                If m_ObjDateUtil.JapaneseEraInfoCollectionInfo(0).StartDate > Value Then
                    Throw New Pap05ArgumentException("指定された日付は日付コントロールの対応範囲外です。")
                End If
                ' Converts once and reuses the result for all four fields.
                Dim FmtDate As JapaneseEra = m_ObjDateUtil.ToJapaneseEra(Value)

                ' The field holds the abbreviation, while the drop-down list holds full names;
                ' cmbEraConv and cmbEraConv2 map between the two forms.
                Me.cmbEra.Text = FmtDate.Abbreviation

                ' Written without range checks; AdjustDate clamps later if needed.
                Me.cmbYear.Text = FmtDate.Year.ToString
                Me.cmbMonth.Text = FmtDate.Month.ToString
                Me.cmbDay.Text = FmtDate.Day.ToString
            End If
        End Set
    End Property

    ''' <summary>値がNullの場合にDBNullValueを使用可能にする処理</summary>
    <Browsable(False)> Public Property DBValue() As Object
        Get
            ' Reads through Value, so AdjustDate runs here as well, and any empty field makes the
            ' result DBNull.
            If Me.Value = Nothing Then
                ' Lets the control be bound to database columns that allow null.
                Return DBNull.Value
            Else
                Return Me.Value
            End If
        End Get
        Set(ByVal Value As Object)
            ' DBNull clears the fields. Any other value goes through CDate and then the Value
            ' setter, which can throw for dates before the first era.
            If TypeOf Value Is DBNull Then
                Me.Value = Nothing
            Else
                ' CDate raises the usual conversion error for values it cannot convert.
                Me.Value = CDate(Value)
            End If
        End Set
    End Property

    ''' <summary>年号文字</summary>
    <Browsable(False)> Public Property Era() As String
        Get
            ' Returns the full era name for the abbreviation shown, or an empty string when the
            ' text matches no abbreviation.
            Return cmbEraConv(Me.cmbEra.Text)
        End Get
        Set(ByVal Value As String)
            ' Writes the text as given. AdjustDate later clears it unless it equals one of the
            ' abbreviations.
            Me.cmbEra.Text = Value
        End Set
    End Property

    ''' <summary>年号の数値</summary>
    <Browsable(False)> Public Property EraNumber() As Integer
        Get
            ' Finds the entry whose name matches the converted text.
            Dim i As Integer
            For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                If m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Name = cmbEraConv(Me.cmbEra.Text) Then
                    Return m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).EraNumber
                End If
            Next
            ' Nothing becomes 0 for Integer, so 0 means "no era selected or unknown".
            Return Nothing
        End Get
        Set(ByVal Value As Integer)
            ' Cleared first, so a number that matches no era leaves the field empty.
            Me.cmbEra.Text = ""
            Dim i As Integer
            ' The loop does not stop at a match; if several entries share the number, the last one
            ' wins.
            For i = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                If m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).EraNumber = Value Then
                    Me.cmbEra.Text = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Abbreviation
                End If
            Next
        End Set
    End Property

    ''' <summary>年数値</summary>
    <Browsable(False)> Public Property Year() As Integer
        Get
            ' The conversion of empty or odd text is left to NullReplace.NInt.
            Return NullReplace.NInt(Me.cmbYear.Text)
        End Get
        Set(ByVal Value As Integer)
            ' Writes the year without range checks; AdjustDate clamps it when a field is left or
            ' Value is read.
            Me.cmbYear.Text = NullReplace.NStr(Value)
        End Set
    End Property

    ''' <summary>月数値</summary>
    <Browsable(False)> Public Property Month() As Integer
        Get
            ' Month text converted by the same helper as Year.
            Return NullReplace.NInt(Me.cmbMonth.Text)
        End Get
        Set(ByVal Value As Integer)
            ' Written without range checks, like Year.
            Me.cmbMonth.Text = NullReplace.NStr(Value)
        End Set
    End Property

    ''' <summary>日数値</summary>
    <Browsable(False)> Public Property Day() As Integer
        Get
            ' Day text converted by the same helper as Year.
            Return NullReplace.NInt(Me.cmbDay.Text)
        End Get
        Set(ByVal Value As Integer)
            ' Written without range checks, like Year.
            Me.cmbDay.Text = NullReplace.NStr(Value)
        End Set
    End Property

    ''' <summary>コントロールのサイズによって各コントロールのサイズを自動的に変更かどうか</summary>
    <DefaultValue(True), _
     Description("各コントロールの配置を、全体のサイズに応じて自動的に変更します"), _
     Category("Jalnorex")> _
    Public Property AutoSize() As Boolean
        Get
            ' When False, SetControlSize does nothing, so sizes and positions stay as set in the
            ' designer.
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the width properties, changing this does not redo the layout; the next resize
            ' or width change applies it.
            m_AutoSize = Value
        End Set
    End Property

    ''' <summary>各項目の右につく方向ボタンの横幅</summary>
    <DefaultValue(10), _
     Description("ドロップダウンボタンの幅を設定、取得します。"), _
     Category("Jalnorex")> _
    Public Property ButtonWidth() As Integer
        Get
            ' The same width is used for each visible button and for the label above it.
            Return m_ButtonWidth
        End Get
        Set(ByVal value As Integer)
            ' Re-laid out at once. The button width is taken off the total width before the combos
            ' are sized.
            m_ButtonWidth = value
            SetControlSize()
        End Set
    End Property

    ''' <summary>各項目の元号用コンボボックスの横幅（デフォルト is 20）</summary>
    <DefaultValue(20), _
     Description("元号欄の幅を設定、取得します。"), _
     Category("Jalnorex")> _
    Public Property CmbEraWidth() As Integer
        Get
            ' A weight relative to CmbNumWidth, not a fixed pixel width.
            Return m_CmbEraWidth
        End Get
        Set(ByVal value As Integer)
            ' With all parts visible and the other weights at 20, setting this to 40 gives the era
            ' combo twice the width of each number combo.
            m_CmbEraWidth = value
            SetControlSize()
        End Set
    End Property

    ''' <summary>各項目の年月日用コンボボックスの横幅（デフォルト is 20）</summary>
    <DefaultValue(20), _
     Description("年月日欄の幅を設定、取得します。"), _
     Category("Jalnorex")> _
    Public Property CmbNumWidth() As Integer
        Get
            ' Shared weight for the year, month and day combos.
            Return m_CmbNumWidth
        End Get
        Set(ByVal value As Integer)
            ' Re-laid out at once through SetControlSize.
            m_CmbNumWidth = value
            SetControlSize()
        End Set
    End Property

    ''' <summary>ラベルのフォントサイズ（デフォルト is 6）</summary>
    <DefaultValue(6), _
     Description("年月日のフォントサイズを設定、取得します。"), _
     Category("Jalnorex")> _
    Public Property LblFontSize() As Integer
        Get
            ' Stored as an Integer, so fractional point sizes cannot be set.
            Return m_LblFontSize
        End Get
        Set(ByVal value As Integer)
            ' SetControlSize rebuilds the three label fonts at this size, and only when AutoSize
            ' is on.
            m_LblFontSize = value
            SetControlSize()
        End Set
    End Property

    ''' <summary>初期状態で元号を表示し、日付エラーチェックの対象外とするか</summary>
    <DefaultValue(False), _
     Description("初期状態で元号を表示し、日付エラーチェックの対象外とするかを設定、取得します。"), _
     Category("Jalnorex")> _
    Public Property EraSetting() As Boolean
        Get
            ' Besides its effect on Load, this changes the Value setter and the emptiness test in
            ' ErrorCheck.
            Return m_EraSetting
        End Get
        Set(ByVal value As Boolean)
            ' Changing this after Load does not re-select the era.
            m_EraSetting = value
        End Set
    End Property

    ''' <summary>元号欄の表示・非表示</summary>
    <DefaultValue(True), _
     Category("Jalnorex")> _
    Public Property VisibleEra() As Boolean
        Get
            ' Reads the combo's own Visible flag, which the layout and SetValue also use.
            Return cmbEra.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The layout then gives a hidden part zero width for its combo, button and label, so
            ' the remaining parts close up.
            cmbEra.Visible = value
            ' Goes through SetControlVisible, which redoes the layout.
            SetControlVisible()
        End Set
    End Property

    ''' <summary>年度欄の表示・非表示</summary>
    <DefaultValue(True), _
         Category("Jalnorex")> _
    Public Property VisibleYear() As Boolean
        Get
            ' Year visibility flag, used the same way as for the era.
            Return cmbYear.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Redone through SetControlVisible, like VisibleEra.
            cmbYear.Visible = value
            SetControlVisible()
        End Set
    End Property

    ''' <summary>月欄の表示・非表示</summary>
    <DefaultValue(True), _
         Category("Jalnorex")> _
    Public Property VisibleMonth() As Boolean
        Get
            ' Month visibility flag.
            Return cmbMonth.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Redone through SetControlVisible.
            cmbMonth.Visible = value
            SetControlVisible()
        End Set
    End Property

    ''' <summary>日欄の表示・非表示</summary>
    <DefaultValue(True), _
         Category("Jalnorex")> _
    Public Property VisibleDay() As Boolean
        Get
            ' Day visibility flag.
            Return cmbDay.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Redone through SetControlVisible.
            cmbDay.Visible = value
            SetControlVisible()
        End Set
    End Property


    ''' <summary>
    ''' Not applied to Value directly. SetValue copies its parts into hidden fields when the control
    ''' gains focus or Value is cleared.
    ''' </summary>
    <Category("Jalnorex")> _
    Public Property DefaultValue() As Date
        Get
            ' The default Date value here turns SetValue off.
            Return m_DefaultValue
        End Get
        Set(ByVal Value As Date)
            ' Fields already filled are not changed until the next Enter or clear.
            m_DefaultValue = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, ErrorCheck accepts an empty era field while other fields hold text.
    ''' </summary>
    Private m_SpaceEra As Boolean = False
    ''' <summary>
    ''' Only ErrorCheck reads this and the three related flags below.
    ''' </summary>
    <DefaultValue(False), _
         Category("Jalnorex")> _
    Public Property SpaceEra() As Boolean
        Get
            ' Read only by ErrorCheck.
            Return m_SpaceEra
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect at the next ErrorCheck.
            m_SpaceEra = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets ErrorCheck accept an empty year field.
    ''' </summary>
    Private m_SpaceYear As Boolean = False
    ''' <summary>
    ''' Same role as SpaceEra, for the year field.
    ''' </summary>
    <DefaultValue(False), _
         Category("Jalnorex")> _
    Public Property SpaceYear() As Boolean
        Get
            ' Read only by ErrorCheck.
            Return m_SpaceYear
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect at the next ErrorCheck.
            m_SpaceYear = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets ErrorCheck accept an empty month field.
    ''' </summary>
    Private m_SpaceMonth As Boolean = False
    ''' <summary>
    ''' Same role as SpaceEra, for the month field.
    ''' </summary>
    <DefaultValue(False), _
         Category("Jalnorex")> _
    Public Property SpaceMonth() As Boolean
        Get
            ' Read only by ErrorCheck.
            Return m_SpaceMonth
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect at the next ErrorCheck.
            m_SpaceMonth = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets ErrorCheck accept an empty day field.
    ''' </summary>
    Private m_SpaceDay As Boolean = False
    ''' <summary>
    ''' Same role as SpaceEra, for the day field.
    ''' </summary>
    <DefaultValue(False), _
         Category("Jalnorex")> _
    Public Property SpaceDay() As Boolean
        Get
            ' Read only by ErrorCheck.
            Return m_SpaceDay
        End Get
        Set(ByVal Value As Boolean)
            ' Takes effect at the next ErrorCheck.
            m_SpaceDay = Value
        End Set
    End Property

    ''' <summary>元号欄の読み込み専用の取得および設定を行います。</summary>
    <DefaultValue(False), _
     Description("元号欄を読み込み専用モードにするかどうかを取得または設定します。"), _
     Category("Jalnorex")> _
    Public Property ReadOnlyEra() As Boolean
        Get
            ' Reads the combo's ReadOnly flag, which the TextChanging handlers also test.
            Return cmbEra.ReadOnly
        End Get
        Set(value As Boolean)
            ' Each TextChanging handler cancels every change while its combo is ReadOnly, which
            ' also blocks era changes from key presses and list picks.
            cmbEra.ReadOnly = value
        End Set
    End Property

    ''' <summary>年度欄の読み込み専用の取得および設定を行います。</summary>
    <DefaultValue(False), _
     Description("年度欄を読み込み専用モードにするかどうかを取得または設定します。"), _
     Category("Jalnorex")> _
    Public Property ReadOnlyYear() As Boolean
        Get
            ' Year read-only flag.
            Return cmbYear.ReadOnly
        End Get
        Set(value As Boolean)
            ' Enforced by cmbYear_TextChanging.
            cmbYear.ReadOnly = value
        End Set
    End Property

    ''' <summary>月欄の読み込み専用の取得および設定を行います。</summary>
    <DefaultValue(False), _
     Description("月欄を読み込み専用モードにするかどうかを取得または設定します。"), _
     Category("Jalnorex")> _
    Public Property ReadOnlyMonth() As Boolean
        Get
            ' Month read-only flag.
            Return cmbMonth.ReadOnly
        End Get
        Set(value As Boolean)
            ' Enforced by cmbMonth_TextChanging.
            cmbMonth.ReadOnly = value
        End Set
    End Property

    ''' <summary>日欄の読み込み専用の取得および設定を行います。</summary>
    <DefaultValue(False), _
     Description("日欄を読み込み専用モードにするかどうかを取得または設定します。"), _
     Category("Jalnorex")> _
    Public Property ReadOnlyDay() As Boolean
        Get
            ' Day read-only flag.
            Return cmbDay.ReadOnly
        End Get
        Set(value As Boolean)
            ' Enforced by cmbDay_TextChanging.
            cmbDay.ReadOnly = value
        End Set
    End Property


    ''' <summary>
    ''' This and the seven color properties below pass straight through to the matching combo and
    ''' keep no state of their own.
    ''' </summary>
    <Description("元号欄でテキストとグラフィックスを表示するために使用する背景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "Window")> _
    Public Property BackColorEra() As Color
        Get
            ' Read from the era combo itself.
            Return Me.cmbEra.BackColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the era combo itself.
            Me.cmbEra.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Year background color, passed through.
    ''' </summary>
    <Description("年度欄でテキストとグラフィックスを表示するために使用する背景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "Window")> _
    Public Property BackColorYear() As Color
        Get
            ' Read from the year combo itself.
            Return Me.cmbYear.BackColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the year combo itself.
            Me.cmbYear.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Month background color, passed through.
    ''' </summary>
    <Description("月欄でテキストとグラフィックスを表示するために使用する背景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "Window")> _
    Public Property BackColorMonth() As Color
        Get
            ' Read from the month combo itself.
            Return Me.cmbMonth.BackColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the month combo itself.
            Me.cmbMonth.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Day background color, passed through.
    ''' </summary>
    <Description("日欄でテキストとグラフィックスを表示するために使用する背景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "Window")> _
    Public Property BackColorDay() As Color
        Get
            ' Read from the day combo itself.
            Return Me.cmbDay.BackColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the day combo itself.
            Me.cmbDay.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Era text color, passed through.
    ''' </summary>
    <Description("元号欄でテキストとグラフィックスを表示するために使用する前景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property ForeColorEra() As Color
        Get
            ' Read from the era combo itself.
            Return Me.cmbEra.ForeColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the era combo itself.
            Me.cmbEra.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Year text color, passed through.
    ''' </summary>
    <Description("年度欄でテキストとグラフィックスを表示するために使用する前景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property ForeColorYear() As Color
        Get
            ' Read from the year combo itself.
            Return Me.cmbYear.ForeColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the year combo itself.
            Me.cmbYear.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Month text color, passed through.
    ''' </summary>
    <Description("月欄でテキストとグラフィックスを表示するために使用する前景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property ForeColorMonth() As Color
        Get
            ' Read from the month combo itself.
            Return Me.cmbMonth.ForeColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the month combo itself.
            Me.cmbMonth.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Day text color, passed through.
    ''' </summary>
    <Description("日欄でテキストとグラフィックスを表示するために使用する前景色です。"), Category("Jalnorex"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property ForeColorDay() As Color
        Get
            ' Read from the day combo itself.
            Return Me.cmbDay.ForeColor
        End Get
        Set(ByVal Value As Color)
            ' Written to the day combo itself.
            Me.cmbDay.ForeColor = Value
        End Set
    End Property

#End Region

#Region " Contorol Events "

    ''' <summary>
    ''' Runs once when the control loads: drop-down setup, drop-down widths, then the optional
    ''' initial era.
    ''' </summary>
    Private Sub JalnorexDateTimeEditor3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the widths are read so the drop-downs have been opened once.
        Call InitComboContorl()
        ' Era names are longer than numbers, so the era list is twice the combo width, while the
        ' number lists get only 15 extra pixels.
        cmbEra.DropDownWidth = cmbEra.Width * 2
        cmbYear.DropDownWidth = cmbYear.Width + 15
        cmbMonth.DropDownWidth = cmbMonth.Width + 15
        cmbDay.DropDownWidth = cmbDay.Width + 15

        ' Only with EraSetting on is an era pre-selected, and the other fields stay empty.
        If m_EraSetting Then
            ' The default Date from EraJigyoNendo (no login context, or DefaultEra set to Latest)
            ' falls back to the last era in the collection.
            If Me.DefaultEra = DefaultEraSetting.Latest OrElse EraJigyoNendo.Equals(Nothing) Then
                ' Uses the last collection entry as the latest era.
                Me.cmbEra.Text = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1).Abbreviation
            Else
                ' Shows the era in which the chosen fiscal-year date falls.
                Me.cmbEra.Text = m_ObjDateUtil.ToJapaneseEra(EraJigyoNendo).Abbreviation
            End If
        End If
    End Sub

    ''' <summary>コンボボックスの初期展開（ドロップダウンリスト表示領域を確保）</summary>
    Private Sub InitComboContorl()
        ' Saves each Visible flag so the open-and-close below is not seen, then restores it.
        Dim FlgEraVisible As Boolean = cmbEra.Visible
        Dim FlgYearVisible As Boolean = cmbYear.Visible
        Dim FlgMonthVisible As Boolean = cmbMonth.Visible
        Dim FlgDayVisible As Boolean = cmbDay.Visible

        ' Hidden first so the opening and closing of the lists does not flash on screen.
        cmbEra.Visible = False
        cmbYear.Visible = False
        cmbMonth.Visible = False
        cmbDay.Visible = False

        ' Each list is opened and closed once.
        cmbEra.DroppedDown = True
        cmbEra.DroppedDown = False
        cmbYear.DroppedDown = True
        cmbYear.DroppedDown = False
        cmbMonth.DroppedDown = True
        cmbMonth.DroppedDown = False
        cmbDay.DroppedDown = True
        cmbDay.DroppedDown = False

        ' Restores the flags saved above, so hidden parts stay hidden.
        cmbEra.Visible = FlgEraVisible
        cmbYear.Visible = FlgYearVisible
        cmbMonth.Visible = FlgMonthVisible
        cmbDay.Visible = FlgDayVisible
    End Sub

#Region " ButtonEvents Click "

    ''' <summary>
    ''' Each button focuses its combo first, so the Enter handler rebuilds that combo's list before
    ''' it opens.
    ''' </summary>
    Private Sub btnEra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEra.Click
        Me.cmbEra.Focus()
        ' Parsed as DroppedDown = (DroppedDown = False), so a click opens a closed list and closes
        ' an open one.
        Me.cmbEra.DroppedDown = Me.cmbEra.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Same toggle for the year list.
    ''' </summary>
    Private Sub btnYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYear.Click
        Me.cmbYear.Focus()
        ' Same toggle as the era button, for the year.
        Me.cmbYear.DroppedDown = Me.cmbYear.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Same toggle for the month list.
    ''' </summary>
    Private Sub btnMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonth.Click
        Me.cmbMonth.Focus()
        ' Same toggle as the era button, for the month.
        Me.cmbMonth.DroppedDown = Me.cmbMonth.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Same toggle for the day list.
    ''' </summary>
    Private Sub btnDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDay.Click
        Me.cmbDay.Focus()
        ' Same toggle as the era button, for the day.
        Me.cmbDay.DroppedDown = Me.cmbDay.DroppedDown = False
    End Sub

#End Region

#Region " Control Enter Events "

    ''' <summary>フォーカスセット時のファンクション(Era)</summary>
    Private Sub cmbEra_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEra.Enter
        ' Lists are rebuilt on every focus, so they always reflect the current era, year and
        ' month.
        Call SetDropDownList(EnumSetDatePart.Era)
    End Sub

    ''' <summary>フォーカスセット時のファンクション(Year)</summary>
    Private Sub cmbYear_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbYear.Enter
        ' Rebuilds the year list from the era currently shown.
        Call SetDropDownList(EnumSetDatePart.Year)
    End Sub

    ''' <summary>フォーカスセット時のファンクション(Month)</summary>
    Private Sub cmbMonth_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbMonth.Enter
        ' Rebuilds the month list from the era and year currently shown.
        Call SetDropDownList(EnumSetDatePart.Month)
    End Sub

    ''' <summary>フォーカスセット時のファンクション(Day)</summary>
    Private Sub cmbDay_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDay.Enter
        ' Rebuilds the day list from the era, year and month currently shown.
        Call SetDropDownList(EnumSetDatePart.Day)
    End Sub

    ''' <summary>ドロップダウンリストを設定(Juggling Fanction)</summary>
    Private Sub SetDropDownList(ByVal SetDatePart As EnumSetDatePart)
        ' The name is taken before the lists are cleared; the range lookups below need the name,
        ' not the abbreviation.
        Dim Era As String = cmbEraConv(Me.cmbEra.Text)
        ' All four lists are emptied each time, so only the focused combo ever holds items.
        Me.cmbEra.Items.Clear()
        Me.cmbYear.Items.Clear()
        Me.cmbMonth.Items.Clear()
        Me.cmbDay.Items.Clear()

        ' The era list holds full names. Picking one fires cmbEra_SelectedIndexChanged, which puts
        ' the matching abbreviation back into the field.
        If SetDatePart = EnumSetDatePart.Era Then
            For iEra As Integer = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                ' An era is listed if there is no range date, or it is the last era, or the next
                ' era starts after EraRangeDate. If EraRangeDate falls inside era 3 of 5, eras 3,
                ' 4 and 5 are listed. The last-era test keeps iEra + 1 inside the collection.
                If EraRangeDate.Equals(Nothing) OrElse iEra = m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1 OrElse EraRangeDate < m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iEra + 1).StartDate Then
                    cmbEra.Items.Add(m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iEra).Name)
                End If
            Next
        Else
            ' Min and Max of the range are both inclusive in the loops below.
            Dim dtl As DateUtil.ValueRange
            Dim i As Integer
            Select Case SetDatePart
                Case EnumSetDatePart.Year
                    ' Without an era there is no year range, so the list stays empty.
                    If Me.cmbEra.Text = "" Then Exit Sub
                    ' GetYearRange is called with the full era name.
                    dtl = m_ObjDateUtil.GetYearRange(Era)
                    ' With a range of 1 to 31 this lists "1" through "31".
                    For i = dtl.Min To dtl.Max
                        Me.cmbYear.Items.Add(CStr(i))
                    Next
                Case EnumSetDatePart.Month
                    ' The month range depends on both era and year, so both must be filled.
                    If Me.cmbEra.Text = "" Or Me.cmbYear.Text = "" Then Exit Sub
                    ' The month range is read for the year currently shown.
                    dtl = m_ObjDateUtil.GetMonthRange(Era, NullReplace.NInt(Me.cmbYear.Text))
                    ' Lists each month from Min to Max.
                    For i = dtl.Min To dtl.Max
                        Me.cmbMonth.Items.Add(CStr(i))
                    Next
                Case EnumSetDatePart.Day
                    ' Same rule as the year and month cases: the day list is built only when era,
                    ' year and month are all filled.
                    If Not (Me.cmbEra.Text = "") And Not (Me.cmbYear.Text = "") And Not (Me.cmbMonth.Text = "") Then
                        ' The day range depends on the era, year and month shown.
                        dtl = m_ObjDateUtil.GetDayRange(Era, NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))
                        ' Lists each day from Min to Max.
                        For i = dtl.Min To dtl.Max
                            Me.cmbDay.Items.Add(CStr(i))
                        Next
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' One key picks an era: either the digit of its EraNumber or its Symbol letter, in either
    ''' case.
    ''' </summary>
    Private Sub cmbEra_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cmbEra.KeyPress
        ' The search stops at the first era whose number or symbol matches.
        For iCnt As Integer = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            Dim objJapaneseEraInfo As DateUtil.JapaneseEraInfo
            objJapaneseEraInfo = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iCnt)

            ' CStr of the EraNumber is compared with one character, so only eras whose number is a
            ' single digit can be picked by a number key.
            If CStr(e.KeyChar) = CStr(objJapaneseEraInfo.EraNumber) Or Char.ToUpper(e.KeyChar) = Char.ToUpper(objJapaneseEraInfo.Symbol) Then
                ' Same range rule as the era list, so a key for an era before EraRangeDate changes
                ' nothing.
                If EraRangeDate.Equals(Nothing) OrElse iCnt = m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1 OrElse EraRangeDate < m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iCnt + 1).StartDate Then
                    ' Writes the abbreviation, the same form the Value setter uses.
                    cmbEra.Text = objJapaneseEraInfo.Abbreviation
                End If
                ' A matching key is consumed even when the range rule refuses it, so it is never
                ' typed as text. Keys that match no era are passed on.
                e.Handled = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps an abbreviation to its full name, or to an empty string when nothing matches. Range
    ''' lookups, EraNumber and the Era property all go through this.
    ''' </summary>
    Private Function cmbEraConv(ByVal Era As String) As String
        For iCnt As Integer = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            ' The first match wins.
            If Era = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iCnt).Abbreviation Then
                Return CStr(m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iCnt).Name)
            End If
        Next
        ' Empty means "unknown abbreviation"; AdjustDate clears the field in that case.
        Return String.Empty
    End Function

    ''' <summary>
    ''' The reverse of cmbEraConv: maps a full name to its abbreviation, or to an empty string when
    ''' nothing matches.
    ''' </summary>
    Private Function cmbEraConv2(ByVal Era As String) As String
        For iCnt As Integer = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            ' The first match wins.
            If Era = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iCnt).Name Then
                Return CStr(m_ObjDateUtil.JapaneseEraInfoCollectionInfo(iCnt).Abbreviation)
            End If
        Next
        ' Empty means "unknown name".
        Return String.Empty
    End Function

    Private Sub cmbEra_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEra.SelectedIndexChanged
        ' Turns the picked list item, a full name, back into the abbreviation the rest of the code
        ' expects in the era field.
        If cmbEra.SelectedItem IsNot Nothing Then cmbEra.Text = cmbEraConv2(NullReplace.NStr(cmbEra.SelectedItem.Content))
    End Sub

#End Region

    ''' <summary>
    ''' Blocks every change to the era text while ReadOnly, including changes from KeyPress and from
    ''' picking in the list.
    ''' </summary>
    Private Sub cmbEra_TextChanging(sender As Object, e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbEra.TextChanging
        ' No format check is made for the era; AdjustDate clears unknown text later.
        If cmbEra.ReadOnly Then
            ' Cancelling here refuses the change for a ReadOnly era combo.
            e.Cancel = True
            Return
        End If

    End Sub

#Region " ControleEvent TextChanging "

    ''' <summary>
    ''' Accepts a proposed year only if it is numeric, an era is set, and it is the start of at
    ''' least one year in the era's range.
    ''' </summary>
    Private Sub cmbYear_TextChanging(sender As Object, e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbYear.TextChanging

        ' A ReadOnly year combo refuses every change.
        If cmbYear.ReadOnly Then
            e.Cancel = True
            Return
        End If

        ' Clearing the field is always allowed.
        If e.Result <> "" Then
            ' 数字以外は入力不可とする
            If Not IsNumeric(e.Result) Then
                ' Any non-numeric proposed text is refused.
                e.Cancel = True
                Return
            End If

            ' 元号が入力されていない状態で年度への入力を不可とする
            If cmbEra.Text = "" Then
                ' A year cannot be typed before an era is chosen.
                e.Cancel = True
                Return
            End If

            ' 元号にあった年度の前方一致で評価する ※実際の日付を表すコントロールではないので厳密に考えない

            Dim dtl As DateUtil.ValueRange = m_ObjDateUtil.GetYearRange(cmbEraConv(Me.cmbEra.Text))
            ' Refused unless a match is found. With a range of 1 to 31, "3" is kept (it starts "3"
            ' and "30"), while "0" and "32" are refused.
            e.Cancel = True
            ' Tries each year in the range until one starts with the proposed text.
            For i As Integer = dtl.Min To dtl.Max
                If CStr(i).StartsWith(e.Result) = True Then
                    ' One match is enough to keep the change.
                    e.Cancel = False
                    Exit For
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same prefix rule as for the year, with the month range for the era and year shown.
    ''' </summary>
    Private Sub cmbMonth_TextChanging(sender As Object, e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbMonth.TextChanging

        ' A ReadOnly month combo refuses every change.
        If cmbMonth.ReadOnly Then
            e.Cancel = True
            Return
        End If

        ' Clearing the field is always allowed.
        If e.Result <> "" Then
            ' 数字以外は入力不可とする
            If IsNumeric(e.Result) = False Then
                ' Any non-numeric proposed text is refused.
                e.Cancel = True
                Return
            End If

            ' 元号および年度が入力されていない状態で月への入力を不可とする
            If cmbEra.Text = "" Or cmbYear.Text = "" Then
                ' A month cannot be typed before era and year are set.
                e.Cancel = True
                Return
            End If

            ' 元号および年度にあった月の前方一致で評価する ※実際の日付を表すコントロールではないので厳密に考えない
            Dim dtl As DateUtil.ValueRange = m_ObjDateUtil.GetMonthRange(cmbEraConv(Me.cmbEra.Text), NullReplace.NInt(Me.cmbYear.Text))
            ' For a range of 1 to 12, "1" is kept as the start of 1, 10, 11 and 12, while "13" is
            ' refused.
            e.Cancel = True
            ' Tries each month in the range until one starts with the proposed text.
            For i As Integer = dtl.Min To dtl.Max
                If CStr(i).StartsWith(e.Result) = True Then
                    ' One match is enough to keep the change.
                    e.Cancel = False
                    Exit For
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same prefix rule again, with the day range for the era, year and month shown.
    ''' </summary>
    Private Sub cmbDay_TextChanging(sender As Object, e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbDay.TextChanging

        ' A ReadOnly day combo refuses every change.
        If cmbDay.ReadOnly Then
            e.Cancel = True
            Return
        End If

        ' Clearing the field is always allowed.
        If e.Result <> "" Then
            ' 数字以外は入力不可とする
            If IsNumeric(e.Result) = False Then
                ' Any non-numeric proposed text is refused.
                e.Cancel = True
                Return
            End If
            ' 元号および年度および月が入力されていない状態で日への入力を不可とする
            If cmbEra.Text = "" Or cmbYear.Text = "" Or cmbMonth.Text = "" Then
                ' A day cannot be typed before era, year and month are set.
                e.Cancel = True
                Return
            End If

            ' 元号および年度および月にあった日の前方一致で評価する ※実際の日付を表すコントロールではないので厳密に考えない
            Dim dtl As DateUtil.ValueRange = m_ObjDateUtil.GetDayRange(cmbEraConv(Me.cmbEra.Text), NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))
            ' For a range of 1 to 30, "3" and "30" are kept and "31" is refused.
            e.Cancel = True
            ' Tries each day in the range until one starts with the proposed text.
            For i As Integer = dtl.Min To dtl.Max
                If CStr(i).StartsWith(e.Result) = True Then
                    ' One match is enough to keep the change.
                    e.Cancel = False
                    Exit For
                End If
            Next i
        End If
    End Sub

#End Region

    ''' <summary>フォーカスセット時のファンクション(Juggling Fanction)</summary>
    Private Sub JalnorexDateTimeEditor3_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Enter
        ' When focus enters the control, hidden fields are filled from DefaultValue.
        SetValue()
    End Sub

    ''' <summary>
    ''' Copies DefaultValue's parts into hidden fields only. Visible fields are left for the user.
    ''' </summary>
    Private Sub SetValue()
        ' The default Date value here means no default is set.
        If m_DefaultValue = Nothing Then Exit Sub

        ' Ends True only if at least one field is visible and no hidden field already holds text.
        Dim FlgAllVisible As Boolean = False
        For Each Obj As JalnorexComboEditor In {cmbEra, cmbYear, cmbMonth, cmbDay}
            ' One visible field is enough to set the flag, but a later hidden field with text
            ' still clears it.
            If Obj.Visible Then
                FlgAllVisible = True
            ElseIf Obj.Visible = False And Obj.Text <> "" Then
                ' A hidden field that already holds text stops the fill, so an earlier value, such
                ' as one set through Value, is not overwritten.
                FlgAllVisible = False
                Exit For
            End If
        Next

        ' When every field is hidden, or a hidden field has text, nothing is changed.
        If Not FlgAllVisible Then Exit Sub
        ' With only era and year visible, the hidden month and day get DefaultValue's month and
        ' day.
        With m_ObjDateUtil.ToJapaneseEra(DefaultValue)
            ' Only hidden fields are written; visible fields keep what the user entered.
            If cmbEra.Visible = False Then cmbEra.Text = .Abbreviation
            If cmbYear.Visible = False Then cmbYear.Text = CStr(.Year)
            If cmbMonth.Visible = False Then cmbMonth.Text = CStr(.Month)
            If cmbDay.Visible = False Then cmbDay.Text = CStr(.Day)
        End With
    End Sub

    ''' <summary>Leaveイベント</summary>
    Private Sub JalnorexDateTimeEditor3_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        ' On leave, each combo's own Leave handler has already run AdjustDate, so the check does
        ' not adjust again first.
        Call ErrorCheck(True)
    End Sub

    ''' <summary>エラーチェック処理</summary>
    ''' <returns> True:エラーなし / False:エラーあり</returns>
    Public Function ErrorCheck() As Boolean
        ' The public check adjusts the fields first, since it may be called without any Leave
        ' having run.
        Return ErrorCheck(False)
    End Function

    ''' <summary>エラーチェック処理</summary>
    ''' <returns> True:エラーなし / False:エラーあり</returns>
    Private Function ErrorCheck(ByVal isLeave As Boolean) As Boolean

        ' Skipped on leave because cmb_Leave has already clamped the fields.
        If Not isLeave Then AdjustDate()
        ' Old error marks are removed first, so at most the one field found below is marked.
        cmbEra.ClearError()
        cmbYear.ClearError()
        cmbMonth.ClearError()
        cmbDay.ClearError()
        ' The array order, era to day, is also the order in which empty fields are reported.
        Dim aryObj As JalnorexComboEditor() = {cmbEra, cmbYear, cmbMonth, cmbDay}
        Dim FlgAllSpace As Boolean = True
        ' With EraSetting on, the loop starts at index 1, so the pre-filled era alone does not
        ' count as input.
        For iCnt As Integer = If(m_EraSetting, 1, 0) To aryObj.Length - 1
            ' Only a visible field with text counts as input.
            If aryObj(iCnt).Visible And aryObj(iCnt).Text <> "" Then FlgAllSpace = False
        Next
        ' A control with no visible input passes; an empty date is valid.
        If FlgAllSpace Then Return True

        ' Ends True only when some field is hidden and no visible field is empty; then the fields
        ' are clamped once more.
        Dim FlgAllVisible As Boolean = False
        For Each Obj As JalnorexComboEditor In aryObj
            If Not Obj.Visible Then
                FlgAllVisible = True
            ElseIf Obj.Visible And Obj.Text = "" Then
                FlgAllVisible = False
                Exit For
            End If
        Next
        ' Runs AdjustDate again only when some field is hidden and no visible field is empty.
        If FlgAllVisible Then AdjustDate()

        ' All four empty, hidden fields included, counts as a valid empty date.
        If cmbEra.Text = "" And cmbYear.Text = "" And cmbMonth.Text = "" And cmbDay.Text = "" Then
            Return True
        End If

        ' Each empty field fails unless its Space flag allows it. Only the first failing field,
        ' from era to day, is marked, focused and given a tip.
        If Me.cmbEra.Text = "" And m_SpaceEra = False Then
            Me.cmbEra.SetError("日付入力エラー", "未入力の項目があります。")
            ' Moves focus back into the era field so the user can fix it.
            cmbEra.Focus()
            cmbEra.ShowTip()
            Return False
        End If

        ' Same check for the year, skipped when SpaceYear is True.
        If Me.cmbYear.Text = "" And m_SpaceYear = False Then
            Me.cmbYear.SetError("日付入力エラー", "未入力の項目があります。")
            ' Focus moves to the year field that failed.
            cmbYear.Focus()
            cmbYear.ShowTip()
            Return False
        End If

        ' Same check for the month, skipped when SpaceMonth is True.
        If Me.cmbMonth.Text = "" And m_SpaceMonth = False Then
            Me.cmbMonth.SetError("日付入力エラー", "未入力の項目があります。")
            ' Focus moves to the month field that failed.
            cmbMonth.Focus()
            cmbMonth.ShowTip()
            Return False
        End If

        ' Same check for the day, skipped when SpaceDay is True.
        If Me.cmbDay.Text = "" And m_SpaceDay = False Then
            Me.cmbDay.SetError("日付入力エラー", "未入力の項目があります。")
            ' Focus moves to the day field that failed.
            cmbDay.Focus()
            cmbDay.ShowTip()
            Return False
        End If

        ' Reached only when every empty field is allowed to be empty.
        Return True
    End Function

    ''' <summary>コントロールのフォーカス喪失時のファンクション(Juggling Fanction)</summary>
    Private Sub cmb_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cmbYear.Leave, cmbMonth.Leave, cmbDay.Leave, cmbEra.Leave
        ' Every combo clamps the fields when it loses focus, so values stay in range while the
        ' user moves between fields.
        AdjustDate()
    End Sub

    ''' <summary>入力された値の補正</summary>
    Private Sub AdjustDate()
        ' Converts to the full name once, for the lookup and the range calls below.
        Dim Era As String = cmbEraConv(Me.cmbEra.Text)

        ' Nothing can be clamped without an era, so the other fields are left as typed.
        If Me.cmbEra.Text = "" Then Exit Sub

        ' Checks that the converted name is one of the known eras.
        Dim FlgExists As Boolean = False
        For i As Integer = 0 To m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            ' Stops at the first match.
            If Era = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(i).Name Then FlgExists = True : Exit For
        Next
        ' Unknown era text is cleared. Year, month and day are then left alone.
        If Not FlgExists Then Me.cmbEra.Text = "" : Exit Sub

        ' Each later step stops at the first empty field; an empty month ends the work after the
        ' year is clamped.
        If Me.cmbYear.Text = "" Then Exit Sub

        ' The year range of the era shown.
        Dim dtl As DateUtil.ValueRange = m_ObjDateUtil.GetYearRange(Era)
        ' A year above Max becomes Max and one below Min becomes Min; with a range of 1 to 31, a
        ' year of 45 becomes 31.
        If CInt(cmbYear.Text) > dtl.Max Then
            Me.cmbYear.Text = dtl.Max.ToString
        ElseIf CInt(cmbYear.Text) < dtl.Min Then
            Me.cmbYear.Text = dtl.Min.ToString
        End If

        ' An empty month leaves the day unchecked.
        If Me.cmbMonth.Text = "" Then Exit Sub

        ' Read after the year is clamped, since the month range depends on the final year.
        dtl = m_ObjDateUtil.GetMonthRange(Era, CInt(cmbYear.Text))

        ' A month above Max becomes Max.
        If CInt(cmbMonth.Text) > dtl.Max Then
            Me.cmbMonth.Text = dtl.Max.ToString
        ElseIf CInt(cmbMonth.Text) < dtl.Min Then
            Me.cmbMonth.Text = dtl.Min.ToString
        End If

        ' Stops here when the day is empty.
        If Me.cmbDay.Text = "" Then Exit Sub

        ' Uses the clamped year and month, so a day of 31 in a month whose range ends at 30
        ' becomes 30.
        dtl = m_ObjDateUtil.GetDayRange(Era, CInt(cmbYear.Text), CInt(cmbMonth.Text))

        ' A day above Max becomes Max.
        If CInt(cmbDay.Text) > dtl.Max Then
            Me.cmbDay.Text = dtl.Max.ToString
        ElseIf CInt(cmbDay.Text) < dtl.Min Then
            Me.cmbDay.Text = dtl.Min.ToString
        End If

    End Sub

    ''' <summary>エラー表示</summary>
    Public Sub SetError()
        ' Marks all four fields together, unlike ErrorCheck, which marks only the first empty one.
        cmbEra.SetError()
        cmbYear.SetError()
        cmbMonth.SetError()
        cmbDay.SetError()
    End Sub

    ''' <summary>エラー表示を解除</summary>
    Public Sub ClearError()
        ' Clears the marks on all four fields.
        cmbEra.ClearError()
        cmbYear.ClearError()
        cmbMonth.ClearError()
        cmbDay.ClearError()
    End Sub


#End Region

    ''' <summary>
    ''' サイズの再計算を行う
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' Sizes are computed from the new Height and Width before the base class raises Resize.
        Call SetControlSize()
        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' 日付要素の表示設定が行われた場合のイベント
    ''' </summary>
    Private Sub SetControlVisible()
        ' Visibility changes go through a full layout, since hidden parts give their width to the
        ' visible ones.
        Call SetControlSize()
    End Sub

    ''' <summary>
    ''' 日付コントロールの表示形式チェック
    ''' </summary>
    Private Sub CheckVisibleFormat(ByVal PartVisible As Boolean, ByRef FlgVisible As Boolean, ByRef FlgVisibleEnd As Boolean)

        ' Meant to be called once per part in order. It throws when a visible part comes after a
        ' run of visible parts has ended with a hidden one.
        If PartVisible Then

            ' Example: Era visible, Year hidden, Month visible. The Year call sets FlgVisibleEnd,
            ' and the Month call throws.
            If FlgVisibleEnd Then
                Throw New Pap05ArgumentException("日付コントロールの表示形式が不正です。")
            End If
            ' Marks that a visible run has started.
            FlgVisible = True

        Else

            ' A hidden part ends the run only if one has started; leading hidden parts are
            ' allowed.
            If FlgVisible Then
                ' Any later visible part now throws.
                FlgVisibleEnd = True
            End If

        End If

    End Sub

    ''' <summary> 各コントロールのサイズを設定 </summary>
    Private Sub SetControlSize()
        ' One DateObject for each part, indexed 0 to 3 from era to day.
        Dim aryParts(3) As DateObject
        Dim i As Integer
        ' Ends up as the width left for the combos after the visible buttons are taken off.
        Dim NowWidth As Integer
        ' Reset to 0 or 1 for each part inside the loop below; it is not a running total.
        Dim DrowsabilityParts As Integer
        ' The sum of the width weights of the visible parts, used as the divisor below.
        Dim TotalMinimumWidth As Integer

        ' With AutoSize off, nothing is resized or moved.
        If m_AutoSize = True Then
            ' The combos and the era button take the full height, and the era button has no label
            ' above it.
            cmbEra.Height = Me.Height
            cmbYear.Height = Me.Height
            cmbMonth.Height = Me.Height
            cmbDay.Height = Me.Height
            ' Only the era button runs the full height.
            btnEra.Height = Me.Height

            ' The year, month and day buttons are two thirds of the height, but at least 12.
            ' Height 21 gives 14, while height 15 gives 10, which becomes 12.
            If CInt(Me.Height * 2 / 3) <= MinimumButtonHeight Then
                ' Forced to the minimum when two thirds of the height is too small.
                btnYear.Height = MinimumButtonHeight
                btnMonth.Height = MinimumButtonHeight
                btnDay.Height = MinimumButtonHeight
            Else
                ' Two thirds of the height, rounded by CInt.
                btnYear.Height = CInt(Me.Height * 2 / 3)
                btnMonth.Height = CInt(Me.Height * 2 / 3)
                btnDay.Height = CInt(Me.Height * 2 / 3)
            End If

            ' Each label takes the space above its button plus 2 pixels of overlap. Height 21 with
            ' a 14-pixel button gives a label of 9.
            lblYear.Height = Me.Height - btnYear.Height + 2
            lblMonth.Height = Me.Height - btnMonth.Height + 2
            lblDay.Height = Me.Height - btnDay.Height + 2

            ' A new Font is made from each label's current family at m_LblFontSize.
            lblYear.Font = New Font(lblYear.Font.FontFamily, m_LblFontSize)
            lblMonth.Font = New Font(lblMonth.Font.FontFamily, m_LblFontSize)
            lblDay.Font = New Font(lblDay.Font.FontFamily, m_LblFontSize)

            ' Starts from the full control width; visible buttons are taken off below.
            NowWidth = Me.Width
            DrowsabilityParts = 0
            TotalMinimumWidth = 0

            ' Fills the four part records in display order, era to day.
            aryParts(0).partFlg = EnumSetDatePart.Era
            aryParts(0).cmbObj = Me.cmbEra
            ' The era part has no label.
            aryParts(0).lblObj = Nothing
            aryParts(0).btnObj = Me.btnEra
            ' The era uses its own weight.
            aryParts(0).cmbWidth = m_CmbEraWidth

            aryParts(1).partFlg = EnumSetDatePart.Year
            aryParts(1).cmbObj = Me.cmbYear
            aryParts(1).lblObj = Me.lblYear
            aryParts(1).btnObj = Me.btnYear
            ' Year, month and day share the number weight.
            aryParts(1).cmbWidth = m_CmbNumWidth

            aryParts(2).partFlg = EnumSetDatePart.Month
            aryParts(2).cmbObj = Me.cmbMonth
            aryParts(2).lblObj = Me.lblMonth
            aryParts(2).btnObj = Me.btnMonth
            aryParts(2).cmbWidth = m_CmbNumWidth

            aryParts(3).partFlg = EnumSetDatePart.Day
            aryParts(3).cmbObj = Me.cmbDay
            aryParts(3).lblObj = Me.lblDay
            aryParts(3).btnObj = Me.btnDay
            aryParts(3).cmbWidth = m_CmbNumWidth

            ' First pass: hides the button and label of any hidden combo, and sums the button
            ' widths and weights of the visible parts.
            For i = 0 To aryParts.Length - 1
                With aryParts(i)
                    ' 1 for a visible combo, 0 for a hidden one.
                    DrowsabilityParts = CInt(IIf(.cmbObj.Visible, 1, 0))
                    ' A button is shown only with its combo.
                    .btnObj.Visible = .cmbObj.Visible
                    ' A hidden part's button gets width 0.
                    .btnObj.Width = DrowsabilityParts * m_ButtonWidth
                    ' Skipped for the era, whose record has no label.
                    If Not .lblObj Is Nothing Then
                        .lblObj.Visible = .cmbObj.Visible
                        ' The label is as wide as the button it sits above.
                        .lblObj.Width = DrowsabilityParts * m_ButtonWidth
                    End If
                    ' Takes each visible button's width off the space left for the combos.
                    NowWidth -= DrowsabilityParts * m_ButtonWidth
                    ' Adds the weight only for visible parts.
                    TotalMinimumWidth += DrowsabilityParts * aryParts(i).cmbWidth
                End With
            Next i

            ' When the buttons alone are wider than the control, the combos get no width at all.
            If NowWidth < 0 Then NowWidth = 0

            ' Second pass: splits NowWidth among the visible combos by weight.
            For i = 0 To aryParts.Length - 1
                With aryParts(i)
                    ' TotalMinimumWidth is 0 only when no combo is visible, and then this branch
                    ' never runs, so the division never has a zero divisor.
                    If .cmbObj.Visible Then
                        ' Width 120, all four visible, button 10, weights 20: NowWidth 80, total
                        ' 80, each combo 20. With an era weight of 40: total 100, era 32, others
                        ' 16.
                        .cmbObj.Width = CInt((NowWidth * aryParts(i).cmbWidth) / TotalMinimumWidth)
                    Else
                        ' Hidden combos collapse to width 0.
                        .cmbObj.Width = 0
                    End If
                End With
            Next i

            ' Positions are placed after all widths are known.
            Call SetControlPosition()

        End If
    End Sub

    ''' <summary>コントロールの位置を設定します。</summary>
    Public Sub SetControlPosition()
        ' The running left edge, moved right by each control's width in turn.
        Dim BasisPosition As Integer

        ' Combos and labels sit at the top; buttons are aligned to the bottom edge, so the labels
        ' fill the space above the shorter buttons.
        Me.cmbEra.Top = 0
        Me.cmbYear.Top = 0
        Me.cmbMonth.Top = 0
        Me.cmbDay.Top = 0
        Me.lblYear.Top = 0
        Me.lblMonth.Top = 0
        Me.lblDay.Top = 0
        ' The era button is full height, so its top works out to 0.
        Me.btnEra.Top = Me.Height - Me.btnEra.Height
        ' The shorter buttons sit at the bottom edge, below their labels.
        Me.btnYear.Top = Me.Height - Me.btnYear.Height
        Me.btnMonth.Top = Me.Height - Me.btnMonth.Height
        Me.btnDay.Top = Me.Height - Me.btnDay.Height

        ' Laid out left to right as combo then button; hidden parts have width 0, so the next part
        ' starts where the hidden one would have been.
        BasisPosition = 0
        ' The era combo starts at the left edge.
        Me.cmbEra.Left = BasisPosition
        BasisPosition += Me.cmbEra.Width

        ' The era button follows its combo.
        Me.btnEra.Left = BasisPosition
        BasisPosition += Me.btnEra.Width

        ' The year combo follows the era button.
        Me.cmbYear.Left = BasisPosition
        BasisPosition += Me.cmbYear.Width

        ' Label and button share the same left edge and width, stacked one above the other.
        Me.btnYear.Left = BasisPosition
        Me.lblYear.Left = BasisPosition
        BasisPosition += Me.btnYear.Width

        ' The month combo follows the year button.
        Me.cmbMonth.Left = BasisPosition
        BasisPosition += Me.cmbMonth.Width

        ' Month button and label share the same left edge.
        Me.btnMonth.Left = BasisPosition
        Me.lblMonth.Left = BasisPosition
        BasisPosition += Me.btnMonth.Width

        ' The day combo follows the month button.
        Me.cmbDay.Left = BasisPosition
        BasisPosition += Me.cmbDay.Width

        ' Day button and label share the same left edge.
        Me.btnDay.Left = BasisPosition
        Me.lblDay.Left = BasisPosition
        ' The final edge is not used after this.
        BasisPosition += Me.btnDay.Width

    End Sub

#Region "IJalnorexHelpControl メンバー"

    ''' <summary>すべての項目のヘルプカーソルを解除する</summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Resets the cursor only while item-help mode is on.
        If HelpController.Instance.IsItemHelp = False Then Exit Sub
        ' Resets only this control's cursor; the combos are not touched here.
        Me.ResetCursor()
    End Sub

    ''' <summary>すべての項目のヘルプカーソルの設定をする</summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ' Sets the help cursor only when item-help mode is not already on.
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If
        ' Arrow is assigned first, then Help, so the cursor ends as Help.
        Me.Cursor = Cursors.Arrow
        ' The cursor ends in the help shape.
        Me.Cursor = Cursors.Help
    End Sub

    ''' <summary>項目ヘルプを表示する</summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' 項目ヘルプモードに入っている場合
        If HelpController.Instance.IsItemHelp Then

            ' 項目ヘルプを表示
            HelpController.Instance.ShowItemHelp(Me)
        Else

            ' 項目ヘルプモードでなければ通常のマウスイベントへ
            MyBase.OnMouseDown(e)
        End If
    End Sub

    ''' <summary>コンテキストメニュー表示時の項目ヘルプ有効設定</summary>
    Private Sub mycontext_popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myContext.Popup
        ' The help item is usable only when the control sits on a FormBase. HelpMenu_Click casts
        ' to that type and relies on this check.
        If TypeOf Me.FindForm() Is FormBase Then
            ' Enabled when the hosting form is a FormBase.
            HelpMenu.Enabled = True
        Else
            ' Disabled on any other form, or when there is no form.
            HelpMenu.Enabled = False
        End If
    End Sub

    ''' <summary>項目ヘルプ表示処理</summary>
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        ' 各親への受け渡し
        ' フォームクラス
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))

        ' 項目ヘルプ
        HelpController.Instance.ShowItemHelp(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Passes a KeyExit from a combo on to the control's own KeyExit event, but only from the first
    ''' visible combo with exit key value 4, or from the last visible combo of the first visible run
    ''' with exit key value 3.
    ''' </summary>
    Private Sub RaiseKeyExit(sender As Object, e As GrapeCity.Win.Input.KeyExitEventArgs) Handles cmbEra.KeyExit, cmbYear.KeyExit, cmbMonth.KeyExit, cmbDay.KeyExit
        ' Despite its name, this ends as the first visible combo.
        Dim LastControl As JalnorexComboEditor = Nothing
        ' Ends as the combo just before the first hidden combo that follows a visible one, that
        ' is, the last visible combo of the first visible run.
        Dim LastBeforControl As JalnorexComboEditor = Nothing
        ' Each use of the braces builds a new four-element array in era-to-day order.
        For i As Integer = 0 To {cmbEra, cmbYear, cmbMonth, cmbDay}.Length - 1
            ' Takes the first visible combo.
            If LastControl Is Nothing And {cmbEra, cmbYear, cmbMonth, cmbDay}(i).Visible Then
                LastControl = {cmbEra, cmbYear, cmbMonth, cmbDay}(i)
            ElseIf Not LastControl Is Nothing And LastBeforControl Is Nothing And Not {cmbEra, cmbYear, cmbMonth, cmbDay}(i).Visible And i > 0 Then
                ' The combo just before the first hidden one after the visible run.
                LastBeforControl = {cmbEra, cmbYear, cmbMonth, cmbDay}(i - 1)
            End If
        Next
        ' When no hidden combo follows a visible one, as when all four are visible, the last of
        ' the run is the day combo.
        If LastBeforControl Is Nothing Then LastBeforControl = cmbDay

        ' Exits from any other combo, or with other keys, are handled inside the control and are
        ' not raised.
        If (sender Is LastControl And e.Key = CType(4, GrapeCity.Win.Input.ExitKeys)) Or (sender Is LastBeforControl And e.Key = CType(3, GrapeCity.Win.Input.ExitKeys)) Then
            ' The original sender and arguments are passed on unchanged.
            RaiseEvent KeyExit(sender, e)
        End If
    End Sub

#Region "IJalnorexHelpControl メンバー"

    ''' <summary>
    ''' Returns whatever control was last stored by SetHelpControl, or Nothing before that.
    ''' </summary>
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        ' Returns the stored help control.
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' Only stores the reference; nothing in this class reads it apart from GetHelpControl.
    ''' </summary>
    Public Sub SetHelpControl(HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Stores the reference for GetHelpControl.
        m_HelpControl = HelpControl
    End Sub

#End Region

#Region " Design Class "
    ''' <summary>
    ''' Designer for this control, linked by the Designer attribute on the class.
    ''' </summary>
    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner
        ''' <summary>
        ''' Removes DBValue from the designer's property list before the base filtering runs, so it
        ''' cannot be set at design time.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            ' Drops DBValue from the designer's property list.
            Properties.Remove("DBValue")
            ' The base designer then applies its own filtering.
            MyBase.PostFilterProperties(Properties)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Raised only through RaiseKeyExit, for the two edge cases it checks.
    ''' </summary>
    Public Event KeyExit As KeyExitEventHandler
    ''' <summary>
    ''' Same signature as the combos' KeyExit handlers, so their arguments pass straight through.
    ''' </summary>
    Public Delegate Sub KeyExitEventHandler(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs)
End Class
