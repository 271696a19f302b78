' Keeps a chart inside a panel that stays at a fixed aspect ratio and stays centred as the control
' resizes. It saves the chart as colour and black-and-white EMF files. It turns double-clicks into
' drill-down events, and lets the user add, edit, delete and drag chart labels through a context
' menu and the mouse. The mouse handlers share state: chtControl_MouseDown records the press point
' and the label under it. DoubleClick, the menu Popup and the menu item handlers then act on that
' recorded press, not on the current pointer position. GraphImageCreate temporarily recolours the
' chart for the black-and-white file and then restores the saved chart state.
Imports C1.Win.C1Chart

Public Class JalnorexChart

#Region "メンバー変数・定数"

    ''' <summary>
    ''' Prefix for labels created by the insert menu. mnuLabelInsert_Click parses the number after
    ''' it to choose the next free name, such as AdditionLabel3.
    ''' </summary>
    Private Const defaultLabelName As String = "AdditionLabel"

    '================================
    '以下のメンバー変数は、フレームワーク利用機能間で共有する
    '================================
    ' グラフファイルパス
    Private m_GraphImagePath As String
    ''' <summary>
    ''' Both image paths are set only inside GraphImageCreate, and each stays Nothing until that
    ''' mode has run once.
    ''' </summary>
    Private m_GraphImagePath_Monochrome As String

    '================================
    ' グラフコントロールのリサイズを行うか否かのフラグ
    Private m_IsChartSizeChange As Boolean = True
    ' グラフコントロールのロケーションを変更するか否かのフラグ
    Private m_IsChartLocationChange As Boolean = True

    ''' <summary>
    ''' Width and height of the reference size. GraphSizeSet keeps the panel at this ratio, and
    ''' GraphImageCreate saves every image at exactly this pixel size, whatever the size on screen.
    ''' Both values are integer divisors in GraphSizeSet, so neither may be zero.
    ''' </summary>
    Private m_DefaultPnlChartParent_W As Integer = 960
    Private m_DefaultPnlChartParent_H As Integer = 600

    'コンテキストメニューを使用するか否かのフラグ
    Private m_UseContextMenu As Boolean = True

    '右クリックメニュー
    Private WithEvents myContextMenu As ContextMenu

    Private WithEvents mnuLabelInsert As MenuItem   'ラベル挿入メニュー
    Private WithEvents mnuLabelCorrect As MenuItem  'ラベル訂正メニュー
    Private WithEvents mnuLabelDelete As MenuItem   'ラベル削除メニュー
    ''' <summary>
    ''' Overwritten on every mouse press and read later by DoubleClick, the menu Popup and the
    ''' insert menu, so those all act on the last press point.
    ''' </summary>
    Private clickGraphX As Integer  'メニュークリックされた時のグラフのX座標
    Private clickGraphY As Integer  'メニュークリックされた時のグラフのY座標
    ''' <summary>
    ''' Cleared by the menu Popup once it has used it, so a menu opened without a fresh right press
    ''' gets every item disabled.
    ''' </summary>
    Private isRightButton As Boolean    '右クリックされたか否かフラグ
    ''' <summary>
    ''' Set by a left press on a label and cleared by a left release; while it is true, every mouse
    ''' move rebuilds the label at the pointer.
    ''' </summary>
    Private isDragging As Boolean   'ラベルDrag&Dropをできるようにする為のフラグ
    ''' <summary>
    ''' Pixel offset of the pointer from the label's attach point, so a drag keeps that gap instead
    ''' of snapping the label onto the pointer.
    ''' </summary>
    Private diffPoint As Point  'Drag&Drop時のマウスが動いた場所を記録する
    ''' <summary>
    ''' Empty when the last press was not on a visible label. The correct and delete handlers look
    ''' the label up by this name.
    ''' </summary>
    Private labelName As String     'ドラックされたラベルの名前を記録する
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' MouseDown is attached here with AddHandler; the other chart events are attached through
    ''' Handles clauses.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler chtControl.MouseDown, AddressOf chtControl_MouseDown
    End Sub
#End Region '"コンストラクタ"

#Region "コンテキストメニューの定数"
    ''' <summary>
    ''' Indexes of the three items in the order ContextMenuCreate adds them, so that add order must
    ''' stay in step with this enum.
    ''' </summary>
    Private Enum ContextIndex
        LabelInsert
        LabelCorrect
        LabelDelete
    End Enum
#End Region '"コンテキストメニューの定数"

#Region "イベント定義"
    ''' <summary>
    ''' Raised by a double-click in the plot area, with the series index, point index and third
    ''' index that CoordToDataIndex returns for group 0.
    ''' </summary>
    Public Event DrillDown(ByVal s As Integer, ByVal p As Integer, ByVal d As Integer)
    ''' <summary>
    ''' Carries the data point of the X-axis value label that was double-clicked, taken from group 0
    ''' or group 1.
    ''' </summary>
    Public Event LabelDrillDown(ByVal point As PointF)
#End Region '"イベント定義"

