' Builds a Japanese-era date entry control out of four combo editors (era, year, month, day), a
' drop-down button for the era and two separator labels, and converts between their texts and a
' Gregorian Date through a DateUtil instance that supplies the era table and the valid ranges.
' Entering a field rebuilds that field's drop-down list, TextChanging handlers refuse keystrokes
' that cannot lead to a value in range, and leaving a field clamps the parts in era, year, month,
' day order. Value, DBValue and ErrorCheck read the combo texts directly, so the combos are the
' only store of the date. Layout is recalculated from the width and visibility settings whenever
' the control resizes or one of those properties changes.
Imports Jalnorex.Pap05.Framework.Library

<System.ComponentModel.Designer(GetType(JalnorexDateTimeEditor4.Design))> _
Public Class JalnorexDateTimeEditor4
    Inherits System.Windows.Forms.UserControl
    Implements IJalnorexHelpControl

    Const MinimumButtonHeight As Integer = 12

    ''' <summary>
    ''' Supplies the era table (name, abbreviation, symbol, era number, start date) and the year,
    ''' month and day ranges used by every conversion, list and check below. It is created in the
    ''' constructor, so members that use it must not run earlier.
    ''' </summary>
    Private m_ObjDateUtil As DateUtil
    Private m_AutoSize As Boolean = True
    Private m_ButtonWidth As Integer = 10

    ''' <summary>
    ''' Fixed width of each separator label. No property sets it, and SetControlSize subtracts it
    ''' once for each visible month or day field.
    ''' </summary>
    Private m_LblWidth As Integer = 5
    Private m_CmbEraWidth As Integer = 20
    Private m_CmbNumWidth As Integer = 20

    Private m_LblFontSize As Integer = 10

    ''' <summary>
    ''' When True, Load preselects an era, clearing Value keeps the era text, and ErrorCheck leaves
    ''' the era field out of its "all empty" test, so a preset era alone still counts as no input.
    ''' </summary>
    Private m_EraSetting As Boolean
    Private m_HelpControl As System.Windows.Forms.Control

    ''' <summary>
    ''' Nothing is the DateTime default and acts as "no default date"; SetValue does nothing while
    ''' it holds that value.
    ''' </summary>
    Private m_DefaultValue As DateTime = Nothing

    ''' <summary>
    ''' Both are declared WithEvents so the Popup and Click handlers in the help region can be
    ''' attached to the menu created in EditContextMenu.
    ''' </summary>
    Private WithEvents myContext As System.Windows.Forms.ContextMenu
    Private WithEvents HelpMenu As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Per-field permission to stay empty, read only by ErrorCheck; False means an empty field is
    ''' reported as an input error.
    ''' </summary>
    Private m_SpaceEra As Boolean = False
    Private m_SpaceYear As Boolean = False
    Private m_SpaceMonth As Boolean = False
    Private m_SpaceDay As Boolean = False

    ''' <summary>
    ''' Replaces the control's context menu with a menu holding a single help item, whose enabled
    ''' state is set on each popup by mycontext_popup.
    ''' </summary>
    Private Sub EditContextMenu()

        myContext = New ContextMenu
        HelpMenu = New System.Windows.Forms.MenuItem("項目ヘルプ")
        myContext.MenuItems.Add(HelpMenu)
        Me.ContextMenu = myContext

    End Sub

    ''' <summary>
    ''' InitializeComponent must run first because the combos it creates are what the later steps
    ''' and every property use.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        m_ObjDateUtil = New DateUtil()

        Me.EditContextMenu()
        'InitializeComponent の呼び出しの後で初期化を追加します。

    End Sub

