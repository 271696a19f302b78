Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The remote-session file and folder dialogs, under the user's documents folder.</summary>
    Public Class FileDialogTests
        Inherits DialogTestBase

        ''' <summary>A message or input box of the VB runtime: a form of its own with OK and Cancel buttons.</summary>
        Private Shared Sub Press(ByVal f As Form, ByVal text As String)
            ' Strips the "&" mnemonic markers before matching, so a button captioned "&OK" is
            ' found by "OK". The match is a case-insensitive prefix and the first such button is
            ' clicked; if none matches, First throws and the test fails.
            f.Controls.Cast(Of Control).OfType(Of Button).First(Function(b) b.Text.Replace("&", "").StartsWith(text, StringComparison.OrdinalIgnoreCase)).PerformClick()
        End Sub

        ''' <summary>
        ''' Each WhenShown step is queued before the ShowDialog call that needs it, because
        ''' ShowDialog is modal and does not return until the steps have closed the dialog.
        ''' </summary>
        <Fact>
        Public Sub TheSaveDialogRefusesAnIllegalNameAndAddsTheDefaultExtension()
            ' A fresh folder with a random name under the documents folder, so the listing starts
            ' empty and runs do not collide; the Finally removes it with everything inside.
            Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Path.GetRandomFileName())
            Directory.CreateDirectory(folder)
            Dim refusal As String = Nothing
            Try
                WhenShown(Of JalnorexSaveFileDialog)(Sub(f)
                                                         ' A colon is not allowed in a Windows file name, so
                                                         ' OK must be refused and a separate box shown
                                                         ' instead of closing the dialog.
                                                         Find(Of Control)(f, "txtFile").Text = "a:b"
                                                         Click(f, "btnOk")
                                                     End Sub)
                ' The refusal comes as a plain Form, so it is matched by its base type and its
                ' caption is kept for the assertion after the dialog returns.
                WhenShown(Of Form)(Sub(f)
                                       refusal = f.Text
                                       Press(f, "OK")
                                   End Sub)
                ' After the refusal the same save dialog is still open and takes a second name;
                ' this step belongs to that second appearance.
                WhenShown(Of JalnorexSaveFileDialog)(Sub(f)
                                                         Find(Of Control)(f, "txtFile").Text = "r"
                                                         Click(f, "btnOk")
                                                     End Sub)
                ' DefaultExt "txt" turns the bare name "r" into "r.txt" inside InitialDirectory,
                ' which the next assertion checks.
                Using dialog As New JalnorexSaveFileDialog With {.Filter = "テキスト|*.txt", .DefaultExt = "txt", .InitialDirectory = folder}
                    Assert.Equal(DialogResult.OK, dialog.ShowDialog())
                    Assert.Equal(Path.Combine(folder, "r.txt"), dialog.FileName)
                End Using
                Assert.True(AllStepsRan())
                Assert.Equal("ファイルダイアログ", refusal)
            Finally
                Directory.Delete(folder, True)
            End Try
        End Sub

        <Fact>
        Public Sub TheFolderDialogMakesANewFolderInTheClientsExportFolder()
            ' The session context is taken before the export folder is repointed, and the dialog
            ' is built from it below.
            Dim uc As UserContextData = Context()
            Dim export As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Path.GetRandomFileName())
            ' The seeded path is read first so the Finally can put it back whatever the test does
            ' in between.
            Dim seeded As Object = RunSql("Pap05DB", "SELECT ExportFolderPath FROM M_CmmJimushoInfo WHERE JimushoID = 'Jalnorex00'")
            RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = N'" & export & "' WHERE JimushoID = 'Jalnorex00'")
            Try
                ' btnNew opens a name prompt, so the steps queue the folder dialog, then the
                ' prompt, then the folder dialog again for the final OK.
                WhenShown(Of JalnorexFolderDialog)(Sub(f) Click(f, "btnNew"))
                WhenShown(Of Form)(Sub(f)
                                       ' The prompt is matched as a plain Form, so its only text
                                       ' field is taken as the first TextBox among its controls.
                                       f.Controls.Cast(Of Control).OfType(Of TextBox).First().Text = "決算"
                                       Press(f, "OK")
                                   End Sub)
                WhenShown(Of JalnorexFolderDialog)(Sub(f) Click(f, "btnOk"))
                Using dialog As New JalnorexFolderDialog(uc)
                    Assert.Equal(DialogResult.OK, dialog.ShowDialog())
                    ' The new folder is made under the subfolder "00001" of the repointed export
                    ' folder, not in the export folder itself.
                    Assert.True(Directory.Exists(Path.Combine(export, "00001", "決算")))
                    Assert.StartsWith(Path.Combine(export, "00001"), dialog.DirectoryPath)
                End Using
                Assert.True(AllStepsRan())
            Finally
                ' The restore passes the seeded value as parameter @p0, so a NULL read before is
                ' written back as NULL.
                RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @p0 WHERE JimushoID = 'Jalnorex00'", seeded)
                If Directory.Exists(export) Then Directory.Delete(export, True)
            End Try
        End Sub

    End Class

End Namespace
