Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkYurikagoLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkYurikagoLogicGW
        ''' <summary>
        ''' One logic instance per gateway object; calls on the same gateway share it.
        ''' </summary>
        Private ReadOnly logic As New FwkYurikagoLogic

        ''' <summary>
        ''' JimushoID and KomonsakiID go through without checks for empty or Nothing.
        ''' </summary>
        Public Sub DeleteKomonsakiRenkeiKbn(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal KomonsakiID As String)
            logic.DeleteKomonsakiRenkeiKbn(UserContext, JimushoID, KomonsakiID)
        End Sub
        Public Function GetKomonsakiRenkeiInfo(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As DataSet
            Return logic.GetKomonsakiRenkeiInfo(UserContext, KomonsakiID)
        End Function
        Public Function GetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String) As YurikagoLoginData
            Return logic.GetLoginSetting(UserContext, UserID)
        End Function
        ''' <summary>
        ''' This getter pairs with SetNumberHokankoURL below, and both go to the same logic object.
        ''' </summary>
        Public Function GetNumberHokankoURL(ByVal usercontext As UserContextData) As String
            Return logic.GetNumberHokankoURL(usercontext)
        End Function
        ''' <summary>
        ''' This has the same name as FwkModuleDownLoadLogicGW.GetSystemInfo, but it calls
        ''' FwkYurikagoLogic, so the two can return different data.
        ''' </summary>
        Public Function GetSystemInfo(ByVal UserContext As UserContextData) As DataSet
            Return logic.GetSystemInfo(UserContext)
        End Function
        ''' <summary>
        ''' A VB enum parameter accepts any Integer cast to it, so values other than None (0) and
        ''' Use (1) can reach the logic.
        ''' </summary>
        Public Sub SetJimushoRenkeiKbn(ByVal UserContext As UserContextData, ByVal JimushoRenkeiKbn As FwkConst.JimushoRenkeiKbn)
            logic.SetJimushoRenkeiKbn(UserContext, JimushoRenkeiKbn)
        End Sub
        ''' <summary>
        ''' The UpdateData array is handed on as is, including when it is empty or Nothing.
        ''' </summary>
        Public Sub SetKomonsakiRenkeiKbn(ByVal UserContext As UserContextData, ByVal JimushoID As String, ByVal UpdateData() As KomonsakiRenkeiData)
            logic.SetKomonsakiRenkeiKbn(UserContext, JimushoID, UpdateData)
        End Sub
        Public Sub SetNumberHokankoURL(ByVal usercontext As UserContextData, ByVal serviceURL As String)
            logic.SetNumberHokankoURL(usercontext, serviceURL)
        End Sub
    End Class

End Namespace
