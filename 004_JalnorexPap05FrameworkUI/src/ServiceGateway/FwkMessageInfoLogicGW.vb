Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkMessageInfoLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkMessageInfoLogicGW
        Private ReadOnly logic As New FwkMessageInfoLogic

        Public Function GetMessageInfoEX(ByVal userContext As UserContextData, ByVal MessageID As String, ByVal Parameters() As MessageParameter) As MessageInfoData
            Return logic.GetMessageInfoEX(userContext, MessageID, Parameters)
        End Function
        Public Function GetMessageInfoEX2(ByVal userContext As UserContextData, ByVal MessageID As String, ByVal Parameters() As MessageParameter) As MessageInfoData2
            Return logic.GetMessageInfoEX2(userContext, MessageID, Parameters)
        End Function
    End Class

End Namespace
