' Stands in for Microsoft SQL Server: runs one T-SQL statement on the session's SQLite database -
' queries and changes, CREATE/ALTER/DROP, USE, transactions, IF, EXEC - and sends its results.

Imports Mono.Data.Sqlite

Public Class Outcome
    Public CurCmd As Integer
    Public Count As Long
    Public HasCount As Boolean
    Sub New(Optional cmd As Integer = 0, Optional n As Long = -1)
        CurCmd = cmd : Count = Math.Max(n, 0) : HasCount = n >= 0
    End Sub
End Class

Partial Public Class Session
    Private Const CmdSelect = &HC1, CmdInsert = &HC3, CmdDelete = &HC4, CmdUpdate = &HC5

    Private Function NewTranslator() As Translator
        Dim tr As New Translator
        tr.DatabaseName = Database : tr.LoginName = Login
        Return tr
    End Function

    Private Function ExecStatement(st As List(Of Tok), prm As Dictionary(Of String, Object), w As TdsWriter) As Outcome
        Dim f = st(0)
        Dim w2 = If(st.Count > 1, st(1), Nothing)
        Select Case f.Upper
            Case "SELECT", "WITH", "(" : Return Query(st, prm, w)
            Case "INSERT", "UPDATE", "DELETE" : Return Change(st, prm)
            Case "USE"
                Dim target = st(1).Text
                If TranDescriptor <> 0 Then Throw New TdsException(3906, "USE cannot change the database inside a transaction on this server.")
                Dim old = Database
                OpenDatabase(target)
                w.EnvChange(1, Database, old)
                w.Message(False, 5701, 0, "Changed database context to '" & Database & "'.", Environment.MachineName)
                Return New Outcome
            Case "CREATE"
                Dim k = 1
                While k < st.Count AndAlso (st(k).Is_("UNIQUE") OrElse st(k).Is_("CLUSTERED") OrElse st(k).Is_("NONCLUSTERED")) : k += 1 : End While
                Select Case st(k).Upper
                    Case "TABLE" : CreateTable(st) : Return New Outcome
                    Case "DATABASE" : CreateDatabase(st, prm) : Return New Outcome
                    Case "INDEX" : CreateIndex(st, k) : Return New Outcome
                    Case "VIEW"
                        Dim asAt = st.FindIndex(Function(t) t.Is_("AS"))
                        Dim nameToks = st.Skip(2).Take(asAt - 2).Where(Function(t) t.IsName).ToList
                        NonQuery("CREATE VIEW " & QuoteId(nameToks.Last.Text) & " AS " & NewTranslator().Translate(st, asAt + 1, st.Count - 1))
                        Return New Outcome
                    Case "SCHEMA", "LOGIN", "USER", "ROLE", "STATISTICS" : Return New Outcome
                End Select
                Throw New TdsException(343, "CREATE " & st(k).Text & " is not supported by this server.", 15)
            Case "ALTER"
                If w2 IsNot Nothing AndAlso w2.Is_("TABLE") Then AlterTable(st, prm) : Return New Outcome
                If w2 IsNot Nothing AndAlso (w2.Is_("DATABASE") OrElse w2.Is_("LOGIN") OrElse w2.Is_("AUTHORIZATION")) Then Return New Outcome
                Throw New TdsException(343, "ALTER " & If(w2 Is Nothing, "", w2.Text) & " is not supported by this server.", 15)
            Case "DROP" : Drop(st, prm) : Return New Outcome
            Case "TRUNCATE"
                Dim nameToks = st.Skip(2).Where(Function(t) t.IsName).ToList
                NonQuery("DELETE FROM " & QuoteId(nameToks.Last.Text))
                If CLng(Scalar("SELECT COUNT(*) FROM sqlite_master WHERE name = 'sqlite_sequence'")) > 0 Then NonQuery("DELETE FROM sqlite_sequence WHERE name = @p0", nameToks.Last.Text)
                Return New Outcome
            Case "SET"
                If w2 IsNot Nothing AndAlso w2.Is_("NOCOUNT") Then NoCount = st(2).Is_("ON")
                If w2 IsNot Nothing AndAlso w2.Is_("IDENTITY_INSERT") Then
                    Dim tname = st(st.Count - 2).Text
                    If st.Last.Is_("ON") Then IdentityInsert.Add(tname) Else IdentityInsert.Remove(tname)
                End If
                If w2 IsNot Nothing AndAlso w2.Kind = TokKind.Var Then Throw New TdsException(137, "Variables (" & w2.Text & ") are not supported by this server.", 15)
                Return New Outcome
            Case "PRINT", "GRANT", "DENY", "REVOKE", "DBCC", "CHECKPOINT" : Return New Outcome
            Case "BEGIN"
                If w2 IsNot Nothing AndAlso (w2.Is_("TRAN") OrElse w2.Is_("TRANSACTION")) Then BeginTran(w) : Return New Outcome
                Throw New TdsException(156, "BEGIN ... END blocks are not supported by this server.", 15)
            Case "COMMIT" : EndTran(w, True) : Return New Outcome
            Case "ROLLBACK" : EndTran(w, False) : Return New Outcome
            Case "IF" : Return IfStatement(st, prm, w)
            Case "DECLARE" : Throw New TdsException(137, "DECLARE is not supported by this server.", 15)
            Case "BACKUP" : Backup(st, prm) : Return New Outcome
            Case "RESTORE" : Restore(st, prm, w) : Return New Outcome
            Case "EXEC", "EXECUTE"
                Return ExecProcedure(st, 1, prm, w)
        End Select
        If f.Kind = TokKind.Word OrElse f.Kind = TokKind.Quoted Then Return ExecProcedure(st, 0, prm, w)
        Throw New TdsException(102, "Incorrect syntax near '" & f.Text & "'.", 15)
    End Function

    ' ------------------------------------------------------------------ queries and changes

    Private Function Command(sql As String, prm As Dictionary(Of String, Object)) As SqliteCommand
        Dim cmd = Conn.CreateCommand
        cmd.CommandText = sql
        For Each kv In prm
            If sql.IndexOf(kv.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then
                cmd.Parameters.Add(New SqliteParameter(kv.Key, SqliteValue(kv.Value)))
            End If
        Next
        Return cmd
    End Function

    ''' <summary>How a .NET value from the client is stored in SQLite.</summary>
    Public Shared Function SqliteValue(v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Guid Then Return v.ToString.ToUpperInvariant
        Return v
    End Function

    ''' <summary>Variables are matched without regard to case, as T-SQL does.</summary>
    Private Function Lowered(tr As Translator, st As List(Of Tok), Optional from As Integer = 0, Optional [to] As Integer = -1) As String
        For Each t In st
            If t.Kind = TokKind.Var AndAlso Not t.Text.StartsWith("@@") Then t.Text = t.Text.ToLowerInvariant
        Next
        Dim sql = tr.Translate(st, from, If([to] < 0, st.Count - 1, [to]))
        FillSystemViews(tr.SystemViews)
        Return sql
    End Function

    Private Function Query(st As List(Of Tok), prm As Dictionary(Of String, Object), w As TdsWriter) As Outcome
        Dim tr = NewTranslator()
        Dim sql = Lowered(tr, st)
        Using cmd = Command(sql, prm)
            Using rd = cmd.ExecuteReader
                Dim n = SendRows(rd, w)
                Return New Outcome(CmdSelect, n)
            End Using
        End Using
    End Function

    ''' <summary>Sends a reader's rows: the column types from the declared types where every value
    ''' fits them, else from the values themselves.</summary>
    Public Function SendRows(rd As SqliteDataReader, w As TdsWriter) As Long
        Dim n = rd.FieldCount
        Dim rows As New List(Of Object())
        While rd.Read
            Dim vals(n - 1) As Object
            For i = 0 To n - 1
                Try
                    vals(i) = rd.GetValue(i)
                Catch
                    vals(i) = rd.GetString(i)
                End Try
            Next
            rows.Add(vals)
        End While
        Dim cols As New List(Of TdsColumn)
        For i = 0 To n - 1
            Dim decl As String = ""
            Try
                decl = rd.GetDataTypeName(i)
            Catch
            End Try
            Dim name = rd.GetName(i)
            If name.Contains("(") OrElse name.Contains(" ") Then name = ""
            cols.Add(ColumnType(name, decl, rows, i))
        Next
        SendResult(w, cols, rows)
        Return rows.Count
    End Function

    Public Sub SendResult(w As TdsWriter, cols As List(Of TdsColumn), rows As List(Of Object()))
        w.ColMetadata(cols)
        For Each r In rows
            w.Row(cols, r)
        Next
    End Sub

    Private Shared Function ColumnType(name As String, decl As String, rows As List(Of Object()), i As Integer) As TdsColumn
        Dim c As New TdsColumn With {.Name = name}
        Dim u = If(decl, "").ToUpperInvariant
        Dim baseName = If(u.IndexOf("("c) >= 0, u.Substring(0, u.IndexOf("("c)), u).Trim
        Dim want As String = Nothing
        Select Case baseName
            Case "INT", "INTEGER" : want = "int"
            Case "BIGINT" : want = "bigint"
            Case "SMALLINT" : want = "smallint"
            Case "TINYINT" : want = "tinyint"
            Case "BIT" : want = "bit"
            Case "FLOAT", "REAL", "DOUBLE" : want = "float"
            Case "DECIMAL", "NUMERIC", "MONEY", "SMALLMONEY"
                want = "decimal"
                c.Scale = If(baseName.Contains("MONEY"), 4, 0)
                If u.Contains(",") Then c.Scale = CInt(u.Substring(u.IndexOf(","c) + 1).TrimEnd(")"c).Trim)
            Case "DATETIME", "SMALLDATETIME", "DATE", "DATETIME2" : want = "datetime"
            Case "UNIQUEIDENTIFIER" : want = "uniqueidentifier"
            Case "CHAR", "VARCHAR", "NCHAR", "NVARCHAR", "TEXT", "NTEXT", "XML", "SYSNAME" : want = "nvarchar"
            Case "BINARY", "VARBINARY", "IMAGE", "BLOB" : want = "varbinary"
        End Select
        If want IsNot Nothing AndAlso Not AllFit(rows, i, Function(v) Convert_(want, v, c.Scale) IsNot Nothing) Then want = Nothing
        If want = "int" AndAlso Not AllFit(rows, i, Function(v) CLng(Convert_(want, v, 0)) >= Integer.MinValue AndAlso CLng(Convert_(want, v, 0)) <= Integer.MaxValue) Then want = "bigint"
        If want Is Nothing Then
            Dim vals = rows.Select(Function(r) r(i)).Where(Function(v) Not (TypeOf v Is DBNull)).ToList
            If vals.Count = 0 Then
                want = "int"
            ElseIf vals.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte) Then
                want = If(vals.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), "int", "bigint")
            ElseIf vals.All(Function(v) TypeOf v Is Boolean) Then
                want = "bit"
            ElseIf vals.All(Function(v) TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                want = "float"
            ElseIf vals.All(Function(v) TypeOf v Is Decimal OrElse TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Double) Then
                want = "decimal" : c.Scale = 4
            ElseIf vals.All(Function(v) TypeOf v Is DateTime) Then
                want = "datetime"
            ElseIf vals.All(Function(v) TypeOf v Is Guid) Then
                want = "uniqueidentifier"
            ElseIf vals.All(Function(v) TypeOf v Is Byte()) Then
                want = "varbinary"
            Else
                want = "nvarchar"
            End If
        End If
        c.SqlType = want
        For Each r In rows
            r(i) = Convert_(want, r(i), c.Scale)
            If (want = "nvarchar" AndAlso TypeOf r(i) Is String AndAlso CStr(r(i)).Length > 4000) OrElse (want = "varbinary" AndAlso TypeOf r(i) Is Byte() AndAlso CType(r(i), Byte()).Length > 8000) Then c.Long = True
        Next
        Return c
    End Function

    Private Shared Function AllFit(rows As List(Of Object()), i As Integer, f As Func(Of Object, Boolean)) As Boolean
        Try
            For Each r In rows
                If TypeOf r(i) Is DBNull Then Continue For
                If Not f(r(i)) Then Return False
            Next
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>A value in the form of a result type; throws if it has no such form.</summary>
    Private Shared Function Convert_(t As String, v As Object, scale As Integer) As Object
        If TypeOf v Is DBNull OrElse v Is Nothing Then Return DBNull.Value
        Select Case t
            Case "int", "bigint", "smallint", "tinyint"
                If TypeOf v Is String Then Return Long.Parse(CStr(v).Trim, Inv)
                If TypeOf v Is Double OrElse TypeOf v Is Decimal Then
                    If Convert.ToDouble(v) <> Math.Floor(Convert.ToDouble(v)) Then Throw New InvalidCastException
                End If
                Return Convert.ToInt64(v)
            Case "bit"
                If TypeOf v Is String Then
                    Dim s = CStr(v).Trim.ToLowerInvariant
                    If s = "true" OrElse s = "1" Then Return True
                    If s = "false" OrElse s = "0" Then Return False
                    Throw New InvalidCastException
                End If
                Return Convert.ToDouble(v) <> 0
            Case "float" : Return Convert.ToDouble(v, Inv)
            Case "decimal"
                Dim d = Convert.ToDecimal(v, Inv)
                Return d
            Case "datetime"
                If TypeOf v Is DateTime Then Return v
                Return DateTime.Parse(CStr(v), Inv)
            Case "uniqueidentifier"
                If TypeOf v Is Guid Then Return v
                If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte()))
                Return New Guid(CStr(v))
            Case "varbinary"
                If TypeOf v Is Byte() Then Return v
                Throw New InvalidCastException
            Case Else
                If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
                If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
                If TypeOf v Is Decimal Then Return CDec(v).ToString(Inv)
                If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
                If TypeOf v Is Byte() Then Return BitConverter.ToString(CType(v, Byte())).Replace("-", "")
                If TypeOf v Is Guid Then Return v.ToString.ToUpperInvariant
                Return Convert.ToString(v, Inv)
        End Select
    End Function

    ''' <summary>INSERT, UPDATE and DELETE. An INSERT without a column list leaves out the IDENTITY
    ''' column, as SQL Server does; an explicit IDENTITY value needs IDENTITY_INSERT.</summary>
    Private Function Change(st As List(Of Tok), prm As Dictionary(Of String, Object)) As Outcome
        Dim st2 = New List(Of Tok)(st)
        Dim cmdCode = If(st(0).Is_("INSERT"), CmdInsert, If(st(0).Is_("UPDATE"), CmdUpdate, CmdDelete))
        If cmdCode = CmdInsert Then
            If Not st2(1).Is_("INTO") Then st2.Insert(1, New Tok(TokKind.Word, "INTO"))
            Dim k = 2
            While k + 1 < st2.Count AndAlso st2(k + 1).Kind = TokKind.Dot : k += 2 : End While
            Dim table = st2(k).Text
            Dim d = LoadTable(table)
            If d Is Nothing Then Throw New TdsException(208, "Invalid object name '" & table & "'.")
            Dim idc = d.Columns.FirstOrDefault(Function(c) c.Identity)
            If idc IsNot Nothing Then
                If k + 1 < st2.Count AndAlso st2(k + 1).Kind = TokKind.LParen Then
                    Dim e = SqlText.MatchParen(st2, k + 1)
                    If st2.Skip(k + 2).Take(e - k - 2).Any(Function(t) t.IsName AndAlso String.Equals(t.Text, idc.Name, StringComparison.OrdinalIgnoreCase)) AndAlso Not IdentityInsert.Contains(table) Then
                        Throw New TdsException(544, "Cannot insert explicit value for identity column in table '" & table & "' when IDENTITY_INSERT is set to OFF.")
                    End If
                ElseIf k + 1 < st2.Count AndAlso Not st2(k + 1).Is_("DEFAULT") Then
                    Dim list As New List(Of Tok) From {New Tok(TokKind.LParen, "(")}
                    For Each c In d.Columns.Where(Function(x) Not x.Identity)
                        If list.Count > 1 Then list.Add(New Tok(TokKind.Comma, ","))
                        list.Add(New Tok(TokKind.Quoted, c.Name))
                    Next
                    list.Add(New Tok(TokKind.RParen, ")"))
                    st2.InsertRange(k + 1, list)
                End If
            End If
        ElseIf cmdCode = CmdDelete AndAlso Not st2(1).Is_("FROM") Then
            st2.Insert(1, New Tok(TokKind.Word, "FROM"))
        End If
        Dim sql = Lowered(NewTranslator(), st2)
        Using cmd = Command(sql, prm)
            Return New Outcome(cmdCode, cmd.ExecuteNonQuery)
        End Using
    End Function

    ''' <summary>IF [NOT] EXISTS (...) / IF condition, then one statement.</summary>
    Private Function IfStatement(st As List(Of Tok), prm As Dictionary(Of String, Object), w As TdsWriter) As Outcome
        Dim depth = 0
        Dim bodyAt = -1
        For k = 1 To st.Count - 1
            If st(k).Kind = TokKind.LParen Then depth += 1
            If st(k).Kind = TokKind.RParen Then depth -= 1
            If depth = 0 AndAlso k > 1 AndAlso st(k).Kind = TokKind.Word AndAlso {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "EXEC", "EXECUTE", "IF", "PRINT", "SET", "BEGIN", "USE", "TRUNCATE"}.Contains(st(k).Upper) Then bodyAt = k : Exit For
        Next
        If bodyAt < 0 Then Throw New TdsException(102, "Incorrect syntax near 'IF'.", 15)
        ' the ELSE that belongs to this IF: outside brackets, BEGIN ... END and CASE ... END
        Dim elseAt = st.Count
        Dim block = 0, cases = 0
        depth = 0
        For k = bodyAt To st.Count - 1
            If st(k).Kind = TokKind.LParen Then depth += 1
            If st(k).Kind = TokKind.RParen Then depth -= 1
            SqlText.CountBlocks(st, k, block, cases)
            If st(k).Is_("ELSE") AndAlso depth = 0 AndAlso block = 0 AndAlso cases = 0 Then elseAt = k : Exit For
        Next
        Dim cond = Lowered(NewTranslator(), st, 1, bodyAt - 1)
        Dim yes As Boolean
        Using cmd = Command("SELECT CASE WHEN " & cond & " THEN 1 ELSE 0 END", prm)
            yes = CLng(cmd.ExecuteScalar) = 1
        End Using
        Dim body = If(yes, st.Skip(bodyAt).Take(elseAt - bodyAt).ToList, st.Skip(elseAt + 1).ToList)
        If body.Count = 0 Then Return New Outcome
        If Not (body(0).Is_("BEGIN") AndAlso body.Last.Is_("END")) Then Return ExecStatement(body, prm, w)
        ' BEGIN ... END: each statement in turn
        Dim o As New Outcome
        Dim inner = SqlText.SplitStatements(body.Skip(1).Take(body.Count - 2).ToList)
        For n = 0 To inner.Count - 1
            If n > 0 Then w.Done(&HFF, If(o.HasCount AndAlso Not NoCount, &H11, &H1), o.CurCmd, o.Count)
            o = ExecStatement(inner(n), prm, w)
        Next
        Return o
    End Function

    ' ------------------------------------------------------------------ tables

    Public Function LoadTable(name As String) As TableDef
        Dim sql = Scalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", name)
        If sql Is Nothing OrElse TypeOf sql Is DBNull Then Return Nothing
        Try
            Return TableDef.Parse(SqlText.Tokenize(CStr(sql)), NewTranslator())
        Catch ex As TdsException
            ' a table written in SQLite words this reader does not know (say, by the sqlite3 tool)
            Dim d As New TableDef With {.Name = name}
            Using cmd = Conn.CreateCommand
                cmd.CommandText = "PRAGMA table_info(" & QuoteId(name) & ")"
                Using rd = cmd.ExecuteReader
                    While rd.Read
                        d.Columns.Add(New ColumnDef With {.Name = rd.GetString(1), .TypeName = rd.GetString(2), .NotNull = rd.GetInt64(3) <> 0, .IsPk = rd.GetInt64(5) <> 0})
                    End While
                End Using
            End Using
            Return d
        End Try
    End Function

    Private Function TableNames(Optional type As String = "table") As List(Of String)
        Return Strings("SELECT name FROM main.sqlite_master WHERE type = @p0 AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name", 0, type)
    End Function

    Private Sub CreateTable(st As List(Of Tok))
        Dim d = TableDef.Parse(st, NewTranslator())
        If LoadTable(d.Name) IsNot Nothing OrElse TableNames("view").Contains(d.Name, StringComparer.OrdinalIgnoreCase) Then
            Throw New TdsException(2714, "There is already an object named '" & d.Name & "' in the database.")
        End If
        NonQuery(d.ToSql())
        Dim idc = d.Columns.FirstOrDefault(Function(c) c.Identity)
        If idc IsNot Nothing AndAlso idc.Seed <> 1 Then
            NonQuery("INSERT INTO sqlite_sequence (name, seq) VALUES (@p0, @p1)", d.Name, idc.Seed - 1)
        End If
    End Sub

    Private Sub CreateIndex(st As List(Of Tok), k As Integer)
        Dim unique = st.Take(k).Any(Function(t) t.Is_("UNIQUE"))
        Dim name = st(k + 1).Text
        Dim onAt = st.FindIndex(k, Function(t) t.Is_("ON"))
        Dim lp = st.FindIndex(onAt, Function(t) t.Kind = TokKind.LParen)
        Dim table = st.Skip(onAt + 1).Take(lp - onAt - 1).Where(Function(t) t.IsName).Last.Text
        Dim e = SqlText.MatchParen(st, lp)
        Dim cols = NewTranslator().Translate(st, lp + 1, e - 1)
        NonQuery("CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & QuoteId(name) & " ON " & QuoteId(table) & " (" & cols & ")")
    End Sub

    Private Sub Drop(st As List(Of Tok), prm As Dictionary(Of String, Object))
        Dim what = st(1).Upper
        Dim k = 2
        Dim ifExists = False
        If k + 1 < st.Count AndAlso st(k).Is_("IF") AndAlso st(k + 1).Is_("EXISTS") Then ifExists = True : k += 2
        Select Case what
            Case "TABLE", "VIEW"
                For Each part In SqlText.SplitCommas(st, k, st.Count - 1)
                    Dim name = part.Where(Function(t) t.IsName).Last.Text
                    Dim exists = TableNames(If(what = "TABLE", "table", "view")).Contains(name, StringComparer.OrdinalIgnoreCase)
                    If Not exists Then
                        If ifExists Then Continue For
                        Throw New TdsException(3701, "Cannot drop the " & what.ToLower & " '" & name & "', because it does not exist or you do not have permission.", 11)
                    End If
                    NonQuery("DROP " & what & " " & QuoteId(name))
                Next
            Case "INDEX"
                Dim parts = st.Skip(k).Where(Function(t) t.IsName).ToList
                Dim name = If(st.Any(Function(t) t.Is_("ON")), parts(0).Text, parts.Last.Text)
                NonQuery("DROP INDEX " & If(ifExists, "IF EXISTS ", "") & QuoteId(name))
            Case "DATABASE" : DropDatabase(ValueOf(st(k), prm), ifExists)
            Case "CONSTRAINT", "STATISTICS", "LOGIN", "USER", "SCHEMA"
            Case Else
                Throw New TdsException(343, "DROP " & what & " is not supported by this server.", 15)
        End Select
    End Sub

    ''' <summary>ALTER TABLE t ADD ... | DROP COLUMN ... | DROP CONSTRAINT ... | ALTER COLUMN ... |
    ''' [NO]CHECK CONSTRAINT ...</summary>
    Private Sub AlterTable(st As List(Of Tok), prm As Dictionary(Of String, Object))
        Dim k = 2
        While k + 1 < st.Count AndAlso st(k + 1).Kind = TokKind.Dot : k += 2 : End While
        Dim table = st(k).Text
        Dim d = LoadTable(table)
        If d Is Nothing Then Throw New TdsException(4902, "Cannot find the object """ & table & """ because it does not exist or you do not have permissions.")
        table = d.Name
        k += 1
        If st(k).Is_("WITH") Then k += 2
        Dim tr = NewTranslator()
        Dim action = st(k).Upper
        If action = "CHECK" OrElse action = "NOCHECK" Then Return
        If action = "ADD" Then
            For Each item In SqlText.SplitCommas(st, k + 1, st.Count - 1)
                Dim f = item(0)
                If f.Is_("CONSTRAINT") OrElse f.Is_("PRIMARY") OrElse f.Is_("UNIQUE") OrElse f.Is_("FOREIGN") OrElse f.Is_("CHECK") Then
                    Dim kindAt = If(f.Is_("CONSTRAINT"), 2, 0)
                    If item(kindAt).Is_("DEFAULT") Then
                        ' ADD CONSTRAINT name DEFAULT value FOR column
                        Dim forAt = item.FindLastIndex(Function(t) t.Is_("FOR"))
                        Dim col = d.Column(item(forAt + 1).Text)
                        If col Is Nothing Then Throw New TdsException(1752, "Column '" & item(forAt + 1).Text & "' in table '" & table & "' is invalid for creating a default constraint.")
                        col.DefaultSql = TableDef.DefaultText(item.Skip(kindAt + 1).Take(forAt - kindAt - 1).ToList, tr)
                        col.DefaultName = If(f.Is_("CONSTRAINT"), item(1).Text, "DF__" & table & "__" & col.Name)
                        SetTableSql(d)
                    Else
                        Dim kc = TableDef.ParseConstraint(item, 0, table, d.Constraints.Count + 1, tr)
                        If d.NamedObjects.Any(Function(o) String.Equals(o(0), kc.Name, StringComparison.OrdinalIgnoreCase)) Then
                            Throw New TdsException(2714, "There is already an object named '" & kc.Name & "' in the database.")
                        End If
                        d.Constraints.Add(kc)
                        If kc.Kind = "F" OrElse kc.Kind = "C" Then SetTableSql(d) Else Rebuild(d)
                    End If
                Else
                    Dim c = TableDef.ParseColumn(item, table, tr)
                    If d.Column(c.Name) IsNot Nothing Then Throw New TdsException(2705, "Column names in each table must be unique. Column name '" & c.Name & "' in table '" & table & "' is specified more than once.")
                    d.Columns.Add(c)
                    Try
                        If c.Identity OrElse c.IsPk OrElse c.IsUnique Then Throw New InvalidOperationException
                        NonQuery("ALTER TABLE " & QuoteId(table) & " ADD COLUMN " & c.ToSql())
                    Catch
                        Rebuild(d)
                    End Try
                End If
            Next
        ElseIf action = "DROP" Then
            Dim isColumn = st(k + 1).Is_("COLUMN")
            Dim start = k + If(st(k + 1).Is_("COLUMN") OrElse st(k + 1).Is_("CONSTRAINT"), 2, 1)
            For Each item In SqlText.SplitCommas(st, start, st.Count - 1)
                Dim name = item.Where(Function(t) t.IsName AndAlso Not t.Is_("IF") AndAlso Not t.Is_("EXISTS")).Last.Text
                If isColumn Then
                    Dim c = d.Column(name)
                    If c Is Nothing Then Throw New TdsException(4924, "ALTER TABLE DROP COLUMN failed because column '" & name & "' does not exist in table '" & table & "'.")
                    If c.DefaultName IsNot Nothing Then
                        Throw New TdsException(5074, "The object '" & c.DefaultName & "' is dependent on column '" & c.Name & "'. ALTER TABLE DROP COLUMN " & c.Name & " failed because one or more objects access this column.")
                    End If
                    Try
                        NonQuery("ALTER TABLE " & QuoteId(table) & " DROP COLUMN " & QuoteId(c.Name))
                    Catch ex As SqliteException
                        Throw New TdsException(4922, "ALTER TABLE DROP COLUMN " & c.Name & " failed because one or more objects access this column.")
                    End Try
                    d = LoadTable(table)
                Else
                    Dim done = False
                    For Each c In d.Columns
                        If String.Equals(c.DefaultName, name, StringComparison.OrdinalIgnoreCase) Then c.DefaultName = Nothing : c.DefaultSql = Nothing : SetTableSql(d) : done = True : Exit For
                        If String.Equals(c.UniqueName, name, StringComparison.OrdinalIgnoreCase) Then c.UniqueName = Nothing : c.IsUnique = False : Rebuild(d) : done = True : Exit For
                        If String.Equals(c.PkName, name, StringComparison.OrdinalIgnoreCase) AndAlso Not c.Identity Then c.PkName = Nothing : c.IsPk = False : Rebuild(d) : done = True : Exit For
                        If String.Equals(c.PkName, name, StringComparison.OrdinalIgnoreCase) Then c.PkName = Nothing : SetTableSql(d) : done = True : Exit For
                    Next
                    If Not done Then
                        Dim kc = d.Constraints.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                        If kc Is Nothing Then Throw New TdsException(3728, "'" & name & "' is not a constraint. Could not drop constraint. See previous errors.")
                        d.Constraints.Remove(kc)
                        If kc.Kind = "F" OrElse kc.Kind = "C" Then SetTableSql(d) Else Rebuild(d)
                    End If
                End If
            Next
        ElseIf action = "ALTER" Then
            Dim c = TableDef.ParseColumn(st.Skip(k + 2).ToList, table, tr)
            Dim old = d.Column(c.Name)
            If old Is Nothing Then Throw New TdsException(4924, "ALTER TABLE ALTER COLUMN failed because column '" & c.Name & "' does not exist in table '" & table & "'.")
            old.TypeName = c.TypeName : old.NotNull = c.NotNull
            If c.Collate IsNot Nothing Then old.Collate = c.Collate
            Rebuild(d)
        Else
            Throw New TdsException(102, "Incorrect syntax near '" & st(k).Text & "'.", 15)
        End If
    End Sub

    ''' <summary>Changes that leave the stored rows as they are (defaults, CHECK and FOREIGN KEY
    ''' constraints) only rewrite the table's text in SQLite's schema.</summary>
    Private Sub SetTableSql(d As TableDef)
        NonQuery("EXPLAIN " & d.ToSql("_standin_check"))
        Dim ver = CLng(Scalar("PRAGMA schema_version"))
        NonQuery("PRAGMA writable_schema=ON")
        Try
            NonQuery("UPDATE sqlite_master SET sql = @p0 WHERE type = 'table' AND name = @p1", d.ToSql(), d.Name)
        Finally
            NonQuery("PRAGMA writable_schema=OFF")
        End Try
        NonQuery("PRAGMA schema_version=" & (ver + 1))
    End Sub

    ''' <summary>Makes the table again under its new definition and copies its rows over.</summary>
    Private Sub Rebuild(d As TableDef)
        Dim oldCols = Strings("PRAGMA table_info(" & QuoteId(d.Name) & ")", 1)
        Dim common = d.Columns.Where(Function(c) oldCols.Contains(c.Name, StringComparer.OrdinalIgnoreCase)).Select(Function(c) QuoteId(c.Name)).ToList
        Dim indexes = Strings("SELECT sql FROM sqlite_master WHERE type = 'index' AND sql IS NOT NULL AND tbl_name = @p0 COLLATE NOCASE", 0, d.Name)
        Dim outside = TranDescriptor = 0
        If outside Then NonQuery("PRAGMA foreign_keys=OFF")
        NonQuery("PRAGMA legacy_alter_table=ON")
        NonQuery("SAVEPOINT rebuild")
        Try
            Dim tmp = "_standin_new_" & d.Name
            NonQuery(d.ToSql(tmp))
            NonQuery("INSERT INTO " & QuoteId(tmp) & " (" & String.Join(",", common) & ") SELECT " & String.Join(",", common) & " FROM " & QuoteId(d.Name))
            NonQuery("DROP TABLE " & QuoteId(d.Name))
            NonQuery("ALTER TABLE " & QuoteId(tmp) & " RENAME TO " & QuoteId(d.Name))
            For Each ix In indexes
                NonQuery(ix)
            Next
            NonQuery("RELEASE rebuild")
        Catch
            NonQuery("ROLLBACK TO rebuild")
            NonQuery("RELEASE rebuild")
            Throw
        Finally
            NonQuery("PRAGMA legacy_alter_table=OFF")
            If outside Then NonQuery("PRAGMA foreign_keys=ON")
        End Try
    End Sub

    ''' <summary>The text of a literal, a quoted name, a name or a parameter.</summary>
    Private Function ValueOf(t As Tok, prm As Dictionary(Of String, Object)) As String
        If t.Kind = TokKind.Var Then
            Dim v As Object = Nothing
            If Not prm.TryGetValue(t.Text.ToLowerInvariant, v) Then Throw New TdsException(137, "Must declare the scalar variable """ & t.Text & """.", 15)
            Return If(TypeOf v Is DBNull, Nothing, Convert.ToString(v, Inv))
        End If
        Return t.Text
    End Function
End Class
