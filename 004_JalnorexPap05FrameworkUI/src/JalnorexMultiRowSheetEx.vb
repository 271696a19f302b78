' A multi-row grid control built on the grid library's MultiRowSheet. It adds Enter and Tab cell
' movement, numeric-keypad multiply shortcuts, separate handling of empty and zero number cells,
' item help while help mode is on, and tooltip labels on mouse movement. Most of the work is
' passed to the JalnorexMultiRowSheetControllerEx created in the constructor, which the overrides
' call on cell enter, leave, edit, notify and key events. Two flags carry state between events:
' NullValueFlg goes from OnLeaveEdit to NullValueSet, and SetZeroFlg goes from cell entry to
' OnEnterEdit. m_KeepHighlighted holds the caller's highlight setting while OnEnter forces the
' base setting to True, and OnLeave puts it back.
Imports System.Drawing
Imports System.Windows.Forms
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports System.ComponentModel

''' <summary>
''' JalnorexMultiRowSheetコントローラー
''' </summary>
''' <remarks>
''' </remarks>
Public Class JalnorexMultiRowSheetEx
    Inherits MultiRowSheet
    Implements IJalnorexHelpControl

    ''' <summary>
    ''' Type of EnterMoveDirection. The field default is Horizontal.
    ''' </summary>
    Public Enum Direction
        Horizontal = 0
        Vertical = 1
    End Enum

    '20181112_ADD_START
    Public Enum LastCellEnter
        ''' <summary>
        ''' Type of LastEnter. The field default is NextControl.
        ''' </summary>
        TopCell = 0
        NextControl = 1
        AddLine = 2
    End Enum
    '20181112_ADD_END

#Region "フィールド"

    ''' <summary>
    ''' The three F-key flags start True, so the F2, F4 and F5 actions are disabled unless a form
    ''' sets these to False.
    ''' </summary>
    Private m_InvaridF2 As Boolean = True
    Private m_InvaridF4 As Boolean = True
    Private m_InvaridF5 As Boolean = True
    Private m_EnterMoveDirection As JalnorexMultiRowSheetEx.Direction = JalnorexMultiRowSheetEx.Direction.Horizontal
    Private m_LastEnter As JalnorexMultiRowSheetEx.LastCellEnter = JalnorexMultiRowSheetEx.LastCellEnter.NextControl
    Private m_AutoScroll As Boolean = False
    Private m_UseToolTip As Boolean = False
    ''' <summary>
    ''' Starts as an empty collection, not Nothing. The mouse handlers read its Count and skip
    ''' custom tips while it is zero.
    ''' </summary>
    Private m_CustomToolTipInfo As SheetToolTipDataCollection = New SheetToolTipDataCollection()
    Private m_IsUseCustomToolTipInfo As Boolean = False
    Private m_ToolTipDisplayPositionLowerRateMultiRow As Boolean = False
    ''' <summary>
    ''' Read and written only through ToolTipDisplayPositionLowerRate. It starts at 0, meaning no
    ''' downward shift.
    ''' </summary>
    Private m_ToolTipDisplayPositionLowerRate As Decimal = 0
    Private m_IsToolTipWrapText As Boolean = False
    ''' <summary>
    ''' The focus colours for the plain, odd and even cases all share this RGB default.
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
    ''' The KeepHighlighted value the caller wants. OnEnter copies the base value into it and forces
    ''' the base to True; OnLeave writes it back to the base.
    ''' </summary>
    Private m_KeepHighlighted As Boolean
    ''' <summary>
    ''' Public, so other code can reach the controller directly. It is created once per sheet in the
    ''' constructor and disposed in Dispose.
    ''' </summary>
    Public Controller As JalnorexMultiRowSheetControllerEx
    Private WithEvents MyForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Only stored and exposed through HelpKind; nothing else in this class reads it.
    ''' </summary>
    Private m_HelpKind As FwkConst.MultiRowSheetHelpKind = FwkConst.MultiRowSheetHelpKind.All
    ''' <summary>
    ''' When set through SetHelpControl, help-mode clicks show help for this control instead of auto
    ''' help for the clicked cell's key.
    ''' </summary>
    Private m_HelpControl As Control

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Sub New()
        MyBase.New()
        ' Base editing options are set before the controller is built, so the controller sees them
        ' when InitializeComponent runs.
        ExitOnArrows = True
        EditType = GrapeCity.Win.ElTabelle.EditType.AlwaysEdit
        ' Runs the resize handling once during construction, before the sheet has been sized by
        ' its parent.
        Me.OnResize(New System.EventArgs())  '参照アセンブリがver4-0.0.0.3の場合未定義、初期化されない。。
        ' Seeds the field from the base so the KeepHighlighted getter returns the base default
        ' until something sets it.
        Me.m_KeepHighlighted = MyBase.KeepHighlighted

        ' The controller gets a reference to this sheet. It must exist before InitializeComponent
        ' is called on it two lines below.
        Me.Controller = New JalnorexMultiRowSheetControllerEx(Me)
        ' FindForm is read during construction, while the control may not yet be placed on a form.
        Me.MyForm = Me.FindForm
        Me.Controller.InitializeComponent()

    End Sub

#End Region

#Region "独自プロパティー"

    ''' <summary>
    ''' 項目ヘルプの表示タイプ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("項目ヘルプの表示タイプを設定を取得 または設定します。")> _
    <DefaultValue(GetType(FwkConst.MultiRowSheetHelpKind), "All")> _
    Public Property HelpKind() As FwkConst.MultiRowSheetHelpKind
        Get
            Return m_HelpKind
        End Get
        Set(ByVal value As FwkConst.MultiRowSheetHelpKind)
            m_HelpKind = value
        End Set
    End Property

    ''' <summary>
    ''' F2キー押下による変更の無効化　true:無効　false:有効
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("F2キー押下によるセル値削除を無効にする設定を取得 または設定します。")> _
    <DefaultValue(True)> _
    Public Property InvaridF2() As Boolean
        Get
            Return m_InvaridF2
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF2 = value
        End Set
    End Property

    ''' <summary>
    ''' F4キー押下による動作の無効化 true:無効 false:有効
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("F4キー押下によるドロップダウン表示を無効にする設定を取得 または設定します。")> _
    <DefaultValue(True)> _
    Public Property InvaridF4() As Boolean
        Get
            Return m_InvaridF4
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF4 = value
        End Set
    End Property

    ''' <summary>
    ''' F5キー押下による現在日付入力の無効化 true 無効 false 有効
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("F5キー押下による現在日付入力を無効にする設定を取得 または設定します。")> _
    <DefaultValue(True)> _
    Public Property InvaridF5() As Boolean
        Get
            Return m_InvaridF5
        End Get
        Set(ByVal value As Boolean)
            m_InvaridF5 = value
        End Set
    End Property

    ''' <summary>
    ''' エンター時のカーソル移動方向を取得,設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("エンターキー押下時のアクティブセルの移動方向を取得 または設定します。")> _
    <DefaultValue(GetType(JalnorexMultiRowSheetEx.Direction), "Horizontal")> _
    Public Property EnterMoveDirection() As JalnorexMultiRowSheetEx.Direction
        Get
            Return m_EnterMoveDirection
        End Get
        Set(ByVal value As JalnorexMultiRowSheetEx.Direction)
            m_EnterMoveDirection = value
        End Set
    End Property

    ''' <summary>
    ''' エンターキー押下時の最終セルの動作を取得,設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    '20181112_MOD_START
    <Category("Jalnorex"), Description("最終セルでエンターキーを押下した時の動作を取得 または設定します。")> _
     <DefaultValue(GetType(JalnorexMultiRowSheetEx.LastCellEnter), "NextControl")> _
     Public Property LastEnter() As JalnorexMultiRowSheetEx.LastCellEnter
        Get
            Return m_LastEnter
        End Get
        Set(ByVal value As JalnorexMultiRowSheetEx.LastCellEnter)
            m_LastEnter = value
        End Set
    End Property
    '20181112_MOD_END

    ''' <summary>
    ''' スクロールバーの自動表示
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("スクロールバーを自動表示する設定を取得 または設定します。")> _
    <DefaultValue(False)> _
    Public Property AutoScroll() As Boolean
        Get
            Return m_AutoScroll
        End Get
        Set(ByVal value As Boolean)
            m_AutoScroll = value
        End Set
    End Property

    ''' <summary>
    ''' フォーカスセルの背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("フォーカスを受取ったセルの背景色を取得 または設定します。")> _
    <DefaultValue(GetType(Color), "244,226,189")> _
    Public Property FocusBackColor() As Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal value As Color)
            m_FocusBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' フォーカスセルのフォアカラー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("フォーカスを受取ったセルの背景色を取得 または設定します。")> _
    <DefaultValue(GetType(Color), "WindowText")> _
    Public Property FocusForeColor() As Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal value As Color)
            m_FocusForeColor = value
        End Set
    End Property

    '20200108_ADD_START
    ''' <summary>
    ''' 列色変更フラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("一行おきにセルの背景色を変更するかの設定を取得 または設定します。")> _
    <DefaultValue(False)> _
    Public Property AlterLineColor() As Boolean
        Get
            Return m_AlterLineColor
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the focus-colour setters, the line-colour setters call Invalidate, so the
            ' grid repaints with the new colours at once.
            m_AlterLineColor = value
            'Usage から仕方なくInvalidate実行
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 奇数行背景色変更を行う色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセルの背景色を取得 または設定します。")> _
    <DefaultValue(GetType(Color), "White")> _
    Public Property OddBackColor() As Color
        Get
            Return m_OddBackColor
        End Get
        Set(ByVal value As Color)
            m_OddBackColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 奇数行色変更を行う場合のフォアカラー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセルのフォアカラーを取得 または設定します。")> _
    <DefaultValue(GetType(Color), "WindowText")> _
    Public Property OddForeColor() As Color
        Get
            Return m_OddForeColor
        End Get
        Set(ByVal value As Color)
            m_OddForeColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 奇数行背景色変更でのフォーカス背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセル選択時の背景色を取得 または設定します。")> _
    <DefaultValue(GetType(Color), "244,226,189")> _
    Public Property OddFocusBackColor() As Color
        Get
            Return m_OddFocusBackColor
        End Get
        Set(ByVal value As Color)
            ' Only stores the value; there is no Invalidate here, so nothing repaints until the
            ' grid next draws.
            m_OddFocusBackColor = value
        End Set
    End Property
    ''' <summary>
    ''' 奇数行色変更行のフォーカス時フォアカラー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、奇数行のセル選択時のフォアカラーを取得 または設定します。")> _
    <DefaultValue(GetType(Color), "WindowText")> _
    Public Property OddFocusForeColor() As Color
        Get
            Return m_OddFocusForeColor
        End Get
        Set(ByVal value As Color)
            m_OddFocusForeColor = value
        End Set
    End Property


    ''' <summary>
    ''' 偶数行色変更を行う場合の色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセルの背景色を取得 または設定します。")> _
    <DefaultValue(GetType(Color), "White")> _
    Public Property EvenBackColor() As Color
        Get
            Return m_EvenBackColor
        End Get
        Set(ByVal value As Color)
            m_EvenBackColor = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' 偶数行色変更を行う場合の色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセルのフォアカラーを取得 または設定します。")> _
    <DefaultValue(GetType(Color), "WindowText")> _
    Public Property EvenForeColor() As Color
        Get
            Return m_EvenForeColor
        End Get
        Set(ByVal value As Color)
            m_EvenForeColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 偶数行色変更を行う場合のフォーカス色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセル選択時の背景色を取得 または設定します。")> _
    <DefaultValue(GetType(Color), "244,226,189")> _
    Public Property EvenFocusBackColor() As Color
        Get
            Return m_EvenFocusBackColor
        End Get
        Set(ByVal value As Color)
            ' Same as OddFocusBackColor: stored without forcing a repaint.
            m_EvenFocusBackColor = value
        End Set
    End Property
    ''' <summary>
    ''' 偶数行色変更を行う場合のフォーカス色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    <Category("Jalnorex"), Description("行毎の色変更を行う時の、偶数行のセル選択時のフォアカラーを取得 または設定します。")> _
    <DefaultValue(GetType(Color), "WindowText")> _
    Public Property EvenFocusForeColor() As Color
        Get
            Return m_EvenFocusForeColor
        End Get
        Set(ByVal value As Color)
            m_EvenFocusForeColor = value
        End Set
    End Property

    '20200108_ADD_END

    ''' <summary>
    ''' 上書きモード時のテキストの色を指定する。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("上書きモードのフォアカラーの色を選択"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property OverWriteForeColor() As Color
        Get
            Return m_OverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' 上書きモード時の背景色を指定する。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    <Category("Jalnorex"), Description("上書きモードのバックカラーの色を選択"), DefaultValue(GetType(Color), "216,228,187")> _
    Public Property OverWriteBackColor() As Color
        Get
            Return m_OverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_OverWriteBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' 上書きモードで変更可能なセルのフォアカラー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>2010-09-19</history>
    <Category("Jalnorex"), Description("上書きモード可能セルのフォアカラーの色を選択"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property UseOverWriteForeColor() As Color
        Get
            Return m_UseOverWriteForeColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteForeColor = value
        End Set
    End Property


    ''' <summary>
    ''' 上書きモードで変更可能なセルの背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>2010-09-19</history>
    <Category("Jalnorex"), Description("上書きモード可能セルのバックカラーの色を選択"), DefaultValue(GetType(Color), "216,228,248")> _
    Public Property UseOverWriteBackColor() As Color
        Get
            Return m_UseOverWriteBackColor
        End Get
        Set(ByVal value As Color)
            m_UseOverWriteBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' ツールチップラベルを表示するか否かを取得またはセット
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("ツールチップラベルを有効にする設定を取得または設定します。")> _
    <DefaultValue(False)> _
    Public Property UseToolTip() As Boolean
        Get
            Return m_UseToolTip
        End Get
        Set(ByVal value As Boolean)
            m_UseToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' ユーザー定義のツールチップラベルを表示するか否かを取得またはセット
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("カスタムツールチップラベルを有効にする設定を取得または設定します。")> _
    <DefaultValue(False)> _
    Public Property IsUseCustomToolTipInfo() As Boolean
        Get
            Return m_IsUseCustomToolTipInfo
        End Get
        Set(ByVal value As Boolean)
            m_IsUseCustomToolTipInfo = value
        End Set
    End Property

    ''' <summary>
    ''' カスタム（ユーザー定義）のツールチップラベルレコードセットを格納するコレクションを取得またはセット
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("カスタムツールチップラベルデータコレクションを取得または設定します。")> _
    Public Property CustomToolTipInfo() As SheetToolTipDataCollection
        Get
            Return m_CustomToolTipInfo
        End Get
        Set(ByVal value As SheetToolTipDataCollection)
            m_CustomToolTipInfo = value
        End Set
    End Property


    ''' <summary>
    ''' ツールチップラベルの表示位置をずらす割合を取得またはセット
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("ツールチップラベルの表示位置を下方向へずらす割合を取得または設定します。")> _
    <DefaultValue(0.0F)> _
    Public Property ToolTipDisplayPositionLowerRate() As Decimal
        Get
            Return m_ToolTipDisplayPositionLowerRate
        End Get
        Set(ByVal value As Decimal)
            m_ToolTipDisplayPositionLowerRate = value
        End Set
    End Property

    ''' <summary>
    ''' ツールチップラベルの表示位置をずらす値を単一行ごとにするか、マージされた行まとめてか否かを取得またはセット
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("ツールチップラベルの表示位置を下方向へずらす割合について、マージされた行を単位とするか否かの判定を取得または設定します。")> _
    <DefaultValue(False)> _
    Public Property ToolTipDisplayPositionLowerRateMultiRow() As Boolean
        Get
            Return m_ToolTipDisplayPositionLowerRateMultiRow
        End Get
        Set(ByVal value As Boolean)
            m_ToolTipDisplayPositionLowerRateMultiRow = value
        End Set
    End Property

    ''' <summary>
    ''' ツールチップラベルの表示方式（WrapText）を設定する
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Jalnorex"), Description("ツールチップラベルの縦幅が画面下部いっぱいでも表示しきれない場合に表示可能なテキストの最終行を省略文字で置き換えるか否かを取得または設定します。")> _
    <DefaultValue(False)> _
    Public Property IsToolTipWrapText() As Boolean
        Get
            Return m_IsToolTipWrapText
        End Get
        Set(ByVal value As Boolean)
            m_IsToolTipWrapText = value
        End Set
    End Property

#End Region

#Region "共通プロパティー"

    ''' <summary>
    ''' Declared without Overrides, so it hides the base property. The getter returns the field
    ''' rather than the base, because the base is forced to True while the sheet has focus.
    ''' </summary>
    Public Property KeepHighlighted() As Boolean
        Get
            Return m_KeepHighlighted
        End Get
        Set(ByVal Value As Boolean)
            m_KeepHighlighted = Value
            ' Writes the base too, so the setting takes effect at once; OnEnter will still force
            ' the base to True on the next focus.
            MyBase.KeepHighlighted = Value
        End Set
    End Property

#End Region


#Region "Methods"

    ''' <summary>
    ''' コントローラーのリソースを解放します
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks>
    ''' </remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' The controller is disposed before the base control, while the sheet it refers to is
        ' still intact.
        Controller.Dispose()
        MyBase.Dispose(disposing)

    End Sub

    Public Sub SetHelpControl(ByVal HelpControl As Control) Implements IJalnorexHelpControl.SetHelpControl
        ' Stores the help target that OnMouseDown and the header-click handlers check before
        ' falling back to cell-key help.
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function


    ''' <summary>
    ''' ヘルプモードのカーソルをデフォルトカーソルに戻す
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        ' Clears CrossCursor only while item help is on. SetHelpCursor below uses the opposite
        ' test and sets the help cursor only while item help is off.
        If HelpController.Instance.IsItemHelp = True Then
            Me.CrossCursor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' ヘルプモードのカーソルにする
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp = False Then
            Me.CrossCursor = System.Windows.Forms.Cursors.Help
        End If
    End Sub

