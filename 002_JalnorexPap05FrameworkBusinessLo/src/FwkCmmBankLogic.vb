' Gives callers the bank master through a single read that creates a FwkCmmBankDac and returns its
' GetData result for the given user context unchanged.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("10.0.0")> _
Public Class FwkCmmBankLogic
    Inherits BusinessLogicBase


#Region "[ 公開メソッド ]"

    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     全データを取得します。</summary>
    '' <returns>
    ''     Data取得結果データセット</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetData(userContext As UserContextData) As FwkCmmBankData

        ' A new DAC is made on every call, so no state is kept between reads.
        Dim dac As New FwkCmmBankDac()
        Return dac.GetData(userContext)

    End Function

#End Region

End Class
