''' <summary>
''' 顧問先 (M_CmmKomonsakiInfo。1行が顧問先の1年度で、ZennenNaibuID が前年度の行) と、
''' 年度ごとのサブシステムの処理区分 (M_CmmKomonsakiShoriKbn: 利用フラグ、データバージョン、事業年度)。
''' </summary>
Public Class KomonsakiUtilDac

    ''' <summary>
    ''' Connection name passed first to Fill, Scalar, Exec, FillTo, InsertRows and Exists throughout
    ''' the class. CopyMyNumber is the one method that works on a different database ("NMDB").
    ''' </summary>
    Private Const Db As String = "Pap05DB"
    Private Const InfoAndShori As String = "SELECT k.*, s.SubSystemID, s.SubSystemUseFlg, s.DataVersion, s.FromJigyoNendo AS SubSystemFromJigyoNendo, s.ToJigyoNendo AS SubSystemToJigyoNendo" &
        " FROM M_CmmKomonsakiInfo k LEFT JOIN M_CmmKomonsakiShoriKbn s ON s.JimushoID = k.JimushoID AND s.NaibuID = k.NaibuID AND s.SubSystemID = @S"

    ''' <summary>値の並びを IN 句のパラメータ (@prefix0, @prefix1 …) にし、args に足す</summary>
    Private Shared Function InList(ByVal prefix As String, ByVal values As IEnumerable, ByVal args As List(Of Object)) As String
        ' Gives every value its own bound parameter, so only prefix and the generated names reach
        ' the SQL text. Each name is numbered with the count before it is added. For example,
        ' prefix "K" with {"100","200"} returns "@K0, @K1" and appends "@K0","100","@K1","200" to
        ' args. Callers building one statement use different prefixes so the names do not clash
        ' with each other or with @J.
        Dim names As New List(Of String)
        For Each value As Object In values
            names.Add("@" & prefix & names.Count)
            args.AddRange({names(names.Count - 1), value})
        Next
        ' With no values the clause becomes "IN (NULL)", which is valid SQL that matches no row.
        ' An empty list therefore makes a SELECT return nothing and a DELETE remove nothing,
        ' instead of failing on "IN ()".
        If names.Count = 0 Then Return "NULL"
        Return String.Join(", ", names)
    End Function

    Private Shared Function ToShoriKbn(ByVal row As DataRow) As ShoriKbnData
        ' Maps a raw M_CmmKomonsakiShoriKbn row, so it reads that table's own
        ' FromJigyoNendo/ToJigyoNendo columns, not the aliased names of InfoAndShori.
        Return New ShoriKbnData With {.SubSystemID = NStr(row("SubSystemID")), .SubSystemUseFlg = NBool(row("SubSystemUseFlg")), .NaibuID = NInt(row("NaibuID")),
                                      .DataVersion = NInt(row("DataVersion")), .FromJigyoNendo = NDate(row("FromJigyoNendo")), .ToJigyoNendo = NDate(row("ToJigyoNendo"))}
    End Function

    Private Shared Function NDate(ByVal value As Object) As Date
        ' Both DBNull and Nothing become Nothing, which for a Date is its default value (January 1
        ' of year 1). A missing date therefore reaches callers as that default rather than as an
        ' error.
        Return If(IsDBNull(value) OrElse value Is Nothing, Nothing, CDate(value))
    End Function

#Region "処理区分"

    ''' <summary>内部IDの全サブシステムの処理区分</summary>
    Public Function GetShoriKbn(ByVal naibuID As Integer) As ShoriKbnCollection
        Dim result As New ShoriKbnCollection
        ' Returns one ShoriKbnData per processing-class row of the internal ID (one per
        ' subsystem), in the order the query returns them.
        For Each row As DataRow In Fill(Db, "Table", "SELECT * FROM M_CmmKomonsakiShoriKbn WHERE NaibuID = @N", Nothing, Nothing, "@N", naibuID).Tables(0).Rows
            result.Add(ToShoriKbn(row))
        Next
        Return result
    End Function

    ''' <summary>内部IDの処理区分 (表 "Table"。subSystemID が Nothing なら全サブシステム)</summary>
    Public Function GetShoriKbn(ByVal jimushoID As String, ByVal naibuID As Integer, Optional ByVal subSystemID As String = Nothing,
                                Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing) As DataSet
        ' The SubSystemID condition is appended only when subSystemID is given, so passing Nothing
        ' returns the rows of every subsystem for that year. The optional con and tran let this
        ' run inside a caller's transaction.
        Return Fill(Db, "Table", "SELECT * FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND NaibuID = @N" & If(subSystemID Is Nothing, "", " AND SubSystemID = @S"), con, tran,
                    "@J", jimushoID, "@N", naibuID, "@S", subSystemID)
    End Function

    Public Function GetShoriKbnList(ByVal komonsakis As KomonsakiSelectCollection) As ShoriKbnCollection()
        ' Runs one GetShoriKbn query per selected komonsaki. The array is index-aligned with
        ' komonsakis, so element i holds the processing classes of the i-th entry's NaibuID.
        Return (From uc In komonsakis Select GetShoriKbn(uc.Komonsaki.NaibuID)).ToArray()
    End Function

    Public Function GetSubSystemDataVersion(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal subSystemID As String,
                                            ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Integer
        ' Reads the DataVersion of one year and subsystem on the caller's connection and
        ' transaction. This lets it be used in the same unit of work as UpdateDataVersion, which
        ' writes that column.
        Return NInt(Scalar(Db, "SELECT DataVersion FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND NaibuID = @N AND SubSystemID = @S", con, tran,
                           "@J", jimushoID, "@N", naibuID, "@S", subSystemID))
    End Function

    ''' <summary>サブシステムの事業年度 (From/ToJigyoNendo) と顧問先の基本の事業年度・締日</summary>
    Public Function GetSubSystemKomonData(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal subSystemID As String, ByVal dataVersion As Integer,
                                          ByVal con As SqlConnection, ByVal tran As SqlTransaction) As SubSystemKomonSearchData
        ' NaibuID is set before the lookup, so the result names the year even when no row is
        ' found. In that case every other field keeps its initial value.
        Dim result As New SubSystemKomonSearchData With {.NaibuID = naibuID}
        ' Whether a row exists depends only on the Info row, because @S sits in the LEFT JOIN. A
        ' year without a processing-class row for subSystemID still fills the basic year and the
        ' closing date. Its subsystem dates come back NULL and turn into default dates through
        ' NDate.
        Dim table As DataTable = Fill(Db, "Table", InfoAndShori & " WHERE k.JimushoID = @J AND k.NaibuID = @N", con, tran, "@S", subSystemID, "@J", jimushoID, "@N", naibuID).Tables(0)
        If table.Rows.Count > 0 Then
            ' Only the first row is read. Subsystem dates come from the aliased columns, and basic
            ' dates and the closing month/day come from the Info row's own columns.
            With table.Rows(0)
                result.FromJigyoNendo = NDate(.Item("SubSystemFromJigyoNendo"))
                result.ToJigyoNendo = NDate(.Item("SubSystemToJigyoNendo"))
                result.FromBasicJigyoNendo = NDate(.Item("FromBasicJigyoNendo"))
                result.ToBasicJigyoNendo = NDate(.Item("ToBasicJigyoNendo"))
                result.ShimebiMonth = NInt(.Item("ShimebiMonth"))
                result.ShimebiDay = NInt(.Item("ShimebiDay"))
            End With
        End If
        Return result
    End Function

    Public Function GetSubSystemNendo(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal jimushoID As String, ByVal naibuID As Integer, ByVal subSystemID As String) As DataSet
        ' Year range of one subsystem as a DataSet. An empty "Table" means the year has no
        ' processing-class row for that subsystem.
        Return Fill(Db, "Table", "SELECT FromJigyoNendo, ToJigyoNendo FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND NaibuID = @N AND SubSystemID = @S", con, tran,
                    "@J", jimushoID, "@N", naibuID, "@S", subSystemID)
    End Function

    Public Function GetUseSubSystem(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal subSystemID As String) As Boolean
        ' Use flag of one year and subsystem, converted from the single scalar value by NBool.
        Return NBool(Scalar(Db, "SELECT SubSystemUseFlg FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND NaibuID = @N AND SubSystemID = @S", Nothing, Nothing,
                            "@J", jimushoID, "@N", naibuID, "@S", subSystemID))
    End Function

    Public Function SetShoriKbnLastUpdateTime(ByVal uc As UserContextData, ByVal naibuID As Integer, ByVal subSystemID As String) As Integer
        ' Touches only LastUpdateTime. The office comes from uc, while the year and subsystem come
        ' from the arguments, not from uc's komonsaki. Returns whatever Exec returns for the
        ' UPDATE.
        Return Exec(Db, "UPDATE M_CmmKomonsakiShoriKbn SET LastUpdateTime = GETDATE() WHERE JimushoID = @J AND NaibuID = @N AND SubSystemID = @S", Nothing, Nothing,
                    "@J", uc.JimushoID, "@N", naibuID, "@S", subSystemID)
    End Function

    Public Sub UpdateDataVersion(ByVal uc As UserContextData, ByVal dataVersion As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 ByVal isAll As Boolean, Optional ByVal timeout As Integer = 0)
        ' The key is taken entirely from uc (office, uc.Komonsaki.NaibuID, uc.SubSystemID), so uc
        ' must already point at the year and subsystem being versioned. LastUpdateTime is
        ' refreshed in the same statement as the version.
        Exec(Db, "UPDATE M_CmmKomonsakiShoriKbn SET DataVersion = @V, LastUpdateTime = GETDATE() WHERE JimushoID = @J AND NaibuID = @N AND SubSystemID = @S", con, tran,
             "@V", dataVersion, "@J", uc.JimushoID, "@N", uc.Komonsaki.NaibuID, "@S", uc.SubSystemID)
    End Sub

    ''' <summary>サブシステムをデータバージョン dataVersion で使う内部ID (表0: NaibuID)</summary>
    Public Function GetSubSystemKomonsakiList(ByVal uc As UserContextData, ByVal subSystemID As String, ByVal dataVersion As Integer,
                                              ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Covers every komonsaki year of the office whose processing class for the subsystem has
        ' exactly dataVersion and is in use (SubSystemUseFlg = 1). Years with the flag off are
        ' left out even if the version matches.
        Return Fill(Db, "Table", "SELECT NaibuID FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND SubSystemID = @S AND DataVersion = @V AND SubSystemUseFlg = 1", con, tran,
                    "@J", uc.JimushoID, "@S", subSystemID, "@V", dataVersion)
    End Function

    Public Function GetSubSystemKomonsakiListForHcsConvert(ByVal uc As UserContextData, ByVal subSystemID As String, ByVal dataVersion As Integer,
                                                           ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Returns the same rows as GetSubSystemKomonsakiList for the same arguments.
        Return GetSubSystemKomonsakiList(uc, subSystemID, dataVersion, con, tran)
    End Function

#End Region

#Region "データバージョンとコンバート"

    Public Function GetMaxDataVersion(ByVal jimushoID As String, ByVal subSystemID As String) As Integer
        ' Highest version registered for the subsystem in the version-control table. MAX over no
        ' rows yields NULL, which is handed to NInt as is.
        Return NInt(Scalar(Db, "SELECT MAX(DataVersion) FROM T_FwkVersionControl WHERE JimushoID = @J AND SubSystemID = @S", Nothing, Nothing, "@J", jimushoID, "@S", subSystemID))
    End Function

    Public Function GetSubSystemMaxJigyoNendo(ByVal jimushoID As String, ByVal subSystemID As String, ByVal komonsakiID As String) As Date
        ' The inner join keeps only years of komonsakiID that have a processing-class row for the
        ' subsystem. Among them it returns the latest subsystem start date (not the Info year's
        ' start), converted through NDate.
        Return NDate(Scalar(Db, "SELECT MAX(s.FromJigyoNendo) FROM M_CmmKomonsakiShoriKbn s INNER JOIN M_CmmKomonsakiInfo k ON k.JimushoID = s.JimushoID AND k.NaibuID = s.NaibuID" &
                            " WHERE s.JimushoID = @J AND s.SubSystemID = @S AND k.KomonsakiID = @K", Nothing, Nothing, "@J", jimushoID, "@S", subSystemID, "@K", komonsakiID))
    End Function

    ''' <summary>顧問先のサブシステムの年度 (新しい年度が先)</summary>
    Public Function GetDataConvertInfo(ByVal jimushoID As String, ByVal subSystemID As String, ByVal komonsakiID As String) As DataSet
        ' Lists each year of the komonsaki number that has a processing-class row for the
        ' subsystem, newest subsystem start first. Each row carries its NaibuID, DataVersion and
        ' the Info row's ParentKbn.
        Return Fill(Db, "Table", "SELECT s.FromJigyoNendo, s.NaibuID, s.DataVersion, k.ParentKbn FROM M_CmmKomonsakiShoriKbn s INNER JOIN M_CmmKomonsakiInfo k" &
                    " ON k.JimushoID = s.JimushoID AND k.NaibuID = s.NaibuID WHERE s.JimushoID = @J AND s.SubSystemID = @S AND k.KomonsakiID = @K ORDER BY s.FromJigyoNendo DESC",
                    Nothing, Nothing, "@J", jimushoID, "@S", subSystemID, "@K", komonsakiID)
    End Function

    Public Function GetDataConvertKomonsakiInfo(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal subSystemID As String) As DataSet
        ' One row per year and subsystem with the version and subsystem year range. An empty table
        ' means no processing-class row.
        Return Fill(Db, "Table", "SELECT DataVersion, FromJigyoNendo, ToJigyoNendo FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND NaibuID = @N AND SubSystemID = @S",
                    Nothing, Nothing, "@J", jimushoID, "@N", naibuID, "@S", subSystemID)
    End Function

    ''' <summary>データバージョンとコンバート判定日 (古いバージョンが先)</summary>
    Public Function GetVersionControlInfo(ByVal jimushoID As String, ByVal subSystemID As String) As DataSet
        ' Sorted by ascending DataVersion so a caller can walk the versions from oldest to newest,
        ' each with its ConvertJudgeDate.
        Return Fill(Db, "Table", "SELECT DataVersion, ConvertJudgeDate FROM T_FwkVersionControl WHERE JimushoID = @J AND SubSystemID = @S ORDER BY DataVersion", Nothing, Nothing,
                    "@J", jimushoID, "@S", subSystemID)
    End Function

    ''' <summary>顧問先のサブシステムのデータ (カタログの顧問先テーブルの、その内部IDの行)</summary>
    Public Function GetTableData(ByVal uc As UserContextData, ByVal basicConvertKbn As Boolean, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        Dim ds As New DataSet
        ' The subsystem's table catalog from DataListDac is filtered in memory with
        ' DataTable.Select. Only rows whose TableAttribute is '2' name the tables read here.
        For Each row As DataRow In New DataListDac().GetDataList(uc.SubSystemID, con, tran).DataList.Tables(0).Select("TableAttribute = '2'")
            ' Tables flagged NendoKbn get the subsystem version appended to the physical name. For
            ' example, TableName "T_Abc" with SubSystemVersion 3 reads "T_Abc3", while an
            ' unflagged table keeps "T_Abc". The name comes from the catalog and is concatenated
            ' into the SQL.
            Dim table As String = NStr(row("TableName")) & If(NBool(row("NendoKbn")), uc.SubSystemVersion.ToString(), "")
            ' Each table is loaded into ds under its physical name, restricted to uc's office and
            ' year. PutTableData later takes each DataTable's TableName as the table to write back
            ' to.
            FillTo(ds, Db, table, "SELECT * FROM " & table & " WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@J", uc.JimushoID, "@N", uc.Komonsaki.NaibuID)
        Next
        Return ds
    End Function

    ''' <summary>コンバートしたデータを書く (表名のテーブルの、その内部IDの行を入れ替える)</summary>
    Public Sub PutTableData(ByVal uc As UserContextData, ByVal ds As DataSet, ByVal dataVersion As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' For each table, all rows of uc's year are deleted first and then the rows in ds are
        ' inserted, so the table ends with exactly ds's rows for that year. A DataTable with no
        ' rows just clears them. Reversing the order would delete the inserted rows as well. Both
        ' statements use the caller's connection and transaction, so undoing a partial write is
        ' left to the caller.
        For Each table As DataTable In ds.Tables
            Exec(Db, "DELETE FROM " & table.TableName & " WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@J", uc.JimushoID, "@N", uc.Komonsaki.NaibuID)
            InsertRows(Db, table, con, tran)
        Next
    End Sub

    ''' <summary>テーブルの列の型を持つ空の表</summary>
    Public Function SelectDBinfo(ByVal tableName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' TOP 0 returns no rows but the full column schema, giving an empty table named tableName
        ' with the database's column types.
        Return Fill(Db, tableName, "SELECT TOP 0 * FROM " & tableName, con, tran)
    End Function

    ''' <summary>顧問先テーブルに記録された更新バージョン (UpdateVersion 列)</summary>
    Public Function GetUpdateVersion(ByVal uc As UserContextData, ByVal tableName As String) As String
        ' UpdateVersion of uc's year in the named table, read as a string through NStr.
        Return NStr(Scalar(Db, "SELECT UpdateVersion FROM " & tableName & " WHERE JimushoID = @J AND NaibuID = @N", Nothing, Nothing, "@J", uc.JimushoID, "@N", uc.Komonsaki.NaibuID))
    End Function

    ''' <summary>テーブルのどれかにその内部IDの行があるか</summary>
    Public Function IsExistKomonsakiData(ByVal tables() As String, ByVal jimushoID As String, ByVal naibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean
        ' Nothing returns False at once. An empty array also ends as False, because Any over no
        ' elements is False.
        If tables Is Nothing Then Return False
        ' Any stops at the first table that has a row of the year, so the remaining tables are not
        ' queried.
        Return tables.Any(Function(table) Exists(Db, "SELECT 1 FROM " & table & " WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@J", jimushoID, "@N", naibuID))
    End Function

    Public Function ExistTableDataByNaibuID(ByVal uc As UserContextData, ByVal tableName As String, ByVal naibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean
        ' Single-table form of IsExistKomonsakiData, with the office taken from uc and the year
        ' from naibuID.
        Return IsExistKomonsakiData({tableName}, uc.JimushoID, naibuID, con, tran)
    End Function

#End Region

#Region "顧問先"

    Public Function GetKomonsakiList(ByVal jimushoID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        ' The correlated subquery keeps, for each KomonsakiID, only the row whose FromJigyoNendo
        ' equals that number's latest one. The result is one row per komonsaki in its newest year,
        ' sorted by number. For example, rows (100, 2022-04-01) and (100, 2023-04-01) return only
        ' the 2023 row. Two rows of one number sharing the latest date would both appear.
        Return Fill(Db, "KomonsakiList", "SELECT * FROM M_CmmKomonsakiInfo AS K WHERE JimushoID = @J AND FromJigyoNendo = " &
            "(SELECT MAX(FromJigyoNendo) FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND KomonsakiID = K.KomonsakiID) ORDER BY KomonsakiID", con, tran, "@J", jimushoID)
    End Function

    ''' <summary>内部IDの顧問先番号 (なければ "")</summary>
    Public Function GetKomonsakiID(ByVal jimushoID As String, ByVal naibuID As Integer, Optional ByVal con As SqlConnection = Nothing,
                                   Optional ByVal tran As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0) As String
        ' KomonsakiID of one year row, converted through NStr.
        Return NStr(Scalar(Db, "SELECT KomonsakiID FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@J", jimushoID, "@N", naibuID))
    End Function

    Public Function GetParentNaibuID(ByVal jimushoID As String, ByVal naibuID As Integer) As Integer
        ' ParentNaibuID of the year. GetChildUserContext follows this same column in the other
        ' direction.
        Return NInt(Scalar(Db, "SELECT ParentNaibuID FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND NaibuID = @N", Nothing, Nothing, "@J", jimushoID, "@N", naibuID))
    End Function

    ''' <summary>前年度の内部ID (前年度がなければ DBNull)</summary>
    Public Function GetZennenNaibuID(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal jimushoID As String, ByVal naibuID As Integer) As Object
        ' Nothing from Scalar (no such year row) is turned into DBNull.Value, so callers test a
        ' single marker with IsDBNull.
        Dim value As Object = Scalar(Db, "SELECT ZennenNaibuID FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@J", jimushoID, "@N", naibuID)
        Return If(value Is Nothing, DBNull.Value, value)
    End Function

    ''' <summary>顧問先の数 (顧問先番号で数える)</summary>
    Public Function GetOuterkomonsakiSummaryCount(ByVal jimushoID As String) As Integer
        ' DISTINCT counts each komonsaki number once, however many year rows it has.
        Return NInt(Scalar(Db, "SELECT COUNT(DISTINCT KomonsakiID) FROM M_CmmKomonsakiInfo WHERE JimushoID = @J", Nothing, Nothing, "@J", jimushoID))
    End Function

    Public Function GetKomonsakiInfoAllByNaibuID(ByVal jimushoID As String, ByVal naibuID As Integer) As DataSet
        Return Fill(Db, "KomonsakiInfo", "SELECT * FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND NaibuID = @N", Nothing, Nothing, "@J", jimushoID, "@N", naibuID)
    End Function

    Public Function GetKomonsakiInfoORDERBYJigyoNendoDESC(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Every year row of one komonsaki number, newest first, in a table named after the source
        ' table.
        Return Fill(Db, "M_CmmKomonsakiInfo", "SELECT * FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND KomonsakiID = @K ORDER BY FromJigyoNendo DESC", con, tran,
                    "@J", jimushoID, "@K", komonsakiID)
    End Function

    ''' <summary>顧問先の最新年度 (当年) の行 (表 "Table")</summary>
    Public Function GetTounenKomonsakiInfo(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                           Optional ByVal timeout As Integer = 0) As DataSet
        ' TOP 1 combined with the descending FromJigyoNendo order keeps only the newest year's
        ' row.
        Return Fill(Db, "Table", "SELECT TOP 1 * FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND KomonsakiID = @K ORDER BY FromJigyoNendo DESC", con, tran,
                    "@J", jimushoID, "@K", komonsakiID)
    End Function

    Public Function GetKomonsakiCurrentYearData(ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Same query as GetTounenKomonsakiInfo, with the office taken from uc.
        Return GetTounenKomonsakiInfo(uc.JimushoID, komonsakiID, con, tran)
    End Function

    ''' <summary>締日 {月, 日}</summary>
    Public Function GetShimebi(ByVal jimushoID As String, ByVal naibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As Integer()
        ' Closing month and day of one year row.
        Dim table As DataTable = Fill(Db, "Table", "SELECT ShimebiMonth, ShimebiDay FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@J", jimushoID, "@N", naibuID).Tables(0)
        ' With no row the result is {0, 0}. Otherwise index 0 holds the month and index 1 the day.
        If table.Rows.Count = 0 Then Return {0, 0}
        Return {NInt(table.Rows(0)("ShimebiMonth")), NInt(table.Rows(0)("ShimebiDay"))}
    End Function

    Public Function GetKomonsakiValue(ByVal jimushoID As String, ByVal komonsakiID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Additional values stored per komonsaki number, not per year. UpdateAllKomonsakiID
        ' renames this table's rows along with the number.
        Return Fill(Db, "M_CmmKomonsakiValue", "SELECT * FROM M_CmmKomonsakiValue WHERE JimushoID = @J AND KomonsakiID = @K", con, tran, "@J", jimushoID, "@K", komonsakiID)
    End Function

    Public Function GetKanyoZeirishiInfo(ByVal jimushoID As String, ByVal naibuID As Integer) As DataSet
        ' Rows of the involved-tax-accountant table for one year.
        Return Fill(Db, "M_CmmKomonsakiKanyoZeirishiInfo", "SELECT * FROM M_CmmKomonsakiKanyoZeirishiInfo WHERE JimushoID = @J AND NaibuID = @N", Nothing, Nothing,
                    "@J", jimushoID, "@N", naibuID)
    End Function

    ''' <summary>事務所の税理士 (名前で絞る)</summary>
    Public Function GetZeirishiInfo(ByVal jimushoID As String, ByVal zeirishiName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                    Optional ByVal timeout As Integer = 0) As DataSet
        ' Exact match on ZeirishiName within the office.
        Return Fill(Db, "Table", "SELECT * FROM M_CmmZeirishiInfo WHERE JimushoID = @J AND ZeirishiName = @Z", con, tran, "@J", jimushoID, "@Z", zeirishiName)
    End Function

    Public Function GetZeirishiInfo(ByVal jimushoID As String) As DataSet
        ' All tax accountants of the office, sorted by Renban.
        Return Fill(Db, "M_CmmZeirishiInfo", "SELECT * FROM M_CmmZeirishiInfo WHERE JimushoID = @J ORDER BY Renban", Nothing, Nothing, "@J", jimushoID)
    End Function

#End Region

#Region "ユーザコンテキスト"

    ''' <summary>uc を写し、顧問先を row (顧問先と処理区分の列) にしたユーザコンテキスト</summary>
    Private Shared Function ContextFrom(ByVal uc As UserContextData, ByVal row As DataRow) As UserContextData
        ' Copies only the listed context fields from uc. The komonsaki fields are then overwritten
        ' from row.
        Dim result As New UserContextData With {.JimushoID = uc.JimushoID, .SubSystemID = uc.SubSystemID, .SubSystemVersion = uc.SubSystemVersion,
                                                .IsKanendo = uc.IsKanendo, .IsEtax = uc.IsEtax, .AuthKey = uc.AuthKey, .GroupID = uc.GroupID,
                                                .LoginGroupID = uc.LoginGroupID, .User = uc.User}
        ' row must carry both the Info columns and InfoAndShori's aliased subsystem columns,
        ' because both are read here.
        With result.Komonsaki
            .NaibuID = NInt(row("NaibuID"))
            .KomonsakiID = NStr(row("KomonsakiID"))
            .Name = NStr(row("KomonsakiName"))
            ' A true HojinKojinKbn maps to Hojin and false maps to Kojin.
            .Kubun = If(NBool(row("HojinKojinKbn")), FwkConst.KomonsakiKubun.Hojin, FwkConst.KomonsakiKubun.Kojin)
            .FromBasicJigyoNendo = NDate(row("FromBasicJigyoNendo"))
            .ToBasicJigyoNendo = NDate(row("ToBasicJigyoNendo"))
            ' Subsystem dates win; the Info year's own dates are used only when the LEFT JOIN
            ' found no processing-class row. For example, a subsystem start of 2023-01-01 against
            ' an Info start of 2023-04-01 gives 2023-01-01, and with no processing-class row it
            ' gives 2023-04-01.
            .FromJigyoNendo = If(IsDBNull(row("SubSystemFromJigyoNendo")), NDate(row("FromJigyoNendo")), NDate(row("SubSystemFromJigyoNendo")))
            .ToJigyoNendo = If(IsDBNull(row("SubSystemToJigyoNendo")), NDate(row("ToJigyoNendo")), NDate(row("SubSystemToJigyoNendo")))
            .ShimebiMonth = NInt(row("ShimebiMonth"))
            .ShimebiDay = NInt(row("ShimebiDay"))
        End With
        ' SubSystemVersion is replaced by the year's DataVersion only when a processing-class row
        ' was joined. Otherwise it keeps the version copied from uc.
        If Not IsDBNull(row("DataVersion")) Then result.SubSystemVersion = NInt(row("DataVersion"))
        Return result
    End Function

    ''' <summary>顧問先の子 (ParentNaibuID が uc の内部ID) のユーザコンテキスト</summary>
    Public Function GetChildUserContext(ByVal uc As UserContextData) As UserContextData()
        ' Children are the Info rows whose ParentNaibuID equals uc's NaibuID, sorted by
        ' KomonsakiID. They are joined on uc's subsystem. No children gives an empty array.
        Dim table As DataTable = Fill(Db, "Table", InfoAndShori & " WHERE k.JimushoID = @J AND k.ParentNaibuID = @N ORDER BY k.KomonsakiID", Nothing, Nothing,
                                      "@S", uc.SubSystemID, "@J", uc.JimushoID, "@N", uc.Komonsaki.NaibuID).Tables(0)
        Return (From row As DataRow In table.Rows Select ContextFrom(uc, row)).ToArray()
    End Function

    ''' <summary>内部IDの前年度のユーザコンテキスト (前年度がなければ Nothing)</summary>
    Public Function GetZennenUserContext(ByVal uc As UserContextData, ByVal naibuID As Integer, ByVal subSystemID As String) As UserContextData
        ' Only the first returned row is turned into a context.
        Dim table As DataTable = GetZennenUserContext2(uc, naibuID, subSystemID).Tables(0)
        If table.Rows.Count = 0 Then Return Nothing
        Dim result As UserContextData = ContextFrom(uc, table.Rows(0))
        ' ContextFrom copied uc.SubSystemID, so it is replaced with the subsystem the row was
        ' actually joined on.
        result.SubSystemID = subSystemID
        Return result
    End Function

    ''' <summary>内部IDの前年度の行 (顧問先とサブシステムの処理区分)</summary>
    Public Function GetZennenUserContext2(ByVal uc As UserContextData, ByVal naibuID As Integer, ByVal subSystemID As String) As DataSet
        ' The subquery looks up the given year's ZennenNaibuID. If that is NULL, or naibuID has no
        ' row, "k.NaibuID = NULL" matches nothing and the table is empty. @S is bound to
        ' subSystemID, not to uc's subsystem.
        Return Fill(Db, "Table", InfoAndShori & " WHERE k.JimushoID = @J AND k.NaibuID = (SELECT z.ZennenNaibuID FROM M_CmmKomonsakiInfo z WHERE z.JimushoID = @J AND z.NaibuID = @N)",
                    Nothing, Nothing, "@S", subSystemID, "@J", uc.JimushoID, "@N", naibuID)
    End Function

    ''' <summary>内部IDと顧問先とサブシステムの情報 (uc の顧問先・サブシステム)</summary>
    Public Function GetKomonsakiSubsyStemInfo(ByVal uc As UserContextData) As DataSet
        ' Same join as GetChildUserContext, but for uc's own year and subsystem.
        Return Fill(Db, "Table", InfoAndShori & " WHERE k.JimushoID = @J AND k.NaibuID = @N", Nothing, Nothing, "@S", uc.SubSystemID, "@J", uc.JimushoID, "@N", uc.Komonsaki.NaibuID)
    End Function

    ''' <summary>顧問先番号とサブシステムの組の全年度 (KomonsakiID, SubSystemID, FromJigyoNendo, NaibuID, DataVersion, ZennenNaibuID)</summary>
    Public Function GetKomonsakiSubsyStemInfo(ByVal uc As UserContextData, ByVal komonsakiIDs As ArrayList, ByVal subSystemIDs As ArrayList,
                                              ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' @J is placed first, and InList appends the K and S pairs after it, so all parameters
        ' share one args list.
        Dim args As New List(Of Object) From {"@J", uc.JimushoID}
        ' The inner join drops years that have no processing-class row for any listed subsystem,
        ' and a year appears once per matching subsystem. For example, komonsakiIDs {"100","200"}
        ' and subSystemIDs {"X"} give "IN (@K0, @K1)" and "IN (@S0)". Rows are grouped by number,
        ' newest year first.
        Dim sql As String = "SELECT k.KomonsakiID, s.SubSystemID, k.FromJigyoNendo, k.NaibuID, s.DataVersion, k.ZennenNaibuID FROM M_CmmKomonsakiInfo k INNER JOIN M_CmmKomonsakiShoriKbn s" &
            " ON s.JimushoID = k.JimushoID AND s.NaibuID = k.NaibuID WHERE k.JimushoID = @J AND k.KomonsakiID IN (" & InList("K", komonsakiIDs, args) & ")" &
            " AND s.SubSystemID IN (" & InList("S", subSystemIDs, args) & ") ORDER BY k.KomonsakiID, k.FromJigyoNendo DESC"
        Return Fill(Db, "Table", sql, con, tran, args.ToArray())
    End Function

    Public Function GetKomonsakiSubSystemInfoByNaibuID(ByVal uc As UserContextData, ByVal naibuIDs As ArrayList, ByVal subSystemIDs As ArrayList,
                                                       ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        Dim args As New List(Of Object) From {"@J", uc.JimushoID}
        ' Uses prefixes N and S so both lists share one parameter list. For example, NaibuIDs
        ' {5,7} with {"X"} become "@N0, @N1" and "@S0".
        Dim sql As String = "SELECT SubSystemID, NaibuID, DataVersion FROM M_CmmKomonsakiShoriKbn WHERE JimushoID = @J AND NaibuID IN (" & InList("N", naibuIDs, args) & ")" &
            " AND SubSystemID IN (" & InList("S", subSystemIDs, args) & ") ORDER BY NaibuID"
        Return Fill(Db, "Table", sql, con, tran, args.ToArray())
    End Function

    Public Function GetNaibuIDToKomonsakiID(ByVal uc As UserContextData, ByVal naibuIDs As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As ArrayList
        Dim args As New List(Of Object) From {"@J", uc.JimushoID}
        ' DISTINCT collapses years that share a komonsaki number. Without ORDER BY, the order of
        ' the returned IDs is whatever the server yields.
        Dim table As DataTable = Fill(Db, "Table", "SELECT DISTINCT KomonsakiID FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND NaibuID IN (" & InList("N", naibuIDs, args) & ")",
                                      con, tran, args.ToArray()).Tables(0)
        Return New ArrayList((From row As DataRow In table.Rows Select NStr(row("KomonsakiID"))).ToArray())
    End Function

#End Region

#Region "顧問先グループと顧問先番号"

    ''' <summary>前年度のつながり (ZennenNaibuID) でたどれる全年度の内部ID (古い年度が先)</summary>
    Public Function GetKomonsakiGroupList(ByVal uc As UserContextData, ByVal naibuID As Integer, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As KomonsakiGroupListCollection
        ' Loads every year row of the office once and searches in memory. The ORDER BY fixes the
        ' output order of the result: oldest FromJigyoNendo first, with NaibuID breaking ties.
        Dim rows As DataRowCollection = Fill(Db, "Table", "SELECT NaibuID, ZennenNaibuID FROM M_CmmKomonsakiInfo WHERE JimushoID = @J ORDER BY FromJigyoNendo, NaibuID", con, tran,
                                             "@J", uc.JimushoID).Tables(0).Rows
        Dim group As New HashSet(Of Integer) From {naibuID}
        Dim added As Boolean = True
        ' Repeats full passes until a pass adds nothing. For example, starting from C with rows A
        ' (no link), B→A and C→B: pass 1 meets B before C and skips it, then adds B at row C. Pass
        ' 2 adds A at row B, and pass 3 adds nothing, giving A, B, C.
        While added
            added = False
            For Each row As DataRow In rows
                Dim id As Integer = NInt(row("NaibuID"))
                ' A row with NULL ZennenNaibuID is not a link and adds nothing here. It can still
                ' be output below if its NaibuID was reached through another row.
                If IsDBNull(row("ZennenNaibuID")) Then Continue For
                Dim zennen As Integer = NInt(row("ZennenNaibuID"))
                ' Xor picks links with exactly one end already in the group. Both ends present
                ' adds nothing new, and neither end present is not connected yet. Links are
                ' followed in both directions, so both earlier and later years are collected.
                If group.Contains(id) Xor group.Contains(zennen) Then
                    ' Given the Xor, exactly one of the two Adds inserts a new ID, so added
                    ' becomes True and another pass follows.
                    added = group.Add(id) Or group.Add(zennen) Or added
                End If
            Next
        End While
        Dim result As New KomonsakiGroupListCollection
        For Each row As DataRow In rows
            ' Outputs only IDs that have a row, in the query's order. A starting naibuID with no
            ' row of its own is not output.
            If group.Contains(NInt(row("NaibuID"))) Then result.Add(New KomonsakiGroupList With {.NaibuID = NInt(row("NaibuID"))})
        Next
        Return result
    End Function

    ''' <summary>顧問先番号が komonsakiID の全年度の内部ID</summary>
    Public Function GetDuplicationKomonsaki(ByVal uc As UserContextData, ByVal komonsakiID As String) As KomonsakiGroupListCollection
        Dim result As New KomonsakiGroupListCollection
        ' Every year of one komonsaki number, oldest FromJigyoNendo first.
        For Each row As DataRow In Fill(Db, "Table", "SELECT NaibuID FROM M_CmmKomonsakiInfo WHERE JimushoID = @J AND KomonsakiID = @K ORDER BY FromJigyoNendo", Nothing, Nothing,
                                        "@J", uc.JimushoID, "@K", komonsakiID).Tables(0).Rows
            result.Add(New KomonsakiGroupList With {.NaibuID = NInt(row("NaibuID"))})
        Next
        Return result
    End Function

    ''' <summary>内部IDの顧問先番号を変え、顧問先番号で持つ権限・証憑・付加情報も新しい番号にする</summary>
    Public Sub UpdateAllKomonsakiID(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal uc As UserContextData, ByVal komonsakiID As String, ByVal naibuID As Integer)
        ' Renames only the single year row naibuID. The other year rows of the same komonsaki keep
        ' their number unless they are renamed by further calls.
        Exec(Db, "UPDATE M_CmmKomonsakiInfo SET KomonsakiID = @K WHERE JimushoID = @J AND NaibuID = @N", con, tran, "@K", komonsakiID, "@J", uc.JimushoID, "@N", naibuID)
        ' Rows in these three tables are keyed by komonsaki number and move from
        ' uc.Komonsaki.KomonsakiID to the new number. uc must therefore still hold the number in
        ' use before the change; if it already held komonsakiID, old and new would match and
        ' nothing would move.
        For Each table As String In {"T_FwkKomonsakiPermission", "M_CmmKomonsakiShohyo", "M_CmmKomonsakiValue"}
            ChangeKomonsakiID(table, uc.JimushoID, uc.Komonsaki.KomonsakiID, komonsakiID, con, tran)
        Next
    End Sub

    Private Shared Sub ChangeKomonsakiID(ByVal table As String, ByVal jimushoID As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Moves every row of the office from oldID to newID. The table name is concatenated into
        ' the SQL, so it must name a table with JimushoID and KomonsakiID columns. Every caller in
        ' this class passes a literal.
        Exec(Db, "UPDATE " & table & " SET KomonsakiID = @N WHERE JimushoID = @J AND KomonsakiID = @O", con, tran, "@N", newID, "@J", jimushoID, "@O", oldID)
    End Sub

    Private Shared Sub DeleteKomonsakis(ByVal table As String, ByVal jimushoID As String, ByVal komonsakiIDs As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        Dim args As New List(Of Object) From {"@J", jimushoID}
        ' Deletes every row of the office whose number is in the list. An empty list becomes IN
        ' (NULL) and deletes nothing.
        Exec(Db, "DELETE FROM " & table & " WHERE JimushoID = @J AND KomonsakiID IN (" & InList("K", komonsakiIDs, args) & ")", con, tran, args.ToArray())
    End Sub

    ''' <summary>
    ''' Each Update wrapper below moves one Dss table's rows of office j from oldID to newID through
    ''' ChangeKomonsakiID, on the caller's connection and transaction.
    ''' </summary>
    Public Sub UpdateDssXmlInfo(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssXmlInfo", j, oldID, newID, con, tran)
    End Sub
    Public Sub UpdateDssEtaxTenpu(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssEtaxTenpu", j, oldID, newID, con, tran)
    End Sub
    Public Sub UpdateDssEtaxTenpuJiyo(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssEtaxTenpuJiyo", j, oldID, newID, con, tran)
    End Sub
    Public Sub UpdateDssEtaxShinkokuTokureiTodokede(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssEtaxShinkokuTokureiTodokede", j, oldID, newID, con, tran)
    End Sub
    Public Sub UpdateDssAutoDirectSetteiEtax(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssAutoDirectSetteiEtax", j, oldID, newID, con, tran)
    End Sub
    Public Sub UpdateDssELtaxRiyoTodokedeNew(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssELtaxRiyoTodokedeNew", j, oldID, newID, con, tran)
    End Sub
    Public Sub UpdateDssELtaxRiyoTodokedeNewMeisai(ByVal j As String, ByVal oldID As String, ByVal newID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ChangeKomonsakiID("M_DssELtaxRiyoTodokedeNewMeisai", j, oldID, newID, con, tran)
    End Sub

    ''' <summary>
    ''' Each Delete wrapper below removes one Dss table's rows of office j for the numbers in ids
    ''' through DeleteKomonsakis. An empty ids deletes nothing.
    ''' </summary>
    Public Sub DeleteDssXmlInfo(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssXmlInfo", j, ids, con, tran)
    End Sub
    Public Sub DeleteDssEtaxTenpu(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssEtaxTenpu", j, ids, con, tran)
    End Sub
    Public Sub DeleteDssEtaxTenpuJiyo(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssEtaxTenpuJiyo", j, ids, con, tran)
    End Sub
    Public Sub DeleteDssEtaxShinkokuTokureiTodokede(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssEtaxShinkokuTokureiTodokede", j, ids, con, tran)
    End Sub
    Public Sub DeleteDssAutoDirectSetteiEtax(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssAutoDirectSetteiEtax", j, ids, con, tran)
    End Sub
    Public Sub DeleteDssELtaxRiyoTodokedeNew(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssELtaxRiyoTodokedeNew", j, ids, con, tran)
    End Sub
    Public Sub DeleteDssELtaxRiyoTodokedeNewMeisai(ByVal j As String, ByVal ids As ArrayList, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        DeleteKomonsakis("M_DssELtaxRiyoTodokedeNewMeisai", j, ids, con, tran)
    End Sub

#End Region

#Region "マイナンバーの複写 (NMDB)"

    ''' <summary>顧問先 fromID のマイナンバーを顧問先 toID に写す (toID の既存の行は入れ替える)</summary>
    Public Sub CopyMyNumber(ByVal uc As UserContextData, ByVal fromID As String, ByVal toID As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Run is called for the NMDB database and supplies the connection c and transaction t that
        ' every Command in the lambda uses, so all three steps share them.
        Run("NMDB", Nothing, Nothing,
            Function(c, t)
                ' toID's rows are deleted from both tables before anything is copied, so the copy
                ' replaces the existing numbers instead of adding to them.
                For Each table As String In {"M_CmmNumberBasicInfo", "M_CmmNumberInfo"}
                    Command(c, t, "DELETE FROM " & table & " WHERE JimushoID = @J AND KomonsakiID = @T", {"@J", uc.JimushoID, "@T", toID}).ExecuteNonQuery()
                Next
                ' INSERT…SELECT copies fromID's basic rows on the server, writing toID as
                ' KomonsakiID and stamping uc's user ID and the current time. The other columns
                ' are copied unchanged.
                Command(c, t, "INSERT INTO M_CmmNumberBasicInfo (JimushoID, KomonsakiID, NumberID, Number, LastUpdateUserID, LastUpdateTime)" &
                        " SELECT JimushoID, @T, NumberID, Number, @U, GETDATE() FROM M_CmmNumberBasicInfo WHERE JimushoID = @J AND KomonsakiID = @F",
                        {"@T", toID, "@U", uc.User.UserID, "@J", uc.JimushoID, "@F", fromID}).ExecuteNonQuery()
                ' The detail rows are copied the same way after the basic rows. The lambda returns
                ' the row count that ExecuteNonQuery reports for this last insert.
                Return Command(c, t, "INSERT INTO M_CmmNumberInfo (JimushoID, KomonsakiID, NumberID, NumberShoriID, DataKubun, Name, Address, JugyoinNumberID, HyojiID, HonninKakunin, Biko, LastUpdateUserID, LastUpdateTime)" &
                               " SELECT JimushoID, @T, NumberID, NumberShoriID, DataKubun, Name, Address, JugyoinNumberID, HyojiID, HonninKakunin, Biko, @U, GETDATE() FROM M_CmmNumberInfo WHERE JimushoID = @J AND KomonsakiID = @F",
                               {"@T", toID, "@U", uc.User.UserID, "@J", uc.JimushoID, "@F", fromID}).ExecuteNonQuery()
            End Function)
    End Sub

    Public Sub CopyMyNumber2(ByVal uc As UserContextData, ByVal fromID As String, ByVal toID As String, ByVal numberCopyDatas As List(Of FwkNumberCopyData),
                             ByVal con As SqlConnection, ByVal tran As SqlTransaction)
        ' Performs the same copy as CopyMyNumber for the same fromID and toID.
        CopyMyNumber(uc, fromID, toID, con, tran)
    End Sub

#End Region

End Class
