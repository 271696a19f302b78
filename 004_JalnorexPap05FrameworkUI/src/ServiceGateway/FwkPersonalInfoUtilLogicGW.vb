Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkPersonalInfoUtilLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkPersonalInfoUtilLogicGW
        Private ReadOnly logic As New FwkPersonalInfoUtilLogic

        Public Sub LogRegist(ByVal userContext As UserContextData, ByVal personalInfoLogInfoCollection As CmmPersonalInfoLogInfoCollection)
            logic.LogRegist(userContext, personalInfoLogInfoCollection)
        End Sub
    End Class

End Namespace
