' Stands in for Microsoft SQL Server: a table's definition - columns, IDENTITY, named DEFAULT,
' PRIMARY KEY, UNIQUE, FOREIGN KEY and CHECK constraints - read from T-SQL or from the SQLite
' text that this server stored, and written back as SQLite's CREATE TABLE.

Public Class ColumnDef
    Public Name As String
    Public TypeName As String = ""
    Public Identity As Boolean
    Public Seed As Long = 1
    Public NotNull As Boolean
    Public DefaultName As String
    Public DefaultSql As String
    Public PkName As String
    Public IsPk As Boolean
    Public UniqueName As String
    Public IsUnique As Boolean
    Public Collate As String
    Public Extra As New List(Of String)
    Public Const LengthCheck As String = "__length__"

    Public ReadOnly Property IsText As Boolean
        Get
            Dim u = TypeName.ToUpperInvariant
            Return u.Contains("CHAR") OrElse u.Contains("TEXT") OrElse u.Contains("CLOB")
        End Get
    End Property

    Public Function ToSql() As String
        Dim sb As New StringBuilder(QuoteId(Name))
        sb.Append(" ").Append(If(Identity, "INTEGER", TypeName))
        If IsPk OrElse Identity Then
            If PkName IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(QuoteId(PkName))
            sb.Append(" PRIMARY KEY")
            If Identity Then sb.Append(" AUTOINCREMENT")
        End If
        If NotNull Then sb.Append(" NOT NULL")
        If IsUnique Then
            If UniqueName IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(QuoteId(UniqueName))
            sb.Append(" UNIQUE")
        End If
        If DefaultSql IsNot Nothing Then
            If DefaultName IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(QuoteId(DefaultName))
            sb.Append(" DEFAULT ").Append(DefaultSql)
        End If
        If Collate IsNot Nothing Then
            sb.Append(" COLLATE ").Append(Collate)
        ElseIf IsText Then
            sb.Append(" COLLATE NOCASE")
        End If
        For Each x In Extra
            sb.Append(" ").Append(x)
        Next
        ' SQL Server refuses text longer than the column (8152); SQLite keeps it unless checked
        Dim size = 0
        If IsText AndAlso TypeName.Contains("(") AndAlso Integer.TryParse(TypeName.Substring(TypeName.IndexOf("("c) + 1).TrimEnd(")"c), size) AndAlso size > 0 Then
            sb.Append(" CONSTRAINT ").Append(QuoteId(LengthCheck & Name)).Append(" CHECK (length(").Append(QuoteId(Name)).Append(") <= ").Append(size).Append(")")
        End If
        Return sb.ToString
    End Function
End Class

Public Class ConstraintDef
    Public Name As String
    ''' <summary>PK, UQ, F or C, as sysobjects names them.</summary>
    Public Kind As String
    Public Columns As New List(Of String)
    ''' <summary>The SQLite text after the name.</summary>
    Public Body As String

    Public Function ToSql() As String
        Return If(Name IsNot Nothing, "CONSTRAINT " & QuoteId(Name) & " ", "") & Body
    End Function
End Class

