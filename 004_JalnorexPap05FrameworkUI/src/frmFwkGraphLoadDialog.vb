Imports Jalnorex.Pap05.Framework.Library
Imports System.IO
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports System.Reflection

Public Class frmFwkGraphLoadDialog
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

#Region "Constant"
    'SaveDataInfo.xml
    Private Const n_FileName As String = "FileName"
    ''' <summary>
    ''' Names of the SaveDataInfo table and its columns, shared by the XML read from inside each
    ''' archive and by the in-memory list table; AssemblyName is read only from the archive to
    ''' locate the form class, while IsCreate exists only in the list table.
    ''' </summary>
    Private Const n_IsCreate As String = "IsCreate"
    Private Const n_SaveDataInfo As String = "SaveDataInfo"
    Private Const n_SaveDate As String = "SaveDate"
    Private Const n_SaveName As String = "SaveName"
    Private Const n_KomonsakiID As String = "KomonsakiID"
    Private Const n_KomonsakiName As String = "KomonsakiName"
    Private Const n_AssemblyName As String = "AssemblyName"
    Private Const n_AssemblyVersion As String = "AssemblyVersion"
    Private Const n_FormID As String = "FormID"
    Private Const n_FormVersion As String = "FormVersion"
#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that ColumnHeaders_HeaderClick is attached; it is assigned from
    ''' shtMain in Load, and no header clicks are handled before that.
    ''' </summary>
    Private WithEvents ColumnHeaders As GrapeCity.Win.ElTabelle.ColumnHeaders

#End Region

#Region "Member"

    ''' <summary>
    ''' Holds the single SaveDataInfo table, with one row per archive that could be read; every
    ''' Load, Delete and double-click lookup searches this table by SaveName.
    ''' </summary>
    Private myData As DataSet
    ''' <summary>
    ''' Default view of the list table, bound to the sheet; header clicks toggle its Sort string.
    ''' </summary>
    Private DispDV As DataView
    ''' <summary>
    ''' Folder scanned for .zip archives, built in Load from the configured export folder and the
    ''' current client ID.
    ''' </summary>
    Private KomonsakiPath As String
    ''' <summary>
    ''' Per-user work folder; each archive is extracted into a subfolder named after it, and that
    ''' subfolder is deleted again before the next archive is processed.
    ''' </summary>
    Private tempPath As String

    'SaveDataInfo
    Private m_ReturnPath As String
    ''' <summary>
    ''' Full path of the chosen .zip file; set by the Load button or a double-click and cleared to
    ''' Nothing by Cancel.
    ''' </summary>
    <Browsable(False)>
    Public Property ReturnPath() As String
        Get
            Return m_ReturnPath
        End Get
        Set(ByVal Value As String)
            m_ReturnPath = Value
        End Set
    End Property

    Private m_ReturnSaveName As String
    <Bindable(False)>
    Public Property ReturnSaveName() As String
        Get
            Return m_ReturnSaveName
        End Get
        Set(ByVal Value As String)
            m_ReturnSaveName = Value
        End Set
    End Property

    Private m_ReturnFormID As String
    <Bindable(False)>
    Public Property ReturnFormID() As String
        Get
            Return m_ReturnFormID
        End Get
        Set(ByVal Value As String)
            m_ReturnFormID = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by an accepted double-click; the following MouseUp closes the dialog, and every MouseUp
    ''' resets the flag.
    ''' </summary>
    Private IsCellDoubleClick As Boolean = False
#End Region

