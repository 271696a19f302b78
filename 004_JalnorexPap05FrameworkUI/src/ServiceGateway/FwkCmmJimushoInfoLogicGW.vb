Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkCmmJimushoInfoLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkCmmJimushoInfoLogicGW
        Private ReadOnly logic As New FwkCmmJimushoInfoLogic

        Public Function GetTodofuken(userContext As UserContextData) As String
            Return logic.GetTodofuken(userContext)
        End Function
    End Class

End Namespace
