' Stands in for Microsoft SQL Server: reads T-SQL text (tokens, statements of a batch, table
' definitions) and carries expressions over into SQLite's dialect.

Public Enum TokKind
    Word
    Quoted
    Str
    Num
    Var
    Op
    LParen
    RParen
    Comma
    Dot
    Semi
End Enum

Public Class Tok
    Public Kind As TokKind
    ''' <summary>The text; for quoted names and strings, without quotes.</summary>
    Public Text As String
    Sub New(k As TokKind, t As String)
        Kind = k : Text = t
    End Sub
    Public Function Is_(word As String) As Boolean
        Return Kind = TokKind.Word AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>True for a plain or quoted name.</summary>
    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TokKind.Word OrElse Kind = TokKind.Quoted
        End Get
    End Property
    Public ReadOnly Property Upper As String
        Get
            Return Text.ToUpperInvariant
        End Get
    End Property
End Class

Public Module SqlText
    Public Function Tokenize(sql As String) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i = 0
        Dim n = sql.Length
        While i < n
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf(0) : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim e = sql.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                l.Add(New Tok(TokKind.Str, ReadQuoted(sql, i, "'"c)))
            ElseIf c = "["c Then
                l.Add(New Tok(TokKind.Quoted, ReadQuoted(sql, i, "]"c)))
            ElseIf c = """"c OrElse c = "`"c Then
                l.Add(New Tok(TokKind.Quoted, ReadQuoted(sql, i, c)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                Dim s = i
                If c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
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
                l.Add(New Tok(TokKind.Num, sql.Substring(s, i - s)))
            ElseIf c = "@"c OrElse c = "#"c OrElse Char.IsLetter(c) OrElse c = "_"c Then
                Dim s = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "@"c OrElse sql(i) = "#"c OrElse sql(i) = "$"c)
                    i += 1
                End While
                l.Add(New Tok(If(c = "@"c, TokKind.Var, TokKind.Word), sql.Substring(s, i - s)))
            ElseIf c = "("c Then
                l.Add(New Tok(TokKind.LParen, "(")) : i += 1
            ElseIf c = ")"c Then
                l.Add(New Tok(TokKind.RParen, ")")) : i += 1
            ElseIf c = ","c Then
                l.Add(New Tok(TokKind.Comma, ",")) : i += 1
            ElseIf c = "."c Then
                l.Add(New Tok(TokKind.Dot, ".")) : i += 1
            ElseIf c = ";"c Then
                l.Add(New Tok(TokKind.Semi, ";")) : i += 1
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" Then
                    l.Add(New Tok(TokKind.Op, two)) : i += 2
                Else
                    l.Add(New Tok(TokKind.Op, c.ToString)) : i += 1
                End If
            End If
        End While
        Return l
    End Function

    Private Function ReadQuoted(sql As String, ByRef i As Integer, close As Char) As String
        Dim sb As New StringBuilder
        i += 1
        While i < sql.Length
            If sql(i) = close Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                    sb.Append(close) : i += 2
                Else
                    i += 1 : Return sb.ToString
                End If
            Else
                sb.Append(sql(i)) : i += 1
            End If
        End While
        Throw New TdsException(105, "Unclosed quotation mark after the character string '" & sb.ToString & "'.", 15)
    End Function

    Private ReadOnly StatementWords As String() = {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "DROP", "USE", "DECLARE", "EXEC", "EXECUTE", "BACKUP", "RESTORE", "TRUNCATE", "PRINT", "SET", "IF", "BEGIN", "COMMIT", "ROLLBACK", "END", "GO", "GRANT", "DBCC"}

    ''' <summary>Cuts a batch into statements: at semicolons, and where a word that starts a statement
    ''' stands outside brackets (a SELECT that belongs to INSERT or UNION, ON DELETE, UPDATE ... SET
    ''' and the statement after IF stay where they are).</summary>
    Public Function SplitStatements(toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim result As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim depth = 0
        Dim ifBody = False
        Dim block = 0 ' BEGIN ... END of an IF
        Dim cases = 0
        For i = 0 To toks.Count - 1
            Dim t = toks(i)
            If t.Kind = TokKind.LParen Then depth += 1
            If t.Kind = TokKind.RParen Then depth -= 1
            Dim inBlock = block > 0
            If cur.Count > 0 AndAlso cur(0).Is_("IF") Then
                CountBlocks(toks, i, block, cases)
                If t.Is_("ELSE") AndAlso block = 0 AndAlso cases = 0 Then ifBody = False
            End If
            If inBlock Then cur.Add(t) : Continue For
            If depth = 0 AndAlso t.Kind = TokKind.Semi Then
                If cur.Count > 0 Then result.Add(cur)
                cur = New List(Of Tok) : ifBody = False
                Continue For
            End If
            If depth = 0 AndAlso cur.Count > 0 AndAlso t.Kind = TokKind.Word AndAlso StatementWords.Contains(t.Upper) Then
                Dim prev = cur(cur.Count - 1)
                Dim first = cur(0).Upper
                Dim starts = True
                If (prev.Is_("ON") AndAlso (t.Upper = "DELETE" OrElse t.Upper = "UPDATE")) OrElse prev.Is_("UNION") OrElse prev.Is_("ALL") OrElse prev.Is_("EXCEPT") OrElse prev.Is_("INTERSECT") OrElse prev.Is_("FOR") Then starts = False
                If t.Upper = "SELECT" AndAlso first = "INSERT" AndAlso Not cur.Any(Function(x) x.Is_("VALUES") OrElse x.Is_("SELECT")) Then starts = False
                If t.Upper = "SET" AndAlso (first = "UPDATE" OrElse prev.Is_("DELETE") OrElse prev.Is_("UPDATE")) AndAlso Not cur.Any(Function(x) x.Is_("SET")) Then starts = False
                If (t.Upper = "SET" OrElse t.Upper = "DEFAULT") AndAlso prev.Is_("ON") Then starts = False
                If first = "BEGIN" AndAlso cur.Count = 1 AndAlso (t.Upper = "TRAN" OrElse t.Upper = "TRANSACTION") Then starts = False
                If first = "IF" AndAlso Not ifBody Then starts = False : ifBody = True
                If t.Upper = "EXEC" AndAlso first = "INSERT" Then starts = False
                If first = "ALTER" AndAlso (t.Upper = "DROP" OrElse t.Upper = "ALTER") AndAlso cur.Count >= 3 AndAlso cur(1).Is_("TABLE") AndAlso Not (i + 1 < toks.Count AndAlso (toks(i + 1).Is_("TABLE") OrElse toks(i + 1).Is_("VIEW") OrElse toks(i + 1).Is_("INDEX"))) Then starts = False
                If first = "CREATE" AndAlso t.Upper = "SELECT" AndAlso cur.Any(Function(x) x.Is_("VIEW")) Then starts = False
                If first = "GRANT" OrElse first = "DENY" OrElse first = "REVOKE" Then starts = False
                If starts Then
                    result.Add(cur) : cur = New List(Of Tok) : ifBody = False
                End If
            End If
            cur.Add(t)
        Next
        If cur.Count > 0 Then result.Add(cur)
        Return result.Where(Function(s) Not (s.Count = 1 AndAlso s(0).Is_("GO"))).ToList
    End Function

    ''' <summary>Counts the BEGIN ... END blocks (BEGIN TRAN aside) and CASE ... END expressions
    ''' that toks(i) opens or closes.</summary>
    Public Sub CountBlocks(toks As List(Of Tok), i As Integer, ByRef block As Integer, ByRef cases As Integer)
        Dim t = toks(i)
        If t.Is_("BEGIN") AndAlso Not (i + 1 < toks.Count AndAlso (toks(i + 1).Is_("TRAN") OrElse toks(i + 1).Is_("TRANSACTION"))) Then block += 1
        If t.Is_("CASE") Then cases += 1
        If t.Is_("END") Then
            If cases > 0 Then cases -= 1 Else block -= 1
        End If
    End Sub

    Public Function QuoteId(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
    Public Function QuoteStr(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>Index of the bracket that closes the one at position i.</summary>
    Public Function MatchParen(toks As List(Of Tok), i As Integer) As Integer
        Dim depth = 0
        For j = i To toks.Count - 1
            If toks(j).Kind = TokKind.LParen Then depth += 1
            If toks(j).Kind = TokKind.RParen Then
                depth -= 1
                If depth = 0 Then Return j
            End If
        Next
        Throw New TdsException(102, "Incorrect syntax near '('.")
    End Function

    ''' <summary>Splits toks(from..to) at commas outside brackets.</summary>
    Public Function SplitCommas(toks As List(Of Tok), from As Integer, [to] As Integer) As List(Of List(Of Tok))
        Dim parts As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim depth = 0
        For j = from To [to]
            Dim t = toks(j)
            If t.Kind = TokKind.LParen Then depth += 1
            If t.Kind = TokKind.RParen Then depth -= 1
            If depth = 0 AndAlso t.Kind = TokKind.Comma Then
                parts.Add(cur) : cur = New List(Of Tok)
            Else
                cur.Add(t)
            End If
        Next
        If cur.Count > 0 OrElse parts.Count > 0 Then parts.Add(cur)
        Return parts
    End Function

    ''' <summary>The SQLite storage type for a T-SQL type name in CAST and CONVERT.</summary>
    Public Function CastType(t As String) As String
        Dim u = t.ToUpperInvariant
        If u.Contains("CHAR") OrElse u.Contains("TEXT") OrElse u.Contains("DATE") OrElse u.Contains("TIME") OrElse u.Contains("UNIQUE") OrElse u.Contains("XML") Then Return "TEXT"
        If u.Contains("BINARY") OrElse u.Contains("IMAGE") Then Return "BLOB"
        If u.Contains("INT") OrElse u = "BIT" Then Return "INTEGER"
        Return "REAL"
    End Function

    ''' <summary>The T-SQL text of a type at toks(i): a name and its bracketed size; MAX becomes -1
    ''' so that SQLite takes it. i ends after the type.</summary>
    Public Function ReadTypeName(toks As List(Of Tok), ByRef i As Integer) As String
        Dim name = toks(i).Text.ToUpperInvariant
        i += 1
        If i < toks.Count AndAlso toks(i).Kind = TokKind.LParen Then
            Dim e = MatchParen(toks, i)
            Dim args = String.Concat(toks.Skip(i + 1).Take(e - i - 1).Select(Function(t) If(t.Is_("MAX"), "-1", t.Text)))
            name &= "(" & args & ")"
            i = e + 1
        End If
        Return name
    End Function
End Module

''' <summary>Carries T-SQL expressions and queries over into SQLite. It notes the system views
''' (sysobjects, sys.*, INFORMATION_SCHEMA.*) a statement reads, so the session can fill them.</summary>
Public Class Translator
    Public ReadOnly SystemViews As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Public DatabaseName As String = "master"
    Public LoginName As String = "sa"
    Private Shared ReadOnly SysNames As String() = {"sysobjects", "syscolumns", "sysdatabases", "sysindexes", "sysusers"}
    Private Shared ReadOnly Hints As String() = {"NOLOCK", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "PAGLOCK", "XLOCK", "READUNCOMMITTED", "READCOMMITTED", "NOWAIT", "INDEX", "SERIALIZABLE", "REPEATABLEREAD"}
    Public Const NowExpr As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
    Public Const NewIdExpr As String = "(upper(hex(randomblob(4)))||'-'||upper(hex(randomblob(2)))||'-4'||substr(upper(hex(randomblob(2))),2)||'-'||substr('89AB',1+(abs(random())%4),1)||substr(upper(hex(randomblob(2))),2)||'-'||upper(hex(randomblob(6))))"

    Public Function Translate(toks As List(Of Tok)) As String
        Return Translate(toks, 0, toks.Count - 1)
    End Function

    Public Function Translate(toks As List(Of Tok), from As Integer, [to] As Integer) As String
        Dim sb As New StringBuilder
        Dim limit As String = Nothing
        Dim i = from
        While i <= [to]
            Dim t = toks(i)
            Dim nxt = If(i + 1 <= [to], toks(i + 1), Nothing)
            Select Case t.Kind
                Case TokKind.Word, TokKind.Quoted
                    ' SELECT TOP n / TOP (n) becomes LIMIT n at the end of this query
                    If t.Is_("TOP") AndAlso i > from AndAlso (toks(i - 1).Is_("SELECT") OrElse toks(i - 1).Is_("DISTINCT")) AndAlso nxt IsNot Nothing Then
                        If nxt.Kind = TokKind.LParen Then
                            Dim e = SqlText.MatchParen(toks, i + 1)
                            limit = Translate(toks, i + 2, e - 1)
                            i = e + 1
                        Else
                            limit = nxt.Text
                            i += 2
                        End If
                        If i <= [to] AndAlso toks(i).Is_("PERCENT") Then i += 1
                        Continue While
                    End If
                    If t.Is_("WITH") AndAlso nxt IsNot Nothing AndAlso nxt.Kind = TokKind.LParen AndAlso i + 2 <= [to] AndAlso Hints.Contains(toks(i + 2).Upper) Then
                        i = SqlText.MatchParen(toks, i + 1) + 1
                        Continue While
                    End If
                    If t.Is_("COLLATE") AndAlso nxt IsNot Nothing Then
                        sb.Append(If(nxt.Upper.Contains("_CS_") OrElse nxt.Upper.EndsWith("_BIN"), " COLLATE BINARY", " COLLATE NOCASE"))
                        i += 2
                        Continue While
                    End If
                    If t.Kind = TokKind.Word AndAlso nxt IsNot Nothing AndAlso nxt.Kind = TokKind.LParen Then
                        Dim e = SqlText.MatchParen(toks, i + 1)
                        Dim f = FunctionCall(t.Upper, toks, i + 2, e - 1)
                        If f IsNot Nothing Then
                            sb.Append(" ").Append(f)
                            i = e + 1
                            Continue While
                        End If
                    End If
                    ' a name with its qualifiers: [db].[dbo].[t], sys.objects, INFORMATION_SCHEMA.TABLES, t.col
                    Dim parts As New List(Of String)
                    parts.Add(t.Text)
                    Dim j = i + 1
                    While j + 1 <= [to] AndAlso toks(j).Kind = TokKind.Dot
                        If toks(j + 1).IsName Then
                            parts.Add(toks(j + 1).Text) : j += 2
                        ElseIf toks(j + 1).Kind = TokKind.Dot Then
                            parts.Add("") : j += 1
                        Else
                            Exit While
                        End If
                    End While
                    sb.Append(" ").Append(NameText(parts, t.Kind = TokKind.Quoted))
                    i = j
                    Continue While
                Case TokKind.Str
                    sb.Append(" ").Append(SqlText.QuoteStr(t.Text))
                Case TokKind.Var
                    Select Case t.Upper
                        Case "@@IDENTITY" : sb.Append(" last_insert_rowid()")
                        Case "@@ROWCOUNT" : sb.Append(" changes()")
                        Case "@@ERROR", "@@TRANCOUNT" : sb.Append(" 0")
                        Case "@@VERSION" : sb.Append(" 'Microsoft SQL Server 2012 (SQL Server stand-in over SQLite)'")
                        Case "@@SERVERNAME" : sb.Append(" ").Append(SqlText.QuoteStr(Environment.MachineName))
                        Case "@@SPID" : sb.Append(" 51")
                        Case Else : sb.Append(" ").Append(t.Text)
                    End Select
                Case TokKind.LParen
                    Dim e = SqlText.MatchParen(toks, i)
                    If e - i >= 2 AndAlso Hints.Contains(toks(i + 1).Upper) AndAlso i > from AndAlso toks(i - 1).IsName Then
                        i = e + 1
                        Continue While
                    End If
                    sb.Append(" (").Append(Translate(toks, i + 1, e - 1)).Append(")")
                    i = e + 1
                    Continue While
                Case TokKind.Op
                    If t.Text = "+" AndAlso ((i > from AndAlso toks(i - 1).Kind = TokKind.Str) OrElse (nxt IsNot Nothing AndAlso nxt.Kind = TokKind.Str)) Then
                        sb.Append(" ||")
                    Else
                        sb.Append(" ").Append(t.Text)
                    End If
                Case TokKind.Semi
                Case Else
                    sb.Append(" ").Append(t.Text)
            End Select
            i += 1
        End While
        If limit IsNot Nothing Then sb.Append(" LIMIT ").Append(limit)
        Return sb.ToString
    End Function

    Private Function NameText(parts As List(Of String), quoted As Boolean) As String
        Dim low = parts.Select(Function(p) p.ToLowerInvariant).ToList
        Dim last = parts(parts.Count - 1)
        Dim sysAt = low.IndexOf("sys")
        If parts.Count >= 2 AndAlso sysAt >= 0 AndAlso sysAt = parts.Count - 2 Then
            SystemViews.Add("sys_" & low(parts.Count - 1))
            Return QuoteId("sys_" & low(parts.Count - 1))
        End If
        Dim isAt = low.IndexOf("information_schema")
        If parts.Count >= 2 AndAlso isAt = parts.Count - 2 Then
            SystemViews.Add("information_schema_" & low(parts.Count - 1))
            Return QuoteId("information_schema_" & low(parts.Count - 1))
        End If
        ' drop database and schema names in front of a table
        Dim dboAt = low.LastIndexOf("dbo")
        If dboAt >= 0 AndAlso dboAt < parts.Count - 1 Then parts = parts.Skip(dboAt + 1).ToList
        If parts.Count = 3 AndAlso parts(1) = "" Then parts = parts.Skip(2).ToList
        If parts.Count = 1 AndAlso SysNames.Contains(low(low.Count - 1)) Then SystemViews.Add(low(low.Count - 1))
        If parts.Count = 1 AndAlso Not quoted AndAlso Not parts(0).StartsWith("#") Then Return parts(0)
        Return String.Join(".", parts.Select(Function(p) QuoteId(p)))
    End Function

    ''' <summary>T-SQL functions that SQLite names or writes another way; Nothing for the others.</summary>
    Private Function FunctionCall(name As String, toks As List(Of Tok), from As Integer, [to] As Integer) As String
        Dim args = If([to] >= from, SqlText.SplitCommas(toks, from, [to]), New List(Of List(Of Tok)))
        Dim a = args.Select(Function(p) Translate(p, 0, p.Count - 1)).ToList
        Select Case name
            Case "ISNULL" : Return "ifnull(" & String.Join(",", a) & ")"
            Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP" : Return NowExpr
            Case "GETUTCDATE", "SYSUTCDATETIME" : Return "strftime('%Y-%m-%d %H:%M:%f','now')"
            Case "NEWID" : Return NewIdExpr
            Case "LEN" : Return "length(rtrim(" & a(0) & "))"
            Case "DATALENGTH" : Return "length(" & a(0) & ")"
            Case "SUBSTRING" : Return "substr(" & String.Join(",", a) & ")"
            Case "LEFT" : Return "substr(" & a(0) & ",1," & a(1) & ")"
            Case "RIGHT" : Return "substr(" & a(0) & ",-(" & a(1) & "))"
            Case "CHARINDEX"
                If a.Count = 2 Then Return "instr(" & a(1) & "," & a(0) & ")"
                Return "(CASE WHEN instr(substr(" & a(1) & "," & a(2) & ")," & a(0) & ")>0 THEN instr(substr(" & a(1) & "," & a(2) & ")," & a(0) & ")+(" & a(2) & ")-1 ELSE 0 END)"
            Case "SCOPE_IDENTITY" : Return "last_insert_rowid()"
            Case "IDENT_CURRENT" : Return "(SELECT seq FROM sqlite_sequence WHERE name = " & StripSchemaLiteral(args(0)) & ")"
            Case "OBJECT_ID"
                SystemViews.Add("sysobjects")
                Return "(SELECT id FROM sysobjects WHERE name = " & StripSchemaLiteral(args(0)) & ")"
            Case "OBJECT_NAME"
                SystemViews.Add("sysobjects")
                Return "(SELECT name FROM sysobjects WHERE id = (" & a(0) & "))"
            Case "DB_NAME" : Return SqlText.QuoteStr(DatabaseName)
            Case "USER_NAME", "SUSER_SNAME", "SUSER_NAME", "SYSTEM_USER" : Return SqlText.QuoteStr(LoginName)
            Case "YEAR" : Return "CAST(strftime('%Y'," & a(0) & ") AS INTEGER)"
            Case "MONTH" : Return "CAST(strftime('%m'," & a(0) & ") AS INTEGER)"
            Case "DAY" : Return "CAST(strftime('%d'," & a(0) & ") AS INTEGER)"
            Case "DATEADD"
                Dim unit = DatePart(args(0))
                If unit = "weeks" Then Return "strftime('%Y-%m-%d %H:%M:%f'," & a(2) & ",((" & a(1) & ")*7)||' days')"
                Return "strftime('%Y-%m-%d %H:%M:%f'," & a(2) & ",(" & a(1) & ")||' " & unit & "')"
            Case "DATEDIFF"
                Select Case DatePart(args(0))
                    Case "years" : Return "(CAST(strftime('%Y'," & a(2) & ") AS INTEGER)-CAST(strftime('%Y'," & a(1) & ") AS INTEGER))"
                    Case "months" : Return "((CAST(strftime('%Y'," & a(2) & ") AS INTEGER)-CAST(strftime('%Y'," & a(1) & ") AS INTEGER))*12+CAST(strftime('%m'," & a(2) & ") AS INTEGER)-CAST(strftime('%m'," & a(1) & ") AS INTEGER))"
                    Case "hours" : Return "CAST(round((julianday(" & a(2) & ")-julianday(" & a(1) & "))*24) AS INTEGER)"
                    Case "minutes" : Return "CAST(round((julianday(" & a(2) & ")-julianday(" & a(1) & "))*1440) AS INTEGER)"
                    Case "seconds" : Return "CAST(round((julianday(" & a(2) & ")-julianday(" & a(1) & "))*86400) AS INTEGER)"
                    Case Else : Return "CAST(julianday(date(" & a(2) & "))-julianday(date(" & a(1) & ")) AS INTEGER)"
                End Select
            Case "CAST"
                Dim p = args(0)
                Dim asAt = p.FindLastIndex(Function(x) x.Is_("AS"))
                Dim k = asAt + 1
                Dim typeName = SqlText.ReadTypeName(p, k)
                Return "CAST(" & Translate(p, 0, asAt - 1) & " AS " & SqlText.CastType(typeName) & ")"
            Case "CONVERT"
                Dim k = 0
                Dim typeName = SqlText.ReadTypeName(args(0), k)
                Return "CAST(" & a(1) & " AS " & SqlText.CastType(typeName) & ")"
        End Select
        Return Nothing
    End Function

    Private Function DatePart(p As List(Of Tok)) As String
        Select Case p(0).Text.ToLowerInvariant
            Case "year", "yy", "yyyy" : Return "years"
            Case "month", "mm", "m" : Return "months"
            Case "week", "wk", "ww" : Return "weeks"
            Case "hour", "hh" : Return "hours"
            Case "minute", "mi", "n" : Return "minutes"
            Case "second", "ss", "s" : Return "seconds"
            Case Else : Return "days"
        End Select
    End Function

    ''' <summary>OBJECT_ID('dbo.tbl') and OBJECT_ID(N'[dbo].[tbl]') look for tbl.</summary>
    Private Function StripSchemaLiteral(p As List(Of Tok)) As String
        If p.Count = 1 AndAlso p(0).Kind = TokKind.Str Then
            Dim s = p(0).Text
            s = s.Substring(s.LastIndexOf("."c) + 1).Trim("["c, "]"c)
            Return SqlText.QuoteStr(s)
        End If
        Return Translate(p, 0, p.Count - 1)
    End Function
End Class