#Region "KeyDown"

    ''' <summary>
    ''' キーを押下したときの動作
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        'アクティブなセルが無い場合は無条件でイベント発生
        If ActiveCell Is Nothing Then
            ' With no active cell none of the custom key handling applies, so the base handles
            ' every key.
            MyBase.OnKeyDown(e)
            Exit Sub
        End If

        'ユーザーがReadOnlyにしていなければ、セル定義クリックでEditable
        If EditType <> GrapeCity.Win.ElTabelle.EditType.ReadOnly Then
            ' The keypad shortcuts need a sheet that is not read-only and an active cell whose
            ' editor is a NumberEditor.
            If TypeOf ActiveCell.Editor Is NumberEditor Then
                Dim MyEditor As NumberEditor = DirectCast(ActiveCell.Editor, NumberEditor)
                ' The multiplied value is checked against both MaxValue and MinValue.
                Dim MyNumber As Decimal = NullReplace.NDec(ActiveCell.Value)
                Select Case e.KeyCode
                    ' The numeric keypad '*' multiplies by 100, e.g. 12 becomes 1200. If the
                    ' result would fall outside MinValue to MaxValue, or the editor is read-only, the key falls
                    ' through to the checks below.
                    Case Keys.Multiply
                        If MyEditor.ReadOnly Then Exit Select
                        ' Example: MaxValue 99999 and MinValue 0 with 12 in the cell gives 1200,
                        ' which fits, so 1200 is stored. With 1200 in the cell, 120000 exceeds
                        ' MaxValue and nothing changes.
                        If MyEditor.MaxValue >= MyNumber * 100 AndAlso MyEditor.MinValue <= MyNumber * 100 Then
                            ActiveCell.Value = MyNumber * 100
                            ' Marking the key handled and returning keeps the '*' from also
                            ' reaching the editor as typed input.
                            e.Handled = True
                            Exit Sub
                        End If
                    ' The numeric keypad '/' multiplies by 1000, e.g. 12 becomes 12000, under the
                    ' same MinValue and MaxValue rule as '*'.
                    Case Keys.Divide
                        If MyEditor.ReadOnly Then Exit Select
                        If MyEditor.MaxValue >= MyNumber * 1000 AndAlso MyEditor.MinValue <= MyNumber * 1000 Then
                            ActiveCell.Value = MyNumber * 1000
                            ' As with '*', the handled key returns here. If the check fails, the
                            ' key goes on to the Enter and Tab tests below, which pass it to the
                            ' base.
                            e.Handled = True
                            Exit Sub
                        End If
                End Select
            End If
        End If


        '機能が無効だったらそのままイベント発生
        If (e.KeyCode = Keys.Return And Controller.IsFocusMoveOnEnter) Or _
            (e.KeyCode = Keys.Tab And Controller.IsMoveOnTab) Then
        Else
            '変更不可
            MyBase.OnKeyDown(e)
            ' Only Enter with IsFocusMoveOnEnter, or Tab with IsMoveOnTab, reaches the code below.
            ' Every other key, including these two when their option is off, gets the base
            ' handling unchanged.
            Exit Sub
        End If

        '複数行入力セルで、Ctrl＋エンターはシート全体に対するAcceptcellとする（コレクターへ）
        If e.Modifiers = Keys.Control And _
            e.KeyCode = Keys.Return Then
            'でも、複数行入力セルエディッタがアクティブなら、コントロールEnterは改行
            If TypeOf ActiveCell.Editor Is TextEditor Then
                ' Ctrl+Enter in a multi-line text cell returns here, calling neither the base nor
                ' the controller. The key is left to the editor's own line-break handling. In
                ' other cells Ctrl+Enter goes on as a normal Enter.
                If DirectCast(ActiveCell.Editor, GrapeCity.Win.ElTabelle.Editors.TextEditor).MultiLine Then
                    '当イベントを無効にしておいて、普通の「複数行」オンリーセルの処理に後であのかせる。
                    Exit Sub
                End If
            End If
        End If

        'まずは、エンター、タブキーの処理と判断
        If (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Tab) Then

            '  まず表示中のドロップダウンパネルを隠すため、Enterキーを渡す
            If Controller.IsComboDropDown = True Then
                'エディッタがコンボボックスパネルの表示を終わらせる
                Dim MyKeyEventArgs As New System.Windows.Forms.KeyEventArgs(Keys.Return)
                ' A new Return event with no modifiers is sent to the base even when the key was
                ' Tab. Its only job is to make the editor close the open dropdown; no cell move
                ' happens on this keypress.
                MyBase.OnKeyDown(MyKeyEventArgs)
                Exit Sub
            End If

            '  以下、自らセル移動処理を行う
            Controller.OnKeyDown(e)
            e.Handled = True   '以上終わればEnterキーは吸収

        End If

    End Sub