#Region "プロパティ定義"
    ''' <summary>
    ''' Hidden from the designer and not serialized; it holds the path of the last colour image
    ''' saved by GraphImageCreate.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.DefaultValue("")>
    Public ReadOnly Property GraphImagePath() As String
        Get
            Return Me.m_GraphImagePath
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.DefaultValue("")>
    Public ReadOnly Property GraphImagePath_Monochrome() As String
        Get
            Return Me.m_GraphImagePath_Monochrome
        End Get
    End Property

    <System.ComponentModel.Category("Jalnorex")>
    <System.ComponentModel.Description("グラフコントロールを自動でリサイズする場合 True 、リサイズしない場合は False を設定する。")>
    <System.ComponentModel.DefaultValue(True)>
    Public Property IsChartSizeChange() As Boolean
        Get
            Return Me.m_IsChartSizeChange
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsChartSizeChange = value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex")>
    <System.ComponentModel.Description("グラフコントロールのロケーションを自動で変更する場合 True 、変更しない場合は False を設定する。")>
    <System.ComponentModel.DefaultValue(True)>
    Public Property IsChartLocationChange() As Boolean
        Get
            Return Me.m_IsChartLocationChange
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsChartLocationChange = value
        End Set
    End Property
    ''' <summary>
    ''' At run time, a new value re-applies the panel size and centring at once, subject to the two
    ''' flags; at design time the value is only stored.
    ''' </summary>
    <System.ComponentModel.Category("Jalnorex")>
    <System.ComponentModel.Description("グラフコントロールのデフォルトの幅を設定・取得します。" & vbNewLine & "ここで指定した値は、イメージを作成する際にイメージのサイズとしても使用されます。")>
    <System.ComponentModel.DefaultValue(960)>
    Public Property DefaultPnlChartParent_W() As Integer
        Get
            Return Me.m_DefaultPnlChartParent_W
        End Get
        Set(ByVal value As Integer)
            Me.m_DefaultPnlChartParent_W = value
            If Me.DesignMode = False Then
                If Me.IsChartSizeChange Then
                    GraphSizeSet()
                End If
                If Me.IsChartLocationChange Then
                    GraphLocationSet()
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex")>
    <System.ComponentModel.Description("グラフコントロールのデフォルトの高さを設定・取得します。" & vbNewLine & "ここで指定した値は、イメージを作成する際にイメージのサイズとしても使用されます。")>
    <System.ComponentModel.DefaultValue(600)>
    Public Property DefaultPnlChartParent_H() As Integer
        Get
            Return Me.m_DefaultPnlChartParent_H
        End Get
        Set(ByVal value As Integer)
            Me.m_DefaultPnlChartParent_H = value
            If Me.DesignMode = False Then
                If Me.IsChartSizeChange Then
                    GraphSizeSet()
                End If
                If Me.IsChartLocationChange Then
                    GraphLocationSet()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only shows or hides the three items each time the menu pops up; the menu itself stays
    ''' attached to the control.
    ''' </summary>
    <System.ComponentModel.Category("Jalnorex")>
    <System.ComponentModel.Description("コンテキストメニューを使用する・しないの設定。True：使用する。False：使用しない。デフォルトはTrue")>
    <System.ComponentModel.DefaultValue(True)>
    Public Property UseContextMenu() As Boolean
        Get
            Return m_UseContextMenu
        End Get
        Set(ByVal value As Boolean)
            m_UseContextMenu = value
        End Set
    End Property

    ''' <summary>
    ''' Passed directly as the ChartGroups index in SeriesSetting, so Group0 means index 0 and
    ''' Group1 means index 1.
    ''' </summary>
    Public Enum GroupNumber
        Group0
        Group1
    End Enum
#End Region '"プロパティ定義"

#Region "コンテキストメニュー生成"

    ''' <summary>コンテキストメニュー生成処理です。</summary>
    Private Sub ContextMenuCreate()
        '右クリックメニューの生成
        myContextMenu = New ContextMenu()
        ' Items are added in ContextIndex order and start disabled. myContextMenu_Popup enables
        ' them according to where the last right press landed.
        mnuLabelInsert = New System.Windows.Forms.MenuItem("ラベル追加")
        mnuLabelCorrect = New System.Windows.Forms.MenuItem("ラベル訂正")
        mnuLabelDelete = New System.Windows.Forms.MenuItem("ラベル削除")

        '右クリックメニューに項目を追加
        myContextMenu.MenuItems.Add(mnuLabelInsert)
        myContextMenu.MenuItems.Add(mnuLabelCorrect)
        myContextMenu.MenuItems.Add(mnuLabelDelete)

        'メニューは最初disableにしておく
        myContextMenu.MenuItems(0).Enabled = False
        myContextMenu.MenuItems(1).Enabled = False
        myContextMenu.MenuItems(2).Enabled = False

        ' Attaches the menu to the whole user control. Only Load calls this method, and only
        ' outside design mode.
        Me.ContextMenu = myContextMenu
    End Sub
#End Region '"コンテキストメニュー生成"

#Region "グラフコントロールのサイズ設定"
    ''' <summary>
    ''' Fits the panel inside the control at the reference ratio: it takes the full height and
    ''' derives the width, and if that is too wide, takes the full width and derives the height.
    ''' With a 960x600 reference, an 800x400 control gives 640x400, and an 800x600 control gives 960
    ''' &gt; 800, so the panel becomes 800x500.
    ''' </summary>
    Private Sub GraphSizeSet()
        ' Leaves the panel unchanged while the control or the panel has no positive size, as can
        ' happen while minimised or during construction.
        If Me.Height <= 0 Or pnlChartParent.Height <= 0 _
        Or Me.Width <= 0 Or pnlChartParent.Width <= 0 Then
            Exit Sub
        End If

        Dim hh As Integer = Me.Height
        Dim ww As Integer = hh * Me.DefaultPnlChartParent_W \ Me.DefaultPnlChartParent_H
        If ww > Me.Width Then
            ww = Me.Width
            hh = ww * Me.DefaultPnlChartParent_H \ Me.DefaultPnlChartParent_W
        End If

        pnlChartParent.Height = hh
        pnlChartParent.Width = ww
    End Sub

#End Region

