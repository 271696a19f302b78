Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkKaiseiSplashLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkKaiseiSplashLogicGW
        Private ReadOnly logic As New FwkKaiseiSplashLogic

        Public Function GetSplashInfo(ByVal UserContext As UserContextData, ByVal DataVersion As Integer) As DataSet
            Return logic.GetSplashInfo(UserContext, DataVersion)
        End Function
    End Class

End Namespace