#End Region

#Region "OnLeaveEdit"

    ''' <summary>
    ''' 上書きモードの解除
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Event OverWriteCheckedChanged(ByVal CellPosition As GrapeCity.Win.ElTabelle.MPosition)

    ''' <summary>
    ''' 上書きモードの解除
    ''' </summary>
    ''' <param name="CellPos">対象セルの位置。</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Sub OverWriteCheckedChange(ByVal CellPos As GrapeCity.Win.ElTabelle.MPosition)
        ' A Public Event can be raised only from inside its own class. This method lets outside
        ' code trigger OverWriteCheckedChanged for a given cell position.
        RaiseEvent OverWriteCheckedChanged(CellPos)
    End Sub

    ''' <summary>
    ''' Set in OnLeaveEdit when a number cell that tells empty from zero ends its edit empty. Read
    ''' and cleared by NullValueSet when the cell or the sheet loses focus.
    ''' </summary>
    Private NullValueFlg As Boolean = False
    ''' <summary>
    ''' Set on cell or focus entry by IsSetZeroText. Used by SetZeroText when editing starts, then
    ''' cleared in OnEnterEdit.
    ''' </summary>
    Private SetZeroFlg As Boolean = False

    ''' <summary>
    ''' 入力の終了時処理
    ''' </summary>
    ''' <param name="e">イベントの原因。</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2020-07-13 入力終了時にnullが入力されたことを記録するNullValueFlgをリセットする処理を追加
    ''' </history>
    Protected Overrides Sub OnLeaveEdit(ByVal e As GrapeCity.Win.ElTabelle.MLeaveEditEventArgs)
        ' Cleared first so a flag from an earlier edit cannot carry over to this cell.
        NullValueFlg = False
        ' An exact type-name test, so subclasses of NumberEditor are excluded here, unlike the
        ' TypeOf tests in OnKeyDown and SetDBValue.
        If Me.ActiveCell.Editor.GetType.Name = "NumberEditor" Then
            Dim MyEditor As NumberEditor = DirectCast(Me.ActiveCell.Editor, NumberEditor)
            ' Example: DisplayFormat.Zero "0" and DisplayFormat.Null "" with the cell text ""
            ' meets the condition, so the value becomes Nothing rather than 0. Or evaluates both
            ' text comparisons.
            If CheckNumberFormatDistinctNullZero(MyEditor) AndAlso (Me.ActiveCell.Text = MyEditor.DisplayFormat.Null Or Me.ActiveCell.Text = "") Then
                NullValueFlg = True
                Me.ActiveCell.Value = Nothing
            End If
        End If
        ' The base runs after the value has been cleared, so its LeaveEdit processing already sees
        ' Nothing.
        MyBase.OnLeaveEdit(e)
    End Sub

#End Region

#Region "OnLeaveCell"

    ''' <summary>
    ''' セルからカーソルが離れた時のイベント
    ''' </summary>
    ''' <param name="e">イベントの原因。</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2013-03-14   マルチロウの更新を伴う処理時にシート上にあるボタン押下時にフォーカスで外れた時シートのフォーカス処理を行わないようにする
    '''</history>
    Protected Overrides Sub OnLeaveCell(ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs)
        Dim MyPos As MPosition
        MyPos = Me.ActivePosition
        ' With no valid position the method returns without calling the controller or the base
        ' OnLeaveCell.
        If MyPos.MRow < 0 Or Me.ActivePosition.Row < 0 Or Me.ActivePosition.Column < 0 Then
            Exit Sub
        End If
        If Me.EditState = True Then
            ' An edit still in progress is committed first, so NullValueSet and CellLeaved work on
            ' the finished value, not on editor text.
            Me.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.Execute)
        End If

        'Null代入
        NullValueSet()

        ' The controller is told which cell is being left while ActivePosition still points to it,
        ' before the base raises LeaveCell.
        Controller.CellLeaved(Me.ActivePosition)

        MyBase.OnLeaveCell(e)

    End Sub