#Region "グラフコントロールのロケーション設定"
    ''' <summary>
    ''' Centres the panel on each axis where it fits. On an axis where the panel is larger than the
    ''' control, the old offset stays. Example: control 800x600 and panel 800x500 give Top = 300 -
    ''' 250 = 50 and Left = 0.
    ''' </summary>
    Private Sub GraphLocationSet()
        If Me.Height = 0 Or pnlChartParent.Height = 0 _
        Or Me.Width = 0 Or pnlChartParent.Width = 0 Then
            Exit Sub
        End If
        If pnlChartParent.Height <= Me.Height Then
            pnlChartParent.Top = (Me.Height \ 2) - (pnlChartParent.Height \ 2)
        End If
        If pnlChartParent.Width <= Me.Width Then
            pnlChartParent.Left = (Me.Width \ 2) - (pnlChartParent.Width \ 2)
        End If
    End Sub
#End Region '"グラフコントロールのロケーション設定"

#Region "軸設定メソッド"
    ''' <summary>
    ''' Colours the axis text and both grid levels on the X and Y axes only; any other axis keeps
    ''' its colours.
    ''' </summary>
    Public Sub AxisSetting(ByVal Value As System.Drawing.Color)
        Me.chtControl.ChartArea.AxisX.ForeColor = Value
        Me.chtControl.ChartArea.AxisX.GridMajor.Color = Value
        Me.chtControl.ChartArea.AxisX.GridMinor.Color = Value
        Me.chtControl.ChartArea.AxisY.ForeColor = Value
        Me.chtControl.ChartArea.AxisY.GridMajor.Color = Value
        Me.chtControl.ChartArea.AxisY.GridMinor.Color = Value
    End Sub
#End Region '"軸設定メソッド"

#Region "軸ラベル設定メソッド"
    ''' <summary>
    ''' Recolours only the value labels that exist at call time; labels added afterwards keep their
    ''' own colour.
    ''' </summary>
    Public Sub AxisLabelSetting(ByVal Value As System.Drawing.Color)
        Dim VL As ValueLabel

        For Each VL In Me.chtControl.ChartArea.AxisX.ValueLabels
            VL.Color = Value
        Next
        For Each VL In Me.chtControl.ChartArea.AxisY.ValueLabels
            VL.Color = Value
        Next
    End Sub
#End Region '"軸ラベル設定メソッド"

#Region "系列設定メソッド"
    ''' <summary>
    ''' 系列の色を設定する
    ''' </summary>
    ''' <param name="myColors">色情報が入ったArrayListオブジェクト</param>
    Public Sub SeriesSetting(ByVal myColors As ArrayList, Optional ByVal GroupNumber As JalnorexChart.GroupNumber = JalnorexChart.GroupNumber.Group0)
        ' Colour i goes to series i of the chosen group. Extra colours end the loop once the
        ' series run out, and series beyond the colour count are left untouched. Each item must be
        ' a Color, because CType converts it.
        Dim i As Integer        '繰り返し用変数
        Dim myGroup As ChartGroup
        For i = 0 To myColors.Count - 1
            If Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Count - 1 < i Then Exit Sub
            myGroup = Me.chtControl.ChartGroups(GroupNumber)
            ' Fill-type charts get a white-to-colour fill with a white outline. Line and symbol
            ' charts get the colour on the line and symbol with a black symbol outline. Any other
            ' chart type is skipped.
            If myGroup.ChartType = Chart2DTypeEnum.Bar Or _
            myGroup.ChartType = Chart2DTypeEnum.Pie Or _
            myGroup.ChartType = Chart2DTypeEnum.Area Or _
            myGroup.ChartType = Chart2DTypeEnum.Histogram Or _
            myGroup.ChartType = Chart2DTypeEnum.Gantt Then
                Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Item(i).FillStyle.Color1 = Color.White
                Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Item(i).FillStyle.Color2 = CType(myColors.Item(i), Color)
                Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Item(i).LineStyle.Color = Color.White
            ElseIf myGroup.ChartType = Chart2DTypeEnum.Radar Or _
                   myGroup.ChartType = Chart2DTypeEnum.Polar Or _
                   myGroup.ChartType = Chart2DTypeEnum.XYPlot Or _
                   myGroup.ChartType = Chart2DTypeEnum.[Step] Or _
                   myGroup.ChartType = Chart2DTypeEnum.Candle Or _
                   myGroup.ChartType = Chart2DTypeEnum.HiLo Or _
                   myGroup.ChartType = Chart2DTypeEnum.HiLoOpenClose Or _
                   myGroup.ChartType = Chart2DTypeEnum.Bubble Then
                Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Item(i).LineStyle.Color = CType(myColors.Item(i), Color)
                Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Item(i).SymbolStyle.Color = CType(myColors.Item(i), Color)
                Me.chtControl.ChartGroups(GroupNumber).ChartData.SeriesList.Item(i).SymbolStyle.OutlineColor = Color.Black
            End If
            myGroup = Nothing
        Next
    End Sub
#End Region '"系列設定メソッド"

#Region "2色刷設定メソッド"
    ''' <summary>
    ''' Recolours the chart in place to white, black and light grey, and drops the background,
    ''' header and footer images. It changes the live chart, so GraphImageCreate snapshots the chart
    ''' first and restores it afterwards.
    ''' </summary>
    Private Sub SetShiroKuroPrint()
        Dim myChartDataSeries As ChartDataSeries
        Dim myChartGroup As ChartGroup
        Dim myPointStyle As PointStyle
        Dim myTrendLine As TrendLine

        With Me.chtControl
            .BackgroundImage = Nothing
            .Style.BackColor = Color.White
            .Style.BackColor2 = Color.Black
            .Style.ForeColor = Color.Black

            .Legend.Style.BackColor = Color.White
            .Legend.Style.BackColor2 = Color.Black
            .Legend.Style.ForeColor = Color.Black

            .Header.Image = Nothing
            .Header.Style.BackColor = Color.White
            .Header.Style.BackColor2 = Color.Black
            .Header.Style.ForeColor = Color.Black

            .Footer.Image = Nothing
            .Footer.Style.BackColor = Color.White
            .Footer.Style.BackColor2 = Color.Black
            .Footer.Style.ForeColor = Color.Black

            .ChartLabels.DefaultLabelStyle.BackColor = Color.White
            .ChartLabels.DefaultLabelStyle.BackColor2 = Color.Black
            .ChartLabels.DefaultLabelStyle.ForeColor = Color.Black

            For Each myChartGroup In .ChartGroups.ChartGroupsCollection
                For Each myPointStyle In myChartGroup.ChartData.PointStylesList
                    myPointStyle.FillStyle.Image = Nothing
                    myPointStyle.FillStyle.Color1 = Color.Black
                    myPointStyle.FillStyle.Color2 = Color.Black
                Next
                For Each myChartDataSeries In myChartGroup.ChartData.SeriesList
                    ' A series whose first fill colour is white or transparent counts as
                    ' see-through. The check compares Color.Name, so a white built from ARGB
                    ' values, whose name is its hex code, does not match.
                    Dim fcolor_Transparent As Boolean = False

                    If myChartDataSeries.FillStyle.Color1.Name = Color.White.Name Or _
                       myChartDataSeries.FillStyle.Color1.Name = Color.Transparent.Name Then
                        fcolor_Transparent = True
                    Else
                        fcolor_Transparent = False
                    End If

                    'データラベル
                    myChartDataSeries.DataLabel.Style.BackColor = Color.Transparent
                    ' Data labels get white text on a transparent background with no border.
                    myChartDataSeries.DataLabel.Style.BackColor2 = Color.Transparent
                    myChartDataSeries.DataLabel.Style.ForeColor = Color.White
                    myChartDataSeries.DataLabel.Style.Border.BorderStyle = BorderStyleEnum.Empty

                    myChartDataSeries.FillStyle.Color1 = Color.White
                    myChartDataSeries.FillStyle.Color2 = Color.Black
                    myChartDataSeries.SymbolStyle.Color = Color.White
                    myChartDataSeries.SymbolStyle.OutlineColor = Color.Black

                    ' For fill-type groups: an unhatched or solid see-through series keeps the
                    ' white-to-black fill with a white line. Any other unhatched or solid series
                    ' becomes solid black with a black line. Hatched series get a white line.
                    If myChartGroup.ChartType = Chart2DTypeEnum.Bar Or _
                    myChartGroup.ChartType = Chart2DTypeEnum.Pie Or _
                    myChartGroup.ChartType = Chart2DTypeEnum.Area Or _
                    myChartGroup.ChartType = Chart2DTypeEnum.Histogram Or _
                    myChartGroup.ChartType = Chart2DTypeEnum.Gantt Then
                        'スタック棒の場合にはラインの色は関係なくなる
                        If myChartDataSeries.FillStyle.HatchStyle = HatchStyleEnum.None OrElse _
                        myChartDataSeries.FillStyle.FillType = FillTypeEnum.Solid Then
                            ' The fill has just been set to white-to-black above, so only
                            ' non-see-through series are turned fully black here.
                            If fcolor_Transparent Then
                                myChartDataSeries.LineStyle.Color = Color.White
                            Else
                                myChartDataSeries.LineStyle.Color = Color.Black
                                myChartDataSeries.FillStyle.Color1 = Color.Black
                            End If
                        Else
                            myChartDataSeries.LineStyle.Color = Color.White
                        End If
                    ElseIf myChartGroup.ChartType = Chart2DTypeEnum.Radar Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.Polar Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.XYPlot Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.[Step] Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.Candle Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.HiLo Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.HiLoOpenClose Or _
                           myChartGroup.ChartType = Chart2DTypeEnum.Bubble Then
                        myChartDataSeries.LineStyle.Color = Color.Black
                    End If
                Next
                For Each myTrendLine In myChartGroup.ChartData.TrendsList
                    myTrendLine.LineStyle.Color = Color.Black
                Next
            Next

            Dim myAxis As Axis
            Dim myValueLabel As ValueLabel
            ' Every axis, not only X and Y, gets black text, light grey grids and black value
            ' labels on a transparent background.
            For Each myAxis In .ChartArea.Axes
                myAxis.ForeColor = Color.Black
                myAxis.GridMajor.Color = Color.LightGray
                myAxis.GridMinor.Color = Color.LightGray
                For Each myValueLabel In myAxis.ValueLabels
                    myValueLabel.BackColor = Color.Transparent
                    myValueLabel.Color = Color.Black
                Next
            Next

            Dim myAlarmZone As AlarmZone
            ' Alarm zones become white with black text.
            For Each myAlarmZone In .ChartArea.PlotArea.AlarmZones
                myAlarmZone.BackColor = Color.White
                myAlarmZone.ForeColor = Color.Black
            Next

            .ChartArea.PlotArea.BackColor = Color.White
            .ChartArea.PlotArea.BackColor2 = Color.Black
            .ChartArea.PlotArea.ForeColor = Color.Black
            .ChartArea.Style.BackColor = Color.White
            .ChartArea.Style.BackColor2 = Color.Black
            .ChartArea.Style.ForeColor = Color.Black
            .ChartArea.Style.Border.Color = Color.Black
        End With
    End Sub
