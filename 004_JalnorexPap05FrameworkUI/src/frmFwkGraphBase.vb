' A base window for chart screens: it shows a function-key bar, opens and closes an edit panel,
' saves and restores chart settings and screen data through a zip archive, and renders chart
' images into a holder. The Load handler reads DataHolder and sets IsLoad, SaveName and ZipPath.
' LoadProcessing then stores the base data and runs either LoadReading, which restores from the
' archive, or LoadUsually. It can end with LoadCreateImage, which renders the images and closes
' the window. Subclasses supply their own data through the overridable hooks DataToXml, XmlToData,
' EditAreaSetting and LoadUsually. Every key handler re-raises its key event, and F5, F9, F10, F11
' and F12 also have built-in behavior.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' Only JalnorexChart controls placed somewhere under pnlChartArea are saved, restored and rendered
''' to images; charts outside that panel are ignored by all three walks.
''' </summary>
Public Class frmFwkGraphBase
    Inherits FormBase

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#Region "flelds"


#Region "プロパティ用"
    ''' <summary>
    ''' 編集エリアの開閉状況
    ''' </summary>
    ''' <value>True:開いている  False:閉じている</value>
    ''' <remarks></remarks>
    Dim m_EditAreaOpen As Boolean = True

    ''' <summary>
    ''' 編集エリアの高さを設定
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Dim m_EditAreaHeight As Integer = 150

    ''' <summary>
    ''' グラフ出力用ベースデータを保持する変数
    ''' </summary>
    ''' <remarks></remarks>
    Private m_BaseData As GraphFormData


    ''' <summary>
    ''' フォームのバージョン情報
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_FormVersion As String

    ''' <summary>
    ''' 印刷指示画面のアセンブリ名称
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_AssemblyFile As String = String.Empty

    ''' <summary>
    ''' 印刷指示画面のクラス名
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_ClassName As String = String.Empty

#End Region   'プロパティ用


    ''' <summary>
    ''' Saved-set name, which LoadReading passes on as the name of the temporary work folder; the
    ''' Load handler sets it from a GraphDataHolder or resets it to an empty string.
    ''' </summary>
    Private m_SaveName As String
    ''' <summary>
    ''' Path of the archive that LoadReading restores from.
    ''' </summary>
    Private m_ZipPath As String
    ''' <summary>
    ''' True only when the Load handler found a GraphDataHolder whose OpenMode is False; it makes
    ''' LoadProcessing choose LoadReading over LoadUsually.
    ''' </summary>
    Private m_IsLoad As Boolean = False
    ''' <summary>
    ''' When True, LoadProcessing finishes with LoadCreateImage, which closes the form once the
    ''' images are built; the Load handler never touches this flag.
    ''' </summary>
    Private m_IsCreateGraphImage As Boolean = False
    ''' <summary>
    ''' Holds the last holder built by CreateGraphImageDataHolder; each call replaces it.
    ''' </summary>
    Private m_GraphImageData As GraphImageDataHolder

#End Region   'fields

#End Region

#Region "イベント"
    
    ''' <summary>
    ''' F1キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F1KeyDown()

    ''' <summary>
    ''' F2キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F2KeyDown()

    ''' <summary>
    ''' F3キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F3KeyDown()

    ''' <summary>
    ''' F4キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F4KeyDown()

    ''' <summary>
    ''' F5キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F5KeyDown()

    ''' <summary>
    ''' F6キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F6KeyDown()

    ''' <summary>
    ''' F7キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F7KeyDown()

    ''' <summary>
    ''' F8キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F8KeyDown()

    ''' <summary>
    ''' F9キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F9KeyDown()

    ''' <summary>
    ''' F10キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F10KeyDown()

    ''' <summary>
    ''' F11キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F11KeyDown()

    ''' <summary>
    ''' F12キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event F12KeyDown()

    ''' <summary>
    ''' 「変換(SF1)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF1KeyDown()

    ''' <summary>
    ''' 「cc指定(SF2・部課選択)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF2KeyDown()

    ''' <summary>
    ''' 「実行指定(SF3)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF3KeyDown()

    ''' <summary>
    ''' 「検索(SF4)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF4KeyDown()

    ''' <summary>
    ''' 「出力保留(SF5)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF5KeyDown()

    ''' <summary>
    ''' 「スタッフカード(SF6)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF6KeyDown()

    ''' <summary>
    ''' 「カット(SF7)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF7KeyDown()

    ''' <summary>
    ''' 「貼付(SF8)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF8KeyDown()

    ''' <summary>
    ''' 「退避(SF9)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF9KeyDown()

    ''' <summary>
    ''' 「呼戻(SF10)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF10KeyDown()

    ''' <summary>
    ''' 「戻(SF11)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF11KeyDown()

    ''' <summary>
    ''' 「進(SF12)」キーを押し時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Event SF12KeyDown()
#End Region


#Region "プロパティ"

    ''' <summary>
    ''' The setter applies the layout at once through DataAreaShow; closing sets the panel height to
    ''' 0 but keeps m_EditAreaHeight, so reopening restores the earlier height.
    ''' </summary>
    <System.ComponentModel.Description("編集エリアを表示する場合 True 、表示しない場合は False を設定する。")> _
        <System.ComponentModel.Category("Jalnorex")> _
        <System.ComponentModel.DefaultValue(True)> _
        Public Property EditAreaOpen() As Boolean
        Get
            Return m_EditAreaOpen
        End Get
        Set(ByVal value As Boolean)
            m_EditAreaOpen = value
            Call DataAreaShow()
        End Set
    End Property


    ''' <summary>
    ''' While the area is closed, a new height is only stored, because DataAreaShow uses 0 for the
    ''' closed state; it appears on the next open.
    ''' </summary>
    <System.ComponentModel.Description("編集エリアの高さを設定・取得する。")> _
        <System.ComponentModel.Category("Jalnorex")> _
        <System.ComponentModel.DefaultValue(150)> _
        Public Property EditAreaHeight() As Integer
        Get
            Return m_EditAreaHeight
        End Get
        Set(ByVal value As Integer)
            m_EditAreaHeight = value
            Call DataAreaShow()
        End Set
    End Property

    ''' <summary>
    ''' グラフベース画面で使用するデータを設定・取得する。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False), _
         System.ComponentModel.Category("Jalnorex"), _
         System.ComponentModel.Description("グラフベース画面で使用するデータを設定・取得するプロパティ")> _
    Public Property BaseData() As GraphFormData
        Get
            Return m_BaseData
        End Get
        Set(ByVal value As GraphFormData)
            ' LoadProcessing assigns this before it picks a load path, so overrides of LoadUsually
            ' and LoadReading can read it; CreateGraphImageDataHolder copies this reference into
            ' each holder.
            m_BaseData = value
        End Set
    End Property

    ''' <summary>
    ''' LoadChartData compares this with the FormVersion stored in the archive and refuses a
    ''' mismatch; VB string comparison treats Nothing as empty, so a form whose version was never
    ''' set still matches a file it saved itself, since saving stores Nothing as an empty string.
    ''' </summary>
    <System.ComponentModel.Category("Jalnorex"), _
    System.ComponentModel.Description("フォームのバージョン情報を設定・取得する。"), _
    System.ComponentModel.DefaultValue("")> _
