Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkCmmZipCodeLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkCmmZipCodeLogicGW
        Private ReadOnly logic As New FwkCmmZipCodeLogic

        Public Function SearchData(ByVal userContext As UserContextData, ByVal prefecture As String, ByVal searchWord As String) As FwkCmmZipCodeData
            Return logic.SearchData(userContext, prefecture, searchWord)
        End Function
    End Class

End Namespace
