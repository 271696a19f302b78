Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
''' <summary>
''' ヒロバ用連携ロジック
''' </summary>
Public Class FwkHirobaLogic
    Inherits Jalnorex.Pap05.Framework.BusinessLogic.BusinessLogicBase

    ''' <summary>
    ''' ヒロバのログイン情報取得
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="UserID">R3にログイン中のユーザーID</param>
    ''' <returns>ヒロバのログイン情報</returns>
    Public Function GetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String) As HirobaLoginData
        ' A new UserInfoDac is created on every call and never stored on this object, so the
        ' methods in this class share no state between calls.
        Dim Dac As UserInfoDac = New UserInfoDac
        ' The office ID comes from the caller's context rather than from a parameter, so the
        ' lookup key is the context's office plus the given user ID. The trailing Nothing,
        ' Nothing, 0 arguments are the same fixed values every method in this class passes.
        GetLoginSetting = Dac.GetHirobaLoginInfo(UserContext.JimushoID, UserID, Nothing, Nothing, 0)
        ' Assigning to the function name and then returning it gives the same result as returning
        ' the DAC value directly.
        Return GetLoginSetting


    End Function

    ''' <summary>
    ''' ヒロバのログイン情報設定
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="UserID">R3にログイン中のユーザーID</param>
    ''' <param name="HirobaData">ヒロバのログイン情報</param>
    Public Sub SetLoginSetting(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal HirobaData As HirobaLoginData)
        Dim Dac As UserInfoDac = New UserInfoDac
        ' This uses the same office and user key pair as GetLoginSetting, taking the office from
        ' the context, so the two methods address the same record key.
        Dac.SetHirobaLoginInfo(UserContext.JimushoID, UserID, HirobaData, Nothing, Nothing, 0)

    End Sub

    ''' <summary>
    ''' 公証者ボックスの管理者判定取得
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="UserID">R3にログイン中のユーザーID</param>
    ''' <returns>公証者ボックスの管理者判定</returns>
    Public Function GetKomonsakiBoxMember(ByVal UserContext As UserContextData, ByVal UserID As String) As Boolean
        Dim Dac As UserInfoDac = New UserInfoDac
        ' The Boolean from the DAC is returned unchanged.
        GetKomonsakiBoxMember = Dac.GetKomonsakiBoxMember(UserContext.JimushoID, UserID, Nothing, Nothing, 0)
        Return GetKomonsakiBoxMember
    End Function
    ''' <summary>
    ''' 公証者ボックスの管理者判定設定
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト情報</param>
    ''' <param name="UserID">R3にログイン中のユーザーID</param>
    ''' <param name="KomonsakiBoxKbn">公証者ボックスの管理者判定</param>
    Public Sub SetKomonsakiBoxMember(ByVal UserContext As UserContextData, ByVal UserID As String, ByVal KomonsakiBoxKbn As Boolean)
        Dim Dac As UserInfoDac = New UserInfoDac
        ' This writes the flag under the same key pair that GetKomonsakiBoxMember reads.
        Dac.SetKomonsakiBoxMember(UserContext.JimushoID, UserID, KomonsakiBoxKbn, Nothing, Nothing, 0)

    End Sub
End Class
