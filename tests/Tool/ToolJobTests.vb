Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports NenAIOCRSupportTool
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

''' <summary>
''' The jobs of the program 003 through its own forms as a user drives them, on the seeded machine
''' (scripts/env.d: SQL Server, web and ScanSnap Home stand-ins, registry). Each form is shown modally as
''' Main shows it; a timer on the modal loop answers every message box (keeping its text) and runs the
''' steps in turn, each once the form it names is open and no step of its own is still running on it.
''' </summary>
Public Class ToolJobTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact, so StartLikeTheProgram runs again
    ''' before every test, not once for the class.
    ''' </summary>
    Public Sub New()
        StartLikeTheProgram()
    End Sub

    ''' <summary>
    ''' Reads the non-public nested MessageBoxForm type of the Windows Forms MessageBox and its
    ''' msgbox_text field. Drive uses DeclaringType to recognise an open message box and GetValue to
    ''' read its text. If either member is absent, GetNestedType or GetField returns Nothing and the
    ''' type initializer fails with a NullReferenceException.
    ''' </summary>
    Private Shared ReadOnly MessageText As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
    ''' <summary>
    ''' The data library root that the storage screen shows and fills, under the EPAP_STATE folder.
    ''' If that variable is unset, Path.Combine receives Nothing and throws ArgumentNullException
    ''' while the class initializes.
    ''' </summary>
    Private Shared ReadOnly OcrRoot As String = Path.Combine(Environment.GetEnvironmentVariable("EPAP_STATE"), "ePAP", "DataLib", "年末調整AI-OCR読取書類")

    ''' <summary>
    ''' Target picks the open form a step applies to. Drive then runs Act on that form's message
    ''' loop.
    ''' </summary>
    Private Class [Step]
        Public Target As Func(Of Form, Boolean)
        Public Act As Action(Of Form)
    End Class

    ''' <summary>
    ''' The match uses TypeOf, so a subclass of T also matches. The cast is done once, inside Act.
    ''' </summary>
    Private Shared Function [On](Of T As Form)(act As Action(Of T)) As [Step]
        Return New [Step] With {.Target = Function(f) TypeOf f Is T, .Act = Sub(f) act(CType(f, T))}
    End Function

    ''' <summary>A step that types text into a box of form T (Nothing leaves it as it is), then clicks one of its buttons.</summary>
    Private Shared Function Enter(Of T As Form)(box As Func(Of T, TextBox), text As String, button As Func(Of T, Button)) As [Step]
        Return [On](Of T)(Sub(f)
                              ' button(f) is evaluated only after the text is set and just before
                              ' the click. A selector can therefore do setup at that moment, as
                              ' the cloud login test does when it writes the maintenance schedule.
                              If text IsNot Nothing Then box(f).Text = text
                              button(f).PerformClick()
                          End Sub)
    End Function

    ''' <summary>
    ''' Runs body, which shows the first form, with the steps; returns the texts of the message boxes. The forms the steps
    ''' acted on are disposed after (a form Mono finalizes at unload throws once GDI+ is gone).
    ''' </summary>
    Private Shared Function Drive(body As Action, ParamArray steps() As [Step]) As List(Of String)
        ' messages keeps box texts in the order they appeared. running holds forms whose
        ' dispatched step has not yet returned. touched holds every form a step acted on, so those
        ' forms can be disposed afterwards.
        Dim messages As New List(Of String), running As New List(Of Form), touched As New HashSet(Of Form)
        ' done counts steps dispatched, not steps finished. ticks counts timer ticks at 100 ms
        ' each, so the 600-tick limit below is about 60 seconds.
        Dim done = 0, ticks = 0
        ' A Windows Forms Timer ticks on the UI thread's message loop, so it keeps firing inside
        ' the nested ShowDialog loops opened by body and by the steps. Because everything runs on
        ' that one thread, the lists are shared without locks.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ticks += 1
                    ' OpenForms also holds hidden forms. Only visible ones are candidates for a
                    ' message box or a step.
                    Dim open = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                    ' A shown message box takes priority over steps. While one is up, no step is
                    ' dispatched, and each box is closed one tick after it appears.
                    Dim box = open.FirstOrDefault(Function(f) MessageText.DeclaringType.IsInstanceOfType(f))
                    If box IsNot Nothing Then
                        messages.Add(CStr(MessageText.GetValue(box)))
                        box.Close()
                    ElseIf ticks > 600 Then
                        ' This is the watchdog. Closing every visible form unwinds the modal loops
                        ' so body can return. Undispatched steps then make the final Assert.Equal
                        ' on done fail instead of hanging the run.
                        open.ForEach(Sub(f) f.Close())
                    ElseIf done < steps.Length Then
                        Dim s = steps(done)
                        ' LastOrDefault picks the most recently opened matching form. A form whose
                        ' previous step is still running is skipped. Example: in the folder test,
                        ' the first storage step's click opens the client chooser modally and does
                        ' not return until the chooser closes. Until then the storage form stays
                        ' in running, so the third step waits for it.
                        Dim target = open.LastOrDefault(Function(f) s.Target(f) AndAlso Not running.Contains(f))
                        If target IsNot Nothing Then
                            ' done is incremented before the action is posted, so a later tick
                            ' cannot dispatch the same step again.
                            done += 1
                            touched.Add(target)
                            running.Add(target)
                            ' BeginInvoke lets the Tick handler return before the action runs. The
                            ' action may open a modal dialog and nest a message loop in which
                            ' later ticks keep driving the steps.
                            target.BeginInvoke(Sub()
                                                   s.Act(target)
                                                   ' This runs only after Act returns, which means
                                                   ' after any dialog it showed modally has closed.
                                                   ' Only then can the next step target this form.
                                                   running.Remove(target)
                                               End Sub)
                        End If
                    End If
                End Sub
            ' The timer must start before body, because body blocks in ShowDialog until the first
            ' form closes. From then on the timer drives everything.
            timer.Start()
            body()
        End Using
        ' Disposal happens after the Using block has stopped and disposed the timer, so no tick
        ' can reach a disposed form.
        For Each f In touched
            f.Dispose()
        Next
        ' Fails when a step's form never appeared or the watchdog closed the forms before every
        ' step was dispatched.
        Assert.Equal(steps.Length, done)
        Return messages
    End Function

    Private Shared Function Storage(ParamArray steps() As [Step]) As List(Of String)
        ' strcCloudInfo is shared static state that the cloud tests set. Resetting it here makes
        ' the storage screen take the non-cloud path whatever ran before.
        ScanSnapCommonUtil.strcCloudInfo.isCloud = False
        Return Drive(Sub() Call New frmScanSnapDataStorage().ShowDialog(), steps)
    End Function

    ''' <summary>Where the Explorer stand-in (stubs/Explorer) notes each folder it is handed.</summary>
    Private Shared ReadOnly ExplorerLog As String = Path.Combine(Path.GetTempPath(), "explorer.log")

    ''' <summary>The folders the Explorer stand-in was handed since ExplorerLog was deleted, once it has started.</summary>
    Private Shared Function Explored() As String()
        ' Polls up to 50 times at 100 ms, about 5 seconds, because the log can be written after
        ' the step that triggered it has returned. If the file never appears, an empty array is
        ' returned.
        For i = 1 To 50
            If File.Exists(ExplorerLog) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return If(File.Exists(ExplorerLog), File.ReadAllLines(ExplorerLog), New String() {})
    End Function

    Private Shared Function Tree(root As String) As String()
        ' Lists every folder below root. Substring drops the root and its separator, and ordinal
        ' sorting keeps the order fixed. The expected values use '/', so the comparison relies on
        ' the platform's separator being '/'.
        Return Directory.GetDirectories(root, "*", SearchOption.AllDirectories).Select(Function(d) d.Substring(root.Length + 1)).OrderBy(Function(d) d, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub MainGoesFromTheEditionChoiceThroughTheOfficeLoginToTheStorageScreenAndEnds()
        Dim seen As New List(Of String)
        ' Main shows the edition choice first. The three steps then follow the path it takes:
        ' choice, office login, storage screen.
        Dim messages = Drive(AddressOf NenAIOCRSupportTool.Main.Main,
            [On](Of frmNenAIOCROperationSelect)(Sub(f)
                                                   ' "True True True" means both editions are offered
                                                   ' and the non-cloud one is preselected, so Next goes
                                                   ' to the office login.
                                                   seen.Add(String.Join(" ", f.rdbePAP.Enabled, f.rdbePAPCloud.Enabled, f.rdbePAP.Checked))
                                                   f.btnNext.PerformClick()
                                               End Sub),
            [On](Of frmePAPLogin)(Sub(f)
                                     seen.Add(f.txtUserID.Text)
                                     f.btnLogin.PerformClick()
                                 End Sub),
            [On](Of frmScanSnapDataStorage)(Sub(f)
                                               ' Backslashes are normalized so the text can be
                                               ' compared with OcrRoot built by Path.Combine.
                                               seen.Add(f.lblDatalibPath.Text.Replace("\", "/"))
                                               f.btnEnd.PerformClick()
                                           End Sub))
        ' An empty list shows that the whole path ran without a single message box.
        Assert.Empty(messages)
        Assert.Equal({"True True True", "u1", "データライブラリ：" & OcrRoot}, seen)
    End Sub

    <Fact>
    Public Sub OfficeLoginRefusesAnEmptyIdAnUnknownIdAndAClientUser()
        Dim result As DialogResult
        ' Each attempt is answered by a message box while the login form stays open for the next
        ' attempt. The dialog ends with Cancel, not OK.
        Dim messages = Drive(Sub() result = New frmePAPLogin().ShowDialog(),
            Enter(Of frmePAPLogin)(Function(f) f.txtUserID, " ", Function(f) f.btnLogin),
            Enter(Of frmePAPLogin)(Function(f) f.txtUserID, "nobody", Function(f) f.btnLogin),
            Enter(Of frmePAPLogin)(Function(f) f.txtUserID, "k1", Function(f) f.btnLogin))
        ' The single space in the first attempt gets the same message as an empty ID, so a blank
        ' ID counts as empty.
        Assert.Equal({"ユーザIDを入力してください。", "指定したユーザIDは登録されていません。", "顧問先ユーザは本ツールを使用することはできません。"}, messages)
        Assert.Equal(DialogResult.Cancel, result)
    End Sub

    <Fact>
    Public Sub CloudLoginStopsOnAWrongPasswordAndRunningMaintenanceAndGoesOnToTheGroupDatabaseAfterAForecast()
        Dim schedule = Path.Combine(Environment.GetEnvironmentVariable("WEB_STATE"), "maintenance")
        ' Writes a one-hour window as start and end times in sortable "s" format. For example, -10
        ' means the window started ten minutes ago, and 30 means it starts in half an hour.
        Dim maintenance = Sub(fromNow As Integer) File.WriteAllText(schedule, Date.Now.AddMinutes(fromNow).ToString("s") & " " & Date.Now.AddMinutes(fromNow + 60).ToString("s"))
        Dim continueShown As New List(Of Boolean), result As DialogResult
        ' Controls.Find searches nested controls too. Taking (0) assumes a control with that name
        ' exists; otherwise it throws IndexOutOfRangeException.
        Dim answer = Function(button As String) [On](Of frmFwkMaintenance)(
            Sub(f)
                continueShown.Add(f.Controls.Find("btnContinue", True)(0).Visible)
                CType(f.Controls.Find(button, True)(0), Button).PerformClick()
            End Sub)
        ' Makes the login take the cloud path. The Finally block puts this back, together with the
        ' ForceCloud flags.
        ScanSnapCommonUtil.strcCloudInfo.isCloud = True
        Try
            ' Flow of the attempts: the wrong password gives only a message box. The right
            ' password, with maintenance already running, opens the maintenance form without
            ' Continue, and the test closes it. The retry keeps the typed password (Nothing) and
            ' meets a forecast, where Continue is shown and lets the login finish.
            Dim messages = Drive(Sub() result = New frmePAPCloudLogin().ShowDialog(),
                Enter(Of frmePAPCloudLogin)(Function(f) f.txtPassWord, "wrong", Function(f) f.btnLogin),
                Enter(Of frmePAPCloudLogin)(Function(f) f.txtPassWord, "cloud-pass1", Function(f)
                                                                                         maintenance(-10)
                                                                                         Return f.btnLogin
                                                                                     End Function),
                answer("btnClose"),
                Enter(Of frmePAPCloudLogin)(Function(f) f.txtPassWord, Nothing, Function(f)
                                                                                   maintenance(30)
                                                                                   Return f.btnLogin
                                                                               End Function),
                answer("btnContinue"))
            Assert.Equal({"ユーザーIDまたはパスワードが正しくありません。"}, messages)
            ' False matches the running window, where only Close is offered. True matches the
            ' forecast.
            Assert.Equal({False, True}, continueShown)
            Assert.Equal(DialogResult.OK, result)
            ' The login stores the user, the group, and that group's database settings in the
            ' shared strcCloudInfo. The password is compared after DecryptString.
            Assert.Equal({"cloud01", "G0001", "127.0.0.1,14330", "Pap05DB", "P@ssw0rd"},
                         {ScanSnapCommonUtil.strcCloudInfo.userID, ScanSnapCommonUtil.strcCloudInfo.groupID, ScanSnapCommonUtil.strcCloudInfo.dbServer,
                          ScanSnapCommonUtil.strcCloudInfo.pap05DBName, New ScanSnapDataLogic().DecryptString(ScanSnapCommonUtil.strcCloudInfo.dbPassWord, "<DECRYPTION_KEY>")})
        Finally
            ' The schedule file and the static flags outlive this test, so they are reset even
            ' when an assertion fails.
            File.Delete(schedule)
            RegUtil.ForceCloud = False
            CloudUtil.ForceCloud = False
            ScanSnapCommonUtil.strcCloudInfo.isCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub MainEndsAfterTheCloudLoginRefusesAClientUser()
        Try
            ' Only two steps are needed. After the refusal message box, Main returns by itself,
            ' and Drive returns with it.
            Dim messages = Drive(AddressOf NenAIOCRSupportTool.Main.Main,
                [On](Of frmNenAIOCROperationSelect)(Sub(f)
                                                       f.rdbePAPCloud.Checked = True
                                                       f.btnNext.PerformClick()
                                                   End Sub),
                [On](Of frmePAPCloudLogin)(Sub(f)
                                              f.txtUserID.Text = "cloud02"
                                              f.txtPassWord.Text = "cloud-pass2"
                                              f.btnLogin.PerformClick()
                                          End Sub))
            Assert.Equal({"顧問先ユーザは本ツールを使用することはできません。"}, messages)
        Finally
            RegUtil.ForceCloud = False
            CloudUtil.ForceCloud = False
            ScanSnapCommonUtil.strcCloudInfo.isCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub CloudLoginTellsOnceThatTheServerCannotBeReached()
        ' CreateSubKey opens the key or creates it. The previous URL is kept so the Finally block
        ' can put it back.
        Dim key = Registry.CurrentUser.CreateSubKey("Software\JalnorexSoftware\ePAPCloud\SystemInfo")
        Dim api = key.GetValue("CommonApiUrl")
        ' Port 9 on the loopback address, so the login attempt cannot reach a server.
        key.SetValue("CommonApiUrl", "http://127.0.0.1:9/api/")
        ScanSnapCommonUtil.strcCloudInfo.isCloud = True
        Try
            ' One login click is followed by Cancel. The assertion requires exactly one message
            ' for that single attempt.
            Dim messages = Drive(Sub() Call New frmePAPCloudLogin().ShowDialog(),
                Enter(Of frmePAPCloudLogin)(Function(f) f.txtPassWord, "cloud-pass1", Function(f) f.btnLogin),
                Enter(Of frmePAPCloudLogin)(Function(f) f.txtPassWord, Nothing, Function(f) f.btnCancel))
            Assert.Equal({"e-PAPクラウドのサーバが現在利用できません。申し訳ありませんが、しばらく待ってから再度、e-PAPクラウドを起動してください。"}, messages)
        Finally
            key.SetValue("CommonApiUrl", api)
            RegUtil.ForceCloud = False
            CloudUtil.ForceCloud = False
            ScanSnapCommonUtil.strcCloudInfo.isCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub FoldersAreMadePerClientAndEmployeeForTheClientsChosenAndTheRootIsOpenedWhenAsked()
        Dim chooserRow As String = Nothing, trees As New List(Of String())
        ' Starting without the root means each recorded tree holds only folders made in this test.
        ' Deleting the log means Explored sees only this test's openings.
        If Directory.Exists(OcrRoot) Then Directory.Delete(OcrRoot, True)
        File.Delete(ExplorerLog)
        Try
            Dim messages = Storage(
                [On](Of frmScanSnapDataStorage)(Sub(f)
                                                   ' The first pass asks for client selection without
                                                   ' opening the folder. The click opens the chooser
                                                   ' modally, and trees.Add runs only after the chooser
                                                   ' closes.
                                                   f.chkCreateFolOpen.Checked = False
                                                   f.chkKomonsakiSelect.Checked = True
                                                   f.btnCreateDataStorage.PerformClick()
                                                   trees.Add(Tree(OcrRoot))
                                               End Sub),
                [On](Of frmKomonsakiSelect)(Sub(f)
                                               ' Rows(1) is the second client. Its cells are joined
                                               ' with "|" for comparison, and it is made the only
                                               ' selected row before Execute.
                                               Dim row = f.dgvKomonsakiList.Rows(1)
                                               chooserRow = String.Join("|", row.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))
                                               f.dgvKomonsakiList.ClearSelection()
                                               row.Selected = True
                                               f.btnExecution.PerformClick()
                                           End Sub),
                [On](Of frmScanSnapDataStorage)(Sub(f)
                                                   ' The second pass covers all clients and opens the
                                                   ' root. Its tree adds the first client to the one
                                                   ' already made, and the earlier folders are kept.
                                                   f.chkKomonsakiSelect.Checked = False
                                                   f.chkCreateFolOpen.Checked = True
                                                   f.btnCreateDataStorage.PerformClick()
                                                   trees.Add(Tree(OcrRoot))
                                                   f.btnEnd.PerformClick()
                                               End Sub))
            Assert.Equal({"データ保存先の作成処理が終了しました。", "データ保存先の作成処理が終了しました。"}, messages)
            Assert.Equal("00002|有限会社テスト工業|R07.01.01～R07.12.31|R07.01.01～R07.12.31|2025|4", chooserRow)
            Dim second = {"00002_有限会社テスト工業", "00002_有限会社テスト工業/0001_田中 三郎", "00002_有限会社テスト工業/0002_伊藤 四郎"}
            Assert.Equal(second, trees(0))
            Assert.Equal({"00001_株式会社サンプル商事", "00001_株式会社サンプル商事/0001_佐藤 一郎", "00001_株式会社サンプル商事/0002_鈴木 二郎"}.Concat(second), trees(1))
            ' The root was opened once, only in the pass where the open box was checked.
            Assert.Equal({OcrRoot}, Explored())
        Finally
            If Directory.Exists(OcrRoot) Then Directory.Delete(OcrRoot, True)
        End Try
    End Sub

    <Fact>
    Public Sub ProfileAndScanAreRefusedWithoutScanSnapHomeTwoPointFive()
        Const home = "HKEY_LOCAL_MACHINE\SOFTWARE\PFU\ScanSnap Software\ScanSnap Home"
        Dim version = Registry.GetValue(home, "Version", Nothing)
        Dim state As String = Nothing
        ' Any version below 2.5 is refused. 2.4.0 is set so that the form comes up in its refused
        ' state.
        Registry.SetValue(home, "Version", "2.4.0")
        Try
            Storage([On](Of frmScanSnapDataStorage)(Sub(f)
                                                       ' Shows the error label and text, and whether the
                                                       ' profile, scan and create buttons are enabled. The
                                                       ' expected value keeps folder creation enabled while
                                                       ' profile and scan are disabled.
                                                       state = String.Join("|", f.lblScanSnapErr.Visible, f.lblScanSnapErr.Text, f.btnDefalutProfile.Enabled, f.btnScanExcecution.Enabled, f.btnCreateDataStorage.Enabled)
                                                       f.btnEnd.PerformClick()
                                                   End Sub))
        Finally
            ' The assertion comes after Finally, so the registry value is restored even when it
            ' fails.
            Registry.SetValue(home, "Version", version)
        End Try
        Assert.Equal("True|次の原因によりScanSnapの設定とスキャンは実行できません。" & vbCrLf & "・バージョンが2.5以後のScanSnap Homeがインストールされていません。|False|False|True", state)
    End Sub

    <Fact>
    Public Sub WithoutAnEPAPFolderTheDataLibraryIsTheDataLibFolderOfTheProgram()
        Const systemInfo = "HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\JalnorexSoftware\ePap\SystemInfo"
        Dim folder = Registry.GetValue(systemInfo, "ePAPFolder", Nothing)
        Dim export As Object = RunSql("Pap05DB", "SELECT ExportFolderPath FROM M_CmmJimushoInfo WHERE JimushoID = 'Jalnorex00'")
        Dim shown As String = Nothing
        ' Empties both sources of the library folder: the registry value and the office row's
        ' ExportFolderPath. The form then falls back to the program's own DataLib folder.
        Registry.SetValue(systemInfo, "ePAPFolder", "")
        RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = NULL WHERE JimushoID = 'Jalnorex00'")
        Try
            Storage([On](Of frmScanSnapDataStorage)(Sub(f)
                                                       shown = f.lblDatalibPath.Text
                                                       f.btnEnd.PerformClick()
                                                   End Sub))
        Finally
            Registry.SetValue(systemInfo, "ePAPFolder", folder)
            ' The saved value goes back through parameter @p0, even when it was NULL.
            RunSql("Pap05DB", "UPDATE M_CmmJimushoInfo SET ExportFolderPath = @p0 WHERE JimushoID = 'Jalnorex00'", export)
        End Try
        Assert.Equal("データライブラリ：" & Application.StartupPath & "\DataLib\年末調整AI-OCR読取書類", shown)
    End Sub

    <Fact>
    Public Sub ProfileSetUpWritesTheWholeProfileAndRegistersTheToolWithScanSnapHome()
        ' The profile file is expected next to the assembly that holds ScanSnapControl.
        Dim ini = Path.Combine(Path.GetDirectoryName(GetType(ScanSnapControl).Assembly.Location), "ScanDataStorage.ScanSnap.ini")
        ' Nothing leaves the path box alone. The second step just ends the form once the profile
        ' step and its message box are done.
        Dim messages = Storage(Enter(Of frmScanSnapDataStorage)(Function(f) f.txtScanDataPath, Nothing, Function(f) f.btnDefalutProfile),
                               Enter(Of frmScanSnapDataStorage)(Function(f) f.txtScanDataPath, Nothing, Function(f) f.btnEnd))
        Assert.Equal({"プロファイルの設定が終了しました。"}, messages)
        ' Blank lines are dropped before counting, so the count of 28 covers only keys and section
        ' headers.
        Dim lines = File.ReadAllLines(ini).Where(Function(l) l <> "").ToArray()
        Assert.Equal(28, lines.Length)
        ' The filter keeps those five lines in file order. This checks the two section headers and
        ' their key values without fixing the rest of the profile.
        Assert.Equal({"[Info]", "IFVersion=18", "WithoutLaunch=1", "[TemplateScanning]", "FileNameFormat=5"}, lines.Where(Function(l) l.StartsWith("[I") OrElse l.StartsWith("[T") OrElse l.StartsWith("IF") OrElse l.StartsWith("With") OrElse l.StartsWith("FileName")).ToArray())
        Assert.DoesNotContain(lines, Function(l) l.StartsWith("SaveFolder"))
        Assert.Equal(ini, Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PFU\ScanSnap Extension\Jalnorex_ScanData", "Config", Nothing))
    End Sub

    <Fact>
    Public Sub ScanRefusesAnEmptyOrMissingFolderAndLeavesAPageInTheFolderChosenAndOpensItWhenAsked()
        ' The employee folder is created so that the last scan has an existing target below the
        ' root.
        Dim chosen As String = Nothing, employee = Path.Combine(OcrRoot, "0001_佐藤 一郎")
        Directory.CreateDirectory(employee)
        File.Delete(ExplorerLog)
        Try
            Dim messages = Storage(
                [On](Of frmScanSnapDataStorage)(Sub(f)
                                                   ' Open-after-scan is turned off here and stays off
                                                   ' until the last step, so only the last scan may
                                                   ' open a folder.
                                                   f.chkScanDataFolOpen.Checked = False
                                                   f.btnScanExcecution.PerformClick()
                                               End Sub),
                Enter(Of frmScanSnapDataStorage)(Function(f) f.txtScanDataPath, Path.Combine(OcrRoot, "none"), Function(f) f.btnScanExcecution),
                Enter(Of frmScanSnapDataStorage)(Function(f) f.txtScanDataPath, Nothing, Function(f) f.btnReference),
                New [Step] With {.Target = Function(f) f.GetType().Name = "DialogForm", .Act = Sub(f) CType(f.AcceptButton, Button).PerformClick()},
                [On](Of frmScanSnapDataStorage)(Sub(f)
                                                   chosen = f.txtScanDataPath.Text.Replace("\", "/")
                                                   f.btnScanExcecution.PerformClick()
                                               End Sub),
                [On](Of frmScanSnapDataStorage)(Sub(f)
                                                   f.chkScanDataFolOpen.Checked = True
                                                   f.txtScanDataPath.Text = OcrRoot & "\0001_佐藤 一郎"
                                                   f.btnScanExcecution.PerformClick()
                                                   f.btnEnd.PerformClick()
                                               End Sub))
            Assert.Equal({"パスが指定されていません。", "存在しないフォルダ、あるいは不正なパスが指定されています。", "スキャン処理が終了しました。", "スキャン処理が終了しました。"}, messages)
            Assert.Equal(OcrRoot, chosen)
            ' GetFiles is not recursive, so the page counted in the root excludes the one scanned
            ' into the employee folder.
            Assert.Single(Directory.GetFiles(OcrRoot, "*.pdf"))
            Assert.Single(Directory.GetFiles(employee, "*.pdf"))
            Assert.Equal({employee}, Explored())
        Finally
            Directory.Delete(OcrRoot, True)
        End Try
    End Sub

End Class
