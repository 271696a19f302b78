Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkHirobaLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkHirobaLogicGW
        Private ReadOnly logic As New FwkHirobaLogic

        Public Function GetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String) As HirobaLoginData
            Return logic.GetLoginSetting(UserContext, UserID)
        End Function
    End Class

End Namespace
