Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkMobileControlLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkMobileControlLogicGW
        Private ReadOnly logic As New FwkMobileControlLogic

        Public Function IsCheckOut(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As Boolean
            Return logic.IsCheckOut(UserContext, KomonsakiID)
        End Function
        Public Function IsMobileUser(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal UserID As String) As Boolean
            Return logic.IsMobileUser(UserContext, JimushoID, UserID)
        End Function
    End Class

End Namespace
