Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkExclusionLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkExclusionLogicGW
        ''' <summary>
        ''' The logic object is created once per gateway instance, and every exclusion call on that
        ''' instance goes through it.
        ''' </summary>
        Private ReadOnly logic As New FwkExclusionLogic

        ''' <summary>
        ''' This Sub returns no result, and nothing here catches exceptions, so a caller learns of a
        ''' failure only through an exception from the logic layer.
        ''' </summary>
        Public Sub ClearMyExclusion(ByVal UserContext As UserContextData)
            logic.ClearMyExclusion(UserContext)
        End Sub
        ''' <summary>
        ''' ExclusionCheck and ExclusionRegister take identical parameters. When a caller omits
        ''' IsNullAll, the logic layer receives this gateway's default of True, so changing that
        ''' default changes the behaviour of every such caller.
        ''' </summary>
        Public Function ExclusionCheck(ByVal UserContext As UserContextData, ByVal RegistParam As ExclusionResultData.ExclusionParameters, ByVal CheckLevel As ExclusionResultData.ExclusionLevel, Optional ByVal IsNullAll As Boolean = True) As ExclusionResultData
            Return logic.ExclusionCheck(UserContext, RegistParam, CheckLevel, IsNullAll)
        End Function
        Public Function ExclusionRegister(ByVal UserContext As UserContextData, ByVal RegistParam As ExclusionResultData.ExclusionParameters, ByVal CheckLevel As ExclusionResultData.ExclusionLevel, Optional ByVal IsNullAll As Boolean = True) As ExclusionResultData
            Return logic.ExclusionRegister(UserContext, RegistParam, CheckLevel, IsNullAll)
        End Function
        ''' <summary>
        ''' ExclusionReleace keeps the logic method's spelling. IsGuidChk defaults to False here,
        ''' and the Boolean result goes back unexamined.
        ''' </summary>
        Public Function ExclusionReleace(ByVal UserContext As UserContextData, ByVal ReleaseParam As ExclusionResultData.ExclusionParameters, Optional ByVal IsGuidChk As Boolean = False) As Boolean
            Return logic.ExclusionReleace(UserContext, ReleaseParam, IsGuidChk)
        End Function
    End Class

End Namespace
