Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkGuideLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkGuideLogicGW
        Private ReadOnly logic As New FwkGuideLogic

        Public Function GetGuideData(ByVal UserContext As UserContextData, ByVal GuideViewName As String, ByVal IsNarrow As Boolean) As GuideResultData
            Return logic.GetGuideData(UserContext, GuideViewName, IsNarrow)
        End Function
        Public Function GetGuideDataSet(ByVal UserContext As UserContextData, ByVal GuideViewName As String) As DataSet
            Return logic.GetGuideDataSet(UserContext, GuideViewName)
        End Function
    End Class

End Namespace
