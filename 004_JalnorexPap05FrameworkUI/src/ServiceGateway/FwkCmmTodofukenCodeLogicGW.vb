Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkCmmTodofukenCodeLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkCmmTodofukenCodeLogicGW
        Private ReadOnly logic As New FwkCmmTodofukenCodeLogic

        Public Function GetData(userContext As UserContextData) As FwkCmmTodofukenCodeData
            Return logic.GetData(userContext)
        End Function
    End Class

End Namespace
