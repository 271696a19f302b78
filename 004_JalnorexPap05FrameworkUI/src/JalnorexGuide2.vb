' Keeps a pop-up lookup ("guide") window attached to one input target on a FormBase screen. The
' target is a plain control, a Sheet cell or a MultiRowSheet cell, and an optional second control
' or cell supplies text that narrows the list. DisplayGuide creates the guide form, places it next
' to the target's screen rectangle and restores a saved layout. Handlers on the target then
' forward text changes and Up/Down keys to the guide. Events from the guide form, such as OK,
' cancel, close and add, tear it down through DeleteGuide and are passed on as GuideClose or
' AddGuide. Position, size and column widths are saved per screen and target through
' GuideController while the guide moves, resizes and closes.
Option Explicit On 

Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports GrapeCity.Win.ElTabelle
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Partial Public Class JalnorexGuide2
    Inherits System.ComponentModel.Component

#Region " コンポーネント デザイナで生成されたコード "

    ''' <summary>
    ''' Registering with the container lets the container dispose this component when the container
    ''' itself is disposed.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'コンテナ サポートが必要な場合は、次の Windows.Forms クラス コンポーネント名前空間のコードで使用するなど、コンポーネントをコレクション コンテナに追加する
        Container.Add(Me)
    End Sub

    ''' <summary>
    ''' The parameterless constructor is the one the designer calls; the container overload chains
    ''' to it, so the defaults below are set on both paths.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、コンポーネント デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加してください。
        ' The values the DefaultValue attributes name; the designer writes no line for them.
        m_AddGuide = True
        m_IsViewConnect = True
        m_isChangeSelectGuide = True
        m_isHeaderSort = True
        m_isPrefixSearch = True
    End Sub

    'コンポーネントは IContainer を使用して、破棄する必要のあるコンポーネントを追跡します。
    Private components As System.ComponentModel.IContainer

    'コンポーネントで必要
    'コンポーネント デザイナを使用して変更できます。  
    'コード エディタでは変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'Dispose はコンポーネントのクリーンアップに必要です。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The owned components are released only on explicit disposal, not when called from a
        ' finalizer.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        ' The base Component is always given its chance to clean up, whichever path was taken.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " 構造体定義 "

    ''' <summary>
    ''' Describes one guide column as a name, a width and whether it is shown. An array of these is
    ''' exposed through ColumnFormats.
    ''' </summary>
    Public Structure GuideColumnFormat
        Dim Name As String
        Dim ColumnWidth As Integer
        Dim Visible As Boolean
    End Structure

    ''' <summary>
    ''' Placement choices for the guide window relative to its target. This class only stores the
    ''' chosen value in GuidePosition.
    ''' </summary>
    Public Enum GuidePos
        AutoPosition
        RightDown
        RightUp
        LeftDown
        LeftUp
        TopLeft
        TopMiddle
        TopRight
        BottomLeft
        BottomMiddle
        BottomRight
    End Enum

#End Region