#End Region

#Region "OnLeave"
    ''' <summary>
    ''' フォーカスが外れた時のイベント
    ''' </summary>
    ''' <param name="e">イベント情報</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)

        'バグ 20161202 OnLeave時は対象のセルのフォーカスが外れる前であるとみなすので、外れかけのセルのProcessKeyが呼ばれる前にActiveCellのKeepHighlightedをFalseに書き換えてしまう
        MyBase.KeepHighlighted = m_KeepHighlighted


        '編集中であればNull代入
        If Me.EditState Then
            ' The same commit-then-null sequence as OnLeaveCell, run when focus leaves the whole
            ' sheet.
            Me.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.Execute)
        End If

        'Null代入
        NullValueSet()

        ' The controller is notified only when there is an active row; the base OnLeave always
        ' runs.
        If (Me.ActivePosition.MRow <> -1) Then
            Controller.CellLeaved(Me.ActivePosition)
        End If
        MyBase.OnLeave(e)
    End Sub
#End Region

    ''' <summary>
    ''' NullValueSet
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub NullValueSet()
        ' With no active row it returns early and the flag stays set, to be handled on the next
        ' call.
        If Me.ActivePosition.MRow < 0 Then
            Exit Sub
        End If
        If NullValueFlg = True Then
            Me.ActiveCell.Value = Nothing
        End If
        ' Cleared whether or not a null was written, so each flag set by OnLeaveEdit takes effect
        ' at most once.
        NullValueFlg = False
    End Sub


