''' <summary>印刷指示。帳票の一覧 (M_FwkReportList) と、顧問先ごとの印刷部数 (M_FwkPrintBusu)。</summary>
Public Class PrintShijiDac

    ''' <summary>
    ''' Both report-list reads and copy-count writes in this class use this database.
    ''' </summary>
    Private Const Db As String = "Pap05DB"

    ''' <summary>帳票グループの帳票を ds の表 "ReportList" に足す</summary>
    Public Function GetReportListData(ByVal groupCode As String, ByVal dataVersion As Integer, ByVal ds As DataSet) As DataSet
        ' Rows are appended into the caller's ds as table "ReportList", ordered by SortNumber.
        ' Teishutsu through JimushoHikae are the per-report counts that SetPrintBusu writes back.
        Return FillTo(ds, Db, "ReportList", "SELECT ClassName1, ClassName2, DirectPrintA3, GroupCode, FormName, Teishutsu, Jumen, Etc1, Etc2, Hikae, JimushoHikae, IsActiveReports" &
                      " FROM M_FwkReportList WHERE GroupCode = @G AND DataVersion = @V ORDER BY SortNumber", Nothing, Nothing, "@G", groupCode, "@V", dataVersion)
    End Function

    Public Function GetPrintBusu(ByVal jimushoID As String, ByVal naibuID As Integer) As DataSet
        ' Returns every column of the count rows for one office and client (NaibuID).
        Return Fill(Db, "M_FwkPrintBusu", "SELECT * FROM M_FwkPrintBusu WHERE JimushoID = @J AND NaibuID = @N", Nothing, Nothing, "@J", jimushoID, "@N", naibuID)
    End Function

    ''' <summary>表 "ReportList" の各帳票の部数を顧問先の部数として書く</summary>
    Public Sub SetPrintBusu(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal userID As String, ByVal ds As DataSet)
        ' Run supplies the connection c and transaction t to the lambda, and every DELETE and
        ' INSERT below uses that pair.
        Run(Db, Nothing, Nothing,
            Function(c, t)
                For Each row As DataRow In ds.Tables("ReportList").Rows
                    ' ClassName1 and FormName become the row key, stored as ClassName and
                    ' FormName. ClassName2 is not part of the key.
                    Dim args As Object() = {"@J", jimushoID, "@N", naibuID, "@C", NStr(row("ClassName1")), "@F", NStr(row("FormName")),
                                            "@T", row("Teishutsu"), "@JU", row("Jumen"), "@E1", row("Etc1"), "@E2", row("Etc2"), "@H", row("Hikae"), "@JH", row("JimushoHikae"), "@U", userID}
                    ' Deleting before inserting replaces any earlier counts for the same report.
                    ' Saving twice leaves one row per report, not two.
                    Command(c, t, "DELETE FROM M_FwkPrintBusu WHERE JimushoID = @J AND NaibuID = @N AND ClassName = @C AND FormName = @F", args).ExecuteNonQuery()
                    Command(c, t, "INSERT INTO M_FwkPrintBusu (JimushoID, NaibuID, ClassName, FormName, TeishutsuBusu, JumenBusu, Etc1Busu, Etc2Busu, HikaeBusu, JimushoHikaeBusu, UpdateUserID)" &
                            " VALUES (@J, @N, @C, @F, @T, @JU, @E1, @E2, @H, @JH, @U)", args).ExecuteNonQuery()
                Next
                ' The 0 only fills the Function lambda's return. SetPrintBusu discards it.
                Return 0
            End Function)
    End Sub

End Class

