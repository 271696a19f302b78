' Keeps saved guidance window positions and column widths, keyed by form ID, help ID and control
' name, in a single shared DataSet. Load reads the XML file under the roaming application-data
' folder, or builds an empty GuideInfo table when reading fails. Load must therefore run before
' GetGuideInfo and SetGuideInfo, which both use that table. Those two read and replace rows in
' memory only. Dispose writes the whole set back with its schema, and only when running as one of
' the main-menu executables.
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' ガイダンス情報格納クラス
''' </summary>
''' <remarks></remarks>
<ClassVersionAttribute("11.0.0")> _
Public Class GuideController

#Region "Member"

    ''' <summary>
    ''' In-memory store filled by Load and saved by Dispose.
    ''' </summary>
    Private GuideDS As New DataSet

    Private Shared m_GuideController As GuideController = New GuideController

#End Region

#Region "Constructor"

    Private Sub New()

    End Sub

#End Region

#Region "Public Property"

    Public Shared ReadOnly Property Instance() As GuideController
        Get
            Return m_GuideController
        End Get
    End Property

#End Region

#Region "Load"

    ''' <summary>
    ''' [名称]Load
    ''' [機能]ガイダンス情報を読み込む
    ''' [引数説明] 
    ''' IN:なし
    ''' OUT: なし
    ''' 戻り値: なし
    ''' [備考]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load()
        Dim tmpPath As String
        tmpPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
                  & "\JalnorexSoftware\ePAP\GuideFormPosition.Config"
        ' Any failure, such as a missing file or unreadable XML, falls to the Catch, which creates
        ' the table so later lookups find it.
        Try
            GuideDS.ReadXml(tmpPath)
        Catch ex As Exception
            ' The column names and types built here are the ones GetGuideInfo and SetGuideInfo
            ' read and write.
            GuideDS.Tables.Add("GuideInfo")
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("FormID", GetType(String)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("HelpID", GetType(String)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("Control", GetType(String)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("Left", GetType(Integer)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("Top", GetType(Integer)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("Width", GetType(Integer)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("Height", GetType(Integer)))
            GuideDS.Tables("GuideInfo").Columns.Add(New DataColumn("ColumnWidth", GetType(String)))

        End Try
    End Sub

#End Region

#Region "Dispose"

    ''' <summary>
    ''' [名称]Dispose
    ''' [機能]ガイダンス情報を解放する
    ''' [引数説明] 
    ''' IN:なし
    ''' OUT: なし
    ''' 戻り値: なし
    ''' [備考]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()
        ' The first command-line argument is the executable path. Upper-casing its file name makes
        ' the comparison below case-insensitive.
        Dim selfName As String = System.IO.Path.GetFileName( _
                                            System.Environment.GetCommandLineArgs(0)).ToUpper()

        ' メインメニューでもガイダンス情報は入力されるが
        ' メインメニューではuserの作業ディレクトリーの設定が可能となっているため
        ' 異なるディレクトリーに出力する場合がある
        ' 設定の一貫性を保つため出力はメインメニューで行う.
        If (Not selfName.Equals("PAP05.EXE")) AndAlso _
           (Not selfName.Equals("EPAPR.EXE")) AndAlso _
           (Not selfName.Equals("EPAPCLOUD.EXE")) Then

            ' メインメニュー以外で動作している場合は何もしない
            Return
        End If

        ' Serializes concurrent Dispose calls writing the same file.
        SyncLock GuideDS

            Dim fileName As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\GuideFormPosition.Config"
            Dim fi As New System.IO.FileInfo(fileName)
            ' The folder is created first, so the very first save can write the file.
            If fi.Directory.Exists = False Then
                fi.Directory.Create()
            End If

            ' WriteSchema stores the column types, so the Integer columns come back as Integer on
            ' the next Load.
            GuideDS.WriteXml(fileName, XmlWriteMode.WriteSchema)
        End SyncLock
    End Sub

#End Region

#Region "GetGuideInfo"

    ''' <summary>
    ''' [名称]GetGuideInfo
    ''' [機能]ガイダンス情報を取得する
    ''' [引数説明] 
    ''' IN: FormID   フォームID
    ''' IN: HelpID   ガイダンスID
    ''' IN: Control  コントロール名
    ''' OUT: なし
    ''' 戻り値: GuideInfoData ガイダンス情報格納クラス
    ''' [備考]
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetGuideInfo(ByVal FormID As String, ByVal HelpID As String, ByVal Control As String) As GuideInfoData

        Dim _ret As New GuideInfoData

        With GuideDS.Tables("GuideInfo")
            Dim dr As DataRow()
            ' Quotes are doubled for the DataTable filter syntax. For example, a control named A'B
            ' becomes 'A''B'.
            dr = .Select("FormID='" & Replace(FormID, "'", "''") & "' and HelpID='" & Replace(HelpID, "'", "''") & "' and Control='" & Replace(Control, "'", "''") & "'")

            ' No saved entry returns Nothing rather than an empty object, so callers must check
            ' for it.
            If dr.Length = 0 Then
                Return Nothing
            End If

            'NullReplace.Nにラップしない場合、 NullReference例外が発生
            _ret.FormID = FormID
            _ret.HelpID = HelpID
            _ret.Control = Control
            _ret.Left = NullReplace.NInt(dr(0).Item("Left"))
            _ret.Top = NullReplace.NInt(dr(0).Item("Top"))
            _ret.Width = NullReplace.NInt(dr(0).Item("Width"))
            _ret.Height = NullReplace.NInt(dr(0).Item("Height"))

            Dim tmpColumnWidth As String
            tmpColumnWidth = NullReplace.NStr(dr(0).Item("ColumnWidth"))
            Dim ary1 As String()

            ' The stored format is name=width pairs joined by commas. For example,
            ' "Code=80,Name=200" gives ColumnName {"Code","Name"} and ColumnWidth {80,200};
            ' a row saved without columns gives empty arrays.
            ary1 = tmpColumnWidth.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            ' The upper bound is Length - 1, so for an empty string Length is 0 and New String(-1)
            ' {} gives a zero-length array.
            _ret.ColumnName = New String(ary1.Length - 1) {}
            _ret.ColumnWidth = New Integer(ary1.Length - 1) {}

            Dim i As Integer
            Dim ary2 As String()
            For i = 0 To ary1.Length - 1
                ' Each pair splits on "=" into the name first and the width second.
                ary2 = ary1(i).Split("="c)
                _ret.ColumnName(i) = NullReplace.NStr(ary2(0))
                _ret.ColumnWidth(i) = NullReplace.NInt(ary2(1))
            Next

        End With

        Return _ret

    End Function

#End Region

#Region "SetGuideInfo"

    ''' <summary>
    ''' [名称]SetGuideInfo
    ''' [機能]ガイダンス情報を設定する
    ''' [引数説明] 
    ''' IN: ガイダンス情報格納クラス
    ''' OUT: なし
    ''' 戻り値: なし
    ''' [備考]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetGuideInfo(ByVal GuideInfo As GuideInfoData)

        With GuideDS.Tables("GuideInfo")

            ' 同一キーが存在した場合は削除する
            Dim dr As DataRow()
            ' Existing rows with the same three keys are deleted, so at most one row per key
            ' remains after the add below.
            dr = .Select("FormID='" & Replace(GuideInfo.FormID, "'", "''") & "' and HelpID='" & Replace(GuideInfo.HelpID, "'", "''") & "' and Control='" & Replace(GuideInfo.Control, "'", "''") & "'")
            For i As Integer = 0 To dr.Length - 1
                dr(i).Delete()
            Next
        End With

        Dim newRow As DataRow
        newRow = GuideDS.Tables("GuideInfo").NewRow
        newRow("FormID") = GuideInfo.FormID
        newRow("HelpID") = GuideInfo.HelpID
        newRow("Control") = GuideInfo.Control
        newRow("Left") = GuideInfo.Left
        newRow("Top") = GuideInfo.Top
        newRow("Width") = GuideInfo.Width
        newRow("Height") = GuideInfo.Height

        Dim sb As New System.Text.StringBuilder
        Dim selColumnWidth As String

        ' 項目名とカラム幅を読み込み設定する
        For i As Integer = 0 To GuideInfo.ColumnName.Length - 1
            If i <> 0 Then
                sb.Append(",")
            End If
            sb.Append(GuideInfo.ColumnName(i))
            sb.Append("=")
            sb.Append(GuideInfo.ColumnWidth(i))
        Next
        selColumnWidth = sb.ToString

        newRow("ColumnWidth") = selColumnWidth
        GuideDS.Tables("GuideInfo").Rows.Add(newRow)

        ' Commits the edits: the rows deleted above are removed from the table, and the new row
        ' becomes Unchanged.
        GuideDS.AcceptChanges()

    End Sub


#End Region


End Class
