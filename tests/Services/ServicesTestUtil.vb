Imports Microsoft.Win32
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI

''' <summary>
''' Helpers of the services tests: registry values seeded for one test and put back after (HKCU
''' SOFTWARE\JalnorexSoftware\ePap\&lt;section&gt;), and a watcher that answers the modal dialogs a job shows.
''' </summary>
Public Module ServicesTestUtil

    Private Const Root As String = "SOFTWARE\JalnorexSoftware\ePap\"

    ''' <summary>Runs test with the given values ({section, name, value}, value Nothing = absent), then restores them.</summary>
    Public Sub WithRegistry(ByVal values As String()(), ByVal test As Action)
        Dim saved As New List(Of Object)
        For Each v In values
            Using key = Registry.CurrentUser.CreateSubKey(Root & v(0))
                saved.Add(key.GetValue(v(1)))
                If v(2) Is Nothing Then key.DeleteValue(v(1), False) Else key.SetValue(v(1), v(2))
            End Using
        Next
        Try
            test()
        Finally
            For i As Integer = values.Length - 1 To 0 Step -1
                Using key = Registry.CurrentUser.CreateSubKey(Root & values(i)(0))
                    If saved(i) Is Nothing Then key.DeleteValue(values(i)(1), False) Else key.SetValue(values(i)(1), saved(i))
                End Using
            Next
        End Try
    End Sub

    '''<summary>
    ''' What the program's start finds and does. It finds no form open, no screen tree and no remembered positions:
    ''' each test begins so and sees nothing another left. It takes from its .config the log level and file (Pap05Main)
    ''' and the application settings of part 004 (the web-service URLs, tests/App.config). Mono's settings provider
    ''' reads the latter only from the entry program's .config, which the test runner's domain has not, so they are
    ''' copied in.
    '''</summary>
    Private s_Started As Boolean

    Public Sub StartLikeTheProgram()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Dispose()
        Next
        For Each t In {GetType(FormController), GetType(GuideController)}
            t.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Single(Function(x) x.FieldType Is t).SetValue(Nothing, Activator.CreateInstance(t, True))
        Next
        Logger.Instance.LogLevel = ClientConfiguration.Instance.LogLevel
        Logger.Instance.LogFileName = ClientConfiguration.Instance.LogFileName
        If s_Started Then Return
        s_Started = True
        Dim settings = CType(Type.GetType("Jalnorex.Pap05.Framework.UI.My.MySettings, Jalnorex.Pap05.Framework.UI").GetProperty("Default").GetValue(Nothing), Configuration.SettingsBase)
        Dim section = CType(Configuration.ConfigurationManager.GetSection("applicationSettings/Jalnorex.Pap05.Framework.UI.My.MySettings"), Configuration.ClientSettingsSection)
        For Each setting As Configuration.SettingElement In section.Settings
            settings(setting.Name) = setting.Value.ValueXml.InnerText
        Next
    End Sub

    '''<summary>Runs a statement on a database of the SQL Server stand-in, with the values as @p0, @p1 ...; the first column of the first row.</summary>
    Public Function RunSql(ByVal db As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using con As SqlClient.SqlConnection = Jalnorex.Pap05.Framework.DataAccess.Connection.Create(db), cmd As New SqlClient.SqlCommand(text, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function Reg(ByVal section As String, ByVal name As String) As String
        Using key = Registry.CurrentUser.OpenSubKey(Root & section)
            Return If(key Is Nothing, Nothing, CStr(key.GetValue(name)))
        End Using
    End Function

    ''' <summary>A logged-in office user (u1) of the seed, with client 00001 of 2025 selected.</summary>
    Public Function OfficeUser(Optional ByVal userID As String = "u1") As UserContextData
        Dim uc As New UserContextData With {.JimushoID = "Jalnorex00", .SubSystemID = "Nen"}
        uc.User.UserID = userID
        uc.User.Password = "pw"
        uc.SubSystemVersion = 2025
        uc.Komonsaki.NaibuID = 2
        uc.Komonsaki.KomonsakiID = "00001"
        uc.Komonsaki.FromJigyoNendo = #1/1/2025#
        uc.Komonsaki.ToJigyoNendo = #12/31/2025#
        uc.Komonsaki.FromBasicJigyoNendo = #1/1/2025#
        uc.Komonsaki.ToBasicJigyoNendo = #12/31/2025#
        Return uc
    End Function

    ''' <summary>
    ''' While it lives, answers every modal dialog shown on this thread with a result, keeping the texts
    ''' of its controls (caption first).
    ''' </summary>
    Public Class DialogAnswer
        Implements IDisposable
        Private WithEvents m_Timer As New Windows.Forms.Timer With {.Interval = 200}
        Private ReadOnly m_Result As DialogResult
        Public ReadOnly Texts As New List(Of String)

        Public Sub New(ByVal result As DialogResult)
            m_Result = result
            m_Timer.Start()
        End Sub

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.Modal AndAlso f.Visible Then
                    Texts.Add(f.Text & vbLf & AllText(f))
                    f.DialogResult = m_Result
                End If
            Next
        End Sub

        Private Shared Function AllText(ByVal c As Control) As String
            Return String.Join(vbLf, c.Controls.Cast(Of Control)().Select(Function(x) x.Text & vbLf & AllText(x)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Timer.Dispose()
        End Sub
    End Class

End Module
