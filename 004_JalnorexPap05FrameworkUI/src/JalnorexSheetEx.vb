' Extends the ElTabelle grid sheet with key shortcuts, null and zero display handling,
' database-style value access, tooltips and item help. Most cell-level work goes to a
' JalnorexSheetControllerEx created in the constructor, which the overridden key, cell, edit,
' notify and mouse hooks call. Two flags carry state between hooks. NullValueFlg is set when an
' edit ends on a blanked number cell and is consumed when the cell or sheet is left. SetZeroFlg is
' set on entering a number cell holding zero and is consumed at the next edit start. While the
' sheet has focus the base KeepHighlighted is forced on, and the saved setting is restored when
' focus leaves.
Imports GrapeCity.Win.ElTabelle.Editors
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data
''' <summary>
''' Essamシート上の状態
''' </summary>
''' <remarks></remarks>
<Attribute.ClassVersionAttribute("10.0.4")> _
Public Class JalnorexSheetEx
    Inherits GrapeCity.Win.ElTabelle.Sheet
    Implements IJalnorexHelpControl


#Region " 列挙体"
    ''' <summary>
    ''' エンターキーの移動方向を列挙します
    ''' </summary>
    Public Enum Direction
        Horizontal  '水平
        Vertical  '垂直
    End Enum

    ''' <summary>
    ''' 最終セルでエンターを押下した時の動作を列挙します
    ''' </summary>
    Public Enum LastCellEnter
        TopCell      ''最上位セル
        NextControl  ''Tab移動（次のコントロールへ）
        AddLine      ''行追加
    End Enum
#End Region

    ''' <summary>
    ''' Backing fields for InvaridF2, InvaridF4 and InvaridF5; each starts True to agree with the
    ''' DefaultValue(True) on its property, which the designer uses to decide whether a changed
    ''' value needs serializing.
    ''' </summary>
    Private m_InvaridF2 As Boolean = True     ''F2の可否
    Private m_InvaridF4 As Boolean = True     ''F4の可否
    Private m_InvaridF5 As Boolean = True     ''F5の可否

    ''' <summary>
    ''' Backing fields for EnterMoveDirection and LastEnter; the defaults Horizontal and NextControl
    ''' match the DefaultValue strings on those properties.
    ''' </summary>
    Private m_EnterMoveDirection As Direction = Direction.Horizontal     'エンター移動方向
    Private m_LastEnter As LastCellEnter = LastCellEnter.NextControl       '最終セルでエンターを押下した時の動作を定義します

    Private m_AutoScroll As Boolean = False  'True:スクロールバー自動表示 False:スクロールバー手動表示

    ''' <summary>
    ''' Read by the MouseMove and MouseWheel handlers: UseToolTip gates every tooltip, and
    ''' m_IsUseCustomToolTipInfo picks between the custom collection and the standard label.
    ''' </summary>
    Private m_UseToolTip As Boolean = False       'True:ツールチップラベルを使用する
                                                  'False:ツールチップラベルを使用しない
    Private m_CustomToolTipInfo As New SheetToolTipDataCollection                                                 'カスタムツールチップラベルデータコレクション
    Private m_IsUseCustomToolTipInfo As Boolean = False  'True:カスタムツールチップラベルを有効にする
                                                         'False:カスタムツールチップラベルを無効にする
    Private m_ToolTipDisplayColumIndex As Long = 0       'ツールチップラベルを表示する列インデックス
    Private m_ToolTipDisplayPositionLowerRate As Decimal = 0  'ツールチップラベルの表示位置を下方向へずらす割合


    'フォーカスを設定している時(選択している時)
    Private m_FocusBackColor As Color = Color.FromArgb(244, 226, 189)      'フォーカスを設定している時の背景色
    ''' <summary>
    ''' The focus background defaults here and for odd and even rows are all FromArgb(244, 226,
    ''' 189), which the "244,226,189" DefaultValue string on each property must keep matching.
    ''' </summary>
    Private m_FocusForeColor As Color = SystemColors.WindowText            'フォーカスを設定している時の文字色

    '1行おきに色を変える
    Private m_AlterLineColor As Boolean = False             '1行おきに色を変える場合true

    '奇数行の時
    Private m_OddBackColor As Color = Color.White                     '行ごとに色を変える時の背景色(奇数用)
    Private m_OddForeColor As Color = SystemColors.WindowText                       '行ごとに色を変える時の文字色(奇数用)

    '奇数行の時(フォーカスを設定している時）
    Private m_OddFocusBackColor As Color = Color.FromArgb(244, 226, 189)                        '行ごとに色を変える時の背景色(奇数用・フォーカスを設定している時)
    Private m_OddFocusForeColor As Color = SystemColors.WindowText                       '行ごとに色を変える時の文字色(奇数用・フォーカスを設定している時)

    '偶数行の時
    Private m_EvenBackColor As Color = Color.White                      '行ごとに色を変える時の背景色(偶数用)
    Private m_EvenForeColor As Color = SystemColors.WindowText                        '行ごとに色を変える時の文字色(偶数用)

    '偶数行の時(セルフォーカス時)
    Private m_EvenFocusBackColor As Color = Color.FromArgb(244, 226, 189)                         '行ごとに色を変える時の背景色(偶数用・セルフォーカス時)
    Private m_EvenFocusForeColor As Color = SystemColors.WindowText                        '行ごとに色を変える時の文字色(偶数用・セルフォーカス時)

    '上書き可能セル設定時
    Private m_UseOverWriteBackColor As Color = Color.FromArgb(216, 228, 248)
    ''' <summary>
    ''' Overwrite colours default to FromArgb(216, 228, 248) for cells that allow overwrite and
    ''' FromArgb(216, 228, 187) while overwrite is on; their DefaultValue strings repeat these
    ''' numbers.
    ''' </summary>
    Private m_UseOverWriteForeColor As Color = SystemColors.WindowText

    '上書きモード設定時
    Private m_OverWriteBackColor As Color = Color.FromArgb(216, 228, 187)
    Private m_OverWriteForeColor As Color = SystemColors.WindowText

    '選択状態保持
    Private m_KeepHighlighted As Boolean

    ''' <summary>
    ''' HelpKind starts as All, so both column-header and row-header clicks show help until it is
    ''' narrowed to RohHead or ColHead.
    ''' </summary>
    Private m_HelpKind As FwkConst.SheetHelpKind = FwkConst.SheetHelpKind.All      'ヘルプ種別

    ''' <summary>
    ''' When set through SetHelpControl, help-mode clicks on the sheet or its headers show help for
    ''' this control instead of for the clicked cell or header.
    ''' </summary>
    Private m_HelpControl As Control        ' ヘルプ対象コントロール

    'コントローラ
    Public Controller As JalnorexSheetControllerEx

    'フォームハンドル
    Private WithEvents MyForm As Form

    'オーバーライト状態ＯＮで上書き可能なセルがあった時に呼ばれます。
    Public Event OverWriteCheckedChanged(ByVal CellPosition As GrapeCity.Win.ElTabelle.Position)

    ''' <summary>
    ''' Set by OnLeaveEdit when a null-distinguishing number cell was left blank; NullValueSet
    ''' reapplies Nothing on cell or sheet leave and then clears it.
    ''' </summary>
    Private NullValueFlg As Boolean = False
    ''' <summary>
    ''' Set on entering a cell whose number format shows zero differently from null and whose value
    ''' is 0; OnEnterEdit uses it once and resets it.
    ''' </summary>
    Private SetZeroFlg As Boolean = False
    ''' <summary>
    ''' WithEvents fields filled at the end of the constructor; assigning them is what attaches the
    ''' HeaderClick handlers used for item help.
    ''' </summary>
    Private WithEvents SheetColumnHeader As GrapeCity.Win.ElTabelle.ColumnHeaders
    Private WithEvents SheetRowHeader As GrapeCity.Win.ElTabelle.RowHeaders

