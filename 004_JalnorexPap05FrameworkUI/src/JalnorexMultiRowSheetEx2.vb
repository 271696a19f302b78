' Extends a multi-row grid sheet with designer-visible settings: item help, function-key flags,
' Enter and Tab movement, focus, striping and overwrite colours, and tooltip options. Focus, key,
' help and tooltip work is delegated to Controller, which the constructor creates with a reference
' to this sheet. Number cells keep null apart from zero through two flags: OnLeaveEdit sets
' NullValueFlg and NullValueSet applies it when a cell or the sheet is left; OnEnter and
' OnEnteredCell set SetZeroFlg and OnEnterEdit consumes it. GetDBValue and SetDBValue convert
' between cell values and database values, with range checks when writing.
Option Strict Off
Imports System.ComponentModel

Public Class JalnorexMultiRowSheetEx2
    Inherits GrapeCity.Win.ElTabelle.MultiRowSheet
    Implements IJalnorexHelpControl

    ''ツールチップフォームのクラスコントローラーを生成
    Public Controller As JalnorexMultiRowSheetControllerEx2
    ''' <summary>
    ''' Assigned once in the constructor from FindForm; this class declares no handlers for its
    ''' events.
    ''' </summary>
    Private WithEvents MyForm As System.Windows.Forms.Form

#Region "Property"

#Region "項目ヘルプ表示用プロパティ"
    ''' <summary>項目ヘルプ表示バラメータ</summary>
    Private m_HelpKind As Data.FwkConst.MultiRowSheetHelpKind = Global.Jalnorex.Pap05.Framework.Data.FwkConst.MultiRowSheetHelpKind.All

    ''' <summary>項目ヘルプの表示タイプを取得または設定します。</summary>
    <Category("Jalnorex"), Description("項目ヘルプの表示タイプを設定を取得 または設定します。"), _
     DefaultValue(GetType(Data.FwkConst.MultiRowSheetHelpKind), "All")> _
    Public Property HelpKind() As Data.FwkConst.MultiRowSheetHelpKind
        Get
            Return m_HelpKind
        End Get
        Set(ByVal Value As Data.FwkConst.MultiRowSheetHelpKind)
            m_HelpKind = Value
        End Set
    End Property

    ''' <summary>項目ヘルプ表示コントロールオブジェクト</summary>
    Private m_HelpControl As Windows.Forms.Control

    ''' <summary>セットする項目ヘルプ表示コントロールオブジェクトを指定します。</summary>
    Public Sub SetHelpControl(ByVal HelpControl As Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Once a control is set here, mouse-down and header clicks in item-help mode show help for
        ' this control instead of looking up help for the clicked cell.
        m_HelpControl = HelpControl
    End Sub

    ''' <summary>項目ヘルプ表示コントロールオブジェクト指定の取得します。</summary>
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    ''' <summary>マウスカーソルを通常に戻します。</summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        'クロスカーソルでないなら処理を抜ける
        If HelpController.Instance.IsItemHelp = False Then

            ' Outside item-help mode the cursor is left alone. The cross cursor is cleared only
            ' while IsItemHelp is True.
            Return
        End If
        'ヘルプカーソルを消去
        Me.CrossCursor = Nothing
    End Sub

    ''' <summary>マウスカーソルをクロスカーソルに変更します。</summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        'クロスカーソルなら処理を抜ける
        If HelpController.Instance.IsItemHelp = True Then
            ' The Help cursor is set only while IsItemHelp is False, the reverse of
            ' ClearHelpCursor's test. Which branch runs depends on whether the caller toggles help
            ' mode before or after calling.
            Return
        End If
        Me.CrossCursor = Cursors.Help 'ヘルプカーソルを設定
    End Sub

#End Region

#Region "F2キー無効プロパティ"
    ''' <summary>F2キー押下によるセル値削除を無効にするか否かの値</summary>
    Private m_InvaridF2 As Boolean = True

    ''' <summary>F2キー押下によるセル値削除を無効にするか否かの値を取得または設定します。</summary>
    <Category("Jalnorex"), Description("F2キー押下によるセル値削除を無効にする設定を取得 または設定します。")>
    <DefaultValue(True)>
    Public Property InvaridF2() As Boolean

        Get
            Return m_InvaridF2
        End Get
        Set(ByVal Value As Boolean)
            m_InvaridF2 = Value
        End Set
    End Property
#End Region

#Region "F4キー無効プロパティ"
    ''' <summary>F4キー押下によるドロップダウン表示を無効にするか否かの値</summary>
    Private m_InvaridF4 As Boolean = True

    ''' <summary>F4キー押下によるドロップダウン表示を無効にするか否かの値を取得または設定します。</summary>
    <Category("Jalnorex"), Description("F4キー押下によるドロップダウン表示を無効にする設定を取得 または設定します。")>
    <DefaultValue(True)> _
    Public Property InvaridF4() As Boolean
        Get
            Return m_InvaridF4
        End Get
        Set(ByVal Value As Boolean)
            m_InvaridF4 = Value
        End Set
    End Property
#End Region

#Region "F5無効プロパティ"
    ''' <summary>F5キー押下による現在日付入力を無効にするか否かの値を表します。</summary>
    Private m_InvaridF5 As Boolean = True

    ''' <summary>F5キー押下による現在日付入力を無効にするか否かの値を取得または設定します。</summary>
    <Category("Jalnorex")> _
    <DefaultValue(True)> _
    <Description("F5キー押下による現在日付入力を無効にする設定を取得 または設定します。")>
    Public Property InvaridF5() As Boolean
        Get
            Return m_InvaridF5
        End Get
        Set(ByVal Value As Boolean)
            m_InvaridF5 = Value
        End Set
    End Property
#End Region

#Region "エンターキーで移動方向を設定用プロパティ"
    ''' <summary>移動方向の定数</summary>
    Public Enum Direction
        ''' <summary>横</summary>
        Horizontal
        ''' <summary>縦</summary>
        Vertical
    End Enum

    ''' <summary>エンターキー押下時のアクティブセルの行内での移動の向きを表す値[横・縦]を表します。</summary>
    Private m_EnterMoveDirection As JalnorexMultiRowSheetEx2.Direction = JalnorexMultiRowSheetEx2.Direction.Horizontal

    ''' <summary>エンターキー押下時のアクティブセルの移動の向きを表す値[横・縦]を取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(GetType(Direction), "Horizontal")>
    <Description("エンターキー押下時のアクティブセルの移動方向を取得 または設定します。")>
    Public Property EnterMoveDirection() As Direction
        Get
            Return m_EnterMoveDirection
        End Get
        Set(ByVal Value As Direction)
            m_EnterMoveDirection = Value
        End Set
    End Property

#End Region

#Region "エンターキーで最終セルから移動時用プロパティ"
    ''' <summary>最終セルからエンターキー押下時に通常の[次の列に移動]を行うか否かの値を表す定数</summary>
    Public Enum LastCellEnter
        '''<summary>最上行の先頭セルに移動</summary>
        TopCell
        '''<summary>次コントロールへ移動</summary>
        NextControl
        '''<summary>シート末尾に行を追加する</summary>
        AddLine
    End Enum

    ''' <summary>最終セルからエンターキー押下時に通常の[次の列に移動]を行うか否かの値を表します。</summary>
    Private m_LastEnter As LastCellEnter = LastCellEnter.NextControl

    ''' <summary>最終セルからエンターキー押下時に通常の[次の列に移動]を行うか否かの値を取得または設定します。</summary>
    <Category("Jalnorex"), Description("最終セルでエンターキーを押下した時の動作を取得 または設定します。"), _
     DefaultValue(GetType(JalnorexMultiRowSheetEx2.LastCellEnter), "NextControl")> _
    Public Property LastEnter() As LastCellEnter
        Get
            Return m_LastEnter
        End Get
        Set(ByVal Value As LastCellEnter)
            m_LastEnter = Value
        End Set
    End Property
#End Region

#Region "スクロールバーの自動表示プロパティ"
    ''' <summary>スクロールバーを自動表示するか否かの設定を取得または設定します。</summary>
    Private m_AutoScroll As Boolean = False

    ''' <summary>スクロールバーを自動表示するか否かの設定を取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(False)>
    <Description("スクロールバーを自動表示する設定を取得 または設定します。")>
    Public Property AutoScroll() As Boolean
        Get
            Return m_AutoScroll
        End Get
        Set(ByVal Value As Boolean)
            m_AutoScroll = Value
        End Set
    End Property

#End Region

#Region "セルのアクティブ表示タイプ"
    ''' <summary>アクティブセルの背景色プロパティ</summary>
    Private m_FocusBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(244, 226, 189)

    ''' <summary>フォーカスを受取ったセルの背景色を表す値を取得または設定します。</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "244,226,189")> _
    <Description("フォーカスを受取ったセルの背景色を取得 または設定します。")>
    Public Property FocusBackColor() As System.Drawing.Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusBackColor = Value
        End Set
    End Property

    Private m_FocusForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>アクティブセルのフォアカラープロパティ</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    <Description("フォーカスを受取ったセルの背景色を取得 または設定します。")>
    Public Property FocusForeColor() As System.Drawing.Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusForeColor = Value
        End Set
    End Property