#End Region '"2色刷設定メソッド"

#Region "グラフイメージ生成メソッド"
    ''' <summary>
    ''' Ensures the working folder under the user's application-data folder exists, then saves a
    ''' colour image and a black-and-white image under two separate unused GUID file names. Both
    ''' paths can then be read from the properties; this method deletes no files.
    ''' </summary>
    Public Sub GraphImageCreate()
        Dim folderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Temp\Work\"
        Dim FilePath As String

        '一時使用ディレクトリがない場合は作成
        If Not System.IO.Directory.Exists(folderPath) Then
            System.IO.Directory.CreateDirectory(folderPath)
        End If

        ' Draws new GUID names until one is not already present in the folder.
        Do
            FilePath = folderPath & Guid.NewGuid.ToString & ".emf"
        Loop While System.IO.File.Exists(FilePath) = True

        ' The colour image is saved first, while the chart still has its own colours.
        Me.GraphImageCreate(FilePath)

        Do
            FilePath = folderPath & Guid.NewGuid.ToString & ".emf"
        Loop While System.IO.File.Exists(FilePath) = True

        Me.GraphImageCreate(FilePath, False)

    End Sub

    ''' <summary>
    ''' In colour mode, the chart is saved as EMF at the reference size. In black-and-white mode,
    ''' the chart is kept as an XML string and the background image as a reference, recoloured,
    ''' saved, and then both are restored. The path property is assigned before the save, so it is
    ''' set even if the save throws.
    ''' </summary>
    Public Sub GraphImageCreate(ByVal FilePath As String, Optional ByVal IsColor As Boolean = True)
        Me.SuspendLayout()
        Dim keep_BackgroundImage As Image
        Dim keep_ChartXMLString As String
        If IsColor = True Then
            m_GraphImagePath = FilePath

            Me.chtControl.SaveImage(FilePath, System.Drawing.Imaging.ImageFormat.Emf, New Size(Me.DefaultPnlChartParent_W, Me.DefaultPnlChartParent_H))
        Else
            ' This snapshot is what lets SetShiroKuroPrint recolour freely; without the reload,
            ' the live chart would stay black and white.
            keep_ChartXMLString = Me.chtControl.SaveChartToString()
            keep_BackgroundImage = Me.chtControl.BackgroundImage

            m_GraphImagePath_Monochrome = FilePath

            Call SetShiroKuroPrint()

            Me.chtControl.SaveImage(FilePath, System.Drawing.Imaging.ImageFormat.Emf, New Size(Me.DefaultPnlChartParent_W, Me.DefaultPnlChartParent_H))

            Me.chtControl.LoadChartFromString(keep_ChartXMLString)
            ' SetShiroKuroPrint sets BackgroundImage to Nothing, so the kept reference is assigned
            ' back after the XML reload.
            Me.chtControl.BackgroundImage = keep_BackgroundImage
        End If
        Me.ResumeLayout()
    End Sub

#End Region

#Region "イベント処理"

#Region " Private メンバー イベント "

#Region " 本体 イベント "

#Region "JalnorexChart_Load"
    ''' <summary>
    ''' Builds the context menu only at run time, so the designer never gets one.
    ''' </summary>
    Private Sub JalnorexChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'デザイン時は処理を行わない
        If Me.DesignMode = True Then Exit Sub

        ContextMenuCreate()

    End Sub

