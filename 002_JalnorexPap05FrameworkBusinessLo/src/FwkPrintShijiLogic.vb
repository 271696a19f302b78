' Assembles the report list used for linked print instructions, and reads and writes the
' per-report copy counts. GetReportList defines a fixed ReportList schema and lets PrintShijiDac
' fill it once per group code, using a version chosen from the subsystem. GetReportListBusuRead
' chains that result into GetPrintBusu. GetPrintBusu overlays counts stored per office and client
' onto rows whose class and form names match. SetPrintBusu sends an edited list back to the DAC.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' 帳票指示情報ロジック
''' </summary>
Public Class FwkPrintShijiLogic
    Inherits BusinessLogicBase

    ''' <summary>
    ''' 帳票連結指示情報の一覧を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>帳票連結指示情報の一覧データセット</returns>
    Public Function GetReportList(ByVal userContext As UserContextData, ByVal groupCode As ArrayList) As PrintShijiResultData
        Dim ___FwkPrintShijiAdp As New DataAccess.PrintShijiDac

        Dim returnData As New PrintShijiResultData

        Dim strVersion As Integer
        ' FWK, CMM or an empty subsystem ID reads with version 0, and every other subsystem uses
        ' its own SubSystemVersion.
        If ((userContext.SubSystemID.ToUpper) = "FWK") Or ((userContext.SubSystemID.ToUpper) = "CMM") Or ((userContext.SubSystemID.ToUpper) = "") Then
            strVersion = 0
        Else
            strVersion = userContext.SubSystemVersion
        End If
        ' The schema is built before the DAC is called. Each call receives the DataSet returned by
        ' the previous one, so results accumulate across group codes.
        Dim reportListData As New DataSet
        reportListData.Tables.Add("ReportList")

        reportListData.Tables(0).Columns.Add("ClassName1", GetType(String))
        reportListData.Tables(0).Columns.Add("ClassName2", GetType(String))
        reportListData.Tables(0).Columns.Add("DirectPrintA3", GetType(Boolean))
        reportListData.Tables(0).Columns.Add("GroupCode", GetType(String))
        reportListData.Tables(0).Columns.Add("FormName", GetType(String))
        reportListData.Tables(0).Columns.Add("Teishutsu", GetType(Integer))
        reportListData.Tables(0).Columns.Add("Jumen", GetType(Integer))
        reportListData.Tables(0).Columns.Add("Etc1", GetType(Integer))
        reportListData.Tables(0).Columns.Add("Etc2", GetType(Integer))
        reportListData.Tables(0).Columns.Add("Hikae", GetType(Integer))
        reportListData.Tables(0).Columns.Add("JimushoHikae", GetType(Integer))
        reportListData.Tables(0).Columns.Add("IsActiveReports", GetType(Boolean))

        For Each code As String In groupCode
            reportListData = ___FwkPrintShijiAdp.GetReportListData(code, strVersion, reportListData)

        Next


        ' With no group codes, the result is an empty ReportList table carrying only the schema.
        returnData.ReportList = reportListData

        Return returnData
    End Function

    ''' <summary>
    ''' 帳票連結指示情報の一覧を取得する
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <returns>帳票連結指示情報の一覧データセット</returns>
    ''' <history>
    ''' 2011/8/17 付番【T32-027】 部数（帳票単位管理）
    ''' </history>
    Public Function GetReportListBusuRead(ByVal userContext As UserContextData, ByVal groupCode As ArrayList) As PrintShijiResultData
        Dim returnData As PrintShijiResultData = GetReportList(userContext, groupCode)
        Return GetPrintBusu(userContext, returnData.ReportList)
    End Function

    ''' <summary>
    ''' M_FwkPrintBusuから付番部数を取得し整合する
    ''' </summary>
    ''' <param name = "userContext">ユーザコンテキスト</param>
    ''' <param name = "printShijiReportList">部数を除く帳票一覧データセット</param>
    ''' <returns>帳票指示情報データセット</returns>
    ''' <history>
    ''' 2011/8/2 付番【T32-027】 部数（帳票単位管理）
    ''' </history>
    Public Function GetPrintBusu(ByVal userContext As UserContextData, ByVal printShijiReportList As DataSet) As PrintShijiResultData

        Dim printShijiAdp As New DataAccess.PrintShijiDac

        Dim sqlResultDataSet As DataSet
        ' The stored counts are looked up by office ID and the current client's NaibuID.
        sqlResultDataSet = printShijiAdp.GetPrintBusu(userContext.JimushoID, userContext.Komonsaki.NaibuID)

        Dim returnData As New PrintShijiResultData
        ' The caller's DataSet is used directly, not copied, so its rows are updated in place.
        returnData.ReportList = printShijiReportList
        Dim rowIndex As Integer
        ' Each report row is compared with every stored row on ClassName1/ClassName and FormName,
        ' with NStr applied to both sides. When several stored rows match, the last one wins.
        For rowIndex = 0 To returnData.ReportList.Tables("ReportList").Rows.Count - 1
            Dim reportRow As DataRow = returnData.ReportList.Tables("ReportList").Rows(rowIndex)
            For Each printBusuRow As DataRow In sqlResultDataSet.Tables("M_FwkPrintBusu").Rows
                If (NullReplace.NStr(reportRow("ClassName1")) = NullReplace.NStr(printBusuRow("ClassName"))) AndAlso _
                   (NullReplace.NStr(reportRow("FormName")) = NullReplace.NStr(printBusuRow("FormName"))) Then
                    ' Only columns that already hold a value are overwritten, and DBNull columns
                    ' stay DBNull. For example, Teishutsu 1 and a DBNull Hikae against
                    ' TeishutsuBusu 3 and HikaeBusu 2 give Teishutsu 3, while Hikae stays DBNull.
                    If IsDBNull(reportRow("Teishutsu")) = False Then
                        reportRow("Teishutsu") = NullReplace.NInt(printBusuRow("TeishutsuBusu"))
                    End If
                    If IsDBNull(reportRow("Jumen")) = False Then
                        reportRow("Jumen") = NullReplace.NInt(printBusuRow("JumenBusu"))
                    End If
                    If IsDBNull(reportRow("Etc1")) = False Then
                        reportRow("Etc1") = NullReplace.NInt(printBusuRow("Etc1Busu"))
                    End If
                    If IsDBNull(reportRow("Etc2")) = False Then
                        reportRow("Etc2") = NullReplace.NInt(printBusuRow("Etc2Busu"))
                    End If
                    If IsDBNull(reportRow("Hikae")) = False Then
                        reportRow("Hikae") = NullReplace.NInt(printBusuRow("HikaeBusu"))
                    End If
                    If IsDBNull(reportRow("JimushoHikae")) = False Then
                        reportRow("JimushoHikae") = NullReplace.NInt(printBusuRow("JimushoHikaeBusu"))
                    End If

                End If
            Next
        Next

        Return returnData

    End Function

    ''' <summary>
    ''' 帳票連結指示情報の複数出力項目設定を行う
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト</param>
    ''' <param name="printShijiReportList">連結指示帳票一覧データセット</param>
    ''' <returns>複数出力項目設定結果</returns>
    ''' <history>
    ''' 2011/8/15 付番【T32-027】部数（帳票単位管理）
    ''' </history>
    Public Function SetPrintBusu(ByVal userContext As UserContextData, ByVal printShijiReportList As DataSet) As Boolean

        Dim FwkPrintShijiAdp As New DataAccess.PrintShijiDac

        ' The whole list is passed with office, client and user IDs, and True is returned whenever
        ' this call does not throw.
        FwkPrintShijiAdp.SetPrintBusu(userContext.JimushoID, userContext.Komonsaki.NaibuID, userContext.User.UserID, printShijiReportList)

        Return True
    End Function

End Class