#End Region

#Region "行単位のセルカラー設定"

    Private m_AlterLineColor As Boolean = False

    ''' <summary>一行おきにセルの背景色を変更するか否かの設定を取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(False)>
    <Description("一行おきにセルの背景色を変更するかの設定を取得 または設定します。")>
    Public Property AlterLineColor() As Boolean
        Get
            Return m_AlterLineColor
        End Get
        Set(ByVal Value As Boolean)
            m_AlterLineColor = Value
            ' Invalidate forces a repaint so a striping change shows at once. The focus-colour
            ' setters in this region do not call it, so their changes appear only on the next
            ' repaint.
            Invalidate()
        End Set
    End Property


    Private m_OddBackColor As System.Drawing.Color = System.Drawing.Color.White

    ''' <summary>奇数行のセルの背景色を取得または設定します。</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "White")> _
    <Description("行毎の色変更を行う時の、奇数行のセルの背景色を取得 または設定します。")>
    Public Property OddBackColor() As System.Drawing.Color
        Get
            Return m_OddBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OddBackColor = Value
            Invalidate()
        End Set
    End Property


    Private m_OddForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>奇数行のセルのフォアカラーを取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")>
    <Description("行毎の色変更を行う時の、奇数行のセルのフォアカラーを取得 または設定します。")>
    Public Property OddForeColor() As System.Drawing.Color
        Get
            Return m_OddForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OddForeColor = Value
            Invalidate()
        End Set
    End Property

    Private m_OddFocusBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(244, 226, 189)
    ''' <summary>奇数行のセル選択時の背景色を取得または設定します。</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "244,226,189")> _
    <Description("行毎の色変更を行う時の、奇数行のセル選択時の背景色を取得 または設定します。")>
    Public Property OddFocusBackColor() As System.Drawing.Color
        Get
            Return m_OddFocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OddFocusBackColor = Value
        End Set
    End Property

    Private m_OddFocusForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>奇数行のセル選択時フォアカラーを取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")>
    <Description("行毎の色変更を行う時の、奇数行のセル選択時のフォアカラーを取得 または設定します。")>
    Public Property OddFocusForeColor() As System.Drawing.Color
        Get
            Return m_OddFocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OddFocusForeColor = Value
        End Set
    End Property

    Private m_EvenBackColor As System.Drawing.Color = System.Drawing.Color.White

    ''' <summary>偶数行のセルの背景色を取得または設定します。</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "White")> _
    <Description("行毎の色変更を行う時の、偶数行のセルの背景色を取得 または設定します。")>
    Public Property EvenBackColor() As System.Drawing.Color
        Get
            Return m_EvenBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_EvenBackColor = Value
            Invalidate()
        End Set
    End Property


    Private m_EvenForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>偶数行のセルのフォアカラーを取得または設定します。</summary>
    <Category("Jalnorex"), _
     Description("行毎の色変更を行う時の、偶数行のセルのフォアカラーを取得 または設定します。"), _
     DefaultValue(GetType(System.Drawing.Color), "WindowText")>
    Public Property EvenForeColor() As System.Drawing.Color
        Get
            Return m_EvenForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_EvenForeColor = Value
            Invalidate()
        End Set
    End Property

    Private m_EvenFocusBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(244, 226, 189)
    ''' <summary>偶数行のセル選択時の背景色を取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(GetType(System.Drawing.Color), "244,226,189")>
    <Description("行毎の色変更を行う時の、偶数行のセル選択時の背景色を取得 または設定します。")>
    Public Property EvenFocusBackColor() As System.Drawing.Color
        Get
            Return m_EvenFocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_EvenFocusBackColor = Value
        End Set
    End Property

    Private m_EvenFocusForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>偶数行のセル選択時のフォアカラーを取得または設定します。</summary>
    <Category("Jalnorex")>
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")>
    <Description("行毎の色変更を行う時の、偶数行のセル選択時のフォアカラーを取得 または設定します。")>
    Public Property EvenFocusForeColor() As System.Drawing.Color
        Get
            Return m_EvenFocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_EvenFocusForeColor = Value
        End Set
    End Property

#End Region

#Region "上書きモードの色変更関連"

    Private m_UseOverWriteBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(216, 228, 248)
    ''' <summary>上書きモード可能セルのバックカラープロパティ</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "216,228,248")> _
    <Description("上書きモード可能セルのバックカラーの色を選択")>
    Public Property UseOverWriteBackColor() As System.Drawing.Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_UseOverWriteBackColor = Value
        End Set
    End Property

    Private m_UseOverWriteForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>上書きモード可能セルのフォアカラープロパティ</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    <Description("上書きモード可能セルのフォアカラーの色を選択")>
    Public Property UseOverWriteForeColor() As System.Drawing.Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_UseOverWriteForeColor = Value
        End Set
    End Property

    Private m_OverWriteBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(216, 228, 187)
    ''' <summary>上書きモード中のセルバックカラープロパティ</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "216,228,187")> _
    <Description("上書きモードのバックカラーの色を選択")>
    Public Property OverWriteBackColor() As System.Drawing.Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OverWriteBackColor = Value
        End Set
    End Property

    Private m_OverWriteForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    ''' <summary>上書きモード中のセルフォアカラープロパティ</summary>
    <Category("Jalnorex")> _
    <DefaultValue(GetType(System.Drawing.Color), "WindowText")> _
    <Description("上書きモードのフォアカラーの色を選択")>
    Public Property OverWriteForeColor() As System.Drawing.Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_OverWriteForeColor = Value
        End Set
    End Property

