Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkLoginLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkLoginLogicGW
        Private ReadOnly logic As New FwkLoginLogic

        Public Sub DeleteLoginUser(ByVal UserContext As UserContextData, ByVal TerminalGuid As String)
            logic.DeleteLoginUser(UserContext, TerminalGuid)
        End Sub
        Public Function GetDwldSetupFlg() As Boolean
            Return logic.GetDwldSetupFlg(New UserContextData)
        End Function
        Public Sub PollingUser(ByVal UserContext As UserContextData, ByVal TerminalGuid As String)
            logic.PollingUser(UserContext, TerminalGuid)
        End Sub
    End Class

End Namespace
