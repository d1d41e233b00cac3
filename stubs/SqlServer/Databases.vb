' Stands in for Microsoft SQL Server: the server-side commands on whole databases (CREATE
' DATABASE, attach, sp_detach_db, BACKUP and RESTORE, sp_helpfile) and the system views that
' queries read (sysobjects, syscolumns, sys.objects, sys.master_files), filled from SQLite's
' catalogue.

Imports Mono.Data.Sqlite

Partial Public Class Session

    ' ------------------------------------------------------------------ databases

    ''' <summary>CREATE DATABASE name, or CREATE DATABASE name ON (FILENAME = file) FOR
    ''' ATTACH_REBUILD_LOG.</summary>
    Private Sub CreateDatabase(st As List(Of Tok), prm As Dictionary(Of String, Object))
        Dim name = ValueOf(st(2), prm)
        Dim fileAt = st.FindIndex(Function(t) t.Is_("FILENAME"))
        Dim file = If(fileAt >= 0, Srv.MapPath(ValueOf(st(fileAt + 2), prm)), Path.Combine(Srv.DataFolder, name & ".mdf"))
        If Srv.Databases.Any(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase)) Then
            Throw New TdsException(1801, "Database '" & name & "' already exists. Choose a different database name.")
        End If
        If st.Last.Is_("ATTACH_REBUILD_LOG") Then
            If Not IO.File.Exists(file) Then Throw New TdsException(5120, "Unable to open the physical file """ & file & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
        Else
            If IO.File.Exists(file) Then Throw New TdsException(5170, "Cannot create file '" & file & "' because it already exists. Change the file path or the file name, and retry the operation.")
            ' Only the data file is created here; SQL Server's CREATE DATABASE also creates a
            ' transaction log file beside it.
            SqliteConnection.CreateFile(file)
        End If
        Srv.Register(name, file)
    End Sub

    Private Sub DetachDatabase(name As String)
        If Srv.DatabaseFile(name) Is Nothing Then Throw New TdsException(15010, "The database '" & name & "' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
        ' Only master is refused here, although the message names all four. SQL Server also
        ' refuses to detach model, msdb and tempdb.
        If String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) Then Throw New TdsException(7940, "System databases master, model, msdb, and tempdb cannot be detached.")
        If Srv.InUse(name, Nothing) Then Throw New TdsException(3703, "Cannot detach the database '" & name & "' because it is currently in use.")
        Srv.Unregister(name, True)
    End Sub

    ' ------------------------------------------------------------------ procedures

    ''' <summary>The procedures that come as RPC requests: sp_helpfile and sp_detach_db @dbname.</summary>
    Private Sub RunProcedure(name As String, args As List(Of KeyValuePair(Of String, Object)), w As TdsWriter)
        Select Case name.ToLowerInvariant
            Case "sp_helpfile"
                Dim file = Srv.DatabaseFile(Database)
                Dim size = If(IO.File.Exists(file), New FileInfo(file).Length \ 1024, 0)
                Dim cols = New String() {"name", "fileid", "filename", "filegroup", "size", "maxsize", "growth", "usage"}.Select(Function(c) New TdsColumn With {.Name = c, .SqlType = If(c = "fileid", "smallint", "nvarchar")}).ToList
                ' The log row is fixed text and no log file is looked at. SQL Server reports the
                ' actual size and settings of the database's log file.
                Dim rows As New List(Of Object()) From {
                    New Object() {Database, 1, file, "PRIMARY", size & " KB", "Unlimited", "1024 KB", "data only"},
                    New Object() {Database & "_log", 2, Path.ChangeExtension(file, ".ldf"), DBNull.Value, "1024 KB", "2147483648 KB", "10%", "log only"}}
                SendResult(w, cols, rows)
                w.Done(&HFF, &H11, CmdSelect, rows.Count)
            Case "sp_detach_db"
                DetachDatabase(CStr(args.First(Function(a) a.Key = "@dbname").Value))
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
        Return Srv.MapPath(ValueOf(st(st.FindIndex(Function(t) t.Is_("DISK")) + 2), prm))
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
        ' File.Create overwrites the target, so a second backup to the same disk replaces the
        ' first. By default (NOINIT), SQL Server appends a new backup set to the existing media
        ' instead.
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

    ''' <summary>RESTORE HEADERONLY / FILELISTONLY / DATABASE ... FROM DISK = file.</summary>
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
                ' Apart from the names, dates, size and compatibility level taken from the header,
                ' every value here, including all the LSNs and Position, is a fixed constant. SQL
                ' Server reports the real values of the backup set.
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
                ' Only a MOVE whose logical name matches the data file is applied, and no log file
                ' is written. SQL Server also restores the log file and honours a MOVE for it.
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

    ''' <summary>The columns of the system views that the project's queries read.</summary>
    Private Shared ReadOnly ViewColumns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"sysobjects", "name TEXT COLLATE NOCASE, id INTEGER, type TEXT COLLATE NOCASE"},
        {"sys_objects", "name TEXT COLLATE NOCASE, object_id INTEGER, type TEXT COLLATE NOCASE"},
        {"syscolumns", "name TEXT COLLATE NOCASE, id INTEGER, cdefault INTEGER"},
        {"sys_master_files", "database_id INTEGER, file_id INTEGER, physical_name TEXT"}}

    ''' <summary>A stable object id for a name, as OBJECT_ID gives.</summary>
    Public Shared Function ObjectId(name As String) As Integer
        Dim h As UInteger = 2166136261UI
        For Each ch In name.ToLowerInvariant
            ' The id is derived from the lower-cased name alone, so a name gets the same id in
            ' every database and after being dropped and recreated. SQL Server assigns object ids
            ' when objects are created.
            h = CUInt((CULng(h Xor CUInt(AscW(ch))) * 16777619UL) And &HFFFFFFFFUL)
        Next
        Return CInt(h And &H7FFFFFFFUI) Or &H100
    End Function

    ''' <summary>Fills the TEMP tables that stand for the system views a statement reads.</summary>
    Private Sub FillSystemViews(views As HashSet(Of String))
        For Each v In views
            If Not ViewColumns.ContainsKey(v) Then Continue For
            Dim rows As New List(Of Object())
            Select Case v.ToLowerInvariant
                Case "sysobjects", "sys_objects"
                    For Each t In TableNames()
                        rows.Add({t, ObjectId(t), "U"})
                        For Each o In LoadTable(t).NamedObjects
                            rows.Add({o(0), ObjectId(o(0)), o(1)})
                        Next
                    Next
                Case "syscolumns"
                    For Each t In TableNames()
                        For Each c In LoadTable(t).Columns
                            rows.Add({c.Name, ObjectId(t), If(c.DefaultName Is Nothing, 0, ObjectId(c.DefaultName))})
                        Next
                    Next
                Case "sys_master_files"
                    ' master is database 1; the others follow the four system databases
                    Dim dbs = Srv.Databases
                    For n = 0 To dbs.Count - 1
                        ' Each database gets only one row, its data file with file_id 1. SQL
                        ' Server's sys.master_files also lists each database's log file.
                        rows.Add({If(n = 0, 1, 4 + n), 1, dbs(n)(1)})
                    Next
            End Select
            NonQuery("CREATE TEMP TABLE IF NOT EXISTS " & QuoteId(v) & " (" & ViewColumns(v) & ")")
            NonQuery("DELETE FROM temp." & QuoteId(v))
            For Each r In rows
                Dim ps = String.Join(",", Enumerable.Range(0, r.Length).Select(Function(x) "@p" & x))
                NonQuery("INSERT INTO temp." & QuoteId(v) & " VALUES (" & ps & ")", r)
            Next
        Next
    End Sub
End Class
