' Stands in for Microsoft SQL Server: the server-side commands on whole databases (CREATE and DROP
' DATABASE, attach, sp_detach_db, BACKUP and RESTORE, sp_helpfile) and the system views that
' queries read (sysobjects, syscolumns, sys.*, INFORMATION_SCHEMA.*), filled from SQLite's catalogue.

Imports Mono.Data.Sqlite

Partial Public Class Session

    ' ------------------------------------------------------------------ databases

    Private Sub CreateDatabase(st As List(Of Tok), prm As Dictionary(Of String, Object))
        Dim name = ValueOf(st(2), prm)
        Dim fileAt = st.FindIndex(Function(t) t.Is_("FILENAME"))
        Dim file = If(fileAt >= 0, Srv.MapPath(ValueOf(st(fileAt + 2), prm)), Path.Combine(Srv.DataFolder, name & ".mdf"))
        Dim attach = st.Any(Function(t) t.Is_("ATTACH") OrElse t.Is_("ATTACH_REBUILD_LOG"))
        If Srv.Databases.Any(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase)) Then
            Throw New TdsException(1801, "Database '" & name & "' already exists. Choose a different database name.")
        End If
        If attach Then
            If Not IO.File.Exists(file) Then Throw New TdsException(5120, "Unable to open the physical file """ & file & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
        Else
            If IO.File.Exists(file) Then Throw New TdsException(5170, "Cannot create file '" & file & "' because it already exists. Change the file path or the file name, and retry the operation.")
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            SqliteConnection.CreateFile(file)
        End If
        Srv.Register(name, file)
    End Sub

    Private Sub DropDatabase(name As String, ifExists As Boolean)
        Dim file = Srv.DatabaseFile(name)
        If file Is Nothing Then
            If ifExists Then Return
            Throw New TdsException(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.", 11)
        End If
        If String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) Then Throw New TdsException(3708, "Cannot drop the database 'master' because it is a system database.")
        If Srv.InUse(name, Nothing) Then Throw New TdsException(3702, "Cannot drop database """ & name & """ because it is currently in use.")
        Srv.Unregister(name, False)
        IO.File.Delete(file)
    End Sub

    Private Sub DetachDatabase(name As String)
        If Srv.DatabaseFile(name) Is Nothing Then Throw New TdsException(15010, "The database '" & name & "' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
        If String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) Then Throw New TdsException(7940, "System databases master, model, msdb, and tempdb cannot be detached.")
        If Srv.InUse(name, Nothing) Then Throw New TdsException(3703, "Cannot detach the database '" & name & "' because it is currently in use.")
        Srv.Unregister(name, True)
    End Sub

    ' ------------------------------------------------------------------ procedures

    ''' <summary>EXEC name args, or a batch that is only a procedure's name and its arguments.</summary>
    Private Function ExecProcedure(st As List(Of Tok), k As Integer, prm As Dictionary(Of String, Object), w As TdsWriter) As Outcome
        Dim nameEnd = k
        While nameEnd + 2 < st.Count AndAlso st(nameEnd + 1).Kind = TokKind.Dot : nameEnd += 2 : End While
        Dim name = st(nameEnd).Text
        Dim args As New List(Of KeyValuePair(Of String, Object))
        If nameEnd + 1 < st.Count Then
            For Each part In SqlText.SplitCommas(st, nameEnd + 1, st.Count - 1)
                Dim key As String = Nothing
                Dim valTok = part(0)
                If part.Count >= 3 AndAlso part(1).Kind = TokKind.Op AndAlso part(1).Text = "=" Then key = part(0).Text.ToLowerInvariant : valTok = part(2)
                Dim v As Object = If(valTok.Kind = TokKind.Var, prm(valTok.Text.ToLowerInvariant), CObj(valTok.Text))
                If valTok.Kind = TokKind.Num Then v = If(valTok.Text.Contains("."), CObj(Double.Parse(valTok.Text, Inv)), CObj(Long.Parse(valTok.Text, Inv)))
                If valTok.Is_("NULL") Then v = DBNull.Value
                args.Add(New KeyValuePair(Of String, Object)(key, v))
            Next
        End If
        RunProcedure(name, args, w)
        Return New Outcome
    End Function

    Private Sub RunProcedure(name As String, args As List(Of KeyValuePair(Of String, Object)), w As TdsWriter)
        Dim arg = Function(key As String, pos As Integer) As Object
                                For Each a In args
                                    If a.Key IsNot Nothing AndAlso a.Key = key Then Return a.Value
                                Next
                                If pos < args.Count AndAlso args(pos).Key Is Nothing Then Return args(pos).Value
                                Return Nothing
                            End Function
        Dim n = name.ToLowerInvariant
        n = n.Substring(n.LastIndexOf("."c) + 1).Trim("["c, "]"c)
        Select Case n
            Case "sp_helpfile"
                Dim file = Srv.DatabaseFile(Database)
                Dim size = If(IO.File.Exists(file), New FileInfo(file).Length \ 1024, 0)
                Dim cols = New String() {"name", "fileid", "filename", "filegroup", "size", "maxsize", "growth", "usage"}.Select(Function(c) New TdsColumn With {.Name = c, .SqlType = If(c = "fileid", "smallint", "nvarchar")}).ToList
                Dim rows As New List(Of Object()) From {
                    New Object() {Database, 1, file, "PRIMARY", size & " KB", "Unlimited", "1024 KB", "data only"},
                    New Object() {Database & "_log", 2, Path.ChangeExtension(file, ".ldf"), DBNull.Value, "1024 KB", "2147483648 KB", "10%", "log only"}}
                Dim wanted = arg("@filename", 0)
                If wanted IsNot Nothing Then rows = rows.Where(Function(r) String.Equals(CStr(r(0)), CStr(wanted), StringComparison.OrdinalIgnoreCase)).ToList
                SendResult(w, cols, rows)
                w.Done(&HFF, &H11, CmdSelect, rows.Count)
            Case "sp_detach_db"
                DetachDatabase(CStr(arg("@dbname", 0)))
            Case "sp_attach_db"
                Dim db = CStr(arg("@dbname", 0))
                CreateDatabase(SqlText.Tokenize("CREATE DATABASE " & QuoteId(db) & " ON (FILENAME = " & QuoteStr(CStr(arg("@filename1", 1))) & ") FOR ATTACH"), New Dictionary(Of String, Object))
            Case "sp_rename"
                ' 'table.column' with COLUMN, or a table's name
                Dim obj = CStr(arg("@objname", 0)).Replace("[", "").Replace("]", "")
                Dim newName = CStr(arg("@newname", 1))
                Dim kind = If(TryCast(arg("@objtype", 2), String), "")
                Dim parts = obj.Split("."c).Where(Function(p) Not p.Equals("dbo", StringComparison.OrdinalIgnoreCase)).ToArray
                If kind.Equals("COLUMN", StringComparison.OrdinalIgnoreCase) Then
                    NonQuery("ALTER TABLE " & QuoteId(parts(0)) & " RENAME COLUMN " & QuoteId(parts(1)) & " TO " & QuoteId(newName))
                Else
                    If LoadTable(parts.Last) Is Nothing Then Throw New TdsException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (" & kind & ") is wrong.", 11)
                    NonQuery("ALTER TABLE " & QuoteId(parts.Last) & " RENAME TO " & QuoteId(newName))
                End If
            Case "sp_addextendedproperty", "sp_updateextendedproperty", "sp_dropextendedproperty"
            Case "sp_executesql"
                Dim prm As New Dictionary(Of String, Object)
                For Each a In args.Skip(2)
                    If a.Key IsNot Nothing Then prm(a.Key) = a.Value
                Next
                If Not RunBatch(CStr(args(0).Value), prm, w, True) Then Throw New TdsException(50000, "sp_executesql failed.")
            Case Else
                Throw New TdsException(2812, "Could not find stored procedure '" & name & "'.")
        End Select
    End Sub

    ' ------------------------------------------------------------------ backup and restore

    Private Function Options(st As List(Of Tok), prm As Dictionary(Of String, Object)) As List(Of String())
        Dim l As New List(Of String())
        Dim withAt = st.FindIndex(Function(t) t.Is_("WITH"))
        If withAt < 0 Then Return l
        For Each part In SqlText.SplitCommas(st, withAt + 1, st.Count - 1)
            If part.Count = 0 Then Continue For
            If part(0).Is_("MOVE") Then
                l.Add({"MOVE", ValueOf(part(1), prm), ValueOf(part(3), prm)})
            ElseIf part.Count >= 3 AndAlso part(1).Text = "=" Then
                l.Add({part(0).Upper, ValueOf(part(2), prm)})
            Else
                l.Add({part(0).Upper, Nothing})
            End If
        Next
        Return l
    End Function

    Private Shared Function Opt(opts As List(Of String()), name As String) As String
        Dim o = opts.FirstOrDefault(Function(x) x(0) = name)
        Return If(o Is Nothing, Nothing, If(o(1), ""))
    End Function

    Private Function DiskFile(st As List(Of Tok), prm As Dictionary(Of String, Object)) As String
        Dim at = st.FindIndex(Function(t) t.Is_("DISK"))
        If at < 0 Then Throw New TdsException(3206, "Only backups to DISK are supported by this server.")
        Return Srv.MapPath(ValueOf(st(at + 2), prm))
    End Function

    Private Shared Function Hash(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        Using sha = Security.Cryptography.SHA256.Create
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(s))).Replace("-", "")
        End Using
    End Function

    ''' <summary>BACKUP DATABASE name TO DISK = file: the backup file holds a header and the whole
    ''' SQLite database.</summary>
    Private Sub Backup(st As List(Of Tok), prm As Dictionary(Of String, Object))
        Dim db = ValueOf(st(2), prm)
        Dim file = Srv.DatabaseFile(db)
        If file Is Nothing Then Throw New TdsException(911, "Database '" & db & "' does not exist. Make sure that the name is entered correctly.")
        Dim target = DiskFile(st, prm)
        Dim opts = Options(st, prm)
        Dim started = DateTime.Now
        Dim tmp = Path.Combine(Srv.DataFolder, "backup-" & Guid.NewGuid.ToString("N") & ".tmp")
        Dim bytes As Byte()
        Using c As New SqliteConnection("Data Source=" & file & ";Version=3")
            c.Open()
            Using cmd = c.CreateCommand
                cmd.CommandText = "PRAGMA busy_timeout=15000; VACUUM INTO @p0"
                cmd.Parameters.Add(New SqliteParameter("@p0", tmp))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        bytes = IO.File.ReadAllBytes(tmp)
        IO.File.Delete(tmp)
        Dim header As New Dictionary(Of String, String) From {
            {"BackupName", Opt(opts, "NAME")}, {"BackupDescription", Opt(opts, "DESCRIPTION")},
            {"Password", Hash(Opt(opts, "PASSWORD"))}, {"UserName", Login},
            {"ServerName", Environment.MachineName}, {"DatabaseName", Srv.CanonicalName(db)},
            {"DatabaseCreationDate", IO.File.GetCreationTime(file).ToString("o")},
            {"BackupStartDate", started.ToString("o")}, {"BackupFinishDate", DateTime.Now.ToString("o")},
            {"CompatibilityLevel", "100"}, {"MachineName", Environment.MachineName},
            {"PhysicalName", file}, {"BackupSize", bytes.Length.ToString}}
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        Using bw As New BinaryWriter(IO.File.Create(target))
            bw.Write("SQL Server stand-in backup 1")
            bw.Write(header.Count)
            For Each kv In header
                bw.Write(kv.Key) : bw.Write(If(kv.Value, ChrW(0)))
            Next
            bw.Write(bytes.Length) : bw.Write(bytes)
        End Using
    End Sub

    Private Function ReadBackup(file As String, password As String, ByRef bytes As Byte()) As Dictionary(Of String, String)
        If Not IO.File.Exists(file) Then Throw New TdsException(3201, "Cannot open backup device '" & file & "'. Operating system error 2(The system cannot find the file specified.).")
        Dim header As New Dictionary(Of String, String)
        Try
            Using br As New BinaryReader(IO.File.OpenRead(file))
                If br.ReadString() <> "SQL Server stand-in backup 1" Then Throw New InvalidDataException
                Dim n = br.ReadInt32
                For k = 1 To n
                    Dim key = br.ReadString
                    Dim v = br.ReadString
                    header(key) = If(v = ChrW(0), Nothing, v)
                Next
                bytes = br.ReadBytes(br.ReadInt32)
            End Using
        Catch ex As Exception When Not TypeOf ex Is TdsException
            Throw New TdsException(3241, "The media family on device '" & file & "' is incorrectly formed. SQL Server cannot process this media family.")
        End Try
        If header("Password") <> Hash(password) Then Throw New TdsException(3279, "Access is denied due to a password failure")
        Return header
    End Function

    ''' <summary>RESTORE HEADERONLY / FILELISTONLY / VERIFYONLY / DATABASE ... FROM DISK = file.</summary>
    Private Sub Restore(st As List(Of Tok), prm As Dictionary(Of String, Object), w As TdsWriter)
        Dim file = DiskFile(st, prm)
        Dim opts = Options(st, prm)
        Dim bytes As Byte() = Nothing
        Dim h = ReadBackup(file, Opt(opts, "PASSWORD"), bytes)
        Dim kind = st(1).Upper
        Select Case kind
            Case "HEADERONLY"
                Dim spec = New String()() {
                    ({"BackupName", "nvarchar"}), ({"BackupDescription", "nvarchar"}), ({"BackupType", "smallint"}), ({"ExpirationDate", "datetime"}),
                    ({"Compressed", "bit"}), ({"Position", "smallint"}), ({"DeviceType", "tinyint"}), ({"UserName", "nvarchar"}), ({"ServerName", "nvarchar"}),
                    ({"DatabaseName", "nvarchar"}), ({"DatabaseVersion", "int"}), ({"DatabaseCreationDate", "datetime"}), ({"BackupSize", "decimal"}),
                    ({"FirstLSN", "decimal"}), ({"LastLSN", "decimal"}), ({"CheckpointLSN", "decimal"}), ({"DatabaseBackupLSN", "decimal"}),
                    ({"BackupStartDate", "datetime"}), ({"BackupFinishDate", "datetime"}), ({"SortOrder", "smallint"}), ({"CodePage", "smallint"}),
                    ({"UnicodeLocaleId", "int"}), ({"UnicodeComparisonStyle", "int"}), ({"CompatibilityLevel", "tinyint"}), ({"SoftwareVendorId", "int"}),
                    ({"SoftwareVersionMajor", "int"}), ({"SoftwareVersionMinor", "int"}), ({"SoftwareVersionBuild", "int"}), ({"MachineName", "nvarchar"})}
                Dim cols = spec.Select(Function(s) New TdsColumn With {.Name = s(0), .SqlType = s(1)}).ToList
                Dim row As Object() = {
                    DbNull_(h("BackupName")), DbNull_(h("BackupDescription")), 1, DBNull.Value, False, 1, 2, h("UserName"), h("ServerName"),
                    h("DatabaseName"), 661, DateTime.Parse(h("DatabaseCreationDate"), inv), CDec(h("BackupSize")),
                    1D, 1D, 1D, 0D, DateTime.Parse(h("BackupStartDate"), inv), DateTime.Parse(h("BackupFinishDate"), inv), 52, 0,
                    1033, 196609, CInt(h("CompatibilityLevel")), 4608, 11, 0, 2100, h("MachineName")}
                SendResult(w, cols, New List(Of Object()) From {row})
            Case "FILELISTONLY"
                Dim cols = New String() {"LogicalName", "PhysicalName", "Type", "FileGroupName", "Size", "MaxSize", "FileId"}.Select(Function(c) New TdsColumn With {.Name = c, .SqlType = If(c = "Size" OrElse c = "MaxSize" OrElse c = "FileId", "bigint", "nvarchar")}).ToList
                Dim rows As New List(Of Object()) From {
                    New Object() {h("DatabaseName"), h("PhysicalName"), "D", "PRIMARY", CLng(bytes.Length), 35184372080640L, 1L},
                    New Object() {h("DatabaseName") & "_log", Path.ChangeExtension(h("PhysicalName"), ".ldf"), "L", DBNull.Value, 1048576L, 2199023255552L, 2L}}
                SendResult(w, cols, rows)
            Case "VERIFYONLY"
            Case "DATABASE"
                Dim db = ValueOf(st(2), prm)
                Dim existing = Srv.DatabaseFile(db)
                Dim replace = Opt(opts, "REPLACE") IsNot Nothing
                If existing IsNot Nothing AndAlso Not replace AndAlso Not String.Equals(h("DatabaseName"), db, StringComparison.OrdinalIgnoreCase) Then
                    Throw New TdsException(3154, "The backup set holds a backup of a database other than the existing '" & db & "' database.")
                End If
                If existing IsNot Nothing AndAlso (Srv.InUse(db, Me) OrElse String.Equals(Database, db, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New TdsException(3101, "Exclusive access could not be obtained because the database is in use.")
                End If
                Dim target = existing
                For Each o In opts.Where(Function(x) x(0) = "MOVE")
                    If String.Equals(o(1), h("DatabaseName"), StringComparison.OrdinalIgnoreCase) Then target = Srv.MapPath(o(2))
                Next
                If target Is Nothing Then target = Path.Combine(Srv.DataFolder, db & ".mdf")
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                IO.File.WriteAllBytes(target, bytes)
                If existing IsNot Nothing Then Srv.Unregister(db, False)
                Srv.Register(db, target)
            Case Else
                Throw New TdsException(102, "Incorrect syntax near '" & st(1).Text & "'.", 15)
        End Select
    End Sub

    Private Shared Function DbNull_(s As String) As Object
        Return If(s Is Nothing, CObj(DBNull.Value), s)
    End Function

    ' ------------------------------------------------------------------ system views

    Private Shared ReadOnly ViewColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"sysobjects", "name TEXT COLLATE NOCASE, id INTEGER, xtype TEXT COLLATE NOCASE, type TEXT COLLATE NOCASE, uid INTEGER, parent_obj INTEGER, crdate DATETIME"},
        {"sys_objects", "name TEXT COLLATE NOCASE, object_id INTEGER, principal_id INTEGER, schema_id INTEGER, parent_object_id INTEGER, type TEXT COLLATE NOCASE, type_desc TEXT, create_date DATETIME, modify_date DATETIME, is_ms_shipped BIT"},
        {"sys_tables", "name TEXT COLLATE NOCASE, object_id INTEGER, principal_id INTEGER, schema_id INTEGER, parent_object_id INTEGER, type TEXT COLLATE NOCASE, type_desc TEXT, create_date DATETIME, modify_date DATETIME, is_ms_shipped BIT"},
        {"sys_views", "name TEXT COLLATE NOCASE, object_id INTEGER, principal_id INTEGER, schema_id INTEGER, parent_object_id INTEGER, type TEXT COLLATE NOCASE, type_desc TEXT, create_date DATETIME, modify_date DATETIME, is_ms_shipped BIT"},
        {"syscolumns", "name TEXT COLLATE NOCASE, id INTEGER, xtype TINYINT, typestat TINYINT, length SMALLINT, colid SMALLINT, cdefault INTEGER, isnullable INT, colorder SMALLINT"},
        {"sys_columns", "object_id INTEGER, name TEXT COLLATE NOCASE, column_id INTEGER, system_type_id TINYINT, max_length SMALLINT, is_nullable BIT, is_identity BIT, default_object_id INTEGER"},
        {"sys_default_constraints", "name TEXT COLLATE NOCASE, object_id INTEGER, parent_object_id INTEGER, parent_column_id INTEGER, type TEXT, definition TEXT"},
        {"sys_foreign_keys", "name TEXT COLLATE NOCASE, object_id INTEGER, parent_object_id INTEGER, type TEXT"},
        {"sys_indexes", "name TEXT COLLATE NOCASE, object_id INTEGER, index_id INTEGER, is_unique BIT, is_primary_key BIT"},
        {"sys_schemas", "name TEXT COLLATE NOCASE, schema_id INTEGER, principal_id INTEGER"},
        {"sys_databases", "name TEXT COLLATE NOCASE, database_id INTEGER, create_date DATETIME, compatibility_level TINYINT, state TINYINT, state_desc TEXT, recovery_model_desc TEXT"},
        {"sysdatabases", "name TEXT COLLATE NOCASE, dbid SMALLINT, crdate DATETIME, filename TEXT, cmptlevel TINYINT"},
        {"sys_master_files", "database_id INTEGER, file_id INTEGER, type TINYINT, type_desc TEXT, data_space_id INTEGER, name TEXT COLLATE NOCASE, physical_name TEXT, state TINYINT, state_desc TEXT, size INTEGER"},
        {"sys_database_files", "file_id INTEGER, type TINYINT, type_desc TEXT, data_space_id INTEGER, name TEXT COLLATE NOCASE, physical_name TEXT, state TINYINT, state_desc TEXT, size INTEGER"},
        {"information_schema_tables", "TABLE_CATALOG TEXT, TABLE_SCHEMA TEXT, TABLE_NAME TEXT COLLATE NOCASE, TABLE_TYPE TEXT"},
        {"information_schema_columns", "TABLE_CATALOG TEXT, TABLE_SCHEMA TEXT, TABLE_NAME TEXT COLLATE NOCASE, COLUMN_NAME TEXT COLLATE NOCASE, ORDINAL_POSITION INT, COLUMN_DEFAULT TEXT, IS_NULLABLE TEXT, DATA_TYPE TEXT, CHARACTER_MAXIMUM_LENGTH INT"}}

    ''' <summary>A stable object id for a name, as OBJECT_ID gives.</summary>
    Public Shared Function ObjectId(name As String) As Integer
        Dim h As UInteger = 2166136261UI
        For Each ch In name.ToLowerInvariant
            h = CUInt((CULng(h Xor CUInt(AscW(ch))) * 16777619UL) And &HFFFFFFFFUL)
        Next
        Return CInt(h And &H7FFFFFFFUI) Or &H100
    End Function

    ''' <summary>SQL Server's type number and byte length for a declared type.</summary>
    Private Shared Function TypeCode(typeName As String) As Integer()
        Dim u = typeName.ToUpperInvariant
        Dim size = 0
        If u.Contains("(") Then Integer.TryParse(u.Substring(u.IndexOf("("c) + 1).Split(","c, ")"c)(0), size)
        Dim b = If(u.IndexOf("("c) >= 0, u.Substring(0, u.IndexOf("("c)), u).Trim
        Select Case b
            Case "INT", "INTEGER" : Return {56, 4}
            Case "BIGINT" : Return {127, 8}
            Case "SMALLINT" : Return {52, 2}
            Case "TINYINT" : Return {48, 1}
            Case "BIT" : Return {104, 1}
            Case "FLOAT", "DOUBLE" : Return {62, 8}
            Case "REAL" : Return {59, 4}
            Case "DECIMAL" : Return {106, 9}
            Case "NUMERIC" : Return {108, 9}
            Case "MONEY" : Return {60, 8}
            Case "SMALLMONEY" : Return {122, 4}
            Case "DATETIME" : Return {61, 8}
            Case "SMALLDATETIME" : Return {58, 4}
            Case "DATE" : Return {40, 3}
            Case "UNIQUEIDENTIFIER" : Return {36, 16}
            Case "NVARCHAR" : Return {231, If(size < 0, -1, size * 2)}
            Case "NCHAR" : Return {239, size * 2}
            Case "VARCHAR" : Return {167, size}
            Case "CHAR" : Return {175, size}
            Case "NTEXT" : Return {99, 16}
            Case "TEXT" : Return {35, 16}
            Case "IMAGE" : Return {34, 16}
            Case "VARBINARY" : Return {165, size}
            Case "BINARY" : Return {173, size}
        End Select
        Return {231, 8000}
    End Function

    ''' <summary>Fills the TEMP tables that stand for the system views a statement reads.</summary>
    Private Sub FillSystemViews(views As HashSet(Of String))
        If views.Count = 0 Then Return
        Dim now = DateTime.Now
        Dim tables = TableNames()
        Dim viewNames = TableNames("view")
        Dim defs = tables.ToDictionary(Function(t) t, Function(t) LoadTable(t), StringComparer.OrdinalIgnoreCase)
        Dim dbs = Srv.Databases
        Dim dbId = Function(name As String) If(name.ToLower = "master", 1, 4 + dbs.FindIndex(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase)))
        For Each v In views
            If Not ViewColumns.ContainsKey(v) Then Continue For
            Dim rows As New List(Of Object())
            Select Case v.ToLowerInvariant
                Case "sysobjects", "sys_objects", "sys_tables", "sys_views"
                    Dim objs As New List(Of Object()) ' name, id, type, parent
                    For Each t In tables
                        objs.Add({t, ObjectId(t), "U", 0})
                        For Each o In defs(t).NamedObjects
                            objs.Add({o(0), ObjectId(o(0)), o(1), ObjectId(t)})
                        Next
                    Next
                    For Each t In viewNames
                        objs.Add({t, ObjectId(t), "V", 0})
                    Next
                    Dim descs As New Dictionary(Of String, String) From {{"U", "USER_TABLE"}, {"V", "VIEW"}, {"PK", "PRIMARY_KEY_CONSTRAINT"}, {"UQ", "UNIQUE_CONSTRAINT"}, {"F", "FOREIGN_KEY_CONSTRAINT"}, {"C", "CHECK_CONSTRAINT"}, {"D", "DEFAULT_CONSTRAINT"}}
                    For Each o In objs
                        If v.ToLower = "sys_tables" AndAlso CStr(o(2)) <> "U" Then Continue For
                        If v.ToLower = "sys_views" AndAlso CStr(o(2)) <> "V" Then Continue For
                        If v.ToLower = "sysobjects" Then
                            rows.Add({o(0), o(1), o(2), o(2), 1, o(3), now})
                        Else
                            rows.Add({o(0), o(1), DBNull.Value, 1, o(3), o(2), descs(CStr(o(2))), now, now, 0})
                        End If
                    Next
                Case "syscolumns", "sys_columns", "information_schema_columns", "sys_default_constraints"
                    For Each t In tables
                        Dim colNo = 0
                        For Each c In defs(t).Columns
                            colNo += 1
                            Dim tc = TypeCode(If(c.Identity, "INT", c.TypeName))
                            Dim df = If(c.DefaultName Is Nothing, 0, ObjectId(c.DefaultName))
                            Select Case v.ToLowerInvariant
                                Case "syscolumns" : rows.Add({c.Name, ObjectId(t), tc(0), 0, tc(1), colNo, df, If(c.NotNull OrElse c.IsPk OrElse c.Identity, 0, 1), colNo})
                                Case "sys_columns" : rows.Add({ObjectId(t), c.Name, colNo, tc(0), tc(1), If(c.NotNull OrElse c.IsPk OrElse c.Identity, 0, 1), If(c.Identity, 1, 0), df})
                                Case "information_schema_columns"
                                    Dim dt = If(c.Identity, "int", c.TypeName.ToLowerInvariant)
                                    If dt.Contains("(") Then dt = dt.Substring(0, dt.IndexOf("("c))
                                    rows.Add({Database, "dbo", t, c.Name, colNo, If(c.DefaultSql, CObj(DBNull.Value)), If(c.NotNull OrElse c.IsPk OrElse c.Identity, "NO", "YES"), dt, If(dt.Contains("char"), CObj(If(tc(1) < 0, -1, If(dt.StartsWith("n"), tc(1) \ 2, tc(1)))), DBNull.Value)})
                                Case Else
                                    If c.DefaultName IsNot Nothing Then rows.Add({c.DefaultName, df, ObjectId(t), colNo, "D", c.DefaultSql})
                            End Select
                        Next
                    Next
                Case "sys_foreign_keys"
                    For Each t In tables
                        For Each k In defs(t).Constraints.Where(Function(x) x.Kind = "F")
                            rows.Add({k.Name, ObjectId(k.Name), ObjectId(t), "F"})
                        Next
                    Next
                Case "sys_indexes"
                    Using cmd = Conn.CreateCommand
                        cmd.CommandText = "SELECT name, tbl_name FROM main.sqlite_master WHERE type = 'index' AND sql IS NOT NULL"
                        Using rd = cmd.ExecuteReader
                            While rd.Read
                                rows.Add({rd.GetString(0), ObjectId(rd.GetString(1)), rows.Count + 2, 0, 0})
                            End While
                        End Using
                    End Using
                    For Each t In tables
                        For Each o In defs(t).NamedObjects.Where(Function(x) x(1) = "PK" OrElse x(1) = "UQ")
                            rows.Add({o(0), ObjectId(t), If(o(1) = "PK", 1, rows.Count + 2), 1, If(o(1) = "PK", 1, 0)})
                        Next
                    Next
                Case "sys_schemas"
                    rows.Add({"dbo", 1, 1})
                    rows.Add({"sys", 4, 1})
                Case "sys_databases", "sysdatabases"
                    For Each d In dbs
                        Dim created = If(IO.File.Exists(d(1)), IO.File.GetCreationTime(d(1)), now)
                        If v.ToLower = "sysdatabases" Then
                            rows.Add({d(0), dbId(d(0)), created, d(1), 100})
                        Else
                            rows.Add({d(0), dbId(d(0)), created, 100, 0, "ONLINE", "SIMPLE"})
                        End If
                    Next
                Case "sys_master_files"
                    For Each d In dbs
                        rows.Add({dbId(d(0)), 1, 0, "ROWS", 1, d(0), d(1), 0, "ONLINE", 128})
                        rows.Add({dbId(d(0)), 2, 1, "LOG", 0, d(0) & "_log", Path.ChangeExtension(d(1), ".ldf"), 0, "ONLINE", 128})
                    Next
                Case "sys_database_files"
                    Dim f = Srv.DatabaseFile(Database)
                    rows.Add({1, 0, "ROWS", 1, Database, f, 0, "ONLINE", 128})
                    rows.Add({2, 1, "LOG", 0, Database & "_log", Path.ChangeExtension(f, ".ldf"), 0, "ONLINE", 128})
                Case "information_schema_tables"
                    For Each t In tables
                        rows.Add({Database, "dbo", t, "BASE TABLE"})
                    Next
                    For Each t In viewNames
                        rows.Add({Database, "dbo", t, "VIEW"})
                    Next
            End Select
            NonQuery("CREATE TEMP TABLE IF NOT EXISTS " & QuoteId(v) & " (" & ViewColumns(v) & ")")
            NonQuery("DELETE FROM temp." & QuoteId(v))
            For Each r In rows
                Dim ps = String.Join(",", Enumerable.Range(0, r.Length).Select(Function(x) "@p" & x))
                NonQuery("INSERT INTO temp." & QuoteId(v) & " VALUES (" & ps & ")", r.Select(Function(x) SqliteValue(x)).ToArray)
            Next
        Next
    End Sub
End Class
