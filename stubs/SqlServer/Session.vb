' Stands in for Microsoft SQL Server: one client connection - PRELOGIN, LOGIN7, SQL batches, RPC
' requests (sp_executesql and named procedures), transaction manager requests and attention.

Imports System.Net.Sockets
Imports Mono.Data.Sqlite

Partial Public Class Session
    Private ReadOnly Srv As Server
    Private ReadOnly Client As TcpClient
    Private Stream As NetworkStream
    Private PacketSize As Integer = 4096
    Public Database As String = "master"
    Private InitialDatabase As String = "master"
    Private Login As String = ""
    Private Conn As SqliteConnection
    Private TranDescriptor As Long = 0
    Private NextDescriptor As Long = 0

    Sub New(s As Server, c As TcpClient)
        Srv = s : Client = c
    End Sub

    Public Sub Run()
        Try
            Stream = Client.GetStream()
            Do
                Dim msg = Tds.ReadMessage(Stream)
                If msg Is Nothing Then Exit Do
                Select Case msg.PacketType
                    Case Tds.TypePrelogin : Prelogin()
                    Case Tds.TypeLogin7
                        If Not DoLogin(msg.Data) Then Exit Do
                    Case Tds.TypeBatch, Tds.TypeRpc, Tds.TypeTransaction
                        If (msg.Status And &H18) <> 0 Then ResetSession((msg.Status And &H8) <> 0)
                        Dim w As New TdsWriter
                        Dim r As New TdsReader(msg.Data)
                        r.AllHeaders()
                        If msg.PacketType = Tds.TypeBatch Then
                            RunBatch(r.UniChars((msg.Data.Length - r.Pos) \ 2), Nothing, w, False)
                        ElseIf msg.PacketType = Tds.TypeRpc Then
                            RunRpc(r, w)
                        Else
                            TransactionRequest(r, w)
                        End If
                        Send(w)
                    Case Tds.TypeAttention
                        Dim w As New TdsWriter
                        w.Done(&HFD, &H20, 0, 0)
                        Send(w)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("session error: " & ex.ToString)
        Finally
            SyncLock Srv.Lock
                Srv.Sessions.Remove(Me)
            End SyncLock
            If Conn IsNot Nothing Then Conn.Dispose()
            Client.Close()
        End Try
    End Sub

    Private Sub Send(w As TdsWriter)
        Tds.SendMessage(Stream, Tds.TypeReply, w.Buf.ToArray, PacketSize)
    End Sub

    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (2 = not supported, so no TLS), INSTOPT, MARS
        Dim w As New TdsWriter
        Dim lens = New Integer() {6, 1, 1, 1}
        Dim off = 4 * 5 + 1
        For k = 0 To 3
            w.U8(New Byte() {0, 1, 2, 4}(k)) : w.U8(off >> 8) : w.U8(off And 255) : w.U8(0) : w.U8(lens(k))
            off += lens(k)
        Next
        w.U8(&HFF)
        w.Raw(New Byte() {11, 0, 8, &H34, 0, 0})
        w.U8(2) : w.U8(0) : w.U8(0)
        Send(w)
    End Sub

    Private Function DoLogin(d As Byte()) As Boolean
        Dim str = Function(pos As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, pos), BitConverter.ToUInt16(d, pos + 2) * 2)
        PacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(d, 8)))
        Dim user = str(40)
        Dim pwBytes = New Byte(BitConverter.ToUInt16(d, 46) * 2 - 1) {}
        Array.Copy(d, BitConverter.ToUInt16(d, 44), pwBytes, 0, pwBytes.Length)
        For k = 0 To pwBytes.Length - 1
            Dim b = pwBytes(k) Xor &HA5
            pwBytes(k) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim password = Encoding.Unicode.GetString(pwBytes)
        Dim db = str(68)
        If db = "" Then db = "master"
        Dim w As New TdsWriter
        Dim ok = Srv.CheckLogin(user, password)
        If ok AndAlso Srv.DatabaseFile(db) Is Nothing Then
            w.Message(True, 4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.", Environment.MachineName)
            ok = False
        End If
        If Not ok Then
            w.Message(True, 18456, 14, "Login failed for user '" & user & "'.", Environment.MachineName)
            w.Done(&HFD, 2, 0, 0)
            Tds.SendMessage(Stream, Tds.TypeReply, w.Buf.ToArray, 4096)
            Return False
        End If
        Login = user
        OpenDatabase(db)
        InitialDatabase = Database
        SyncLock Srv.Lock
            Srv.Sessions.Add(Me)
        End SyncLock
        w.EnvChange(1, Database, "master")
        w.Message(False, 5701, 0, "Changed database context to '" & Database & "'.", Environment.MachineName)
        w.EnvChangeBytes(7, Tds.Collation, New Byte() {})
        w.EnvChange(2, "us_english", "")
        w.LoginAck()
        w.EnvChange(4, PacketSize.ToString, "4096")
        w.Done(&HFD, 0, 0, 0)
        Tds.SendMessage(Stream, Tds.TypeReply, w.Buf.ToArray, 4096)
        Return True
    End Function

    ''' <summary>A pooled connection handed out again: back to the login's database, no transaction.</summary>
    Private Sub ResetSession(rollback As Boolean)
        If TranDescriptor <> 0 AndAlso rollback Then
            Try
                NonQuery("ROLLBACK")
            Catch
            End Try
            TranDescriptor = 0
        End If
        ' A reset here only rolls back the transaction and returns to the login's database,
        ' whereas SQL Server's connection reset also clears SET options, temporary tables and
        ' other session state.
        If Not String.Equals(Database, InitialDatabase, StringComparison.OrdinalIgnoreCase) AndAlso Srv.DatabaseFile(InitialDatabase) IsNot Nothing Then OpenDatabase(InitialDatabase)
    End Sub

    Public Sub OpenDatabase(name As String)
        Dim file = Srv.DatabaseFile(name)
        If file Is Nothing Then Throw New TdsException(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
        If Not IO.File.Exists(file) Then Throw New TdsException(5120, "Unable to open the physical file """ & file & """.")
        Dim c As New SqliteConnection("Data Source=" & file & ";Version=3")
        c.Open()
        If Conn IsNot Nothing Then Conn.Dispose()
        Conn = c
        Database = Srv.CanonicalName(name)
        ' A blocked statement fails after 15 seconds here, whereas SQL Server by default waits
        ' without limit (LOCK_TIMEOUT -1).
        NonQuery("PRAGMA busy_timeout=15000")
        NonQuery("PRAGMA foreign_keys=ON")
    End Sub

    ''' <summary>A command of this server's own, its values given in turn as @p0, @p1 ...</summary>
    Private Function NewCommand(sql As String, p As Object()) As SqliteCommand
        Dim cmd = Conn.CreateCommand
        cmd.CommandText = sql
        For k = 0 To p.Length - 1
            cmd.Parameters.Add(New SqliteParameter("@p" & k, p(k)))
        Next
        Return cmd
    End Function

    Public Function NonQuery(sql As String, ParamArray p As Object()) As Integer
        Using cmd = NewCommand(sql, p)
            Return cmd.ExecuteNonQuery
        End Using
    End Function

    Public Function Scalar(sql As String, ParamArray p As Object()) As Object
        Using cmd = NewCommand(sql, p)
            Return cmd.ExecuteScalar
        End Using
    End Function

    ''' <summary>One column of a query's rows, as text.</summary>
    Public Function Strings(sql As String, col As Integer, ParamArray p As Object()) As List(Of String)
        Dim l As New List(Of String)
        Using cmd = NewCommand(sql, p), rd = cmd.ExecuteReader
            While rd.Read : l.Add(rd.GetString(col)) : End While
        End Using
        Return l
    End Function

    ' ------------------------------------------------------------------ requests

    Private Sub RunRpc(r As TdsReader, w As TdsWriter)
        While Not r.AtEnd
            Dim nameLen = r.U16()
            Dim name As String
            If nameLen = &HFFFF Then
                Dim id = r.U16()
                name = If(id = 10, "sp_executesql", "procid" & id)
            Else
                name = r.UniChars(nameLen)
            End If
            ' The RPC option flags are read and ignored, whereas SQL Server honours them, for
            ' example by leaving out column metadata when asked.
            r.U16()
            Dim names As New List(Of String)
            Dim values As New List(Of Object)
            Dim bad As Exception = Nothing
            While Not r.AtEnd AndAlso r.Data(r.Pos) <> &H80 AndAlso r.Data(r.Pos) <> &HFF
                names.Add(r.BVarChar().ToLowerInvariant)
                ' The parameter status byte is skipped, so output parameters get no value back,
                ' unlike SQL Server, which returns them in RETURNVALUE tokens.
                r.U8()
                Try
                    values.Add(r.TypedValue())
                Catch ex As TdsException
                    bad = ex : r.Pos = r.Data.Length
                End Try
            End While
            If Not r.AtEnd Then r.U8()
            If bad IsNot Nothing Then
                ErrorOut(w, bad) : w.Done(&HFE, 2, 0, 0)
                Continue While
            End If
            Dim ok As Boolean
            If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim prm As New Dictionary(Of String, Object)
                For k = 2 To names.Count - 1
                    prm(names(k)) = values(k)
                Next
                ok = RunBatch(CStr(values(0)), prm, w, True)
            Else
                Dim args As New List(Of KeyValuePair(Of String, Object))
                For k = 0 To names.Count - 1
                    args.Add(New KeyValuePair(Of String, Object)(names(k), values(k)))
                Next
                ok = True
                Try
                    RunProcedure(name, args, w)
                Catch ex As Exception
                    ErrorOut(w, ex) : ok = False
                End Try
            End If
            w.ReturnStatus(If(ok, 0, -6))
            w.Done(&HFE, If(ok, 0, 2), &HE0, 0)
        End While
    End Sub

    ''' <summary>Runs the statements of a batch (or of sp_executesql). Returns False after an error,
    ''' which ends the batch.</summary>
    Private Function RunBatch(sql As String, prm As Dictionary(Of String, Object), w As TdsWriter, inProc As Boolean) As Boolean
        Dim doneToken = If(inProc, &HFF, &HFD)
        Dim statements As List(Of List(Of Tok))
        Try
            statements = SqlText.SplitStatements(SqlText.Tokenize(sql))
        Catch ex As Exception
            ErrorOut(w, ex)
            If Not inProc Then w.Done(&HFD, 2, 0, 0)
            Return False
        End Try
        If prm Is Nothing Then prm = New Dictionary(Of String, Object)
        For Each st In statements
            Try
                Dim o = ExecStatement(st, prm, w)
                w.Done(doneToken, If(o.HasCount, &H11, &H1), o.CurCmd, o.Count)
            Catch ex As Exception
                ErrorOut(w, ex)
                w.Done(doneToken, &H2, 0, 0)
                If Not inProc Then w.Done(&HFD, 2, 0, 0)
                ' Any statement error ends the batch here, whereas SQL Server by default goes on
                ' with the next statement after statement-level errors such as a duplicate key.
                Return False
            End Try
        Next
        If Not inProc Then w.Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Private Sub TransactionRequest(r As TdsReader, w As TdsWriter)
        ' Only begin, commit and rollback requests are handled, and their isolation level, name
        ' and flags are not read, whereas SQL Server also serves other requests such as save
        ' points and distributed transactions.
        Dim kind = r.U16()
        Try
            Select Case kind
                Case 5 : BeginTran(w)
                Case 7 : EndTran(w, True)
                Case 8 : EndTran(w, False)
                Case Else : Throw New TdsException(3902, "This transaction manager request is not supported.")
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            ErrorOut(w, ex)
            w.Done(&HFD, 2, 0, 0)
        End Try
    End Sub

    Private Sub BeginTran(w As TdsWriter)
        If TranDescriptor <> 0 Then Return
        NonQuery("BEGIN")
        NextDescriptor += 1
        TranDescriptor = NextDescriptor
        w.EnvChangeBytes(8, BitConverter.GetBytes(TranDescriptor), New Byte() {})
    End Sub

    Private Sub EndTran(w As TdsWriter, commit As Boolean)
        If TranDescriptor = 0 Then
            ' Committing with no open transaction succeeds silently here, whereas SQL Server
            ' answers such a COMMIT with error 3902.
            If commit Then Return
            Throw New TdsException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        End If
        Try
            NonQuery(If(commit, "COMMIT", "ROLLBACK"))
        Finally
            w.EnvChangeBytes(If(commit, 9, 10), New Byte() {}, BitConverter.GetBytes(TranDescriptor))
            TranDescriptor = 0
        End Try
    End Sub

    ''' <summary>Writes an ERROR token with SQL Server's number for the failure.</summary>
    Private Sub ErrorOut(w As TdsWriter, ex As Exception)
        Dim t = TryCast(ex, TdsException)
        If t Is Nothing AndAlso Not TypeOf ex Is SqliteException Then Console.WriteLine("error: " & ex.ToString)
        If t Is Nothing Then t = MapError(ex)
        w.Message(True, t.Number, t.Severity, t.Message, Environment.MachineName)
    End Sub

    ''' <summary>SQL Server's number for SQLite's failure: 208, 2601, 2627, 547 and 8152.</summary>
    Private Function MapError(ex As Exception) As TdsException
        Dim m = ex.Message
        Dim after = Function(p As String) If(m.IndexOf(p) >= 0, m.Substring(m.IndexOf(p) + p.Length).Split(vbCr(0), vbLf(0))(0).Trim, "")
        If m.Contains("no such table:") Then Return New TdsException(208, "Invalid object name '" & after("no such table:") & "'.")
        If m.Contains("UNIQUE constraint failed:") Then
            Dim cols = after("UNIQUE constraint failed:")
            Dim table = cols.Split("."c)(0)
            Dim key = UniqueKeyName(table, cols.Split(","c).Select(Function(x) x.Trim.Substring(x.Trim.IndexOf("."c) + 1)).ToList)
            If key(1) = "index" Then Return New TdsException(2601, "Cannot insert duplicate key row in object 'dbo." & table & "' with unique index '" & key(0) & "'.", 14)
            Return New TdsException(2627, "Violation of PRIMARY KEY constraint '" & key(0) & "'. Cannot insert duplicate key in object 'dbo." & table & "'.", 14)
        End If
        If m.Contains("FOREIGN KEY constraint failed") Then Return New TdsException(547, "The statement conflicted with a FOREIGN KEY or REFERENCE constraint in database """ & Database & """.")
        If m.Contains("CHECK constraint failed: " & ColumnDef.LengthCheck) Then Return New TdsException(8152, "String or binary data would be truncated.")
        If m.Contains("CHECK constraint failed:") Then Return New TdsException(547, "The statement conflicted with the CHECK constraint """ & after("CHECK constraint failed:") & """ in database """ & Database & """.")
        ' Any other SQLite failure is reported as number 50000 with the last line of SQLite's
        ' message, where SQL Server would give a specific error number of its own.
        Return New TdsException(50000, m.Substring(m.LastIndexOf(vbLf) + 1).Trim)
    End Function

    ''' <summary>The name and kind (PK or index) of the unique key over these columns.</summary>
    Private Function UniqueKeyName(table As String, cols As List(Of String)) As String()
        For Each n In Strings("SELECT name FROM sqlite_master WHERE type = 'index' AND sql LIKE 'CREATE UNIQUE%' AND tbl_name = @p0", 0, table)
            Dim ic = Strings("PRAGMA index_info(" & QuoteId(n) & ")", 2)
            If ic.Count = cols.Count AndAlso ic.All(Function(x) cols.Contains(x, StringComparer.OrdinalIgnoreCase)) Then Return {n, "index"}
        Next
        Dim pk = LoadTable(table).Columns.FirstOrDefault(Function(c) c.PkName IsNot Nothing AndAlso cols.Count = 1 AndAlso String.Equals(c.Name, cols(0), StringComparison.OrdinalIgnoreCase))
        Return {If(pk Is Nothing, "PK__" & table, pk.PkName), "PK"}
    End Function
End Class