#Region "プロパティ"

    ''' <summary>
    ''' 和暦年月日を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>見える項目条件下に、入力された項目と日付と異なる場合は例外が発生します。</remarks>
    <System.ComponentModel.Browsable(False)> _
    Public Property Value() As Date
        Get

            ' Clamps the parts first, so out-of-range typed values such as day 31 in a 30-day
            ' month come back as the nearest valid date instead of failing the conversion.
            Me.AdjustDate()
            ' Any empty part, visible or not, makes the value Nothing (the DateTime default),
            ' which DBValue maps to DBNull.
            If Me.cmbEra.Text = "" Or Me.cmbYear.Text = "" Or Me.cmbMonth.Text = "" Or Me.cmbDay.Text = "" Then
                Return Nothing
            End If

            ' The era is passed as its number, found from the abbreviation in the era combo by
            ' EraNumber; the other parts are parsed with CInt, which throws if the text is not
            ' numeric.
            Return Me.m_ObjDateUtil.ToChristianEra(Me.EraNumber, CInt(Me.cmbYear.Text), CInt(Me.cmbMonth.Text), CInt(Me.cmbDay.Text))

        End Get
        Set(ByVal value As Date)

            ' Assigning Nothing clears the date; with EraSetting on, the era stays so the preset
            ' era survives a reset.
            If value = Nothing Then
                If m_EraSetting = False Then
                    Me.cmbEra.Text = ""
                End If
                Me.cmbYear.Text = ""
                Me.cmbMonth.Text = ""
                Me.cmbDay.Text = ""

                ' Refills any hidden fields from DefaultValue, so a cleared control with hidden
                ' parts still carries the default date in those parts.
                SetValue()
            Else

                ' Entry 0 of the era table is treated as the earliest era, so any date before its
                ' start date is refused with an exception rather than converted.
                If Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(0).StartDate > value Then
                    Throw New Pap05ArgumentException("指定された日付は日付コントロールの対応範囲外です。")
                End If

                ' The era combo always holds the abbreviation, never the full name; the other
                ' getters convert it back with cmbEraConv.
                Dim objJapaneseEra As JapaneseEra = Me.m_ObjDateUtil.ToJapaneseEra(value)
                Me.cmbEra.Text = objJapaneseEra.Abbreviation
                Me.cmbYear.Text = objJapaneseEra.Year.ToString()
                Me.cmbMonth.Text = objJapaneseEra.Month.ToString()
                Me.cmbDay.Text = objJapaneseEra.Day.ToString()

            End If

        End Set
    End Property

    ''' <summary>
    ''' データセットへの設定値です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public Property DBValue() As Object
        Get
            ' Reads Value twice, so AdjustDate runs twice; both reads see the same clamped texts.
            If Me.Value = Nothing Then
                Return System.DBNull.Value
            Else
                Return Me.Value
            End If
        End Get
        Set(ByVal value As Object)
            ' DBNull clears the control; any other object is converted with CDate, which throws
            ' for values that cannot become a date.
            If TypeOf value Is System.DBNull Then
                Me.Value = Nothing
            Else
                Me.Value = CDate(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 和暦-元号を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property Era() As String
        Get
            ' Returns the full era name matching the abbreviation in the combo, or an empty string
            ' when nothing matches.
            Return Me.cmbEraConv(Me.cmbEra.Text)
        End Get
        Set(ByVal Value As String)
            ' Written as given without lookup; an unknown text is cleared the next time AdjustDate
            ' runs.
            Me.cmbEra.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' 和暦-元号を設定、取得します。ただし、元号は「E」(昭和)等の簡易表記とします。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property EraNumber() As Integer
        Get
            ' Maps abbreviation to name, then finds the era whose name matches and returns its
            ' number.
            For ii As Integer = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                If Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii).Name = Me.cmbEraConv(Me.cmbEra.Text) Then
                    Return Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii).EraNumber
                End If
            Next
            ' Zero is returned for an empty or unknown era text.
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' Cleared first, so a number matching no era leaves the era field empty; if several
            ' entries share the number, the last one wins.
            Me.cmbEra.Text = ""
            For ii As Integer = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                If Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii).EraNumber = value Then
                    Me.cmbEra.Text = Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii).Abbreviation
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' 和暦-年を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property Year() As Integer
        Get
            ' Year, Month and Day go through the NullReplace helpers rather than CInt, so an empty
            ' field is handled by those helpers instead of throwing here.
            Return NullReplace.NInt(Me.cmbYear.Text)
        End Get
        Set(ByVal Value As Integer)
            Me.cmbYear.Text = NullReplace.NStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' 和暦-月を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property Month() As Integer
        Get
            Return NullReplace.NInt(Me.cmbMonth.Text)
        End Get
        Set(ByVal Value As Integer)
            Me.cmbMonth.Text = NullReplace.NStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' 和暦-日を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property Day() As Integer
        Get
            Return NullReplace.NInt(Me.cmbDay.Text)
        End Get
        Set(ByVal Value As Integer)
            Me.cmbDay.Text = NullReplace.NStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' 自動サイズ調整を行うか設定、取得を行います。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("各コントロールの配置を、全体のサイズに応じて自動的に変更します")> _
    Public Property AutoSize() As Boolean
        Get
            Return Me.m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            ' Only stores the flag; the layout is not redone until the next call of
            ' SetControlSize, such as on resize.
            Me.m_AutoSize = Value
        End Set
    End Property

    ''' <summary>
    ''' ドロップダウンボタン幅を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("ドロップダウンボタンの幅を設定、取得します。")> _
    <System.ComponentModel.DefaultValue(10)> _
    Public Property ButtonWidth() As Integer
        Get
            Return Me.m_ButtonWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_ButtonWidth = Value
            ' The width setters and LblFontSize re-run the layout at once, and SetControlSize
            ' applies nothing while AutoSize is False.
            Me.SetControlSize()
        End Set
    End Property

    ''' <summary>
    ''' 和暦-[元号]幅を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("元号欄の幅を設定、取得します。")> _
    <System.ComponentModel.DefaultValue(20)> _
    Public Property CmbEraWidth() As Integer
        Get
            Return Me.m_CmbEraWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_CmbEraWidth = Value
            Me.SetControlSize()
        End Set
    End Property

    ''' <summary>
    ''' 和暦-[年、月、日]幅を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("年月日欄の幅を設定、取得します。")> _
    <System.ComponentModel.DefaultValue(20)> _
    Public Property CmbNumWidth() As Integer
        Get
            Return Me.m_CmbNumWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_CmbNumWidth = Value
            Me.SetControlSize()
        End Set
    End Property


    ''' <summary>
    ''' 「.」のフォントサイズを設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("「.」のフォントサイズを設定、取得します。")> _
    <System.ComponentModel.DefaultValue(10)> _
    Public Property LblFontSize() As Integer
        Get
            Return Me.m_LblFontSize
        End Get
        Set(ByVal Value As Integer)
            Me.m_LblFontSize = Value
            SetControlSize()
        End Set
    End Property

    ''' <summary>
    ''' 和暦-元号設定入力フラグを設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("初期状態で元号を表示し、日付エラーチェックの対象外とするかを設定、取得します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property EraSetting() As Boolean
        Get
            Return Me.m_EraSetting
        End Get
        Set(ByVal Value As Boolean)
            ' Read only by Load, the Value setter and ErrorCheck, so changing it after Load does
            ' not preselect an era.
            Me.m_EraSetting = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is returned when the control is not on a form or its form is not a FormBase.
    ''' </summary>
    Private ReadOnly Property ParentFormBase() As FormBase
        Get
            ' Any other form type gives Nothing.
            If Me.ParentForm IsNot Nothing Then
                Return TryCast(Me.ParentForm, FormBase)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Nothing when there is no FormBase parent, which makes EraJigyoNendo fall back to Nothing as
    ''' well.
    ''' </summary>
    Private ReadOnly Property UserContext() As Jalnorex.Pap05.Framework.Data.UserContextData
        Get
            If ParentFormBase IsNot Nothing Then
                Return ParentFormBase.UserContext
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The date used to pick the initial era: the from or to date on the user context according to
    ''' DefaultEra, or Nothing for Latest or when no context is available.
    ''' </summary>
    Private ReadOnly Property EraJigyoNendo() As Date
        Get
            If UserContext Is Nothing Then
                Return Nothing
            Else
                Select Case DefaultEra
                    Case DefaultEraSetting.FromJigyoNendo
                        Return UserContext.Komonsaki.FromJigyoNendo
                    Case DefaultEraSetting.ToJigyoNendo
                        Return UserContext.Komonsaki.ToJigyoNendo
                    Case Else
                        Return Nothing
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Which date selects the preset era when EraSetting is on; Latest always picks the last entry
    ''' of the era table.
    ''' </summary>
    Public Enum DefaultEraSetting
        FromJigyoNendo
        ToJigyoNendo
        Latest
    End Enum

    ''' <summary>
    ''' 初期表示する元号を選択します。このプロパティはEraSettingがTrueの場合だけ有効です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("初期表示する元号を選択します。このプロパティはEraSettingがTrueの場合だけ有効です。")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DefaultEra() As DefaultEraSetting

    ''' <summary>
    ''' 元号欄に指定した日付以降の元号を設定します。指定していない場合は、すべての元号を設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("元号欄に指定した日付以降の元号を設定します。指定していない場合は、すべての元号を設定します。")> _
    Public Property EraRangeDate() As DateTime

    ''' <summary>
    ''' 元号の表示を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property VisibleEra() As Boolean
        Get
            Return Me.cmbEra.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Every Visible property re-runs the layout so hidden fields shrink to zero width and
            ' the remaining fields share the space.
            Me.cmbEra.Visible = Value
            Me.SetControlVisible()
        End Set
    End Property

    ''' <summary>
    ''' 年度の表示を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property VisibleYear() As Boolean
        Get
            Return Me.cmbYear.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.cmbYear.Visible = Value
            Me.SetControlVisible()
        End Set
    End Property

    ''' <summary>
    ''' 月の表示を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property VisibleMonth() As Boolean
        Get
            Return Me.cmbMonth.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.cmbMonth.Visible = Value
            Me.SetControlVisible()
        End Set
    End Property

    ''' <summary>
    ''' 日の表示を設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property VisibleDay() As Boolean
        Get
            Return Me.cmbDay.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.cmbDay.Visible = Value
            Me.SetControlVisible()
        End Set
    End Property

    ''' <summary>
    ''' 初期表示日時(実際の格納は行いません)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    Public Property DefaultValue() As DateTime
        Get
            ' Only read by SetValue, which copies its parts into hidden fields; the Value property
            ' is not changed by this setter.
            Return m_DefaultValue
        End Get
        Set(ByVal Value As DateTime)
            m_DefaultValue = Value
        End Set
    End Property

    ''' <summary>
    ''' 元号欄の未入力を許可するかどうかを設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property SpaceEra() As Boolean
        Get
            ' The Space flags are not tied to visibility; ErrorCheck tests the field text whether
            ' the field is shown or not.
            Return m_SpaceEra
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceEra = Value
        End Set
    End Property

    ''' <summary>
    ''' 年度欄の未入力を許可するかどうかを設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property SpaceYear() As Boolean
        Get
            Return m_SpaceYear
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceYear = Value
        End Set
    End Property

    ''' <summary>
    ''' 月欄の未入力を許可するかどうかを設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property SpaceMonth() As Boolean
        Get
            Return m_SpaceMonth
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceMonth = Value
        End Set
    End Property

    ''' <summary>
    ''' 日欄の未入力を許可するかどうかを設定、取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property SpaceDay() As Boolean
        Get
            Return m_SpaceDay
        End Get
        Set(ByVal Value As Boolean)
            m_SpaceDay = Value
        End Set
    End Property

    ''' <summary>
    ''' 元号欄を読み込み専用モードにするかどうかを取得または設定します です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("元号欄を読み込み専用モードにするかどうかを取得または設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ReadOnlyEra() As Boolean
        Get
            Return Me.cmbEra.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' The ReadOnly properties are enforced by the TextChanging handlers, which cancel
            ' every change while the flag is set.
            Me.cmbEra.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' 年度欄を読み込み専用モードにするかどうかを取得または設定します です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("年度欄を読み込み専用モードにするかどうかを取得または設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ReadOnlyYear() As Boolean
        Get
            Return Me.cmbYear.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.cmbYear.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' 月欄を読み込み専用モードにするかどうかを取得または設定します です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("月欄を読み込み専用モードにするかどうかを取得または設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ReadOnlyMonth() As Boolean
        Get
            Return Me.cmbMonth.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.cmbMonth.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' 日欄を読み込み専用モードにするかどうかを取得または設定します です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("日欄を読み込み専用モードにするかどうかを取得または設定します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property ReadOnlyDay() As Boolean
        Get
            Return Me.cmbDay.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.cmbDay.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' 元号欄でテキストとグラフィックスを表示するために使用する背景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("元号欄でテキストとグラフィックスを表示するために使用する背景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Window")> _
    Public Property BackColorEra() As System.Drawing.Color
        Get
            Return Me.cmbEra.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbEra.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 年度欄でテキストとグラフィックスを表示するために使用する背景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("年度欄でテキストとグラフィックスを表示するために使用する背景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Window")> _
    Public Property BackColorYear() As System.Drawing.Color
        Get
            Return Me.cmbYear.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbYear.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 月欄でテキストとグラフィックスを表示するために使用する背景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("月欄でテキストとグラフィックスを表示するために使用する背景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Window")> _
    Public Property BackColorMonth() As System.Drawing.Color
        Get
            Return Me.cmbMonth.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbMonth.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 日欄でテキストとグラフィックスを表示するために使用する背景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("日欄でテキストとグラフィックスを表示するために使用する背景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "Window")> _
    Public Property BackColorDay() As System.Drawing.Color
        Get
            Return Me.cmbDay.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbDay.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 元号欄でテキストとグラフィックスを表示するために使用する前景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("元号欄でテキストとグラフィックスを表示するために使用する前景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property ForeColorEra() As System.Drawing.Color
        Get
            Return Me.cmbEra.ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbEra.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 年度欄でテキストとグラフィックスを表示するために使用する前景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("年度欄でテキストとグラフィックスを表示するために使用する前景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property ForeColorYear() As System.Drawing.Color
        Get
            Return Me.cmbYear.ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbYear.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 月欄でテキストとグラフィックスを表示するために使用する前景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("月欄でテキストとグラフィックスを表示するために使用する前景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property ForeColorMonth() As System.Drawing.Color
        Get
            Return Me.cmbMonth.ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbMonth.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 日欄でテキストとグラフィックスを表示するために使用する前景色です。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("日欄でテキストとグラフィックスを表示するために使用する前景色です。")> _
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    Public Property ForeColorDay() As System.Drawing.Color
        Get
            Return Me.cmbDay.ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
            Me.cmbDay.ForeColor = value
        End Set
    End Property

#End Region

#Region "コントロール初期化"

    ''' <summary>
    ''' Runs once when the control loads: primes the combos, widens the drop-downs relative to the
    ''' widths set by the layout, then presets the era if EraSetting is on.
    ''' </summary>
    Private Sub JalnorexDateTimeEditor4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.InitComboContorl()
        ' The era list shows full names, which are longer than the abbreviation shown in the box,
        ' so its drop-down is made twice the box width; the numeric lists only get 15 pixels
        ' extra.
        Me.cmbEra.DropDownWidth = Me.cmbEra.Width * 2
        Me.cmbYear.DropDownWidth = Me.cmbYear.Width + 15
        Me.cmbMonth.DropDownWidth = Me.cmbMonth.Width + 15
        Me.cmbDay.DropDownWidth = Me.cmbDay.Width + 15
        If Me.m_EraSetting Then
            ' The last entry of the era table is taken as the latest era; a user-context date is
            ' used only when DefaultEra names one and the context supplies a date.
            If Me.DefaultEra = DefaultEraSetting.Latest OrElse Me.EraJigyoNendo.Equals(Nothing) Then
                Me.cmbEra.Text = Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1).Abbreviation
            Else
                Me.cmbEra.Text = Me.m_ObjDateUtil.ToJapaneseEra(Me.EraJigyoNendo).Abbreviation
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens and closes each combo's drop-down once while all four are hidden, then restores each
    ''' combo's own visibility, so the toggling does not show on screen.
    ''' </summary>
    Private Sub InitComboContorl()

        Dim EraFlg As Boolean = Me.cmbEra.Visible
        Dim YearFlg As Boolean = Me.cmbYear.Visible
        Dim MonthFlg As Boolean = Me.cmbMonth.Visible
        Dim DayFlg As Boolean = Me.cmbDay.Visible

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

        Me.cmbEra.Visible = EraFlg
        Me.cmbYear.Visible = YearFlg
        Me.cmbMonth.Visible = MonthFlg
        Me.cmbDay.Visible = DayFlg

    End Sub

#End Region

    ''' <summary>
    ''' Focusing first raises cmbEra.Enter, which fills the era list through SetDropDownList before
    ''' the drop-down is toggled open or closed.
    ''' </summary>
    Private Sub btnEra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEra.Click
        Me.cmbEra.Focus()
        Me.cmbEra.DroppedDown = Not Me.cmbEra.DroppedDown
    End Sub

#Region "コンボボックス初期化(Enter)"

    ''' <summary>
    ''' Each field rebuilds its list on every entry, so the choices always follow the current era,
    ''' year and month.
    ''' </summary>
    Private Sub cmbEra_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEra.Enter
        Me.SetDropDownList(EnumSetDatePart.Era)
    End Sub
    Private Sub cmbYear_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYear.Enter
        Me.SetDropDownList(EnumSetDatePart.Year)
    End Sub
    Private Sub cmbMonth_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMonth.Enter
        Me.SetDropDownList(EnumSetDatePart.Month)
    End Sub
    Private Sub cmbDay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDay.Enter
        Me.SetDropDownList(EnumSetDatePart.Day)
    End Sub

    ''' <summary>
    ''' Identifies a date part for SetDropDownList and for the layout table built in SetControlSize.
    ''' </summary>
    Public Enum EnumSetDatePart
        Era
        Year
        Month
        Day
    End Enum

    ' Dropdown setting
    Private Sub SetDropDownList(ByVal SetDatePart As EnumSetDatePart)

        ' Converted before the lists are cleared; the range lookups below take the full era name,
        ' not the abbreviation in the box.
        Dim EraText As String = Me.cmbEraConv(Me.cmbEra.Text)

        ' All four lists are cleared but only the entered field is refilled, so the other fields
        ' have empty lists until they are entered.
        Me.cmbEra.Items.Clear()
        Me.cmbYear.Items.Clear()
        Me.cmbMonth.Items.Clear()
        Me.cmbDay.Items.Clear()
        Dim Range As DateUtil.ValueRange
        Dim ii As Integer

        Select Case SetDatePart
            Case EnumSetDatePart.Era
                For ii = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
                    ' An era is listed when no range date is set, when it is the last era, or when
                    ' the range date is earlier than the next era's start. Example: eras starting
                    ' 1900, 1950 and 2000 with range date 1960 list only the second and third
                    ' eras.
                    If Me.EraRangeDate.Equals(Nothing) OrElse
                        ii = Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1 OrElse
                        Me.EraRangeDate < Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii + 1).StartDate Then
                        ' Full names are added here; cmbEra_SelectedIndexChanged swaps a picked
                        ' name for its abbreviation.
                        Me.cmbEra.Items.Add(Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii).Name)
                    End If
                Next
            ' Each numeric list needs the parts before it: year needs an era, month needs era and
            ' year, day needs all three, otherwise its list stays empty.
            Case EnumSetDatePart.Year
                If Me.cmbEra.Text = "" Then Exit Sub
                Range = Me.m_ObjDateUtil.GetYearRange(EraText)
                ' The list holds every whole number from the range minimum to maximum inclusive,
                ' as text.
                For ii = Range.Min To Range.Max
                    Me.cmbYear.Items.Add(CStr(ii))
                Next
            Case EnumSetDatePart.Month
                If Me.cmbEra.Text = "" Or Me.cmbYear.Text = "" Then Exit Sub
                Range = Me.m_ObjDateUtil.GetMonthRange(EraText, NullReplace.NInt(Me.cmbYear.Text))
                For ii = Range.Min To Range.Max
                    Me.cmbMonth.Items.Add(CStr(ii))
                Next
            Case EnumSetDatePart.Day
                If Me.cmbEra.Text = "" Or Me.cmbYear.Text = "" Or Me.cmbMonth.Text = "" Then Exit Sub
                Range = Me.m_ObjDateUtil.GetDayRange(EraText, NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))
                For ii = Range.Min To Range.Max
                    Me.cmbDay.Items.Add(CStr(ii))
                Next
        End Select

    End Sub