#End Region

#Region "chtControl_DoubleClick"
    Private Sub chtControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles chtControl.DoubleClick
        'ドリルダウンの処理
        'ドリルダウンオブジェクトのアップの時にはここには入ってこない
        Dim regionChart As ChartRegionEnum = Me.chtControl.ChartRegionFromCoord(Me.clickGraphX, Me.clickGraphY)

        ' Uses the point recorded by the last MouseDown. A hit in the plot area, chart area or a
        ' label is mapped to a data index of group 0, with the Y coordinate as focus.
        If regionChart = ChartRegionEnum.PlotArea _
        Or regionChart = ChartRegionEnum.ChartArea _
        Or regionChart = ChartRegionEnum.ChartLabel Then

            Dim iGroup0 As Integer = -1     '系列
            Dim iGroup1 As Integer = -1     'ポイント
            Dim iGroup2 As Integer = -1     'レイヤー
            ' Stays 0 except for Area, Polar, Radar, Step and XYPlot groups, where it is 5. So
            ' DrillDown fires for a third index of 0 to 5 on those types and only for 0 on the
            ' others, such as Bar.
            Dim Layer_10 As Integer = 0     'レイヤーの上限

            Dim ChartGroup0 As ChartGroup = Me.chtControl.ChartGroups(0)
            Dim ChartGroup1 As ChartGroup = Me.chtControl.ChartGroups(1)
            If ChartGroup0.CoordToDataIndex(Me.clickGraphX, Me.clickGraphY, CoordinateFocusEnum.YCoord, iGroup0, iGroup1, iGroup2) = True Then
                If Me.chtControl.ChartGroups.Group0.ChartType = Chart2DTypeEnum.Area Or _
                Me.chtControl.ChartGroups.Group0.ChartType = Chart2DTypeEnum.Polar Or _
                Me.chtControl.ChartGroups.Group0.ChartType = Chart2DTypeEnum.Radar Or _
                Me.chtControl.ChartGroups.Group0.ChartType = Chart2DTypeEnum.[Step] Or _
                Me.chtControl.ChartGroups.Group0.ChartType = Chart2DTypeEnum.XYPlot Then
                    Layer_10 = 5    'ドリルダウンは最多6階層
                End If
                ' Both series and point must have been found; the defaults of -1 mean that
                ' CoordToDataIndex left them unset.
                If iGroup0 >= 0 And iGroup1 >= 0 And iGroup2 <= Layer_10 Then
                    RaiseEvent DrillDown(iGroup0, iGroup1, iGroup2)
                End If
            End If

        ElseIf regionChart = ChartRegionEnum.AxisX Then
            'Axis.ValueLables上での描画
            Dim iGroup0_P As Integer = -1     '系列
            ' On the X axis, both groups are tried with the X coordinate as focus, so a value
            ' label can belong to either group's points.
            Dim iGroup1_P As Integer = -1     'ポイント
            Dim iGroup2_P As Integer = -1     'レイヤー
            Dim iGroup0_E As Integer = -1     '系列
            Dim iGroup1_E As Integer = -1     'ポイント
            Dim iGroup2_E As Integer = -1     'レイヤー
            Dim Layer_10 As Integer = 0     'レイヤーの上限

            Dim ChartGroup0 As ChartGroup = Me.chtControl.ChartGroups(0)
            Dim ChartGroup1 As ChartGroup = Me.chtControl.ChartGroups(1)
            ' Group 0 wins when its third index is set and is not larger than group 1's. Otherwise
            ' group 1 is used if its index is set. Example: P = 0 and E = -1 picks group 0; P = 1
            ' and E = 0 picks group 1.
            If (ChartGroup0.CoordToDataIndex(Me.clickGraphX, Me.clickGraphY, CoordinateFocusEnum.XCoord, iGroup0_P, iGroup1_P, iGroup2_P) = True _
            Or ChartGroup1.CoordToDataIndex(Me.clickGraphX, Me.clickGraphY, CoordinateFocusEnum.XCoord, iGroup0_E, iGroup1_E, iGroup2_E) = True) Then

                '等しい場合は親優先
                '親が取れなければEに任せる
                If (iGroup2_P <= iGroup2_E OrElse iGroup2_E = -1) AndAlso iGroup2_P <> -1 Then
                    Dim category As Integer = 0
                    Dim Layer_n As Integer = iGroup2_P
                    ' The value label is looked up by this point's X value, so the point must have
                    ' a value label on the X axis.
                    Dim ThisPoint As PointF = Me.chtControl.ChartGroups.Group0.ChartData.SeriesList(iGroup0_P).PointData(iGroup1_P)

                    '枠からはずれていなければ
                    Dim ValueLabel As ValueLabel = Me.chtControl.ChartArea.AxisX.ValueLabels.Item(ThisPoint.X)
                    ' Fires only for a third index of 0 and only when the press lies strictly
                    ' inside the value label's rectangle; a press on its edge does nothing.
                    If Layer_n = 0 Then
                        '範囲を越えていたら
                        If ValueLabel.Rectangle.Left < Me.clickGraphX AndAlso Me.clickGraphX < ValueLabel.Rectangle.Right AndAlso _
                           ValueLabel.Rectangle.Top < Me.clickGraphY AndAlso Me.clickGraphY < ValueLabel.Rectangle.Bottom Then
                            ' category is 0 in this branch, so only the first case runs.
                            Select Case category
                                Case 0
                                    RaiseEvent LabelDrillDown(ThisPoint)
                                Case 1

                                Case Else

                            End Select
                        End If
                    End If
                ElseIf iGroup2_E <> -1 Then
                    ' category is 1 here, so the event is raised through the second case with the
                    ' group 1 point.
                    Dim category As Integer = 1
                    Dim Layer_n As Integer = iGroup2_E
                    Dim ThisPoint As PointF = Me.chtControl.ChartGroups.Group1.ChartData.SeriesList(iGroup0_E).PointData(iGroup1_E)

                    '枠からはずれていなければ
                    Dim ValueLabel As ValueLabel = Me.chtControl.ChartArea.AxisX.ValueLabels.Item(ThisPoint.X)
                    If Layer_n = 0 Then
                        '範囲を越えていたら
                        If ValueLabel.Rectangle.Left < Me.clickGraphX AndAlso Me.clickGraphX < ValueLabel.Rectangle.Right AndAlso _
                           ValueLabel.Rectangle.Top < Me.clickGraphY AndAlso Me.clickGraphY < ValueLabel.Rectangle.Bottom Then
                            Select Case category
                                Case 0
                                    RaiseEvent LabelDrillDown(ThisPoint)
                                Case 1
                                    RaiseEvent LabelDrillDown(ThisPoint)
                                Case Else

                            End Select
                        End If
                    End If
                End If
            End If
        End If

    End Sub
