''' <summary>
''' Typed DataSet of the single server setting of Individual (clServerSetIndividual). Only the
''' members the settings classes call: the table, its New and Add row methods, and each column
''' with its Is...Null.
''' </summary>
Public Class dsServerSetBasic
    Inherits DataSet

    ''' <summary>
    ''' Created with each dsServerSetBasic, and the constructor registers it in Tables, so the set
    ''' holds this single table.
    ''' </summary>
    Public ReadOnly Property tblServerSet As New tblServerSetDataTable

    Public Sub New()
        MyBase.New("dsServerSetBasic")
        Tables.Add(tblServerSet)
    End Sub

    Public Class tblServerSetDataTable
        Inherits clTypedTable(Of tblServerSetRow)

        Public Sub New()
            ' These three names are the strings the row properties index by. A name changed on
            ' only one side makes that property throw ArgumentException.
            MyBase.New("tblServerSet", Function(b) New tblServerSetRow(b), _
                "InstanceName", GetType(String), "UserName", GetType(String), _
                "Password", GetType(String))
        End Sub

        Public Function NewtblServerSetRow() As tblServerSetRow
            ' Returns a detached row with this schema. It joins Rows only through
            ' AddtblServerSetRow.
            Return CType(NewRow(), tblServerSetRow)
        End Function

        Public Sub AddtblServerSetRow(ByVal row As tblServerSetRow)
            ' Throws ArgumentException for a row that is already in this table or was made by
            ' another table.
            Rows.Add(row)
        End Sub
    End Class

    Public Class tblServerSetRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property InstanceName() As String
            Get
                ' Throws InvalidCastException when the column holds DBNull. Check
                ' IsInstanceNameNull first, and do the same for UserName and Password below.
                Return CType(Me("InstanceName"), String)
            End Get
            Set(ByVal value As String)
                Me("InstanceName") = value
            End Set
        End Property
        Public Function IsInstanceNameNull() As Boolean
            Return IsNull("InstanceName")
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
    End Class

End Class
