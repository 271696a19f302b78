' Stands in for SQL Server's T-SQL front end: rewrites a T-SQL batch, as the project's code and the schema files of
' part 006 write it, into PostgreSQL statements, token by token (strings, [names], "names" and comments kept intact).
' Names: PostgreSQL folds bare names to lower case, and [x] / "x" become "lower-case x", so T-SQL's case-insensitive
' names keep working; the case written in a query or declared in CREATE TABLE is given back as the result column
' names (see Session.ColumnName). Covered: [name], "name", N'..', TOP n, ISNULL, COUNT (as int), CAST(.. AS t),
' @@IDENTITY, @param, 0x.. binaries, table hints (NOLOCK ..), WITH (index options), ON [PRIMARY], COLLATE,
' CLUSTERED, IDENTITY(s,i), T-SQL column types, db.dbo.table / dbo.table / db..table, INFORMATION_SCHEMA.TABLES and
' .COLUMNS, sys.databases, DBCC CHECKIDENT(.., RESEED, n), TRUNCATE (identity restarts), SET options, USE,
' ALTER DATABASE / AUTHORIZATION (ignored), BEGIN TRAN / COMMIT / ROLLBACK, statements split on ; GO or a new
' statement keyword. GETDATE(), SCOPE_IDENTITY(), OBJECT_ID(), DB_NAME(), string +, bit = 1 and bit = 'True' are
' PostgreSQL functions and operators that Catalog creates.
Imports System.Text

Friend Enum TokKind
    Word
    Name
    Str
    Num
    Var
    Op
End Enum

