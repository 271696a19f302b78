
''' <summary>
''' DAC 共通の実行部。接続を渡されたときはその接続とトランザクションで、渡されないときは db の接続を自分で開き、
''' 自分のトランザクションで実行して閉じる。パラメータは名前と値の組で渡し、Nothing と 1753 年より前の日付は NULL になる。
''' </summary>
Friend Module DacUtil

    ''' <summary>
    ''' Run decides who owns the transaction: the caller when con is given, otherwise this method
    ''' for the duration of work. Every Fill, Exec and Scalar helper below goes through it.
    ''' </summary>
    Friend Function Run(Of T)(ByVal db As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                              ByVal work As Func(Of SqlConnection, SqlTransaction, T)) As T
        ' The caller's connection is used as is. It must already be open, tran may be Nothing, and
        ' nothing is committed or closed here.
        If con IsNot Nothing Then Return work(con, tran)
        Using own As SqlConnection = Connection.Create(db)
            own.Open()
            Using ownTran As SqlTransaction = own.BeginTransaction()
                ' If work throws, Commit is skipped and disposing the uncommitted transaction
                ' rolls it back before the connection closes.
                Dim result As T = work(own, ownTran)
                ownTran.Commit()
                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' args alternates parameter name and value. An odd-length array makes args(i + 1) throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Friend Function Command(ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal sql As String, ByVal args() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, con, tran)
        If ServerConfiguration.Instance.Timeout > 0 Then cmd.CommandTimeout = ServerConfiguration.Instance.Timeout
        For i As Integer = 0 To args.Length - 1 Step 2
            Dim value As Object = args(i + 1)
            ' Nothing becomes NULL. Dates before 1753 also become NULL because SQL Server datetime
            ' starts in 1753; for example, an unset Date (year 1) is stored as NULL.
            If value Is Nothing OrElse (TypeOf value Is Date AndAlso CDate(value).Year < 1753) Then value = DBNull.Value
            ' AddWithValue infers the SQL type from the .NET type of the value.
            cmd.Parameters.AddWithValue(CStr(args(i)), value)
        Next
        Return cmd
    End Function

    ''' <summary>結果を ds の表 table に読み込む (ds が Nothing なら新しい DataSet)</summary>
    Friend Function FillTo(ByVal ds As DataSet, ByVal db As String, ByVal table As String, ByVal sql As String,
                           ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal ParamArray args() As Object) As DataSet
        If ds Is Nothing Then ds = New DataSet
        Return Run(db, con, tran, Function(c, t)
                                      Using adapter As New SqlDataAdapter(Command(c, t, sql, args))
                                          ' Filling into an existing table name appends rows to
                                          ' that table. Extra result sets become further tables
                                          ' named after it.
                                          adapter.Fill(ds, table)
                                      End Using
                                      Return ds
                                  End Function)
    End Function

    Friend Function Fill(ByVal db As String, ByVal table As String, ByVal sql As String,
                         ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal ParamArray args() As Object) As DataSet
        Return FillTo(Nothing, db, table, sql, con, tran, args)
    End Function

    ''' <summary>結果の表 (どの DataSet にも属さない)</summary>
    Friend Function FillTable(ByVal db As String, ByVal table As String, ByVal sql As String,
                              ByVal con As SqlConnection, ByVal tran As SqlTransaction, ByVal ParamArray args() As Object) As DataTable
        Dim ds As DataSet = Fill(db, table, sql, con, tran, args)
        ' Tables(0) is the first result set, since Fill always starts from a new DataSet.
        Dim result As DataTable = ds.Tables(0)
        ' A DataTable can belong to only one DataSet, so detaching it lets the caller add it
        ' elsewhere.
        ds.Tables.Remove(result)
        Return result
    End Function

    Friend Function Exec(ByVal db As String, ByVal sql As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                         ByVal ParamArray args() As Object) As Integer
        Return Run(db, con, tran, Function(c, t) Command(c, t, sql, args).ExecuteNonQuery())
    End Function

    ''' <summary>最初の行の最初の列 (行がなければ Nothing)</summary>
    Friend Function Scalar(ByVal db As String, ByVal sql As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                           ByVal ParamArray args() As Object) As Object
        ' ExecuteScalar returns Nothing when there is no row and DBNull when the first column is
        ' NULL.
        Return Run(db, con, tran, Function(c, t) Command(c, t, sql, args).ExecuteScalar())
    End Function

    ''' <summary>行が1件でもあるか</summary>
    Friend Function Exists(ByVal db As String, ByVal sql As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                           ByVal ParamArray args() As Object) As Boolean
        ' A row whose first column is NULL still counts, because DBNull is not Nothing.
        Return Scalar(db, sql, con, tran, args) IsNot Nothing
    End Function

    ''' <summary>表の全行をその表名のテーブルへ挿入する (extra は各行に足す列名と値の組)</summary>
    Friend Function InsertRows(ByVal db As String, ByVal table As DataTable, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                               ByVal ParamArray extra() As Object) As Integer
        Dim names As New List(Of String)
        For Each column As DataColumn In table.Columns
            names.Add(column.ColumnName)
        Next
        For i As Integer = 0 To extra.Length - 1 Step 2
            names.Add(CStr(extra(i)))
        Next
        ' Parameter names equal column names. Example: columns A, B with extra {"C", 1} gives
        ' "INSERT INTO T (A, B, C) VALUES (@A, @B, @C)".
        Dim sql As String = String.Format("INSERT INTO {0} ({1}) VALUES (@{2})", table.TableName, String.Join(", ", names), String.Join(", @", names))
        Dim count As Integer = 0
        For Each row As DataRow In table.Rows
            ' Values of deleted rows cannot be read, so these rows are skipped.
            If row.RowState = DataRowState.Deleted Then Continue For
            Dim args As New List(Of Object)
            For Each column As DataColumn In table.Columns
                args.Add("@" & column.ColumnName)
                args.Add(row(column))
            Next
            For i As Integer = 0 To extra.Length - 1 Step 2
                args.Add("@" & CStr(extra(i)))
                args.Add(extra(i + 1))
            Next
            ' Each row is a separate Exec. Without con, each row commits in its own transaction,
            ' so pass con and tran when all rows must succeed or fail together.
            count += Exec(db, sql, con, tran, args.ToArray())
        Next
        Return count
    End Function

    ''' <summary>カウンタを1つ進めて新しい値を返す (行がなければ start から始める)。増分 count で count 個ぶん進め、最初の番号を返す。</summary>
    Friend Function NextNumber(ByVal db As String, ByVal table As String, ByVal where As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                               ByVal count As Integer, ByVal ParamArray keys() As Object) As Integer
        Return Run(db, con, tran,
                   Function(c, t)
                       ' Each keys name starts with "@" and must appear in where. "@N" carries the
                       ' increment.
                       Dim args As New List(Of Object)(keys) From {"@N", count}
                       ' The UPDATE comes first; only when it touches no row is a counter row
                       ' inserted.
                       If Command(c, t, "UPDATE " & table & " SET CurrentNumber = CurrentNumber + @N WHERE " & where, args.ToArray()).ExecuteNonQuery() = 0 Then
                           Dim columns As New List(Of String)
                           For i As Integer = 0 To keys.Length - 1 Step 2
                               ' Substring(1) strips the "@" to get the column name.
                               columns.Add(CStr(keys(i)).Substring(1))
                           Next
                           ' A new row starts at count, so the first number it hands out is 1.
                           Command(c, t, String.Format("INSERT INTO {0} ({1}, CurrentNumber) VALUES (@{2}, @N)", table, String.Join(", ", columns), String.Join(", @", columns)), args.ToArray()).ExecuteNonQuery()
                       End If
                       ' The result is the first number of the reserved block. Example:
                       ' CurrentNumber 10 and count 3 updates to 13 and returns 11 (numbers 11 to
                       ' 13); a new row with count 3 returns 1.
                       Return CInt(Command(c, t, "SELECT CurrentNumber FROM " & table & " WHERE " & where, keys).ExecuteScalar()) - count + 1
                   End Function)
    End Function

End Module
