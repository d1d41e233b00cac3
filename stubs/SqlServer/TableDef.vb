' Stands in for Microsoft SQL Server: a table's definition - columns, named DEFAULT, PRIMARY KEY,
' and named FOREIGN KEY and CHECK constraints - read from T-SQL or from the SQLite text that this
' server stored, and written back as SQLite's CREATE TABLE.

Public Class ColumnDef
    Public Name As String
    Public TypeName As String = ""
    Public NotNull As Boolean
    Public DefaultName As String
    Public DefaultSql As String
    Public PkName As String
    Public IsPk As Boolean
    Public Const LengthCheck As String = "__length__"

    Public ReadOnly Property IsText As Boolean
        Get
            Dim u = TypeName.ToUpperInvariant
            Return u.Contains("CHAR") OrElse u.Contains("TEXT")
        End Get
    End Property

    Public Function ToSql() As String
        Dim sb As New StringBuilder(QuoteId(Name))
        sb.Append(" ").Append(TypeName)
        If IsPk Then
            If PkName IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(QuoteId(PkName))
            sb.Append(" PRIMARY KEY")
        End If
        If NotNull Then sb.Append(" NOT NULL")
        If DefaultSql IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(QuoteId(DefaultName)).Append(" DEFAULT ").Append(DefaultSql)
        If IsText Then sb.Append(" COLLATE NOCASE")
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
    ''' <summary>PK, F or C, as sysobjects names them.</summary>
    Public Kind As String
    ''' <summary>The SQLite text after the name.</summary>
    Public Body As String

    Public Function ToSql() As String
        Return "CONSTRAINT " & QuoteId(Name) & " " & Body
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
            If c.DefaultName IsNot Nothing Then l.Add({c.DefaultName, "D"})
        Next
        For Each k In Constraints
            l.Add({k.Name, k.Kind})
        Next
        Return l
    End Function

    ''' <summary>Reads "CREATE TABLE name ( ... )" from its tokens; tr carries expressions over.</summary>
    Public Shared Function Parse(toks As List(Of Tok), tr As Translator) As TableDef
        Dim i = toks.FindIndex(Function(t) t.Kind = TokKind.LParen)
        Dim d As New TableDef
        d.Name = toks.Take(i).Skip(2).Where(Function(t) t.IsName).Last.Text
        For Each item In SplitCommas(toks, i + 1, MatchParen(toks, i) - 1)
            If item(0).Is_("CONSTRAINT") Then
                d.Constraints.Add(ParseConstraint(item, tr))
            Else
                d.Columns.Add(ParseColumn(item, d.Name, tr))
            End If
        Next
        Return d
    End Function

    Public Shared Function ParseColumn(item As List(Of Tok), table As String, tr As Translator) As ColumnDef
        Dim c As New ColumnDef
        c.Name = item(0).Text
        Dim i = 1
        c.TypeName = ReadTypeName(item, i)
        Dim pendingName As String = Nothing
        While i < item.Count
            Dim t = item(i)
            If t.Is_("CONSTRAINT") AndAlso item(i + 1).Text.StartsWith(ColumnDef.LengthCheck) Then
                i = MatchParen(item, i + 3) + 1
            ElseIf t.Is_("CONSTRAINT") Then
                pendingName = item(i + 1).Text : i += 2
            ElseIf t.Is_("NOT") AndAlso i + 1 < item.Count AndAlso item(i + 1).Is_("NULL") Then
                c.NotNull = True : i += 2
            ElseIf t.Is_("NULL") Then
                i += 1
            ElseIf t.Is_("PRIMARY") Then
                c.IsPk = True : c.PkName = pendingName : pendingName = Nothing : i += 2
            ElseIf t.Is_("DEFAULT") Then
                ' Only the one token after DEFAULT is read. A default written as (0) or GETDATE(),
                ' which SQL Server accepts, therefore ends in error 102 here.
                c.DefaultSql = tr.Translate(item, i + 1, i + 1).Trim
                ' SQL Server adds a generated suffix to the default's system name; this stub
                ' leaves it off.
                c.DefaultName = If(pendingName, "DF__" & table & "__" & c.Name)
                pendingName = Nothing : i += 2
            ElseIf t.Is_("COLLATE") Then
                ' The column's COLLATE clause is skipped, so its text keeps NOCASE whatever
                ' collation was named.
                i += 2
            Else
                ' Column options such as IDENTITY, UNIQUE or CHECK, and CLUSTERED after PRIMARY
                ' KEY, end in error 102 here, though SQL Server accepts them.
                Throw New TdsException(102, "Incorrect syntax near '" & t.Text & "'.", 15)
            End If
        End While
        Return c
    End Function

    ''' <summary>A table constraint: CONSTRAINT name PRIMARY KEY | FOREIGN KEY | CHECK ...</summary>
    Public Shared Function ParseConstraint(item As List(Of Tok), tr As Translator) As ConstraintDef
        Dim kindWord = item(2).Upper
        Return New ConstraintDef With {.Name = item(1).Text, .Kind = If(kindWord = "PRIMARY", "PK", If(kindWord = "FOREIGN", "F", "C")), .Body = tr.Translate(item, 2, item.Count - 1).Trim}
    End Function
End Class
