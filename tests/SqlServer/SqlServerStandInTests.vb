Imports System.Data.SqlClient
Imports Xunit

' The SQL Server stand-in (stubs/SqlServer) through Mono's System.Data.SqlClient, in its test database SqlServerTest
' (schema: tests/SqlServer/SqlServerTest.sql). scripts/env.d/20-sqlserver.sh starts it and exports SQLSERVER_STANDIN.
Public Class SqlServerStandInTests

    ''' <summary>
    ''' The test fails with a clear message when the variable is empty. Otherwise the database is
    ''' appended, so one base string serves both SqlServerTest and Pap05DB. The returned connection
    ''' is open, and the caller owns and disposes it.
    ''' </summary>
    Private Shared Function Connect(Optional database As String = "SqlServerTest") As SqlConnection
        Dim cs As String = Environment.GetEnvironmentVariable("SQLSERVER_STANDIN")
        Assert.False(String.IsNullOrEmpty(cs), "SQLSERVER_STANDIN is not set: scripts/env.d/20-sqlserver.sh did not run")
        Dim con As New SqlConnection(cs & ";Database=" & database)
        con.Open()
        Return con
    End Function

    ''' <summary>
    ''' Returns the number of rows affected. The command is disposed but the connection is not.
    ''' While the connection has an open local transaction, SqlClient refuses a command that is not
    ''' given it, so callers pass tran then.
    ''' </summary>
    Private Shared Function Exec(con As SqlConnection, sql As String, Optional tran As SqlTransaction = Nothing) As Integer
        Using cmd As New SqlCommand(sql, con, tran)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query returns no rows.
    ''' </summary>
    Private Shared Function Scalar(con As SqlConnection, sql As String, Optional tran As SqlTransaction = Nothing) As Object
        Using cmd As New SqlCommand(sql, con, tran)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' ScanSnapDataLogic.SelectDS: own connection and transaction, never committed, Fill, first table renamed
    Private Shared Function SelectDS(tableName As String, sql As String, Optional params As List(Of SqlParameter) = Nothing) As DataSet
        ' Leaving the Using disposes the uncommitted transaction, which rolls it back. Fill has
        ' already copied the rows into the DataSet by then, so the data stays.
        Using con = Connect(), tran = con.BeginTransaction()
            Dim cmd As SqlCommand = tran.Connection.CreateCommand()
            cmd.Transaction = tran
            ' A timeout of 0 means no time limit for the command.
            cmd.CommandTimeout = 0
            cmd.CommandText = sql
            If params IsNot Nothing Then cmd.Parameters.AddRange(params.ToArray())
            Dim ds As New DataSet
            Call New SqlDataAdapter(cmd).Fill(ds)
            ' Fill names its first table "Table". Renaming it lets callers look the table up by
            ' name. Tables(0) throws if the query returned no result set.
            ds.Tables(0).TableName = tableName
            Return ds
        End Using
    End Function

    <Fact>
    Public Sub TheFourQueriesOfScanSnapDataLogicReturnTheInsertedRows()
        Using con = Connect()
            ' All five tables are emptied, so the row counts asserted below are exact.
            Exec(con, "DELETE FROM M_CmmKomonsakiInfo; DELETE FROM M_CmmKomonsakiShoriKbn; DELETE FROM M_NenShainInfo2024; DELETE FROM M_CmmJimushoInfo; DELETE FROM M_FwkUser")
            Exec(con, "INSERT INTO M_CmmKomonsakiInfo (JimushoID, NaibuID, KomonsakiID, KomonsakiName, FromJigyoNendo, ToJigyoNendo) VALUES " &
                 "(N'Jalnorex00', 1, N'00001', N'旧年度', '2023-01-01', '2023-12-31'), (N'Jalnorex00', 2, N'00001', N'山田商店', '2024-01-01', '2024-12-31'), " &
                 "(N'Jalnorex00', 3, N'00002', N'未使用', '2024-01-01', '2024-12-31')")
            ' The inserts without a column list follow the table's declared column order. The
            ' third row has its use flag set to 0.
            Exec(con, "INSERT INTO M_CmmKomonsakiShoriKbn VALUES (N'Jalnorex00', 1, N'Nen', 1, 2023, '2023-01-01', '2023-12-31'), " &
                 "(N'Jalnorex00', 2, N'Nen', 1, 2024, '2024-01-01', '2024-12-31'), (N'Jalnorex00', 3, N'Nen', 0, 2024, '2024-01-01', '2024-12-31')")
            Exec(con, "INSERT INTO M_NenShainInfo2024 VALUES (N'Jalnorex00', 2, 10, N'A01', N'佐藤', '0'), (N'Jalnorex00', 2, 11, N'A02', N'退職者', '1')")
            Exec(con, "INSERT INTO M_CmmJimushoInfo VALUES (N'Jalnorex00', N'C:\DataLib')")
            Exec(con, "INSERT INTO M_FwkUser (JimushoID, UserID, UserName) VALUES (N'Jalnorex00', N'admin', N'管理者'), (N'Other00', N'guest', N'他')")
        End Using

        ' query texts as written in 003 ScanSnapDataLogic.vb
        Dim sqlSelect As String = "SELECT KmnInf.NaibuID, KmnInf.KomonsakiID," &
                                        " KmnInf.KomonsakiName, KmnInf.FromJigyoNendo," &
                                        " KmnInf.ToJigyoNendo," &
                                        " KmnShori.FromJigyoNendo as FromJigyoNendoNen," &
                                        " KmnShori.ToJigyoNendo as ToJigyoNendoNen," &
                                        " KmnShori.DataVersion as DataVersionNen" &
                                        " FROM M_CmmKomonsakiInfo as KmnInf" &
                                        " INNER JOIN (SELECT KomonsakiID AS MaxKomonsakiID," &
                                                    " MAX(FromJigyoNendo) AS MaxFromJigyoNendo" &
                                                    " FROM M_CmmKomonsakiInfo GROUP BY KomonsakiID)" &
                                                    " AS MaxKmnInf ON KmnInf.KomonsakiID = MaxKmnInf.MaxKomonsakiID" &
                                                    " AND KmnInf.FromJigyoNendo = MaxKmnInf.MaxFromJigyoNendo" &
                                        " INNER JOIN M_CmmKomonsakiShoriKbn AS KmnShori" &
                                        " ON KmnInf.JimushoID = KmnShori.JimushoID" &
                                        " AND KmnInf.NaibuID = KmnShori.NaibuID" &
                                        " WHERE KmnShori.SubSystemID = 'Nen'" &
                                        " AND KmnShori.SubSystemUseFlg = 'True'" &
                                        " AND KmnShori.DataVersion >= '2024'" &
                                        "ORDER BY KomonsakiID"
        ' Trace: client 00001 has two rows, and the MAX(FromJigyoNendo) join keeps only NaibuID 2.
        ' Client 00002 (NaibuID 3) passes that join but its flag 0 fails SubSystemUseFlg = 'True'.
        ' NaibuID 1 goes with the older year, leaving exactly one row.
        Dim komonsaki As DataTable = SelectDS("KomonsakiList", sqlSelect).Tables("KomonsakiList")
        Assert.Equal(1, komonsaki.Rows.Count)
        Assert.Equal(2, komonsaki.Rows(0)("NaibuID"))
        Assert.Equal("山田商店", komonsaki.Rows(0)("KomonsakiName"))
        Assert.Equal(2024, komonsaki.Rows(0)("DataVersionNen"))
        Assert.Equal(New Date(2024, 1, 1), komonsaki.Rows(0)("FromJigyoNendoNen"))

        ' The table name is built from the year, so "2024" queries M_NenShainInfo2024, and
        ' SelectDS names the result table by the same string.
        Dim dvNen As String = "2024"
        sqlSelect = "SELECT NaibuID, KanriID, ShainCode, ShainName" &
                                   " FROM M_NenShainInfo" & dvNen &
                                   " WHERE JimushoID = 'Jalnorex00'" &
                                   " AND TeiseiTaihiKbn = '0'"
        ' TeiseiTaihiKbn = '0' keeps the row with KanriID 10 and drops the one flagged '1'.
        Dim shain As DataTable = SelectDS(dvNen, sqlSelect).Tables(dvNen)
        Assert.Equal({"佐藤"}, shain.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ShainName"))))

        sqlSelect = "SELECT *" &
                                   " FROM M_CmmJimushoInfo" &
                                   " WHERE JimushoID = 'Jalnorex00'"
        Dim jimusho As DataTable = SelectDS("JimushoInfo", sqlSelect).Tables("JimushoInfo")
        Assert.Equal("C:\DataLib", jimusho.Rows(0)("ExportFolderPath"))

        sqlSelect = "SELECT * FROM M_FwkUser" &
                                  " WHERE JimushoID = @JimushoID"
        ' The parameter selects the office, so the 'admin' user of Jalnorex00 is returned and the
        ' user of Other00 is not.
        Dim users As DataTable = SelectDS("UserInfoList", sqlSelect, New List(Of SqlParameter) From {New SqlParameter("@JimushoID", "Jalnorex00")}).Tables("UserInfoList")
        Assert.Equal({"admin"}, users.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("UserID"))))
        ' KomonsakiUserKbn was never inserted, yet its column still comes back typed as Boolean.
        Assert.Equal(GetType(Boolean), users.Columns("KomonsakiUserKbn").DataType)
    End Sub

    <Fact>
    Public Sub FillGivesTheDeclaredTypesAndNamesOfTheColumns()
        Dim stamp As New Date(2024, 3, 31, 12, 34, 56, 120)
        Dim data As Byte() = {0, 1, 2, 255}
        Dim uid As Guid = Guid.NewGuid()
        Dim id As Integer
        Using con = Connect()
            Using cmd As New SqlCommand("INSERT INTO T_TypeSample (Big, Flag, Name, Memo, Stamp, Amount, Price, Data, Uid, Rate) " &
                                        "VALUES (@Big, @Flag, @Name, @Memo, @Stamp, @Amount, @Price, @Data, @Uid, @Rate); SELECT SCOPE_IDENTITY()", con)
                cmd.Parameters.AddWithValue("@Big", 9000000000L)
                cmd.Parameters.AddWithValue("@Flag", True)
                cmd.Parameters.AddWithValue("@Name", "名前")
                ' 5000 characters is longer than nvarchar(n) allows at most (4000), so this checks
                ' that Memo round-trips whole.
                cmd.Parameters.AddWithValue("@Memo", New String("x"c, 5000))
                cmd.Parameters.AddWithValue("@Stamp", stamp)
                cmd.Parameters.AddWithValue("@Amount", 1234.567D)
                ' Price is given the Money type explicitly. Its four decimal places fit money's
                ' fixed scale of four.
                cmd.Parameters.Add("@Price", SqlDbType.Money).Value = 12.3456D
                cmd.Parameters.AddWithValue("@Data", data)
                cmd.Parameters.AddWithValue("@Uid", uid)
                cmd.Parameters.AddWithValue("@Rate", 0.25)
                ' SCOPE_IDENTITY returns a numeric value, so CInt converts it for the lookup
                ' below.
                id = CInt(cmd.ExecuteScalar())
            End Using
            Dim ds As New DataSet
            Using cmd As New SqlCommand("SELECT * FROM [dbo].[T_TypeSample] WHERE [ID] = @ID", con)
                cmd.Parameters.AddWithValue("@ID", id)
                Call New SqlDataAdapter(cmd).Fill(ds, "TypeSample")
            End Using
            Dim t As DataTable = ds.Tables("TypeSample")
            Dim row As DataRow = t.Rows(0)
            ' Fill lists the columns in table order, the identity ID first.
            Assert.Equal({"ID", "Big", "Flag", "Name", "Memo", "Stamp", "Amount", "Price", "Data", "Uid", "Rate"},
                         t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
            Assert.Equal({GetType(Integer), GetType(Long), GetType(Boolean), GetType(String), GetType(String), GetType(Date),
                          GetType(Decimal), GetType(Decimal), GetType(Byte()), GetType(Guid), GetType(Double)},
                         t.Columns.Cast(Of DataColumn).Select(Function(c) c.DataType))
            Assert.Equal(id, row("ID"))
            Assert.Equal(9000000000L, row("Big"))
            Assert.Equal(True, row("Flag"))
            Assert.Equal("名前", row("Name"))
            Assert.Equal(5000, CStr(row("Memo")).Length)
            Assert.Equal(stamp, row("Stamp"))
            Assert.Equal(1234.567D, row("Amount"))
            Assert.Equal(12.3456D, row("Price"))
            Assert.Equal(data, row("Data"))
            Assert.Equal(uid, row("Uid"))
            Assert.Equal(0.25, row("Rate"))
        End Using
    End Sub

    <Fact>
    Public Sub ACommittedTransactionIsSeenByOtherConnections()
        Using con = Connect(), other = Connect()
            Exec(con, "DELETE FROM M_FwkUser WHERE JimushoID = N'Tran00'")
            Using tran = con.BeginTransaction()
                Exec(con, "INSERT INTO M_FwkUser (JimushoID, UserID) VALUES (N'Tran00', N'u1')", tran)
                tran.Commit()
            End Using
            ' The row committed on con is visible to the second connection, so the count is 1.
            Assert.Equal(1, Scalar(other, "SELECT COUNT(*) FROM M_FwkUser WHERE JimushoID = N'Tran00'"))
        End Using
    End Sub

    ' A reader on another connection of the same thread neither blocks on the open transaction nor sees its rows.
    <Fact>
    Public Sub ARolledBackTransactionLeavesNothingAndDoesNotBlockReaders()
        Using con = Connect(), other = Connect()
            Exec(con, "DELETE FROM M_FwkUser WHERE JimushoID = N'Tran01'")
            Exec(con, "INSERT INTO M_FwkUser (JimushoID, UserID, UserName) VALUES (N'Tran01', N'u1', N'before')")
            Using tran = con.BeginTransaction()
                ' The UPDATE reports one affected row, which confirms the seeded row was found.
                Assert.Equal(1, Exec(con, "UPDATE M_FwkUser SET UserName = N'during' WHERE JimushoID = N'Tran01'", tran))
                Exec(con, "INSERT INTO M_FwkUser (JimushoID, UserID) VALUES (N'Tran01', N'u2')", tran)
                ' While the transaction is still open, the second connection reads the committed
                ' "before" without waiting on it.
                Assert.Equal("before", Scalar(other, "SELECT UserName FROM M_FwkUser WHERE JimushoID = N'Tran01' AND UserID = N'u1'"))
                tran.Rollback()
            End Using
            ' After the rollback, neither the new row u2 nor the changed name remains.
            Assert.Equal(1, Scalar(other, "SELECT COUNT(*) FROM M_FwkUser WHERE JimushoID = N'Tran01'"))
            Assert.Equal("before", Scalar(con, "SELECT UserName FROM M_FwkUser WHERE UserID = N'u1' AND JimushoID = N'Tran01'"))
        End Using
    End Sub

    ' As on SQL Server, a failed statement raises SqlException and leaves the caller's transaction usable.
    <Fact>
    Public Sub AnErrorReachesTheCallerAsSqlExceptionAndTheTransactionGoesOn()
        Using con = Connect()
            Exec(con, "DELETE FROM M_FwkUser WHERE JimushoID = N'Err00'")
            ' A missing table gives SQL Server's error number 208.
            Dim missing = Assert.Throws(Of SqlException)(Sub() Scalar(con, "SELECT * FROM M_NoSuchTable"))
            Assert.Equal(208, missing.Number)
            Using tran = con.BeginTransaction()
                Exec(con, "INSERT INTO M_FwkUser (JimushoID, UserID) VALUES (N'Err00', N'u1')", tran)
                ' A second insert of the same JimushoID and UserID gives 2627. The first insert
                ' stays in the transaction.
                Dim dup = Assert.Throws(Of SqlException)(Sub() Exec(con, "INSERT INTO M_FwkUser (JimushoID, UserID) VALUES (N'Err00', N'u1')", tran))
                Assert.Equal(2627, dup.Number)
                ' Committing after the failure stores the one good row, so the count below is 1.
                tran.Commit()
            End Using
            Assert.Equal(1, Scalar(con, "SELECT COUNT(*) FROM M_FwkUser WHERE JimushoID = N'Err00'"))
        End Using
    End Sub

    ' A write waiting on a row that another connection of the same thread holds fails instead of hanging.
    <Fact>
    Public Sub AConflictingWriteGivesUpWithALockTimeout()
        Using con = Connect(), other = Connect()
            Exec(con, "DELETE FROM M_FwkUser WHERE JimushoID = N'Lock00'; INSERT INTO M_FwkUser (JimushoID, UserID) VALUES (N'Lock00', N'u1')")
            Using tran = con.BeginTransaction()
                ' The uncommitted UPDATE on con holds the row, and the transaction is rolled back
                ' when the Using disposes it.
                Exec(con, "UPDATE M_FwkUser SET UserName = N'a' WHERE JimushoID = N'Lock00'", tran)
                ' Makes the second session give up after 300 ms of waiting for a lock.
                Exec(other, "SET LOCK_TIMEOUT 300")
                Dim ex = Assert.Throws(Of SqlException)(Sub() Exec(other, "UPDATE M_FwkUser SET UserName = N'b' WHERE JimushoID = N'Lock00'"))
                ' 1222 is the number SQL Server reports for an expired lock request.
                Assert.Equal(1222, ex.Number)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAtLogin()
        ' Appending "x" changes the last value in the connection string, which this test expects
        ' to be the password. Pooling=false forces a new login rather than reusing a pooled
        ' connection.
        Dim cs As String = Environment.GetEnvironmentVariable("SQLSERVER_STANDIN") & "x;Database=SqlServerTest;Pooling=false"
        Using con As New SqlConnection(cs)
            ' 18456 is the number SQL Server reports for a failed login.
            Assert.Equal(18456, Assert.Throws(Of SqlException)(Sub() con.Open()).Number)
        End Using
    End Sub

    ' Catalogue probes, names across databases, and T-SQL forms PostgreSQL lacks, from a connection to Pap05DB.
    <Fact>
    Public Sub TsqlFormsAndCatalogueProbesWork()
        Using test = Connect()
            Exec(test, "DELETE FROM M_CmmKomonsakiInfo; INSERT INTO M_CmmKomonsakiInfo (JimushoID, NaibuID, KomonsakiID, KomonsakiName) " &
                 "VALUES (N'Jalnorex00', 7, N'00007', NULL), (N'Jalnorex00', 8, N'00008', N'B')")
        End Using
        Using con = Connect("Pap05DB")
            ' The three-part name reaches SqlServerTest from a Pap05DB connection. TOP 1 by
            ' NaibuID picks row 7, whose name is NULL, so ISNULL falls back to the NaibuID as
            ' text, giving "(7)".
            Assert.Equal("(7)", Scalar(con, "SELECT TOP 1 N'(' + ISNULL([KomonsakiName], CAST(NaibuID AS nvarchar(10))) + N')' FROM SqlServerTest.dbo.M_CmmKomonsakiInfo ORDER BY NaibuID"))
            ' USE switches the database inside the batch. OBJECT_ID gives a value for the existing
            ' table and NULL for the missing one, and the broker flag of the test database is
            ' expected to be off.
            Using cmd As New SqlCommand("USE SqlServerTest; SELECT OBJECT_ID('dbo.M_FwkUser'), OBJECT_ID(N'M_Missing'), " &
                                        "(SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'M_FwkUser'), " &
                                        "(SELECT is_broker_enabled FROM sys.databases WHERE name = DB_NAME())", con)
                Using r = cmd.ExecuteReader()
                    Assert.True(r.Read())
                    Assert.False(r.IsDBNull(0))
                    Assert.True(r.IsDBNull(1))
                    Assert.Equal("M_FwkUser", r(2))
                    Assert.Equal(False, r(3))
                End Using
            End Using
            ' The USE in the batch leaves the connection on SqlServerTest after the command, and
            ' con.Database reports it.
            Assert.Equal("SqlServerTest", con.Database)
        End Using
    End Sub

End Class
