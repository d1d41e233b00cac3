''' <summary>
''' Typed DataSet of the server lists (clServerSet and clServerSetDBSMS; the DB and SMS columns
''' stay empty for Business and Enterprise). Only the members the settings classes call: the
''' table, its New and Add row methods, and each column with its Is...Null.
''' </summary>
Public Class dsServerSet
    Inherits DataSet

    ''' <summary>
    ''' Created once with each dsServerSet and exposed read-only, so every caller reaches the same
    ''' table instance that the constructor then registers in Tables.
    ''' </summary>
    Public ReadOnly Property tblServers As New tblServersDataTable

    Public Sub New()
        ' The name given here becomes DataSetName, which WriteXml uses as the root element name of
        ' the XML it writes.
        MyBase.New("dsServerSet")
        ' Without this the table would stand alone: it would not be in Tables, and whole-set
        ' operations such as WriteXml, ReadXml, Clear and AcceptChanges would not reach its rows.
        Tables.Add(tblServers)
    End Sub

    ''' <summary>
    ''' The typed table. It passes clTypedTable a factory that makes a tblServersRow from a
    ''' DataRowBuilder, followed by its columns as name and type pairs.
    ''' </summary>
    Public Class tblServersDataTable
        Inherits clTypedTable(Of tblServersRow)

        Public Sub New()
            ' Each name here is the exact string a row property below indexes by. DataRow looks
            ' columns up by name at run time, so renaming only one side makes that property's get,
            ' set and Is...Null throw ArgumentException. Each type matches the cast in its getter:
            ' Port and the Operator columns are Integer, ActiveServer, VPNMode and the Filter
            ' columns are Boolean, and the rest are String.
            MyBase.New("tblServers", Function(b) New tblServersRow(b), _
                "ServerName", GetType(String), "ServerLocation", GetType(String), _
                "UserName", GetType(String), "Password", GetType(String), "Port", GetType(Integer), _
                "ActiveServer", GetType(Boolean), "VPNMode", GetType(Boolean), _
                "DatabaseName", GetType(String), "TableName", GetType(String), _
                "Filter1", GetType(Boolean), "Filter2", GetType(Boolean), _
                "Filter3", GetType(Boolean), "Filter4", GetType(Boolean), _
                "Field1", GetType(String), "Field2", GetType(String), "Field3", GetType(String), _
                "Field4", GetType(String), "Operator1", GetType(Integer), _
                "Operator2", GetType(Integer), "Operator3", GetType(Integer), _
                "Operator4", GetType(Integer), "FiltText1", GetType(String), _
                "FiltText2", GetType(String), "FiltText3", GetType(String), _
                "FiltText4", GetType(String), "NameField", GetType(String), _
                "CellField", GetType(String), "CompanyField", GetType(String), _
                "SortField", GetType(String))
        End Sub

        Public Function NewtblServersRow() As tblServersRow
            ' Returns a detached row with this table's columns. It is not in Rows until it is
            ' passed to AddtblServersRow. The cast succeeds only when NewRow returns a
            ' tblServersRow, and throws InvalidCastException otherwise.
            Return CType(NewRow(), tblServersRow)
        End Function

        Public Sub AddtblServersRow(ByVal row As tblServersRow)
            ' DataRowCollection.Add throws ArgumentException for a row that already belongs to
            ' this table or that was made by another table, so each row from NewtblServersRow can
            ' be added once.
            Rows.Add(row)
        End Sub
    End Class

    ''' <summary>
    ''' Each property reads or writes one column by name. The getters do not handle DBNull, so each
    ''' one is paired with an Is...Null method that callers test first when a column may be unset.
    ''' </summary>
    Public Class tblServersRow
        Inherits DataRow

        ''' <summary>
        ''' DataRowBuilder instances come only from the table's own row creation, so code outside
        ''' this assembly obtains rows through NewtblServersRow rather than this constructor.
        ''' </summary>
        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ServerName() As String
            Get
                ' CType of DBNull to String throws InvalidCastException instead of giving Nothing
                ' or an empty string. Call IsServerNameNull first when the column may never have
                ' been set.
                Return CType(Me("ServerName"), String)
            End Get
            Set(ByVal value As String)
                ' On a row that is already added and accepted, assigning a value marks the row
                ' Modified. On a detached row it only stores the value.
                Me("ServerName") = value
            End Set
        End Property
        Public Function IsServerNameNull() As Boolean
            ' DataRow.IsNull is True exactly when the column holds DBNull, the one value the
            ' ServerName getter cannot return.
            Return IsNull("ServerName")
        End Function

        Public Property ServerLocation() As String
            Get
                Return CType(Me("ServerLocation"), String)
            End Get
            Set(ByVal value As String)
                Me("ServerLocation") = value
            End Set
        End Property
        Public Function IsServerLocationNull() As Boolean
            Return IsNull("ServerLocation")
        End Function

        Public Property UserName() As String
            Get
                Return CType(Me("UserName"), String)
            End Get
            Set(ByVal value As String)
                Me("UserName") = value
            End Set
        End Property
        Public Function IsUserNameNull() As Boolean
            Return IsNull("UserName")
        End Function

        Public Property Password() As String
            Get
                Return CType(Me("Password"), String)
            End Get
            Set(ByVal value As String)
                Me("Password") = value
            End Set
        End Property
        Public Function IsPasswordNull() As Boolean
            Return IsNull("Password")
        End Function

        Public Property Port() As Integer
            Get
                ' An unset Port does not read as 0, because CType of DBNull to Integer throws
                ' InvalidCastException. A row whose Port holds DBNull makes this getter throw
                ' while IsPortNull returns True, so a caller that wants a default port must test
                ' IsPortNull first.
                Return CType(Me("Port"), Integer)
            End Get
            Set(ByVal value As Integer)
                ' No range check is made here, so 0 or a negative number is stored as given.
                Me("Port") = value
            End Set
        End Property
        Public Function IsPortNull() As Boolean
            Return IsNull("Port")
        End Function

        Public Property ActiveServer() As Boolean
            Get
                ' A DBNull in this Boolean column throws on reading instead of giving False. An
                ' unset ActiveServer can therefore only be told apart from False through
                ' IsActiveServerNull.
                Return CType(Me("ActiveServer"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ActiveServer") = value
            End Set
        End Property
        Public Function IsActiveServerNull() As Boolean
            Return IsNull("ActiveServer")
        End Function

        Public Property VPNMode() As Boolean
            Get
                ' VPNMode follows the same rule as ActiveServer: DBNull throws, so test
                ' IsVPNModeNull before reading.
                Return CType(Me("VPNMode"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("VPNMode") = value
            End Set
        End Property
        Public Function IsVPNModeNull() As Boolean
            Return IsNull("VPNMode")
        End Function

        Public Property DatabaseName() As String
            Get
                Return CType(Me("DatabaseName"), String)
            End Get
            Set(ByVal value As String)
                Me("DatabaseName") = value
            End Set
        End Property
        Public Function IsDatabaseNameNull() As Boolean
            Return IsNull("DatabaseName")
        End Function

        Public Property TableName() As String
            Get
                Return CType(Me("TableName"), String)
            End Get
            Set(ByVal value As String)
                Me("TableName") = value
            End Set
        End Property
        Public Function IsTableNameNull() As Boolean
            Return IsNull("TableName")
        End Function

        Public Property Filter1() As Boolean
            Get
                ' Filter1 to Filter4, Field1 to Field4, Operator1 to Operator4 and FiltText1 to
                ' FiltText4 are four numbered sets of columns built on the same pattern. Each
                ' getter throws on DBNull like the others.
                Return CType(Me("Filter1"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Filter1") = value
            End Set
        End Property
        Public Function IsFilter1Null() As Boolean
            Return IsNull("Filter1")
        End Function

        Public Property Filter2() As Boolean
            Get
                Return CType(Me("Filter2"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Filter2") = value
            End Set
        End Property
        Public Function IsFilter2Null() As Boolean
            Return IsNull("Filter2")
        End Function

        Public Property Filter3() As Boolean
            Get
                Return CType(Me("Filter3"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Filter3") = value
            End Set
        End Property
        Public Function IsFilter3Null() As Boolean
            Return IsNull("Filter3")
        End Function

        Public Property Filter4() As Boolean
            Get
                Return CType(Me("Filter4"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Filter4") = value
            End Set
        End Property
        Public Function IsFilter4Null() As Boolean
            Return IsNull("Filter4")
        End Function

        Public Property Field1() As String
            Get
                ' Field1 to Field4 are String columns. Their values are only stored and returned
                ' here, and nothing in this class checks their contents.
                Return CType(Me("Field1"), String)
            End Get
            Set(ByVal value As String)
                Me("Field1") = value
            End Set
        End Property
        Public Function IsField1Null() As Boolean
            Return IsNull("Field1")
        End Function

        Public Property Field2() As String
            Get
                Return CType(Me("Field2"), String)
            End Get
            Set(ByVal value As String)
                Me("Field2") = value
            End Set
        End Property
        Public Function IsField2Null() As Boolean
            Return IsNull("Field2")
        End Function

        Public Property Field3() As String
            Get
                Return CType(Me("Field3"), String)
            End Get
            Set(ByVal value As String)
                Me("Field3") = value
            End Set
        End Property
        Public Function IsField3Null() As Boolean
            Return IsNull("Field3")
        End Function

        Public Property Field4() As String
            Get
                Return CType(Me("Field4"), String)
            End Get
            Set(ByVal value As String)
                Me("Field4") = value
            End Set
        End Property
        Public Function IsField4Null() As Boolean
            Return IsNull("Field4")
        End Function

        Public Property Operator1() As Integer
            Get
                ' Operator values are plain Integers. This class limits them to no range, so an
                ' Operator column holding DBNull throws here, while any integer at all is returned
                ' unchanged.
                Return CType(Me("Operator1"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Operator1") = value
            End Set
        End Property
        Public Function IsOperator1Null() As Boolean
            Return IsNull("Operator1")
        End Function

        Public Property Operator2() As Integer
            Get
                Return CType(Me("Operator2"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Operator2") = value
            End Set
        End Property
        Public Function IsOperator2Null() As Boolean
            Return IsNull("Operator2")
        End Function

        Public Property Operator3() As Integer
            Get
                Return CType(Me("Operator3"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Operator3") = value
            End Set
        End Property
        Public Function IsOperator3Null() As Boolean
            Return IsNull("Operator3")
        End Function

        Public Property Operator4() As Integer
            Get
                Return CType(Me("Operator4"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Operator4") = value
            End Set
        End Property
        Public Function IsOperator4Null() As Boolean
            Return IsNull("Operator4")
        End Function

        Public Property FiltText1() As String
            Get
                ' FiltText1 to FiltText4 store their text exactly as assigned. An empty string is
                ' a value, not a null, so IsFiltText1Null is False for it.
                Return CType(Me("FiltText1"), String)
            End Get
            Set(ByVal value As String)
                Me("FiltText1") = value
            End Set
        End Property
        Public Function IsFiltText1Null() As Boolean
            Return IsNull("FiltText1")
        End Function

        Public Property FiltText2() As String
            Get
                Return CType(Me("FiltText2"), String)
            End Get
            Set(ByVal value As String)
                Me("FiltText2") = value
            End Set
        End Property
        Public Function IsFiltText2Null() As Boolean
            Return IsNull("FiltText2")
        End Function

        Public Property FiltText3() As String
            Get
                Return CType(Me("FiltText3"), String)
            End Get
            Set(ByVal value As String)
                Me("FiltText3") = value
            End Set
        End Property
        Public Function IsFiltText3Null() As Boolean
            Return IsNull("FiltText3")
        End Function

        Public Property FiltText4() As String
            Get
                Return CType(Me("FiltText4"), String)
            End Get
            Set(ByVal value As String)
                Me("FiltText4") = value
            End Set
        End Property
        Public Function IsFiltText4Null() As Boolean
            Return IsNull("FiltText4")
        End Function

        Public Property NameField() As String
            Get
                ' NameField, CellField, CompanyField and SortField are String columns with the
                ' same DBNull rule: test the matching Is...Null method before reading one that may
                ' be unset.
                Return CType(Me("NameField"), String)
            End Get
            Set(ByVal value As String)
                Me("NameField") = value
            End Set
        End Property
        Public Function IsNameFieldNull() As Boolean
            Return IsNull("NameField")
        End Function

        Public Property CellField() As String
            Get
                Return CType(Me("CellField"), String)
            End Get
            Set(ByVal value As String)
                Me("CellField") = value
            End Set
        End Property
        Public Function IsCellFieldNull() As Boolean
            Return IsNull("CellField")
        End Function

        Public Property CompanyField() As String
            Get
                Return CType(Me("CompanyField"), String)
            End Get
            Set(ByVal value As String)
                Me("CompanyField") = value
            End Set
        End Property
        Public Function IsCompanyFieldNull() As Boolean
            Return IsNull("CompanyField")
        End Function

        Public Property SortField() As String
            Get
                Return CType(Me("SortField"), String)
            End Get
            Set(ByVal value As String)
                Me("SortField") = value
            End Set
        End Property
        Public Function IsSortFieldNull() As Boolean
            Return IsNull("SortField")
        End Function
    End Class

End Class