#End Region

#Region "ツールチップラベルの表示のための定義値"

    ''' <summary>ツールチップ表示の判定</summary>
    Private m_UseToolTip As Boolean = False

    ''' <summary>ツールチップラベルを有効にする設定を取得または設定します。</summary>
    <Category("Jalnorex"), Description("ツールチップラベルを有効にする設定を取得または設定します。"), _
     DefaultValue(False)> _
    Public Property UseToolTip() As Boolean
        Get
            ' Read by the mouse-move and mouse-wheel handlers. A tooltip is placed only when this
            ' is True and MaxMRows is above zero.
            Return m_UseToolTip
        End Get
        Set(ByVal value As Boolean)
            m_UseToolTip = value
        End Set
    End Property


    ''' <summary>カスタムツールチップラベルの適応判定</summary>
    Private m_IsUseCustomToolTipInfo As Boolean = False

    ''' <summary>カスタムツールチップラベルを有効にする設定を取得または設定します。</summary>
    <Category("Jalnorex"), Description("カスタムツールチップラベルを有効にする設定を取得または設定します。"), _
     DefaultValue(False)> _
    Public Property IsUseCustomToolTipInfo() As Boolean
        Get
            ' When True, only the custom path is used. If CustomToolTipInfo is empty, no tooltip
            ' is placed at all and the standard label is not used in its place.
            Return m_IsUseCustomToolTipInfo
        End Get
        Set(ByVal value As Boolean)
            m_IsUseCustomToolTipInfo = value
        End Set
    End Property

    ''' <summary>カスタムツールチップラベルデータコレクション</summary>
    Private m_CustomToolTipInfo As Data.SheetToolTipDataCollection = New Data.SheetToolTipDataCollection()

    ''' <summary>ツールチップラベルデータコレクションを取得または設定します。</summary>
    <Category("Jalnorex"), Description("カスタムツールチップラベルデータコレクションを取得または設定します。")>
    Public Property CustomToolTipInfo() As Data.SheetToolTipDataCollection
        Get
            Return m_CustomToolTipInfo
        End Get
        Set(ByVal value As Data.SheetToolTipDataCollection)
            ' The mouse handlers read Count on this collection whenever custom tooltips are
            ' active, so it must hold a collection, not Nothing, while UseToolTip and
            ' IsUseCustomToolTipInfo are both True.
            m_CustomToolTipInfo = value
        End Set
    End Property

    ''' <summary>ツールチップラベルの下方向にずらす割合</summary>
    Private m_ToolTipDisplayPositionLowerRate As Decimal = 0


    ''' <summary>ツールチップラベルの表示位置を下方向へずらす割合を取得または設定します。</summary>
    <Category("Jalnorex"), Description("ツールチップラベルの表示位置を下方向へずらす割合を取得または設定します。")>
    <DefaultValue(CDec(0))> _
    Public Property ToolTipDisplayPositionLowerRate() As Decimal
        Get
            Return m_ToolTipDisplayPositionLowerRate
        End Get
        Set(ByVal value As Decimal)
            m_ToolTipDisplayPositionLowerRate = value
        End Set
    End Property


    ''' <summary>ツールチップラベルの表示位置をずらすポイント</summary>
    Private _ToolTipDisplayAdjustYPosition As Integer = 0

    ''' <summary>ツールチップラベルの表示位置をずらすポイントを取得または設定します。</summary>
    <Category("Jalnorex"), Description("ツールチップラベルの表示位置をずらすポイントを取得または設定します。")>
    <DefaultValue(0)>
    Public Property ToolTipDisplayAdjustYPosition() As Integer
        Get
            Return _ToolTipDisplayAdjustYPosition
        End Get
        Set(ByVal value As Integer)
            _ToolTipDisplayAdjustYPosition = value
        End Set
    End Property

    ''' <summary>ツールチップラベルの表示位置を下方向へずらす割合について、マージされた行を単位とするか否かの判定</summary>
    Private m_ToolTipDisplayPositionLowerRateMultiRow As Boolean = False

    ''' <summary>ツールチップラベルの表示位置を下方向へずらす割合について、マージされた行を単位とするか否かの判定を取得または設定します。</summary>
    <Category("Jalnorex"), Description("ツールチップラベルの表示位置を下方向へずらす割合について、マージされた行を単位とするか否かの判定を取得または設定します。")>
    <DefaultValue(False)>
    Public Property ToolTipDisplayPositionLowerRateMultiRow() As Boolean
        Get
            Return m_ToolTipDisplayPositionLowerRateMultiRow
        End Get
        Set(ByVal value As Boolean)
            m_ToolTipDisplayPositionLowerRateMultiRow = value
        End Set
    End Property

    ''' <summary>ツールチップラベルの縦幅が画面下部いっぱいでも表示しきれない場合に表示可能なテキストの最終行を省略文字で置き換えるか否か</summary>
    Private m_IsToolTipWrapText As Boolean = False

    ''' <summary>ツールチップラベルの縦幅が画面下部いっぱいでも表示しきれない場合に表示可能なテキストの最終行を省略文字で置き換えるか否かを取得または設定します。</summary>
    <Category("Jalnorex"), Description("ツールチップラベルの縦幅が画面下部いっぱいでも表示しきれない場合に表示可能なテキストの最終行を省略文字で置き換えるか否かを取得または設定します。")>
    <DefaultValue(False)>
    Public Property IsToolTipWrapText() As Boolean
        Get
            Return m_IsToolTipWrapText
        End Get
        Set(ByVal value As Boolean)
            m_IsToolTipWrapText = value
        End Set
    End Property

