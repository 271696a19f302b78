' Fetches guide data from GuideDac by guide view name, either as a GuideResultData that can be
' limited to menu-width entries or as a plain DataSet. Both methods accept a user context but do
' not use it.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

Public Class FwkGuideLogic
    Inherits BusinessLogicBase


#Region "[ 公開メソッド ]"

    ''' <summary>
    ''' ガイドデータを取得します。
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="GuideViewName">ガイド表示名称</param>
    ''' <param name="IsNarrow">Trueの時はメニュー幅に収まるデータ。</param>
    ''' <returns>ガイドデータ</returns>
    Public Function GetGuideData(ByVal UserContext As UserContextData, ByVal GuideViewName As String, ByVal IsNarrow As Boolean) As GuideResultData

        Dim GuideDac As New GuideDac()
        Return GuideDac.GetGuideData(GuideViewName, IsNarrow)

    End Function

    ''' <summary>
    ''' ガイドデータの取得結果をDataSetで返す
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテキスト</param>
    ''' <param name="GuideViewName">ガイドデータを取得するキー項目</param>
    ''' <returns>GuideDataSet</returns>
    Public Function GetGuideDataSet(ByVal UserContext As UserContextData, ByVal GuideViewName As String) As DataSet

        Dim dao As New GuideDac()
        ' The DataSet form has no narrow option, so only the view name is passed.
        Return dao.GetGuideDataSet(GuideViewName)
    End Function

#End Region

End Class
