Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkLoginLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkLoginLogicGW
        ''' <summary>
        ''' This single logic instance is built with the gateway and shared by all the login calls
        ''' below.
        ''' </summary>
        Private ReadOnly logic As New FwkLoginLogic

        ''' <summary>
        ''' TerminalGuid is a String, and the same kind of value goes to PollingUser and Login, so
        ''' callers must pass the same terminal identifier to each.
        ''' </summary>
        Public Sub DeleteLoginUser(ByVal UserContext As UserContextData, ByVal TerminalGuid As String)
            logic.DeleteLoginUser(UserContext, TerminalGuid)
        End Sub
        ''' <summary>
        ''' Unlike every other method here, this one takes no context from its caller; it builds a
        ''' fresh UserContextData with the parameterless constructor on each call, so the logic
        ''' layer sees only that default state.
        ''' </summary>
        Public Function GetDwldSetupFlg() As Boolean
            Return logic.GetDwldSetupFlg(New UserContextData)
        End Function
        ''' <summary>
        ''' The LoginResultData from the logic layer is returned untouched. EmergencyLogin is an
        ''' Integer and LocalType a FwkConst enum, passed on as given.
        ''' </summary>
        Public Function Login(ByVal UserContext As UserContextData, ByVal TerminalGuid As String, ByVal TerminalName As String, ByVal TimeOut As Integer, ByVal LocalType As FwkConst.LocalType, ByVal EmergencyLogin As Integer) As LoginResultData
            Return logic.Login(UserContext, TerminalGuid, TerminalName, TimeOut, LocalType, EmergencyLogin)
        End Function
        ''' <summary>
        ''' All ten arguments are forwarded in the same order. Most are Strings, so a swapped pair,
        ''' such as two database names, would compile silently.
        ''' </summary>
        Public Sub SetCloudServerConfiguration(ByVal usercontext As UserContextData, ByVal dbServer As String, ByVal pap05DbName As String, ByVal pap05LogDbName As String, ByVal nmDbName As String, ByVal nmLogDbName As String, ByVal shareDbName As String, ByVal dbUserID As String, ByVal dbPassword As String, ByVal timeout As Integer)
            logic.SetCloudServerConfiguration(usercontext, dbServer, pap05DbName, pap05LogDbName, nmDbName, nmLogDbName, shareDbName, dbUserID, dbPassword, timeout)
        End Sub
        ''' <summary>
        ''' This is a Sub with no result, and nothing here catches exceptions.
        ''' </summary>
        Public Sub PollingUser(ByVal UserContext As UserContextData, ByVal TerminalGuid As String)
            logic.PollingUser(UserContext, TerminalGuid)
        End Sub
    End Class

End Namespace