#Region "EventHandler"

    Private Sub frmFwkGraphLoadDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '　デザインモードで実行中だったら、コードは実行せずに終了
        If DesignMode Then Exit Sub

        ColumnHeaders = shtMain.ColumnHeaders

        Dim FileNames() As String
        Dim FolderSettingServiceGateway As New FwkFolderSettingLogicGW
        ' For example, an export folder C:\Exp and client ID 123 give C:\Exp\123 followed by the
        ' fixed subfolder name; the folder is created when missing, so GetFiles below does not
        ' fail.
        KomonsakiPath = FolderSettingServiceGateway.GetFolderPath(UserContext, "ExportFolderPath") & IO.Path.DirectorySeparatorChar & _
        UserContext.Komonsaki.KomonsakiID & "\グラフデータ"

        If (Not IO.Directory.Exists(KomonsakiPath)) Then
            IO.Directory.CreateDirectory(KomonsakiPath)
        End If

        ' Ends with a separator, so an archive's base name can be appended directly to form its
        ' extraction folder.
        tempPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\Temp\Work\"

        If Not IO.Directory.Exists(tempPath) Then
            IO.Directory.CreateDirectory(tempPath)
        End If

        myData = New DataSet
        myData.Tables.Add(n_SaveDataInfo)
        myData.Tables(n_SaveDataInfo).Columns.Add(n_SaveName, GetType(String))
        myData.Tables(n_SaveDataInfo).Columns.Add(n_FormVersion, GetType(String))
        ' Typed as DateTime so that sorting by SaveDate is chronological rather than textual.
        myData.Tables(n_SaveDataInfo).Columns.Add(n_SaveDate, GetType(DateTime))
        myData.Tables(n_SaveDataInfo).Columns.Add(n_IsCreate, GetType(String))
        myData.Tables(n_SaveDataInfo).Columns.Add(n_FileName, GetType(String))
        myData.Tables(n_SaveDataInfo).Columns.Add(n_FormID, GetType(String))

        FileNames = IO.Directory.GetFiles(KomonsakiPath)
        For Each fileName As String In FileNames
            ' Only top-level files are scanned, and ToLower lets ".ZIP" match as well; other files
            ' are ignored.
            If Path.GetExtension(fileName).ToLower.Equals(".zip") Then
                Dim picPath As String = tempPath & Path.GetFileNameWithoutExtension(fileName)      'zip解凍場所
                Dim zip As New ZipUtil
                ' Any failure for an archive (extraction, missing info file, reflection, cast,
                ' conversion) is logged and leaves that archive out of the list, and the Finally
                ' removes its extracted folder in every case.
                Try

                If zip.Melt(fileName, picPath) = False Then
                    Throw New Exception("設定ファイルの復元に失敗しました。")
                End If

                If Not File.Exists(picPath & "\SaveDataInfo.XML") Then
                    Throw New Exception("Zipファイルが不適切です。：" & fileName)
                End If

                Dim DataSt = New DataSet

                DataSt.ReadXml(picPath & "\SaveDataInfo.XML")
                ' Only the first row of the archive's SaveDataInfo table is used.
                Dim sDR As DataRow = DataSt.Tables(n_SaveDataInfo).Rows(0)

                Dim FormInstance As Jalnorex.Pap05.Framework.UI.frmFwkGraphBase
                ' Creates the form class named in the archive only to read its current
                ' FormVersion; DirectCast throws when the type is not frmFwkGraphBase, so such an
                ' archive is dropped.
                FormInstance = DirectCast(InstanceUtil.CreateInstance(CStr(sDR.Item(n_AssemblyName)), CStr(sDR.Item(n_FormID)), Nothing), frmFwkGraphBase)

                Dim isCreate As String
                Try
                ' An empty status marks the archive as loadable; any difference, for example
                ' stored "1.0" against current "1.1", stores the not-loadable text, and the load
                ' paths test only for the empty string.
                If CStr(sDR(n_FormVersion)) = FormInstance.FormVersion Then
                    isCreate = ""
                Else
                    isCreate = "呼出し不可能"
                End If
                Finally
                ' Disposes the temporary form even if the version comparison throws.
                FormInstance.Dispose()
                End Try

                Dim r As DataRow = myData.Tables(n_SaveDataInfo).NewRow()

                r.Item(n_SaveName) = CStr(sDR(n_SaveName))
                r.Item(n_FormVersion) = CStr(sDR(n_FormVersion))
                r.Item(n_SaveDate) = CDate(sDR(n_SaveDate))
                r.Item(n_IsCreate) = isCreate
                ' Stores the zip path itself, not the extraction folder, because that folder is
                ' deleted in the Finally.
                r.Item(n_FileName) = fileName
                r.Item(n_FormID) = CStr(sDR(n_FormID))

                myData.Tables(n_SaveDataInfo).Rows.Add(r)

                Catch ex As Exception
                    '読み込めないファイルは一覧に表示しない
                    Logger.Instance.WriteLine(LogLevel.Error, ex.ToString)
                Finally
                If (IO.Directory.Exists(picPath)) Then
                    IO.Directory.Delete(picPath, True)
                End If
                End Try
            End If
        Next
        DispDV = myData.Tables(n_SaveDataInfo).DefaultView
        ' This Sort string must match exactly the strings compared in ColumnHeaders_HeaderClick.
        DispDV.Sort = "SaveDate DESC"

        shtMain.DataSource = DispDV
        shtMain.Controller.InitCell()

        ' Header indexes follow the order in which the columns were added: 0 SaveName, 1
        ' FormVersion, 2 SaveDate, 3 IsCreate.
        shtMain.ColumnHeaders(0).Caption = "名称"
        shtMain.ColumnHeaders(1).Caption = "バージョン"
        shtMain.ColumnHeaders(2).Caption = "保存日"
        shtMain.ColumnHeaders(3).Caption = "ステータス"

        ' With no rows, Load and Delete are disabled, so their handlers are not run against an
        ' empty sheet.
        If shtMain.MaxRows = 0 Then
            btnLoad.Enabled = False
            btnDelete.Enabled = False
        End If
    End Sub

    Private Sub shtMain_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles shtMain.CellDoubleClick
        ' Maps the displayed name in column 0 back to its table row, with EscapeQ applied before
        ' the name is quoted into the filter; if several saves share a name, the first match is
        ' used.
        Dim c() As DataRow = myData.Tables(n_SaveDataInfo).Select("SaveName='" & Jalnorex.Pap05.Framework.Library.Strings.EscapeQ(CStr(shtMain(0, e.Row).Value), False) & "'")
        If Not CStr(c(0).Item(n_IsCreate)) = "" Then
            UIUtil.ShowInfomationMessage("選択されたデータは、現在のプログラムのバージョンでは開くことが出来ません。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
            Return
        End If
        m_ReturnPath = CStr(c(0).Item(n_FileName))
        m_ReturnSaveName = CStr(c(0).Item(n_SaveName))
        m_ReturnFormID = CStr(c(0).Item(n_FormID))
        ' The dialog is not closed here; closing is left to shtMain_MouseUp.
        IsCellDoubleClick = True
    End Sub

    ''' <summary>
    ''' Closes with OK only when the preceding double-click passed the version check.
    ''' </summary>
    Private Sub shtMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles shtMain.MouseUp
        If IsCellDoubleClick Then
            Me.DialogResult = DialogResult.OK
            Me.CloseMe()
        End If
        IsCellDoubleClick = False
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click

        ' Uses the sheet's active row instead of a clicked row, and an empty match is reported as
        ' no selection.
        Dim c() As DataRow = myData.Tables(n_SaveDataInfo).Select("SaveName='" & Jalnorex.Pap05.Framework.Library.Strings.EscapeQ(CStr(shtMain(0, shtMain.ActivePosition.Row).Value), False) & "'")
        If c.Length = 0 Then
            UIUtil.ShowInfomationMessage("ファイルが選択されていません、ファイルを選択してください。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
            Return
        End If
        If Not CStr(c(0).Item(n_IsCreate)) = "" Then
            UIUtil.ShowInfomationMessage("選択されたデータは、現在のプログラムのバージョンでは開くことが出来ません。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
            Return
        End If
        m_ReturnPath = CStr(c(0).Item(n_FileName))
        m_ReturnSaveName = CStr(c(0).Item(n_SaveName))
        m_ReturnFormID = CStr(c(0).Item(n_FormID))
        ' Setting DialogResult on a form shown modally closes it, so the Return properties are
        ' filled before this line.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        ' The name is captured before the row is removed, for use in the confirmation message.
        Dim DeleteName As String = CStr(shtMain(0, shtMain.ActivePosition.Row).Value)
        Dim c() As DataRow = myData.Tables(n_SaveDataInfo).Select("SaveName='" & Jalnorex.Pap05.Framework.Library.Strings.EscapeQ(DeleteName, False) & "'")
        If c.Length = 0 Then
            UIUtil.ShowInfomationMessage("ファイルが選択されていません、ファイルを選択してください。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
            Return
        End If


        If UIUtil.ShowConfirmMessage("「" & DeleteName & "」を削除してよろしいですか？", MessageBoxButtons.YesNo, MessageBoxIcon.Question, False) = Windows.Forms.DialogResult.No Then
            Return
        End If

        ' Attributes are reset to Normal before deleting, so a read-only file can still be
        ' deleted; if the file is already gone, the row is still removed from the list.
        If File.Exists(CStr(c(0).Item(n_FileName))) Then
            Dim fi As New FileInfo(CStr(c(0).Item(n_FileName)))
            fi.Attributes = FileAttributes.Normal
            fi.Delete()
        End If

        ' Removing the DataRow also updates the bound view, and InitCell then refreshes the sheet.
        myData.Tables(n_SaveDataInfo).Rows.Remove(c(0))

        shtMain.Controller.InitCell()

        If shtMain.MaxRows = 0 Then
            btnLoad.Enabled = False
            btnDelete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the results so that a caller reading them after Cancel gets Nothing.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_ReturnPath = Nothing
        m_ReturnSaveName = Nothing
        m_ReturnFormID = Nothing
    End Sub


    ''' <summary>
    ''' Toggles the sort for columns 0, 2 and 3; for example, SaveDate goes from DESC to ASC and
    ''' back to DESC, while any other current sort makes a SaveName or IsCreate click start at ASC,
    ''' and a click on column 1 changes nothing.
    ''' </summary>
    Private Sub ColumnHeaders_HeaderClick(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelle.ClickEventArgs) Handles ColumnHeaders.HeaderClick
        If shtMain.MaxRows = 0 Then
            Exit Sub
        End If
        shtMain.Redraw = False
        ' Redraw is suspended and the active cell is moved to the top-left, so that the selection
        ' does not stay on a row index whose contents the re-sort changes.
        shtMain.ActivePosition = New Position(0, 0)
        Select Case e.Column
            Case 0 'SaveName
                If DispDV.Sort = "SaveName ASC" Then
                    DispDV.Sort = "SaveName DESC"
                Else
                    DispDV.Sort = "SaveName ASC"
                End If
            Case 2 'SaveDate
                If DispDV.Sort = "SaveDate DESC" Then
                    DispDV.Sort = "SaveDate ASC"
                Else
                    DispDV.Sort = "SaveDate DESC"
                End If
            Case 3 'IsCreate
                If DispDV.Sort = "IsCreate ASC" Then
                    DispDV.Sort = "IsCreate DESC"
                Else
                    DispDV.Sort = "IsCreate ASC"
                End If
        End Select

        ' Captions are set again after re-sorting, in the same way as in Load.
        shtMain.ColumnHeaders(0).Caption = "名称"
        shtMain.ColumnHeaders(1).Caption = "バージョン"
        shtMain.ColumnHeaders(2).Caption = "保存日"
        shtMain.ColumnHeaders(3).Caption = "ステータス"
        shtMain.Redraw = True
    End Sub

#End Region

End Class