#End Region

#Region "コンボボックス初期化(入力)"

    ''' <summary>
    ''' Lets a single key pick an era: the digit of its era number or its symbol, compared without
    ''' case. The first era whose number or symbol matches decides.
    ''' </summary>
    Private Sub cmbEra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbEra.KeyPress

        For EraInfoCollection As Integer = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            Dim EraInfo As DateUtil.JapaneseEraInfo = Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(EraInfoCollection)
            If CStr(e.KeyChar) = CStr(EraInfo.EraNumber) Or Char.ToUpper(e.KeyChar) = Char.ToUpper(EraInfo.Symbol) Then
                ' Same range-date filter as the era list, so a key for an era excluded by
                ' EraRangeDate changes nothing.
                If Me.EraRangeDate.Equals(Nothing) OrElse
                    EraInfoCollection = Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1 OrElse
                    Me.EraRangeDate < Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(EraInfoCollection + 1).StartDate Then
                    Me.cmbEra.Text = EraInfo.Abbreviation
                End If
                ' Once a key matches an era it is always consumed, even when the filter blocked
                ' the change, so the character never reaches the box; keys that match no era are
                ' passed on.
                e.Handled = True
                Exit For
            End If

            EraInfo = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Abbreviation to full era name; an empty string when no era has that abbreviation.
    ''' </summary>
    Private Function cmbEraConv(ByVal Era As String) As String

        For EraInfoCollection As Integer = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            If Era = Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(EraInfoCollection).Abbreviation Then
                Return Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(EraInfoCollection).Name
            End If
        Next

        Return String.Empty
    End Function
    ''' <summary>
    ''' Reverse of cmbEraConv: full era name to abbreviation, or an empty string when no era has
    ''' that name.
    ''' </summary>
    Private Function cmbEraConv2(ByVal Era As String) As String

        For EraInfoCollection As Integer = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            If Era = Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(EraInfoCollection).Name Then
                Return Me.m_ObjDateUtil.JapaneseEraInfoCollectionInfo(EraInfoCollection).Abbreviation
            End If
        Next

        Return String.Empty
    End Function


    ''' <summary>
    ''' The list items are full names while the box must hold the abbreviation, so a selection is
    ''' rewritten at once.
    ''' </summary>
    Private Sub cmbEra_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEra.SelectedIndexChanged
        If Me.cmbEra.SelectedItem IsNot Nothing Then Me.cmbEra.Text = Me.cmbEraConv2(NullReplace.NStr(Me.cmbEra.SelectedItem.Content))
    End Sub

    ''' <summary>
    ''' Rejects every edit while read-only; unlike the numeric fields there is no content check, and
    ''' unknown text is cleared later by AdjustDate.
    ''' </summary>
    Private Sub cmbEra_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbEra.TextChanging
        If Me.cmbEra.ReadOnly Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub cmbYear_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbYear.TextChanging
        If Me.cmbYear.ReadOnly Then
            e.Cancel = True
            Exit Sub
        End If
        ' Clearing the field is always allowed; a non-empty proposal must be numeric and needs an
        ' era to check against.
        If e.Result <> "" Then
            If Not IsNumeric(e.Result) Then
                e.Cancel = True
                Exit Sub

            ElseIf Me.cmbEra.Text = "" Then
                e.Cancel = True
                Exit Sub
            Else
                ' Reject by default, then accept only if some value in the range starts with the
                ' proposed text, so partial input that can still grow into a valid value passes.
                Dim Range As DateUtil.ValueRange = Me.m_ObjDateUtil.GetYearRange(Me.cmbEraConv(Me.cmbEra.Text))

                e.Cancel = True
                For ii As Integer = Range.Min To Range.Max
                    ' Prefix test on plain decimal text: with a range of 1 to 28, "3" passes (3),
                    ' "30" is refused, and "05" or "1.5" are refused because no value's text
                    ' starts with them.
                    If CStr(ii).StartsWith(e.Result) Then
                        e.Cancel = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same prefix filter as the year field, with the range taken from the era and the current
    ''' year.
    ''' </summary>
    Private Sub cmbMonth_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbMonth.TextChanging
        If Me.cmbMonth.ReadOnly Then
            e.Cancel = True
            Exit Sub
        End If
        If e.Result <> "" Then
            If Not IsNumeric(e.Result) Then
                e.Cancel = True
                Exit Sub

            ElseIf Me.cmbEra.Text = "" Or Me.cmbYear.Text = "" Then
                e.Cancel = True
                Exit Sub
            Else
                Dim Range As DateUtil.ValueRange = Me.m_ObjDateUtil.GetMonthRange(Me.cmbEraConv(Me.cmbEra.Text), NullReplace.NInt(Me.cmbYear.Text))

                e.Cancel = True
                For ii As Integer = Range.Min To Range.Max
                    If CStr(ii).StartsWith(e.Result) Then
                        e.Cancel = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same prefix filter, with the day range depending on era, year and month; a later change of
    ''' year or month is not rechecked here, only clamped by AdjustDate.
    ''' </summary>
    Private Sub cmbDay_TextChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.TextChangingEventArgs) Handles cmbDay.TextChanging
        If Me.cmbDay.ReadOnly Then
            e.Cancel = True
            Exit Sub
        End If
        If e.Result <> "" Then
            If Not IsNumeric(e.Result) Then
                e.Cancel = True
                Exit Sub

            ElseIf Me.cmbEra.Text = "" Or Me.cmbYear.Text = "" Or Me.cmbMonth.Text = "" Then
                e.Cancel = True
                Exit Sub
            Else
                Dim Range As DateUtil.ValueRange = Me.m_ObjDateUtil.GetDayRange(Me.cmbEraConv(Me.cmbEra.Text), NullReplace.NInt(Me.cmbYear.Text), NullReplace.NInt(Me.cmbMonth.Text))

                e.Cancel = True
                For ii As Integer = Range.Min To Range.Max
                    If CStr(ii).StartsWith(e.Result) Then
                        e.Cancel = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Each time focus enters the control, hidden fields are refilled from DefaultValue.
    ''' </summary>
    Private Sub JalnorexDateTimeEditor4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter

        SetValue()

    End Sub

    ''' <summary>
    ''' Copies the parts of DefaultValue into hidden fields only, leaving visible fields for the
    ''' user.
    ''' </summary>
    Private Sub SetValue()
        If m_DefaultValue = Nothing Then
            Exit Sub
        End If

        ' Ends True only when no hidden field has text and at least one field is visible; the
        ' first hidden field that already holds text stops the loop with False, so existing hidden
        ' values are never overwritten.
        Dim AllVisibleFlg As Boolean = False
        For Each Cmb As JalnorexComboEditor In New JalnorexComboEditor() {Me.cmbEra, Me.cmbYear, Me.cmbMonth, Me.cmbDay}
            If Cmb.Visible Then
                AllVisibleFlg = True
            ElseIf Not Cmb.Visible And Cmb.Text <> "" Then
                AllVisibleFlg = False
                Exit For
            End If
        Next

        If AllVisibleFlg Then
            Dim tmpJapaneseEra As JapaneseEra = Me.m_ObjDateUtil.ToJapaneseEra(Me.DefaultValue)
            ' Example: with VisibleDay False and a default date whose day is 15, the day field
            ' receives "15" while era, year and month stay as typed.
            If Not Me.cmbEra.Visible Then Me.cmbEra.Text = tmpJapaneseEra.Abbreviation
            If Not Me.cmbYear.Visible Then Me.cmbYear.Text = tmpJapaneseEra.Year.ToString()
            If Not Me.cmbMonth.Visible Then Me.cmbMonth.Text = tmpJapaneseEra.Month.ToString()
            If Not Me.cmbDay.Visible Then Me.cmbDay.Text = tmpJapaneseEra.Day.ToString()
        End If
    End Sub

    Private Sub JalnorexDateTimeEditor4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

        ' The result is discarded; on leaving, the check only marks the first offending field,
        ' focuses it and shows its tip. AdjustDate is skipped here because each field's Leave
        ' already ran it.
        ErrorCheck(True)

    End Sub

    ''' <summary>
    ''' コントロールの入力状態をチェックします。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorCheck() As Boolean
        ' Public entry point; it clamps the parts before checking.
        Return ErrorCheck(False)
    End Function

    ''' <summary>
    ''' Returns True for a blank entry or a complete one; otherwise marks, focuses and tips the
    ''' first empty field that is not allowed to be empty, checked in era, year, month, day order,
    ''' and returns False.
    ''' </summary>
    Private Function ErrorCheck(ByVal isLeave As Boolean) As Boolean

        If Not isLeave Then AdjustDate()

        ' Earlier error marks are removed so only the result of this check is shown.
        Me.cmbEra.ClearError()
        Me.cmbYear.ClearError()
        Me.cmbMonth.ClearError()
        Me.cmbDay.ClearError()

        Dim AllVisibleFlg As Boolean
        Dim Cmbs As JalnorexComboEditor() = New JalnorexComboEditor() {Me.cmbEra, Me.cmbYear, Me.cmbMonth, Me.cmbDay}

        AllVisibleFlg = True
        ' Starts at index 1 when EraSetting is on, so a preset era does not count as input. If no
        ' checked visible field has text, the entry is treated as blank and valid.
        For Ii As Integer = If(Me.m_EraSetting, 1, 0) To Cmbs.Length - 1
            If Cmbs(Ii).Visible And Cmbs(Ii).Text <> "" Then
                AllVisibleFlg = False
            End If
        Next
        If AllVisibleFlg Then Return True

        ' Ends True only when no visible field is empty and at least one field is hidden; in that
        ' case the parts are clamped before the emptiness checks.
        AllVisibleFlg = False
        For Each Cmb As JalnorexComboEditor In Cmbs
            If Not Cmb.Visible Then
                AllVisibleFlg = True
            ElseIf Cmb.Visible And Cmb.Text = "" Then
                AllVisibleFlg = False
                Exit For
            End If
        Next
        If AllVisibleFlg Then AdjustDate()

        ' All four texts empty is also valid, which covers hidden fields being empty too.
        If Me.cmbEra.Text = "" And Me.cmbYear.Text = "" And Me.cmbMonth.Text = "" And Me.cmbDay.Text = "" Then
            Return True
        End If
        ' These checks read the text whatever the visibility, so a hidden field must be filled by
        ' SetValue or have its Space flag set to pass.
        If Me.cmbEra.Text = "" And Me.m_SpaceEra = False Then
            Me.cmbEra.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbEra.Focus()
            Me.cmbEra.ShowTip()
            Return False
        End If

        If Me.cmbYear.Text = "" And Me.m_SpaceYear = False Then
            Me.cmbYear.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbYear.Focus()
            Me.cmbYear.ShowTip()
            Return False
        End If

        If Me.cmbMonth.Text = "" And Me.m_SpaceMonth = False Then
            Me.cmbMonth.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbMonth.Focus()
            Me.cmbMonth.ShowTip()
            Return False
        End If

        If Me.cmbDay.Text = "" And Me.m_SpaceDay = False Then
            Me.cmbDay.SetError("日付入力エラー", "未入力の項目があります。")
            Me.cmbDay.Focus()
            Me.cmbDay.ShowTip()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Clamping on each field's leave keeps the later fields' ranges based on already corrected
    ''' earlier parts.
    ''' </summary>
    Private Sub cmb_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEra.Leave, cmbYear.Leave, cmbMonth.Leave, cmbDay.Leave
        Me.AdjustDate()
    End Sub

    ''' <summary>
    ''' Corrects the parts in order: an unknown era is cleared, then year, month and day are each
    ''' pulled into the range given by the parts before them. It stops at the first empty field,
    ''' since later ranges depend on it.
    ''' </summary>
    Private Sub AdjustDate()

        Dim EraText As String = Me.cmbEraConv(Me.cmbEra.Text)
        If Me.cmbEra.Text = "" Then Exit Sub

        Dim EraFlg As Boolean = False
        For ii As Integer = 0 To Me.m_ObjDateUtil.JapaneseEraInfoCollectionCount - 1
            If EraText = m_ObjDateUtil.JapaneseEraInfoCollectionInfo(ii).Name Then
                EraFlg = True
                Exit For
            End If
        Next

        ' The era text matched no abbreviation, so it is cleared and nothing else is checked.
        If EraFlg = False Then
            Me.cmbEra.Text = ""
            Exit Sub
        End If

        If Me.cmbYear.Text = "" Then Exit Sub
        Dim Range As DateUtil.ValueRange = Me.m_ObjDateUtil.GetYearRange(EraText)
        ' Out-of-range values are set to the nearest bound rather than rejected. Example: a year
        ' range of 1 to 31 turns "40" into "31".
        If CInt(Me.cmbYear.Text) > Range.Max Then
            Me.cmbYear.Text = Range.Max.ToString()
        ElseIf CInt(Me.cmbYear.Text) < Range.Min Then
            Me.cmbYear.Text = Range.Min.ToString()
        End If

        If Me.cmbMonth.Text = "" Then Exit Sub
        ' Uses the year just clamped, so the month range always matches the year that stays in the
        ' field.
        Range = Me.m_ObjDateUtil.GetMonthRange(EraText, CInt(Me.cmbYear.Text))
        If CInt(Me.cmbMonth.Text) > Range.Max Then
            Me.cmbMonth.Text = Range.Max.ToString()
        ElseIf CInt(Me.cmbMonth.Text) < Range.Min Then
            Me.cmbMonth.Text = Range.Min.ToString()
        End If

        If Me.cmbDay.Text = "" Then Exit Sub
        ' Example: day "31" where the day range ends at 30 becomes "30"; the year and month clamps
        ' above must run first for this range to be right.
        Range = Me.m_ObjDateUtil.GetDayRange(EraText, CInt(Me.cmbYear.Text), CInt(Me.cmbMonth.Text))
        If CInt(Me.cmbDay.Text) > Range.Max Then
            Me.cmbDay.Text = Range.Max.ToString()
        ElseIf CInt(Me.cmbDay.Text) < Range.Min Then
            Me.cmbDay.Text = Range.Min.ToString()
        End If

    End Sub

    ''' <summary>
    ''' Marks or clears all four fields together, for callers that validate the control as a whole.
    ''' </summary>
    Public Sub SetError()
        Me.cmbEra.SetError()
        Me.cmbYear.SetError()
        Me.cmbMonth.SetError()
        Me.cmbDay.SetError()
    End Sub

    Public Sub ClearError()
        Me.cmbEra.ClearError()
        Me.cmbYear.ClearError()
        Me.cmbMonth.ClearError()
        Me.cmbDay.ClearError()
    End Sub

    ''' <summary>
    ''' The layout is recalculated before the base resize handling runs.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Me.SetControlSize()
        MyBase.OnResize(e)
    End Sub

    Private Sub SetControlVisible()
        Me.SetControlSize()
    End Sub

    ''' <summary>
    ''' Enforces that the visible parts form one unbroken run: once a visible part has been followed
    ''' by a hidden one, any later visible part throws. Example: era shown, year hidden, month shown
    ''' throws at the month.
    ''' </summary>
    Private Sub CheckVisibleFormat(ByVal PartVisible As Boolean, ByRef FlgVisible As Boolean, ByRef FlgVisibleEnd As Boolean)
        If PartVisible Then
            If FlgVisibleEnd Then Throw New Pap05ArgumentException("日付コントロールの表示形式が不正です。")
            FlgVisible = True
        Else
            If FlgVisible = True Then FlgVisibleEnd = True
        End If
    End Sub

    ''' <summary>
    ''' One layout row per date part: its combo, the separator placed before it, the drop-down
    ''' button after it, and its width weight.
    ''' </summary>
    Private Structure DateObject
        Public partFlg As EnumSetDatePart
        Public cmbObj As JalnorexComboEditorForUserControl
        Public lblObj As JalnorexLabel
        Public btnObj As JalnorexButton
        Public cmbWidth As Integer
    End Structure

    ''' <summary>
    ''' Sizes the pieces to fill the control: the button and separators of visible parts take fixed
    ''' widths, and the rest is split among visible combos in proportion to their weights.
    ''' </summary>
    Private Sub SetControlSize()
        Dim DateObjects(3) As DateObject
        ' With AutoSize off, sizes and positions are left as they are; SetControlPosition is not
        ' called either.
        If Me.m_AutoSize = False Then Exit Sub

        Me.cmbEra.Height = Me.Height
        Me.cmbYear.Height = Me.Height
        Me.cmbMonth.Height = Me.Height
        Me.cmbDay.Height = Me.Height
        Me.btnEra.Height = Me.Height
        ' Separators are half the control height and are placed in the lower half by
        ' SetControlPosition.
        Me.lblSeparator1.Height = CInt(Me.Height / 2)
        Me.lblSeparator2.Height = CInt(Me.Height / 2)

        ' A new font is created on every layout pass so LblFontSize takes effect immediately.
        Me.lblSeparator1.Font = New System.Drawing.Font(Me.lblSeparator1.Font.FontFamily, m_LblFontSize)
        Me.lblSeparator2.Font = New System.Drawing.Font(Me.lblSeparator2.Font.FontFamily, m_LblFontSize)

        Dim TmpWidth As Integer = Me.Width
        Dim ii, jj, CmbAllWidth As Integer

        CmbAllWidth = 0
        jj = 0
        With DateObjects(0)
            .partFlg = EnumSetDatePart.Era
            .cmbObj = Me.cmbEra
            .lblObj = Nothing
            .btnObj = Me.btnEra
            .cmbWidth = Me.m_CmbEraWidth
        End With
        With DateObjects(1)
            .partFlg = EnumSetDatePart.Year
            .cmbObj = Me.cmbYear
            .lblObj = Nothing
            .btnObj = Nothing
            .cmbWidth = Me.m_CmbNumWidth
        End With
        With DateObjects(2)
            .partFlg = EnumSetDatePart.Month
            .cmbObj = Me.cmbMonth
            .lblObj = Me.lblSeparator1
            .btnObj = Nothing
            .cmbWidth = Me.m_CmbNumWidth
        End With
        With DateObjects(3)
            .partFlg = EnumSetDatePart.Day
            .cmbObj = Me.cmbDay
            .lblObj = Me.lblSeparator2
            .btnObj = Nothing
            .cmbWidth = Me.m_CmbNumWidth
        End With

        For ii = 0 To DateObjects.Length - 1
            ' 1 for a visible combo and 0 for a hidden one; multiplying by it gives hidden parts
            ' zero width and removes them from the total.
            jj = CInt(IIf(DateObjects(ii).cmbObj.Visible = True, 1, 0))
            If DateObjects(ii).btnObj IsNot Nothing Then
                DateObjects(ii).btnObj.Visible = DateObjects(ii).cmbObj.Visible
                DateObjects(ii).btnObj.Width = jj * Me.m_ButtonWidth
                TmpWidth -= jj * DateObjects(ii).btnObj.Width
            End If
            If DateObjects(ii).lblObj IsNot Nothing Then
                DateObjects(ii).lblObj.Visible = DateObjects(ii).cmbObj.Visible
                DateObjects(ii).lblObj.Width = jj * Me.m_LblWidth
                TmpWidth -= jj * DateObjects(ii).lblObj.Width
            End If
            CmbAllWidth += jj * DateObjects(ii).cmbWidth
        Next

        ' Width cannot go negative when the fixed pieces are wider than the control; combos then
        ' get zero width.
        If TmpWidth < 0 Then TmpWidth = 0

        For ii = 0 To DateObjects.Length - 1
            With DateObjects(ii)
                If DateObjects(ii).cmbObj.Visible Then
                    ' Share = remaining width × weight ÷ sum of visible weights, rounded down.
                    ' Example: width 100 with defaults gives 100 − 10 − 5 − 5 = 80, weights 80, so
                    ' each combo is 20; hiding the era gives 90 ÷ 60 × 20 = 30 each. Only visible
                    ' combos divide, so all hidden never divides by zero.
                    DateObjects(ii).cmbObj.Width = Math.RoundDown(((TmpWidth * DateObjects(ii).cmbWidth) / CmbAllWidth), 0)
                Else
                    DateObjects(ii).cmbObj.Width = 0
                End If
            End With
        Next

        ' Positions depend on the widths just set, so this must follow the sizing.
        Me.SetControlPosition()

    End Sub

    ''' <summary>
    ''' Places the pieces left to right as era, button, year, separator, month, separator, day;
    ''' pieces with zero width take no space, so hidden parts collapse.
    ''' </summary>
    Public Sub SetControlPosition()

        Me.cmbEra.Top = 0
        Me.cmbYear.Top = 0
        Me.cmbMonth.Top = 0
        Me.cmbDay.Top = 0
        Me.lblSeparator1.Top = CInt(Me.Height / 2)
        Me.lblSeparator2.Top = CInt(Me.Height / 2)
        ' The button is aligned to the bottom edge, which for a button of full control height is
        ' the top as well.
        Me.btnEra.Top = Me.Height - Me.btnEra.Height

        Dim TmpLeft As Integer = 0

        Me.cmbEra.Left = TmpLeft
        TmpLeft += Me.cmbEra.Width

        Me.btnEra.Left = TmpLeft
        TmpLeft += Me.btnEra.Width

        Me.cmbYear.Left = TmpLeft
        TmpLeft += Me.cmbYear.Width

        Me.lblSeparator1.Left = TmpLeft
        TmpLeft += Me.lblSeparator1.Width

        Me.cmbMonth.Left = TmpLeft
        TmpLeft += Me.cmbMonth.Width

        Me.lblSeparator2.Left = TmpLeft
        TmpLeft += Me.lblSeparator2.Width

        Me.cmbDay.Left = TmpLeft
        TmpLeft += Me.cmbDay.Width

    End Sub

