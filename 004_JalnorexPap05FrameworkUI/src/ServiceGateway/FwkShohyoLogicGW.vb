Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkShohyoLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkShohyoLogicGW
        Private ReadOnly logic As New FwkShohyoLogic

        Public Function GetJimushoShohyo(ByVal userContext As UserContextData) As DataSet
            Return logic.GetJimushoShohyo(userContext)
        End Function
        Public Function GetKomonsakiShohyo(ByVal userContext As UserContextData) As DataSet
            Return logic.GetKomonsakiShohyo(userContext)
        End Function
    End Class

End Namespace
