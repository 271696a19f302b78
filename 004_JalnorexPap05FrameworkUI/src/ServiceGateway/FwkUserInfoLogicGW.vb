Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkUserInfoLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkUserInfoLogicGW
        Private ReadOnly logic As New FwkUserInfoLogic

        Public Function GetSupplyOrderInfo(ByVal UserContext As UserContextData) As DataSet
            Return logic.GetSupplyOrderInfo(UserContext, UserContext.User.UserID)
        End Function
        Public Function GetUserInfo(ByVal UserContext As UserContextData, ByVal UserID As String) As UserInfoResultData
            Return logic.GetUserInfo(UserContext, UserID)
        End Function
    End Class

End Namespace