#End Region

#End Region

#Region "  セル・行・ＣＭＤ移動方向に関する設定"

    '  セル・行・ＣＭＤ移動方向を設定する
    '  エンター前に選択したセルを再選択する必要があるため
    '  Essamのコントロールにカスタマイズした
#Region "  変数づき"
    ''' <summary>セル選択タイプ</summary>
    Private m_KeepHighlighted As Boolean
#End Region
    ''' <summary>セル選択タイプを取得または設定する</summary>
    Public Shadows Property KeepHighlighted As Boolean
        Get
            Return m_KeepHighlighted
        End Get
        Set(ByVal value As Boolean)
            ' The value is written both to the backing field and to the base. OnLeave later
            ' restores the base from this field, after OnEnter has forced the base to True.
            m_KeepHighlighted = value
            MyBase.KeepHighlighted = value
        End Set
    End Property

#End Region
#Region "MultiRowSheet初期化プロパティ"
    'Dataiインターフェースの初期化をオーバーライド。
    '各プロパティに初期化処理をセットする
    'リソース上でコード化すると、初期化時にバグが発生するため
    'コードの初期化ルーチンをN+１回呼ぶので注意すること
    Public Sub New()
        ' The base setup runs first. OnResize runs its resize logic once, and the base
        ' KeepHighlighted value is copied so the shadowing getter reports it before any set.
        ' Controller must then be created before its InitializeComponent call and before any cell
        ' or key event arrives, because the overrides below use Controller without a null check.
        Me.ExitOnArrows = True
        ' EditType is set to the enum value 1; OnKeyDown later compares EditType against the value
        ' 2.
        Me.EditType = CType(1, GrapeCity.Win.ElTabelle.EditType)
        Me.OnResize(New EventArgs())
        m_KeepHighlighted = MyBase.KeepHighlighted
        '  拡張子のクラスコントローラーを初期化する
        Controller = New JalnorexMultiRowSheetControllerEx2(Me)

        ''現在表示されているフォームを取得
        Me.MyForm = Me.FindForm()

        ''ツールチップフォームの初期化
        Controller.InitializeComponent()

    End Sub
#End Region

#Region "破棄"

    ''' <summary>
    ''' リソースを破棄します。
    ''' </summary>
    ''' <param name="disposing">マネージリソースを破棄しようとする場合 True</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Controller is disposed on every call, whatever the value of disposing, and only then
        ' does the base release its own resources.
        Controller.Dispose()
        MyBase.Dispose(disposing)

    End Sub

#End Region

    ''' <summary>
    ''' Keys are routed in stages. With no active cell, the base handles everything. Number cells
    ''' first get the * and / scaling shortcuts. Enter and Tab are taken over only when the
    ''' controller's matching switch is on; every other key goes to the base.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim currentNumberEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor
        Dim currentVal As Decimal
        'Nothingだったらなにもしない
        If Me.ActiveCell Is Nothing Then
            MyBase.OnKeyDown(e)
            Return
        End If

        'シート上の表示と入力が異なる場合、[*]押下時に表示中の値に対しての100倍の値を入力値として更新する
        If Me.EditType <> CType(2, GrapeCity.Win.ElTabelle.EditType) AndAlso TypeOf Me.ActiveCell.Editor Is GrapeCity.Win.ElTabelle.Editors.NumberEditor Then

            ' This branch is taken only when EditType differs from 2 and the active cell uses a
            ' number editor. NDec turns the stored cell value into a Decimal for scaling.
            currentNumberEditor = CType(Me.ActiveCell.Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor)
            currentVal = Library.NullReplace.NDec(Me.ActiveCell.Value)     'セルの入力値を取得

            Select Case e.KeyCode
                Case Keys.Multiply
                    If currentNumberEditor.ReadOnly Then
                        Exit Select
                    End If
                    '１００倍した値は最大入力可能桁数（警告値１２桁）をオーバーしていないか確認する 
                    If (currentNumberEditor.MaxValue >= currentVal * 100) AndAlso (currentNumberEditor.MinValue <= currentVal * 100) Then
                        ' Example: with 12.5 in the cell, * writes 1250, provided MinValue <= 1250
                        ' <= MaxValue. The key is then marked handled and no further processing
                        ' runs.
                        Me.ActiveCell.Value = currentVal * 100
                        e.Handled = True
                        Return
                    End If
                    ' When the scaled value is out of range, or the editor is read-only, the key
                    ' is not consumed. It falls through to the Enter/Tab test below and so reaches
                    ' the base handler.
                    Exit Select
                Case Keys.Divide
                    If currentNumberEditor.ReadOnly Then
                        Exit Select
                    End If
                    '１０００倍した値は最大入力可能桁数（警告値１２桁）をオーバーしていないか確認する 
                    If (currentNumberEditor.MaxValue >= currentVal * 1000) AndAlso (currentNumberEditor.MinValue <= currentVal * 1000) Then
                        ' Example: with 3 in the cell, / writes 3000 when the editor range allows
                        ' it.
                        Me.ActiveCell.Value = currentVal * 1000
                        e.Handled = True
                        Return
                    End If
                    Exit Select
                Case Else
                    'その他のキーは関係なし
                    Exit Select

            End Select
        End If

        ''メインコントロールにエンター、タブキーが押された時にフォーカスを移動する
        If (e.KeyCode = Keys.Enter And Controller.IsFocusMoveOnEnter) _
        Or (e.KeyCode = Keys.Tab And Controller.IsMoveOnTab) Then

        Else
            ' This covers Enter when IsFocusMoveOnEnter is False, Tab when IsMoveOnTab is False,
            ' and every other key: the base handles them and the controller is not involved.
            MyBase.OnKeyDown(e)
            Return
        End If


        ' Ctrl+Enter in a multiline text editor returns here without calling the base or the
        ' controller. The key therefore neither moves focus nor goes through the base handler
        ' here.
        If e.Modifiers = Keys.Control And _
           e.KeyCode = Keys.Enter Then

            If TypeOf (Me.ActiveCell.Editor) Is GrapeCity.Win.ElTabelle.Editors.TextEditor AndAlso _
               CType(Me.ActiveCell.Editor, GrapeCity.Win.ElTabelle.Editors.TextEditor).MultiLine Then

                Return

            End If

        End If

        If e.KeyCode = Keys.Enter Or _
           e.KeyCode = Keys.Tab Then

            ' While a combo cell's list is open, the base receives a fresh KeyEventArgs for plain
            ' Enter, whatever key was actually pressed. A Tab is therefore seen as Enter, and the
            ' original e is left unhandled.
            If Controller.IsComboDropDown() Then
                'ComboBox Cell's DropDown List Shown

                MyBase.OnKeyDown(New KeyEventArgs(Keys.Enter))
                Return


            Else
                'ComboBox DropDown List Not Shown
                Controller.OnKeyDown(e)
                ' The controller performs the move. Marking the key handled stops any further
                ' processing of it.
                e.Handled = True

            End If


        End If

    End Sub