Public Class TableDef
    Public Name As String
    Public Columns As New List(Of ColumnDef)
    Public Constraints As New List(Of ConstraintDef)

    Public Function Column(name As String) As ColumnDef
        Return Columns.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function ToSql(Optional asName As String = Nothing) As String
        Dim items = Columns.Select(Function(c) c.ToSql()).Concat(Constraints.Select(Function(c) c.ToSql()))
        Return "CREATE TABLE " & QuoteId(If(asName, Name)) & " (" & String.Join(", ", items) & ")"
    End Function

    ''' <summary>Every named constraint of the table, with its sysobjects type.</summary>
    Public Function NamedObjects() As List(Of String())
        Dim l As New List(Of String())
        For Each c In Columns
            If c.PkName IsNot Nothing Then l.Add({c.PkName, "PK"})
            If c.UniqueName IsNot Nothing Then l.Add({c.UniqueName, "UQ"})
            If c.DefaultName IsNot Nothing Then l.Add({c.DefaultName, "D"})
        Next
        For Each k In Constraints
            If k.Name IsNot Nothing Then l.Add({k.Name, k.Kind})
        Next
        Return l
    End Function

    ''' <summary>Reads "CREATE TABLE name ( ... )" from its tokens; tr carries expressions over.</summary>
    Public Shared Function Parse(toks As List(Of Tok), tr As Translator) As TableDef
        Dim i = toks.FindIndex(Function(t) t.Kind = TokKind.LParen)
        If i < 0 Then Throw New TdsException(102, "Incorrect syntax near the table name.", 15)
        Dim nameToks = toks.Take(i).Skip(2).Where(Function(t) t.IsName).ToList
        Dim d As New TableDef
        d.Name = nameToks(nameToks.Count - 1).Text
        Dim e = MatchParen(toks, i)
        Dim n = 0
        For Each item In SplitCommas(toks, i + 1, e - 1)
            If item.Count = 0 Then Continue For
            n += 1
            Dim f = item(0)
            If f.Is_("CONSTRAINT") OrElse f.Is_("PRIMARY") OrElse f.Is_("UNIQUE") OrElse f.Is_("FOREIGN") OrElse f.Is_("CHECK") Then
                d.Constraints.Add(ParseConstraint(item, 0, d.Name, n, tr))
            ElseIf f.Is_("INDEX") Then
                Continue For
            Else
                d.Columns.Add(ParseColumn(item, d.Name, tr))
            End If
        Next
        ' an IDENTITY column carries the PRIMARY KEY in SQLite; a key on other columns stays UNIQUE
        Dim idc = d.Columns.FirstOrDefault(Function(c) c.Identity)
        If idc IsNot Nothing Then
            Dim pk = d.Constraints.FirstOrDefault(Function(k) k.Kind = "PK")
            If pk IsNot Nothing AndAlso pk.Columns.Count = 1 AndAlso String.Equals(pk.Columns(0), idc.Name, StringComparison.OrdinalIgnoreCase) Then
                idc.PkName = pk.Name : d.Constraints.Remove(pk)
            ElseIf pk IsNot Nothing Then
                pk.Kind = "UQ" : pk.Body = "UNIQUE " & pk.Body.Substring(pk.Body.IndexOf("("c))
            End If
            For Each c In d.Columns
                If c IsNot idc AndAlso c.IsPk Then c.IsPk = False : c.IsUnique = True : c.UniqueName = c.PkName : c.PkName = Nothing
            Next
        End If
        Return d
    End Function

    Public Shared Function ParseColumn(item As List(Of Tok), table As String, tr As Translator) As ColumnDef
        Dim c As New ColumnDef
        c.Name = item(0).Text
        Dim i = 1
        If i < item.Count AndAlso item(i).IsName AndAlso Not IsConstraintWord(item(i)) Then
            c.TypeName = ReadTypeName(item, i)
            If c.TypeName.Contains("AUTOINCREMENT") Then c.Identity = True
        End If
        Dim pendingName As String = Nothing
        While i < item.Count
            Dim t = item(i)
            If t.Is_("CONSTRAINT") AndAlso item(i + 1).Text.StartsWith(ColumnDef.LengthCheck) Then
                i = MatchParen(item, i + 3) + 1 : Continue While
            ElseIf t.Is_("CONSTRAINT") Then
                pendingName = item(i + 1).Text : i += 2 : Continue While
            ElseIf t.Is_("IDENTITY") Then
                c.Identity = True : i += 1
                If i < item.Count AndAlso item(i).Kind = TokKind.LParen Then
                    Dim e = MatchParen(item, i)
                    If item(i + 1).Kind = TokKind.Num Then c.Seed = CLng(item(i + 1).Text)
                    i = e + 1
                End If
            ElseIf t.Is_("AUTOINCREMENT") Then
                c.Identity = True : i += 1
            ElseIf t.Is_("NOT") AndAlso i + 1 < item.Count AndAlso item(i + 1).Is_("NULL") Then
                c.NotNull = True : i += 2
            ElseIf t.Is_("NOT") AndAlso i + 2 < item.Count AndAlso item(i + 1).Is_("FOR") Then
                i += 3
            ElseIf t.Is_("NULL") OrElse t.Is_("CLUSTERED") OrElse t.Is_("NONCLUSTERED") OrElse t.Is_("ROWGUIDCOL") OrElse t.Is_("SPARSE") OrElse t.Is_("ASC") OrElse t.Is_("DESC") Then
                i += 1
            ElseIf t.Is_("PRIMARY") Then
                c.IsPk = True : c.PkName = pendingName : pendingName = Nothing : i += 2
            ElseIf t.Is_("UNIQUE") Then
                c.IsUnique = True : c.UniqueName = pendingName : pendingName = Nothing : i += 1
            ElseIf t.Is_("DEFAULT") Then
                Dim e = i + 1
                If item(e).Kind = TokKind.LParen Then
                    e = MatchParen(item, e)
                ElseIf item(e).Kind = TokKind.Op AndAlso item(e).Text = "-" Then
                    e += 1
                ElseIf item(e).Kind = TokKind.Word AndAlso e + 1 < item.Count AndAlso item(e + 1).Kind = TokKind.LParen Then
                    e = MatchParen(item, e + 1)
                End If
                c.DefaultSql = DefaultText(item.Skip(i + 1).Take(e - i).ToList, tr)
                c.DefaultName = If(pendingName, "DF__" & table & "__" & c.Name)
                pendingName = Nothing : i = e + 1
            ElseIf t.Is_("COLLATE") Then
                c.Collate = If(item(i + 1).Upper = "NOCASE" OrElse item(i + 1).Upper.Contains("_CI_"), "NOCASE", If(item(i + 1).Upper = "BINARY" OrElse item(i + 1).Upper.Contains("_CS_"), "BINARY", item(i + 1).Text))
                i += 2
            ElseIf t.Is_("CHECK") OrElse t.Is_("REFERENCES") OrElse t.Is_("FOREIGN") Then
                ' CHECK (...) or [FOREIGN KEY] REFERENCES t (c) [ON DELETE ...]: kept in SQLite's words
                Dim s = i
                If t.Is_("FOREIGN") Then i += 2
                i += 1
                While i < item.Count AndAlso (item(i).IsName OrElse item(i).Kind = TokKind.Dot) AndAlso Not IsConstraintWord(item(i)) : i += 1 : End While
                If i < item.Count AndAlso item(i).Kind = TokKind.LParen Then i = MatchParen(item, i) + 1
                While i + 1 < item.Count AndAlso item(i).Is_("ON") AndAlso (item(i + 1).Is_("DELETE") OrElse item(i + 1).Is_("UPDATE"))
                    i += 3
                    If i < item.Count AndAlso (item(i - 1).Is_("NO") OrElse item(i - 1).Is_("SET")) Then i += 1
                End While
                Dim body = item.Skip(s).Take(i - s).Where(Function(x) Not x.Is_("FOREIGN") AndAlso Not x.Is_("KEY")).ToList
                c.Extra.Add(If(pendingName IsNot Nothing, "CONSTRAINT " & QuoteId(pendingName) & " ", "") & tr.Translate(body).Trim)
                pendingName = Nothing
            ElseIf t.Is_("ON") OrElse t.Is_("WITH") Then
                i += 2
            Else
                Throw New TdsException(102, "Incorrect syntax near '" & t.Text & "'.", 15)
            End If
        End While
        Return c
    End Function

    Private Shared Function IsConstraintWord(t As Tok) As Boolean
        If t.Kind <> TokKind.Word Then Return False
        Select Case t.Upper
            Case "CONSTRAINT", "IDENTITY", "NOT", "NULL", "PRIMARY", "UNIQUE", "DEFAULT", "COLLATE", "CHECK", "REFERENCES", "FOREIGN", "ROWGUIDCOL", "SPARSE", "AUTOINCREMENT"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>A DEFAULT's expression; a constant loses its brackets, so that SQLite's ALTER TABLE
    ''' ADD COLUMN takes it.</summary>
    Public Shared Function DefaultText(toks As List(Of Tok), tr As Translator) As String
        While toks.Count >= 3 AndAlso toks(0).Kind = TokKind.LParen AndAlso MatchParen(toks, 0) = toks.Count - 1
            Dim inner = toks.Skip(1).Take(toks.Count - 2).ToList
            Dim isConst = (inner.Count = 1 AndAlso (inner(0).Kind = TokKind.Num OrElse inner(0).Kind = TokKind.Str OrElse inner(0).Is_("NULL"))) OrElse
                                        (inner.Count = 2 AndAlso inner(0).Kind = TokKind.Op AndAlso inner(1).Kind = TokKind.Num) OrElse
                                        (inner.Count >= 3 AndAlso inner(0).Kind = TokKind.LParen AndAlso MatchParen(inner, 0) = inner.Count - 1)
            If Not isConst Then Exit While
            toks = inner
        End While
        Dim s = tr.Translate(toks).Trim
        If toks.Count = 1 OrElse (toks.Count = 2 AndAlso toks(0).Kind = TokKind.Op) OrElse toks(0).Kind = TokKind.LParen Then Return s.Replace(" ", If(toks.Count = 2, "", " "))
        Return "(" & s & ")"
    End Function

    ''' <summary>A table constraint: [CONSTRAINT name] PRIMARY KEY | UNIQUE | FOREIGN KEY | CHECK.</summary>
    Public Shared Function ParseConstraint(item As List(Of Tok), start As Integer, table As String, n As Integer, tr As Translator) As ConstraintDef
        Dim k As New ConstraintDef
        Dim i = start
        If item(i).Is_("CONSTRAINT") Then k.Name = item(i + 1).Text : i += 2
        Dim body As New List(Of Tok)
        Dim kindWord = item(i).Upper
        k.Kind = If(kindWord = "PRIMARY", "PK", If(kindWord = "UNIQUE", "UQ", If(kindWord = "FOREIGN", "F", "C")))
        If k.Name Is Nothing Then k.Name = k.Kind & "__" & table & "__" & n
        While i < item.Count
            Dim t = item(i)
            If t.Is_("CLUSTERED") OrElse t.Is_("NONCLUSTERED") Then
                i += 1
            ElseIf t.Is_("WITH") AndAlso i + 1 < item.Count AndAlso item(i + 1).Kind = TokKind.LParen Then
                i = MatchParen(item, i + 1) + 1
            ElseIf t.Is_("WITH") OrElse (t.Is_("ON") AndAlso i + 1 < item.Count AndAlso Not item(i + 1).Is_("DELETE") AndAlso Not item(i + 1).Is_("UPDATE")) Then
                i += 2
            ElseIf t.Is_("NOT") AndAlso i + 1 < item.Count AndAlso item(i + 1).Is_("FOR") Then
                i += 3
            Else
                If (k.Kind = "PK" OrElse k.Kind = "UQ") AndAlso t.Kind = TokKind.LParen AndAlso k.Columns.Count = 0 Then
                    Dim e = MatchParen(item, i)
                    For j = i + 1 To e - 1
                        If item(j).IsName AndAlso Not item(j).Is_("ASC") AndAlso Not item(j).Is_("DESC") Then k.Columns.Add(item(j).Text)
                    Next
                End If
                body.Add(t) : i += 1
            End If
        End While
        k.Body = tr.Translate(body).Trim
        Return k
    End Function
End Class
