Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The progress dialog, the fixed guide of a screen and the revision notice.</summary>
    Public Class ScreenPartsTests
        Inherits DialogTestBase

        <Fact>
        Public Sub TheProgressDialogShowsOnItsOwnThreadAndReportsACancel()
            Dim owner As FormBase = OwnerForm(Context())
            Dim cancelled As Boolean = False
            Try
                ' UseCancel enables the cancel button clicked below. Maximum 10 with Value 5 is
                ' then checked on the bar.
                Dim progress As New JalnorexProgressDialog With {.Maximum = 10, .UseCancel = True, .Title = "処理中"}
                ' The handler only sets a flag, so the test can tell that Cancel was raised.
                AddHandler progress.Cancel, Sub() cancelled = True
                progress.Show(owner)
                progress.Value = 5
                ' The progress form is not created by the test directly, so it is found among the
                ' open forms by its title. The last match is taken in case an older one with the
                ' same title is still open.
                Dim form As JalnorexProgressForm = Application.OpenForms.OfType(Of JalnorexProgressForm).Last(Function(f) f.Text = "処理中")
                ' The form is touched only through Invoke, which runs the lambda on the form's own
                ' thread and waits for its result.
                Assert.Equal(5, CInt(form.Invoke(Function() Find(Of Infragistics.Win.UltraWinProgressBar.UltraProgressBar)(form, "prgProgress").Value)))
                ' Invoke returns only after the click has been handled on the dialog's thread, so
                ' the flag can be checked right away.
                form.Invoke(Sub() Find(Of Button)(form, "btnCancel").PerformClick())
                Assert.True(cancelled)
                progress.Close()
            Finally
                owner.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub TheProgressDialogShowsTheTotalPagesAskedForBeforeItOpens()
            ' Maximum and IsShowMaxPage are set before Show, so the total is on the label as soon
            ' as the form opens. 1234 is expected with a thousands separator, as "1,234".
            Dim progress As New JalnorexProgressDialog With {.Maximum = 1234, .IsShowMaxPage = True, .Title = "印刷中", .NotClosedSleep = True}
            progress.Show()
            Try
                Dim form As JalnorexProgressForm = Application.OpenForms.OfType(Of JalnorexProgressForm).Last(Function(f) f.Text = "印刷中")
                Assert.Equal("総頁数：1,234頁", CStr(form.Invoke(Function() Find(Of Label)(form, "lblMaxPage").Text)))
            Finally
                ' Dispose in Finally closes the dialog even if the label check fails.
                progress.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub TheFixedGuideShowsTheScreensTextAndThenTheFocusedFieldsText()
            Dim uc As UserContextData = Context()
            ' Removes leftovers so the insert below cannot clash with rows from an earlier run.
            RunSql("Pap05DB", "DELETE FROM M_FwkFixGuide WHERE FormID = 'frmTestGuided'")
            ' One guide row is keyed by the form's own name and holds the screen text. The other
            ' is keyed by txtName and holds the field's text.
            RunSql("Pap05DB", "INSERT INTO M_FwkFixGuide (SubSystemID, DataVersion, FormID, ControlName, GuideText) VALUES " &
                "('Nen', 0, 'frmTestGuided', 'frmTestGuided', N'社員を登録します。'), ('Nen', 0, 'frmTestGuided', 'txtName', N'氏名を入力してください。')")
            ' Name and FormID both equal the FormID and the screen's ControlName used in the guide
            ' rows above.
            Dim owner As New FormBase With {.UserContext = uc, .Name = "frmTestGuided", .FormID = "frmTestGuided", .HelpID = "frmTestGuided", .IsModalDialog = True}
            ' txtCode has no guide row of its own.
            Dim other As New JalnorexTextEditor With {.Name = "txtCode"}
            Dim name As New JalnorexTextEditor With {.Name = "txtName", .Top = 30}
            Dim guide As New JalnorexFixGuide With {.Dock = DockStyle.Bottom}
            owner.Controls.AddRange({other, name, guide})
            Try
                owner.Show()
                ' DoEvents lets Load and the first focus events run before the guide text is read.
                Application.DoEvents()
                ' Captured before the focus moves, because FixGuideString is read again
                ' afterwards.
                Dim shown As String = guide.FixGuideString
                name.Focus()
                Application.DoEvents()
                Assert.Equal("社員を登録します。", shown)
                Assert.Equal("氏名を入力してください。", guide.FixGuideString)
            Finally
                owner.Dispose()
                RunSql("Pap05DB", "DELETE FROM M_FwkFixGuide WHERE FormID = 'frmTestGuided'")
            End Try
        End Sub

        ''' <summary>The notice of revision 25.1 of the year-end subsystem: shown once, then not while "do not show again" is ticked.</summary>
        <Fact>
        Public Sub TheRevisionNoticeShowsItsTextOnceAndNotAgainWhenTicked()
            Dim uc As UserContextData = Context()
            ' The version appears in the settings file name below, SprNen9901.ini, which the
            ' finally block deletes.
            uc.SubSystemVersion = 9901
            Dim owner As FormBase = OwnerForm(uc)
            Dim note As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
            File.WriteAllText(note, "年末調整の改正に対応しました。")
            Dim ini As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalnorexSoftware", "ePAP", "SprNen9901.ini")
            Dim text As String = Nothing
            Try
                WhenShown(Of frmKaiseiSplash)(Sub(f)
                                                  ' Looks up the text box under either of two names
                                                  ' and takes the first one found. Only its text is
                                                  ' needed.
                                                  text = f.Controls.Find("txtGaiyoText", True).Concat(f.Controls.Find("txtGaiyo", True)).First().Text
                                                  ' Ticking "do not show again" before closing is what
                                                  ' must suppress the second showing.
                                                  Find(Of CheckBox)(f, "chkNextOff").Checked = True
                                                  Click(f, "btnClose")
                                              End Sub)
                Call New frmKaiseiSplash().ShowDialog(2025, note, "", owner)
                Assert.True(AllStepsRan())
                Assert.Equal("年末調整の改正に対応しました。", text)
                ' If the dialog appeared, this step would close it. AllStepsRan being False shows
                ' that it never did.
                WhenShown(Of frmKaiseiSplash)(Sub(f) f.Close())
                Call New frmKaiseiSplash().ShowDialog(2025, note, "", owner)
                Assert.False(AllStepsRan())
                ' Showing the notice must leave the context's version as it was set.
                Assert.Equal(9901, uc.SubSystemVersion)
            Finally
                owner.Dispose()
                File.Delete(note)
                ' Removing the settings file keeps the ticked state from suppressing the notice in
                ' later runs.
                If File.Exists(ini) Then File.Delete(ini)
            End Try
        End Sub

        ''' <summary>Revision 25.1 is newer than the 9.1 last seen: its notice shows although "do not show again" was ticked.</summary>
        <Fact>
        Public Sub ANewerRevisionShowsItsNoticeAlthoughTheLastOneWasTicked()
            Dim uc As UserContextData = Context()
            ' A different version from the test above gives this test a settings file of its own,
            ' SprNen9902.ini.
            uc.SubSystemVersion = 9902
            Dim owner As FormBase = OwnerForm(uc)
            Dim note As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
            File.WriteAllText(note, "年末調整の改正に対応しました。")
            Dim ini As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalnorexSoftware", "ePAP", "SprNen9902.ini")
            Try
                ' The folder may not exist yet, and the settings are written before any dialog
                ' runs.
                Directory.CreateDirectory(Path.GetDirectoryName(ini))
                ' These two entries record 9.1.0 as the revision last seen with the box ticked,
                ' the kind of state that suppressed the second showing in the test above.
                Jalnorex.Pap05.Framework.Library.IniFileUtil.SetIni("ｽﾌﾟﾗｯｼｭﾌﾗｸﾞ", "REV", "9.1.0", ini)
                Jalnorex.Pap05.Framework.Library.IniFileUtil.SetIni("ｽﾌﾟﾗｯｼｭﾌﾗｸﾞ", "CHK", "ON", ini)
                WhenShown(Of frmKaiseiSplash)(Sub(f) Click(f, "btnClose"))
                Call New frmKaiseiSplash().ShowDialog(2025, note, "", owner)
                ' True here means the dialog appeared despite the ticked state.
                Assert.True(AllStepsRan())
            Finally
                owner.Dispose()
                File.Delete(note)
                If File.Exists(ini) Then File.Delete(ini)
            End Try
        End Sub

    End Class

End Namespace
