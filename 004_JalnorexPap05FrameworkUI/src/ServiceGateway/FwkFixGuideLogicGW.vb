Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkFixGuideLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkFixGuideLogicGW
        Private ReadOnly logic As New FwkFixGuideLogic

        Public Function GetGuideData(usercontext As UserContextData, FormID As String) As FixGuideData
            Return logic.GetGuideData(usercontext, FormID)
        End Function
    End Class

End Namespace