#Region "OnEnter"

    ''' <summary>
    ''' フォーカスを受けた時のイベント
    ''' </summary>
    ''' <param name="e">イベントオブジェクト。</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2012-10-12 MultiRowsheetがフォーカスを受取った時ShortCutにF4を起動するキーの設定処理を追加</history>
    ''' <history>2020-06-23 m_KeepHighlighted変数の用意とKeepHighlightedがTrueを設定する処理を追加</history>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        ' Saves the current base value, which is whatever was last set or put back by OnLeave.
        ' Then it forces highlighting on while the sheet has focus.
        m_KeepHighlighted = MyBase.KeepHighlighted
        MyBase.KeepHighlighted = True

        ' A one-element argument array holding -1, passed along with the F4 shortcut registration
        ' below.
        Dim args(0) As System.Int32
        args(0) = -1

        Dim EditorObject As Object

        ' The editor check, zero flag and controller notice are skipped when no row is active; the
        ' base OnEnter still runs.
        If Me.ActivePosition.MRow <> -1 Then

            EditorObject = Me(Me.ActivePosition.MRow, Me.ActivePosition.Column, Me.ActivePosition.Row).Editor
            ' F4 is registered as a shortcut only for text and number editors and removed for
            ' every other editor type, so the shortcut set follows the active cell. Or evaluates
            ' both TypeOf tests.
            If TypeOf EditorObject Is TextEditor Or TypeOf EditorObject Is NumberEditor Then
                'ShortCuts Def.　MultiRowSheetは既にDropDown属性を捨てたからこのままでいいとい
                Me.Shortcuts.Add(Keys.F4, args)
            Else
                Me.Shortcuts.Remove(Keys.F4)
            End If

            ' Recorded now and used when editing starts, so a stored 0 can be shown with the Zero
            ' display text.
            SetZeroFlg = IsSetZeroText(Me.ActiveCell)

            Controller.CellEntered(Me.ActivePosition)
        End If

        MyBase.OnEnter(e)

    End Sub


#End Region

#Region "OnEnteredCell"

    ''' <summary>
    ''' セルにカーソルが来た時のイベント
    ''' </summary>
    ''' <param name="e">イベントの原因。</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2014-12-18 </history>
    ''' <history>2015-1-6 バグ対応 OnkeyDownより先にF4キーの処理が呼ばれてしまうため、MultirowsheetのEditStateを無理やり更新しているコードの回避</history>
    Protected Overrides Sub OnEnteredCell(ByVal e As System.EventArgs)

        Dim args(0) As System.Int32
        args(0) = -1

        Dim EditorObject As Object

        ' Repeats the OnEnter setup on every cell move inside the sheet, using the three-part
        ' indexer of MRow, Column and Row.
        EditorObject = Me(Me.ActivePosition.MRow, Me.ActivePosition.Column, Me.ActivePosition.Row).Editor

        If TypeOf EditorObject Is TextEditor Or TypeOf EditorObject Is NumberEditor Then
            'ShortCuts Def.　MultiRowSheetは既にDropDown属性を捨てたからこのままでいいとい
            Me.Shortcuts.Add(Keys.F4, args)
        Else
            Me.Shortcuts.Remove(Keys.F4)
        End If

        ' Recomputed for each new cell so the flag never belongs to the previous cell.
        SetZeroFlg = IsSetZeroText(Me.ActiveCell)

        Controller.CellEntered(Me.ActivePosition)

        MyBase.OnEnteredCell(e)

    End Sub
