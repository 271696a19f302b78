Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Public Class FwkKaiseiSplashLogic
    Inherits Jalnorex.Pap05.Framework.BusinessLogic.BusinessLogicBase
    ''' <summary>
    ''' 該当の画面がSplashPageのAPPVを表示するか
    ''' </summary>
    ''' <param name="UserContext">操作しているユーザーの簡易情報</param>
    ''' <param name="DataVersion">表示しなかったAPPVのDateVersion</param>
    ''' <returns>該当の画面がSplashPageのAPPVを表示するならTrue。逆の場合はFalse。</returns>
    Function IsDisplaySplash(ByVal UserContext As UserContextData, ByVal DataVersion As Integer) As Boolean
        ' This method has no access modifier, so in a VB class it is Public. Unlike the other
        ' logic classes, it passes the whole UserContext to the DAC instead of extracting an
        ' office ID.
        Dim Dac As KaiseiSplashDac = New KaiseiSplashDac
        IsDisplaySplash = Dac.IsDisplaySplash(UserContext, DataVersion)
        Return IsDisplaySplash
    End Function

    ''' <summary>
    ''' 該当の画面がSplashPageのAPPVを表示しない。
    ''' </summary>
    ''' <param name="UserContext">操作しているユーザーの簡易情報</param>
    ''' <param name="DataVersion">表示しないAPPVのDateVersion</param>
    Sub SetNotDisplaySplash(ByVal UserContext As UserContextData, ByVal DataVersion As Integer)
        ' This takes the same UserContext and DataVersion pair as IsDisplaySplash, so the two
        ' calls address the same context and version.
        Dim Dac As KaiseiSplashDac = New KaiseiSplashDac
        Dac.SetNotDisplaySplash(UserContext, DataVersion)
    End Sub

    ''' <summary>
    ''' SplashPageのAPPV情報を取得する。APPVのDateVersionがDataVersionより大きい時を返す
    ''' </summary>
    ''' <param name="UserContext">操作しているユーザーの簡易情報</param>
    ''' <param name="DataVersion">APPVのDateVersion</param>
    ''' <returns>APPVの情報</returns>
    Function GetSplashInfo(ByVal UserContext As UserContextData, ByVal DataVersion As Integer) As System.Data.DataSet
        ' The DAC's DataSet is returned unchanged. No reshaping or filtering happens at this
        ' layer.
        Dim Dac As KaiseiSplashDac = New KaiseiSplashDac
        GetSplashInfo = Dac.GetSplashInfo(UserContext, DataVersion)
        Return GetSplashInfo
    End Function

End Class