#Region " 変数定義 "

    ''' <summary>
    ''' Signature for AddGuide, which relays the guide form's GuideAdd event with the typed text and
    ''' the guide's data.
    ''' </summary>
    Public Delegate Sub AddGuideEventHandler(ByVal AddText As String, ByVal SelectData As DataSet)
    ''' <summary>
    ''' In the raisers shown here, the second argument is the guide grid dgdBook's KeepHighlighted
    ''' value on OK or focus loss, and False on cancel or on any close with no data.
    ''' </summary>
    Public Delegate Sub GuideCloseEventHandler(ByVal SelectData As DataSet, ByVal IsOKClose As Boolean)

    ''' <summary>
    ''' Raised once per guide session. m_CloseRaised stops the Closed handler from raising it a
    ''' second time after OK, cancel or focus loss has already done so.
    ''' </summary>
    Event GuideClose As GuideCloseEventHandler

    Event AddGuide As AddGuideEventHandler
    ''' <summary>
    ''' Declared WithEvents so that hiding or closing the parent screen can remove the guide and end
    ''' any pending asynchronous call.
    ''' </summary>
    Private WithEvents m_ParentForm As FormBase
    ''' <summary>
    ''' Holds a value only while a guide is shown. DisplayGuide returns early when it is set, so at
    ''' most one guide window exists per component.
    ''' </summary>
    Protected WithEvents m_GuideForm As JalnorexGuideForm2
    Private WithEvents m_TargetControl As Control
    Private WithEvents m_TargetMRowSheet As MultiRowSheet 
    Private WithEvents m_TargetWorkSheet As Sheet
    Private WithEvents m_NarrowControl As Control
    Private WithEvents m_NarrowMRowSheet As MultiRowSheet
    Private WithEvents m_NarrowWorkSheet As Sheet
    ''' <summary>
    ''' Cell positions are compared with the sheet's ActivePosition, so the guide reacts only while
    ''' that one configured cell is active.
    ''' </summary>
    Private m_TargetMRowSheetPosition As MPosition
    Private m_TargetWorkSheetPosition As Position
    Private m_NarrowMRowSheetPosition As MPosition
    Private m_NarrowWorkSheetPosition As Position
    ''' <summary>
    ''' Exposed only through ColumnFormats; no code in this class reads it.
    ''' </summary>
    Private m_ColumnFormats() As GuideColumnFormat
    ''' <summary>
    ''' Column indexes into the guide's data set. The narrow indexes start at -1, matching their
    ''' DefaultValue attributes.
    ''' </summary>
    Private m_DataIndexTargetName As Integer
    Private m_DataIndexTargetCode As Integer
    Private m_DataIndexNarrowName As Integer = -1
    Private m_DataIndexNarrowCode As Integer = -1
    ''' <summary>
    ''' When set, this overrides the key built from the target's name under which the guide layout
    ''' is saved and loaded.
    ''' </summary>
    Private m_GuidePositionID As String
    Private m_GuideViewName As String
    Private m_GuideTitle As String
    Private m_GuidePosition As GuidePos
    Private m_AddGuide As Boolean
    Private m_IsViewConnect As Boolean
    Private m_GuideFormType As Type
    Private m_IsNarrow As Boolean
    Private m_NarrowLock As Boolean
    ''' <summary>
    ''' Filled on each DisplayGuide in screen coordinates from the winning target: the control's
    ''' bounds, or the rectangle of the sheet's active cell.
    ''' </summary>
    Private m_TargetRect As Rectangle
    ''' <summary>
    ''' Stays empty until the first display, when it takes the design size of the created guide
    ''' form; later displays keep that size.
    ''' </summary>
    Private m_GuideSize As Size
    ''' <summary>
    ''' Reset to False when a guide is created and set True by every path that raises GuideClose
    ''' itself before disposing the guide.
    ''' </summary>
    Private m_CloseRaised As Boolean
    Private m_IsBigGuide As Boolean
    Private m_Font As Font
    Private m_isChangeSelectGuide As Boolean
    Private m_isHeaderSort As Boolean
    Private m_isPrefixSearch As Boolean
    ''' <summary>
    ''' The subkey last passed to DisplayGuideForGrid. It is appended to a sheet's name to form the
    ''' layout key, so one sheet can keep a separate guide layout per column or use.
    ''' </summary>
    Private m_GridGuidePositionSubkey As String

#End Region

#Region " プロパティ(設計時使用不可) "


    <Category("Jalnorex"), _
    Description("表示する入力ガイドの型を設定・取得します。"), _
    Browsable(False)> Public Property GuideFormType() As Type
        Get
            Return Me.m_GuideFormType
        End Get
        Set(ByVal Value As Type)
            Me.m_GuideFormType = Value
        End Set
    End Property

    <Category("Jalnorex"), _
    Description("入力ガイドに与えるビューテーブル名を取得 または設定します。"), _
    DefaultValue("")> Public Property GuideViewName() As String
        Get
            Return Me.m_GuideViewName
        End Get
        Set(ByVal Value As String)
            Me.m_GuideViewName = Value
        End Set
    End Property

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' 親フォームを指定します
    ''' </summary>
    <Category("Jalnorex"), _
    Description("親フォームを指定します。")> Public Property ParentForm() As FormBase
        Get
            Return Me.m_ParentForm
        End Get
        Set(ByVal Value As FormBase)
            Me.m_ParentForm = Value
        End Set
    End Property
    ''' <summary>
    ''' The designer finds ShouldSerialize and Reset methods by name: the reference is written to
    ''' designer code only when set, and Reset clears it from the property grid.
    ''' </summary>
    Private Function ShouldSerializeParentForm() As Boolean
        Return m_ParentForm Is Nothing = False
    End Function
    Private Sub ResetParentForm()
        m_ParentForm = Nothing
    End Sub

    <Description("入力ガイドのタイトルバーに表示する内容を取得 または設定します。"), _
    DefaultValue(""), _
    Category("Jalnorex")> Public Property GuideTitle() As String
        Get
            Return Me.m_GuideTitle
        End Get
        Set(ByVal Value As String)
            Me.m_GuideTitle = Value
        End Set
    End Property

    <Description("入力ガイドの表示位置を取得 または設定します。"), _
    DefaultValue(GetType(GuidePos), "AutoPosition"), _
    Category("Jalnorex")> Public Property GuidePosition() As GuidePos
        Get
            Return Me.m_GuidePosition
        End Get
        Set(ByVal Value As GuidePos)
            Me.m_GuidePosition = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力内容を入力ガイドの選択に連動させるコントロールを指定します
    ''' </summary>
    <Category("Jalnorex"), _
    Description("入力内容を入力ガイドの選択に連動させるコントロールを取得 または設定します。")> _
    Public Property TargetControl() As Control
        Get
            Return Me.m_TargetControl
        End Get
        Set(ByVal Value As Control)
            Me.m_TargetControl = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力内容を入力ガイドの選択に連動させるコントロールのGuidePositionIDを指定します
    ''' </summary>
    <Browsable(False), _
    Category("Jalnorex"), _
    Description("ガイドの表示位置を決めるためのIDを取得 または設定します。")> _
    Public Property GuidePositionID() As String
        Get
            Return Me.m_GuidePositionID
        End Get
        Set(ByVal Value As String)
            Me.m_GuidePositionID = Value
        End Set
    End Property

    Private Function ShouldSerializeTargetControl() As Boolean
        Return m_TargetControl Is Nothing = False
    End Function
    Private Sub ResetTargetControl()
        m_TargetControl = Nothing
    End Sub

    ''' <summary>
    ''' 入力内容を入力ガイドの選択に連動させるMultiRowSheetを指定します
    ''' </summary>
    <Category("Jalnorex"), _
    Description("入力内容を入力ガイドの選択に連動させるMultiRowSheetを取得 または設定します。")> _
    Public Property TargetMRowSheet() As MultiRowSheet
        Get
            Return Me.m_TargetMRowSheet
        End Get
        Set(ByVal Value As MultiRowSheet)
            Me.m_TargetMRowSheet = Value
        End Set
    End Property
    Private Function ShouldSerializeTargetMRowSheet() As Boolean
        Return m_TargetMRowSheet Is Nothing = False
    End Function
    Private Sub ResetTargetMRowSheet()
        m_TargetMRowSheet = Nothing
    End Sub

    ''' <summary>
    ''' 入力内容を入力ガイドの選択に連動させるMultiRowSheet内のセルを指定します
    ''' </summary>
    <Description("入力内容を入力ガイドの選択に連動させるMultiRowSheet内のセルの位置を取得 または設定します。"), _
    Category("Jalnorex")> Public Property TargetMRowSheetPosition() As MPosition
        Get
            Return Me.m_TargetMRowSheetPosition
        End Get
        Set(ByVal Value As MPosition)
            Me.m_TargetMRowSheetPosition = Value
        End Set
    End Property


    ''' <summary>
    ''' 入力内容を入力ガイドの選択に連動させるSheetを指定します
    ''' </summary>
    <Category("Jalnorex"),
    Description("入力内容を入力ガイドの選択に連動させるSheetを取得 または設定します。")> Public Property TargetWorkSheet() As Sheet
        Get
            Return Me.m_TargetWorkSheet
        End Get
        Set(ByVal Value As Sheet)
            Me.m_TargetWorkSheet = Value
        End Set
    End Property
    Private Function ShouldSerializeTargetWorkSheet() As Boolean
        Return m_TargetWorkSheet Is Nothing = False
    End Function
    Private Sub ResetTargetWorkSheet()
        m_TargetWorkSheet = Nothing
    End Sub

    ''' <summary>
    ''' 入力内容を入力ガイドの選択に連動させるSheet内のセルを指定します
    ''' </summary>
    <Category("Jalnorex"),
    Description("入力内容を入力ガイドの選択に連動させるSheetを内のセル取得 または設定します。")> Public Property TargetWorkSheetPosition() As Position
        Get
            Return Me.m_TargetWorkSheetPosition
        End Get
        Set(ByVal Value As Position)
            Me.m_TargetWorkSheetPosition = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイド表示書式を指定します
    ''' </summary>
    <Category("Jalnorex"),
    Description("入力ガイド表示書式を取得 または設定します。")> Public Property ColumnFormats() As GuideColumnFormat()
        Get
            Return Me.m_ColumnFormats
        End Get
        Set(ByVal Value As GuideColumnFormat())
            Me.m_ColumnFormats = Value
        End Set
    End Property


    ''' <summary>
    ''' 入力ガイド表示データセットのコントロール入力に連動する名称列のインデックスを指定します
    ''' </summary>
    <Description("入力ガイド表示データセットの、コントロール入力に連動する名称列のインデックスを取得 または設定します。"), _
    DefaultValue(0), _
    Category("Jalnorex")> Public Property DataIndexTargetName() As Integer
        Get
            Return Me.m_DataIndexTargetName
        End Get
        Set(ByVal Value As Integer)
            Me.m_DataIndexTargetName = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイド表示データセットのコントロール入力に連動するコード列のインデックスを指定します
    ''' </summary>
    <Description("入力ガイド表示データセットの、コントロール入力に連動するコード列のインデックスを取得 または設定します。"), _
    Category("Jalnorex"), _
    DefaultValue(0)> Public Property DataIndexTargetCode() As Integer
        Get
            Return Me.m_DataIndexTargetCode
        End Get
        Set(ByVal Value As Integer)
            Me.m_DataIndexTargetCode = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイド表示データセットの絞込み条件に対応する名称列のインデックスを指定します
    ''' </summary>
    <DefaultValue(-1), _
    Description("入力ガイド表示データセットの、絞込み条件に対応する名称列のインデックスを取得 または設定します。"), _
    Category("Jalnorex")> Public Property DataIndexNarrowName() As Integer
        Get
            Return Me.m_DataIndexNarrowName
        End Get
        Set(ByVal Value As Integer)
            Me.m_DataIndexNarrowName = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイド表示データセットの絞込み条件に対応するコード列のインデックスを指定します
    ''' </summary>
    <Category("Jalnorex"), _
    DefaultValue(-1), _
    Description("入力ガイド表示データセットの、絞込み条件に対応するコード列のインデックスを取得 または設定します。")> Public Property DataIndexNarrowCode() As Integer
        Get
            Return Me.m_DataIndexNarrowCode
        End Get
        Set(ByVal Value As Integer)
            Me.m_DataIndexNarrowCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only; its value is refreshed by DisplayGuide just before the guide form is created.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property TargetRect() As Rectangle
        Get
            Return Me.m_TargetRect
        End Get
    End Property

    ''' <summary>
    ''' 入力ガイドの絞込条件を使用するかを設定します
    ''' </summary>
    <DefaultValue(False), _
    Description("入力ガイドの絞込条件を使用するかを取得 または設定します。"), _
    Category("Jalnorex")> Public Property IsNarrow() As Boolean
        Get
            Return Me.m_IsNarrow
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsNarrow = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイドの絞込条件と連動するコントロールを指定します
    ''' </summary>
    <Description("入力ガイドの絞込条件と連動するコントロールを取得 または設定します。"), _
    Category("Jalnorex")> Public Property NarrowControl() As Control
        Get
            Return Me.m_NarrowControl
        End Get
        Set(ByVal Value As Control)
            Me.m_NarrowControl = Value
        End Set
    End Property
    Private Function ShouldSerializeNarrowControl() As Boolean
        Return m_NarrowControl Is Nothing = False
    End Function

    Private Sub ResetNarrowControl()
        m_NarrowControl = Nothing
    End Sub

    ''' <summary>
    ''' 入力ガイドの絞込条件と連動するMultiRowSheetを指定します
    ''' </summary>
    <Category("Jalnorex"), _
    Description("入力ガイドの絞込条件と連動するMultiRowSheetを取得 または設定します。")> _
    Public Property NarrowMRowSheet() As MultiRowSheet
        Get
            Return Me.m_NarrowMRowSheet
        End Get
        Set(ByVal Value As MultiRowSheet)
            Me.m_NarrowMRowSheet = Value
        End Set
    End Property
    Private Function ShouldSerializeNarrowMRowSheet() As Boolean
        Return m_NarrowMRowSheet Is Nothing = False
    End Function
    Private Sub ResetNarrowMRowSheet()
        m_NarrowMRowSheet = Nothing
    End Sub

    ''' <summary>
    ''' 入力ガイドの絞込条件と連動するMultiRowSheet内のセルを指定します
    ''' </summary>
    <Description("入力ガイドの絞込条件と連動するMultiRowSheet内のセルの位置を取得 または設定します。"), _
    Category("Jalnorex")> Public Property NarrowMRowSheetPosition() As MPosition
        Get
            Return Me.m_NarrowMRowSheetPosition
        End Get
        Set(ByVal Value As MPosition)
            Me.m_NarrowMRowSheetPosition = Value
        End Set
    End Property


    ''' <summary>
    ''' 入力内容を入力ガイドの選択に反映させるSheetを指定します
    ''' </summary>
    <Category("Jalnorex"), _
    Description("入力内容を入力ガイドの選択に反映させるSheetを取得 または設定します。")> Public Property NarrowWorkSheet() As Sheet
        Get
            Return Me.m_NarrowWorkSheet
        End Get
        Set(ByVal Value As Sheet)
            Me.m_NarrowWorkSheet = Value
        End Set
    End Property
    Private Function ShouldSerializeNarrowWorkSheet() As Boolean
        Return m_NarrowWorkSheet Is Nothing = False
    End Function
    Private Sub ResetNarrowWorkSheet()
        m_NarrowWorkSheet = Nothing
    End Sub

    ''' <summary>
    ''' 入力内容を入力ガイドの選択に反映させるSheet内のセルを指定します
    ''' </summary>
    <Category("Jalnorex"), _
     Description("入力内容を入力ガイドの選択に反映させるSheet内のセルを取得 または設定します。")> Public Property NarrowWorkSheetPosition() As Position
        Get
            Return Me.m_NarrowWorkSheetPosition
        End Get
        Set(ByVal Value As Position)
            Me.m_NarrowWorkSheetPosition = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイドの絞込条件を固定するかを取得 または設定します
    ''' </summary>
    <Description("入力ガイドの絞込条件リストを固定するかを取得 または設定します。"), _
    DefaultValue(False), _
    Category("Jalnorex")> Public Property NarrowLock() As Boolean
        Get
            Return Me.m_NarrowLock
        End Get
        Set(ByVal Value As Boolean)
            Me.m_NarrowLock = Value
        End Set
    End Property

    ''' <summary>
    ''' 入力ガイドのガイド登録機能を使用するか否かを取得 または設定します
    ''' </summary>
    <Category("Jalnorex"), _
    DefaultValue(True), _
    Description("入力ガイドのガイド登録機能を使用するかを取得 または設定します。")> Public Property IsAddGuide() As Boolean
        Get
            Return Me.m_AddGuide
        End Get
        Set(ByVal Value As Boolean)
            Me.m_AddGuide = Value
        End Set
    End Property


    <Category("Jalnorex"), _
    Description("入力ガイドの画面サイズを取得 または設定します。")> Public Property GuideSize() As Size
        Get
            Return Me.m_GuideSize
        End Get
        Set(ByVal Value As Size)
            Me.m_GuideSize = Value
        End Set
    End Property

    ''' <summary>
    ''' ガイド表示時にビューテーブルから情報を取得する場合はTrue、取得しない場合はFalse
    ''' をセットします。
    ''' </summary>
    <Category("Jalnorex"), _
    DefaultValue(True), _
    Description("ガイド表示時にビューテーブルから情報を取得する場合True、取得しない場合False")> Public Property IsViewConnect() As Boolean
        Get
            Return Me.m_IsViewConnect
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsViewConnect = Value
        End Set
    End Property

    <Description("ガイド表示エリアを大きく使用する場合はTrue、絞込みドロップと登録ボタンを表示する場合はFalse"), _
    Category("Jalnorex"), _
    DefaultValue(False)> Public Property IsBigGuide() As Boolean
        Get
            Return Me.m_IsBigGuide
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsBigGuide = Value
        End Set
    End Property

    ''' <summary>
    ''' フォーム上にガイド表示する場合に使用する、ガイドのデータシートを取得します
    ''' </summary>
    <Category("Jalnorex"),
    Browsable(False),
    Description("ガイドデータシートです。")> Protected Property DgdGuide() As Sheet
        Get
            ' Returns Nothing when no guide is shown, and a set made while no guide exists is
            ' silently ignored. GuideView below works the same way.
            If Not m_GuideForm Is Nothing Then
                DgdGuide = m_GuideForm.dgdGuide
            Else
                DgdGuide = Nothing
            End If
        End Get
        Set(ByVal Value As Sheet)
            If Not m_GuideForm Is Nothing Then
                m_GuideForm.dgdGuide = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' フォーム上にガイド表示する場合に使用する、ガイドデータシートのViewを取得します
    ''' </summary>
    <Browsable(False), _
    Category("Jalnorex"), _
    Description("データビューです。")> Protected Property GuideView() As DataView
        Get
            If Not m_GuideForm Is Nothing Then
                Return m_GuideForm.GuideView
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As DataView)
            If Not m_GuideForm Is Nothing Then
                m_GuideForm.GuideView = Value
            End If
        End Set
    End Property

    <Category("Jalnorex"), _
    Browsable(False), _
    Description("データシートのフォントを設定または取得します。")> _
    Public Property Font() As Font
        Get
            Return Me.m_Font
        End Get
        Set(ByVal Value As Font)
            Me.m_Font = Value
        End Set
    End Property

    <Category("Jalnorex"), _
    Browsable(False), _
    DefaultValue(True), _
    Description("ターゲットテキスト変更時、ガイドの位置決めを行なうかどうかを取得 または設定します。")> _
    Public Property isChangeSelectGuide() As Boolean
        Get
            Return Me.m_isChangeSelectGuide
        End Get
        Set(ByVal Value As Boolean)
            Me.m_isChangeSelectGuide = Value
        End Set
    End Property
    <Category("Jalnorex"), _
    DefaultValue(True), _
    Description("ガイドのヘッダークリック時、並び替えを行なう場合はTrue、行なわない場合はFalse")> _
    Public Property isHeaderSort() As Boolean
        Get
            Return Me.m_isHeaderSort
        End Get
        Set(ByVal Value As Boolean)
            Me.m_isHeaderSort = Value
        End Set
    End Property

    <Category("Jalnorex"), _
    DefaultValue(True), _
    Description("前方一致の場合はTrue、完全一致の場合はFalse")> _
    Public Property isPrefixSearch() As Boolean
        Get
            Return Me.m_isPrefixSearch
        End Get
        Set(ByVal Value As Boolean)
            Me.m_isPrefixSearch = Value
        End Set
    End Property


#End Region

#Region " ガイド表示 "

    ''' <summary>
    ''' ターゲットテキストに合致したビューを取得し、表示します
    ''' </summary>
    ''' <param name="GuideData"></param>
    Public Sub DisplayGuide(Optional ByVal GuideData As DataSet = Nothing)
        DisplayGuideForGrid("", GuideData)
    End Sub

    ''' <summary>
    ''' Reads the current text of the winning target to seed the guide. Example: a Sheet target
    ''' whose configured cell holds "A01" opens the guide with "A01" preselected.
    ''' </summary>
    Public Sub DisplayGuideForGrid(ByVal positionSubkey As String, Optional ByVal GuideData As DataSet = Nothing)
        Try
            ' Stored before anything else so that LoadGuideInfo, called deep inside DisplayGuide,
            ' builds the layout key from it.
            Me.m_GridGuidePositionSubkey = positionSubkey
            Dim TargetText As String
            ' The branches follow the IsExcuteTargetEvent priority. When no target matches,
            ' TargetText stays Nothing and DisplayGuide returns without showing anything.
            If Me.IsExcuteTargetEvent(Me.TargetControl) Then
                'ガイドを入力コントロールに表示
                TargetText = Me.TargetControl.Text
            ElseIf Me.IsExcuteTargetEvent(Me.TargetWorkSheet) Then
                'ガイドをスプレッドに表示
                TargetText = Me.TargetWorkSheet(Me.TargetWorkSheetPosition.Column, Me.TargetWorkSheetPosition.Row).Text
            ElseIf Me.IsExcuteTargetEvent(Me.TargetMRowSheet) Then
                'ガイドをスプレッドに表示
                TargetText = Me.TargetMRowSheet(Me.TargetMRowSheetPosition.MRow, Me.TargetMRowSheetPosition.Column, Me.TargetMRowSheetPosition.Row).Text
            End If
            ' Calls the private overload that takes the initial text, not the public
            ' optional-argument one.
            Me.DisplayGuide(TargetText, GuideData)
        Catch ex1 As Pap05Exception
            ' Framework exceptions pass through unchanged; any other exception is wrapped with a
            ' message saying the guide could not be shown.
            Throw ex1
        Catch ex2 As Exception
            Throw New Pap05InvalidOperationException("入力ガイドが表示できませんでした。", ex2)
        End Try

    End Sub

    ''' <summary>
    ''' ガイドフォーム（GuideFormType、既定は JalnorexGuideForm2）を作成し、ターゲットの横に表示します
    ''' </summary>
    ''' <param name="InitTargetText">ガイドの初期選択に使うターゲットの文字列</param>
    ''' <param name="GuideData">表示するデータ。Nothing のときは GuideViewName のビューから取得します</param>
    ''' <remarks>ガイドが表示中、またはターゲットが無いときは何もしません。</remarks>
    Private Sub DisplayGuide(ByVal InitTargetText As String, ByVal GuideData As DataSet)
        ' ParentForm is required because the layout key, the focus return and the parent redraw
        ' all go through it.
        If Me.ParentForm Is Nothing Then
            Throw New Pap05InvalidOperationException("ParentFormプロパティが設定されていません")
        End If
        ' Calling it again while a guide is open does nothing, so repeated Enter events do not
        ' stack windows.
        If Not Me.m_GuideForm Is Nothing Then
            Return
        End If

        Dim NarrowText As String = ""
        ' Narrow text is taken only when IsNarrow is on. The source is the first of control, Sheet
        ' and MultiRowSheet that is set, read at its configured cell rather than the active one.
        If Me.m_IsNarrow Then
            If Not Me.m_NarrowControl Is Nothing Then
                NarrowText = Me.m_NarrowControl.Text
            ElseIf Not Me.m_NarrowWorkSheet Is Nothing Then
                NarrowText = Me.m_NarrowWorkSheet(Me.m_NarrowWorkSheetPosition.Column, Me.m_NarrowWorkSheetPosition.Row).Text
            ElseIf Not Me.m_NarrowMRowSheet Is Nothing Then
                NarrowText = Me.m_NarrowMRowSheet(Me.m_NarrowMRowSheetPosition).Text
            End If
        End If

        ' TargetRect is in screen coordinates, as GetGuideRectangle of the guide form expects.
        If Me.IsExcuteTargetEvent(Me.m_TargetControl) Then
            Me.m_TargetRect = Me.m_TargetControl.Parent.RectangleToScreen(New Rectangle(Me.m_TargetControl.Location, Me.m_TargetControl.Size))
        ElseIf Me.IsExcuteTargetEvent(Me.m_TargetWorkSheet) Then
            Me.m_TargetRect = Me.m_TargetWorkSheet.RectangleToScreen(Me.m_TargetWorkSheet.PositionToRectangle(Me.m_TargetWorkSheet.ActivePosition))
        ElseIf Me.IsExcuteTargetEvent(Me.m_TargetMRowSheet) Then
            Me.m_TargetRect = Me.m_TargetMRowSheet.RectangleToScreen(Me.m_TargetMRowSheet.PositionToRectangle(Me.m_TargetMRowSheet.ActivePosition))
        Else
            Return
        End If

        Me.m_CloseRaised = False
        ' A custom GuideFormType must derive from JalnorexGuideForm2 and have a public
        ' parameterless constructor, or the creation and cast below throw.
        Dim FormType As Type = Me.m_GuideFormType
        If FormType Is Nothing Then
            FormType = GetType(JalnorexGuideForm2)
        End If
        Dim GuideForm As JalnorexGuideForm2 = CType(Activator.CreateInstance(FormType), JalnorexGuideForm2)
        ' With no size set, the guide keeps the size of its design.
        If Me.m_GuideSize.IsEmpty Then
            Me.m_GuideSize = GuideForm.Size
        End If
        ' The last argument is True here, while GetNarrowCondition creates its form with False.
        GuideForm.SetGuideData(GuideData, Me, InitTargetText, NarrowText, True)
        ' Set after SetGuideData, so the moves made while it sets up do not overwrite the saved
        ' layout that LoadGuideInfo reads.
        Me.m_GuideForm = GuideForm
        Me.LoadGuideInfo()
        ' Windows gives the focus back to the screen's field when the guide window that took it
        ' goes, before the close is reported; Mono leaves that to a window manager, later.
        AddHandler GuideForm.Disposed, Sub()
                                           If Not Me.ParentForm.ContainsFocus AndAlso Me.ParentForm.ActiveControl IsNot Nothing Then Me.ParentForm.ActiveControl.Focus()
                                       End Sub
        ' Shown modeless, so the user keeps typing in the target while TextChanged and KeyDown are
        ' forwarded to the guide.
        GuideForm.Show()
    End Sub

    ''' <summary>
    ''' ターゲットとなるSheetのセル位置にSenderのセルがある時、
    ''' ガイドにターゲットテキストを合致したビューを取得し、表示します
    ''' </summary>
    ''' <remarks>IsViewConnect = False のtimeに使用</remarks>
    Private Sub DiplayGuideForWorkSheet()
        ' Opens the guide only when the Sheet is the winning target and its active cell is the
        ' configured one.
        If Me.IsExcuteTargetEvent(Me.m_TargetWorkSheet) And Me.m_TargetWorkSheet.ActivePosition.Equals(Me.m_TargetWorkSheetPosition) Then
            Me.DisplayGuide(Me.m_TargetWorkSheet.ActiveCell.Text, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' ターゲットとなるSheetのセル位置にSenderのセルがある時、
    ''' ガイドにターゲットテキストを合致したビューを取得し、表示します
    ''' </summary>
    ''' <remarks>IsViewConnect = False のtimeに使用</remarks>
    Private Sub DiplayGuideForMRowSheet()
        If Me.IsExcuteTargetEvent(Me.m_TargetMRowSheet) And Me.m_TargetMRowSheet.ActivePosition.Equals(Me.m_TargetMRowSheetPosition) Then
            Me.DisplayGuide(Me.m_TargetMRowSheet.ActiveCell.Text, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' ガイドをコントロールから消去します
    ''' </summary>
    Public Function DeleteGuide() As DataSet

        ' Waits for a pending asynchronous call, if one is held, before the guide is destroyed.
        If Not Me.myAsyncResult Is Nothing Then
            Me.ParentForm.EndInvoke(Me.myAsyncResult)
        End If

        Dim SelectedGuide As DataSet = Nothing
        ' The selected data is captured before Dispose, because the form cannot be queried
        ' afterwards. With no guide open, the function returns Nothing and leaves the parent form
        ' alone.
        If Not Me.m_GuideForm Is Nothing Then
            SelectedGuide = Me.m_GuideForm.GetActiveGuideData
            Me.m_GuideForm.Dispose()
            ' Cleared right away so that DisplayGuide can open a new guide and the target handlers
            ' stop forwarding to the disposed form.
            Me.m_GuideForm = Nothing

            '再描画を行ないます。
            Me.ParentForm.Invalidate()
            Me.ParentForm.Activate()

        End If
        Return SelectedGuide
    End Function

#End Region

#Region " イベントアテンド処理 "

    ''' <summary>
    ''' Decides which single target drives the guide. A control always wins, a Sheet only when no
    ''' control is set, and a MultiRowSheet only when neither is set. Any other object, or Nothing,
    ''' gives False.
    ''' </summary>
    Private Function IsExcuteTargetEvent(ByVal HandleControl As Object) As Boolean

        If HandleControl Is Nothing Then
            Return False
        End If

        If HandleControl Is Me.m_TargetControl Then
            Return True
        ElseIf HandleControl Is Me.m_TargetWorkSheet Then
            ' Example: with both TargetControl and TargetWorkSheet set, the sheet's events are
            ' ignored and only the control opens or updates the guide.
            Return (Me.m_TargetControl Is Nothing)
        ElseIf HandleControl Is Me.m_TargetMRowSheet Then
            Return (Me.m_TargetControl Is Nothing) And Me.m_TargetWorkSheet Is Nothing
        End If
    End Function

#Region " ターゲットコントロールのイベント "

    Private Sub m_TargetControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetControl.Enter

        ' With IsViewConnect off, entering the control does not open the guide; a caller must use
        ' DisplayGuide.
        If m_IsViewConnect = True Then
            '入力コントロールをセンダーとしてガイド表示
            Me.DisplayGuide(Me.m_TargetControl.Text, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' 入力コントロールのフォーカスが外れたのでガイドも消す
    ''' </summary>
    Private Sub m_TargetControl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetControl.Leave
        If Me.m_GuideForm Is Nothing = False Then
            ' Set before DeleteGuide so that the Closed handler, if it runs, does not raise a
            ' second GuideClose.
            Me.m_CloseRaised = True
            Dim SelectData As DataSet = Me.m_GuideForm.GetActiveGuideData
            ' Read before DeleteGuide, which disposes the form and clears m_GuideForm.
            Dim IsHighlightRowKeep As Boolean = Me.m_GuideForm.dgdBook.KeepHighlighted
            Me.DeleteGuide()
            RaiseEvent GuideClose(SelectData, IsHighlightRowKeep)
        End If
    End Sub

    ''' <summary>
    ''' 入力コントロールの入力内容が変更されたので、一致するレコードをピックアップ
    ''' </summary>
    Private Sub m_TargetControl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TargetControl.TextChanged
        ' Skips the update when no guide is open, the guide is hidden, or this control is not the
        ' winning target. OrElse keeps Visible from being read on Nothing.
        If (m_GuideForm Is Nothing OrElse m_GuideForm.Visible = False) Or Not IsExcuteTargetEvent(Me.m_TargetControl) Then
            Return
        End If

        Me.m_GuideForm.ChangeTargetText(Me.m_TargetControl.Text)
    End Sub

    ''' <summary>
    ''' 入力ガイドを↑↓キーでスクロールさせます
    ''' </summary>
    Private Sub m_TargetControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TargetControl.KeyDown
        If (m_GuideForm Is Nothing OrElse m_GuideForm.Visible = False) Or Not IsExcuteTargetEvent(Me.m_TargetControl) Then
            Return
        End If

        ' The key is not marked handled, so the control still receives Up and Down.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            Me.m_GuideForm.MoveSelectRow(e.KeyCode)
        End If
    End Sub

#End Region

#Region " ターゲットSheetのイベント(通常) "

    ''' <summary>
    ''' InputセルのActiveCellがほかのセルに位置を変えたので、ガイドを消す
    ''' </summary>
    ''' <remarks>パラメータ・セル座標指定をかするターゲットの場合は使われなくなった
    ''' 削除しないが、以前の仕様に関わるため・・・
    ''' </remarks>
    Private Sub m_TargetWorkSheet_CellNotify(ByVal sender As Object, ByVal e As CellNotifyEventArgs) Handles m_TargetWorkSheet.CellNotify
        '２度実行される事がある？
        If (m_GuideForm Is Nothing OrElse m_GuideForm.Visible = False) Or Not IsExcuteTargetEvent(Me.m_TargetWorkSheet) Then
            Return
        End If

        ' Only a move onto the configured cell refreshes the guide's search text from that cell;
        ' moves to other cells are ignored here.
        If e.Name = CellNotifyEvents.ActiveCellChanged Then
            If e.Position.Equals(Me.m_TargetWorkSheetPosition) Then
                'IsViewConnect = trueのwhen　使用
                Me.m_GuideForm.ChangeTargetText(Me.m_TargetWorkSheet.ActiveCell.Text)
            End If
        End If


    End Sub

    ''' <summary>
    ''' ガイドを↑↓キーでスクロールさせる
    ''' </summary>
    ''' <remarks>指定したセル以外で↑↓キーが押された時の影響を回避する</remarks>
    Private Sub m_TargetWorkSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TargetWorkSheet.KeyDown

        ' Here the conditions are only that a guide exists and the configured cell is active.
        ' Visibility and the target priority are not checked, unlike the MultiRowSheet handler.
        If (Me.m_GuideForm Is Nothing = False) And Me.m_TargetWorkSheet.ActivePosition.Equals(Me.m_TargetWorkSheetPosition) Then
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                Me.m_GuideForm.MoveSelectRow(e.KeyCode)
                ' Marking the key handled keeps the sheet from moving its active cell, so the
                ' arrow keys move only the guide's selection.
                e.Handled = True
            End If
        End If

    End Sub

#End Region

#Region " ターゲットSheetのイベント(マルチロー) "
  
    ''' <summary>
    ''' InputセルのActiveCellがほかのセルに位置を変えたので、ガイドを消す
    ''' </summary>
    ''' <remarks>パラメータ・セル座標指定をかするターゲットの場合は使われなくなった
    ''' 削除しないが、以前の仕様に関わるため・・・
    ''' </remarks>
    Private Sub m_TargetMRowSheet_CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs) Handles m_TargetMRowSheet.CellNotify
        '２度実行される事がある？
        If (m_GuideForm Is Nothing OrElse m_GuideForm.Visible = False) Or Not IsExcuteTargetEvent(Me.m_TargetMRowSheet) Then
            Return
        End If

        ' Same rule as the Sheet version: the guide's search text follows the configured
        ' MultiRowSheet cell when it becomes active.
        If e.Name = CellNotifyEvents.ActiveCellChanged Then
            If e.Position.Equals(Me.m_TargetMRowSheetPosition) Then
                'IsViewConnect = trueのwhen　使用
                Me.m_GuideForm.ChangeTargetText(Me.m_TargetMRowSheet.ActiveCell.Text)
            End If
        End If


    End Sub

    ''' <summary>
    ''' ガイドを↑↓キーでスクロールさせる
    ''' </summary>
    ''' <remarks>指定したセル以外で↑↓キーが押された時の影響を回避する</remarks>
    Private Sub m_TargetMRowSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TargetMRowSheet.KeyDown
        If (m_GuideForm Is Nothing OrElse m_GuideForm.Visible = False) Or Not IsExcuteTargetEvent(Me.m_TargetMRowSheet) Then
            Return
        End If

        ' The arrow keys are taken over only on the configured cell; elsewhere they keep moving
        ' through the sheet.
        If Me.m_TargetMRowSheet.ActivePosition.Equals(Me.m_TargetMRowSheetPosition) Then
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                Me.m_GuideForm.MoveSelectRow(e.KeyCode)
                e.Handled = True
            End If
        End If

    End Sub

