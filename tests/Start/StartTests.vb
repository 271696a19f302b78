Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

''' <summary>
''' The framework program's start (Pap05Main, frmLogin) and its top menu, on the seeded stand-ins (scripts/env.d).
''' A timer on the UI thread drives the forms as a user does: it closes each message box (keeping its text) and runs
''' each step once a form of its type is the topmost one shown.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test begins after
    ''' StartLikeTheProgram has run.
    ''' </summary>
    Public Sub New()
        StartLikeTheProgram()
    End Sub

    ''' <summary>
    ''' Reflection reads the private text field of the form that MessageBox shows. Drive also uses
    ''' the field's DeclaringType to recognise such a box among the open forms.
    ''' </summary>
    Private Shared ReadOnly MsgBoxText As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    ''' <summary>
    ''' One scripted step: Drive runs Act once, on the newest open form of Type.
    ''' </summary>
    Private Class [Step]
        Public Type As Type
        Public Act As Action(Of Form)
    End Class

    ''' <summary>
    ''' The cast cannot fail, because Drive only hands a step a form for which IsInstanceOfType of
    ''' the step's Type is true.
    ''' </summary>
    Private Shared Function [On](Of T As Form)(act As Action(Of T)) As [Step]
        Return New [Step] With {.Type = GetType(T), .Act = Sub(f) act(CType(f, T))}
    End Function

    ''' <summary>Runs body with the steps and returns the texts of the message boxes closed meanwhile.</summary>
    Private Shared Function Drive(body As Action, ParamArray steps() As [Step]) As List(Of String)
        ' done counts the steps handed out, always in list order. running holds forms whose step
        ' was posted but has not yet returned. waiting is how many DoEvents frames may be on the
        ' stack when a step starts: 0 while body runs, 1 afterwards, since Drive's own loop then
        ' calls DoEvents.
        Dim messages As New List(Of String), running As New HashSet(Of Form), done = 0, waiting = 0
        Dim failure As Exception = Nothing
        Dim watch = Stopwatch.StartNew()
        ' A Windows Forms timer ticks on this UI thread only while messages are pumped. That
        ' happens inside a ShowDialog loop opened by body or a step, inside a step's own pumping,
        ' or in the DoEvents loop further down.
        Using timer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' OpenForms keeps opening order, so LastOrDefault on this list picks the most
                    ' recently opened visible form.
                    Dim open = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso Not f.IsDisposed).ToList()
                    ' Message boxes take priority over steps. Either the framework's
                    ' frmFwkMessageInfo or the form MessageBox shows counts as a box.
                    Dim box = open.LastOrDefault(Function(f) TypeOf f Is frmFwkMessageInfo OrElse MsgBoxText.DeclaringType.IsInstanceOfType(f))
                    Try
                        If box IsNot Nothing Then
                            ' The framework box keeps its text in its txtMessageShow control. The
                            ' other box's text comes from the reflected field.
                            messages.Add(If(TypeOf box Is frmFwkMessageInfo, Find(Of Control)(box, "txtMessageShow").Text, CStr(MsgBoxText.GetValue(box))))
                            box.Close()
                        ElseIf failure IsNot Nothing OrElse watch.Elapsed.TotalSeconds > 30 Then
                            ' After a failure or 30 seconds, every form is closed, newest first,
                            ' so nested modal loops unwind and body can return.
                            open.AsEnumerable().Reverse().ToList().ForEach(Sub(f) f.Close())
                        ElseIf done < steps.Length AndAlso New StackTrace().GetFrames().Count(Function(fr) fr.GetMethod().DeclaringType Is GetType(Application) AndAlso fr.GetMethod().Name = "DoEvents") <= waiting Then
                            ' not while the program itself lets events through in the middle of its work
                            Dim s = steps(done)
                            ' Only the next step in order is tried. A form already running a step,
                            ' or whose DialogResult is set (it is leaving ShowDialog), is skipped.
                            ' Example: two Login steps on one frmLogin wait for each other,
                            ' because the first stays in running until its click, and the message
                            ' box that click raises, have returned.
                            Dim target = open.LastOrDefault(Function(f) s.Type.IsInstanceOfType(f) AndAlso Not running.Contains(f) AndAlso f.DialogResult = DialogResult.None)
                            If target IsNot Nothing Then
                                ' done and running change before the post, so the next tick
                                ' neither repeats this step nor starts another on the same form.
                                done += 1
                                running.Add(target)
                                ' The step is posted rather than run inside the tick. A click that
                                ' opens a modal dialog then pumps messages itself, and later ticks
                                ' keep closing boxes and driving that dialog.
                                target.BeginInvoke(Sub()
                                                       Try
                                                           s.Act(target)
                                                       Catch ex As Exception
                                                           ' Recording the failure makes the next tick close
                                                           ' all forms and makes the wait loop stop.
                                                           failure = ex
                                                       Finally
                                                           running.Remove(target)
                                                       End Try
                                                   End Sub)
                            End If
                        End If
                    Catch ex As Exception
                        ' Only the first failure is kept, so a later error during the close-down
                        ' does not hide the cause.
                        failure = If(failure, ex)
                    End Try
                End Sub
            ' body usually shows a modal form. The timer then drives it from inside that form's
            ' message loop, and body returns only when the form closes.
            timer.Start()
            body()
            ' From here on Drive's own loop is the one DoEvents frame on the stack, so steps may
            ' start again.
            waiting = 1
            ' This covers bodies that return at once, such as a click that opens a modeless form.
            ' The loop waits until every step was handed out and has returned. The 31-second limit
            ' is one second past the tick's 30, so the tick gets the chance to close the forms
            ' first.
            While (done < steps.Length OrElse running.Count > 0) AndAlso failure Is Nothing AndAlso watch.Elapsed.TotalSeconds < 31
                Application.DoEvents()
                Thread.Sleep(20)
            End While
        End Using
        ' The step's exception is wrapped as the inner exception, so the test shows where the step
        ' failed.
        If failure IsNot Nothing Then Throw New Exception("a step failed", failure)
        ' This fails when some step never found a form of its type before the time ran out.
        Assert.Equal(steps.Length, done)
        Return messages
    End Function

    ''' <summary>
    ''' A step that only closes the form, for screens a test just needs to see open.
    ''' </summary>
    Private Shared Function CloseIt(Of T As Form)() As [Step]
        Return [On](Of T)(Sub(f) f.Close())
    End Function

    ''' <summary>Presses a button of the menu with the steps for what it opens.</summary>
    Private Shared Function Press(menu As Form, button As String, ParamArray steps() As [Step]) As List(Of String)
        ' PerformClick returns at once for a modeless screen and blocks for a modal one. Drive's
        ' wait loop covers both cases.
        Return Drive(Sub() Find(Of Button)(menu, button).PerformClick(), steps)
    End Function

    ''' <summary>
    ''' Searches all nested controls and takes the first match by name. A missing name throws an
    ''' index error, and a wrong control type throws on the cast.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function LoginRows(userID As String) As Integer
        Return CInt(RunSql("Pap05DB", "SELECT COUNT(*) FROM T_FwkLoginUser WHERE JimushoID = 'Jalnorex00' AND UserID = @p0", userID))
    End Function

    ''' <summary>Types a user ID and password into the login screen and presses its login button.</summary>
    Private Shared Function Login(userID As String, password As String) As [Step]
        ' Fills both boxes before the click, so each attempt sends exactly the ID and password
        ' given.
        Return [On](Of frmLogin)(Sub(f)
                                     Find(Of Control)(f, "txtUserID").Text = userID
                                     Find(Of Control)(f, "txtPassword").Text = password
                                     Find(Of Button)(f, "btnLogin").PerformClick()
                                 End Sub)
    End Function

    Private Shared Function LoginForm(uc As UserContextData, terminal As String) As frmLogin
        Return New frmLogin With {.UserContext = uc, .TerminalName = terminal, .TerminalGuid = terminal & "-guid", .TimeOut = 15}
    End Function


    <Fact>
    Public Sub LoginRefusesAnEmptyIdAWrongPasswordAndAUserInUseElsewhereAndFillsTheGivenContext()
        ' Separate contexts show that each login screen fills only the context it was given.
        Dim uc As New UserContextData With {.JimushoID = "Jalnorex00"}, other As New UserContextData With {.JimushoID = "Jalnorex00"}
        Dim first, second As DialogResult
        Try
            ' The second screen opens only after the first closes. Steps 1 to 3 therefore act on
            ' the first screen: empty ID, wrong password, then success. Steps 4 and 5 act on the
            ' second screen, where u1 is still logged in on TERM-A, so that screen is refused and
            ' then cancelled.
            Dim messages = Drive(Sub()
                                     first = LoginForm(uc, "TERM-A").ShowDialog()
                                     second = LoginForm(other, "TERM-B").ShowDialog()
                                 End Sub,
                                 Login("", "pw"), Login("u1", "wrong"), Login("u1", "pw"),
                                 Login("u1", "pw"), [On](Of frmLogin)(Sub(f) Find(Of Button)(f, "btnCancel").PerformClick()))
            ' The successful login on the first screen shows no box, so exactly three texts
            ' remain: one each for the empty ID, the wrong password and the user in use.
            Assert.Equal(3, messages.Count)
            Assert.Equal("ユーザIDを入力してください。", messages(0))
            Assert.Equal("ユーザIDまたは、パスワードに誤りがあります。", messages(1))
            Assert.StartsWith("このユーザIDは、コンピュータ名(TERM-A)", messages(2))
            Assert.Equal(DialogResult.OK, first)
            Assert.Equal(DialogResult.Cancel, second)
            Assert.True(uc.User.IsAdminiPermission)
            Assert.False(uc.User.IsKomonsakiUser)
            Assert.Equal(1, CInt(RunSql("Pap05DB", "SELECT COUNT(*) FROM T_FwkLoginUser WHERE UserID = 'u1' AND TerminalGuid = 'TERM-A-guid'")))
        Finally
            ' Removes u1's TERM-A row, so later logins of u1 are not refused as already in use.
            Call New ServiceGateway.FwkLoginLogicGW().DeleteLoginUser(uc, "TERM-A-guid")
        End Try
    End Sub

    <Fact>
    Public Sub CloudLoginGoesThroughTheWebStandInTheGroupChoiceAndThePermissionNotice()
        ' ok is filled by cloud01's login and refused by cloud02's.
        Dim ok As New UserContextData With {.JimushoID = "Jalnorex00"}, refused As New UserContextData With {.JimushoID = "Jalnorex00"}
        Dim groups As String() = Nothing
        CloudUtil.ForceCloud = True
        Try
            ' Steps are handed out strictly in order. So the group choice, the permission notice
            ' and the final close of a login screen can only run after cloud02's login has been
            ' typed. The group IDs on offer are captured before OK is pressed.
            Dim messages = Drive(Sub()
                                     LoginForm(ok, "TERM-C").ShowDialog()
                                     LoginForm(refused, "TERM-D").ShowDialog()
                                 End Sub,
                                 Login("cloud01", "wrong"), Login("cloud01", "cloud-pass1"),
                                 Login("cloud02", "cloud-pass2"),
                                 [On](Of frmFwkLoginGroupSelect)(Sub(f)
                                                                     groups = f.LoginGroupList.Select(Function(g) g.GroupID).ToArray()
                                                                     Find(Of Button)(f, "btnOK").PerformClick()
                                                                 End Sub),
                                 [On](Of frmFwkUserNotPermission)(Sub(f) f.Close()),
                                 [On](Of frmLogin)(Sub(f) f.Close()))
            ' Only the wrong cloud password raised a box. The group choice and the permission
            ' notice are forms, not boxes.
            Assert.Equal({"ユーザーIDまたはパスワードが正しくありません。"}, messages)
            Assert.Equal("G0001", ok.LoginGroupID)
            Assert.Equal("0", ok.User.GroupKbn)
            Assert.NotEmpty(ok.AuthKey)
            Assert.Equal(1, LoginRows("cloud01"))
            Assert.Equal({"G0001", "G0002"}, groups)
            ' cloud02 ends with no login row, which matches the permission notice being shown.
            Assert.Equal(0, LoginRows("cloud02"))
        Finally
            Call New ServiceGateway.FwkLoginLogicGW().DeleteLoginUser(ok, "TERM-C-guid")
            ' Ends cloud01's cloud session as well as deleting its local login row.
            Call New CloudUtil().Logout("cloud01")
            CloudUtil.ForceCloud = False
        End Try
    End Sub

    <Fact>
    Public Sub MainRefusesASecondStartThenLogsInToTheTopAndSideMenusAndOnExitDeletesTheLoginRow()
        ' Main is refused only while another owner holds this mutex, as the assertion on the
        ' refusal message shows.
        Const name As String = "Jalnorex.Pap05.{213EF2D3-2967-46aa-991B-4AC0CEBC3267}"
        Dim held As New ManualResetEvent(False), release As New ManualResetEvent(False)
        ' A mutex is owned per thread and can be taken again by its owner. It is therefore held on
        ' a separate thread, or Main on the test thread would acquire it and start normally.
        Dim other As New Thread(Sub()
                                    Using m As New Mutex(False, name)
                                        m.WaitOne()
                                        held.Set()
                                        release.WaitOne()
                                        m.ReleaseMutex()
                                    End Using
                                End Sub)
        other.Start()
        ' Waits until the other thread owns the mutex before Main runs.
        held.WaitOne()
        Try
            ' No steps: Main is expected just to show its message and return.
            Dim refused = Drive(Sub() Pap05Main.Main({}))
            release.Set()
            ' Joining ensures the mutex is released before the second start.
            other.Join()
            Assert.Equal({"e-PAPが起動中です。"}, refused)

            ' Resets the program state after the first Main before starting again.
            StartLikeTheProgram()
            Dim seen As New List(Of Object)
            Dim messages = Drive(Sub() Pap05Main.Main({}), Login("u1", "pw"),
                                 [On](Of MenuBase)(Sub(f)
                                                       ' Recorded while the top menu is open: its name,
                                                       ' whether the side menu is shown, and u1's login row
                                                       ' count, which is 1 at that point.
                                                       seen.AddRange({f.Name, SideMenuController.IsShowSideMenu(), LoginRows("u1")})
                                                       f.Close()
                                                   End Sub))
            Assert.Empty(messages)
            Assert.Equal(New Object() {"frmCmmTopMenu", True, 1}, seen.ToArray())
            ' Closing the top menu ended Main, and the row was deleted on exit.
            Assert.Equal(0, LoginRows("u1"))
        Finally
            ' Also runs when the first part throws before release. Setting the event again has no
            ' effect.
            release.Set()
            ' each start hooked the program's error handlers into this process
            For i = 1 To 2
                ' Both starts added the handlers, so each is removed twice.
                RemoveHandler Application.ThreadException, AddressOf Pap05Main.ExceptionHandler
                RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Pap05Main.UnhandledExceptionHandler
            Next
        End Try
    End Sub

    ''' <summary>Opens the top menu through the class info as the program does, for the user given.</summary>
    Private Shared Function TopMenu(userID As String) As MenuBase
        Dim uc As New UserContextData With {.JimushoID = "Jalnorex00"}
        uc.User.UserID = userID
        ' Only "k1" is a client (Komonsaki) user, which the permission test relies on.
        uc.User.IsKomonsakiUser = userID = "k1"
        FormController.Instance.UserContext = uc
        GuideController.Instance.Load()
        ' The log name is set only when none is set, so a name set earlier stays.
        If Logger.Instance.LogFileName Is Nothing Then Logger.Instance.LogFileName = IO.Path.Combine(IO.Path.GetTempPath(), "jalnorex-start-tests.log")
        FormController.Instance.Open("frmCmmTopMenu", Nothing)
        ' The top menu opened by FormController becomes its root node, so the form is read back
        ' from there.
        Return CType(FormController.Instance.RootNode.Form, MenuBase)
    End Function

    <Fact>
    Public Sub TopMenuButtonsFollowThePermissionsAndTheTypedMenuNumber()
        Dim menu = TopMenu("k1")
        Try
            Assert.True(Find(Of Control)(menu, "btnMessageBoard").Enabled)
            ' For the client user k1, the message board stays enabled and the invitation list is
            ' disabled.
            Assert.False(Find(Of Control)(menu, "btnInvitationList").Enabled)
            ' ProcessExec returns False for "10", so that number opens nothing. "2" opens the zip
            ' code search.
            Assert.False(menu.ProcessExec("10"))
            Dim zip As Form = Nothing
            Drive(Sub() menu.ProcessExec("2"), [On](Of frmFwkZipcodeSearch)(Sub(f)
                                                                              zip = f
                                                                              f.Close()
                                                                          End Sub))
            Assert.NotNull(zip)
        Finally
            menu.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EachTopMenuEntryOpensItsScreenOnTheSeededData()
        Dim menu = TopMenu("u1")
        ' txtResult shows what each picker returned. Tests clear it between presses so each check
        ' sees only the latest result.
        Dim result = Find(Of Control)(menu, "txtResult")
        Dim rows As New Dictionary(Of String, Integer)
        Try
            Press(menu, "btnMessageBoard", CloseIt(Of frmFwkMessageBoard)())
            Press(menu, "btnZipcode", [On](Of frmFwkZipcodeSearch)(Sub(f)
                                                                 Find(Of Control)(f, "txtSearchName").Text = "虎ノ門"
                                                                 Find(Of Button)(f, "btnSearch").PerformClick()
                                                                 Dim sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "dgdZipcode")
                                                                 sheet.KeepHighlighted = True
                                                                 Find(Of Button)(f, "btnZipcodeAddress").PerformClick()
                                                             End Sub))
            ' The search for 虎ノ門 returned this zip code and address through btnZipcodeAddress.
            Assert.Equal("1050001 東京都港区虎ノ門", result.Text)
            result.Text = ""
            Press(menu, "btnBank", [On](Of JalnorexBankSearchForm)(Sub(f)
                                                                 rows("bank") = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "dgdGuide").MaxRows
                                                                 Find(Of Button)(f, "btnOK").PerformClick()
                                                             End Sub))
            Assert.True(rows("bank") > 0)
            Assert.Empty(Press(menu, "btnHojinNumber", [On](Of frmFwkHojinNumberSelect)(Sub(f)
                                                                                      Find(Of Control)(f, "txtCompanyName").Text = "サンプル"
                                                                                      Find(Of Button)(f, "btnSearch").PerformClick()
                                                                                      Dim sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "shtHojinNumberList")
                                                                                      rows("hojin") = sheet.MaxRows
                                                                                      sheet.Focus()
                                                                                      Find(Of Button)(f, "btnOk").PerformClick()
                                                                                  End Sub)))
            ' Three companies matched サンプル. OK returned the number and name of the one the focused
            ' sheet had selected.
            Assert.Equal(3, rows("hojin"))
            Assert.Equal("1010001000001 株式会社サンプル商事", result.Text)
            result.Text = ""
            Press(menu, "btnTodofuken", [On](Of JalnorexGuideForm2)(Sub(f)
                                                                  rows("todofuken") = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "dgdGuide").MaxRows
                                                                  Find(Of GrapeCity.Win.ElTabelle.WorkBook)(f, "dgdBook").KeepHighlighted = True
                                                                  Find(Of Button)(f, "btnOK").PerformClick()
                                                              End Sub))
            ' All 47 prefectures are listed, and OK returned the first, 北海道.
            Assert.Equal(47, rows("todofuken"))
            Assert.Equal("北海道", result.Text)
            ' Two steps on the same library screen: the client box button first, whose message box
            ' the timer closes, then the close. The running check holds back the close until the
            ' click has returned.
            Dim boxMessage = Press(menu, "btnLibSelect", [On](Of frmFwkLibSelect)(Sub(f) Find(Of Button)(f, "btnKomonsakiBox").PerformClick()),
                                   CloseIt(Of frmFwkLibSelect)())
            ' The menu's context has no client chosen here, so the client box button only raised
            ' this message.
            Assert.Equal({"顧問先BOXの利用者IDが設定されていません。"}, boxMessage)
            result.Text = ""
            Press(menu, "btnFolder", [On](Of JalnorexFolderDialog)(Sub(f) Find(Of Button)(f, "btnOk").PerformClick()))
            Assert.NotEqual("", result.Text)
            Press(menu, "btnOpenFile", [On](Of JalnorexOpenFileDialog)(Sub(f) Find(Of Button)(f, "btnCancel").PerformClick()))
            Press(menu, "btnSaveFile", [On](Of JalnorexSaveFileDialog)(Sub(f)
                                                                     Find(Of Control)(f, "txtFile").Text = "memo"
                                                                     Find(Of Button)(f, "btnOk").PerformClick()
                                                                 End Sub))
            ' Only "memo" was typed, so the dialog added the ".txt" ending.
            Assert.EndsWith("memo.txt", result.Text)
            Press(menu, "btnInvitationList", CloseIt(Of frmFwkInvitationList)())
            Press(menu, "btnGraph", CloseIt(Of frmFwkGraphBase)())
        Finally
            menu.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BankSearchFillsTheCodeBoxAndTheNameBoxAfterItFromAPickedRowAndFromATypedCode()
        Dim menu = TopMenu("u1")
        Dim code = Find(Of Control)(menu, "txtBankCode"), name = Find(Of Control)(menu, "txtBankName")
        Try
            Dim messages = Press(menu, "btnBank", [On](Of JalnorexBankSearchForm)(Sub(f)
                                                                                  Find(Of ComboBox)(f, "cmbNarrow").SelectedIndex = 1
                                                                                  Dim sheet = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "dgdGuide")
                                                                                  ' Clicks 5 pixels inside the cell's top-left corner,
                                                                                  ' so the click lands inside that cell.
                                                                                  Dim cell = sheet.PositionToRectangle(New GrapeCity.Win.ElTabelle.Position(3, 1))
                                                                                  Controls.UiDriver.Click(sheet, New Point(cell.X + 5, cell.Y + 5))
                                                                                  Find(Of Button)(f, "btnOK").PerformClick()
                                                                              End Sub))
            Assert.Empty(messages)
            Assert.Equal({"2", "三菱ＵＦＪ銀行"}, {code.Text, name.Text})
            ' Emptied so the second press's typed code is the only value in the box.
            code.Text = ""
            messages = Press(menu, "btnBank", [On](Of JalnorexBankSearchForm)(Sub(f)
                                                                              Find(Of ComboBox)(f, "cmbNarrow").SelectedIndex = 1
                                                                              ' Typing into the menu's code box with Enter, while
                                                                              ' the search is open, fills the code and the name
                                                                              ' after it.
                                                                              Controls.UiDriver.TypeInto(code, "1{ENTER}")
                                                                          End Sub))
            Assert.Empty(messages)
            Assert.Equal({"1", "みずほ銀行"}, {code.Text, name.Text})
        Finally
            menu.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheClientChosenFromTheTopMenuIsItsContextShownInItsHeaderAndUsedByTheClientBox()
        Dim menu = TopMenu("u1")
        Try
            Press(menu, "btnKomonsakiSelect", [On](Of KomonsakiSelectBase)(Sub(f)
                                                                            Dim list = Find(Of GrapeCity.Win.ElTabelle.Sheet)(f, "shtKomonsakiList")
                                                                            Assert.Equal({"コード", "顧問先名"}, {list.ColumnHeaders(0).Caption, list.ColumnHeaders(1).Caption})
                                                                            Dim cell = list.PositionToRectangle(New GrapeCity.Win.ElTabelle.Position(1, 1))
                                                                            ' A double-click on the list row picks that client
                                                                            ' and closes the list.
                                                                            Controls.UiDriver.Click(list, New Point(cell.X + 5, cell.Y + 5), twice:=True)
                                                                        End Sub))
            Assert.Equal(4, menu.UserContext.Komonsaki.NaibuID)
            Assert.Equal(12, menu.UserContext.Komonsaki.ShimebiMonth)
            ' The header labels show the chosen client's number, name and kind.
            Assert.Equal({"00002", "有限会社テスト工業", "法人"}, {"lblKomonNo", "lblKomonName", "lblKomonKubun"}.Select(Function(n) Find(Of Control)(menu, n).Text).ToArray())
            Assert.Empty(Press(menu, "btnLibSelect", [On](Of frmFwkLibSelect)(Sub(f) Find(Of Button)(f, "btnKomonsakiBox").PerformClick())))
            ' The client box result is built from the chosen client, so it differs from the
            ' missing-ID message of the earlier test.
            Assert.Equal("SB00002", Find(Of Control)(menu, "txtResult").Text)
        Finally
            menu.Dispose()
        End Try
    End Sub

End Class
