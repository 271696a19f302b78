Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkCmmBankCategoryLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkCmmBankCategoryLogicGW
        Private ReadOnly logic As New FwkCmmBankCategoryLogic

        Public Function GetCategoryAndBankData(userContext As UserContextData) As DataSet
            Return logic.GetCategoryAndBankData(userContext)
        End Function
    End Class

End Namespace