#End Region

#Region "OnEnterEdit"

    ''' <summary>
    ''' 入力が可能な状態になった時のイベント
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2015-1-7 AutoEditを有効にするためコードを上がる処理を追加</history>
    Protected Overrides Sub OnEnterEdit(ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs)
        'ゼロ表示処理の追加
        SetZeroText()
        ' Cleared right after SetZeroText uses it, so the zero text is written once per edit
        ' start.
        SetZeroFlg = False
        ' The controller's edit-start processing runs before the base raises EnterEdit.
        Controller.EnterEditProcess()
        MyBase.OnEnterEdit(e)
    End Sub

#End Region

#Region "数値のフォーマットゼロを表示する"
    ''' <summary>
    ''' True only for an exact NumberEditor whose format tells null from zero and whose value is
    ''' numeric and 0.
    ''' </summary>
    Private Function IsSetZeroText(ByVal MyCell As GrapeCity.Win.ElTabelle.MCell) As Boolean
        ' A missing cell, for example when no cell is active, counts as not needing zero text.
        If MyCell Is Nothing Then
            Return False
        End If

        If MyCell.Editor.GetType.Name = "NumberEditor" Then
            Dim MyNumberEditor = DirectCast(MyCell.Editor, NumberEditor)
            If Not CheckNumberFormatDistinctNullZero(MyNumberEditor) Then
                Return False
            End If
            ' Example: a value of 0 or "0" gives True. Nothing or a non-numeric value gives False,
            ' and the numeric check keeps CDbl from running on text.
            If Not MyCell.Value Is Nothing AndAlso IsNumeric(MyCell.Value) AndAlso CDbl(MyCell.Value) = 0 Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes the editor's Zero display text into a cell that IsSetZeroText marked, as editing
    ''' begins.
    ''' </summary>
    Private Sub SetZeroText()
        If Me.ActivePosition.MRow < 0 Then
            Exit Sub
        End If

        ' SetZeroFlg is only True for exact NumberEditor cells, which is what makes the DirectCast
        ' below valid.
        If SetZeroFlg = True Then
            Dim MyEditor As NumberEditor = DirectCast(Me.ActiveCell.Editor, NumberEditor)
            Dim MyText As String = MyEditor.DisplayFormat.Zero
            Try
                MyEditor.SelectedText = MyText
            Catch ex As Exception
                ' A failure to set the literal is rethrown as Pap05InvalidOperationException, with
                ' the original exception kept as the inner exception.
                Throw New Pap05InvalidOperationException("グリッドコントロールのリテラル文字列に、表示書式が許可しない値が設定されています。", ex)
            End Try

            '現在のセルがすべて選択されたならば、
            If Controller.IsCellSelectAll(Me.ActivePosition) Then
                ' When the controller reports the whole cell selected, the selection is collapsed
                ' to length 0 after the zero text is written.
                DirectCast(Me.ActiveCell.Editor, NumberEditor).SelectionLength = 0
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when empty and zero can be told apart. DisplayFormat.Zero must be numeric
    ''' and equal 0, DisplayFormat.Null must differ from it, and Format.Digit must contain no '0'.
    ''' Example: Zero "0", Null "" and Digit "###" give True; Digit "#,##0" gives False.
    ''' </summary>
    Public Function CheckNumberFormatDistinctNullZero(ByVal NumberEditor As NumberEditor) As Boolean
        Dim MyFormat As NumberFormat
        Dim MyDisplayFormat As NumberFormat


        MyFormat = NumberEditor.Format
        MyDisplayFormat = NumberEditor.DisplayFormat

        ' OrElse keeps CDbl from running on a Zero text that is not numeric.
        If IsNumber(MyDisplayFormat.Zero) = False OrElse CDbl(MyDisplayFormat.Zero) <> 0 Then
            Return False
        ElseIf MyDisplayFormat.Null = MyDisplayFormat.Zero Then
            Return False
        End If

        ' A '0' placeholder in the digit pattern makes the function return False. An empty Digit
        ' string passes this test.
        If MyFormat.Digit.Length > 0 AndAlso MyFormat.Digit.IndexOf("0") <> -1 Then
            Return False
        End If

        Return True
    End Function

    Private Function IsNumber(ByVal NumStr As String) As Boolean
        ' A thin wrapper over VB's IsNumeric.
        Return IsNumeric(NumStr)
    End Function
#End Region

#Region "CellNotify"
    ''' <summary>
    ''' セル通知イベントオーバーライド関数
    ''' </summary>
    ''' <param name="e">セル通知イベント変数</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2011.03.07　セル通知イベント実装</history>
    ''' <history>2012.05.25 ActiveMCellプロパティを使う場合の処理を修正</history>
    Protected Overrides Sub OnCellNotify(ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs)

        'コントローラークラスのCellNotifyProcess処理の呼び出し
        Controller.CellNotifyProcess(e)
        ' The controller handles the notification before the base raises CellNotify.
        MyBase.OnCellNotify(e)
    End Sub
#End Region

#Region "CellValueChanged"
    ''' <summary>
    ''' セルの値が変わった時のイベント
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>20150626　</history>
    Protected Overrides Sub OnCellValueChanged(ByVal e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs)
        ' Any string value equal to String.Empty is replaced by Nothing before the base raises
        ' CellValueChanged.
        If String.Empty.Equals(Me(e.Position.MRow, e.Position.Column, e.Position.Row).Value) Then
            ' Equals is True only for a String "", so Nothing and non-string values fall through
            ' untouched. If this assignment raises the event again, the value is Nothing and the
            ' test stops the repeat.
            Me(e.Position.MRow, e.Position.Column, e.Position.Row).Value = Nothing
        End If
        MyBase.OnCellValueChanged(e)
    End Sub
#End Region