#End Region

#Region "chtControl_MouseDown"
    ''' <summary>
    ''' Keeps the point for the double-click drill-down and the context menu, and the name of the
    ''' chart label under it for the label menu. The left button on a label starts dragging it;
    ''' diffPoint is the offset of the pointer from the label's attach point.
    ''' </summary>
    Private Sub chtControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.clickGraphX = e.X
        Me.clickGraphY = e.Y
        Me.isRightButton = (e.Button = Windows.Forms.MouseButtons.Right)
        Me.labelName = String.Empty
        ' In any other region, labelName stays empty, so the menu Popup and the label menu items
        ' see no label.
        If Me.chtControl.ChartRegionFromCoord(e.X, e.Y) <> ChartRegionEnum.ChartLabel Then Exit Sub
        For Each myLabel As C1.Win.C1Chart.Label In Me.chtControl.ChartLabels.LabelsCollection
            ' The first visible label whose rectangle contains the press wins; hidden labels are
            ' skipped.
            If myLabel.Visible AndAlso myLabel.Rectangle.Contains(e.X, e.Y) Then
                Me.labelName = myLabel.Name
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Dim x As Integer
                    Dim y As Integer
                    ' Converts the label's attach data coordinates to pixels through group 0, so
                    ' the offset matches the way MouseMove converts back.
                    Me.chtControl.ChartGroups(0).DataCoordToCoord(CSng(myLabel.AttachMethodData.X), CSng(myLabel.AttachMethodData.Y), x, y)
                    Me.diffPoint = New Point(e.X - x, e.Y - y)
                    Me.isDragging = True
                End If
                Exit For
            End If
        Next
    End Sub
#End Region

#Region "chtControl_MouseMove"
    Private Sub chtControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtControl.MouseMove

        ' On each move while dragging, the label named labelName is removed and a new one with the
        ' same name and text is created at the pointer minus diffPoint. Style not set below comes
        ' from what AddNewLabel gives.
        If isDragging Then                      'ドラック中なら
            ' The text is read before the remove, because the name no longer finds the label once
            ' it has been removed.
            Dim labeltext As String = Me.chtControl.ChartLabels.Item(labelName).Text    'ラベル内容を記録する
            Me.chtControl.ChartLabels.LabelsCollection.Remove(Me.chtControl.ChartLabels.Item(labelName))    '一旦ラベルを消す
            Dim myLabelInser As C1.Win.C1Chart.Label = Me.chtControl.ChartLabels.Item(labelName)
            ' The new label takes the old name, so MouseUp, the menu handlers and the next move
            ' still find it by labelName.
            myLabelInser = Me.chtControl.ChartLabels.LabelsCollection.AddNewLabel   '新しいラベルを作る
            myLabelInser.Name = labelName       'ラベル名設定
            myLabelInser.Style.BackColor = Color.Transparent    'ラベル背景設定
            Dim Xmin As Single = Me.chtControl.ChartArea.AxisX.Min  'X軸最小値
            Dim Xmax As Single = Me.chtControl.ChartArea.AxisX.Max  'X軸最大値
            Dim Ymin As Single = Me.chtControl.ChartArea.AxisY.Min  'Y軸最小値
            Dim Ymax As Single = Me.chtControl.ChartArea.AxisY.Max  'Y軸最大値
            Dim myGroup As ChartGroup = Me.chtControl.ChartGroups(0)    'グループ設定
            Dim x_data As Single    'x軸データ
            Dim y_data As Single    '　y軸データ
            ' Converts through group 0 and clamps the result to the axis ranges. Example: X from 0
            ' to 10 and a pointer at 12.3 gives 10, so the label cannot leave the plot.
            If myGroup.CoordToDataCoord(e.X - Me.diffPoint.X, e.Y - Me.diffPoint.Y, x_data, y_data) Then    'マウスの現在座標からx,y地を割り出す
                If x_data < Xmin Then x_data = Xmin
                If y_data < Ymin Then y_data = Ymin
                If Xmax < x_data Then x_data = Xmax
                If Ymax < y_data Then y_data = Ymax
                myLabelInser.AttachMethod = AttachMethodEnum.DataCoordinate '座標の場所設定
                myLabelInser.AttachMethodData.X = x_data        'x設定
                myLabelInser.AttachMethodData.Y = y_data        'y設定
            End If
            myLabelInser.AttachMethodData.GroupIndex = 0            'グループ設定
            myLabelInser.Text = labeltext                           'ラベル内容設定
            myLabelInser.Style.VerticalAlignment = AlignVertEnum.Center  '垂直設定
            myLabelInser.Style.HorizontalAlignment = AlignHorzEnum.Near  '水平設定
            ' Keeps the size, style and unit of the new label's font but sets a fixed face, the
            ' same one the insert menu uses.
            myLabelInser.Style.Font = New System.Drawing.Font("ＭＳ 明朝", myLabelInser.Style.Font.Size, myLabelInser.Style.Font.Style, myLabelInser.Style.Font.Unit) 'ラベルフォント設定
            ' The dashed border marks the label as being dragged; MouseUp takes it away.
            myLabelInser.Style.Border.BorderStyle = BorderStyleEnum.Dashed  '枠線破線
            myLabelInser.Visible = True     '見える設定
            Me.chtControl.Refresh()         '更新処理
        End If
    End Sub
#End Region

#Region "chtControl_MouseUp"
    Private Sub chtControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chtControl.MouseUp

        ' Only a left release ends a drag, so a right release during a drag leaves isDragging set.
        If e.Button = Windows.Forms.MouseButtons.Left And Me.isDragging = True Then
            Me.isDragging = False
            ' labelName is cleared after a drag, so the menu handlers need a fresh press on a
            ' label before they can act.
            If labelName.Length > 0 Then
                Me.chtControl.ChartLabels.Item(labelName).Style.Border.BorderStyle = BorderStyleEnum.None
                labelName = String.Empty
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right release leaves the press state for the menu Popup to read.
            Return
        End If
    End Sub
#End Region

#Region "ContextMenu"

    Private Sub myContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles myContextMenu.Popup


        ' Visibility follows UseContextMenu on every popup, independent of whether items are
        ' enabled.
        If m_UseContextMenu Then
            myContextMenu.MenuItems(0).Visible = True
            myContextMenu.MenuItems(1).Visible = True
            myContextMenu.MenuItems(2).Visible = True
        Else
            myContextMenu.MenuItems(0).Visible = False
            myContextMenu.MenuItems(1).Visible = False
            myContextMenu.MenuItems(2).Visible = False
        End If

        ' Acts only after a right press that was not part of a drag; otherwise the else branch
        ' disables all three items.
        If Me.isRightButton And Not Me.isDragging Then      'チャートコントロール内で右クリックされて(ドラック中を除く)、コンテキストメニューが呼ばれていた場合
            Dim contextRegion As ChartRegionEnum = Me.chtControl.ChartRegionFromCoord(Me.clickGraphX, Me.clickGraphY)  '右クリック地点の発見
            If contextRegion = ChartRegionEnum.ChartLabel Then   'ラベル内かどうか
                ' Correct and delete are enabled only when MouseDown found a visible label under
                ' the press.
                If Me.labelName <> String.Empty Then   '右クリックした場所にラベルが存在する場合
                    myContextMenu.MenuItems(ContextIndex.LabelCorrect).Enabled = True   '訂正メニューだけ生かす
                    myContextMenu.MenuItems(ContextIndex.LabelDelete).Enabled = True    '削除メニューだけ生かす
                End If
            ElseIf (contextRegion = ChartRegionEnum.ChartArea Or contextRegion = ChartRegionEnum.PlotArea) And _
                contextRegion <> ChartRegionEnum.ChartLabel Then    'チャートエリア内ならすべてを生かす
                Dim x_data As Single = 0    ' X座標
                Dim y_data As Single = 0    ' y座標
                ' Converts the press through group 0. Insert is enabled only when both data values
                ' fall within the axis ranges; with X from 0 to 10, a press mapping to 11 disables
                ' it.
                Me.chtControl.ChartGroups.Group0.CoordToDataCoord(Me.clickGraphX, Me.clickGraphY, x_data, y_data) '右クリック点からデータ座標への変換
                If x_data < Me.chtControl.ChartArea.AxisX.Min Or y_data < Me.chtControl.ChartArea.AxisY.Min _
                    Or x_data > Me.chtControl.ChartArea.AxisX.Max Or y_data > Me.chtControl.ChartArea.AxisY.Max Then

                    myContextMenu.MenuItems(ContextIndex.LabelInsert).Enabled = False


                Else
                    myContextMenu.MenuItems(ContextIndex.LabelInsert).Enabled = True
                End If
            End If
            ' Clears the flag so that the next popup needs a new right press.
            Me.isRightButton = False
            Return
        Else
            myContextMenu.MenuItems(ContextIndex.LabelInsert).Enabled = False   '他のコンテキストメニューは生かさない
            myContextMenu.MenuItems(ContextIndex.LabelCorrect).Enabled = False  '他のコンテキストメニューは生かさない
            myContextMenu.MenuItems(ContextIndex.LabelDelete).Enabled = False   '他のコンテキストメニューは生かさない
        End If

    End Sub
#End Region

#Region "mnuLabelInsert_Click"
    ''' <summary>
    ''' Prompts for text and stops on cancel or empty input. It then names the label one past the
    ''' highest number used after the prefix and attaches it at the data coordinates of the last
    ''' press through group 0.
    ''' </summary>
    Private Sub mnuLabelInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLabelInsert.Click
        'ラベル追加について
        Dim body As String = "ラベルの内容を入力してください。" & vbNewLine & "何も入力しない場合ラベルは追加されません。"    'メッセージ内容
        Dim RetData As InputBoxDataHolder = UIUtil.ShowInputBox(body, "ラベル追加", "", InputBoxModeEnum.MultiLine)    'インプットボックス表示
        If RetData.ResultData = DialogResult.Cancel Or RetData.InputText = "" Then Exit Sub 'メッセージがなければ終わり
        Dim BaseNo As Integer = 0                           'ベースラベルナンバー初期化
        'ベースナンバー設定
        Dim ct As Integer
        Dim myLabel As C1.Win.C1Chart.Label
        ' Names containing the prefix have it removed, and the rest is parsed. Example:
        ' AdditionLabel1 and AdditionLabel4 give BaseNo 5; AdditionLabelX fails to parse and is
        ' ignored; with no such labels, BaseNo is 1.
        For Each myLabel In Me.chtControl.ChartLabels.LabelsCollection
            If myLabel.Name.IndexOf(defaultLabelName) <> -1 Then
                ct = 0
                If Integer.TryParse(myLabel.Name.Replace(defaultLabelName, ""), ct) Then
                    If ct > BaseNo Then
                        BaseNo = ct
                    End If
                End If
            End If
        Next
        BaseNo += 1
        Dim NewLabel As C1.Win.C1Chart.Label
        NewLabel = Me.chtControl.ChartLabels.Item(defaultLabelName & BaseNo)     'ラベル設定
        ' The new label is set to transparent back, centre and near alignment and the same fixed
        ' font face that dragging uses, so a later drag keeps this look.
        NewLabel = Me.chtControl.ChartLabels.LabelsCollection.AddNewLabel        '新しいラベル追加
        NewLabel.AttachMethod = AttachMethodEnum.DataCoordinate   '座標設定
        NewLabel.Visible = True                                                  '見える設定      
        NewLabel.Name = defaultLabelName & BaseNo                                'ラベル名設定
        NewLabel.AttachMethodData.GroupIndex = 0                                 'グループ設定
        NewLabel.Text = RetData.InputText                                        'ラベルのテキストを設定
        NewLabel.Style.BackColor = Color.Transparent                             '背景設定
        NewLabel.Style.VerticalAlignment = AlignVertEnum.Center                  '垂直設定
        NewLabel.Style.HorizontalAlignment = AlignHorzEnum.Near                  '水平設定
        NewLabel.Style.Font = New System.Drawing.Font("ＭＳ 明朝", NewLabel.Style.Font.Size, NewLabel.Style.Font.Style, NewLabel.Style.Font.Unit)
        Dim x_data As Single = 0
        Dim y_data As Single = 0
        ' Uses the last press point, which the menu Popup has checked to be within the axis ranges
        ' before enabling this item.
        Me.chtControl.ChartGroups.Group0.CoordToDataCoord(Me.clickGraphX, Me.clickGraphY, x_data, y_data)
        NewLabel.AttachMethodData.X = x_data
        NewLabel.AttachMethodData.Y = y_data
    End Sub
