' Part of the stand-in for the vendor's and the SMS gateway's web services: the data files of the
' stand-in's data folder. Each is a plain DataSet XML file (root element = the file's set, one
' element per row, one child element per column, all values as text), so a row is added by hand by
' copying an element.
Friend Module DataFiles

    ''' <summary>
    ''' Reads a data file's table; a missing file or column reads as empty.
    ''' </summary>
    Friend Function Load(ByVal fileName As String, ByVal setName As String, ByVal tableName As String, ByVal ParamArray columns() As String) As DataTable
        Dim ds As New DataSet(setName)
        Dim filePath As String = Path.Combine(Program.DataFolder, fileName)
        If File.Exists(filePath) Then ds.ReadXml(filePath)
        If Not ds.Tables.Contains(tableName) Then ds.Tables.Add(tableName)
        Dim table As DataTable = ds.Tables(tableName)
        For Each column As String In columns
            If Not table.Columns.Contains(column) Then table.Columns.Add(column)
        Next
        Return table
    End Function

    Friend Sub Save(ByVal table As DataTable, ByVal fileName As String)
        table.DataSet.WriteXml(Path.Combine(Program.DataFolder, fileName))
    End Sub

    ''' <summary>
    ''' The next free ID of a table whose ID column holds whole numbers.
    ''' </summary>
    Friend Function NextID(ByVal table As DataTable) As Long
        Dim largest As Long = 0
        For Each row As DataRow In table.Rows
            largest = Math.Max(largest, ToLong(row("ID")))
        Next
        Return largest + 1
    End Function

    Friend Function ToLong(ByVal value As Object) As Long
        Dim result As Long
        If value Is DBNull.Value OrElse Not Long.TryParse(CStr(value), result) Then Return 0
        Return result
    End Function

    Friend Function Text(ByVal value As Object) As String
        Return If(value Is DBNull.Value, "", CStr(value))
    End Function

    Friend Function ToDate(ByVal value As Object) As Date
        Return XmlConvert.ToDateTime(Text(value), XmlDateTimeSerializationMode.Unspecified)
    End Function

    Friend Function FromDate(ByVal value As Date) As String
        Return value.ToString("yyyy-MM-ddTHH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
