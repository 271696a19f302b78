Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkHelpLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkHelpLogicGW
        ''' <summary>
        ''' All four help methods share this one logic object, which is built with the gateway.
        ''' </summary>
        Private ReadOnly logic As New FwkHelpLogic

        ''' <summary>
        ''' HelpID and ControlID are both Strings, so swapping them at a call site compiles without
        ''' warning; their order must match the logic signature.
        ''' </summary>
        Public Function GetHelpContext(ByVal UserContext As UserContextData, ByVal HelpID As String, ByVal ControlID As String) As HelpData
            Return logic.GetHelpContext(UserContext, HelpID, ControlID)
        End Function
        Public Function GetKinoKyokaDispManageInfo(ByVal userContext As UserContextData) As DataSet
            Return logic.GetKinoKyokaDispManageInfo(userContext)
        End Function
        Public Function GetVersion(ByVal userContext As UserContextData) As DataSet
            Return logic.GetVersion(userContext)
        End Function
        ''' <summary>
        ''' The eight arguments are forwarded in declared order. Revision1 to Revision3 are three
        ''' Integers side by side, so the compiler would not catch a misordered pair. The Integer
        ''' result comes straight back from the logic layer.
        ''' </summary>
        Public Function SetKinoKyokaDispManageInfo(ByVal userContext As UserContextData, ByVal SubSystemID As String, ByVal Revision1 As Integer, ByVal Revision2 As Integer, ByVal Revision3 As Integer, ByVal FormNodeID As String, ByVal ControlName As String, ByVal IchijiHihyojiFlg As Boolean) As Integer
            Return logic.SetKinoKyokaDispManageInfo(userContext, SubSystemID, Revision1, Revision2, Revision3, FormNodeID, ControlName, IchijiHihyojiFlg)
        End Function
    End Class

End Namespace