#End Region

#Region "入力ガイドフォームのイベント"

    Private Sub m_GuideForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_GuideForm.Closing
        ' Saves the layout while the form is still alive, since SaveGuideInfo reads its bounds and
        ' grid columns.
        Me.SaveGuideInfo()
    End Sub

    Private Sub m_GuideForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles m_GuideForm.Closed
        ' Cleared here as well, because a guide closed by the user does not pass through
        ' DeleteGuide.
        Me.m_GuideForm = Nothing
        ' A close with no prior GuideClose, such as the window's own close button, is reported as
        ' a cancel with no data.
        If Me.m_CloseRaised = False Then
            RaiseEvent GuideClose(Nothing, False)
        End If
    End Sub

    Private Sub m_GuideForm_OkClose(ByVal GuideData As System.Data.DataSet) Handles m_GuideForm.OkClose
        ' Prevents the Closed handler from raising GuideClose again for this same close.
        Me.m_CloseRaised = True
        ' Read before DeleteGuide. With no data returned, the highlight flag is forced to False.
        Dim IsHighlightRowKeep As Boolean = Me.m_GuideForm.dgdBook.KeepHighlighted
        If GuideData Is Nothing Then
            IsHighlightRowKeep = False
        End If
        '２度コールされる事がある？ これは、↑キーダウンが２度検出されるから？
        Me.DeleteGuide()
        RaiseEvent GuideClose(GuideData, IsHighlightRowKeep)
    End Sub


    Private Sub m_GuideForm_CancelClose() Handles m_GuideForm.CancelClose
        Me.m_CloseRaised = True
        Me.DeleteGuide()
        RaiseEvent GuideClose(Nothing, False)
    End Sub

    ''' <summary>
    ''' Passes the guide's add request to the screen unchanged; registering the new entry is left to
    ''' the AddGuide subscriber.
    ''' </summary>
    Private Sub m_GuideForm_GuideAdd(ByVal AddText As String, ByVal GuideData As System.Data.DataSet) Handles m_GuideForm.GuideAdd
        RaiseEvent AddGuide(AddText, GuideData)
    End Sub

