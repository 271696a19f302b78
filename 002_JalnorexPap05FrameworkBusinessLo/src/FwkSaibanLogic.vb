' Thin business-layer wrapper over SaibanDac. GetNumber and GetLogNumber each create a new DAC and
' return its number for the given key unchanged.
Imports Jalnorex.Pap05.Framework.Data

Public Class FwkSaibanLogic
    Inherits BusinessLogicBase

    Public Function GetNumber(ByVal UserContext As UserContextData, ByVal NumberKey As String) As Integer

        Dim DataAccess As New DataAccess.SaibanDac

        Return DataAccess.GetNumber(UserContext, NumberKey)

    End Function

    Public Function GetLogNumber(ByVal UserContext As UserContextData, ByVal NumberKey As String) As Integer

        Dim DataAccess As New DataAccess.SaibanDac

        Return DataAccess.GetLogNumber(UserContext, NumberKey)

    End Function

End Class
