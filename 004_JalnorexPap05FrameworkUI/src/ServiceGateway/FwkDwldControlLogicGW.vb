Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkDwldControlLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkDwldControlLogicGW
        Private ReadOnly logic As New FwkDwldControlLogic

        Public Function GetDwldControlInfo(user As UserContextData) As String
            Return logic.GetDwldControlInfo(user)
        End Function
    End Class

End Namespace
