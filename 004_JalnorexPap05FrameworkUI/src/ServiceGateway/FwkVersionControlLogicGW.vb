Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkVersionControlLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkVersionControlLogicGW
        Private ReadOnly logic As New FwkVersionControlLogic

        Public Function GetSubSystemVersionHistory(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As VersionControlDataCollection
            Return logic.GetSubSystemVersionHistory(UserContext, SubSystemID)
        End Function
    End Class

End Namespace