#Region "上書き表示状態中のEventHandler"
    ''
    '' 上書き契機発生イベント
    ''
    Public Event OverWriteCheckedChanged(ByVal CellPosition As GrapeCity.Win.ElTabelle.MPosition)

    ''' <summary>
    ''' An event can be raised only from inside its declaring class, so this public method lets
    ''' outside code raise OverWriteCheckedChanged for a given cell.
    ''' </summary>
    Public Sub OverWriteCheckedChange(ByVal CellPos As GrapeCity.Win.ElTabelle.MPosition)
        RaiseEvent OverWriteCheckedChanged(CellPos)
    End Sub
#End Region

    ''' <summary>
    ''' The flag is reset on every edit end and then set again only for a number cell whose formats
    ''' keep null apart from zero. NullValueSet re-applies Nothing when the cell or the sheet is
    ''' left.
    ''' </summary>
    Protected Overrides Sub OnLeaveEdit(ByVal e As GrapeCity.Win.ElTabelle.MLeaveEditEventArgs)
        Me.NullValueFlg = False

        ' Matching on the type name accepts only a class named exactly NumberEditor, unlike the
        ' TypeOf tests used elsewhere. This method also assumes ActiveCell is not Nothing.
        If Me.ActiveCell.Editor.GetType.Name = "NumberEditor" Then

            Dim n As GrapeCity.Win.ElTabelle.Editors.NumberEditor = CType(Me.ActiveCell.Editor, _
                                                                           GrapeCity.Win.ElTabelle.Editors.NumberEditor)

            If Me.CheckNumberFormatDistinctNullZero(n) Then
                ' Example: with a Null format of "-" and a Zero format of "0", leaving the edit
                ' with text "-" clears the value to Nothing, while text "0" leaves zero stored.
                If Me.ActiveCell.Text = n.DisplayFormat.Null Or Me.ActiveCell.Text = "" Then
                    Me.NullValueFlg = True
                    Me.ActiveCell.Value = Nothing
                End If
            End If
        End If

        MyBase.OnLeaveEdit(e)

    End Sub

    Protected Overrides Sub OnLeaveCell(ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs)

        Dim CellPos As New GrapeCity.Win.ElTabelle.MPosition

        CellPos = Me.ActivePosition

        ' When any part of the active position is negative, the method exits without calling the
        ' base, so the base leave-cell processing is skipped for such positions.
        If CellPos.MRow < 0 Or Me.ActivePosition.Row < 0 Or Me.ActivePosition.Column < 0 Then
            Exit Sub
        End If

        ' A pending edit is ended with the Escape key action before the null flag is applied and
        ' before the controller is told about the leave.
        If Me.EditState Then
            Me.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.Escape)
        End If

        ' The flag from OnLeaveEdit is applied while ActivePosition still points at the cell being
        ' left, and the controller then receives that same position.
        Me.NullValueSet()
        Controller.CellLeaved(Me.ActivePosition)

        MyBase.OnLeaveCell(e)
    End Sub

#Region "Nullの在る場合のEditモードを解除する"
    'ユーザ企画である参照業務での検索で利用している場所（選択行のＳＥＬＵＰで発生）したことの修正
    'Editモードのままでいると、Nullの値で更新することができない。
    'Editモードを終了するため処理をおこなう
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        ' Restores the highlight setting saved in OnEnter. Going through the shadowing setter
        ' updates the field and the base together.
        Me.KeepHighlighted = Me.m_KeepHighlighted

        If Me.EditState Then
            Me.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.Escape)
        End If

        Me.NullValueSet()

        ' An MRow of -1 means there is no active row, so the controller is told only when a row is
        ' active.
        If Me.ActivePosition.MRow <> -1 Then
            Controller.CellLeaved(Me.ActivePosition)
        End If
        MyBase.OnLeave(e)
    End Sub

    '
    '  Editモードでセル入力された値がNullになっていリのか
    '  チェックする
    Private NullValueFlg As Boolean = False

#Region "  Nullをセットする"
    Private Sub NullValueSet()
        ' With no active row there is no cell to clear, and the flag is left as it is for the next
        ' call.
        If Me.ActivePosition.MRow < 0 Then
            Exit Sub
        End If
        If Me.NullValueFlg = True Then
            Me.ActiveCell.Value = Nothing
        End If
        ' The flag is always cleared, so a null decided in one edit is applied at most once.
        Me.NullValueFlg = False
    End Sub
#End Region
#End Region

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        '  Enterのときに、
        'Me.m_KeepHighlightedの文を上記に持ってくるよう
        '  StandardContrlolGateway.Shortcuts[Keys.F4]
        'に、こちらに持ってくると落ちてしまう。ので注意
        '  Enterのときに(Enter以外を動かすとおかしくなる)
        '  コードの最初にm_KeepHighlightedの値を持つよう

        Me.m_KeepHighlighted = MyBase.KeepHighlighted
        ' The base is forced to keep the selection highlighted while the sheet has focus; OnLeave
        ' puts the saved value back.
        MyBase.KeepHighlighted = True

        Dim mPos As GrapeCity.Win.ElTabelle.MPosition
        Dim ExceptArray(0) As Integer
        ' This one-element array holding -1 is the value registered for the F4 shortcut on text
        ' and number cells. Other editors have the F4 entry removed.
        ExceptArray(0) = -1

        mPos = Me.ActivePosition
        If mPos.MRow <> -1 Then

            ' This runs only when a row is active. OnEnteredCell repeats the same F4 choice on
            ' every cell move, but without this guard.
            Dim currentEditor As Object = Me.Item(Me.ActivePosition).Editor
            If TypeOf currentEditor Is GrapeCity.Win.ElTabelle.Editors.TextEditor Or TypeOf currentEditor Is GrapeCity.Win.ElTabelle.Editors.NumberEditor Then
                '文字列・数値でフォーカスを取得した場合だけわたす値
                Shortcuts.Add(Keys.F4, ExceptArray)                       'F4キーを無効にしない
            Else
                Shortcuts.Remove(Keys.F4)                                 'F4キーを無効にする
            End If

        End If

        ' The zero-text decision is made on entry, before editing starts. OnEnterEdit consumes it
        ' and then clears it.
        Me.SetZeroFlg = Me.IsSetZeroText(Me.ActiveCell)


        ''次の行に移動するか？
        Controller.CellEntered(Me.ActivePosition)

        ''標準イベントを実行する
        MyBase.OnEnter(e)


    End Sub

    Protected Overrides Sub OnEnteredCell(ByVal e As System.EventArgs)

        Dim ExceptArray(0) As Integer
        ExceptArray(0) = -1

        '単一キーを無効にする
        Dim currentEditor As Object = Me.Item(Me.ActivePosition.MRow, Me.ActivePosition.Column, Me.ActivePosition.Row).Editor
        ' The F4 entry is re-evaluated for each cell, because neighbouring cells may use different
        ' editors. This runs without an MRow guard, so it relies on a valid active position.
        If TypeOf currentEditor Is GrapeCity.Win.ElTabelle.Editors.TextEditor Or TypeOf currentEditor Is GrapeCity.Win.ElTabelle.Editors.NumberEditor Then
            '文字列・数値でフォーカスを取得した場合だけわたす値
            Shortcuts.Add(Keys.F4, ExceptArray)                       'F4キーを無効にしない
        Else
            Shortcuts.Remove(Keys.F4)                                 'F4キーを無効にする
        End If

        ' The flag is recomputed per cell, so SetZeroText acts only for the cell that was just
        ' entered.
        Me.SetZeroFlg = Me.IsSetZeroText(Me.ActiveCell)

        ''次の行に移動するか？
        Controller.CellEntered(Me.ActivePosition)


        ''標準イベントを実行する
        MyBase.OnEnteredCell(e)

    End Sub

    Protected Overrides Sub OnEnterEdit(ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs)

        ' The zero text is written while the flag is still set. The flag is then cleared, so a
        ' second edit on the same cell does not write it again until the cell is entered anew.
        Me.SetZeroText()
        Me.SetZeroFlg = False

        ' The controller runs its edit-start step before the base raises its own EnterEdit
        ' processing.
        Controller.EnterEditProcess()

        ''標準イベントを実行する
        MyBase.OnEnterEdit(e)

    End Sub

#Region "  ０クリア　Editモード入力制限"
    '同一セルへの移動で発生しても共通した処理 Return直後発生なし 暫定導入

    Private SetZeroFlg As Boolean = False
    '  番号をクリアする

    Private Function IsSetZeroText(ByVal MyCell As GrapeCity.Win.ElTabelle.MCell) As Boolean
        Dim CurrentEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor

        '  Editorの判定 Editor無ければFalseを返し抜ける
        If MyCell Is Nothing Then
            ' Returns False for a missing cell. A zero value counts only when the editor is a
            ' NumberEditor, the formats keep null apart from zero, and the value is numeric.
            Return False

        End If
        If MyCell.Editor.GetType.Name = "NumberEditor" Then

            CurrentEditor = CType(MyCell.Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor)

            If Not Me.CheckNumberFormatDistinctNullZero(CurrentEditor) Then
                Return False
            End If

            ' Example: a value of 0 or "0.0" returns True, while Nothing, "abc" or 5 return False.
            ' CDbl runs only after IsNumeric has passed.
            If Not (MyCell.Value Is Nothing) AndAlso IsNumeric(MyCell.Value) Then
                If CDbl(MyCell.Value) = 0 Then
                    Return True
                End If
            End If
        End If

        Return False

    End Function


    Private Sub SetZeroText()
        Dim CurrentEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor
        Dim DisplayText As String

        ' Without an active row the method does nothing and leaves SetZeroFlg as it is;
        ' OnEnterEdit clears it afterwards.
        If Me.ActivePosition.MRow < 0 Then
            Exit Sub
        End If

        If Me.SetZeroFlg = True Then
            ' The cast holds because SetZeroFlg only becomes True through IsSetZeroText, which
            ' checks that the active cell's editor is named NumberEditor.
            CurrentEditor = CType(ActiveCell.Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor)
            DisplayText = CurrentEditor.DisplayFormat.Zero
            Try
                '  利用者によっては範囲外の設定をするため
                '  汎用エラーを起こすため、エラーとしてスロー
                CurrentEditor.SelectedText = DisplayText
            Catch ex As Exception
                ' Any failure while writing the zero display text is rethrown as this exception
                ' type, with the message text and the original exception kept as the inner
                ' exception.
                Throw New Library.Pap05InvalidOperationException("グリッドコントロールのリテラル文字列に、表示書式が許可しない値が設定されています。", ex)

            End Try

            ' When the controller reports select-all for this position, the selection length is
            ' set to zero after the text is written.
            If Controller.IsCellSelectAll(Me.ActivePosition) = True Then
                CType(Me.ActiveCell.Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor).SelectionLength = 0
            End If

        End If

    End Sub

    ''' <summary>
    '''  Nullと０が区別できる値かどうかを返す
    ''' </summary>
    ''' <param name="NumberEditor">チェックするEditor</param>
    ''' <returns>可:True 否: False</returns>
    Public Function CheckNumberFormatDistinctNullZero(ByVal NumberEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor) As Boolean

        Dim formatEditor As GrapeCity.Win.ElTabelle.Editors.NumberFormat
        Dim formatDisp As GrapeCity.Win.ElTabelle.Editors.NumberFormat

        ' All of the following must hold to return True. The Zero display text must be numeric and
        ' equal to 0, the Null display text must differ from it, and the input format's Digit text
        ' must not contain the character "0".
        formatEditor = NumberEditor.Format
        formatDisp = NumberEditor.DisplayFormat


        'ゼロが表示可能な値でない場合は
        'nullと０の区別は不可能なのでFalseを返す
        If Me.IsNumber(formatDisp.Zero) = False Then
            ' Example: a Zero display text of "-" is not numeric, so null and zero cannot be told
            ' apart and the result is False.
            Return False
        End If

        ' Example: a Zero text of "0.00" passes as 0, while "1" is numeric but not zero and gives
        ' False.
        If CDbl(formatDisp.Zero) <> 0 Then
            Return False
        End If

        'ヌルとゼロが同じならFalse
        If formatDisp.Null = formatDisp.Zero Then
            ' Identical Null and Zero texts would display the same way, so the result is False.
            Return False
        End If

        '整数部0桁、小数部0桁の入力を許可しない場合にFalseを返す
        If formatEditor.Digit.Length > 0 Then
            ' Any "0" anywhere in a non-empty Digit string gives False. For example, "#,##0" fails
            ' while "#,###" passes.
            If formatEditor.Digit.IndexOf("0") <> -1 Then
                Return False
            End If
        End If

        Return True

    End Function
    Private Function IsNumber(ByVal NumStr As String) As Boolean

        ' Thin wrapper over IsNumeric, which returns False for Nothing.
        Return IsNumeric(NumStr)

    End Function
