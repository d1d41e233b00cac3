''' <summary>
''' Typed DataSet of the install and lease GUID files (clProdSet). Only the members the settings
''' classes call: the table, its New and Add row methods, each column, and IsGUIDNull.
''' </summary>
Public Class dsGProdSet
    Inherits DataSet

    ''' <summary>
    ''' The table exists before New runs, and this property always returns that same instance, so
    ''' the table New registers is the one ReadXml fills and callers read.
    ''' </summary>
    Public ReadOnly Property tblGProdSet As New tblGProdSetDataTable

    Public Sub New()
        MyBase.New("dsGProdSet")
        ' ReadXml with XmlReadMode.IgnoreSchema drops data that matches no table already in the
        ' DataSet, so without this line every read would leave the table empty.
        Tables.Add(tblGProdSet)
    End Sub

    Public Class tblGProdSetDataTable
        Inherits clTypedTable(Of tblGProdSetRow)

        Public Sub New()
            ' Each name is also the XML element name in the file, so renaming a column leaves
            ' values in existing files unread. NewRowFromBuilder calls the lambda, so every row,
            ' whether from NewRow or from ReadXml, is a tblGProdSetRow.
            MyBase.New("tblGProdSet", Function(b) New tblGProdSetRow(b), _
                "GUID", GetType(String), "Set1", GetType(String), "Set2", GetType(String), _
                "Set3", GetType(String), "Set4", GetType(String), "Set5", GetType(String), _
                "Set6", GetType(String))
        End Sub

        Public Function NewtblGProdSetRow() As tblGProdSetRow
            ' The cast holds because the base class builds every row through the lambda given in
            ' New.
            Return CType(NewRow(), tblGProdSetRow)
        End Function

        Public Sub AddtblGProdSetRow(ByVal row As tblGProdSetRow)
            Rows.Add(row)
        End Sub
    End Class

    Public Class tblGProdSetRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property GUID() As String
            Get
                ' A GUID absent from the file stays DBNull, which VB cannot convert to String, so
                ' this getter throws unless IsGUIDNull is checked first.
                Return CType(Me("GUID"), String)
            End Get
            Set(ByVal value As String)
                Me("GUID") = value
            End Set
        End Property
        Public Function IsGUIDNull() As Boolean
            Return IsNull("GUID")
        End Function

        Public Property Set1() As String
            Get
                ' Set1 to Set6 have no Is...Null check, so reading one that the file lacks throws
                ' just as GUID does.
                Return CType(Me("Set1"), String)
            End Get
            Set(ByVal value As String)
                Me("Set1") = value
            End Set
        End Property

        Public Property Set2() As String
            Get
                Return CType(Me("Set2"), String)
            End Get
            Set(ByVal value As String)
                Me("Set2") = value
            End Set
        End Property

        Public Property Set3() As String
            Get
                Return CType(Me("Set3"), String)
            End Get
            Set(ByVal value As String)
                Me("Set3") = value
            End Set
        End Property

        Public Property Set4() As String
            Get
                Return CType(Me("Set4"), String)
            End Get
            Set(ByVal value As String)
                Me("Set4") = value
            End Set
        End Property

        Public Property Set5() As String
            Get
                Return CType(Me("Set5"), String)
            End Get
            Set(ByVal value As String)
                Me("Set5") = value
            End Set
        End Property

        Public Property Set6() As String
            Get
                Return CType(Me("Set6"), String)
            End Get
            Set(ByVal value As String)
                Me("Set6") = value
            End Set
        End Property
    End Class

End Class
