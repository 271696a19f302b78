Imports System.Linq
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.UI

Namespace Forms

    ''' <summary>
    ''' Opens the framework's dialogs through their own entries and drives them from a timer on the
    ''' UI thread, as a user would: each step waits until a form of its type is the topmost one
    ''' shown, then acts on it (typing, clicking a button, closing it). A step that opens a nested
    ''' modal dialog keeps the timer running inside that dialog's loop, so the next step acts there.
    ''' After 20 seconds every dialog is closed and the test fails.
    ''' </summary>
    Public MustInherit Class DialogTestBase
        Implements IDisposable

        Private ReadOnly m_Steps As New List(Of KeyValuePair(Of Type, Action(Of Form)))
        Private ReadOnly m_Again As New List(Of Boolean)
        Private m_Next As Integer
        ''' <summary>The form the last step acted on: the next step waits for another one on top.</summary>
        Private m_Last As Form
        Private m_Posted As Boolean
        Private m_Failure As Exception
        ''' <summary>The message-loop depth at which each step still running started.</summary>
        Private ReadOnly m_Running As New Stack(Of Integer)
        Private m_Timer As Timer
        Private m_Watch As Stopwatch
        Protected TimedOut As Boolean

        Protected Sub New()
            StartLikeTheProgram()
        End Sub

        ''' <summary>The driver stops with its test, whether or not all its steps ran.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Timer IsNot Nothing Then m_Timer.Dispose()
        End Sub

        ''' <summary>The seeded office, user u1 and client 00001 (NaibuID 1).</summary>
        Protected Shared Function Context(Optional ByVal userID As String = "u1") As UserContextData
            Dim uc As New UserContextData With {.JimushoID = "Jalnorex00", .SubSystemID = "Nen"}
            uc.User.UserID = userID
            uc.User.Password = "pw"
            uc.Komonsaki.KomonsakiID = "00001"
            uc.Komonsaki.NaibuID = 1
            FormController.Instance.UserContext = uc
            ' The program names its log file at start-up; here it goes to the temp folder.
            If Jalnorex.Pap05.Framework.Library.Logger.Instance.LogFileName Is Nothing Then
                Jalnorex.Pap05.Framework.Library.Logger.Instance.LogFileName = IO.Path.Combine(IO.Path.GetTempPath(), "jalnorex-forms-tests.log")
            End If
            ' The screens opened by name hang under a root screen, as under the top menu.
            ' At start-up the program also loads the saved guide positions. (A root holding a browser
            ' would not do: Mono's WebBrowser throws when a dialog disables it.)
            If FormController.Instance.RootNode Is Nothing Then
                GuideController.Instance.Load()
                FormController.Instance.Open("frmCmmTopMenu", Nothing)
            End If
            Return uc
        End Function

        ''' <summary>
        ''' Adds a step acting on the topmost shown form once it is a T; with again, it may be the
        ''' form the step before acted on (the next step on the same dialog, after it has handled
        ''' the last one).
        ''' </summary>
        Protected Sub WhenShown(Of T As Form)(ByVal act As Action(Of T), Optional ByVal again As Boolean = False)
            m_Steps.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(CType(f, T))))
            m_Again.Add(again)
            If m_Timer Is Nothing Then
                m_Timer = New Timer With {.Interval = 50}
                AddHandler m_Timer.Tick, AddressOf Tick
            End If
            If Not m_Timer.Enabled Then
                m_Watch = Stopwatch.StartNew()
                m_Timer.Start()
            End If
        End Sub

        ''' <summary>True when every step has run; stops the timer and passes on a step's failure.</summary>
        Protected Function AllStepsRan() As Boolean
            If m_Timer IsNot Nothing Then m_Timer.Stop()
            If m_Failure IsNot Nothing Then Throw New Exception("a step failed", m_Failure)
            Return m_Next = m_Steps.Count
        End Function

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
            If m_Watch.Elapsed.TotalSeconds > 20 Then
                TimedOut = True
                m_Timer.Stop()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
                    f.Close()
                Next
                Return
            End If
            If m_Posted OrElse m_Next >= m_Steps.Count Then Return
            ' Each shown modal dialog runs one message loop; a further loop on the stack belongs to a
            ' dialog that has closed and is still returning to its caller. A step still running
            ' lets the next one act only in a dialog it opened (a loop deeper than its own), not in
            ' messages it pumps itself (DoEvents).
            Dim loops As Integer = New StackTrace().GetFrames().Count(Function(fr) fr.GetMethod().Name = "RunLoop")
            If loops > Application.OpenForms.Cast(Of Form).Count(Function(f) f.Visible AndAlso f.Modal) Then Return
            If m_Running.Count > 0 AndAlso loops <= m_Running.Peek() Then Return
            Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso Not f.IsDisposed)
            If top Is Nothing OrElse (top Is m_Last AndAlso Not m_Again(m_Next)) OrElse Not m_Steps(m_Next).Key.IsInstanceOfType(top) Then Return
            Dim act As Action(Of Form) = m_Steps(m_Next).Value
            m_Next += 1
            m_Last = top
            m_Posted = True
            ' Run outside the tick, so the timer goes on ticking in a dialog the step opens.
            top.BeginInvoke(New MethodInvoker(Sub()
                                                  m_Posted = False
                                                  m_Running.Push(New StackTrace().GetFrames().Count(Function(fr) fr.GetMethod().Name = "RunLoop"))
                                                  Try
                                                      act(top)
                                                  Catch ex As Exception
                                                      If m_Failure Is Nothing Then m_Failure = ex
                                                      top.Close()
                                                  Finally
                                                      m_Running.Pop()
                                                  End Try
                                              End Sub))
        End Sub

        ''' <summary>A plain framework screen to own the dialogs, shown with the seeded context.</summary>
        Protected Shared Function OwnerForm(ByVal uc As UserContextData) As FormBase
            Dim f As New FormBase With {.UserContext = uc, .Name = "frmTestOwner", .FormID = "frmTestOwner", .HelpID = "frmTestOwner", .IsModalDialog = True}
            f.Show()
            Application.DoEvents()
            Return f
        End Function

        ''' <summary>A control of the form by its designer name.</summary>
        Protected Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
            Return CType(f.Controls.Find(name, True)(0), T)
        End Function

        ''' <summary>Clicks a button of the form as a user does (with the mouse where the button takes no focus).</summary>
        Protected Shared Sub Click(ByVal f As Form, ByVal name As String)
            Dim b As Button = Find(Of Button)(f, name)
            If b.CanSelect Then
                b.PerformClick()
            Else
                Dim at As New IntPtr((b.Height \ 2) << 16 Or (b.Width \ 2))
                WndProc.Invoke(b, {Message.Create(b.Handle, &H201, New IntPtr(1), at)})
                WndProc.Invoke(b, {Message.Create(b.Handle, &H202, IntPtr.Zero, at)})
            End If
        End Sub

        Private Shared ReadOnly WndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        ''' <summary>A key pressed in a control, as the message loop hands it over (key down).</summary>
        Protected Shared Sub PressKey(ByVal c As Control, ByVal key As Keys)
            Dim m As Message = Message.Create(c.Handle, &H100, New IntPtr(key), IntPtr.Zero)
            If c.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then WndProc.Invoke(c, {m})
            Application.DoEvents()
        End Sub

        ''' <summary>The text the message box shows.</summary>
        Protected Shared Function MessageText(ByVal f As Form) As String
            Return Find(Of Control)(f, "txtMessageShow").Text
        End Function

    End Class

End Namespace