#End Region

    Protected Overrides Sub OnCellNotify(ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs)
        ' The controller sees the notification before the base processes it.
        Controller.CellNotifyProcess(e)

        MyBase.OnCellNotify(e)
    End Sub
    Protected Overrides Sub OnCellValueChanged(ByVal e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs)

        ' Any string value equal to String.Empty is replaced by Nothing.
        If String.Empty.Equals(Me.Item(e.Position.MRow, e.Position.Column, e.Position.Row).Value) Then
            ' The cell is read through the same three-part indexer and cleared to Nothing. If this
            ' assignment raises the event again, the value is now Nothing, the String.Empty test
            ' fails, and processing stops after one round.
            Me.Item(e.Position.MRow, e.Position.Column, e.Position.Row).Value = Nothing
        End If

        MyBase.OnCellValueChanged(e)
    End Sub

#Region " 選択位置が変わった場合の数字変換"
    ''' <summary>
    '''  選択位置が変わった場合の数字変換
    ''' </summary>
    Protected Overrides Sub OnEnteringCell(ByVal e As GrapeCity.Win.ElTabelle.MEnteringCellEventArgs)

        ' The base entering-cell processing is called only for a target whose MRow, Column and Row
        ' are all zero or more. Otherwise the base step is skipped entirely.
        If e.NewPosition.MRow >= 0 AndAlso e.NewPosition.Column >= 0 AndAlso e.NewPosition.Row >= 0 Then
            ' A target cell whose IME sentence mode is Number has that mode switched to Off before
            ' the base runs.
            If Me.Item(e.NewPosition).ImeSentenceMode = GrapeCity.Win.ElTabelle.ImeSentenceMode.Number Then
                Me.Item(e.NewPosition).ImeSentenceMode = GrapeCity.Win.ElTabelle.ImeSentenceMode.Off
            End If
            MyBase.OnEnteringCell(e)
        End If

    End Sub

#End Region

#Region "イベントを定義する"
    ''' <summary>
    ''' These handlers are bound with Handles to the sheet's own events. They have empty bodies, so
    ''' the behaviour lives in the overrides above.
    ''' </summary>
    Private Sub JalnorexMultiRowSheet_LeaveEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveEditEventArgs) Handles Me.LeaveEdit
        Return
    End Sub
    Private Sub JalnorexMultiRowSheet_EnteredCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnteredCell
    End Sub
    Private Sub JalnorexMultiRowSheet_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles Me.LeaveCell
    End Sub

    Private Sub JalnorexMultiRowSheet_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles Me.EnterEdit
    End Sub

    Private Sub JalnorexMultiRowSheet_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) Handles Me.CellNotify
    End Sub

    Private Sub JalnorexMultiRowSheetEx_CellValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs) Handles Me.CellValueChanged
    End Sub
    Private Sub JalnorexMultiRowSheet_EnteringCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnteringCellEventArgs) Handles Me.EnteringCell
    End Sub
#End Region

#Region "Editモード終わっている場合値はNull値を返す"
    ''' <summary>
    ''' シートの値をＤＢ用の値に変換する
    ''' </summary>
    ''' <param name="pos">シートの行・列</param>
    ''' <returns>シートの値（ＤＢ用の値）</returns>
    Public Function GetDBValue(ByVal pos As GrapeCity.Win.ElTabelle.MPosition) As Object
        ' OrElse short-circuits, so Nothing and DBNull yield DBNull before CStr runs. A stored 0
        ' gives "0" and is returned as 0, so zero and null reach the database apart.
        Return If(Me.Item(pos).Value Is Nothing OrElse IsDBNull(Me.Item(pos).Value) OrElse CStr(Me.Item(pos).Value) = "", DBNull.Value, Me.Item(pos).Value)
    End Function