#End Region

#End Region

#Region " ガイドビューデータの取得 "

    Public Function GetGuideViewData() As DataSet
        '３面入力ガイド　自動表示する用
        Dim GuideData As New DataSet
        ' ParentForm must be set; its user context is sent with the view name to FwkGuideLogicGW,
        ' whose data set replaces the empty one created above.
        Dim UserContextData As UserContextData = ParentForm.UserContext
        Dim GuideLogic As New FwkGuideLogicGW
        GuideData = GuideLogic.GetGuideDataSet(UserContextData, Me.GuideViewName) '通信です
        Return GuideData
    End Function

#End Region


#Region "AddGudide等でNarrowCodition判定の為ガイドフォームだけ取得"

    Public Function GetNarrowCondition(ByVal TargetText As String) As DataSet

        ' Builds a throwaway guide form only to compute the narrowing condition. It is assigned to
        ' m_GuideForm only while in use; any guide form held there before is restored afterwards.
        Dim prevGuideForm As JalnorexGuideForm2 = Me.m_GuideForm
        Me.m_GuideForm = New JalnorexGuideForm2(Me, "", "", False)
        Dim retDataSet As DataSet = Me.m_GuideForm.GetNarrowCondition(TargetText)
        If Not Me.myAsyncResult Is Nothing Then
            Me.ParentForm.EndInvoke(Me.myAsyncResult)
        End If
        Me.m_GuideForm.Dispose()
        Me.m_GuideForm = prevGuideForm
        Return retDataSet

    End Function

