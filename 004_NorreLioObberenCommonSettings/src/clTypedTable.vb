''' <summary>
''' Base of the settings files' typed tables: the table is built from its column names and types,
''' and NewRow and ReadXml make rows of the table's own row class.
''' </summary>
Public MustInherit Class clTypedTable(Of TRow As DataRow)
    Inherits DataTable

    Private ReadOnly MakeRow As Func(Of DataRowBuilder, TRow)

    ''' <summary>
    ''' Columns come in pairs: a name, then its type.
    ''' </summary>
    Protected Sub New(ByVal TableName As String, ByVal MakeRow As Func(Of DataRowBuilder, TRow), ByVal ParamArray Columns() As Object)
        MyBase.New(TableName)
        Me.MakeRow = MakeRow
        For i As Integer = 0 To Columns.Length - 2 Step 2
            Me.Columns.Add(CStr(Columns(i)), CType(Columns(i + 1), Type))
        Next
    End Sub

    Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
        Return MakeRow(builder)
    End Function

    Protected Overrides Function GetRowType() As Type
        Return GetType(TRow)
    End Function

End Class
