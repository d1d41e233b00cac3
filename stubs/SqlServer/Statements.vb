' Stands in for Microsoft SQL Server: runs one T-SQL statement on the session's SQLite database -
' queries and changes, CREATE TABLE/DATABASE, ALTER TABLE, USE, BACKUP and RESTORE - and sends its
' results.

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

    Private Function ExecStatement(st As List(Of Tok), prm As Dictionary(Of String, Object), w As TdsWriter) As Outcome
        Select Case st(0).Upper
            Case "SELECT" : Return Query(st, prm, w)
            Case "INSERT", "UPDATE", "DELETE" : Return Change(st, prm)
            Case "USE"
                Dim old = Database
                OpenDatabase(st(1).Text)
                w.EnvChange(1, Database, old)
                w.Message(False, 5701, 0, "Changed database context to '" & Database & "'.", Environment.MachineName)
                Return New Outcome
            Case "CREATE"
                If st(1).Is_("TABLE") Then NonQuery(TableDef.Parse(st, New Translator).ToSql()) : Return New Outcome
                If st(1).Is_("DATABASE") Then CreateDatabase(st, prm) : Return New Outcome
            Case "ALTER"
                If st(1).Is_("TABLE") Then AlterTable(st) : Return New Outcome
            Case "BACKUP" : Backup(st, prm) : Return New Outcome
            Case "RESTORE" : Restore(st, prm, w) : Return New Outcome
        End Select
        ' Statements such as DROP, DECLARE, SET or EXEC, and any CREATE or ALTER not handled
        ' above, all end in error 102 in this stub, though SQL Server runs them.
        Throw New TdsException(102, "Incorrect syntax near '" & st(0).Text & "'.", 15)
    End Function

    ' ------------------------------------------------------------------ queries and changes

    Private Function Command(sql As String, prm As Dictionary(Of String, Object)) As SqliteCommand
        Dim cmd = Conn.CreateCommand
        cmd.CommandText = sql
        For Each kv In prm
            If sql.IndexOf(kv.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then
                cmd.Parameters.Add(New SqliteParameter(kv.Key, kv.Value))
            End If
        Next
        Return cmd
    End Function

    ''' <summary>The statement in SQLite's words; variables are matched without regard to case, as
    ''' T-SQL does.</summary>
    Private Function Lowered(st As List(Of Tok)) As String
        For Each t In st
            If t.Kind = TokKind.Var Then t.Text = t.Text.ToLowerInvariant
        Next
        Dim tr As New Translator
        Dim sql = tr.Translate(st)
        FillSystemViews(tr.SystemViews)
        Return sql
    End Function

    Private Function Query(st As List(Of Tok), prm As Dictionary(Of String, Object), w As TdsWriter) As Outcome
        Using cmd = Command(Lowered(st), prm)
            Using rd = cmd.ExecuteReader
                Return New Outcome(CmdSelect, SendRows(rd, w))
            End Using
        End Using
    End Function

    ''' <summary>Sends a reader's rows: the column types from the declared types, else from the
    ''' values themselves.</summary>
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
            ' A result column whose name holds a bracket or a space is sent without a name here,
            ' while SQL Server keeps an alias such as [my col] as written.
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
        Dim want As String
        If u.StartsWith("INT") Then
            want = "int"
        ElseIf u = "BIT" Then
            want = "bit"
        ElseIf u.StartsWith("DECIMAL") Then
            want = "decimal"
            If u.Contains(",") Then c.Scale = CInt(u.Substring(u.IndexOf(","c) + 1).TrimEnd(")"c).Trim)
        ElseIf u = "DATETIME" Then
            want = "datetime"
        ElseIf u.Contains("CHAR") OrElse u = "TEXT" Then
            want = "nvarchar"
        Else
            ' A column of another declared type, such as SMALLINT, FLOAT or REAL, is sent as int,
            ' bigint or nvarchar according to its values here, where SQL Server sends the declared
            ' type.
            Dim vals = rows.Select(Function(r) r(i)).Where(Function(v) Not (TypeOf v Is DBNull)).ToList
            If vals.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                want = If(vals.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), "int", "bigint")
            Else
                want = "nvarchar"
            End If
        End If
        c.SqlType = want
        For Each r In rows
            r(i) = Convert_(want, r(i))
            If want = "nvarchar" AndAlso TypeOf r(i) Is String AndAlso CStr(r(i)).Length > 4000 Then c.Long = True
        Next
        Return c
    End Function

    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>A value in the form of a result type.</summary>
    Private Shared Function Convert_(t As String, v As Object) As Object
        If TypeOf v Is DBNull OrElse v Is Nothing Then Return DBNull.Value
        Select Case t
            Case "int", "bigint" : Return Convert.ToInt64(v)
            Case "bit" : Return Convert.ToDouble(v) <> 0
            Case "decimal" : Return Convert.ToDecimal(v, Inv)
            Case "datetime" : Return If(TypeOf v Is DateTime, v, DateTime.Parse(CStr(v), Inv))
            Case Else : Return Convert.ToString(v, Inv)
        End Select
    End Function

    ''' <summary>INSERT, UPDATE and DELETE.</summary>
    Private Function Change(st As List(Of Tok), prm As Dictionary(Of String, Object)) As Outcome
        Dim cmdCode = If(st(0).Is_("INSERT"), CmdInsert, If(st(0).Is_("UPDATE"), CmdUpdate, CmdDelete))
        Using cmd = Command(Lowered(st), prm)
            Return New Outcome(cmdCode, cmd.ExecuteNonQuery)
        End Using
    End Function

    ' ------------------------------------------------------------------ tables

    Public Function LoadTable(name As String) As TableDef
        Dim sql = Scalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", name)
        If sql Is Nothing OrElse TypeOf sql Is DBNull Then Return Nothing
        Try
            Return TableDef.Parse(SqlText.Tokenize(CStr(sql)), New Translator)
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

    Private Function TableNames() As List(Of String)
        Return Strings("SELECT name FROM main.sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name", 0)
    End Function

    ''' <summary>ALTER TABLE t ADD column | ADD CONSTRAINT ... | DROP COLUMN c | DROP CONSTRAINT of a
    ''' column's DEFAULT.</summary>
    Private Sub AlterTable(st As List(Of Tok))
        Dim k = 2
        While st(k + 1).Kind = TokKind.Dot : k += 2 : End While
        Dim d = LoadTable(st(k).Text)
        If d Is Nothing Then Throw New TdsException(4902, "Cannot find the object """ & st(k).Text & """ because it does not exist or you do not have permissions.")
        Dim table = d.Name
        Dim item = st.Skip(k + 2).ToList
        If st(k + 1).Is_("ADD") AndAlso item(0).Is_("CONSTRAINT") Then
            d.Constraints.Add(TableDef.ParseConstraint(item, New Translator))
            SetTableSql(d)
        ElseIf st(k + 1).Is_("ADD") Then
            NonQuery("ALTER TABLE " & QuoteId(table) & " ADD COLUMN " & TableDef.ParseColumn(item, table, New Translator).ToSql())
        ElseIf item(0).Is_("COLUMN") Then
            Dim c = d.Column(item(1).Text)
            If c Is Nothing Then Throw New TdsException(4924, "ALTER TABLE DROP COLUMN failed because column '" & item(1).Text & "' does not exist in table '" & table & "'.")
            If c.DefaultName IsNot Nothing Then
                Throw New TdsException(5074, "The object '" & c.DefaultName & "' is dependent on column '" & c.Name & "'. ALTER TABLE DROP COLUMN " & c.Name & " failed because one or more objects access this column.")
            End If
            NonQuery("ALTER TABLE " & QuoteId(table) & " DROP COLUMN " & QuoteId(c.Name))
        Else
            Dim c = d.Columns.FirstOrDefault(Function(x) String.Equals(x.DefaultName, item(1).Text, StringComparison.OrdinalIgnoreCase))
            If c Is Nothing Then Throw New TdsException(3728, "'" & item(1).Text & "' is not a constraint. Could not drop constraint. See previous errors.")
            c.DefaultName = Nothing : c.DefaultSql = Nothing
            SetTableSql(d)
        End If
    End Sub

    ''' <summary>Changes that leave the stored rows as they are (defaults and FOREIGN KEY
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