#End Region

#Region "mnuLabelCorrect_Click"
    ''' <summary>
    ''' Opens the input box prefilled with the current text of the label found at the last press. An
    ''' empty result removes the label; cancel leaves it as it is.
    ''' </summary>
    Private Sub mnuLabelCorrect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLabelCorrect.Click
        'ラベル訂正について
        Dim body As String = "ラベルの内容を入力してください。" & vbNewLine & "入力結果が空の場合ラベルは削除されます。"      'ラベル設定
        Dim RetData As InputBoxDataHolder = UIUtil.ShowInputBox(body, "ラベル訂正", Me.chtControl.ChartLabels.Item(Me.labelName).Text, InputBoxModeEnum.MultiLine) 'インプットボックス設定
        If RetData.ResultData = DialogResult.Cancel Then Exit Sub        'キャンセルされた場合終了
        ' An empty entry deletes the label here instead of leaving an empty label in the chart.
        If RetData.InputText = "" Then
            Me.chtControl.ChartLabels.LabelsCollection.Remove(Me.chtControl.ChartLabels.Item(Me.labelName))
                                                                        'ラベルが空なら削除
            Exit Sub
        End If
        Me.chtControl.ChartLabels.Item(Me.labelName).Text = RetData.InputText   'ラベルの文章設定
    End Sub
#End Region

#Region "mnuLabelDelete_Click"
    ''' <summary>
    ''' Removes the label found under the last right press, which is the only case where the menu
    ''' Popup enables this item.
    ''' </summary>
    Private Sub mnuLabelDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLabelDelete.Click
        'ラベル削除について
        Me.chtControl.ChartLabels.LabelsCollection.Remove(Me.chtControl.ChartLabels.Item(Me.labelName))
    End Sub
#End Region '"mnuLabelDelete_Click"

#Region "Resize"

    ''' <summary>
    ''' コントロールのサイズ変更時のイベント処理を行います。
    ''' </summary>
    Private Sub JalnorexChart_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Re-applies the size and centring with the same flags as the size property setters, with
        ' layout suspended on both the control and the chart during the change.
        Me.SuspendLayout()
        Me.chtControl.SuspendLayout()
        If Me.IsChartSizeChange Then
            GraphSizeSet()
        End If

        If Me.IsChartLocationChange Then
            GraphLocationSet()
        End If

        Me.chtControl.ResumeLayout()
        Me.ResumeLayout(True)
    End Sub
#End Region '"Resize"

#End Region '"本体 イベント"

#End Region '"Private メンバー イベント"

#End Region  '"イベント処理"

End Class