Friend Class Tok
    Public ReadOnly Kind As TokKind
    Public ReadOnly Text As String

    Public Sub New(kind As TokKind, text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub

    Public Function Iz(word As String) As Boolean
        Return Kind = TokKind.Word AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function IsOp(op As String) As Boolean
        Return Kind = TokKind.Op AndAlso Text = op
    End Function

    Public ReadOnly Property IsIdent As Boolean
        Get
            Return Kind = TokKind.Word OrElse Kind = TokKind.Name
        End Get
    End Property
End Class

Friend Enum StmtKind
    Query
    Ignore
    UseDb
    BeginTran
    CommitTran
    RollbackTran
    NoCount
    FmtOnly
End Enum

Friend Class Stmt
    Public Kind As StmtKind = StmtKind.Query
    Public Sql As String
    Public Arg As String
    Public CurCmd As Integer
    ' request parameter index behind $1, $2 ...
    Public ReadOnly Params As New List(Of Integer)
    ' lower-case name -> the case written in the statement
    Public ReadOnly Written As New Dictionary(Of String, String)
    ' table and column names a CREATE TABLE / ALTER TABLE ADD declares, in their case
    Public ReadOnly Declared As New List(Of String)
    ' functions called, lower case: PostgreSQL names an unnamed expression column after them
    Public ReadOnly Functions As New HashSet(Of String) From {"coalesce", "count"}
End Class

Friend Class TsqlError
    Inherits Exception
    Public ReadOnly Number As Integer

    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Friend Class Translator

    Private Shared ReadOnly Starters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "SET", "USE", "DECLARE",
        "BEGIN", "COMMIT", "ROLLBACK", "DBCC", "PRINT", "IF", "EXEC", "EXECUTE"}
    Private Shared ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOLOCK", "READUNCOMMITTED", "READCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK",
        "TABLOCKX", "XLOCK", "PAGLOCK", "NOWAIT", "SERIALIZABLE", "REPEATABLEREAD"}
    ' words PostgreSQL reserves that T-SQL lets stand as bare names
    Private Shared ReadOnly PgReserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "LIMIT", "ANALYSE", "ANALYZE", "ARRAY", "BOTH", "DO", "LEADING", "TRAILING", "LATERAL", "PLACING",
        "RETURNING", "SYMMETRIC", "ASYMMETRIC", "WINDOW", "VARIADIC", "VERBOSE", "FREEZE", "ILIKE", "NOTNULL",
        "CONCURRENTLY", "LOCALTIME", "LOCALTIMESTAMP", "INITIALLY", "DEFERRABLE", "SIMILAR", "OVERLAPS", "TABLESAMPLE"}
    ' words that open a table element other than a column in CREATE TABLE / ALTER TABLE ADD
    Private Shared ReadOnly ElementWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX", "COLUMN"}

    Private Class Frame
        Public Close As String = ")"
        Public Limit As String
        Public IsCast As Boolean
        Public DropOrder As Boolean
        Public IsColumnList As Boolean
        Public AtElement As Boolean
    End Class

    ' Translates a batch; paramNames are the RPC parameter names (with @), in order.
    Public Shared Function Translate(sql As String, paramNames As IList(Of String)) As List(Of Stmt)
        Dim result As New List(Of Stmt)
        For Each part In Split(Tokenize(sql))
            Try
                result.Add(Convert(part, paramNames))
            Catch ex As ArgumentOutOfRangeException
                ' a statement that ends where a T-SQL form needs more tokens
                Throw New TsqlError(102, "Incorrect syntax near '" & part(part.Count - 1).Text & "'.")
            End Try
        Next
        Return result
    End Function

    Public Shared Function Tokenize(sql As String) As List(Of Tok)
        Dim toks As New List(Of Tok)
        Dim i As Integer = 0
        Dim n As Integer = sql.Length
        While i < n
            Dim c As Char = sql(i)
            Dim nx As Char = If(i + 1 < n, sql(i + 1), ChrW(0))
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso nx = "-"c Then
                While i < n AndAlso sql(i) <> ControlChars.Lf : i += 1 : End While
            ElseIf c = "/"c AndAlso nx = "*"c Then
                Dim e As Integer = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nx = "'"c) Then
                If c <> "'"c Then i += 1
                toks.Add(New Tok(TokKind.Str, ReadQuoted(sql, i, "'"c)))
            ElseIf c = "["c Then
                toks.Add(New Tok(TokKind.Name, ReadQuoted(sql, i, "]"c)))
            ElseIf c = """"c Then
                toks.Add(New Tok(TokKind.Name, ReadQuoted(sql, i, """"c)))
            ElseIf c = "@"c Then
                Dim s As Integer = i
                i += 1
                While i < n AndAlso (sql(i) = "@"c OrElse IsWordChar(sql(i))) : i += 1 : End While
                toks.Add(New Tok(TokKind.Var, sql.Substring(s, i - s)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(nx)) Then
                Dim s As Integer = i
                If c = "0"c AndAlso (nx = "x"c OrElse nx = "X"c) Then
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                Else
                    While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                    If i < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) Then
                        i += 1
                        If i < n AndAlso (sql(i) = "+"c OrElse sql(i) = "-"c) Then i += 1
                        While i < n AndAlso Char.IsDigit(sql(i)) : i += 1 : End While
                    End If
                End If
                toks.Add(New Tok(TokKind.Num, sql.Substring(s, i - s)))
            ElseIf IsWordChar(c) Then
                Dim s As Integer = i
                While i < n AndAlso IsWordChar(sql(i)) : i += 1 : End While
                toks.Add(New Tok(TokKind.Word, sql.Substring(s, i - s)))
            Else
                Dim two As String = If(i + 1 < n, sql.Substring(i, 2), "")
                If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" Then
                    toks.Add(New Tok(TokKind.Op, two))
                    i += 2
                Else
                    toks.Add(New Tok(TokKind.Op, c.ToString()))
                    i += 1
                End If
            End If
        End While
        Return toks
    End Function

    Private Shared Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c
    End Function

    ' Reads a quoted run starting at sql(i) (the opening quote); a doubled closing quote stands for itself.
    Private Shared Function ReadQuoted(sql As String, ByRef i As Integer, close As Char) As String
        Dim sb As New StringBuilder
        i += 1
        While i < sql.Length
            If sql(i) = close Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                    sb.Append(close)
                    i += 2
                    Continue While
                End If
                i += 1
                Return sb.ToString()
            End If
            sb.Append(sql(i))
            i += 1
        End While
        Throw New TsqlError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
    End Function

    Private Shared Function Split(toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim parts As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim depth As Integer = 0
        For Each t In toks
            If t.IsOp("(") Then depth += 1
            If t.IsOp(")") Then depth -= 1
            If depth = 0 Then
                ' GO splits statements here, whereas SQL Server itself does not accept GO in a
                ' batch; only client tools such as sqlcmd split scripts on it.
                Dim boundary As Boolean = t.IsOp(";") OrElse t.Iz("GO")
                If boundary OrElse (cur.Count > 0 AndAlso t.Kind = TokKind.Word AndAlso Starters.Contains(t.Text) AndAlso Not Continues(cur, t)) Then
                    If cur.Count > 0 Then parts.Add(cur)
                    cur = New List(Of Tok)
                    If boundary Then Continue For
                End If
            End If
            cur.Add(t)
        Next
        If cur.Count > 0 Then parts.Add(cur)
        Return parts
    End Function

    ' Whether a statement keyword met at depth 0 belongs to the statement in cur.
    Private Shared Function Continues(cur As List(Of Tok), t As Tok) As Boolean
        Dim first As Tok = cur(0)
        Dim prev As Tok = cur(cur.Count - 1)
        Select Case t.Text.ToUpperInvariant()
            Case "SELECT"
                Return prev.Iz("UNION") OrElse prev.Iz("ALL") OrElse prev.Iz("EXCEPT") OrElse prev.Iz("INTERSECT") OrElse
                    first.Iz("CREATE") OrElse (first.Iz("INSERT") AndAlso Not cur.Exists(Function(x) x.Iz("VALUES") OrElse x.Iz("SELECT")))
            Case "SET"
                Return first.Iz("UPDATE") OrElse first.Iz("ALTER") OrElse prev.Iz("DELETE") OrElse prev.Iz("UPDATE")
            Case "DELETE", "UPDATE"
                Return prev.Iz("ON")
            Case "DROP", "ALTER"
                Return first.Iz("ALTER")
        End Select
        Return False
    End Function

    Private Shared Function Convert(toks As List(Of Tok), paramNames As IList(Of String)) As Stmt
        Dim st As New Stmt
        Dim first As String = If(toks(0).Kind = TokKind.Word, toks(0).Text.ToUpperInvariant(), "")
        Dim second As Tok = If(toks.Count > 1, toks(1), New Tok(TokKind.Op, ""))
        Select Case first
            Case "SELECT" : st.CurCmd = &HC1
            Case "INSERT" : st.CurCmd = &HC3
            Case "DELETE" : st.CurCmd = &HC4
            Case "UPDATE" : st.CurCmd = &HC5
            Case "SET"
                ' SET options other than NOCOUNT, FMTONLY, LOCK_TIMEOUT and IDENTITY_INSERT are
                ' accepted and have no effect, whereas SQL Server applies them to the session.
                st.Kind = StmtKind.Ignore
                If second.Kind = TokKind.Var Then Throw New TsqlError(137, "Must declare the scalar variable """ & second.Text & """.")
                If second.Iz("NOCOUNT") Then st.Kind = StmtKind.NoCount
                If second.Iz("FMTONLY") Then st.Kind = StmtKind.FmtOnly
                st.Arg = If(toks.Count > 2, toks(2).Text.ToUpperInvariant(), "")
                If second.Iz("LOCK_TIMEOUT") AndAlso toks.Count > 2 Then
                    st.Kind = StmtKind.Query
                    st.Sql = "SET lock_timeout = " & If(toks(2).IsOp("-"), "0", CInt(toks(2).Text).ToString())
                End If
                ' SET IDENTITY_INSERT ... ON does nothing: identity columns are made GENERATED BY
                ' DEFAULT, so explicit values go in without it, whereas SQL Server rejects them
                ' unless the option is ON.
                If second.Iz("IDENTITY_INSERT") AndAlso Not toks(toks.Count - 1).Iz("ON") Then
                    ' the identity goes on after the largest explicit value, as in SQL Server
                    st.Kind = StmtKind.Query
                    st.Sql = "CALL tds.reseed('" & toks(toks.Count - 2).Text.ToLowerInvariant().Replace("'", "''") & "', NULL)"
                End If
                Return st
            Case "USE"
                st.Kind = StmtKind.UseDb
                st.Arg = second.Text
                Return st
            Case "ALTER"
                ' ALTER DATABASE and ALTER AUTHORIZATION are accepted and do nothing.
                If second.Iz("DATABASE") OrElse second.Iz("AUTHORIZATION") Then st.Kind = StmtKind.Ignore : Return st
            Case "PRINT"
                ' PRINT is dropped, whereas SQL Server sends its text to the client as an
                ' informational message.
                st.Kind = StmtKind.Ignore
                Return st
            Case "BEGIN"
                If Not (second.Iz("TRAN") OrElse second.Iz("TRANSACTION")) Then Throw New TsqlError(102, "BEGIN ... END blocks are not supported by the stand-in.")
                st.Kind = StmtKind.BeginTran
                Return st
            Case "COMMIT"
                st.Kind = StmtKind.CommitTran
                Return st
            Case "ROLLBACK"
                st.Kind = StmtKind.RollbackTran
                Return st
            Case "DBCC"
                ' DBCC CHECKIDENT ('table', RESEED, n): the next identity value is n + 1
                st.Kind = StmtKind.Ignore
                ' Every DBCC command other than CHECKIDENT with a table argument is accepted and
                ' does nothing.
                If second.Iz("CHECKIDENT") AndAlso toks.Count > 3 Then
                    Dim table As String = toks(3).Text.Replace("[", "").Replace("]", "")
                    table = table.Substring(table.LastIndexOf("."c) + 1).ToLowerInvariant().Replace("'", "''")
                    Dim seed As Tok = toks.Find(Function(x) x.Kind = TokKind.Num)
                    st.Kind = StmtKind.Query
                    st.Sql = "CALL tds.reseed('" & table & "', " & If(seed Is Nothing, "NULL", seed.Text) & ")"
                End If
                Return st
            ' Variables, procedure calls and IF are refused with error 102, whereas SQL Server
            ' runs them.
            Case "DECLARE", "EXEC", "EXECUTE", "IF"
                Throw New TsqlError(102, "'" & toks(0).Text & "' statements are not supported by the stand-in.")
        End Select

        Dim out As New List(Of String)
        Dim stack As New List(Of Frame)
        Dim stmtLimit As String = Nothing
        Dim pendingClose As String = Nothing
        Dim pendingCast As Boolean = False
        Dim createTable As Boolean = first = "CREATE" AndAlso second.Iz("TABLE")
        Dim wantTableName As Boolean = False
        Dim n As Integer = toks.Count
        Dim i As Integer = 0
        While i < n
            Dim t As Tok = toks(i)
            Dim nx As Tok = If(i + 1 < n, toks(i + 1), New Tok(TokKind.Op, ""))
            Dim top As Frame = If(stack.Count > 0, stack(stack.Count - 1), Nothing)
            Dim prev As Tok = If(i > 0, toks(i - 1), Nothing)

            ' a column definition: name and type
            If top IsNot Nothing AndAlso top.AtElement Then
                top.AtElement = False
                If t.Kind = TokKind.Name OrElse (t.Kind = TokKind.Word AndAlso Not ElementWords.Contains(t.Text)) Then
                    out.Add(Ident(t, st))
                    st.Declared.Add(t.Text)
                    i += 1
                    out.Add(ParseType(toks, i))
                    Continue While
                End If
            End If
            If t.Iz("ADD") AndAlso first = "ALTER" AndAlso nx.IsIdent AndAlso Not (nx.Kind = TokKind.Word AndAlso ElementWords.Contains(nx.Text)) Then
                out.Add("ADD")
                out.Add(Ident(nx, st))
                st.Declared.Add(nx.Text)
                i += 2
                out.Add(ParseType(toks, i))
                Continue While
            End If

            Select Case t.Kind
                Case TokKind.Op
                    If t.Text = "(" Then
                        ' Table hints are dropped, so NOLOCK, UPDLOCK and the like change no
                        ' locking, whereas SQL Server applies them.
                        If nx.Kind = TokKind.Word AndAlso Hints.Contains(nx.Text) Then
                            i = SkipGroup(toks, i)
                            Continue While
                        End If
                        Dim f As New Frame
                        If pendingClose IsNot Nothing Then f.Close = pendingClose : pendingClose = Nothing
                        f.IsCast = pendingCast : pendingCast = False
                        f.DropOrder = prev IsNot Nothing AndAlso (prev.Iz("KEY") OrElse prev.Iz("UNIQUE") OrElse prev.Iz("CLUSTERED") OrElse prev.Iz("NONCLUSTERED"))
                        If createTable AndAlso stack.Count = 0 AndAlso Not wantTableName Then
                            f.IsColumnList = True
                            f.AtElement = True
                            createTable = False
                        End If
                        stack.Add(f)
                        out.Add("(")
                    ElseIf t.Text = ")" AndAlso top IsNot Nothing Then
                        If top.Limit IsNot Nothing Then out.Add("LIMIT " & top.Limit)
                        out.Add(top.Close)
                        stack.RemoveAt(stack.Count - 1)
                    Else
                        If t.Text = "," AndAlso top IsNot Nothing AndAlso top.IsColumnList Then top.AtElement = True
                        out.Add(t.Text)
                    End If
                Case TokKind.Str
                    out.Add("'" & t.Text.Replace("'", "''") & "'")
                Case TokKind.Num
                    out.Add(If(t.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase), "'\x" & t.Text.Substring(2) & "'::bytea", t.Text))
                Case TokKind.Var
                    out.Add(Param(t, paramNames, st))
                Case Else
                    Dim word As String = If(t.Kind = TokKind.Word, t.Text.ToUpperInvariant(), "")
                    Dim fn As Boolean = t.Kind = TokKind.Word AndAlso nx.IsOp("(")
                    If createTable AndAlso word = "TABLE" AndAlso stack.Count = 0 Then
                        out.Add(t.Text)
                        wantTableName = True
                    ElseIf wantTableName OrElse t.Kind = TokKind.Name Then
                        i = NameChain(toks, i, out, st, wantTableName)
                        wantTableName = False
                        Continue While
                    ElseIf word = "TOP" Then
                        Dim lt As Tok = If(nx.IsOp("("), toks(i + 2), nx)
                        i += If(nx.IsOp("("), 4, 2)
                        Dim limit As String = If(lt.Kind = TokKind.Var, Param(lt, paramNames, st), lt.Text)
                        If top Is Nothing Then stmtLimit = limit Else top.Limit = limit
                        Continue While
                    ElseIf word = "CLUSTERED" OrElse word = "NONCLUSTERED" OrElse ((word = "ASC" OrElse word = "DESC") AndAlso top IsNot Nothing AndAlso top.DropOrder) Then
                    ElseIf word = "COLLATE" OrElse word = "TEXTIMAGE_ON" OrElse (word = "ON" AndAlso nx.IsIdent AndAlso
                            String.Equals(nx.Text, "PRIMARY", StringComparison.OrdinalIgnoreCase) AndAlso Not (i + 2 < n AndAlso toks(i + 2).IsOp("."))) Then
                        ' COLLATE and its collation name are dropped, so the clause has no effect
                        ' on comparison or sorting, unlike SQL Server; TEXTIMAGE_ON and ON
                        ' [PRIMARY] lose their filegroup the same way.
                        i += 2
                        Continue While
                    ElseIf fn AndAlso word = "ISNULL" Then
                        out.Add("COALESCE")
                    ElseIf fn AndAlso word = "COUNT" Then
                        out.Add("CAST(count")
                        pendingClose = ") AS integer)"
                    ElseIf fn AndAlso word = "COUNT_BIG" Then
                        out.Add("count")
                    ElseIf fn AndAlso word = "CAST" Then
                        out.Add("CAST")
                        pendingCast = True
                    ElseIf fn AndAlso word = "IDENTITY" Then
                        out.Add("GENERATED BY DEFAULT AS IDENTITY (START WITH " & toks(i + 2).Text & " INCREMENT BY " & toks(i + 4).Text & ")")
                        i += 6
                        Continue While
                    ElseIf fn AndAlso word = "WITH" Then
                        i = SkipGroup(toks, i + 1)
                        Continue While
                    ElseIf fn Then
                        out.Add(t.Text)
                        st.Functions.Add(t.Text.ToLowerInvariant())
                    ElseIf word = "AS" AndAlso top IsNot Nothing AndAlso top.IsCast Then
                        i += 1
                        out.Add("AS " & ParseType(toks, i))
                        Continue While
                    ElseIf word = "IDENTITY" Then
                        out.Add("GENERATED BY DEFAULT AS IDENTITY")
                    Else
                        i = NameChain(toks, i, out, st, False)
                        Continue While
                    End If
            End Select
            i += 1
        End While
        If stmtLimit IsNot Nothing Then out.Add("LIMIT " & stmtLimit)
        If first = "TRUNCATE" Then out.Add("RESTART IDENTITY")
        st.Sql = String.Join(" ", out)
        Return st
    End Function

    ' Skips a parenthesised group starting at toks(i) = "("; returns the index after its ")".
    Private Shared Function SkipGroup(toks As List(Of Tok), i As Integer) As Integer
        Dim depth As Integer = 0
        Do
            If toks(i).IsOp("(") Then depth += 1
            If toks(i).IsOp(")") Then depth -= 1
            i += 1
        Loop While depth > 0 AndAlso i < toks.Count
        Return i
    End Function

    ' A name of one to four parts: db.dbo.table, db..table, dbo.table, alias.column, alias.*, schema.view ...
    Private Shared Function NameChain(toks As List(Of Tok), i As Integer, out As List(Of String), st As Stmt, isTableName As Boolean) As Integer
        Dim parts As New List(Of Tok) From {toks(i)}
        i += 1
        While i + 1 < toks.Count AndAlso toks(i).IsOp(".")
            Dim p As Tok = toks(i + 1)
            If p.IsIdent OrElse p.IsOp("*") Then
                parts.Add(p)
                i += 2
                If p.IsOp("*") Then Exit While
            ElseIf p.IsOp(".") Then
                parts.Add(Nothing)
                i += 1
            Else
                Exit While
            End If
        End While
        Dim head As String = If(parts(0).Text, "").ToLowerInvariant()
        If parts.Count >= 3 Then
            ' [server.]db.schema.object: the database is a PostgreSQL schema
            parts = New List(Of Tok) From {parts(parts.Count - 3), parts(parts.Count - 1)}
        ElseIf parts.Count = 2 AndAlso head = "dbo" Then
            parts.RemoveAt(0)
        ElseIf parts.Count = 2 AndAlso (head = "information_schema" OrElse head = "sys") Then
            parts(0) = New Tok(TokKind.Word, "tds")
        End If
        If isTableName Then st.Declared.Add(parts(parts.Count - 1).Text)
        out.Add(String.Join(".", parts.Select(Function(p) If(p.IsOp("*"), "*", Ident(p, st)))))
        Return i
    End Function

    Private Shared Function Ident(t As Tok, st As Stmt) As String
        Dim lower As String = t.Text.ToLowerInvariant()
        If Not st.Written.ContainsKey(lower) Then st.Written(lower) = t.Text
        If t.Kind = TokKind.Name OrElse PgReserved.Contains(t.Text) Then Return """" & lower.Replace("""", """""") & """"
        Return t.Text
    End Function

    Private Shared Function Param(t As Tok, paramNames As IList(Of String), st As Stmt) As String
        ' @@IDENTITY becomes scope_identity(), whereas in SQL Server @@IDENTITY also sees identity
        ' values made by triggers in other scopes and SCOPE_IDENTITY does not.
        If t.Text.Equals("@@IDENTITY", StringComparison.OrdinalIgnoreCase) Then
            st.Functions.Add("scope_identity")
            Return "scope_identity()"
        End If
        Dim idx As Integer = -1
        For k As Integer = 0 To paramNames.Count - 1
            If String.Equals(paramNames(k), t.Text, StringComparison.OrdinalIgnoreCase) Then idx = k
        Next
        If idx < 0 Then Throw New TsqlError(137, "Must declare the scalar variable """ & t.Text & """.")
        If Not st.Params.Contains(idx) Then st.Params.Add(idx)
        Return "$" & (st.Params.IndexOf(idx) + 1)
    End Function

    ' Reads a T-SQL type at toks(i) (with its (n), (p,s) or (max)) and gives the PostgreSQL type.
    Private Shared Function ParseType(toks As List(Of Tok), ByRef i As Integer) As String
        If i >= toks.Count Then Return ""
        Dim start As Integer = i
        Dim name As String = toks(i).Text.ToLowerInvariant()
        i += 1
        Dim args As New List(Of String)
        If i < toks.Count AndAlso toks(i).IsOp("(") Then
            i += 1
            While i < toks.Count AndAlso Not toks(i).IsOp(")")
                If Not toks(i).IsOp(",") Then args.Add(toks(i).Text.ToLowerInvariant())
                i += 1
            End While
            i += 1
        End If
        Dim len As String = If(args.Count > 0, args(0), Nothing)
        Select Case name
            Case "int", "integer" : Return "integer"
            Case "bigint" : Return "bigint"
            ' tinyint becomes smallint, so negative values and values above 255 are stored,
            ' whereas SQL Server keeps tinyint within 0 to 255.
            Case "smallint", "tinyint" : Return "smallint"
            Case "bit" : Return "boolean"
            Case "nvarchar", "varchar"
                Return If(len Is Nothing, "varchar", If(len = "max", "text", "varchar(" & len & ")"))
            Case "sysname" : Return "varchar(128)"
            Case "nchar", "char" : Return "char(" & If(len, "1") & ")"
            Case "ntext", "text", "xml" : Return "text"
            ' datetime keeps whole milliseconds here, whereas SQL Server rounds datetime to steps
            ' of 1/300 second and smalldatetime to the minute.
            Case "datetime", "smalldatetime" : Return "timestamp(3)"
            Case "datetime2" : Return "timestamp"
            Case "datetimeoffset" : Return "timestamptz"
            Case "date", "time", "real" : Return name
            Case "decimal", "numeric" : Return "numeric(" & If(len, "18") & "," & If(args.Count > 1, args(1), "0") & ")"
            Case "money" : Return "numeric(19,4)"
            Case "smallmoney" : Return "numeric(10,4)"
            Case "float" : Return "double precision"
            Case "varbinary", "binary", "image" : Return "bytea"
            Case "uniqueidentifier" : Return "uuid"
        End Select
        Return toks(start).Text & If(args.Count > 0, "(" & String.Join(",", args) & ")", "")
    End Function

End Class