#End Region

#Region "//ガイド項目追加"
    ''' <summary>
    ''' ガイドを追加します。
    ''' </summary>
    ''' <param name="GuideData">追加するデータを含む入力ガイド表示データセット</param>
    Public Sub AddGuideRow(ByVal GuideData As DataSet)
        ' A guide must currently be shown; with m_GuideForm Nothing this call fails.
        Me.m_GuideForm.AddGuideRow(GuideData)
    End Sub

#End Region

#Region "ガイド項目スクロール"
    ''' <summary>
    ''' PageUp,PageDownキーの動作を提供します。
    ''' </summary>
    ''' <param name="IsFoward">page downの場合true,page upの場合false</param>
    Public Sub PageScroll(ByVal IsFoward As Boolean)
        ' Does nothing when no guide is open. SenderCellClick below works the same way.
        If Not Me.m_GuideForm Is Nothing Then
            Me.m_GuideForm.PageScroll(IsFoward)
        End If
    End Sub

#End Region

#Region "ガイドフォームのスプレッドをアクティベートします。"

    ''' <summary>
    ''' フォームのスプレッドをアクティベートし、activecellの行を選択行とします。
    ''' </summary>
    Protected Sub SenderCellClick()
        If Not Me.m_GuideForm Is Nothing Then
            Me.m_GuideForm.SenderCellClick()
        End If
    End Sub
#End Region

#Region "入力ガイドの位置項目"

    ''' <summary>
    ''' 入力ガイドの位置項目読込
    ''' </summary>
    Private Sub LoadGuideInfo()
        Dim GuidePositionID As String  '入力ガイド位置独自存在する項目
        ' The layout key is GuidePositionID if set, else the target's name, with "_" and the grid
        ' subkey added for sheets. Example: sheet "shtDetail" with subkey "Item" gives
        ' "shtDetail_Item". With no target at all, nothing is loaded.
        If Me.m_GuidePositionID Is Nothing = False Then
            GuidePositionID = Me.m_GuidePositionID
        Else
            If Me.m_TargetControl Is Nothing = False Then
                GuidePositionID = Me.m_TargetControl.Name
            ElseIf Me.m_TargetWorkSheet Is Nothing = False Then
                GuidePositionID = Me.m_TargetWorkSheet.Name
                If Me.m_GridGuidePositionSubkey.Trim <> "" Then
                    GuidePositionID &= "_" & Me.m_GridGuidePositionSubkey
                End If
            ElseIf Me.m_TargetMRowSheet Is Nothing = False Then
                GuidePositionID = Me.m_TargetMRowSheet.Name
                If Me.m_GridGuidePositionSubkey.Trim <> "" Then
                    GuidePositionID &= "_" & Me.m_GridGuidePositionSubkey
                End If
            Else
                Return
            End If
        End If

        ' The lookup is scoped by the parent's FormID and HelpID, so equal control names on
        ' different screens keep separate layouts.
        Dim GuideInfo As GuideInfoData = GuideController.Instance.GetGuideInfo(Me.m_ParentForm.FormID, Me.m_ParentForm.HelpID, GuidePositionID)
        If GuideInfo Is Nothing Then
            '前に保存された項目はない
            Return
        Else
            ' Saved coordinates are relative to the parent form. Example: saved Left 300 with the
            ' parent at X 100 places the guide at screen X 400.
            Me.m_GuideForm.Left = GuideInfo.Left + Me.ParentForm.Location.X
            Me.m_GuideForm.Top = GuideInfo.Top + Me.ParentForm.Location.Y
            Me.m_GuideForm.Width = GuideInfo.Width
            Me.m_GuideForm.Height = GuideInfo.Height

            ' Widths are matched by header caption, not by index, so reordered columns keep their
            ' widths. Saved names with no matching caption are skipped, and every column that
            ' shares a caption gets the width.
            For i As Integer = 0 To GuideInfo.ColumnName.Length - 1
                For j As Integer = 0 To Me.m_GuideForm.dgdGuide.Columns.Count - 1
                    If Me.m_GuideForm.dgdGuide.ColumnHeaders(j).Caption = GuideInfo.ColumnName(i) Then
                        Me.m_GuideForm.dgdGuide.Columns(j).Width = GuideInfo.ColumnWidth(i)
                    End If
                Next j
            Next i


            ' Clamps the restored window into the working area of the monitor nearest the guide,
            ' in case the parent moved or a monitor was removed.
            Dim rect As Rectangle = MonitorController.GetNearestMonitor(Me.m_GuideForm).WorkingArea
            If Me.m_GuideForm.Left < rect.Left Then
                Me.m_GuideForm.Left = rect.Left
            End If

            If Me.m_GuideForm.Top < rect.Top Then
                Me.m_GuideForm.Top = rect.Top
            End If

            ' Example: a working area right edge of 1920 and a guide at Left 1800 with Width 300
            ' ends at 2100, so Left becomes 1620. The left edge is checked first, so a guide wider
            ' than the screen ends up aligned to the right edge.
            If rect.Right < Me.m_GuideForm.Left + Me.m_GuideForm.Width Then
                Me.m_GuideForm.Left = rect.Right - Me.m_GuideForm.Width
            End If

            If rect.Bottom < Me.m_GuideForm.Top + Me.m_GuideForm.Height Then
                Me.m_GuideForm.Top = rect.Bottom - Me.m_GuideForm.Height
            End If

        End If

    End Sub


    ''' <summary>
    ''' 入力ガイドの位置項目保存
    ''' </summary>
    Private Sub SaveGuideInfo()
        Dim GuidePositionID As String  '入力ガイド位置独自存在する項目
        If Me.m_GuidePositionID Is Nothing = False Then
            GuidePositionID = Me.m_GuidePositionID
        Else
            If Me.m_TargetControl Is Nothing = False Then
                GuidePositionID = Me.m_TargetControl.Name
            ElseIf Me.m_TargetWorkSheet Is Nothing = False Then
                GuidePositionID = Me.m_TargetWorkSheet.Name
                If Me.m_GridGuidePositionSubkey.Trim <> "" Then
                    GuidePositionID &= "_" & Me.m_GridGuidePositionSubkey
                End If
            ElseIf Me.m_TargetMRowSheet Is Nothing = False Then
                GuidePositionID = Me.m_TargetMRowSheet.Name
                If Me.m_GridGuidePositionSubkey.Trim <> "" Then
                    GuidePositionID &= "_" & Me.m_GridGuidePositionSubkey
                End If
            Else
                Return
            End If
        End If

        ' The record mirrors what LoadGuideInfo reads back: parent-relative position, size, and a
        ' caption/width pair for every grid column.
        Dim GuideInfo As New GuideInfoData
        GuideInfo.FormID = Me.m_ParentForm.FormID
        GuideInfo.HelpID = Me.m_ParentForm.HelpID
        GuideInfo.Control = GuidePositionID
        ' Stored relative to the parent's location. Example: guide Left 400 with the parent at X
        ' 100 is saved as 300, so the guide follows the screen when it is opened elsewhere.
        GuideInfo.Left = Me.m_GuideForm.Left - Me.ParentForm.Location.X
        GuideInfo.Top = Me.m_GuideForm.Top - Me.ParentForm.Location.Y
        GuideInfo.Width = Me.m_GuideForm.Width
        GuideInfo.Height = Me.m_GuideForm.Height
        ' Both arrays are sized to the column count, so index i of the names always matches index
        ' i of the widths.
        ReDim GuideInfo.ColumnName(Me.m_GuideForm.dgdGuide.Columns.Count - 1)
        ReDim GuideInfo.ColumnWidth(Me.m_GuideForm.dgdGuide.Columns.Count - 1)
        For i As Integer = 0 To Me.m_GuideForm.dgdGuide.Columns.Count - 1
            GuideInfo.ColumnName(i) = Me.m_GuideForm.dgdGuide.ColumnHeaders(i).Caption
            GuideInfo.ColumnWidth(i) = Me.m_GuideForm.dgdGuide.Columns(i).Width
        Next i

        ' Called on Closing, LocationChanged and SizeChanged, so the stored layout tracks every
        ' move and resize, not just the final one.
        GuideController.Instance.SetGuideInfo(GuideInfo)

    End Sub

#End Region

#Region "固定ビューガイドが行なう処理(現在中止中)"

    Private Sub m_ParentForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ParentForm.VisibleChanged
        ' Hiding a modeless parent removes the guide and reports a cancel. Modal dialogs are
        ' excluded. The event is raised even when no guide was open.
        If Me.m_ParentForm.Visible = False Then
            If Me.m_ParentForm.IsModalDialog = False Then
                Me.DeleteGuide()
                RaiseEvent GuideClose(Nothing, False)
            End If
        End If
    End Sub

  
    ''' <summary>
    ''' Every move and resize of the guide is saved at once. This includes the moves LoadGuideInfo
    ''' makes, because m_GuideForm is already assigned then.
    ''' </summary>
    Private Sub m_GuideForm_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GuideForm.LocationChanged
        Me.SaveGuideInfo()
    End Sub

    Private Sub m_GuideForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_GuideForm.SizeChanged
        Me.SaveGuideInfo()
    End Sub

#End Region

#Region " 非同期実行のAsyncResultのオブジェクト破棄 "

    ' GuideFormの非同期実行のAsyncResultのオブジェクト破棄
    ' ※ 親ターゲットコントロールがEnableであるなら、空にする
    Private myAsyncResult As IAsyncResult

    ''' <summary>
    ''' Before the parent closes, waits for a pending asynchronous call, if one is held, so it does
    ''' not finish against a closed form.
    ''' </summary>
    Private Sub m_ParentForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_ParentForm.Closing
        If Not Me.myAsyncResult Is Nothing Then
            Me.ParentForm.EndInvoke(Me.myAsyncResult)
        End If
    End Sub
#End Region

End Class