#Region "マルチヘッダー対応のEnteringCell"
    ''' <summary>
    ''' ImesentenceModeをデフォルト値にする
    ''' </summary>
    ''' <param name="e">引数</param>
    ''' <remarks>ImesentenceModeをデフォルト表示にする処理</remarks>
    ''' <history>20160401</history>
    ''' <history>2020-08-28</history>
    Protected Overrides Sub OnEnteringCell(ByVal e As GrapeCity.Win.ElTabelle.MEnteringCellEventArgs)
        ' A target with any negative coordinate returns early, and the base OnEnteringCell is not
        ' called.
        If e.NewPosition.MRow < 0 OrElse e.NewPosition.Column < 0 OrElse e.NewPosition.Row < 0 Then
            Exit Sub
        End If

        'ImesentenceModeをデフォルト値に戻す
        If Me(e.NewPosition).ImeSentenceMode = GrapeCity.Win.ElTabelle.ImeSentenceMode.Disabled Then
            ' Only Disabled is changed; every other ImeSentenceMode the target cell has is kept.
            ' This happens before the base raises EnteringCell.
            Me(e.NewPosition).ImeSentenceMode = GrapeCity.Win.ElTabelle.ImeSentenceMode.Default
        End If

        MyBase.OnEnteringCell(e)
    End Sub
#End Region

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

    Private Sub JalnorexMultiRowSheetEx_CellValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs) Handles Me.CellValueChanged

    End Sub

    Private Sub JalnorexMultiRowSheet_EnteringCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnteringCellEventArgs) Handles Me.EnteringCell

    End Sub
    ''' <summary>
    ''' GetDBValue
    ''' </summary>
    ''' <param name="pos">pos</param>
    ''' <remarks>pos引数を利用してvalueを取得する</remarks>
    Public Function GetDBValue(ByVal pos As GrapeCity.Win.ElTabelle.MPosition) As Object
        ' Nothing, a database null and an empty string all give DBNull.Value.
        If Me(pos).Value Is Nothing OrElse IsDBNull(Me(pos).Value) OrElse CStr(Me(pos).Value) = "" Then
            Return DBNull.Value
        Else
            ' Any other value is returned as stored. A numeric 0 is not treated as empty, because
            ' CStr(0) is "0".
            Return Me(pos).Value
        End If
    End Function

    ''' <summary>
    ''' 表示レコードセットに格納可能な型で値を格納して返す。
    ''' </summary>
    ''' <param name="Value">登録する値</param>
    ''' <param name="Pos">対象の位置</param>
    ''' <param name="RaiseException">オーバーフローについての例外発生可否</param>
    ''' <param name="ShowOverFlowMessage">オーバーフローについてのメッセージ表示可否</param>
    ''' <param name="OverFlowMessage">オーバーフローについてのメッセージ内容</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Sub SetDBValue(ByVal Pos As GrapeCity.Win.ElTabelle.MPosition, ByVal Value As Object, Optional ByVal RaiseException As Boolean = False, Optional ByVal ShowOverFlowMessage As Boolean = False, Optional ByVal OverFlowMessage As String = "オーバーフローが発生しました。")


        ' Range handling applies only to number editors given a numeric value; every other
        ' combination stores Value unchanged.
        If TypeOf (Me(Pos).Editor) Is GrapeCity.Win.ElTabelle.Editors.NumberEditor Then
            If IsNumeric(Value) Then

                Dim MyNumberEditor As GrapeCity.Win.ElTabelle.Editors.NumberEditor = _
                    CType(Me(Pos).Editor, GrapeCity.Win.ElTabelle.Editors.NumberEditor)

                Dim MyNumber As Decimal

                ' Converting to Decimal before the check means a numeric string such as "12.5" is
                ' stored as a Decimal, not as text.
                MyNumber = CType(Value, Decimal)

                Dim result As DecimalUtil.checkInfo
                result = DecimalUtil.CheckDecimal(MyNumber, MyNumberEditor.MaxValue, MyNumberEditor.MinValue)

                If result <> DecimalUtil.checkInfo.OK Then

                    ' The message is shown before the exception, so with both options on the user
                    ' sees the message and the value is then left unchanged.
                    If ShowOverFlowMessage = True Then
                        UIUtil.ShowErrorMessage(OverFlowMessage, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
                    End If
                    If RaiseException = True Then
                        Throw New Pap05Exception("シートのセルに値をセットするときにオーバーフローが発生しました。")
                    End If

                    ' With RaiseException off, the out-of-range number is adjusted by CutDecimal
                    ' using the editor's bounds and DisplayFormat.Digit. The adjusted value is
                    ' what gets stored.
                    MyNumber = DecimalUtil.CutDecimal(MyNumber, MyNumberEditor.MaxValue, MyNumberEditor.MinValue, MyNumberEditor.DisplayFormat.Digit)
                End If
                Me(Pos).Value = MyNumber
            Else
                ' Non-numeric input to a number cell, such as Nothing or text, is assigned
                ' directly without a range check.
                Me(Pos).Value = Value
            End If
        Else
            Me(Pos).Value = Value
        End If


    End Sub

    ''' <summary>
    ''' グリッドのNumberEditorにテキストをセットする
    ''' Valueを数値に変換できる場合のみ数値発生に関する特殊処理を行うためA^Bタイプとした。
    ''' </summary>
    ''' <param name="value">テキスト</param>
    ''' <remarks></remarks>
    ''' <history>2010-09-06</history>
    Public Sub SetTextToNumberEditor(ByVal value As Object)

        'アクティブセルがない場合は処理を行わない
        If Me.ActivePosition.MRow < 0 Then Exit Sub
        ' Returns quietly when no row is active or the active cell is not a number cell.
        If Not TypeOf Me.ActiveCell.Editor Is NumberEditor Then Exit Sub

        Dim tmp As Object
        ' DBNull is mapped to Nothing so the zero test and the assignment below only deal with
        ' Nothing or real values.
        If IsDBNull(value) Then
            tmp = Nothing
        Else
            tmp = value
        End If

        ' Example: 0 or "0" takes this branch. Instead of storing 0, it replaces all editor text
        ' with the Zero display text, as SetZeroText does when editing starts.
        If (Not IsNothing(tmp)) AndAlso (IsNumeric(tmp)) AndAlso (NullReplace.NDec(tmp) = 0) Then
            Dim MyCell As NumberEditor = CType(Me.ActiveCell.Editor, NumberEditor)
            MyCell.SelectAll()
            MyCell.SelectedText = MyCell.DisplayFormat.Zero

        Else
            ' Non-zero values go straight into the cell value. Nothing, including a DBNull passed
            ' in, clears it.
            Me.ActiveCell.Value = tmp
        End If

    End Sub

    ''' <summary>
    ''' マウスダウン処理時。ヘルプ表示中であればそれを表示してイベントキャンセル。
    ''' </summary>
    ''' <param name="e">マウスイベントオブジェクト</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>2009-08-10</history>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' In help mode a click shows help instead of acting on the grid, except when there is no
        ' help control and the click is outside any cell column.
        If HelpController.Instance.IsItemHelp = True Then
            'ヘルプボタンが押されている時

            If m_HelpControl Is Nothing Then
                Dim c As GrapeCity.Win.ElTabelle.MPosition = Controller.GetClickedCell(e)

                ' GetClickedCell returns Column -1 when the click is not on a cell. That case goes
                ' on to the normal mouse-down processing.
                If c.Column > -1 Then
                    Controller.ShowAutoHelp(Me(c).Key)
                    'ドロップダウンカレンダーの終了待ちのため、コントロール入力アクションのMouseDown処理はキャンセル
                    Exit Sub
                End If

            Else
                ' A set help control takes priority over the clicked cell, and the base mouse-down
                ' is skipped.
                HelpController.Instance.ShowItemHelp(m_HelpControl)
                Exit Sub
            End If
        End If

        '通常処理
        MyBase.OnMouseDown(e)

    End Sub

    ''' <summary>
    ''' 列見出しがクリックされた時。ヘルプ表示する。
    ''' </summary>
    ''' <param name="sender">イベントソース。</param>
    ''' <param name="e">イベントの原因を詳細。</param>
    ''' <remarks></remarks>
    ''' <history>2009-06-05</history>
    Private Sub JalnorexMultiRowSheetEx_ColumnHeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles Me.ColumnHeaderClick
        If HelpController.Instance.IsItemHelp = True Then
            If m_HelpControl Is Nothing Then
                ' The header row index is clamped to the template's last row. Example: MaxRows 2
                ' and e.Row 3 gives RowIndex 1, so a click below the template rows still finds a
                ' template cell.
                Dim RowIndex As Integer = e.Row

                'JalnorexSheet非マルチヘッダー行に適用されていた処理をマルチヘッダー行でも適用
                RowIndex = If((Me.Template.Cells.MaxRows - 1) < RowIndex, Me.Template.Cells.MaxRows - 1, RowIndex)

                ' A click with Column -1 shows nothing. Otherwise the template cell's Key chooses
                ' the help topic.
                If e.Column <> -1 Then Controller.ShowAutoHelp(Me.Template.Cells(e.Column, RowIndex).Key)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 行見出しがクリックされた時。ヘルプ表示する
    ''' </summary>
    ''' <param name="sender">イベントソース。</param>
    ''' <param name="e">イベントの原因を詳細。</param>
    ''' <remarks></remarks>
    ''' <history>2009-06-05</history>
    Private Sub JalnorexMultiRowSheetEx_RowHeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles Me.RowHeaderClick
        If HelpController.Instance.IsItemHelp = True Then
            If m_HelpControl Is Nothing Then
                ' Uses the clicked row-header position as the cell whose Key chooses the auto
                ' help.
                Controller.ShowAutoHelp(Me(e.Position).Key)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' マウスが移動した時のイベント。ツールチップ・ラベルを表示する
    ''' </summary>
    ''' <param name="sender">イベントを起こしたオブジェクト。</param>
    ''' <param name="e">マウスイベントの原因を詳細。</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub JalnorexMultiRowSheetEx_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        'If a ToolTip flag is false, Exit Sub
        If UseToolTip = False Then Exit Sub
        ' With no rows there is nothing to tip, so the controller is not called.
        If MaxMRows <= 0 Then Exit Sub

        ' Custom tip data replaces the standard tips entirely when IsUseCustomToolTipInfo is on.
        ' An empty collection then shows no tip at all rather than falling back to the standard
        ' ones.
        If m_IsUseCustomToolTipInfo = True Then
            'If an Info object have a none data, Exit Sub
            If m_CustomToolTipInfo.Count <= 0 Then Exit Sub
            Controller.putCustomToolTipLabel(e.X, e.Y)
        Else
            ' ToolTip表示
            Controller.putToolTipLabel(e.X, e.Y)
        End If

    End Sub

    ''' <summary>
    ''' セルクリック時のイベント
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    ''' <history></history>
    Friend Sub JalnorexMultiRowSheetEx_CellClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles Me.CellClick
    End Sub

    ''' <summary>
    ''' マウスホイールが回転した時のイベント。ツールチップ・ラベルを表示する
    ''' </summary>
    ''' <param name="sender">イベントを起こしたオブジェクト。</param>
    ''' <param name="e">マウスイベントの原因を詳細。</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub JalnorexMultiRowSheetEx_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        'If a ToolTip flag is false, Exit Sub
        If UseToolTip = False Then Exit Sub
        ' Applies the same gates as MouseMove, so a wheel scroll places the tip for the cell now
        ' under the pointer.
        If MaxMRows <= 0 Then Exit Sub

        If m_IsUseCustomToolTipInfo = True Then

            'If member Object is no include a Info Contents, Exit Sub
            If m_CustomToolTipInfo.Count <= 0 Then Exit Sub
            Controller.putCustomToolTipLabel(e.X, e.Y)
        Else
            ' ToolTip表示
            Controller.putToolTipLabel(e.X, e.Y)
        End If

    End Sub

    ''' <summary>
    ''' Any open guide tip is closed on scroll, so a shown tip never stays after the grid scrolls.
    ''' </summary>
    Private Sub JalnorexMultiRowSheetEx_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Scroll
        'ガイドツールチップ非表示
        Controller.guideTipClose()
    End Sub

    ''' <summary>
    ''' The same close as on scroll, run when the pointer leaves the sheet.
    ''' </summary>
    Private Sub JalnorexMultiRowSheetEx_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        'ガイドツールチップ非表示
        Controller.guideTipClose()
    End Sub

#End Region

End Class
