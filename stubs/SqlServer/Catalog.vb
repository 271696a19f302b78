' Stands in for SQL Server's databases and system catalogue, kept in one PostgreSQL database: each SQL Server database
' (settings "Databases", plus one per schema file found) is a PostgreSQL schema of its lower-case name. Schema tds
' holds the declared case of every table and column (tds.names), the databases with the hash of the schema file each
' was built from (tds.schemas), and the views that INFORMATION_SCHEMA.TABLES / .COLUMNS and sys.databases read.
' A database's schema is (re)built from <SchemaDirs>/<DbName>.sql, T-SQL run through the Translator, when the file's
' SHA-256 differs from the stored one, or on `SqlServerStandIn <settings> reset [DbName ...]`.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Security.Cryptography
Imports Npgsql

Friend Class Catalog

    ' lower-case name -> declared case (tables, columns, catalogue view columns)
    Public Shared ReadOnly Names As New ConcurrentDictionary(Of String, String)
    ' lower-case database name -> its name as configured
    Public Shared ReadOnly Databases As New ConcurrentDictionary(Of String, String)

    ''' <summary>
    ''' Unlike SQL Server, scope_identity() returns lastval(): the last sequence value taken in the
    ''' session, from any table or trigger. object_id() finds only tables and views in the current
    ''' or named database and ignores its type argument. The catalogue views put every table in
    ''' schema dbo. database_id numbers the databases in order of their lower-case names, so adding
    ''' a database can shift the ids of others.
    ''' </summary>
    Private Const SetupSql As String = "
CREATE SCHEMA IF NOT EXISTS tds;
CREATE TABLE IF NOT EXISTS tds.names (lname text PRIMARY KEY, name text NOT NULL);
CREATE TABLE IF NOT EXISTS tds.schemas (lname text PRIMARY KEY, name text NOT NULL, hash text);
CREATE OR REPLACE FUNCTION public.getdate() RETURNS timestamp LANGUAGE sql STABLE AS 'SELECT statement_timestamp()::timestamp(3)';
CREATE OR REPLACE FUNCTION public.scope_identity() RETURNS numeric LANGUAGE plpgsql VOLATILE AS
  'BEGIN RETURN lastval(); EXCEPTION WHEN others THEN RETURN NULL; END';
CREATE OR REPLACE FUNCTION public.db_name() RETURNS varchar LANGUAGE sql STABLE AS 'SELECT name FROM tds.schemas WHERE lname = current_schema()';
CREATE OR REPLACE FUNCTION public.object_id(obj text, typ text DEFAULT NULL) RETURNS integer LANGUAGE sql STABLE AS $$
  SELECT c.oid::integer FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('r', 'v', 'p') AND c.relname = lower(regexp_replace(obj, '^.*\.|[][]', '', 'g'))
    AND n.nspname = CASE WHEN obj ~ '^[^.]+\.[^.]*\.' THEN lower(regexp_replace(obj, '^\[?([^].]+)\]?\..*$', '\1')) ELSE current_schema() END $$;
CREATE OR REPLACE PROCEDURE tds.reseed(tbl text, seed bigint) LANGUAGE plpgsql AS $$
DECLARE r record; m bigint;
BEGIN
  FOR r IN SELECT a.attname, a.attrelid::regclass::text AS rel, pg_get_serial_sequence(a.attrelid::regclass::text, a.attname) AS seq
           FROM pg_attribute a JOIN pg_class c ON c.oid = a.attrelid
           WHERE a.attidentity <> '' AND c.relnamespace = current_schema()::regnamespace AND (tbl IS NULL OR c.relname = tbl) LOOP
    m := seed;
    IF m IS NULL THEN EXECUTE format('SELECT max(%I) FROM %s', r.attname, r.rel) INTO m; END IF;
    PERFORM setval(r.seq, greatest(coalesce(m, 0), 0) + 1, false);
  END LOOP;
END $$;
CREATE OR REPLACE FUNCTION tds.bool_eq_int(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 = ($2 <> 0)';
CREATE OR REPLACE FUNCTION tds.bool_ne_int(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 <> ($2 <> 0)';
DO $$ BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '+' AND oprleft = 'text'::regtype AND oprright = 'text'::regtype) THEN
    CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
    CREATE OPERATOR public.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = tds.bool_eq_int);
    CREATE OPERATOR public.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = tds.bool_ne_int);
  END IF;
END $$;
UPDATE pg_cast SET castcontext = 'a' WHERE castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype;
CREATE OR REPLACE VIEW tds.tables AS
  SELECT d.name::varchar(128) AS table_catalog, 'dbo'::varchar(128) AS table_schema, coalesce(nm.name, c.relname)::varchar(128) AS table_name,
         (CASE c.relkind WHEN 'v' THEN 'VIEW' ELSE 'BASE TABLE' END)::varchar(10) AS table_type
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace JOIN tds.schemas d ON d.lname = n.nspname
  LEFT JOIN tds.names nm ON nm.lname = c.relname
  WHERE c.relkind IN ('r', 'v', 'p') AND n.nspname = current_schema();
CREATE OR REPLACE VIEW tds.columns AS
  SELECT d.name::varchar(128) AS table_catalog, 'dbo'::varchar(128) AS table_schema, coalesce(nt.name, c.relname)::varchar(128) AS table_name,
         coalesce(nc.name, a.attname)::varchar(128) AS column_name, a.attnum::integer AS ordinal_position,
         (CASE WHEN a.attnotnull THEN 'NO' ELSE 'YES' END)::varchar(3) AS is_nullable,
         (CASE a.atttypid WHEN 23 THEN 'int' WHEN 20 THEN 'bigint' WHEN 21 THEN 'smallint' WHEN 16 THEN 'bit' WHEN 1043 THEN 'nvarchar'
            WHEN 25 THEN 'nvarchar' WHEN 1042 THEN 'nchar' WHEN 1114 THEN 'datetime' WHEN 1082 THEN 'date' WHEN 1700 THEN 'decimal'
            WHEN 17 THEN 'varbinary' WHEN 2950 THEN 'uniqueidentifier' WHEN 701 THEN 'float' WHEN 700 THEN 'real'
            ELSE format_type(a.atttypid, NULL) END)::varchar(128) AS data_type,
         (CASE WHEN a.atttypid IN (1042, 1043) AND a.atttypmod > 0 THEN a.atttypmod - 4 WHEN a.atttypid = 25 THEN -1 END)::integer AS character_maximum_length
  FROM pg_attribute a JOIN pg_class c ON c.oid = a.attrelid JOIN pg_namespace n ON n.oid = c.relnamespace JOIN tds.schemas d ON d.lname = n.nspname
  LEFT JOIN tds.names nt ON nt.lname = c.relname LEFT JOIN tds.names nc ON nc.lname = a.attname
  WHERE c.relkind IN ('r', 'v', 'p') AND a.attnum > 0 AND NOT a.attisdropped AND n.nspname = current_schema();
CREATE OR REPLACE VIEW tds.databases AS
  SELECT name::varchar(128) AS name, (row_number() OVER (ORDER BY lname))::integer AS database_id, false AS is_broker_enabled FROM tds.schemas;
INSERT INTO tds.names VALUES ('table_catalog', 'TABLE_CATALOG'), ('table_schema', 'TABLE_SCHEMA'), ('table_name', 'TABLE_NAME'),
  ('table_type', 'TABLE_TYPE'), ('column_name', 'COLUMN_NAME'), ('ordinal_position', 'ORDINAL_POSITION'), ('is_nullable', 'IS_NULLABLE'),
  ('data_type', 'DATA_TYPE'), ('character_maximum_length', 'CHARACTER_MAXIMUM_LENGTH') ON CONFLICT DO NOTHING;"

    ' Creates the helpers, then every database whose schema file is new or changed (or named in reset).
    Public Shared Sub Prepare(reset As ICollection(Of String))
        Using conn = Open()
            Using cmd As New NpgsqlCommand(SetupSql, conn)
                cmd.ExecuteNonQuery()
            End Using
            Dim files As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each db In Settings.Get("Databases").Split(","c)
                files(db.Trim()) = Nothing
            Next
            For Each folder In Settings.Get("SchemaDirs").Split(";"c)
                Dim full As String = Path.GetFullPath(Path.Combine(Settings.Folder, folder.Trim()))
                If folder.Trim() = "" OrElse Not Directory.Exists(full) Then Continue For
                For Each f In Directory.GetFiles(full, "*.sql")
                    files(Path.GetFileNameWithoutExtension(f)) = f
                Next
            Next
            For Each kv In files
                Build(conn, kv.Key, kv.Value, reset.Any(Function(r) String.Equals(r, kv.Key, StringComparison.OrdinalIgnoreCase)))
            Next
            Using cmd As New NpgsqlCommand("SELECT lname, name FROM tds.names", conn), r = cmd.ExecuteReader()
                While r.Read()
                    Names(r.GetString(0)) = r.GetString(1)
                End While
            End Using
        End Using
    End Sub

    Private Shared Sub Build(conn As NpgsqlConnection, db As String, file As String, reset As Boolean)
        Dim lname As String = db.ToLowerInvariant()
        Databases(lname) = db
        Dim hash As String = If(file Is Nothing, "", System.Convert.ToHexString(SHA256.HashData(System.IO.File.ReadAllBytes(file))))
        Using cmd As New NpgsqlCommand("SELECT hash FROM tds.schemas WHERE lname = $1", conn)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = lname})
            Dim old = cmd.ExecuteScalar()
            If Not reset AndAlso old IsNot Nothing AndAlso TypeOf old Is String AndAlso CStr(old) = hash Then Return
        End Using
        Dim q As String = """" & lname.Replace("""", """""") & """"
        Dim stage As String = "schema"
        Try
            ' Rebuilding drops the whole schema with CASCADE, so every row in that database is
            ' lost whenever its schema file changes or it is reset, whereas a SQL Server database
            ' keeps its data.
            Exec(conn, "BEGIN; DROP SCHEMA IF EXISTS " & q & " CASCADE; CREATE SCHEMA " & q & "; SET LOCAL search_path TO " & q & ", public")
            If file IsNot Nothing Then
                For Each st In Translator.Translate(System.IO.File.ReadAllText(file), Array.Empty(Of String)())
                    If st.Kind <> StmtKind.Query Then Continue For
                    stage = st.Sql
                    Exec(conn, st.Sql)
                    Record(conn, st.Declared)
                Next
                stage = "identities"
                Exec(conn, "CALL tds.reseed(NULL, NULL)")
            End If
            Using cmd As New NpgsqlCommand("INSERT INTO tds.schemas VALUES ($1, $2, $3) ON CONFLICT (lname) DO UPDATE SET name = $2, hash = $3", conn)
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = lname})
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = db})
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = hash})
                cmd.ExecuteNonQuery()
            End Using
            Exec(conn, "COMMIT")
            Console.WriteLine("database " & db & " built from " & If(file, "(no schema file)"))
        Catch ex As Exception When TypeOf ex Is PostgresException OrElse TypeOf ex Is TsqlError
            Console.Error.WriteLine("database " & db & ": " & file & ": " & ex.Message & " at: " & stage)
            Exec(conn, "ROLLBACK; CREATE SCHEMA IF NOT EXISTS " & q & "; INSERT INTO tds.schemas VALUES ('" & lname.Replace("'", "''") &
                 "', '" & db.Replace("'", "''") & "', NULL) ON CONFLICT (lname) DO UPDATE SET hash = NULL")
        End Try
    End Sub

    ' Keeps the declared case of the names a CREATE TABLE / ALTER TABLE ADD gave.
    Public Shared Sub Record(conn As NpgsqlConnection, declared As List(Of String))
        If declared.Count = 0 Then Return
        ' Names are keyed by their lower-case form alone, across all databases. A table or column
        ' spelled in two cases anywhere therefore keeps only the last declared spelling, whereas
        ' SQL Server keeps each object's own.
        Using cmd As New NpgsqlCommand("INSERT INTO tds.names SELECT lower(x), x FROM unnest($1) x ON CONFLICT (lname) DO UPDATE SET name = excluded.name", conn)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = declared.Distinct(StringComparer.OrdinalIgnoreCase).ToArray()})
            cmd.ExecuteNonQuery()
        End Using
        For Each d In declared
            Names(d.ToLowerInvariant()) = d
        Next
    End Sub

    Public Shared Function Open() As NpgsqlConnection
        Dim conn As New NpgsqlConnection($"Host={Settings.Get("PgHost")};Port={Settings.Get("PgPort")};Username={Settings.Get("PgUser")};Database={Settings.Get("PgDatabase")};Pooling=false;Timeout=30")
        conn.Open()
        Return conn
    End Function

    Public Shared Sub Exec(conn As NpgsqlConnection, sql As String)
        Using cmd As New NpgsqlCommand(sql, conn)
            cmd.CommandTimeout = 0
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
