Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("10.0.0")> _
Public Class FwkCmmJimushoInfoLogic
    Inherits BusinessLogicBase


#Region "[ 公開メソッド ]"

    ''' <summary>
    ''' Creates a new FwkCmmJimushoInfoDac on each call and returns its string unchanged, adding no
    ''' logic of its own.
    ''' </summary>
    Public Function GetTodofuken(userContext As UserContextData) As String

        Dim dac As New FwkCmmJimushoInfoDac()
        Return dac.GetTodofuken(userContext)
    End Function

#End Region

End Class