#Region " プロパティ "
    ''' <summary>
    ''' 項目ヘルプの表示タイプを設定（取得）する
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
     ComponentModel.Description("項目ヘルプの表示タイプを設定を取得 または設定します。"), _
     ComponentModel.DefaultValue(GetType(FwkConst.SheetHelpKind), "All")>
    Public Property HelpKind() As FwkConst.SheetHelpKind
        Get
            ' Read by the header-click handlers: RohHead stops column-header help and ColHead
            ' stops row-header help, while any other kind lets both through.
            Return Me.m_HelpKind
        End Get
        Set(ByVal value As FwkConst.SheetHelpKind)
            Me.m_HelpKind = value
        End Set
    End Property

    ''<summary>
    ''F2の可否を設定します
    ''</summary>
    <ComponentModel.Category("Jalnorex")> _
    <ComponentModel.Description("F2キー押下によるセル値削除を無効にする設定を取得 または設定します。")> _
    <ComponentModel.DefaultValue(True)> _
     Public Property InvaridF2() As Boolean
        Get
            Return Me.m_InvaridF2
        End Get
        Set(ByVal value As Boolean)
            Me.m_InvaridF2 = value
        End Set
    End Property

    ''<summary>
    ''F4の可否を設定します
    ''</summary>
    <ComponentModel.Category("Jalnorex")> _
    <ComponentModel.Description("F4キー押下によるドロップダウン表示を無効にする設定を取得 または設定します。")> _
    <ComponentModel.DefaultValue(True)> _
     Public Property InvaridF4() As Boolean
        Get
            Return Me.m_InvaridF4
        End Get
        Set(ByVal value As Boolean)
            Me.m_InvaridF4 = value
        End Set
    End Property
    ''<summary>
    ''F5の可否を設定します
    ''</summary>
    <ComponentModel.Category("Jalnorex")> _
    <ComponentModel.Description("F5キー押下による現在日付入力を無効にする設定を取得 または設定します。")> _
    <ComponentModel.DefaultValue(True)> _
    Public Property InvaridF5() As Boolean
        Get
            Return Me.m_InvaridF5
        End Get
        Set(ByVal value As Boolean)
            Me.m_InvaridF5 = value
        End Set
    End Property
    ''<summary>
    ''エンターキー押下時のアクティブセルの移動方向を設定します
    ''</summary>
    <ComponentModel.Category("Jalnorex")> _
    <ComponentModel.Description("エンターキー押下時のアクティブセルの移動方向を取得 または設定します。")> _
    <ComponentModel.DefaultValue(GetType(Direction), "Horizontal")> _
    Public Property EnterMoveDirection() As Direction
        Get
            Return Me.m_EnterMoveDirection
        End Get
        Set(ByVal value As Direction)
            Me.m_EnterMoveDirection = value
        End Set
    End Property

    ''' <summary>
    ''' 最終セルでエンターキーを押下した時の動作を設定します
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.DefaultValue(GetType(LastCellEnter), "NextControl"), _
    ComponentModel.Description("最終セルでエンターキーを押下した時の動作を取得 または設定します。")> _
    Public Property LastEnter() As LastCellEnter
        Get
            Return Me.m_LastEnter
        End Get
        Set(ByVal value As LastCellEnter)
            Me.m_LastEnter = value
        End Set
    End Property


    ''<summary>
    ''スクロールバーを自動表示する場合true
    ''</summary>
    <ComponentModel.Description("スクロールバーを自動表示する設定を取得 または設定します。")> _
    <ComponentModel.Category("Jalnorex")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property AutoScroll() As Boolean
        Get
            Return Me.m_AutoScroll
        End Get
        Set(ByVal value As Boolean)
            Me.m_AutoScroll = value
        End Set
    End Property

    ''' <summary>
    ''' フォーカスを設定している時の背景色
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("フォーカスを受取ったセルの背景色を取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "244,226,189")> _
     Public Property FocusBackColor() As Color
        Get
            Return Me.m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            ' Unlike the alternate-line colour setters, this and the other focus and overwrite
            ' colour setters store the value without calling Invalidate.
            Me.m_FocusBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' フォーカスを設定している時の文字色
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("フォーカスを受取ったセルの背景色を取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
     Public Property FocusForeColor() As Color
        Get
            Return Me.m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_FocusForeColor = value
        End Set
    End Property

    ''<summary>
    ''一行おきに色を変える場合true
    ''</summary>
    <ComponentModel.Description("一行おきにセルの背景色を変更するかの設定を取得 または設定します。")> _
    <ComponentModel.Category("Jalnorex")> _
    <ComponentModel.DefaultValue(False)> _
    Public Property AlterLineColor() As Boolean
        Get
            Return Me.m_AlterLineColor
        End Get
        Set(ByVal value As Boolean)
            Me.m_AlterLineColor = value
            Me.Invalidate()             '混在している時にレンダリングして反映されるようにしておく
        End Set
    End Property

    ''' <summary>
    ''' 行毎の色変更時の、奇数行のセル色を設定指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、奇数行のセルの背景色を取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "White")> _
    Public Property OddBackColor() As Color
        Get
            Return Me.m_OddBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_OddBackColor = value
            Me.Invalidate()             '設定時に表示時にレンダリングして反映されるようにしておく
        End Set
    End Property
    ''' <summary>
    ''' 行毎の色変更時の、奇数行のセル色を指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、奇数行のセルのフォアカラーを取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
    Public Property OddForeColor() As Color
        Get
            Return Me.m_OddForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_OddForeColor = value
            Me.Invalidate()             '設定時に表示時にレンダリングして反映されるようにしておく
        End Set
    End Property
    ''' <summary>
    ''' 行毎の色変更時の、奇数行のセルフォーカス時のセル色を設定指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、奇数行のセル選択時の背景色を取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "244,226,189")> _
    Public Property OddFocusBackColor() As Color
        Get
            Return Me.m_OddFocusBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_OddFocusBackColor = value
        End Set
    End Property
    ''' <summary>
    ''' 行毎の色変更時の、奇数行のセル選択時のセル色を指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、奇数行のセル選択時のフォアカラーを取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
    Public Property OddFocusForeColor() As Color
        Get
            Return Me.m_OddFocusForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_OddFocusForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 行毎の色変更時の、偶数行のセル色を指定します
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、偶数行のセルの背景色を取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "White")> _
         Public Property EvenBackColor() As Color
        Get
            Return Me.m_EvenBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_EvenBackColor = value
            Me.Invalidate()             '設定時に表示時にレンダリングして反映されるようにしておく
        End Set
    End Property
    ''' <summary>
    ''' 行毎の色変更時の、偶数行のセルの文字色を指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、偶数行のセルのフォアカラーを取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
    Public Property EvenForeColor() As Color
        Get
            Return Me.m_EvenForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_EvenForeColor = value
            Me.Invalidate()             '設定時に表示時にレンダリングして反映されるようにしておく
        End Set
    End Property

    ''' <summary>
    ''' 行毎の色変更時の、偶数行のセル選択時のセル色を設定指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、偶数行のセル選択時の背景色を取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "244,226,189")> _
    Public Property EvenFocusBackColor() As Color
        Get
            Return Me.m_EvenFocusBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_EvenFocusBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 行毎の色変更時の、偶数行のセル選択時のセル色を指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("行毎の色変更を行う時の、偶数行のセル選択時のフォアカラーを取得 または設定します。"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
     Public Property EvenFocusForeColor() As Color
        Get
            Return Me.m_EvenFocusForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_EvenFocusForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 上書きモード時のフォアカラーを指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("上書きモードのフォアカラーの色を選択"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
     Public Property OverWriteForeColor() As Color
        Get
            Return Me.m_OverWriteForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_OverWriteForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 上書きモード時の背景色を選択します
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("上書きモードのバックカラーの色を選択"), _
    ComponentModel.DefaultValue(GetType(Color), "216,228,187")> _
    Public Property OverWriteBackColor() As Color
        Get
            Return Me.m_OverWriteBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_OverWriteBackColor = value
        End Set
    End Property
    ''' <summary>
    ''' 上書き可能セルの色指定時のフォアカラーを指定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("上書きモード可能セルのフォアカラーの色を選択"), _
    ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
     Public Property UseOverWriteForeColor() As Color
        Get
            Return Me.m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            Me.m_UseOverWriteForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' 上書き可能セルの色指定時の背景色を選択します
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.DefaultValue(GetType(Color), "216,228,248"), _
    ComponentModel.Description("上書きモード可能セルのバックカラーの色を選択")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return Me.m_UseOverWriteBackColor
        End Get
        Set(ByVal value As Color)
            Me.m_UseOverWriteBackColor = value
        End Set
    End Property

    '背景色保留
    <ComponentModel.Browsable(False)> _
    Public Property HoldBackColor() As Color
        Get
            Return New Color

        End Get
        Set(ByVal value As Color)

        End Set
    End Property
    '前景色保留
    <ComponentModel.Browsable(False)> _
    Public Property HoldForeColor() As Color
        Get
            Return New Color
        End Get
        Set(ByVal value As Color)

        End Set
    End Property

    ''' <summary>
    ''' ツールチップラベルを有効にする設定を取得または設定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("ツールチップラベルを有効にする設定を取得または設定します。"), _
    ComponentModel.DefaultValue(False)> _
    Public Property UseToolTip() As Boolean
        Get
            Return Me.m_UseToolTip
        End Get
        Set(ByVal value As Boolean)
            Me.m_UseToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' カスタムツールチップラベルを有効にする設定を取得または設定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("カスタムツールチップラベルを有効にする設定を取得または設定します。"), _
    ComponentModel.DefaultValue(False)> _
    Public Property IsUseCustomToolTipInfo() As Boolean
        Get
            Return Me.m_IsUseCustomToolTipInfo
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsUseCustomToolTipInfo = value
        End Set
    End Property

    ''' <summary>
    ''' カスタムツールチップラベルデータコレクションを取得または設定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("カスタムツールチップラベルデータコレクションを取得または設定します。")> _
    Public Property CustomToolTipInfo() As Framework.Data.SheetToolTipDataCollection
        Get
            ' MouseMove and MouseWheel read Count on this collection only when
            ' IsUseCustomToolTipInfo is True; with custom tips on and an empty collection no
            ' tooltip is shown at all.
            Return Me.m_CustomToolTipInfo
        End Get
        Set(ByVal value As Framework.Data.SheetToolTipDataCollection)
            Me.m_CustomToolTipInfo = value
        End Set
    End Property

    ''' <summary>
    ''' ツールチップラベルの表示位置を下方向へずらす割合を取得または設定します。
    ''' </summary>
    <ComponentModel.Category("Jalnorex"), _
    ComponentModel.Description("ツールチップラベルの表示位置を下方向へずらす割合を取得または設定します。"), _
    ComponentModel.DefaultValue(0.0F)> _
    Public Property ToolTipDisplayPositionLowerRate() As Decimal
        Get
            Return Me.m_ToolTipDisplayPositionLowerRate
        End Get
        Set(ByVal value As Decimal)
            Me.m_ToolTipDisplayPositionLowerRate = value
        End Set
    End Property

    ''' <summary>
    ''' セル選択状態保持
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property KeepHighlighted() As Boolean
        Get
            ' Returns the saved setting, not the base value, because OnEnter forces the base
            ' property True while the sheet has focus.
            Return m_KeepHighlighted
        End Get
        Set(ByVal value As Boolean)
            m_KeepHighlighted = value
            ' Writing both keeps the backup in step, so OnLeave restoring m_KeepHighlighted does
            ' not undo a value set from code.
            MyBase.KeepHighlighted = value
        End Set
    End Property
#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' Order matters here: the base sheet is built first, the controller is created with this
        ' sheet before InitializeComponent is called on it, and the header fields are captured
        ' last.
        MyBase.New()

        Me.ExitOnArrows = True
        '編集制御はドラッグのみ
        Me.EditType = EditType.Drag

        '後の処理と外観を一致させておく(初期表示からグレーにしておく
        Me.OnResize(New EventArgs)
        '選択状態をバックアップ
        m_KeepHighlighted = MyBase.KeepHighlighted

        '制御クラスのインスタンス化
        Me.Controller = New JalnorexSheetControllerEx(Me)

        ''フォームオブジェクトの取得
        Me.MyForm = Me.FindForm
        ''コンポーネントの初期化
        Me.Controller.InitializeComponent()

        ' ColumnHeaders and RowHeaders are stored in WithEvents fields so their HeaderClick events
        ' reach the item-help handlers further down.
        SheetColumnHeader = Me.ColumnHeaders
        SheetRowHeader = Me.RowHeaders
    End Sub

    ''' <summary>
    ''' Releases the controller created in the constructor before the base sheet is disposed, and
    ''' does so whether disposing is True or False.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ''コントローラの開放処理
        Me.Controller.Dispose()

        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' 項目ヘルプで呼ばれるインターフェース
    ''' </summary>
    ''' <param name="HelpControl"></param>
    ''' <remarks></remarks>
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Stores the control whose help replaces cell help; OnMouseDown and both header handlers
        ' check it on each help-mode click.
        m_HelpControl = HelpControl
    End Sub
    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        ' Returns the control stored by SetHelpControl, or Nothing when none has been set.
        Return m_HelpControl
    End Function

    ''' <summary>
    ''' Clears CrossCursor only while HelpController reports item help mode; outside that mode the
    ''' call leaves the cursor as it is.
    ''' </summary>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ''項目ヘルプではない場合、抜ける
        If Not HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If

        ''ヘルプカーソルを解除
        Me.CrossCursor = Nothing
    End Sub

    ''' <summary>
    ''' Sets CrossCursor to the help cursor only when HelpController does not report item help mode;
    ''' in item help mode it returns without change.
    ''' </summary>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        ''項目ヘルプの場合、抜ける
        If HelpController.Instance.IsItemHelp Then
            Exit Sub
        End If

        ''ヘルプカーソルを設定
        Me.CrossCursor = Cursors.Help
    End Sub

    ''' <summary>
    ''' Adds two scaling shortcuts for number cells and routes Enter and Tab to the controller when
    ''' it allows focus moves; every other key gets only the base sheet handling.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        'アクティブセルが未設定なら何もしない
        If ActiveCell Is Nothing Then
            ' Without an active cell none of the editor checks can run, so the key goes straight
            ' to the base handling.
            MyBase.OnKeyDown(e)
            Exit Sub
        End If

        ' The * and / scaling applies only to number editors, and only when EditType is not Tab.
        If EditType <> EditType.Tab AndAlso TypeOf ActiveCell.Editor Is NumberEditor Then
            Dim ne As NumberEditor = DirectCast(ActiveCell.Editor, NumberEditor)
            ' The value is read once before the Select, so both shortcuts scale what the cell held
            ' before the key press.
            Dim cellValue As Decimal = NullReplace.NDec(ActiveCell.Value)

            Select Case e.KeyCode
                ' Asterisk multiplies the value by 100, checked against MinValue for negatives and
                ' MaxValue otherwise; e.g. 12 becomes 1200, but with MaxValue 999 the product 1200
                ' fails and the key falls through to the handling below.
                Case Keys.Multiply 'テンキーの*（アスタリスク）／乗算記号に反応
                    If Not ne.ReadOnly Then '編集不能なセルでなければ処理

                        If cellValue < 0 Then   '0未満の値なら
                            If ne.MinValue <= cellValue * 100 Then  '入力可能な最小値よりも小さくなる場合は、処理せずデフォルトのまま。
                                ActiveCell.Value = cellValue * 100
                                ' Handled plus Exit Sub keep both the base sheet and the Enter/Tab
                                ' routing from seeing this key.
                                e.Handled = True 'デフォルトの処理キャンセル（飲み込み）
                                Exit Sub
                            End If
                        Else  '0以上の値なら
                            If ne.MaxValue >= cellValue * 100 Then  '入力可能な最大値よりも大きくなる場合は、処理せずデフォルトのまま。
                                ActiveCell.Value = cellValue * 100
                                e.Handled = True 'デフォルトの処理キャンセル（飲み込み）
                                Exit Sub
                            End If
                        End If
                    End If

                ' Slash multiplies by 1000 under the same bounds rules; e.g. 3 becomes 3000, and
                ' -2 becomes -2000 only when MinValue is -2000 or lower.
                Case Keys.Divide 'テンキーの/（スラッシュ）／割算記号に反応
                    If Not ne.ReadOnly Then '編集不能なセルでなければ処理
                        If cellValue < 0 Then   '0未満の値なら
                            If ne.MinValue <= cellValue * 1000 Then  '入力可能な最小値よりも小さくなる場合は、処理せずデフォルトのまま。
                                ActiveCell.Value = cellValue * 1000
                                e.Handled = True 'デフォルトの処理キャンセル（飲み込み）
                                Exit Sub
                            End If
                        Else  '0以上の値なら
                            If ne.MaxValue >= cellValue * 1000 Then  '入力可能な最大値よりも大きくなる場合は、処理せずデフォルトのまま。
                                ActiveCell.Value = cellValue * 1000
                                e.Handled = True 'デフォルトの処理キャンセル（飲み込み）
                                Exit Sub
                            End If
                        End If
                    End If
            End Select
        End If


        ' And binds tighter than Or, so this reads (Enter and the controller allows moves on
        ' Enter) or (Tab and it allows moves on Tab); these operators do not short-circuit, so all
        ' four operands are evaluated each time.
        If ((e.KeyCode = Keys.Enter) And (Controller.IsFocusMoveOnEnter)) Or (e.KeyCode = Keys.Tab) And (Controller.IsMoveOnTab) Then
        Else
            ' Keys outside those two cases, including Enter or Tab when the controller disallows
            ' the move, get only the default sheet handling.
            MyBase.OnKeyDown(e)
            Exit Sub
        End If

        'Ctrl + Enter で改行
        If e.Modifiers = Keys.Control And e.KeyCode = Keys.Enter AndAlso TypeOf ActiveCell.Editor Is TextEditor AndAlso DirectCast(ActiveCell.Editor, TextEditor).MultiLine Then
            Exit Sub
        End If

        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Tab) Then

            'ドロップダウン状態ならオープンさせる
            If Controller.IsComboDropDown Then
                ' While the controller reports a combo drop-down, a fresh Enter event goes to the
                ' base sheet even when Tab was pressed, and e itself is left unhandled.
                Dim keyDown As New KeyEventArgs(Keys.Enter)
                MyBase.OnKeyDown(keyDown)
            Else
                ' Otherwise the controller performs the move and Handled keeps the default Enter
                ' or Tab behaviour from running as well.
                Controller.OnKeyDown(e)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' VB lets only the declaring class raise its events, so this public method lets other code
    ''' raise OverWriteCheckedChanged for a given cell position.
    ''' </summary>
    Public Sub OverWriteCheckedChange(ByVal CellPos As GrapeCity.Win.ElTabelle.Position)

        RaiseEvent OverWriteCheckedChanged(CellPos)

    End Sub

    Protected Overrides Sub OnLeaveEdit(ByVal e As GrapeCity.Win.ElTabelle.LeaveEditEventArgs)
        ' Cleared on every edit exit so a flag from an earlier cell cannot carry over to this one.
        NullValueFlg = False
        ' Compares the type name, so only an editor whose class is named exactly NumberEditor
        ' takes this path.
        If (Me.ActiveCell.Editor.GetType().Name = "NumberEditor") Then
            Dim NumberEditor As NumberEditor = DirectCast(Me.ActiveCell.Editor, NumberEditor)
            ' When the format tells null from zero and the text is blank or equals the Null
            ' display text, the cell is emptied and NullValueFlg marks it to be emptied again on
            ' leave; e.g. Null "", Zero "0", a Digit pattern without 0 and text "" give Nothing
            ' rather than 0.
            If CheckNumberFormatDistinctNullZero(NumberEditor) AndAlso (Me.ActiveCell.Text = NumberEditor.DisplayFormat.Null Or ActiveCell.Text = "") Then
                NullValueFlg = True
                Me.ActiveCell.Value = Nothing
            End If
        End If
        MyBase.OnLeaveEdit(e)
    End Sub

    ''' <summary>
    ''' セルリーブ時
    ''' </summary>
    Protected Overrides Sub OnLeaveCell(ByVal e As LeaveCellEventArgs)

        '行列が0より小さい時はエラーになるので対応
        If Me.ActivePosition.Row < 0 Or Me.ActivePosition.Column < 0 Then
            ' With no valid active row or column, both the controller call and MyBase.OnLeaveCell
            ' are skipped.
            Exit Sub
        End If

        If Me.EditState Then
            ' Edit mode is ended before NullValueSet and the controller run, so they act on the
            ' cell rather than on an open editor.
            Me.EditState = False
        End If

        '明示的にNullを入れておく（View再描画に必要)
        NullValueSet()

        ' The controller is told about the leave before the base sheet processes it.
        Controller.CellLeaved(Me.ActivePosition)
        MyBase.OnLeaveCell(e)
    End Sub

    ''' <summary>
    ''' 離脱時に選択を外す
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        '選択状態を戻してもらう
        MyBase.KeepHighlighted = m_KeepHighlighted

        ' Runs the same end-edit, null reapply and controller steps as OnLeaveCell, but for focus
        ' leaving the whole sheet, after the KeepHighlighted value saved in OnEnter has been
        ' restored.
        If Me.EditState Then
            Me.EditState = False
        End If

        '明示的にNullを入れておく（View再描画に必要)
        NullValueSet()

        ' Row -1 means no active cell, so the controller is told only about a real position; the
        ' column is not checked here, unlike OnLeaveCell.
        If Me.ActivePosition.Row <> -1 Then
            Controller.CellLeaved(Me.ActivePosition)
        End If

        MyBase.OnLeave(e)
    End Sub

    'ビヘイビア移動でVIewの内容を残す対応
    Private Sub NullValueSet()
        ' With no active row the flag is left as it was for a later call.
        If Me.ActivePosition.Row < 0 Then Exit Sub
        ' Reapplies the Nothing recorded by OnLeaveEdit, then clears the flag so it applies to one
        ' leave only.
        If NullValueFlg = True Then
            Me.ActiveCell.Value = Nothing
        End If
        NullValueFlg = False
    End Sub
    ''' <summary>
    ''' シートフォーカス取得時に選択状態にする
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)

        '選択状態が外れていた場合
        m_KeepHighlighted = MyBase.KeepHighlighted
        ' The current base setting is saved and highlighting is forced on while focused; OnLeave
        ' puts the saved value back.
        MyBase.KeepHighlighted = True

        ' Cell setup runs only when there is an active row; OnEnteredCell repeats the same steps.
        If (Me.ActivePosition.Row <> -1) Then
            'ドロップダウンリストの状態を有効にしておく
            Dim key() As Integer = {-1}
            ' This local EditType holds the editor object and hides the sheet's EditType property
            ' inside this block.
            Dim EditType As Object = Me.GetCellInfo(Me.ActivePosition, CellInfo.Editor)
            If (TypeOf (EditType) Is TextEditor) Or (TypeOf (EditType) Is NumberEditor) Then
                ' Text and number editors get the F4 shortcut entry, and any other editor has it
                ' removed, so the mapping follows the editor of the cell being entered.
                Me.ShortCuts.Add(Keys.F4, key)
            Else
                Me.ShortCuts.Remove(Keys.F4)
            End If

            ''ゼロ入力のテキストが設定されている場合はトリガー
            SetZeroFlg = IsSetZeroText(Me.ActiveCell)
            ''エンテッドコントロールの発火
            Controller.CellEntered(Me.ActivePosition)
        End If

        MyBase.OnEnter(e)
    End Sub

    ''' <summary>
    ''' セルフォーカス取得時に選択状態にする
    ''' </summary>
    Protected Overrides Sub OnEnteredCell(ByVal e As EventArgs)

        'ドロップダウンリストの状態を有効にしておく
        Dim key() As Integer = {-1}
        ' Same F4 mapping, zero flag and controller notice as in OnEnter, run for each newly
        ' entered cell without an active-row check.
        Dim EditType As Object = Me.GetCellInfo(Me.ActivePosition, CellInfo.Editor)
        If (TypeOf (EditType) Is TextEditor) Or (TypeOf (EditType) Is NumberEditor) Then
            Me.ShortCuts.Add(Keys.F4, key)
        Else
            Me.ShortCuts.Remove(Keys.F4)
        End If
        ''ゼロ入力のテキストが設定されている場合はトリガー
        SetZeroFlg = IsSetZeroText(Me.ActiveCell)
        ''エンテッドコントロールの発火
        Controller.CellEntered(Me.ActivePosition)

        MyBase.OnEnteredCell(e)
    End Sub

    ''' <summary>
    ''' セル入力開始時
    ''' </summary>
    Protected Overrides Sub OnEnterEdit(ByVal e As EnterEditEventArgs)
        ''ゼロ入力のテキストが設定されている場合はテキストセット
        SetZeroText()
        ' SetZeroText reads the flag first; clearing it afterwards means only the first edit after
        ' entering the cell gets the zero text.
        SetZeroFlg = False
        ' The controller is told after the zero text is in place and before the base edit handling
        ' runs.
        Controller.EnterEditProcess()
        MyBase.OnEnterEdit(e)
    End Sub
    ''ゼロ入力のテキストが設定されている場合はトリガー
    Private Function IsSetZeroText(ByVal MyCell As GrapeCity.Win.ElTabelle.Cell) As Boolean
        '対象セルがなければ処理を抜ける
        If MyCell Is Nothing Then
            ' Returns True only for a number cell whose format tells null from zero and whose
            ' value is numeric 0; a Nothing cell returns False at once.
            Return False
        End If
        '数値型の時
        If (MyCell.Editor.GetType().Name = "NumberEditor") Then
            Dim NumberEditor As NumberEditor = DirectCast(MyCell.Editor, NumberEditor)
            ''NullとZEROの表示がFG上異なっている場合は処理を抜ける
            If Not CheckNumberFormatDistinctNullZero(NumberEditor) Then
                Return False
            End If
            ' E.g. a value of 0 or 0.0 gives True, while Nothing, 5 or non-numeric text give
            ' False; IsNumeric runs before CDbl, so text never reaches the conversion.
            If Not MyCell.Value Is Nothing AndAlso IsNumeric(MyCell.Value) AndAlso CDbl(MyCell.Value) = 0 Then
                Return True
            End If
        End If
        Return False
    End Function
    ''ゼロ入力のテキストが設定されている場合はテキストセット
    Private Sub SetZeroText()
        '行列が0より小さい時はエラーになるので対応
        If Me.ActivePosition.Row < 0 Then
            Exit Sub
        End If

        ' Only when IsSetZeroText marked the cell on entry is the editor's Zero display text
        ' written in as selected text, so editing starts from the zero representation.
        If SetZeroFlg = True Then
            Dim NumberEditor As NumberEditor = DirectCast(Me.ActiveCell.Editor, NumberEditor)
            Dim ZEROstr As String = NumberEditor.DisplayFormat.Zero
            Try
                NumberEditor.SelectedText = ZEROstr
            Catch ex As Exception
                ' Any failure writing the Zero text is rethrown as Pap05InvalidOperationException,
                ' with the original exception kept as the inner exception.
                Throw New Pap05InvalidOperationException("グリッドコントロールのリテラル文字列に、表示書式が許可しない値が設定されています。", ex)
            End Try
            ' When the controller reports select-all for this cell, the selection length is set to
            ' 0 so the inserted zero text is not left selected.
            If (Me.Controller.IsCellSelectAll(Me.ActivePosition)) Then
                DirectCast(Me.ActiveCell.Editor, NumberEditor).SelectionLength = 0
            End If
        End If
    End Sub
    ''ゼロの表示がFG上異なっている場合はFalseを返す
    Public Function CheckNumberFormatDistinctNullZero(ByVal NumberEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor) As Boolean
        ' Returns True only when all three checks pass: DisplayFormat.Zero is numeric and equals
        ' 0, DisplayFormat.Null differs from it, and Format.Digit, if not empty, has no 0 in it.
        ' E.g. Zero "0", Null "" and Digit "#,###" give True, while Digit "#,##0" or Null "0" give
        ' False.
        Dim NF As NumberFormat
        Dim DF As NumberFormat
        NF = NumberEditor.Format
        DF = NumberEditor.DisplayFormat
        If Not (IsNumber(DF.Zero) AndAlso CDbl(DF.Zero) = 0) Then
            Return False

        End If
        If (DF.Null = DF.Zero) Then
            Return False
        End If
        ''digit指定があるかチェックしてなければFALSEを返す
        If NF.Digit.Length > 0 Then
            ' Any 0 character anywhere in the Digit pattern returns False, so "###.00" fails just
            ' as "#,##0" does.
            If NF.Digit.IndexOf("0") <> -1 Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Thin wrapper over Microsoft.VisualBasic.IsNumeric, used here for the display-format strings.
    ''' </summary>
    Private Function IsNumber(ByVal NumStr As String) As Boolean
        Return Microsoft.VisualBasic.IsNumeric(NumStr)
    End Function
    ''' <summary>
    ''' 値変更時
    ''' </summary>
    Protected Overrides Sub OnCellValueChanged(ByVal e As ValueChangedEventArgs)
        ' Any string value equal to String.Empty is turned into Nothing.
        If String.Empty.Equals(Me(e.Position.Column, e.Position.Row).Value) Then
            ' Blank strings are stored as Nothing before the base hook runs; if that assignment
            ' re-enters this hook, the second pass finds Nothing and stops.
            Me(e.Position.Column, e.Position.Row).Value = Nothing
        End If
        MyBase.OnCellValueChanged(e)
    End Sub

    Protected Overrides Sub OnEnteringCell(ByVal e As EnteringCellEventArgs)
        ' Only real target cells are touched; negative row or column positions pass straight to
        ' the base.
        If e.NewPosition.Column >= 0 Then
            If e.NewPosition.Row >= 0 Then
                '↓のプロパティ値の時に'Indet'にならないようにセットしとく
                If Me(e.NewPosition.Column, e.NewPosition.Row).ImeSentenceMode = ImeSentenceMode.Undecided Then
                    ' An Undecided sentence mode on the target cell is replaced with Disable
                    ' before the cell is entered.
                    Me(e.NewPosition.Column, e.NewPosition.Row).ImeSentenceMode = ImeSentenceMode.Disable
                End If
            End If
        End If
        MyBase.OnEnteringCell(e)
    End Sub
    ''<summary>
    ''コントロールを交換。
    ''</summary>
    ''<param name="e">イベントオブジェクト</param>
    Protected Overrides Sub OnCellNotify(ByVal e As CellNotifyEventArgs)
        ' Editor notifications go to the controller first, then to the base sheet.
        Controller.CellNotifyProcess(e)
        MyBase.OnCellNotify(e)
    End Sub
    'エディタ関連


    'シートイベント制御

    ''<summary>
    ''セル編集離脱時
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    ''<remarks></remarks>
    Private Sub JalnorexSheet_LeaveEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.LeaveEditEventArgs) Handles MyBase.LeaveEdit

    End Sub

    ''<summary>
    ''セルフォーカス取得時に選択状態にする
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    ''<remarks></remarks>
    Private Sub JalnorexSheet_EnteredCell(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.EnteredCell

    End Sub

    ''<summary>
    ''セルリーブ時
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    ''<remarks></remarks>
    Private Sub JalnorexSheet_LeaveCell(ByVal sender As Object, ByVal e As LeaveCellEventArgs) Handles MyBase.LeaveCell

    End Sub

    ''<summary>
    ''セル編集開始時
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    ''<remarks></remarks>
    Private Sub JalnorexSheet_EnterEdit(ByVal sender As Object, ByVal e As EnterEditEventArgs) Handles MyBase.EnterEdit

    End Sub

    ''<summary>
    ''エディタからの通知
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    ''<remarks></remarks>
    Private Sub JalnorexSheet_CellNotify(ByVal sender As Object, ByVal e As CellNotifyEventArgs) Handles MyBase.CellNotify

    End Sub

    ''<summary>
    ''値変更時
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    ''<remarks></remarks>
    Private Sub JalnorexSheet_ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs) Handles MyBase.ValueChanged

    End Sub

    Private Sub JalnorexSheet_EnteringCell(ByVal sender As Object, ByVal e As EnteringCellEventArgs) Handles MyBase.EnteringCell
    End Sub
    'データベース関連

    ''<summary>
    ''セルの値取得処理
    ''</summary>
    ''<param name="Pos">セルの値を取り出す場所を設定します</param>
    ''<returns>設定された場所の値を返します</returns>
    ''<remarks></remarks>
    Public Function GetDBValue(ByVal Pos As GrapeCity.Win.ElTabelle.Position) As Object

        'Nullのとき、あるいは空文字列のときは DBNullを返す
        If Not Me(Pos.Column, Pos.Row).Value Is Nothing = False OrElse IsDBNull(Me(Pos.Column, Pos.Row).Value) OrElse CStr(Me(Pos.Column, Pos.Row).Value) = "" Then
            ' Not binds looser than Is and =, so the first test reads as Value Is Nothing. Unset,
            ' database null and empty-string cells all return DBNull.
            Return DBNull.Value
        Else
            ' Everything else is returned as stored, so a numeric 0 comes back as 0 rather than
            ' DBNull, since CStr(0) is "0".
            Return Me(Pos.Column, Pos.Row).Value
        End If
    End Function

    ''<summary>
    ''セルの値設定処理
    ''</summary>
    ''<param name="Pos">セルに値をセットする場所を設定します</param>
    ''<param name="Value">セルにセットする値を設定します</param>
    ''<param name="RaiseException">オーバーフローの場合、例外を投げるときTrue</param>
    ''<param name="ShowOverFlowMessage">オーバーフロー時、MessageBoxによるメッセージを表示する場合、Trueを指定する</param>
    ''<param name="OverFlowMessage">オーバーフローメッセージ</param>
    ''<remarks></remarks>
    Public Sub SetDBValue(ByVal Pos As GrapeCity.Win.ElTabelle.Position, ByVal Value As Object, Optional ByVal RaiseException As Boolean = False, Optional ByVal ShowOverFlowMessage As Boolean = False, Optional ByVal OverFlowMessage As String = "オーバーフローが発生しました。" _
    )

        ' For number editors, numeric input is converted to Decimal and range-checked against the
        ' editor's MaxValue and MinValue before storing; other input, such as DBNull.Value or
        ' non-numeric text, is stored unchanged.
        Dim Dec As Decimal

        'JalnorexSheetの場合、数値編集器は常にNumberFormatを持っている。
        'しかし、その他一般のシートの場合、数値編集器が持つNumberFormatは、Nothingに初期化されている。

        'もし数値編集器で、かつ、VBのIsNumber関数で数値であると判断されるのならば
        If TypeOf Me(Pos.Column, Pos.Row).Editor Is GrapeCity.Win.ElTabelle.Editors.NumberEditor AndAlso IsNumeric(Value) Then

            '最大値・最小値の範囲外ならば、
            Dec = CType(Value, Decimal)
            ' Any result other than Normal from CheckDecimal counts as overflow; the message, if
            ' requested, is shown before the choice to throw or cut.
            If Jalnorex.Pap05.Framework.Library.DecimalUtil.CheckDecimal(Dec, DirectCast(Me(Pos.Column, Pos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor).MaxValue, DirectCast(Me(Pos.Column, Pos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor).MinValue) <> Jalnorex.Pap05.Framework.Library.DecimalUtil.checkInfo.Normal Then
                'メッセージを表示し、例外を投げるか、範囲内の値に切り詰める
                If ShowOverFlowMessage Then
                    UIUtil.ShowErrorMessage(OverFlowMessage, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                End If
                ' With RaiseException the cell keeps its old value because the throw comes before
                ' the assignment; otherwise the value goes through CutDecimal with the max, min
                ' and display Digit pattern, and its result is stored.
                If RaiseException Then
                    Throw New Pap05Exception("シートのセルに値をセットするときにオーバーフローが発生しました。")
                Else
                    Dec = DecimalUtil.CutDecimal(Dec, DirectCast(Me(Pos.Column, Pos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor).MaxValue, DirectCast(Me(Pos.Column, Pos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor).MinValue, DirectCast(Me(Pos.Column, Pos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor).DisplayFormat.Digit)
                End If
            End If
            ' Dec holds either the converted input or the CutDecimal result at this point.
            Me(Pos.Column, Pos.Row).Value = Dec

        Else   '数値編集器ではない場合
            Me(Pos.Column, Pos.Row).Value = Value
        End If
        '関数内にてCDbl型変換を行うとエラーが多発するので受けたままにしておく
    End Sub

    ''' <summary>数値セルに文字をセットする
    ''' </summary>
    ''' <param name="value">数値セルにセットするValue</param>
    ''' <remarks>デリケートなのでセルエディタが数値エディタであることを確認してからセットする。</remarks>
    Public Sub SetTextToNumberEditor(ByVal value As Object)

        ' Sets the active cell from a database-style value: DBNull becomes Nothing, a numeric zero
        ' is typed in as the editor's Zero display text, and anything else goes to Value; e.g. 0
        ' types the Zero text and 42 stores 42.
        Dim setValue As Object
        Dim editor As NumberEditor

        '行列が0より小さい時はエラーになるので対応
        If Me.ActivePosition.Row < 0 Then
            ' Both guards return without error: no active row, or an active cell without a number
            ' editor.
            Exit Sub
        End If

        '数値エディタでなければ何もしない
        If Not TypeOf Me.ActiveCell.Editor Is NumberEditor Then
            Exit Sub
        End If

        ' DBNull is mapped to Nothing so it takes the plain Value path below rather than the zero
        ' path.
        If IsDBNull(value) Then
            setValue = Nothing
        Else
            setValue = value
        End If

        '空白項目がセットされる場合、ソートがかかっている状態ならソート上にスクロールしてしまう。
        '数値項目の内容が0になっていた場合実行。selectallを呼ぶようにする。
        If Not IsNothing(setValue) AndAlso IsNumeric(setValue) AndAlso NullReplace.NDec(setValue) = 0 Then
            ' SelectAll followed by SelectedText replaces the whole editor text with the Zero
            ' display string instead of assigning Value.
            editor = DirectCast(Me.ActiveCell.Editor, NumberEditor)
            editor.SelectAll()
            editor.SelectedText = editor.DisplayFormat.Zero
        Else
            ' Non-zero numbers, Nothing and text are assigned straight to Value.
            Me.ActiveCell.Value = setValue
        End If

    End Sub

    ''' <summary>
    ''' Shows the standard or custom tooltip for the pointer position only when tooltips are on and
    ''' the sheet has rows; the MouseWheel handler repeats the same checks.
    ''' </summary>
    Private Sub Sheet_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        'ツールチップラベル有効、かつ表示データを持つ場合
        If UseToolTip And MaxRows > 0 Then
            ' カスタムツールチップ有効、かつカスタムツールチップラベルデータの数が1以上なら
            If IsUseCustomToolTipInfo Then
                ' With custom tips enabled but an empty collection nothing is shown; there is no
                ' fallback to the standard label.
                If CustomToolTipInfo.Count > 0 Then
                    Controller.putCustomToolTipLabel(e.X, e.Y)
                End If
            Else
                'ツールチップ処理
                Controller.putToolTipLabel(e.X, e.Y)
            End If
        End If
    End Sub

    Friend Sub JalnorexSheetEx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
    End Sub

#Region " F1ヘルプ対応 "
    ''' <summary>
    ''' マウスDownの処理です。
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' In item help mode a click shows help instead of selecting: a set help control takes
        ' precedence, otherwise the clicked cell's help is shown when a column is hit, and both
        ' cases return without the base mouse-down.
        If HelpController.Instance.IsItemHelp Then

            If m_HelpControl Is Nothing Then
                Dim HitPosition As GrapeCity.Win.ElTabelle.Position = Controller.GetClickedCell(e)
                ' A click that hits no column (-1) falls through to the normal base mouse-down
                ' even in help mode.
                If HitPosition.Column > -1 Then
                    Controller.ShowAutoHelp(HitPosition)
                    Exit Sub
                End If
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
                Exit Sub
            End If

        End If

        ' Outside help mode, or when no column was hit, the sheet handles the press normally.
        MyBase.OnMouseDown(e)

    End Sub

    ''' <summary>
    ''' 列見出し上でのマウス押下を処理します。
    ''' </summary>
    Private Sub SheetColumnHeader_HeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles SheetColumnHeader.HeaderClick
        ' Column-header help is skipped only when HelpKind is RohHead, and the column and row from
        ' e become the help position.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                If Me.HelpKind <> FwkConst.SheetHelpKind.RohHead Then
                    Dim MyPosition As New GrapeCity.Win.ElTabelle.Position(e.Column, e.Row)
                    Controller.ShowAutoHelp(MyPosition)
                End If
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' 行見出し上でのマウス押下を処理します。
    ''' </summary>
    Private Sub SheetRowHeader_HeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles SheetRowHeader.HeaderClick
        ' Row-header help is skipped only when HelpKind is ColHead; a set help control still takes
        ' precedence here as well.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                If Me.HelpKind <> FwkConst.SheetHelpKind.ColHead Then
                    Dim MyPosition As New GrapeCity.Win.ElTabelle.Position(e.Column, e.Row)
                    Controller.ShowAutoHelp(MyPosition)
                End If
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
                Exit Sub
            End If
        End If
    End Sub
#End Region

#Region " ツールチップ対応 "
    ''<summary>
    ''シート上のマウスホイール操作を捕捉してツールチップを操作
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    Private Sub JalnorexSheetEx_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseWheel
        'ツールチップラベル有効、かつ表示データを持つ場合
        If UseToolTip And MaxRows > 0 Then
            ' カスタムツールチップ有効、かつカスタムツールチップラベルデータの数が1以上なら
            If IsUseCustomToolTipInfo Then
                If CustomToolTipInfo.Count > 0 Then
                    Controller.putCustomToolTipLabel(e.X, e.Y)
                End If
            Else
                'ツールチップ処理
                Controller.putToolTipLabel(e.X, e.Y)
            End If
        End If
    End Sub
    ''<summary>
    ''シートスクロール時のガイドを消します
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    Private Sub JalnorexSheetEx_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Scroll
        ' Closes the controller's guide tip on each scroll, as the MouseLeave handler does when
        ' the pointer leaves the sheet.
        Controller.guideTipClose()
    End Sub
    ''<summary>
    ''シートからマウスが離れた時にガイドを消します
    ''</summary>
    ''<param name="sender">イベント発生オブジェクト</param>
    ''<param name="e">イベントオブジェクト</param>
    Private Sub JalnorexSheetEx_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseLeave
        Controller.guideTipClose()
    End Sub
#End Region

End Class
