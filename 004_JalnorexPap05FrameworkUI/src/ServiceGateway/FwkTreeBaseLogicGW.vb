Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkTreeBaseLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkTreeBaseLogicGW
        Private ReadOnly logic As New FwkTreeBaseLogic

        Public Function GetCheckState(ByVal UserContext As UserContextData, ByVal UIClassName As String) As TreeBaseData()
            Return logic.GetCheckState(UserContext, UIClassName)
        End Function
        Public Sub SetCheckState(ByVal UserContext As UserContextData, ByVal UIClassName As String, ByVal NodeData() As TreeBaseData)
            logic.SetCheckState(UserContext, UIClassName, NodeData)
        End Sub
    End Class

End Namespace
