''' <summary>
''' Typed DataSet of the lease file of Business and Enterprise (clProdSet). Only the members the
''' settings classes call: the table, its New and Add row methods, each column, and IsProdIDNull.
''' </summary>
Public Class dsProdSetL
    Inherits DataSet

    ''' <summary>
    ''' Made before New runs; GetPRODLease reads row 0 of this table, and an empty table makes that
    ''' throw, which its Catch treats as never checked.
    ''' </summary>
    Public ReadOnly Property tblProdSetL As New tblProdSetLDataTable

    Public Sub New()
        MyBase.New("dsProdSetL")
        ' With IgnoreSchema, ReadXml discards data for any table not registered here, so this line
        ' must stay.
        Tables.Add(tblProdSetL)
    End Sub

    Public Class tblProdSetLDataTable
        Inherits clTypedTable(Of tblProdSetLRow)

        Public Sub New()
            ' Nine columns: ProdID, then two groups of four that GetPRODLease passes to
            ' ReadLeaseValue, Set1 to Set4 for the last check date and Set5 to Set8 for the error
            ' count.
            MyBase.New("tblProdSetL", Function(b) New tblProdSetLRow(b), _
                "ProdID", GetType(String), "Set1", GetType(String), "Set2", GetType(String), _
                "Set3", GetType(String), "Set4", GetType(String), "Set5", GetType(String), _
                "Set6", GetType(String), "Set7", GetType(String), "Set8", GetType(String))
        End Sub

        Public Function NewtblProdSetLRow() As tblProdSetLRow
            Return CType(NewRow(), tblProdSetLRow)
        End Function

        Public Sub AddtblProdSetLRow(ByVal row As tblProdSetLRow)
            Rows.Add(row)
        End Sub
    End Class

    Public Class tblProdSetLRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ProdID() As String
            Get
                ' Holds the product ID encrypted with the lease GUID; GetPRODLease decrypts it and
                ' rejects the record when it differs from ProductID.
                Return CType(Me("ProdID"), String)
            End Get
            Set(ByVal value As String)
                Me("ProdID") = value
            End Set
        End Property
        Public Function IsProdIDNull() As Boolean
            Return IsNull("ProdID")
        End Function

        Public Property Set1() As String
            Get
                ' Set1 is the encrypted yyyyMMdd text of the last check. A getter on a missing Set
                ' column throws, and GetPRODLease's Catch then resets the lease to never checked.
                Return CType(Me("Set1"), String)
            End Get
            Set(ByVal value As String)
                Me("Set1") = value
            End Set
        End Property

        Public Property Set2() As String
            Get
                ' Set2, Set3 and Set4 are the hash chain of Set1's plain text. For a count of "3"
                ' the chain is a = SHA-512 of "3", b = SHA-512 of "3" & a and c = SHA-512 of "3" &
                ' b, and ReadLeaseValue fails if any of the three differs.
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
                ' Set5 is the encrypted error count, which GetPRODLease converts with CInt once
                ' its chain in Set6 to Set8 matches.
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

        Public Property Set7() As String
            Get
                Return CType(Me("Set7"), String)
            End Get
            Set(ByVal value As String)
                Me("Set7") = value
            End Set
        End Property

        Public Property Set8() As String
            Get
                Return CType(Me("Set8"), String)
            End Get
            Set(ByVal value As String)
                Me("Set8") = value
            End Set
        End Property
    End Class

End Class
