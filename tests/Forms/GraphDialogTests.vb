Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>A chart screen of a subsystem: version 1 of its saved layout.</summary>
    Public Class TestGraphScreen
        Inherits frmFwkGraphBase
        ''' <summary>
        ''' ReturnFormID in the load test comes back as this class's name, and saves made here carry
        ''' version "1".
        ''' </summary>
        Public Sub New()
            FormVersion = "1"
        End Sub
    End Class

    ''' <summary>The save and load dialogs of the chart screens, on saves in the client's export folder.</summary>
    Public Class GraphDialogTests
        Inherits DialogTestBase

        ''' <summary>
        ''' Set by SeedSave and read by ClearSaves, so each test that seeds must clear in its
        ''' Finally.
        ''' </summary>
        Private m_Export As String
        ''' <summary>The office's export folder as seeded.</summary>
        Private ReadOnly m_Seeded As Object = RunSql("Pap05DB", "SELECT ExportFolderPath FROM M_CmmJimushoInfo WHERE JimushoID = 'Jalnorex00'")

        ''' <summary>A save "A" of TestGraphScreen, made by the screen itself.</summary>
        Private Function SeedSave(ByVal uc As UserContextData) As String
            ' Unlike the file dialog tests this export folder lives under the temp path; the
            ' random name keeps runs apart.
            m_Export = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = N'" & m_Export & "' WHERE JimushoID = 'Jalnorex00'")
            ' Saves are expected in a fixed chart subfolder of the client folder "00001", and this
            ' path is handed back for the assertions.
            Dim folder As String = Path.Combine(m_Export, "00001", "グラフデータ")
            Using screen As New TestGraphScreen With {.UserContext = uc}
                ' The save is written by the screen's own SaveChartData, so the dialogs see a file
                ' in the real save format rather than a hand-made one.
                screen.SaveChartData(Path.Combine(folder, "A.Zip"), "A")
            End Using
            Return folder
        End Function

        ''' <summary>
        ''' Puts the seeded export path back before deleting the temp tree. xUnit makes a new
        ''' instance for every test, so m_Seeded holds the value read before that test changed
        ''' anything.
        ''' </summary>
        Private Sub ClearSaves()
            RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @p0 WHERE JimushoID = 'Jalnorex00'", m_Seeded)
            If Directory.Exists(m_Export) Then Directory.Delete(m_Export, True)
        End Sub

        ''' <summary>
        ''' Joins column 0 of every row of the list sheet. With the single seed this gives "A", and
        ''' with no rows the range is empty and the result is "".
        ''' </summary>
        Private Shared Function Names(ByVal f As Form) As String
            Dim sheet As GrapeCity.Win.ElTabelle.Sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "shtMain")
            Return String.Join(",", Enumerable.Range(0, sheet.MaxRows).Select(Function(r) CStr(sheet(0, r).Value)))
        End Function

        ''' <summary>
        ''' Saving under an existing name must ask first. Answering No leaves the save dialog open
        ''' for another name.
        ''' </summary>
        <Fact>
        Public Sub ASaveUnderAnExistingNameIsAskedForAndANewNameIsHandedBack()
            Dim uc As UserContextData = Context()
            Dim folder As String = SeedSave(uc)
            Dim owner As FormBase = OwnerForm(uc)
            Dim listed As String = Nothing, asked As String = Nothing
            Try
                WhenShown(Of frmFwkGraphSaveDialog)(Sub(f)
                                                        listed = Names(f)
                                                        ' "A" is the name SeedSave used, so Save must raise
                                                        ' the overwrite question.
                                                        Find(Of Control)(f, "txtFileName").Text = "A"
                                                        Click(f, "btnSave")
                                                    End Sub)
                WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                    asked = MessageText(f)
                                                    ' No declines the overwrite, which is why a third
                                                    ' step is queued for the save dialog's reappearance.
                                                    Click(f, "btnNo")
                                                End Sub)
                WhenShown(Of frmFwkGraphSaveDialog)(Sub(f)
                                                        Find(Of Control)(f, "txtFileName").Text = "B"
                                                        Click(f, "btnSave")
                                                    End Sub)
                Dim dialog As New frmFwkGraphSaveDialog
                ' Shown through the FormController with an owner screen built from the same
                ' context, which is where the dialog finds the export folder.
                FormController.Instance.ShowDialog(dialog, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("A", listed)
                Assert.StartsWith("すでに同名のファイルが存在します。", asked)
                Assert.Equal("B", dialog.ReturnSaveName)
                ' Both sides go through GetFullPath after the backslashes are swapped, so a mix of
                ' separators in ReturnPath still compares equal to folder\B.Zip.
                Assert.Equal(Path.GetFullPath(Path.Combine(folder, "B.Zip")), Path.GetFullPath(dialog.ReturnPath.Replace("\", "/")))
            Finally
                owner.Dispose()
                ClearSaves()
            End Try
        End Sub

        ''' <summary>
        ''' Two separate showings of the load dialog, each checked with its own AllStepsRan, so
        ''' steps left over from the first could not satisfy the second.
        ''' </summary>
        <Fact>
        Public Sub AfterADeleteIsCancelledTheNextCancelClosesAndALoadHandsBackTheSave()
            Dim uc As UserContextData = Context()
            SeedSave(uc)
            Dim owner As FormBase = OwnerForm(uc)
            Try
                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f) Click(f, "btnDelete"))
                ' No on the delete question keeps the save, so the next showing can still load
                ' "A".
                WhenShown(Of frmFwkMessageInfo)(Sub(f) Click(f, "btnNo"))
                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f) Click(f, "btnCancel"))
                ' Cancel after a declined delete ends the dialog with DialogResult.Cancel and no
                ' second question.
                Assert.Equal(DialogResult.Cancel, FormController.Instance.ShowDialog(New frmFwkGraphLoadDialog, owner))
                Assert.True(AllStepsRan())

                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f) Click(f, "btnLoad"))
                Dim dialog As New frmFwkGraphLoadDialog
                Assert.Equal(DialogResult.OK, FormController.Instance.ShowDialog(dialog, owner))
                Assert.True(AllStepsRan())
                Assert.Equal("A", dialog.ReturnSaveName)
                ' The form ID handed back is the name of the screen class that made the save, not
                ' a name typed by the user.
                Assert.Equal("TestGraphScreen", dialog.ReturnFormID)
            Finally
                owner.Dispose()
                ClearSaves()
            End Try
        End Sub

        <Fact>
        Public Sub TheLoadListsTheSavesBesideAZipThatIsNoSave()
            Dim uc As UserContextData = Context()
            ' A file with the .Zip extension that is plain text sits beside the real save; the
            ' list must skip it and still show "A".
            File.WriteAllText(Path.Combine(SeedSave(uc), "B.Zip"), "no archive")
            Dim owner As FormBase = OwnerForm(uc)
            Dim listed As String = Nothing
            Try
                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f)
                                                        listed = Names(f)
                                                        Click(f, "btnCancel")
                                                    End Sub)
                ' The dialog is only opened to capture its list; the step cancels it at once.
                FormController.Instance.ShowDialog(New frmFwkGraphLoadDialog, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("A", listed)
            Finally
                owner.Dispose()
                ClearSaves()
            End Try
        End Sub

        <Fact>
        Public Sub ADeleteRemovesTheSaveAndTheListKeepsItsHeadings()
            Dim uc As UserContextData = Context()
            SeedSave(uc)
            Dim owner As FormBase = OwnerForm(uc)
            Dim shown As String = Nothing
            Try
                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f) Click(f, "btnDelete"))
                ' Yes confirms the delete, after which the load dialog is shown again with the
                ' refreshed list.
                WhenShown(Of frmFwkMessageInfo)(Sub(f) Click(f, "btnYes"))
                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f)
                                                        Dim sheet As GrapeCity.Win.ElTabelle.Sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "shtMain")
                                                        ' Names gives "" once the only save is gone, so the
                                                        ' expected text starts with "|" and is followed by
                                                        ' the four column captions, which must survive an
                                                        ' empty list.
                                                        shown = Names(f) & "|" & String.Join(",", Enumerable.Range(0, 4).Select(Function(c) sheet.ColumnHeaders(c).Caption))
                                                        Click(f, "btnCancel")
                                                    End Sub)
                FormController.Instance.ShowDialog(New frmFwkGraphLoadDialog, owner)
                Assert.True(AllStepsRan())
                Assert.Equal("|名称,バージョン,保存日,ステータス", shown)
            Finally
                owner.Dispose()
                ClearSaves()
            End Try
        End Sub

        ''' <summary>The X labels and values of the chart on a graph screen.</summary>
        Private Shared Function Drawn(ByVal f As Form) As String
            ' The chart control is searched for by name through all nested controls, and Single
            ' fails the test unless exactly one JalnorexChart has that name.
            Dim cht As C1.Win.C1Chart.C1Chart = f.Controls.Find("chtShain", True).OfType(Of JalnorexChart).Single.chtControl
            ' The result is the X labels joined by commas, a space, then the Y values of the first
            ' series, e.g. two labels and values 1 and 2 give "label1,label2 1,2".
            Return String.Join(",", cht.ChartArea.AxisX.ValueLabels.Select(Function(v) v.Text)) & " " &
                   String.Join(",", cht.ChartGroups(0).ChartData.SeriesList(0).PointData.Select(Function(p) p.Y))
        End Function

        <Fact>
        Public Sub TheGraphEntryChartsTheClientsEmployeesAndSavesAndLoadsThemInTheSeededExportFolder()
            ' the top menu after u1's login, as the program opens it
            Dim uc As New UserContextData With {.JimushoID = "Jalnorex00"}
            ' The user context is built by hand as a login would leave it, and is set on the
            ' FormController before the guide data is loaded and the top menu opened.
            uc.User.UserID = "u1"
            FormController.Instance.UserContext = uc
            GuideController.Instance.Load()
            FormController.Instance.Open("frmCmmTopMenu", Nothing)
            ' The opened menu is the root node's form; its context is the one the graph screen
            ' inherits.
            Dim menu As FormBase = FormController.Instance.RootNode.Form
            ' the client chosen in the client select
            With menu.UserContext.Komonsaki
                ' The client is set directly on the menu's context in place of picking it in the
                ' client select.
                .KomonsakiID = "00001"
                .NaibuID = 1
                .Name = "株式会社サンプル商事"
            End With
            ' The seeded export folder is used unchanged here, so the cleanup deletes only the
            ' chart subfolder and leaves the rest of the seeded folder alone.
            Dim folder As String = Path.Combine(Convert.ToString(m_Seeded), "00001", "グラフデータ")
            Try
                Find(Of Button)(menu, "btnGraph").PerformClick()
                ' The click opens the graph screen without blocking, so the message queue is
                ' pumped once before searching OpenForms for it.
                Application.DoEvents()
                Dim graph As FormBase = Application.OpenForms.OfType(Of frmFwkGraphBase).Single
                Assert.Equal("frmCmmShainGraph", graph.FormID)
                Assert.Equal("2024年分,2025年分 1,2", Drawn(graph))

                WhenShown(Of frmFwkGraphSaveDialog)(Sub(f)
                                                        Find(Of Control)(f, "txtFileName").Text = "A"
                                                        Click(f, "btnSave")
                                                    End Sub)
                ' F10 on the graph screen opens the save dialog, answered by the step queued just
                ' above.
                PressKey(graph, Keys.F10)
                Assert.True(AllStepsRan())
                Assert.True(File.Exists(Path.Combine(folder, "A.Zip")))

                WhenShown(Of frmFwkGraphLoadDialog)(Sub(f) Click(f, "btnLoad"))
                ' F11 opens the load dialog, and Load reopens the saved chart as a screen of its
                ' own.
                PressKey(graph, Keys.F11)
                Assert.True(AllStepsRan())
                Dim loaded As FormBase = Application.OpenForms.OfType(Of frmFwkGraphBase).Single
                ' The loaded chart is a new form instance. Single just before shows the first
                ' graph screen is no longer open, yet the drawing must match the one saved.
                Assert.NotSame(graph, loaded)
                Assert.Equal("2024年分,2025年分 1,2", Drawn(loaded))
            Finally
                menu.Dispose()
                If Directory.Exists(folder) Then Directory.Delete(folder, True)
            End Try
        End Sub

        <Fact>
        Public Sub TheChartImagesAreWrittenWhereTheChartSaysTheyAre()
            Dim chart As New JalnorexChart
            ' One point is added so the chart has something to draw before the images are written.
            chart.chtControl.ChartGroups(0).ChartData.SeriesList.AddNewSeries().PointData = {New PointF(1, 3)}
            chart.GraphImageCreate()
            Try
                Assert.True(File.Exists(chart.GraphImagePath))
                Assert.True(File.Exists(chart.GraphImagePath_Monochrome))
            Finally
                ' Both image files are removed and the chart disposed even when an assertion
                ' fails.
                File.Delete(chart.GraphImagePath)
                File.Delete(chart.GraphImagePath_Monochrome)
                chart.Dispose()
            End Try
        End Sub

    End Class

End Namespace
