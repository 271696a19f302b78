' Passes a request for the full FwkCmmTodofukenCodeData set straight to FwkCmmTodofukenCodeDac and
' adds no filtering or caching of its own.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("10.0.0")> _
Public Class FwkCmmTodofukenCodeLogic
    Inherits BusinessLogicBase


#Region "[ 公開メソッド ]"

    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     全データを取得します。</summary>
    '' <returns>
    ''     Data取得結果データセット</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetData(userContext As UserContextData) As FwkCmmTodofukenCodeData

        Dim dac As New FwkCmmTodofukenCodeDac

        ' The user context is forwarded unchanged, and whatever the DAC returns, including an
        ' empty set, goes straight back to the caller.
        Return dac.GetData(userContext)

    End Function

#End Region


End Class