#Region "項目ヘルプ"

    ''' <summary>
    ''' Only acts while item-help mode is on, restoring the normal cursor.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If HelpController.Instance.IsItemHelp = False Then Exit Sub
        ResetCursor()
    End Sub

    ''' <summary>
    ''' Only acts while item-help mode is off, switching the cursor to the help cursor.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp Then Exit Sub
        Me.Cursor = Cursors.Arrow
        Me.Cursor = Cursors.Help
    End Sub

    ''' <summary>
    ''' In item-help mode a click shows this control's help instead of the base handling, so
    ''' MouseDown is not raised.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If HelpController.Instance.IsItemHelp Then
            HelpController.Instance.ShowItemHelp(Me)
        Else
            MyBase.OnMouseDown(e)
        End If

    End Sub

    ''' <summary>
    ''' The help item is enabled only on a FormBase form, which HelpMenu_Click needs for its cast.
    ''' </summary>
    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles myContext.Popup
        If TypeOf Me.FindForm Is FormBase Then
            Me.HelpMenu.Enabled = True
        Else
            Me.HelpMenu.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Switches the form into item-help mode and immediately shows help for this control.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))
        HelpController.Instance.ShowItemHelp(Me)
    End Sub

#End Region

#Region "Enterキーイベント追加"

    Public Event KeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs)
    ''' <summary>
    ''' KeyExit is re-raised only when the key leaves the group: backward from the first visible
    ''' field, or forward from the last field of the first run of visible fields.
    ''' </summary>
    Private Sub RaiseKeyExit(ByVal sender As Object, ByVal e As GrapeCity.Win.Input.KeyExitEventArgs) Handles cmbEra.KeyExit, cmbYear.KeyExit, cmbMonth.KeyExit, cmbDay.KeyExit

        ' First is the first visible combo; last is the combo before the first hidden one that
        ' follows a visible one, falling back to the day combo when no such gap exists.
        Dim FirstVisibleCmb As JalnorexComboEditor = Nothing
        Dim LastVisibleCmb As JalnorexComboEditor = Nothing
        Dim Cmbs As JalnorexComboEditor() = New JalnorexComboEditor() {Me.cmbEra, Me.cmbYear, Me.cmbMonth, Me.cmbDay}
        For ii As Integer = 0 To Cmbs.Length - 1
            If FirstVisibleCmb Is Nothing And Cmbs(ii).Visible Then
                FirstVisibleCmb = Cmbs(ii)
            ElseIf Not FirstVisibleCmb Is Nothing And LastVisibleCmb Is Nothing And Not Cmbs(ii).Visible And ii > 0 Then
                LastVisibleCmb = Cmbs(ii - 1)
            End If
        Next
        ' Example: era and year visible, month and day hidden gives first = era, last = year; all
        ' visible gives no gap, so last falls back to day.
        If LastVisibleCmb Is Nothing Then LastVisibleCmb = Me.cmbDay
        ' And binds tighter than Or, so this reads as backward from the first field, or forward
        ' from the last field; moves between inner fields stay inside the control.
        If sender Is FirstVisibleCmb And e.Key = GrapeCity.Win.Input.ExitKeys.Backward Or
            sender Is LastVisibleCmb And e.Key = GrapeCity.Win.Input.ExitKeys.Forward Then
            RaiseEvent KeyExit(sender, e)
        End If
    End Sub

#End Region

#Region "ヘルプコントロールの制御"

    ''' <summary>
    ''' Holds a control reference for the help framework; nothing here reads it except this getter.
    ''' </summary>
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements Jalnorex.Pap05.Framework.UI.IJalnorexHelpControl.GetHelpControl
        Return Me.m_HelpControl
    End Function

    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements Jalnorex.Pap05.Framework.UI.IJalnorexHelpControl.SetHelpControl
        Me.m_HelpControl = HelpControl
    End Sub

#End Region

    ''' <summary>
    ''' Designer for this control, attached by the attribute on the class; it removes DBValue from
    ''' the properties the designer shows, so DBValue is not edited or serialised at design time.
    ''' </summary>
    Friend Class Design
        Inherits System.Windows.Forms.Design.ControlDesigner

        Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
            Properties.Remove("DBValue")
            MyBase.PostFilterProperties(Properties)
        End Sub

    End Class

End Class
