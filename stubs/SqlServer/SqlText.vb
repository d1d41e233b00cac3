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
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                l.Add(New Tok(TokKind.Str, ReadQuoted(sql, i, "'"c)))
            ElseIf c = "["c Then
                l.Add(New Tok(TokKind.Quoted, ReadQuoted(sql, i, "]"c)))
            ElseIf c = """"c Then
                l.Add(New Tok(TokKind.Quoted, ReadQuoted(sql, i, c)))
            ElseIf Char.IsDigit(c) Then
                ' A literal such as 0x1F or 1e5, which SQL Server reads as one value, ends here at
                ' its first letter, and the rest becomes a separate word token.
                Dim s = i
                While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                l.Add(New Tok(TokKind.Num, sql.Substring(s, i - s)))
            ElseIf c = "@"c OrElse Char.IsLetter(c) OrElse c = "_"c Then
                Dim s = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c) : i += 1 : End While
                l.Add(New Tok(If(c = "@"c, TokKind.Var, TokKind.Word), sql.Substring(s, i - s)))
            ElseIf c = "("c Then
                l.Add(New Tok(TokKind.LParen, "(")) : i += 1
            ElseIf c = ")"c Then
                l.Add(New Tok(TokKind.RParen, ")")) : i += 1
            ElseIf c = ","c Then
                l.Add(New Tok(TokKind.Comma, ",")) : i += 1
            ElseIf c = "."c Then
                l.Add(New Tok(TokKind.Dot, ".")) : i += 1
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                If two = "<>" OrElse two = "<=" OrElse two = ">=" Then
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

    Private ReadOnly StatementWords As String() = {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "ALTER", "USE", "BACKUP", "RESTORE"}

    ''' <summary>Cuts a batch into statements where a word that starts a statement stands outside
    ''' brackets.</summary>
    Public Function SplitStatements(toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim result As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim depth = 0
        For Each t In toks
            If t.Kind = TokKind.LParen Then depth += 1
            If t.Kind = TokKind.RParen Then depth -= 1
            ' A statement word outside brackets always starts a new statement here. So INSERT ...
            ' SELECT, or the second SELECT of a UNION, is cut in two, where SQL Server runs it as
            ' one statement.
            If depth = 0 AndAlso cur.Count > 0 AndAlso t.Kind = TokKind.Word AndAlso StatementWords.Contains(t.Upper) Then
                result.Add(cur) : cur = New List(Of Tok)
            End If
            cur.Add(t)
        Next
        If cur.Count > 0 Then result.Add(cur)
        Return result
    End Function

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

    ''' <summary>The T-SQL text of a type at toks(i): a name and its bracketed size. i ends after
    ''' the type.</summary>
    Public Function ReadTypeName(toks As List(Of Tok), ByRef i As Integer) As String
        Dim name = toks(i).Text.ToUpperInvariant
        i += 1
        If i < toks.Count AndAlso toks(i).Kind = TokKind.LParen Then
            Dim e = MatchParen(toks, i)
            name &= "(" & String.Concat(toks.Skip(i + 1).Take(e - i - 1).Select(Function(t) t.Text)) & ")"
            i = e + 1
        End If
        Return name
    End Function
End Module

''' <summary>Carries T-SQL expressions and queries over into SQLite. It notes the system views
''' (sysobjects, syscolumns, sys.*) a statement reads, so the session can fill them.</summary>
Public Class Translator
    Public ReadOnly SystemViews As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly SysNames As String() = {"sysobjects", "syscolumns"}
    Private Const NewIdExpr As String = "(upper(hex(randomblob(4)))||'-'||upper(hex(randomblob(2)))||'-4'||substr(upper(hex(randomblob(2))),2)||'-'||substr('89AB',1+(abs(random())%4),1)||substr(upper(hex(randomblob(2))),2)||'-'||upper(hex(randomblob(6))))"

    Public Function Translate(toks As List(Of Tok)) As String
        Return Translate(toks, 0, toks.Count - 1)
    End Function

    Public Function Translate(toks As List(Of Tok), from As Integer, [to] As Integer) As String
        Dim sb As New StringBuilder
        Dim i = from
        While i <= [to]
            Dim t = toks(i)
            Select Case t.Kind
                Case TokKind.Word, TokKind.Quoted
                    If t.Kind = TokKind.Word AndAlso i < [to] AndAlso toks(i + 1).Kind = TokKind.LParen Then
                        Dim e = SqlText.MatchParen(toks, i + 1)
                        Dim f = FunctionCall(t.Upper, toks, i + 2, e - 1)
                        If f IsNot Nothing Then
                            sb.Append(" ").Append(f)
                            i = e + 1
                            Continue While
                        End If
                    End If
                    ' a name with its qualifiers: [dbo].[t], master.sys.objects
                    Dim parts As New List(Of String) From {t.Text}
                    i += 1
                    While i < [to] AndAlso toks(i).Kind = TokKind.Dot AndAlso toks(i + 1).IsName
                        parts.Add(toks(i + 1).Text) : i += 2
                    End While
                    sb.Append(" ").Append(NameText(parts, t.Kind = TokKind.Quoted))
                    Continue While
                Case TokKind.Str
                    sb.Append(" ").Append(SqlText.QuoteStr(t.Text))
                Case Else
                    sb.Append(" ").Append(t.Text)
            End Select
            i += 1
        End While
        Return sb.ToString
    End Function

    Private Function NameText(parts As List(Of String), quoted As Boolean) As String
        Dim low = parts.Select(Function(p) p.ToLowerInvariant).ToList
        If parts.Count >= 2 AndAlso low(parts.Count - 2) = "sys" Then
            SystemViews.Add("sys_" & low.Last)
            Return QuoteId("sys_" & low.Last)
        End If
        ' drop the schema name in front of a table
        If parts.Count = 2 AndAlso low(0) = "dbo" Then parts.RemoveAt(0)
        If parts.Count = 1 AndAlso SysNames.Contains(low.Last) Then SystemViews.Add(low.Last)
        ' Keywords also pass through here as bare names, so a T-SQL word such as TOP reaches
        ' SQLite unchanged instead of being acted on as SQL Server would.
        If parts.Count = 1 AndAlso Not quoted Then Return parts(0)
        Return String.Join(".", parts.Select(Function(p) QuoteId(p)))
    End Function

    ''' <summary>T-SQL functions that SQLite names or writes another way; Nothing for the others.</summary>
    Private Function FunctionCall(name As String, toks As List(Of Tok), from As Integer, [to] As Integer) As String
        Dim a = If([to] >= from, SqlText.SplitCommas(toks, from, [to]), New List(Of List(Of Tok))).Select(Function(p) Translate(p)).ToList
        ' Only these functions are rewritten. Any other T-SQL function, such as GETDATE or LEN,
        ' reaches SQLite under its T-SQL name, and SQLite defines neither of those.
        Select Case name
            Case "ISNULL" : Return "ifnull(" & String.Join(",", a) & ")"
            Case "NEWID" : Return NewIdExpr
            Case "SUBSTRING" : Return "substr(" & String.Join(",", a) & ")"
            ' CHARINDEX's optional third argument, the start position in SQL Server, is ignored
            ' here.
            Case "CHARINDEX" : Return "instr(" & a(1) & "," & a(0) & ")"
            Case "OBJECT_ID"
                SystemViews.Add("sysobjects")
                Return "(SELECT id FROM sysobjects WHERE name = " & a(0) & ")"
            Case "OBJECT_NAME"
                SystemViews.Add("sysobjects")
                Return "(SELECT name FROM sysobjects WHERE id = (" & a(0) & "))"
        End Select
        Return Nothing
    End Function
End Class
