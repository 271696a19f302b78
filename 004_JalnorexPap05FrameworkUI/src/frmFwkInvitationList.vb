' Lists pending invitations read from the XML files in the RemoteCtrl folder under the registry
' install position, and launches startInvitation.exe for the one chosen. On load, each file's
' InvitationTable rows are checked against the current time. Expired rows have their user file and
' incident file removed. Live rows of other Windows accounts fill an in-memory table that is bound
' to the grid, together with the path of the file they came from. OK or a double-click passes that
' hidden path to the executable and closes the form, and the help link opens a CHM from the same
' install position.
Option Strict Off
Option Explicit On

Imports Jalnorex.Pap05.Framework.Library
Imports System.IO

<Global.Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("3.40.8")> Partial Public Class frmFwkInvitationList
    Inherits Jalnorex.Pap05.Framework.UI.FormBase

    ''' <summary>
    ''' 待機者一覧のテンプレート（InvitationTable の列に対応。xmlFile は非表示でキー "xmlFile"）
    ''' </summary>
    Private Shared Function StandByPersonTemplate() As GrapeCity.Win.ElTabelle.TemplateData
        Dim fields As String() = {"userID", "userName", "windowsAccount", "xmlFile"}
        Dim captions As String() = {"ユーザーID", "ユーザー名", "Windowsアカウント", ""}
        ' A width of 0 keeps the xmlFile column out of sight while its cell stays readable by key
        ' in PracticeEXE.
        Dim widths As Integer() = {100, 150, 140, 0}
        Dim t As New GrapeCity.Win.ElTabelle.Template(fields.Length, 1, 1, 1)
        For c As Integer = 0 To fields.Length - 1
            t.ColumnHeaders(c, 0).Caption = captions(c)
            t.Cells(c, 0).DataField = fields(c)
            t.Cells(c, 0).Key = fields(c)
            t.Cells.SetColumnWidth(c, widths(c))
        Next
        Return New GrapeCity.Win.ElTabelle.TemplateData With {.Template = t}
    End Function

	Private Sub frmFwkInvitationList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dataTable As New DataTable("InvitationTable")
        dataTable.Columns.Add("userID", GetType(String))
        dataTable.Columns.Add("userName", GetType(String))
        dataTable.Columns.Add("windowsAccount", GetType(String))
        dataTable.Columns.Add("xmlFile", GetType(String))

        Dim dataRow As DataRow
        Dim InvitationListDir As String
        ' Each file is read in its own Try, so an unreadable file, a missing table or column, or a
        ' bad date skips the rest of that file, and later files are still read.
        Try
            InvitationListDir = RegUtil.GetSettingString("InstallPosition", "InstallInfo")
            ' The trailing separator lets the userID file name be appended directly by
            ' concatenation further down.
            InvitationListDir = Path.Combine(InvitationListDir, "RemoteCtrl\")
            If Not Directory.Exists(InvitationListDir) Then
                ' Creating the folder lets GetFiles succeed on first use; an empty folder yields
                ' no rows, so OK is disabled.
                Directory.CreateDirectory(InvitationListDir)
            End If
            Dim fileArray As String() = Directory.GetFiles(InvitationListDir, "*.XML")
            Dim XMLFileName As String
            For Each XMLFileName In fileArray
                Try
                Dim line As Integer = 0
                Dim dataSet As New DataSet()
                ' ReadXml loads the whole file into memory, so deleting this same file for an
                ' expired row does not disturb the loop.
                dataSet.ReadXml(XMLFileName)
                Dim dr As DataRow
                For Each dr In dataSet.Tables("InvitationTable").Rows
                    If CType(dr("timelimit"), Date) < Now Then
                        Dim changedCcmFile As String
                        changedCcmFile = InvitationListDir & CType(dr("userID"), String) & ".XML"
                        ' Clearing attributes first lets a read-only file be deleted; a path that
                        ' resolves outside the folder is left alone.
                        If IsInsideFolder(InvitationListDir, changedCcmFile) AndAlso File.Exists(changedCcmFile) Then
                            File.SetAttributes(changedCcmFile, FileAttributes.Normal)
                            File.Delete(changedCcmFile)
                        End If
                        If IsInsideFolder(InvitationListDir, CType(dr("incidentFile"), String)) AndAlso File.Exists(CType(dr("incidentFile"), String)) Then
                            File.SetAttributes(CType(dr("incidentFile"), String), FileAttributes.Normal)
                            File.Delete(CType(dr("incidentFile"), String))
                        End If
                    Else
                        ' Invitations owned by the signed-in Windows account are not offered to
                        ' that account.
                        If SystemInformation.UserName <> CType(dr("windowsAccount"), String) Then
                            dataRow = dataTable.NewRow
                            dataRow("userID") = CType(dr("userID"), String)
                            dataRow("userName") = CType(dr("userName"), String)
                            dataRow("windowsAccount") = CType(dr("windowsAccount"), String)
                            ' The row keeps the path of the XML file it was read from, not its
                            ' incidentFile value, and that path is what gets launched.
                            dataRow("xmlFile") = XMLFileName
                            dataTable.Rows.Add(dataRow)
                        End If
                    End If
                Next
                Catch fileEx As Exception
                    ' This file is logged and skipped, and the remaining files are still listed.
                    Logger.Instance.WriteLine(LogLevel.Error, fileEx.ToString)
                End Try
            Next

            shtStandByPerson.DataSource = dataTable
            shtStandByPerson.Controller.InitCell()
            ' Disabling OK also stops the double-click handler, which checks btnOK.Enabled.
            If dataTable.Rows.Count = 0 Then
                btnOK.Enabled = False
            End If
        Catch ex As Exception
            UIUtil.ShowErrorMessage("リモートアシスタンス起動中にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
        End Try

    End Sub

    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean
        Try
            Dim fullBase As String = Path.GetFullPath(baseDir)
            ' The separator is appended so a sibling such as "C:\App\RemoteCtrlX\a.XML" does not
            ' pass the prefix test against "C:\App\RemoteCtrl".
            If Not fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                fullBase &= Path.DirectorySeparatorChar
            End If
            Dim fullTarget As String = Path.GetFullPath(target)
            ' The comparison uses resolved paths and ignores case. For example,
            ' "C:\App\RemoteCtrl\..\x.XML" resolves to "C:\App\x.XML" and fails, and the folder
            ' itself fails the length check.
            Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase) AndAlso fullTarget.Length > fullBase.Length
        Catch ex As Exception
            ' Any path GetFullPath rejects, including Nothing, counts as outside.
            Return False
        End Try
    End Function

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        PracticeEXE()
    End Sub

    Public Sub PracticeEXE()
        Dim processName As String
        Dim installDir As String
        Dim incidentFile As String
        Dim proc As Process
        Try
            installDir = RegUtil.GetSettingString("InstallPosition", "InstallInfo")
            ' The stored install position is joined without a separator, so it must already end in
            ' one.
            processName = installDir & "ePAP\System\startInvitation.exe"
            ' The hidden xmlFile cell of the active row is read and then quoted, so a path
            ' containing spaces reaches the executable as one argument.
            incidentFile = shtStandByPerson.Item(shtStandByPerson.ActivePosition.MRow, "xmlFile").Text
            proc = Process.Start(processName, "OpenFile """ & incidentFile & """")
            ' The form closes only after Process.Start returns; if the start fails, the message is
            ' shown and the form stays open.
            Me.Close()
        Catch ex As Exception
            UIUtil.ShowErrorMessage("リモートアシスタンス起動中にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
        End Try
    End Sub

    Private Sub shtStandByPerson_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles shtStandByPerson.CellDoubleClick
        If Not btnOK.Enabled Then Return
        PracticeEXE()
    End Sub

    Private Sub llbHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelp.LinkClicked
        Dim HelpDirectory As String
        Dim installDir As String = RegUtil.GetSettingString("InstallPosition", "InstallInfo")
        HelpDirectory = installDir & "ePAP\Help\CmmRemote.chm"
        Help.ShowHelp(Me.lblHelp, HelpDirectory)
    End Sub
End Class
