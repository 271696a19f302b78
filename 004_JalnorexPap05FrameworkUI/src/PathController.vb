' Keeps a single shared table of saved paths, keyed by form ID, help ID and control name, and
' stores it as XML under the user's roaming application data folder. Callers reach the one
' instance through Instance. Load must run first, because it reads or builds the PathInfo table
' that GetPathInfo and SetPathInfo query. Dispose writes the table back. Both lookups and updates
' use DataTable.Select with a filter built from the three keys, and SetPathInfo leaves exactly one
' row for its key triple.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports System.Runtime.CompilerServices
Imports System.IO

''' <summary>
''' フォームヘルプと領域上にコントローラー、アコーデオンパネルを領域上に記憶するクラスです。
''' </summary>
''' <remarks></remarks>
<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("11.0.0")> Public Class PathController

    ''' <summary>
    ''' 登録されたパス情報
    ''' </summary>
    ''' <remarks></remarks>
    Private PathDS As New DataSet

    ''' <summary>
    ''' 自クラスのインスタンスを作成（シングルトン・デザインパターン）
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_PathController As New PathController()

    ''' <summary>
    ''' プライベート・コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 自クラスのインスタンスを返します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Instance() As PathController
        Get
            ' The instance is created when the class is first initialised, so every caller shares
            ' the same PathDS.
            Return m_PathController
        End Get
    End Property

    ''' <summary>
    ''' パス情報をロードします。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load()
        ' Dispose writes to this same path. If the file is missing or unreadable, ReadXml throws
        ' and the catch replaces the data set with an empty PathInfo table, so lookups find
        ' nothing instead of failing.
        Dim configFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\PathInfo.config"
        Try
            'パス情報を読み込む
            PathDS.ReadXml(configFile)
        Catch ex As Exception
            'パス情報定義ポイル作成する
            PathDS = New DataSet
            ' These column names must match the ones used in the filter strings and row
            ' assignments below. The schema that Dispose writes recreates this table on the next
            ' Load.
            PathDS.Tables.Add("PathInfo")
            PathDS.Tables("PathInfo").Columns.Add(New DataColumn("FormID", GetType(String)))
            PathDS.Tables("PathInfo").Columns.Add(New DataColumn("HelpID", GetType(String)))
            PathDS.Tables("PathInfo").Columns.Add(New DataColumn("Control", GetType(String)))
            PathDS.Tables("PathInfo").Columns.Add(New DataColumn("Path", GetType(String)))
        End Try
    End Sub

    ''' <summary>
    ''' パス情報を保存します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()

        ' Only the three listed executables save paths. The file name of the first command-line
        ' argument is upper-cased before comparing, so for example Pap05.exe becomes PAP05.EXE and
        ' matches.
        Dim processName As String = Path.GetFileName(Environment.GetCommandLineArgs(0)).ToUpper()
        If Not processName.Equals("PAP05.EXE") AndAlso _
           Not processName.Equals("EPAPR.EXE") AndAlso _
           Not processName.Equals("EPAPCLOUD.EXE") Then
            Exit Sub
        End If

        ' The lock is taken on the data set object itself. The file path is built the same way as
        ' in Load, so the file written is the one Load reads.
        SyncLock PathDS
            Dim configFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\PathInfo.config"
            Dim configFileInfo As FileInfo = New FileInfo(configFile)
            Try
                ' WriteXml does not create folders, so the folder is created first when it does
                ' not exist yet.
                If Not configFileInfo.Directory.Exists Then
                    configFileInfo.Directory.Create()
                End If
                ' WriteSchema stores the column definitions with the rows, which lets Load's
                ' ReadXml restore the typed table.
                PathDS.WriteXml(configFile, XmlWriteMode.WriteSchema)
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' パス情報を返します。
    ''' </summary>
    ''' <param name="FormID">フォームID（ex:UIP1e-1)</param>
    ''' <param name="HelpID">ヘルプID（ex:UIP1e-1,First)</param>
    ''' <param name="Control">コントロール</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPathInfo(ByVal FormID As String, ByVal HelpID As String, ByVal Control As String) As Jalnorex.Pap05.Framework.Data.PathInfoData

        Dim pathInfo As Jalnorex.Pap05.Framework.Data.PathInfoData = New Jalnorex.Pap05.Framework.Data.PathInfoData()
        ' Single quotes are doubled so that a key containing a quote stays inside its literal. For
        ' example, the FormID O'K becomes FormID='O''K'.
        Dim filterCondition As String = "FormID='" & Replace(FormID, "'", "''") & "' and HelpID='" & Replace(HelpID, "'", "''") & "' and Control='" & Replace(Control, "'", "''") & "'"
        Dim matchRows As DataRow() = PathDS.Tables("PathInfo").Select(filterCondition)
        ' When no row matches, the method returns Nothing rather than an empty object, so callers
        ' must test for it.
        If matchRows.Length <= 0 Then
            Return Nothing
        End If
        pathInfo.FormID = FormID
        pathInfo.HelpID = HelpID
        pathInfo.Control = Control
        ' If several rows share the keys, only the first match supplies Path. The other three
        ' fields simply echo the arguments.
        pathInfo.Path = NullReplace.NStr(matchRows(0)("Path"))
        Return pathInfo
    End Function

    ''' <summary>
    ''' パス情報を記憶します。
    ''' </summary>
    ''' <param name="pathInfo"></param>
    ''' <remarks></remarks>
    Public Sub SetPathInfo(ByVal pathInfo As Jalnorex.Pap05.Framework.Data.PathInfoData)

        ' This is the same escaped filter as in GetPathInfo, so the rows removed here are exactly
        ' the ones a later lookup would find.
        Dim filterCondition As String = "FormID='" & Replace(pathInfo.FormID, "'", "''") & "' and HelpID='" & Replace(pathInfo.HelpID, "'", "''") & "' and Control='" & Replace(pathInfo.Control, "'", "''") & "'"
        Dim matchRows As DataRow() = PathDS.Tables("PathInfo").Select(filterCondition)
        ' Delete only marks the rows. The AcceptChanges call at the end removes them for good, so
        ' the key triple is left with just the new row.
        For i As Integer = 0 To matchRows.Length - 1
            matchRows(i).Delete()
        Next
        Dim newRow As DataRow = PathDS.Tables("PathInfo").NewRow()
        newRow("FormID") = pathInfo.FormID
        newRow("HelpID") = pathInfo.HelpID
        newRow("Control") = pathInfo.Control
        newRow("Path") = pathInfo.Path
        PathDS.Tables("PathInfo").Rows.Add(newRow)
        ' Commits both the deletions and the new row. The changes stay in memory until Dispose
        ' saves them.
        PathDS.AcceptChanges()

    End Sub
End Class
