Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkModuleDownLoadLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkModuleDownLoadLogicGW
        Private ReadOnly logic As New FwkModuleDownLoadLogic

        Public Function GetSystemInfo(ByVal UserContext As UserContextData) As DataSet
            Return logic.GetSystemInfo(UserContext)
        End Function
        Public Function HasUpdateNoticeKbn(ByVal UserContext As UserContextData) As Boolean
            Return logic.HasUpdateNoticeKbn(UserContext)
        End Function
    End Class

End Namespace
