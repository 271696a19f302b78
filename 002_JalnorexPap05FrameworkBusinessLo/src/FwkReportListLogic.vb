Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' Each method builds its own ReportListDac and returns what it yields, so the class keeps no state
''' between calls.
''' </summary>
Public Class FwkReportListLogic
    Inherits BusinessLogicBase

    Public Function GetReportList(ByVal userContext As UserContextData) As ReportListResultData

        Dim FwkReportListDac As New DataAccess.ReportListDac

        Dim datas() As ReportListData

        ' userContext is not used, so every caller receives the same list.
        datas = FwkReportListDac.GetReportListData()

        Dim returnData As New ReportListResultData
        ' The array goes out exactly as the DAC returned it, with no filtering or sorting here.
        returnData.ReportListDatas = datas

        Return returnData

    End Function

    Public Function GetFormName(ByVal UserContext As UserContextData, ByVal ClassName As String) As String
        Dim dac As New DataAccess.ReportListDac

        Dim strVersion As Integer
        ' Same version rule as FwkPrintShijiLogic.GetReportList: "FWK", "CMM" or empty means
        ' version 0.
        If ((UserContext.SubSystemID.ToUpper) = "FWK") Or ((UserContext.SubSystemID.ToUpper) = "CMM") Or ((UserContext.SubSystemID.ToUpper) = "") Then
            ' The check uses ToUpper, so "fwk" or "Cmm" also give 0; SubSystemID "fwk" with
            ' version 3 passes 0, while "ABC" with version 3 passes 3.
            strVersion = 0
        Else
            strVersion = UserContext.SubSystemVersion
        End If

        Return dac.GetFormNameData(strVersion, ClassName)

    End Function


    ''' <summary>
    ''' The context and class-name string pass through unchanged, and ReportListDac.GetTrademarkUse
    ''' decides how the names are matched.
    ''' </summary>
    Public Function GetTrademarkUse(ByVal usercontext As UserContextData, ByVal targetClassNames As String) As Boolean
        Dim dac As New DataAccess.ReportListDac
        Return dac.GetTrademarkUse(usercontext, targetClassNames)
    End Function
End Class