#End Region

#Region "オーバーフローチェックを行う"
    ''' <summary>
    ''' シートのセルに値をセットする
    ''' </summary>
    ''' <param name="Pos">シートの行・列</param>
    ''' <param name="Value">シートに設定する値（setする値）</param>
    ''' <param name="RaiseException">Pap05Exception発生フラグ</param>
    ''' <param name="ShowOverFlowMessage">オーバーフローメッセージ表示フラグ</param>
    ''' <param name="OverFlowMessage">オーバーフローメッセージ</param>
    ''' <remarks></remarks>
    Public Sub SetDBValue(ByVal Pos As GrapeCity.Win.ElTabelle.MPosition, ByVal Value As Object, _
                          Optional ByVal RaiseException As Boolean = False, _
                          Optional ByVal ShowOverFlowMessage As Boolean = False, _
                          Optional ByVal OverFlowMessage As String = "オーバーフローが発生しました。")
        'セルのエディタがNumberEditorで、後のプロシージャコールの値が数値系項目の場合・・・
        If (TypeOf (Me.Item(Pos).Editor) Is GrapeCity.Win.ElTabelle.Editors.NumberEditor _
        AndAlso IsNumeric(Value)) Then
            'NumberEditorにセットする
            Dim cNum As GrapeCity.Win.ElTabelle.Editors.NumberEditor = CType(Me.Item(Pos).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor)
            ' IsNumeric has already passed, so CDec succeeds. The range check compares the Decimal
            ' against the editor's MaxValue and MinValue.
            Dim newVal As Decimal = CDec(Value)
            '範囲内でない場合
            If Library.DecimalUtil.CheckDecimal(newVal, cNum.MaxValue, cNum.MinValue) <> Library.DecimalUtil.checkInfo.Normal Then
                'メッセージ表示
                If ShowOverFlowMessage Then
                    ' The message is shown before the exception is thrown, so with both flags set
                    ' the user sees the message and the exception then propagates without writing
                    ' the cell.
                    UIUtil.ShowErrorMessage(OverFlowMessage, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                End If
                ''例外発生
                If RaiseException Then
                    Throw New Library.Pap05Exception("シートのセルに値をセットするときにオーバーフローが発生しました。")
                Else
                    ' When no exception is requested, the out-of-range value goes to CutDecimal
                    ' with the editor limits and display Digit, and its result is what gets
                    ' stored.
                    newVal = Library.DecimalUtil.CutDecimal(newVal, cNum.MaxValue, cNum.MinValue, _
                                                            cNum.DisplayFormat.Digit)
                End If
            End If
            'セットする
            Me.Item(Pos).Value = newVal
        Else
            '後のプロシージャコールの値が数値ではない場合、そのままセットする
            Me.Item(Pos).Value = Value
        End If
    End Sub
#End Region

#Region "PUOT01D1040専用定義"
    ''
    ''英数入力のエディタを選択中に負または数字しか入力できない場合で、
    ''先頭文字入力、ＳＥＬＵＰＲから前の画面への遷移によるフォーカス移動にて
    ''エディタが複数選択状態では負の記号がテキストに反映、または１部の文字は表示できない

    ''入力欄で数字を全て選択してキーを押下した場合のみ、テキスト選択を解除するメソッドを追加

    Public Sub SetTextToNumberEditor(ByVal value As Object)

        Dim CvText As Object
        ' Nothing is written when no row is active or when the active editor is not a
        ' NumberEditor.
        If Me.ActivePosition.MRow >= 0 Then

            If Not TypeOf (Me.ActiveCell.Editor) Is GrapeCity.Win.ElTabelle.Editors.NumberEditor Then
                Return
            End If

            If IsDBNull(value) Then
                ' DBNull is turned into Nothing, so a database null clears the cell rather than
                ' being stored as DBNull.
                CvText = Nothing
            Else
                CvText = value
            End If

            If Not IsNothing(CvText) AndAlso IsNumeric(CvText) Then
                ' Example: for 0 or "0", the editor text is fully selected and replaced with the
                ' Zero display text. The method then exits without writing ActiveCell.Value.
                If Library.NullReplace.NDec(CvText) = 0 Then
                    Dim numEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor
                    numEditor = CType(Me.ActiveCell.Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor)
                    '値が０表示の場合には０を表示するように
                    numEditor.SelectAll()
                    numEditor.SelectedText = numEditor.DisplayFormat.Zero

                    Exit Sub
                End If
            End If

            ' Non-zero numbers, Nothing and non-numeric values are written straight to the cell
            ' value.
            Me.ActiveCell.Value = CvText
        End If

    End Sub
#End Region

#Region "項目ヘルプ・ツールチップ表示"
    ''' <summary>
    ''' In item-help mode the click is consumed whenever help is shown, and the base is then not
    ''' called. A click with no help control outside any column (Column -1) still reaches the base.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                Dim clickedPos As GrapeCity.Win.ElTabelle.MPosition = Controller.GetClickedCell(e)
                If clickedPos.Column > -1 Then
                    ' Help is looked up with the clicked cell's Key.
                    Controller.ShowAutoHelp(Me.Item(clickedPos).Key)
                    Return
                End If
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
                Return
            End If
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Private Sub JalnorexMultiRowSheetEx_ColumnHeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles Me.ColumnHeaderClick
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                ' The header's DataField is preferred. When it is empty, the Key of the template
                ' cell in the same column is used instead.
                If e.Column <> -1 AndAlso e.Row <> -1 AndAlso Not String.IsNullOrEmpty(Template.ColumnHeaders(e.Column, e.Row).DataField) Then
                    Controller.ShowAutoHelp(Template.ColumnHeaders(e.Column, e.Row).DataField)
                    Return
                End If
                ' The template row is capped at MaxRows - 1. Example: with two template rows, a
                ' header row index of 3 uses row 1, while row 0 stays 0. A click on column -1
                ' shows nothing.
                If e.Column <> -1 Then Controller.ShowAutoHelp(Template.Cells(e.Column, If(Template.Cells.MaxRows - 1 < e.Row, Template.Cells.MaxRows - 1, e.Row)).Key)
                Return
            End If
            HelpController.Instance.ShowItemHelp(m_HelpControl)
            Return
        End If
    End Sub

    Private Sub JalnorexMultiRowSheetEx_RowHeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles Me.RowHeaderClick
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                If Not e.Position.IsEmpty AndAlso e.Position.MRow <> -1 AndAlso e.Position.Column <> -1 AndAlso e.Position.Row <> -1 Then
                    ' Row headers are indexed by the clicked Column and Row. Their DataField is
                    ' used only when the position is non-empty and none of its parts is -1.
                    If Not String.IsNullOrEmpty(Template.RowHeaders(e.Position.Column, e.Position.Row).DataField) Then
                        Controller.ShowAutoHelp(Template.RowHeaders(e.Position.Column, e.Position.Row).DataField)
                        Return
                    End If
                End If
                ' Otherwise, including when the position check fails, help is looked up by the Key
                ' of the cell at e.Position.
                Controller.ShowAutoHelp(Me.Item(e.Position).Key)
                Return
            End If
            HelpController.Instance.ShowItemHelp(m_HelpControl)
            Return
        End If
    End Sub

    Private Sub JalnorexMultiRowSheetEx_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Both conditions are always evaluated, because And does not short-circuit. MaxMRows > 0
        ' keeps tooltips off on a sheet with no rows.
        If UseToolTip And MaxMRows > 0 Then
            If IsUseCustomToolTipInfo Then
                If CustomToolTipInfo.Count > 0 Then
                    ' An empty custom collection means no tooltip at all, even though the standard
                    ' label path exists.
                    Controller.putCustomToolTipLabel(e.X, e.Y)
                End If
            Else
                Controller.putToolTipLabel(e.X, e.Y)
            End If
        End If
    End Sub

    Friend Sub JalnorexMultiRowSheetEx_CellClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles Me.CellClick
    End Sub

    Private Sub JalnorexMultiRowSheetEx_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' The wheel repeats the mouse-move placement, so the tooltip follows whatever row lies
        ' under the pointer after the content moves.
        If UseToolTip And MaxMRows > 0 Then
            If IsUseCustomToolTipInfo Then
                If CustomToolTipInfo.Count > 0 Then
                    Controller.putCustomToolTipLabel(e.X, e.Y)
                End If
            Else
                Controller.putToolTipLabel(e.X, e.Y)
            End If
        End If
    End Sub

    Private Sub JalnorexMultiRowSheetEx_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Scroll
        ' Scrolling moves the rows under a tooltip that is already shown, so the tip is closed
        ' here.
        Controller.guideTipClose()
    End Sub

    Private Sub JalnorexMultiRowSheetEx_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' Leaving the sheet closes the tip as well; it is placed again on the next mouse move or
        ' wheel event.
        Controller.guideTipClose()
    End Sub
#End Region

End Class