Public Property FormVersion() As String
        Get
            Return m_FormVersion
        End Get
        Set(ByVal value As String)
            m_FormVersion = value
        End Set
    End Property

    ''' <summary>
    ''' 「ClassNameプロパティ」に指定した印刷指示画面を含んでいる、アセンブリ名称を設定・取得します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.Description("「ClassNameプロパティ」に指定した印刷指示画面を含んでいる、アセンブリ名称を設定・取得します"), _
     System.ComponentModel.DefaultValue("")> _
    Public Property AssemblyFile() As String
        Get
            Return m_AssemblyFile
        End Get
        Set(ByVal value As String)

            ' F9 opens a print screen only when both this and ClassName are non-empty.
            m_AssemblyFile = value
        End Set
    End Property

    ''' <summary>
    ''' この画面から開く印刷指示画面のクラス名を設定・取得します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Jalnorex"), _
     System.ComponentModel.Description("この画面から開く印刷指示画面のクラス名を設定・取得します"), _
     System.ComponentModel.DefaultValue("")> _
    Public Property ClassName() As String
        Get
            Return m_ClassName
        End Get
        Set(ByVal value As String)
            ' Used with AssemblyFile to create the print screen instance when F9 is pressed.
            m_ClassName = value
        End Set
    End Property

    ''' <summary>
    ''' The Load handler assigns this, SaveName and ZipPath in every branch, so values set before
    ''' Load runs are replaced.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
       Public Property IsLoad() As Boolean
        Get
            Return m_IsLoad
        End Get
        Set(ByVal value As Boolean)
            m_IsLoad = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     Public Property SaveName() As String
        Get
            Return m_SaveName
        End Get
        Set(ByVal value As String)
            m_SaveName = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     Public Property ZipPath() As String
        Get
            Return m_ZipPath
        End Get
        Set(ByVal value As String)
            m_ZipPath = value
        End Set
    End Property

    ''' <summary>
    ''' Caller-set flag; unlike IsLoad, the Load handler does not reset it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property IsCreateGraphImage() As Boolean
        Get
            Return Me.m_IsCreateGraphImage
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsCreateGraphImage = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     Public Property GraphImageData() As GraphImageDataHolder
        Get
            Return m_GraphImageData
        End Get
        Set(ByVal value As GraphImageDataHolder)
            m_GraphImageData = value
        End Set
    End Property


#End Region
    '編集エリアの表示状況を変更する。
    Private Sub DataAreaShow()
        ' Layout is suspended so the label change and the height change are laid out once; the F5
        ' label names what the next F5 press will do, since the F5 handler toggles the state.
        Me.SuspendLayout()
        If m_EditAreaOpen Then
            'パネルを開く
            JalnorexFunctionControl1.F5KeyText = "グラフ拡大"
            Me.pnlEditArea.Height = m_EditAreaHeight
        Else
            'パネルを閉じる
            JalnorexFunctionControl1.F5KeyText = "戻る"
            Me.pnlEditArea.Height = 0
        End If
        Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Depth-first walk of the control tree. Every control, charts included, is searched
    ''' recursively, so nested charts are found too, and entries are added in Controls order with
    ''' each parent before its children. For each chart the image files are generated first, then an
    ''' entry keyed by this form's type name and the chart name is added with the color and
    ''' monochrome image paths.
    ''' </summary>
    Private Sub SeekChart_ImageCreate(ByVal cont As Control, ByVal Result As GraphImageDataHolder)
        ' Stops the recursion on a control without a child collection.
        If cont.Controls Is Nothing Then Exit Sub
        For Each Control_Chart As Control In cont.Controls
            If TypeOf Control_Chart Is JalnorexChart Then

                Try
                    Dim Chart As JalnorexChart = CType(Control_Chart, JalnorexChart)
                    Chart.GraphImageCreate()

                    Result.GraphImages.Add(Me.GetType.Name, Chart.Name, Chart.GraphImagePath, Chart.GraphImagePath_Monochrome)
                Catch ex As Exception
                    ' The original exception's full text, stack trace included, becomes the new
                    ' message that the callers' handlers display.
                    Throw New Exception(ex.ToString)
                End Try
            End If
            SeekChart_ImageCreate(Control_Chart, Result)
        Next
    End Sub

    ''' <summary>
    ''' Writes each chart's settings to a file named after the chart: chart "chtA" with folder W
    ''' gives W\chtA.XML. Charts must have distinct names that are not SaveDataInfo or BaseDataset
    ''' if they are to come back through SeekChart_Load.
    ''' </summary>
    Private Sub SeekChart_Save(ByVal cont As Control, ByVal folderPath As String)
        If cont.Controls Is Nothing Then Exit Sub
        For Each Control_Chart As Control In cont.Controls
            If TypeOf Control_Chart Is JalnorexChart Then

                Try
                    CType(Control_Chart, JalnorexChart).chtControl.SaveChartToFile(folderPath & System.IO.Path.DirectorySeparatorChar & Control_Chart.Name & ".XML")
                Catch ex As Exception
                    Throw New Exception(ex.ToString)
                End Try
            End If
            SeekChart_Save(Control_Chart, folderPath)
        Next

    End Sub

    ''' <summary>
    ''' Table and column names of the metadata file; SaveChartData writes them and LoadChartData
    ''' reads them back, and SaveDataInfo is also the metadata file's base name.
    ''' </summary>
    Const n_SaveDataInfo As String = "SaveDataInfo"
    Const n_SaveDate As String = "SaveDate"
    Const n_SaveName As String = "SaveName"
    Const n_KomonsakiID As String = "KomonsakiID"
    Const n_KomonsakiName As String = "KomonsakiName"
    Const n_AssemblyName As String = "AssemblyName"
    Const n_AssemblyVersion As String = "AssemblyVersion"
    Const n_FormID As String = "FormID"
    Const n_FormVersion As String = "FormVersion"

    ''' <summary>
    ''' For each chart, the extracted folder is scanned again, and the file whose name without
    ''' extension equals the chart name is loaded ("chtA.XML" goes to chart "chtA"). Files named
    ''' SaveDataInfo or BaseDataset are never loaded into a chart, even when a chart has that name.
    ''' A chart with no matching file keeps its current settings.
    ''' </summary>
    Private Sub SeekChart_Load(ByVal cont As Control, ByVal folderPath As String)
        If cont.Controls Is Nothing Then Exit Sub
        For Each Control_Chart As Control In cont.Controls
            If TypeOf Control_Chart Is JalnorexChart Then
                For Each xmlfile As String In System.IO.Directory.GetFiles(folderPath)
                    If Control_Chart.Name = System.IO.Path.GetFileNameWithoutExtension(xmlfile) And System.IO.Path.GetFileNameWithoutExtension(xmlfile) <> n_SaveDataInfo And System.IO.Path.GetFileNameWithoutExtension(xmlfile) <> "BaseDataset" Then
                        CType(Control_Chart, JalnorexChart).chtControl.LoadChartFromFile(xmlfile)
                    End If
                Next

            End If
            SeekChart_Load(Control_Chart, folderPath)
        Next
    End Sub

    ''' <summary>
    ''' グラフの保存ファイルを作成する
    ''' </summary>
    ''' <param name="ZipFile"></param>
    ''' <remarks></remarks>
    Public Sub SaveChartData(ByVal ZipFile As String, ByVal SaveName As String)

        ' The outer handler shows every failure in an error dialog instead of throwing, so callers
        ' such as the F10 handler get no exception from here.
        Try
            Dim Temppath As String
            ' The work folder is named after SaveName, so saving "A" stages files in the user's
            ' application data under JalnorexSoftware\ePAP\Temp\Work\A. The Finally below deletes
            ' that whole folder, including anything that was already in it.
            Temppath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Temp\Work\" & SaveName
            If System.IO.Directory.Exists(Temppath) = False Then System.IO.Directory.CreateDirectory(Temppath)
            ' When the target archive does not exist yet, its parent folder is created so
            ' compression can write there.
            If System.IO.File.Exists(ZipFile) = False Then System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(ZipFile))

            ' A one-table, one-row dataset that records who saved the data and which form and
            ' assembly produced it.
            Dim ds As New DataSet
            ds.Tables.Add(n_SaveDataInfo)

            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_SaveDate, GetType(Date))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_SaveName, GetType(String))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_KomonsakiID, GetType(String))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_KomonsakiName, GetType(String))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_AssemblyName, GetType(String))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_AssemblyVersion, GetType(String))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_FormID, GetType(String))
            ds.Tables.Item(n_SaveDataInfo).Columns.Add(n_FormVersion, GetType(String))

            Dim dr As DataRow
            dr = ds.Tables.Item(n_SaveDataInfo).NewRow
            dr.Item(n_SaveDate) = Date.Now
            dr.Item(n_SaveName) = SaveName
            dr.Item(n_KomonsakiID) = UserContext.Komonsaki.KomonsakiID
            dr.Item(n_KomonsakiName) = UserContext.Komonsaki.Name
            ' Only the file-name part of the assembly's location is stored.
            dr.Item(n_AssemblyName) = IO.Path.GetFileName(Me.GetType.Assembly.CodeBase)
            dr.Item(n_AssemblyVersion) = Me.GetType.Assembly.GetName.Version.ToString
            dr.Item(n_FormID) = Me.GetType.Name
            ' A form version that was never set is stored as an empty string.
            dr.Item(n_FormVersion) = If(m_FormVersion, String.Empty)
            ds.Tables.Item(n_SaveDataInfo).Rows.Add(dr)

            Try
                ' Order of staging: the metadata with its embedded schema (so SaveDate reads back
                ' as a Date), then the subclass files from DataToXml, then one XML per chart, and
                ' finally the whole folder is compressed into ZipFile.
                ds.WriteXml(Temppath & "\SaveDataInfo.XML", XmlWriteMode.WriteSchema)
                Call DataToXml(Temppath)
                Call SeekChart_Save(pnlChartArea, Temppath)

                Dim zp As New ZipUtil
                ' A False result from FolderPress becomes an exception, which the outer handler
                ' shows.
                If zp.FolderPress(Temppath, ZipFile, False) = False Then Throw New Exception("設定ファイルの保存に失敗しました。")
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            Finally
                If System.IO.Directory.Exists(Temppath) Then System.IO.Directory.Delete(Temppath, True)
            End Try

        Catch ex As Exception
            UIUtil.ShowErrorMessage(ex.ToString, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try

    End Sub

    ''' <summary>
    ''' The reverse of SaveChartData: it extracts the archive into the work folder named after
    ''' SaveName, checks the metadata and form version, then restores the subclass data, the edit
    ''' area and the charts in that order. Errors are shown in a dialog and not rethrown.
    ''' </summary>
    Public Sub LoadChartData(ByVal ZipFile As String, ByVal SaveName As String)
        Try
            Dim Temppath As String
            Temppath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Temp\Work\" & SaveName
            If System.IO.Directory.Exists(Temppath) = False Then System.IO.Directory.CreateDirectory(Temppath)
            ' A missing archive is reported and the method returns before the inner Try is
            ' entered.
            If System.IO.File.Exists(ZipFile) = False Then
                UIUtil.ShowErrorMessage("指定されたファイルは存在しません。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
                Exit Sub
            End If
            Try
                Dim zp As New ZipUtil
                If zp.Melt(ZipFile, Temppath) = False Then Throw New Exception("設定ファイルの復元に失敗しました。")
                ' An archive without SaveDataInfo.XML at its root is rejected.
                If System.IO.File.Exists(Temppath & "\SaveDataInfo.XML") = False Then Throw New Exception("Zipファイルが不適切です。：" & ZipFile)
                Dim ds As New DataSet
                Dim settings As New System.Xml.XmlReaderSettings
                ' The reader refuses DTDs and resolves no external resources while reading the
                ' extracted metadata.
                settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(Temppath & "\SaveDataInfo.XML", settings)
                    ds.ReadXml(reader)
                End Using
                ' Uses the first row; SaveChartData writes exactly one.
                Dim dr As DataRow = ds.Tables.Item(n_SaveDataInfo).Rows(0)
                ' On a mismatch the method returns after the message, and the Finally below still
                ' deletes the work folder, because Exit Sub inside a Try runs its Finally.
                If CStr(dr.Item(n_FormVersion)) <> Me.FormVersion Then
                    UIUtil.ShowInfomationMessage("保存データが現在の画面に適さないため、画面を表示することが出来ません。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
                    Exit Sub
                End If
                ' XmlToData runs before EditAreaSetting, so the subclass has restored its data
                ' before it fills the edit area; chart settings are applied last.
                Call XmlToData(Temppath)
                Call EditAreaSetting()

                Call SeekChart_Load(pnlChartArea, Temppath)

            Catch ex As Exception
                Throw New Exception(ex.ToString)

            Finally
                If System.IO.Directory.Exists(Temppath) Then System.IO.Directory.Delete(Temppath, True)
            End Try
        Catch ex As Exception
            UIUtil.ShowErrorMessage(ex.ToString, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)

        End Try
    End Sub
    ''' <summary>
    ''' グラフ情報イメージデータホルダーを作成します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateGraphImageDataHolder() As GraphImageDataHolder
        ' Builds a fresh holder from the current BaseData, fills it by rendering every chart under
        ' pnlChartArea, and caches it in GraphImageData; the F9 handler and LoadCreateImage call
        ' it.
        Dim result As New GraphImageDataHolder
        result.BaseData = BaseData
        Call SeekChart_ImageCreate(pnlChartArea, result)
        m_GraphImageData = result
        Return result
    End Function

    ''' <summary>
    ''' Hook for subclass data: during a save it receives the work folder after SaveDataInfo.XML is
    ''' written and before the chart files, and anything written there goes into the archive.
    ''' </summary>
    Public Overridable Sub DataToXml(ByVal XmlPath As String)

    End Sub

    ''' <summary>
    ''' Hook that receives the same folder after extraction and version check, so it can read back
    ''' what DataToXml wrote.
    ''' </summary>
    Public Overridable Sub XmlToData(ByVal XmlPath As String)

    End Sub

    ''' <summary>
    ''' Hook called right after XmlToData during a restore.
    ''' </summary>
    Public Overridable Sub EditAreaSetting()

    End Sub

    ''' <summary>
    ''' Hook run by LoadProcessing when the form is not opening saved data.
    ''' </summary>
    Public Overridable Sub LoadUsually()

    End Sub

    ''' <summary>
    ''' By default it restores from the ZipPath and SaveName that the Load handler set.
    ''' </summary>
    Public Overridable Sub LoadReading()
        LoadChartData(ZipPath, SaveName)
    End Sub

    ''' <summary>
    ''' Renders the images and closes the form; the result stays available through GraphImageData.
    ''' </summary>
    Public Overridable Sub LoadCreateImage()
        CreateGraphImageDataHolder()
        Call Me.Close()


    End Sub

    ''' <summary>
    ''' 画面のロードイベント
    ''' </summary>
    ''' <param name="baseData">グラフ作成に必要なベースデータ</param>
    ''' <remarks></remarks>
    Public Sub LoadProcessing(ByVal baseData As GraphFormData)
        ' BaseData is stored first so both load paths can use it; the image mode then runs after
        ' either path. Any exception is shown and the form is closed. The default LoadReading path
        ' handles its own errors inside LoadChartData, so a failed restore does not reach this
        ' handler and the form stays open.
        Try
            Me.BaseData = baseData
            If Me.IsLoad = True Then
                Call LoadReading()
            Else
                Call LoadUsually()
            End If
            'マルチの場合
            If Me.IsCreateGraphImage = True Then
                Call LoadCreateImage()
            End If
        Catch ex As Exception
            UIUtil.ShowErrorMessage(ex.ToString, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
            Me.CloseMe()
        End Try

    End Sub

    Private Sub frmFwkGraphBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In a modal window the F11 key is disabled and its label cleared.
        If Me.Modal = True Then
            JalnorexFunctionControl1.F11Enabled = False
            JalnorexFunctionControl1.F11KeyText = ""
        End If

        ' Only a GraphDataHolder with OpenMode False selects the saved-data path; any other
        ' holder, or none, resets the fields to the normal path.
        If (Not Me.DataHolder Is Nothing) AndAlso TypeOf Me.DataHolder Is GraphDataHolder Then
            Dim gdh As GraphDataHolder = CType(Me.DataHolder, GraphDataHolder)
            If gdh.OpenMode = False Then
                m_SaveName = gdh.SaveName
                m_ZipPath = gdh.ZipPath
                m_IsLoad = True
            Else
                m_SaveName = ""
                m_ZipPath = ""
                m_IsLoad = False
            End If
        Else
            m_SaveName = ""
            m_ZipPath = ""
            m_IsLoad = False
        End If
    End Sub

#Region "JalnorexFunctionControlKeyDown"

    Private Sub JalnorexFunctionControl1_F1KeyDown() Handles JalnorexFunctionControl1.F1KeyDown
        RaiseEvent F1KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_F2KeyDown() Handles JalnorexFunctionControl1.F2KeyDown
        RaiseEvent F2KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_F3KeyDown() Handles JalnorexFunctionControl1.F3KeyDown
        RaiseEvent F3KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_F4KeyDown() Handles JalnorexFunctionControl1.F4KeyDown
        RaiseEvent F4KeyDown()
    End Sub

    ''' <summary>
    ''' The event is raised before the toggle, so handlers see the state as it was before the press.
    ''' </summary>
    Private Sub JalnorexFunctionControl1_F5KeyDown() Handles JalnorexFunctionControl1.F5KeyDown
        RaiseEvent F5KeyDown()
        If Me.EditAreaOpen Then
            Me.EditAreaOpen = False
        Else
            Me.EditAreaOpen = True
        End If

    End Sub

    Private Sub JalnorexFunctionControl1_F6KeyDown() Handles JalnorexFunctionControl1.F6KeyDown
        RaiseEvent F6KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_F7KeyDown() Handles JalnorexFunctionControl1.F7KeyDown
        RaiseEvent F7KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_F8KeyDown() Handles JalnorexFunctionControl1.F8KeyDown
        RaiseEvent F8KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_F9KeyDown() Handles JalnorexFunctionControl1.F9KeyDown
        ' The print screen is created from AssemblyFile and ClassName only when both are set, and
        ' nothing happens if the instance is not a FormBase. Images are regenerated on every press
        ' and handed to the dialog, and Using disposes the print screen afterwards.
        RaiseEvent F9KeyDown()

        '印刷指示画面の表示
        If m_AssemblyFile <> String.Empty AndAlso m_ClassName <> String.Empty Then
            '画面ClassのNewInstance
            Dim ins As Object = Library.InstanceUtil.CreateInstance(m_AssemblyFile, m_ClassName)

            'オブジェクト化が成功したか
            If TypeOf (ins) Is FormBase Then

                'オブジェクト化した画面の開閉処理
                Using f As FormBase = DirectCast(ins, FormBase)
                    Dim t As GraphImageDataHolder = CreateGraphImageDataHolder()
                    FormController.Instance.ShowDialog(f, Me, t)
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' On OK, the chart data is saved to the path and under the name chosen in the save dialog.
    ''' </summary>
    Private Sub JalnorexFunctionControl1_F10KeyDown() Handles JalnorexFunctionControl1.F10KeyDown
        RaiseEvent F10KeyDown()

        Try

            Using sfrm As New frmFwkGraphSaveDialog

                If FormController.Instance.ShowDialog(sfrm, Me, Nothing) = DialogResult.OK Then
                    SaveChartData(sfrm.ReturnPath, sfrm.ReturnSaveName)

                End If
            End Using

        Catch ex As Exception
            UIUtil.ShowErrorMessage(ex.ToString, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try

    End Sub

    ''' <summary>
    ''' On OK, this form closes and the form chosen in the dialog opens with a GraphDataHolder whose
    ''' OpenMode is False. That form's Load handler then sets IsLoad, so its LoadProcessing restores
    ''' the chosen archive.
    ''' </summary>
    Private Sub JalnorexFunctionControl1_F11KeyDown() Handles JalnorexFunctionControl1.F11KeyDown
        RaiseEvent F11KeyDown()

        Try

            Using lfrm As New frmFwkGraphLoadDialog
                If FormController.Instance.ShowDialog(lfrm, Me, Nothing) = DialogResult.OK Then
                    '保存データの開く処理の実行
                    Dim frm As FormBase = FormController.Instance.FindParentForm(Me)
                    Dim gdh As New GraphDataHolder
                    gdh.ZipPath = lfrm.ReturnPath
                    gdh.SaveName = lfrm.ReturnSaveName
                    gdh.OpenMode = False
                    Me.Close()
                    FormController.Instance.Open(lfrm.ReturnFormID, frm, gdh)
                End If
            End Using

        Catch ex As Exception
            UIUtil.ShowErrorMessage(ex.ToString, ex, MessageBoxButtons.OK, MessageBoxIcon.Hand, False)
        End Try

    End Sub

    ''' <summary>
    ''' The close request comes before the event, so F12 subscribers are notified after CloseMe has
    ''' run.
    ''' </summary>
    Private Sub JalnorexFunctionControl1_F12KeyDown() Handles JalnorexFunctionControl1.F12KeyDown
        Call Me.CloseMe()
        RaiseEvent F12KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF1KeyDown() Handles JalnorexFunctionControl1.SF1KeyDown
        RaiseEvent SF1KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF2KeyDown() Handles JalnorexFunctionControl1.SF2KeyDown
        RaiseEvent SF2KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF3KeyDown() Handles JalnorexFunctionControl1.SF3KeyDown
        RaiseEvent SF3KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF4KeyDown() Handles JalnorexFunctionControl1.SF4KeyDown
        RaiseEvent SF4KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF5KeyDown() Handles JalnorexFunctionControl1.SF5KeyDown
        RaiseEvent SF5KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF6KeyDown() Handles JalnorexFunctionControl1.SF6KeyDown
        RaiseEvent SF6KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF7KeyDown() Handles JalnorexFunctionControl1.SF7KeyDown
        RaiseEvent SF7KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF8KeyDown() Handles JalnorexFunctionControl1.SF8KeyDown
        RaiseEvent SF8KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF9KeyDown() Handles JalnorexFunctionControl1.SF9KeyDown
        RaiseEvent SF9KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF10KeyDown() Handles JalnorexFunctionControl1.SF10KeyDown
        RaiseEvent SF10KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF11KeyDown() Handles JalnorexFunctionControl1.SF11KeyDown
        RaiseEvent SF11KeyDown()
    End Sub

    Private Sub JalnorexFunctionControl1_SF12KeyDown() Handles JalnorexFunctionControl1.SF12KeyDown
        RaiseEvent SF12KeyDown()
    End Sub

#End Region

End Class
