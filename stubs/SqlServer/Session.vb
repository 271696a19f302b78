' Stands in for one SQL Server connection: pre-login (no encryption), Login7 checked against the settings' SQL user,
' SQL batches, RPC sp_executesql with typed parameters, transaction-manager begin / commit / rollback, attention,
' and the pool's reset flag, each handed to the connection's own PostgreSQL session. A request inside a transaction
' runs under a savepoint, so a failed statement leaves the transaction open as SQL Server does; writes that wait on
' another connection's lock give up after the settings' LockTimeoutMs with error 1222.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

Friend Class Arg
    Public Value As Object
    Public Type As NpgsqlDbType
End Class

Friend Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly spid As Integer
    Private stream As NetworkStream
    Private pg As NpgsqlConnection
    Private packetSize As Integer = 4096
    Private loginDb As String
    Private currentDb As String
    Private inTran As Boolean
    Private tranId As Long
    Private noCount As Boolean
    Private fmtOnly As Boolean

    Shared Sub New()
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
    End Sub

    Public Sub New(client As TcpClient, spid As Integer)
        Me.client = client
        Me.spid = spid
    End Sub

    Public Sub Run()
        Try
            stream = client.GetStream()
            Do
                Dim type, status As Integer
                Dim data As Byte() = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                Dim w As New TdsWriter
                If (status And &H18) <> 0 AndAlso pg IsNot Nothing Then ResetConnection((status And &H10) <> 0, w)
                Dim r As New TdsReader(data)
                Select Case type
                    Case &H12 : Prelogin(w)
                    Case &H10
                        If Not Login(r, w) Then
                            Send(w)
                            Exit Do
                        End If
                    Case &H1
                        r.SkipAllHeaders()
                        Execute(w, r.Chars((data.Length - r.Pos) \ 2), New List(Of String), New List(Of Arg), False)
                    Case &H3 : Rpc(r, w)
                    Case &HE : TransactionRequest(r, w)
                    ' SQL Server cancels the running request on attention; here a message is read
                    ' only after the previous response is sent, so the statement has already
                    ' finished and the acknowledgement cancels nothing.
                    Case &H6 : w.Done(&HFD, &H20, 0, 0)
                    Case Else : Exit Do
                End Select
                Send(w)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("session " & spid & ": " & ex.ToString())
        Finally
            pg?.Dispose()
            client.Dispose()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
        Dim ms As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFull(header) Then Return Nothing
            If ms.Length = 0 Then
                type = header(0)
                status = header(1)
            End If
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFull(body) Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadFull(buf As Byte()) As Boolean
        Dim got As Integer = 0
        While got < buf.Length
            Dim n As Integer = stream.Read(buf, got, buf.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    Private Sub Send(w As TdsWriter)
        Dim data As Byte() = w.ToArray()
        Dim size As Integer = packetSize - 8
        Dim id As Integer = 1
        Dim pos As Integer = 0
        Do
            Dim n As Integer = System.Math.Min(size, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            Dim total As Integer = n + 8
            stream.Write({&H4, CByte(If(last, 1, 0)), CByte(total >> 8), CByte(total And &HFF), CByte(spid >> 8), CByte(spid And &HFF), CByte(id And &HFF), 0}, 0, 8)
            stream.Write(data, pos, n)
            pos += n
            id += 1
            If last Then Exit Do
        Loop
    End Sub

    Private Sub Prelogin(w As TdsWriter)
        ' VERSION 13.0.2000, ENCRYPTION not supported, INSTOPT matched, THREADID (none), MARS off
        Dim options As Integer()() = {New Integer() {0, 6}, New Integer() {1, 1}, New Integer() {2, 1}, New Integer() {3, 0}, New Integer() {4, 1}}
        Dim offset As Integer = options.Length * 5 + 1
        For Each o In options
            w.U8(o(0))
            w.U8(offset >> 8) : w.U8(offset)
            w.U8(0) : w.U8(o(1))
            offset += o(1)
        Next
        w.U8(&HFF)
        w.Bytes({13, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Function Login(r As TdsReader, w As TdsWriter) As Boolean
        Dim d As Byte() = r.Data
        Dim field = Function(off As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, off), BitConverter.ToUInt16(d, off + 2) * 2)
        Dim user As String = field(40)
        ' Login7 passwords come with each byte's nibbles swapped and XORed with A5
        Dim raw(BitConverter.ToUInt16(d, 46) * 2 - 1) As Byte
        Array.Copy(d, BitConverter.ToUInt16(d, 44), raw, 0, raw.Length)
        For k As Integer = 0 To raw.Length - 1
            Dim x As Integer = raw(k) Xor &HA5
            raw(k) = CByte(((x << 4) Or (x >> 4)) And &HFF)
        Next
        Dim db As String = field(68)
        If db = "" Then db = Settings.Get("Databases").Split(","c)(0).Trim()
        Dim name As String = Nothing
        If user <> Settings.Get("SqlUser") OrElse Encoding.Unicode.GetString(raw) <> Settings.Get("SqlPassword") Then
            w.Err(18456, 14, "Login failed for user '" & user & "'.")
        ElseIf Not Catalog.Databases.TryGetValue(db.ToLowerInvariant(), name) Then
            w.Err(4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.")
        Else
            pg = Catalog.Open()
            ' Unlike SQL Server, whose default LOCK_TIMEOUT of -1 waits indefinitely, every
            ' session here starts with this finite limit.
            Catalog.Exec(pg, "SET lock_timeout = " & CInt(Settings.Get("LockTimeoutMs")))
            UseDb(name, Nothing)
            loginDb = name
            Dim wanted As Integer = BitConverter.ToInt32(d, 8)
            packetSize = If(wanted < 512 OrElse wanted > 32767, 4096, wanted)
            w.EnvChange(1, name, "master")
            w.EnvChangeBytes(7, TdsWriter.Collation, Array.Empty(Of Byte)())
            w.EnvChange(2, "us_english", "")
            w.EnvChange(4, packetSize.ToString(CultureInfo.InvariantCulture), "4096")
            w.LoginAck()
            w.Done(&HFD, 0, 0, 0)
            Return True
        End If
        w.Done(&HFD, 2, 0, 0)
        Return False
    End Function

    ''' <summary>
    ''' SQL Server's reset also restores every SET option and drops temporary tables; here only the
    ''' transaction, database, NOCOUNT and FMTONLY are reset.
    ''' </summary>
    Private Sub ResetConnection(keepTran As Boolean, w As TdsWriter)
        If inTran AndAlso Not keepTran Then
            Catalog.Exec(pg, "ROLLBACK")
            inTran = False
        End If
        If currentDb <> loginDb Then UseDb(loginDb, Nothing)
        noCount = False
        fmtOnly = False
        w.EnvChangeBytes(18, Array.Empty(Of Byte)(), Array.Empty(Of Byte)())
    End Sub

    Private Sub UseDb(db As String, w As TdsWriter)
        Dim name As String = Nothing
        If Not Catalog.Databases.TryGetValue(db.ToLowerInvariant(), name) Then
            Throw New TsqlError(911, "Database '" & db & "' does not exist. Make sure that the name is entered correctly.")
        End If
        Catalog.Exec(pg, "SET search_path TO """ & name.ToLowerInvariant().Replace("""", """""") & """, public")
        w?.EnvChange(1, name, currentDb)
        currentDb = name
    End Sub

    Private Sub Rpc(r As TdsReader, w As TdsWriter)
        r.SkipAllHeaders()
        Dim nameLen As Integer = r.U16()
        Dim proc As String = If(nameLen = &HFFFF, If(r.U16() = 10, "sp_executesql", "#proc"), r.Chars(nameLen))
        r.U16()
        Dim names As New List(Of String)
        Dim args As New List(Of Arg)
        While Not r.AtEnd
            names.Add(r.BVarChar())
            ' This status byte marks output parameters, but it is skipped and no RETURNVALUE
            ' tokens are sent, so output values are never returned as SQL Server would return
            ' them.
            r.U8()
            args.Add(ReadParam(r))
        End While
        If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse args.Count = 0 Then
            w.Err(2812, 16, "Could not find stored procedure '" & proc & "'.")
            w.ReturnStatus(0)
            w.Done(&HFE, 2, 0, 0)
            Return
        End If
        Execute(w, CStr(args(0).Value), names.Skip(2).ToList(), args.Skip(2).ToList(), True)
    End Sub

    ' One RPC parameter: TYPE_INFO and value, as SqlClient writes them.
    Private Shared Function ReadParam(r As TdsReader) As Arg
        Dim a As New Arg With {.Value = DBNull.Value, .Type = NpgsqlDbType.Unknown}
        Dim t As Integer = r.U8()
        Select Case t
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                r.U8()
                Dim n As Integer = r.U8()
                If n = 0 Then
                    Return a
                ElseIf t = &H26 Then
                    Select Case n
                        Case 1 : a.Value = CShort(r.U8()) : a.Type = NpgsqlDbType.Smallint
                        Case 2 : a.Value = CShort(BitConverter.ToInt16(r.Bytes(2), 0)) : a.Type = NpgsqlDbType.Smallint
                        Case 4 : a.Value = r.I32() : a.Type = NpgsqlDbType.Integer
                        Case Else : a.Value = r.I64() : a.Type = NpgsqlDbType.Bigint
                    End Select
                ElseIf t = &H68 Then
                    a.Value = r.U8() <> 0 : a.Type = NpgsqlDbType.Boolean
                ElseIf t = &H6D Then
                    If n = 4 Then a.Value = BitConverter.ToSingle(r.Bytes(4), 0) : a.Type = NpgsqlDbType.Real Else a.Value = BitConverter.ToDouble(r.Bytes(8), 0) : a.Type = NpgsqlDbType.Double
                ElseIf t = &H6E Then
                    Dim money As Long = If(n = 4, r.I32(), (CLng(r.I32()) << 32) Or CUInt(r.I32() And &HFFFFFFFFL))
                    a.Value = money / 10000D : a.Type = NpgsqlDbType.Numeric
                ElseIf t = &H6F Then
                    Dim base As New Date(1900, 1, 1)
                    If n = 4 Then
                        a.Value = base.AddDays(r.U16()).AddMinutes(r.U16())
                    Else
                        a.Value = base.AddDays(r.I32()).AddTicks(CLng(System.Math.Round((r.I32() And &HFFFFFFFFL) * TimeSpan.TicksPerSecond / 300.0)))
                    End If
                    a.Type = NpgsqlDbType.Timestamp
                Else
                    a.Value = New Guid(r.Bytes(16)) : a.Type = NpgsqlDbType.Uuid
                End If
            Case &H6A, &H6C
                r.U8() : r.U8()
                Dim scale As Integer = r.U8()
                Dim n As Integer = r.U8()
                a.Type = NpgsqlDbType.Numeric
                If n = 0 Then Return a
                Dim positive As Boolean = r.U8() = 1
                Dim mag As New BigInteger(r.Bytes(n - 1).Concat({CByte(0)}).ToArray())
                Dim value As Decimal = CDec(mag) / CDec(BigInteger.Pow(10, scale))
                a.Value = If(positive, value, -value)
            Case &H28, &H29, &H2A
                Dim scale As Integer = If(t = &H28, 0, r.U8())
                Dim n As Integer = r.U8()
                a.Type = If(t = &H28, NpgsqlDbType.Date, If(t = &H29, NpgsqlDbType.Time, NpgsqlDbType.Timestamp))
                If n = 0 Then Return a
                Dim b As Byte() = r.Bytes(n)
                Dim timeLen As Integer = If(t = &H28, 0, If(t = &H29, n, n - 3))
                Dim ticks As Long = 0
                For k As Integer = timeLen - 1 To 0 Step -1
                    ticks = ticks * 256 + b(k)
                Next
                ticks *= CLng(10 ^ (7 - scale))
                If t = &H29 Then
                    a.Value = New TimeSpan(ticks)
                Else
                    Dim days As Integer = b(timeLen) Or (CInt(b(timeLen + 1)) << 8) Or (CInt(b(timeLen + 2)) << 16)
                    a.Value = New Date(days * TimeSpan.TicksPerDay + ticks)
                End If
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD, &H63, &H23, &H22, &HF1
                Dim isLong As Boolean = t = &H63 OrElse t = &H23 OrElse t = &H22
                Dim maxLen As Integer = If(t = &HF1, r.U8(), If(isLong, r.I32(), r.U16()))
                Dim coll As Byte() = If(t = &HA5 OrElse t = &HAD OrElse t = &H22 OrElse t = &HF1, Nothing, r.Bytes(5))
                Dim b As Byte()
                If isLong Then
                    Dim n As Integer = r.I32()
                    b = If(n = -1, Nothing, r.Bytes(n))
                ElseIf maxLen = &HFFFF OrElse t = &HF1 Then
                    b = r.Plp()
                Else
                    Dim n As Integer = r.U16()
                    b = If(n = &HFFFF, Nothing, r.Bytes(n))
                End If
                If t = &HA5 OrElse t = &HAD OrElse t = &H22 Then
                    a.Type = NpgsqlDbType.Bytea
                    If b IsNot Nothing Then a.Value = b
                ElseIf b IsNot Nothing Then
                    ' non-Unicode text is in the code page of its collation (932 for Japanese, else 1252)
                    Dim enc As Encoding = If(t = &HE7 OrElse t = &HEF OrElse t = &H63 OrElse t = &HF1, Encoding.Unicode,
                        Encoding.GetEncoding(If((coll(0) Or (CInt(coll(1)) << 8)) = &H411, 932, 1252)))
                    ' Unlike SQL Server, which uses each collation's own code page, a Cyrillic or
                    ' Greek collation is still decoded as 1252 here.
                    a.Value = enc.GetString(b)
                End If
            Case Else
                ' SQL Server accepts datetimeoffset, sql_variant, UDT and table-valued parameters;
                ' here these, like any type not listed, end the request with 8016.
                Throw New TsqlError(8016, "The parameter type 0x" & t.ToString("X2") & " is not supported by the stand-in.")
        End Select
        Return a
    End Function

    Private Sub TransactionRequest(r As TdsReader, w As TdsWriter)
        r.SkipAllHeaders()
        Dim request As Integer = r.U16()
        Try
            Select Case request
                Case 5
                    ' The isolation level and name in a begin request are not read, so the
                    ' transaction runs at the connection's current PostgreSQL level whatever
                    ' SqlClient asked for, unlike SQL Server.
                    BeginTran(w)
                Case 7, 8
                    r.BVarChar()
                    Dim flags As Integer = If(r.AtEnd, 0, r.U8())
                    EndTran(request = 7, w)
                    If (flags And 1) <> 0 Then BeginTran(w)
                Case Else
                    Throw New TsqlError(3900, "Transaction request " & request & " is not supported by the stand-in.")
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception When TypeOf ex Is TsqlError OrElse TypeOf ex Is PostgresException
            w.Err(If(TypeOf ex Is TsqlError, DirectCast(ex, TsqlError).Number, 50000), 16, ex.Message)
            w.Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Private Sub BeginTran(w As TdsWriter)
        Catalog.Exec(pg, "BEGIN")
        inTran = True
        tranId += 1
        w.EnvChangeBytes(8, BitConverter.GetBytes(tranId), Array.Empty(Of Byte)())
    End Sub

    Private Sub EndTran(commit As Boolean, w As TdsWriter)
        If Not inTran Then Throw New TsqlError(If(commit, 3902, 3903), "The " & If(commit, "COMMIT", "ROLLBACK") & " TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        inTran = False
        Catalog.Exec(pg, If(commit, "COMMIT", "ROLLBACK"))
        w.EnvChangeBytes(If(commit, 9, 10), Array.Empty(Of Byte)(), BitConverter.GetBytes(tranId))
    End Sub

    Private Sub Execute(w As TdsWriter, sql As String, names As IList(Of String), args As IList(Of Arg), rpc As Boolean)
        Dim doneToken As Integer = If(rpc, &HFF, &HFD)
        Dim failed As Boolean = True
        Dim savepoint As Boolean = False
        Try
            Dim stmts As List(Of Stmt) = Translator.Translate(sql, names)
            savepoint = inTran
            ' In SQL Server many statement errors leave the batch running and earlier statements
            ' in effect; here the first error stops the request, and inside a transaction rolling
            ' back to this savepoint also undoes the request's earlier statements.
            If savepoint Then Catalog.Exec(pg, "SAVEPOINT tds_request")
            For Each st In stmts
                RunStatement(w, st, args, doneToken)
            Next
            If savepoint AndAlso inTran Then Catalog.Exec(pg, "RELEASE SAVEPOINT tds_request")
            failed = False
        Catch ex As PostgresException
            w.Err(ErrorNumber(ex.SqlState), 16, ex.MessageText)
        Catch ex As TsqlError
            w.Err(ex.Number, 16, ex.Message)
        Catch ex As Exception When TypeOf ex Is NpgsqlException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is FormatException
            w.Err(50000, 16, ex.Message)
        End Try
        If failed AndAlso savepoint AndAlso inTran Then
            Try
                Catalog.Exec(pg, "ROLLBACK TO SAVEPOINT tds_request; RELEASE SAVEPOINT tds_request")
            Catch ex As PostgresException
                w.Err(ErrorNumber(ex.SqlState), 16, ex.MessageText)
            End Try
        End If
        If failed Then w.Done(doneToken, If(rpc, 3, 2), 0, 0)
        If rpc Then
            w.ReturnStatus(0)
            w.Done(&HFE, If(failed, 2, 0), 0, 0)
        Else
            w.EndBatch()
        End If
    End Sub

    Private Sub RunStatement(w As TdsWriter, st As Stmt, args As IList(Of Arg), doneToken As Integer)
        Select Case st.Kind
            Case StmtKind.Ignore : Return
            Case StmtKind.NoCount : noCount = st.Arg = "ON" : Return
            Case StmtKind.FmtOnly : fmtOnly = st.Arg = "ON" : Return
            Case StmtKind.UseDb : UseDb(st.Arg, w) : Return
            Case StmtKind.BeginTran : BeginTran(w) : Return
            Case StmtKind.CommitTran, StmtKind.RollbackTran : EndTran(st.Kind = StmtKind.CommitTran, w) : Return
        End Select
        If fmtOnly AndAlso st.CurCmd <> &HC1 Then Return
        Dim countFlag As Integer = If(noCount, 0, &H10)
        Using cmd As New NpgsqlCommand(st.Sql, pg)
            cmd.CommandTimeout = 0
            For Each idx In st.Params
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = args(idx).Value, .NpgsqlDbType = args(idx).Type})
            Next
            Using r As NpgsqlDataReader = cmd.ExecuteReader()
                If r.FieldCount > 0 Then
                    Dim cols As New List(Of Col)
                    For i As Integer = 0 To r.FieldCount - 1
                        cols.Add(Describe(r.GetDataTypeOID(i), ColumnName(r.GetName(i), st)))
                    Next
                    Dim rows As New List(Of Object())
                    While Not fmtOnly AndAlso r.Read()
                        rows.Add(ReadRow(r, cols))
                    End While
                    ' SQL Server sends each column's declared type; here metadata is built after
                    ' reading the rows, so numeric scale and (max) widths follow the returned
                    ' values and can differ between runs of the same query.
                    w.ColMetadata(cols)
                    For Each row In rows
                        w.Row(cols, row)
                    Next
                    w.Done(doneToken, 1 Or countFlag, &HC1, rows.Count)
                Else
                    r.Close()
                    w.Done(doneToken, 1 Or If(st.CurCmd = 0, 0, countFlag), st.CurCmd, System.Math.Max(r.RecordsAffected, 0))
                End If
            End Using
        End Using
        Catalog.Record(pg, st.Declared)
    End Sub

    ' The name SQL Server would give a result column: as written in the query, else as declared, and none for an
    ' expression (PostgreSQL names those after their function).
    Private Shared Function ColumnName(pgName As String, st As Stmt) As String
        Dim v As String = Nothing
        If pgName = "?column?" Then Return ""
        If st.Written.TryGetValue(pgName, v) Then Return v
        If st.Functions.Contains(pgName) Then Return ""
        If Catalog.Names.TryGetValue(pgName, v) Then Return v
        Return pgName
    End Function

    Private Shared Function Describe(oid As UInteger, name As String) As Col
        Dim c As New Col With {.Name = name, .Type = ColType.Text}
        Select Case oid
            Case 21 : c.Type = ColType.Int : c.Size = 2
            Case 23 : c.Type = ColType.Int : c.Size = 4
            Case 20, 26 : c.Type = ColType.Int : c.Size = 8
            Case 16 : c.Type = ColType.Bit
            Case 700 : c.Type = ColType.Float : c.Size = 4
            Case 701 : c.Type = ColType.Float : c.Size = 8
            Case 1700 : c.Type = ColType.Dec
            Case 1114, 1184 : c.Type = ColType.DateTime
            Case 1082 : c.Type = ColType.DateOnly
            Case 17 : c.Type = ColType.Binary
            Case 2950 : c.Type = ColType.Guid
        End Select
        Return c
    End Function

    ' Reads a row and widens its columns to fit: decimal scale, and (max) for long strings and binaries.
    Private Shared Function ReadRow(r As NpgsqlDataReader, cols As List(Of Col)) As Object()
        Dim vals(cols.Count - 1) As Object
        For i As Integer = 0 To cols.Count - 1
            If r.IsDBNull(i) Then Continue For
            Dim c As Col = cols(i)
            Select Case r.GetDataTypeOID(i)
                Case 21 : vals(i) = r.GetInt16(i)
                Case 23 : vals(i) = r.GetInt32(i)
                Case 20 : vals(i) = r.GetInt64(i)
                Case 26 : vals(i) = CLng(r.GetFieldValue(Of UInteger)(i))
                Case 16 : vals(i) = r.GetBoolean(i)
                Case 700 : vals(i) = r.GetFloat(i)
                Case 701 : vals(i) = r.GetDouble(i)
                Case 1700
                    Dim d As Decimal = r.GetDecimal(i)
                    vals(i) = d
                    c.Scale = System.Math.Max(c.Scale, (Decimal.GetBits(d)(3) >> 16) And &HFF)
                Case 1114, 1082 : vals(i) = r.GetFieldValue(Of Date)(i)
                Case 1184 : vals(i) = r.GetDateTime(i).ToLocalTime()
                Case 17
                    Dim b As Byte() = r.GetFieldValue(Of Byte())(i)
                    vals(i) = b
                    If b.Length > 8000 Then c.Max = True
                Case 2950 : vals(i) = r.GetGuid(i)
                Case Else
                    Dim s As String = System.Convert.ToString(r.GetValue(i), CultureInfo.InvariantCulture)
                    vals(i) = s
                    If s.Length > 4000 Then c.Max = True
            End Select
        Next
        Return vals
    End Function

    ' SQL Server error numbers for PostgreSQL's SQLSTATEs
    Private Shared Function ErrorNumber(state As String) As Integer
        Select Case state
            Case "42P01" : Return 208
            Case "42703" : Return 207
            Case "42601" : Return 102
            Case "42883" : Return 195
            Case "42P07" : Return 2714
            Case "42804" : Return 206
            Case "23505" : Return 2627
            Case "23503" : Return 547
            Case "23502" : Return 515
            Case "22001" : Return 8152
            Case "22003" : Return 8115
            Case "22P02", "22007", "22008" : Return 245
            Case "22012" : Return 8134
            Case "55P03" : Return 1222
            Case "40P01" : Return 1205
        End Select
        ' Where SQL Server would give its own error number, SQLSTATEs not listed get 50000, the
        ' number SQL Server uses for messages raised by user code.
        Return 50000
    End Function
End Class
