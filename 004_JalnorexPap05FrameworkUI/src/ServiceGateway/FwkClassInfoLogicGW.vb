Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkClassInfoLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkClassInfoLogicGW
        Private ReadOnly logic As New FwkClassInfoLogic

        Public Function GetClassInfoAboutForm(ByVal UserContext As UserContextData) As ClassInfoResultData
            Return logic.GetClassInfoAboutForm(UserContext)
        End Function
    End Class

End Namespace