''' <summary>
''' 印刷項目の設定。既定 (M_FwkPrintItemDefault) を、事務所の設定 (M_FwkPrintItem の UserID "") か
''' ユーザの設定 (UserID あり) で年度ごとに上書きする。出力の初期設定は M_FwkPrintItemGeneral。
''' </summary>
Public Class PrintItemSettingDac

    ''' <summary>
    ''' Print-item defaults, overrides and output settings all live in this database.
    ''' </summary>
    Private Const Db As String = "Pap05DB"

    Public Function GetPrintItemGeneral(ByVal uc As UserContextData) As DataTable
        ' Returns the office's rows from M_FwkPrintItemGeneral, which hold OutputInitSetting.
        Return FillTable(Db, "PrintItemGeneral", "SELECT * FROM M_FwkPrintItemGeneral WHERE JimushoID = @J", Nothing, Nothing, "@J", uc.JimushoID)
    End Function

    Public Sub SetPrintItemGeneral(ByVal uc As UserContextData, ByVal table As DataTable)
        ' A Nothing or empty table writes nothing. Only row 0 is read after this.
        If table Is Nothing OrElse table.Rows.Count = 0 Then Return
        Dim value As Integer = NInt(table.Rows(0)("OutputInitSetting"))
        ' Upserts the office's single OutputInitSetting row. The UPDATE comes first, and 0 rows
        ' affected means the office has no row yet.
        If Exec(Db, "UPDATE M_FwkPrintItemGeneral SET OutputInitSetting = @O WHERE JimushoID = @J", Nothing, Nothing, "@O", value, "@J", uc.JimushoID) = 0 Then
            Exec(Db, "INSERT INTO M_FwkPrintItemGeneral (JimushoID, OutputInitSetting) VALUES (@J, @O)", Nothing, Nothing, "@J", uc.JimushoID, "@O", value)
        End If
    End Sub

    Public Function GetOutputInitSetting(ByVal uc As UserContextData) As Integer
        ' Reads the same value that SetPrintItemGeneral writes, converted with NInt.
        Return NInt(Scalar(Db, "SELECT OutputInitSetting FROM M_FwkPrintItemGeneral WHERE JimushoID = @J", Nothing, Nothing, "@J", uc.JimushoID))
    End Function

    Private Shared Function GetItems(ByVal uc As UserContextData, ByVal groupCode As String, ByVal jigyoNendo As Integer, ByVal userID As String) As DataSet
        ' "TreeNodeInfo" holds the distinct class and form pairs of the group, ordered by
        ' ClassName.
        Dim ds As DataSet = Fill(Db, "TreeNodeInfo", "SELECT DISTINCT ClassName, FormName FROM M_FwkPrintItemDefault WHERE GroupCode = @G ORDER BY ClassName", Nothing, Nothing, "@G", groupCode)
        ' The LEFT JOIN keeps every default item, and COALESCE takes the override only where a row
        ' exists for this office, userID and year. Example: default TeishutsuPrintUmu 1 with an
        ' override of 0 gives 0; with no override it gives 1. A user's missing override falls back
        ' to the default, not to the office's "" row.
        Return FillTo(ds, Db, "PrintItem", "SELECT d.ClassName, d.ItemID, d.ItemName, COALESCE(p.TeishutsuPrintUmu, d.TeishutsuPrintUmu) AS TeishutsuPrintUmu," &
                      " COALESCE(p.HikaePrintUmu, d.HikaePrintUmu) AS HikaePrintUmu FROM M_FwkPrintItemDefault d LEFT JOIN M_FwkPrintItem p ON p.JimushoID = @J AND p.UserID = @U" &
                      " AND p.JigyoNendo = @Y AND p.ClassName = d.ClassName AND p.ItemID = d.ItemID WHERE d.GroupCode = @G ORDER BY d.ClassName, d.ItemID", Nothing, Nothing,
                      "@J", uc.JimushoID, "@U", userID, "@Y", jigyoNendo, "@G", groupCode)
    End Function

    Public Function GetPrintItem(ByVal uc As UserContextData, ByVal groupCode As String, ByVal jigyoNendo As Integer) As DataSet
        ' UserID "" reads office-level overrides.
        Return GetItems(uc, groupCode, jigyoNendo, "")
    End Function

    Public Function GetPrintItemUser(ByVal uc As UserContextData, ByVal groupCode As String, ByVal jigyoNendo As Integer) As DataSet
        ' Reads the current user's own overrides. The fallback is the default table, not the
        ' office setting.
        Return GetItems(uc, groupCode, jigyoNendo, uc.User.UserID)
    End Function

    Public Function GetPrintItemDefault(ByVal uc As UserContextData, ByVal className As String) As DataTable
        ' Returns all default items of one report class, ordered by ItemID.
        Return FillTable(Db, "PrintItemDefault", "SELECT * FROM M_FwkPrintItemDefault WHERE ClassName = @C ORDER BY ItemID", Nothing, Nothing, "@C", className)
    End Function

    Private Shared Sub SetItems(ByVal uc As UserContextData, ByVal table As DataTable, ByVal jigyoNendo As Integer, ByVal userID As String)
        ' Runs the whole save through one Run call, like SetPrintBusu.
        Run(Db, Nothing, Nothing,
            Function(c, t)
                For Each row As DataRow In table.Rows
                    ' NBool normalizes the two print flags before saving. ItemName is passed as
                    ' stored in the row.
                    Dim args As Object() = {"@J", uc.JimushoID, "@U", userID, "@Y", jigyoNendo, "@C", NStr(row("ClassName")), "@I", NStr(row("ItemID")), "@N", row("ItemName"),
                                            "@T", NBool(row("TeishutsuPrintUmu")), "@H", NBool(row("HikaePrintUmu"))}
                    ' Each item row is deleted and reinserted under office, user, year, class and
                    ' item. Overrides for items absent from table are left as they are.
                    Command(c, t, "DELETE FROM M_FwkPrintItem WHERE JimushoID = @J AND UserID = @U AND JigyoNendo = @Y AND ClassName = @C AND ItemID = @I", args).ExecuteNonQuery()
                    Command(c, t, "INSERT INTO M_FwkPrintItem (JimushoID, UserID, JigyoNendo, ClassName, ItemID, ItemName, TeishutsuPrintUmu, HikaePrintUmu) VALUES (@J, @U, @Y, @C, @I, @N, @T, @H)",
                            args).ExecuteNonQuery()
                Next
                Return 0
            End Function)
    End Sub

    Public Sub SetPrintItem(ByVal uc As UserContextData, ByVal table As DataTable, ByVal jigyoNendo As Integer)
        ' UserID "" saves office-level overrides.
        SetItems(uc, table, jigyoNendo, "")
    End Sub

    Public Sub SetPrintItemUser(ByVal uc As UserContextData, ByVal table As DataTable, ByVal jigyoNendo As Integer)
        ' Saves overrides under the current user's ID.
        SetItems(uc, table, jigyoNendo, uc.User.UserID)
    End Sub

    Public Function DeletePrintItemSettingUser(ByVal uc As UserContextData, ByVal userID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Deletes the user's overrides for every year and class, within the caller's connection
        ' and transaction.
        Return Exec(Db, "DELETE FROM M_FwkPrintItem WHERE JimushoID = @J AND UserID = @U", con, tran, "@J", uc.JimushoID, "@U", userID)
    End Function

    Public Function UpdatePrintItemSettingUser(ByVal uc As UserContextData, ByVal beforeUserID As String, ByVal afterUserID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Moves every override row of beforeUserID in this office to afterUserID, across all
        ' years.
        Return Exec(Db, "UPDATE M_FwkPrintItem SET UserID = @A WHERE JimushoID = @J AND UserID = @B", con, tran, "@A", afterUserID, "@J", uc.JimushoID, "@B", beforeUserID)
    End Function

End Class

''' <summary>帳票の一覧 (M_FwkReportList)</summary>
Public Class ReportListDac

    Public Function GetReportListData() As ReportListData()
        ' Reads ClassName1 for every report of every group and data version, ordered by GroupCode
        ' then SortNumber.
        Dim table As DataTable = Fill("Pap05DB", "ReportList", "SELECT ClassName1 FROM M_FwkReportList ORDER BY GroupCode, SortNumber", Nothing, Nothing).Tables(0)
        Return (From row As DataRow In table.Rows Select New ReportListData).ToArray()
    End Function

    Public Function GetFormNameData(ByVal dataVersion As Integer, ByVal className As String) As String
        ' Looks up the form name for one class within one data version.
        Return NStr(Scalar("Pap05DB", "SELECT FormName FROM M_FwkReportList WHERE ClassName1 = @C AND DataVersion = @V", Nothing, Nothing, "@C", className, "@V", dataVersion))
    End Function

    ''' <summary>帳票 (カンマ区切りのクラス名) のどれかが商標を使うか</summary>
    Public Function GetTrademarkUse(ByVal uc As UserContextData, ByVal classNames As String) As Boolean
        Dim args As New List(Of Object)
        Dim names As New List(Of String)
        ' Splits on commas and trims each name. Example: "A, B" gives @C0 = "A" and @C1 = "B".
        ' Split always yields at least one element, even for Nothing, so the IN list is never
        ' empty.
        For Each name As String In If(classNames, "").Split(","c)
            names.Add("@C" & names.Count)
            args.AddRange({names(names.Count - 1), name.Trim()})
        Next
        ' Returns True if any listed class has TrademarkUse = 1 in any data version.
        Return Exists("Pap05DB", "SELECT 1 FROM M_FwkReportList WHERE TrademarkUse = 1 AND ClassName1 IN (" & String.Join(", ", names) & ")", Nothing, Nothing, args.ToArray())
    End Function

End Class
