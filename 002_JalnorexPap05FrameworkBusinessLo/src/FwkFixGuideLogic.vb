Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.DataAccess

''' <summary>
''' Wraps the fix-guide data-access result in a FixGuideData container for business-layer callers.
''' </summary>
Public Class FwkFixGuideLogic
    Inherits BusinessLogicBase

#Region "[ 公開メソッド ]"

    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     エラーメッセージを取得します。</summary>
    '' <param name="usercontext">基本情報</param>
    '' <param name="FormID">画面ID</param>
    '' <returns>
    ''     取得結果データセット</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetGuideData(usercontext As UserContextData,
                                 FormID As String) As FixGuideData
        Dim data As New FixGuideData()
        ' Only the subsystem ID and version are taken from the user context; they are passed with
        ' FormID, while the remaining arguments are fixed as Nothing, Nothing and 0.
        Dim fixGuide As FixGuideDac = New FixGuideDac()
        'データ 取得 
        data.FixGuide = fixGuide.GetFixGuide(usercontext.SubSystemID, usercontext.SubSystemVersion, FormID, Nothing, Nothing, 0)

        ' Only FixGuide is filled here.
        Return data
    End Function

#End Region


End Class
