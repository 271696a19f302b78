' Wraps the exclusion-lock service gateway for UI code. Each method builds a fresh
' FwkExclusionLogicGW and forwards its arguments, so the controller holds no state between calls.
' Register and check return ExclusionResultData, while release returns a Boolean. The subsystem
' helpers fill in ExclusionParameters from the user context with a new GUID and attach those
' parameters to the result. The caller should then pass that stored parameter set to
' SubSystemExclusionRelease to undo the same registration.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Data.ExclusionResultData


''' <summary>
''' 排他機能コントローラークラスです。
''' </summary>
Public Class ExclusionController
	''' <summary>
	''' 排他機能を使用して排他処理を行います。
	''' </summary>
	''' <param name="UserContext">ユーザーコンテキスト</param>
	''' <param name="RegistParam">排他機能用パラメータ</param>
	''' <param name="CheckLevel">検証レベル</param>
       ''' <param name="IsNullAll">サブシステムIDなどがないレベルは検索条件から外す</param>
	''' <returns>排他結果データ<see cref="ExclusionResultData" /></returns>
       Public Function ExclusionRegister(ByVal UserContext As UserContextData, _
                                         ByVal RegistParam As ExclusionParameters, _
                                         ByVal CheckLevel As ExclusionLevel, _
                                         Optional ByVal IsNullAll As Boolean = False) As ExclusionResultData
           ' A new gateway is created on every call, so nothing carries over between calls and the
           ' methods may be invoked in any order.
           Dim gateWay As New UI.ServiceGateway.FwkExclusionLogicGW()
           Return gateWay.ExclusionRegister(UserContext, RegistParam, CheckLevel, IsNullAll)
       End Function

	''' <summary>
	''' 排他機能を使用して対象データの解除を行います
	''' </summary>
	''' <param name="UserContext">ユーザーコンテキスト</param>
	''' <param name="ReleaseParam">排他機能用パラメータ</param>
	''' <param name="IsGuidChk">GUIDチェックによって削除するレベル(既存チェックに加えKEYも判定対象)</param>
	''' <returns>排他結果データ<see cref="ExclusionResultData" /></returns>
       Public Function ExclusionRelease(ByVal UserContext As UserContextData, ByVal ReleaseParam As ExclusionParameters, _
	                 Optional ByVal IsGuidChk As Boolean = False) As Boolean

           Dim gateWay As New UI.ServiceGateway.FwkExclusionLogicGW()
           Return gateWay.ExclusionReleace(UserContext, ReleaseParam, IsGuidChk)

       End Function

       ''' <summary>
       ''' 排他機能を使用して排他チェックを行います。
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="RegistParam">排他機能用パラメータ</param>
       ''' <param name="CheckLevel">検証レベル</param>
       ''' <param name="IsNullAll">サブシステムIDなどがないレベルは検索条件から外す</param>
       ''' <returns>排他結果データ<see cref="ExclusionResultData" /></returns>
       Public Function ExclusionCheck(ByVal UserContext As UserContextData, _
                                      ByVal RegistParam As ExclusionParameters, _
                                      ByVal CheckLevel As ExclusionLevel, _
                                      Optional ByVal IsNullAll As Boolean = False) As ExclusionResultData
           Dim gateWay As New UI.ServiceGateway.FwkExclusionLogicGW()
           ' Takes the same argument shapes as ExclusionRegister, so a single ExclusionParameters
           ' object can be used for both checking and registering.
           Return gateWay.ExclusionCheck(UserContext, RegistParam, CheckLevel, IsNullAll)
       End Function

       ''' <summary>
       ''' 自分がかけた排他をクリアします。
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       Public Sub ClearMyExclution(ByVal UserContext As UserContextData)
           Dim gateWay As New UI.ServiceGateway.FwkExclusionLogicGW()
           ' Only the user context is passed, so which exclusions are cleared is decided by the
           ' gateway from that context alone.
           gateWay.ClearMyExclusion(UserContext)
       End Sub

       ''' <summary>
       ''' サブシステムを対象にした排他を行います。
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="DetailesFuncID">詳細機能ID</param>
       ''' <returns>結果データ</returns>
       Public Function SubSystemExclusionRegister(ByVal UserContext As UserContextData, ByVal DetailesFuncID As String) As ExclusionResultData

           Dim regParam As New ExclusionParameters
           ' Each subsystem registration gets its own GUID, which SubSystemExclusionRelease later
           ' relies on because it always releases with the GUID check on.
           regParam.ExclusionGuid = Guid.NewGuid.ToString()
           ' User and Komonsaki in the context are dereferenced directly, so either being Nothing
           ' throws before the gateway is reached.
           regParam.JimushoID = UserContext.JimushoID
           regParam.UserID = UserContext.User.UserID
           regParam.NaibuID = UserContext.Komonsaki.NaibuID
           ' The Basic year range goes to FromNendo/ToNendo, and the other Komonsaki range goes to
           ' the System pair.
           regParam.FromNendo = UserContext.Komonsaki.FromBasicJigyoNendo
           regParam.ToNendo = UserContext.Komonsaki.ToBasicJigyoNendo
           regParam.SystemFromNendo = UserContext.Komonsaki.FromJigyoNendo
           regParam.SystemToNendo = UserContext.Komonsaki.ToJigyoNendo

           ' The subsystem always comes from the context; the caller supplies only the detail
           ' function ID.
           regParam.SubSystemID = UserContext.SubSystemID
           regParam.DetailesFuncID = DetailesFuncID

           ' The level is fixed at レベル45 and IsNullAll at False, so unlike ExclusionRegister the
           ' caller cannot choose them.
           Dim lvl As ExclusionLevel = ExclusionLevel.レベル45
           Dim gateWay As New UI.ServiceGateway.FwkExclusionLogicGW()
           Dim result As ExclusionResultData = gateWay.ExclusionRegister(UserContext, regParam, lvl, False)

           ' Storing the parameters on the result keeps the generated GUID with the caller; result
           ' is assumed non-Nothing here, otherwise this line throws.
           result.ExclusionParameter = regParam

           Return result

       End Function

       ''' <summary>
       ''' サブシステムを対象にした解除を行います。
       ''' </summary>
       ''' <param name="UserContext">ユーザーコンテキスト</param>
       ''' <param name="ReleaseParam">排他解除用パラメータ</param>
       ''' <returns>結果データ</returns>
       Public Function SubSystemExclusionRelease(ByVal UserContext As UserContextData, _
                                                 ByVal ReleaseParam As ExclusionParameters) As Boolean

           Dim gateWay As New UI.ServiceGateway.FwkExclusionLogicGW()
           ' GUID checking is forced to True, so ReleaseParam should be the ExclusionParameter
           ' returned by SubSystemExclusionRegister rather than a freshly built set with a new
           ' GUID.
           Return gateWay.ExclusionReleace(UserContext, ReleaseParam, True)

       End Function

   End Class
