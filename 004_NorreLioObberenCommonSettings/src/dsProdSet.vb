''' <summary>
''' Typed DataSet of the registration file (clProdSet). Only the members the settings classes
''' call: the table, its New and Add row methods, and each column with its Is...Null.
''' </summary>
Public Class dsProdSet
    Inherits DataSet

    ''' <summary>
    ''' The one table instance, made before New runs; New registers it so ReadXml can fill it.
    ''' </summary>
    Public ReadOnly Property tblProdSet As New tblProdSetDataTable

    Public Sub New()
        MyBase.New("dsProdSet")
        ' Unregistered, the table would match nothing under IgnoreSchema and the read would load
        ' no rows.
        Tables.Add(tblProdSet)
    End Sub

    Public Class tblProdSetDataTable
        Inherits clTypedTable(Of tblProdSetRow)

        Public Sub New()
            ' Four string columns; the file's element names must be ProdID, InstallKey, HDDSerial
            ' and Company exactly, or their values are skipped on read.
            MyBase.New("tblProdSet", Function(b) New tblProdSetRow(b), _
                "ProdID", GetType(String), "InstallKey", GetType(String), _
                "HDDSerial", GetType(String), "Company", GetType(String))
        End Sub

        Public Function NewtblProdSetRow() As tblProdSetRow
            ' The cast is valid because every row comes from the lambda passed in New.
            Return CType(NewRow(), tblProdSetRow)
        End Function

        Public Sub AddtblProdSetRow(ByVal row As tblProdSetRow)
            Rows.Add(row)
        End Sub
    End Class

    Public Class tblProdSetRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ProdID() As String
            Get
                ' Throws when ProdID is DBNull, so IsProdIDNull must come first for a file that
                ' may lack it.
                Return CType(Me("ProdID"), String)
            End Get
            Set(ByVal value As String)
                Me("ProdID") = value
            End Set
        End Property
        Public Function IsProdIDNull() As Boolean
            Return IsNull("ProdID")
        End Function

        Public Property InstallKey() As String
            Get
                ' Same DBNull rule; check IsInstallKeyNull before reading.
                Return CType(Me("InstallKey"), String)
            End Get
            Set(ByVal value As String)
                Me("InstallKey") = value
            End Set
        End Property
        Public Function IsInstallKeyNull() As Boolean
            Return IsNull("InstallKey")
        End Function

        Public Property HDDSerial() As String
            Get
                Return CType(Me("HDDSerial"), String)
            End Get
            Set(ByVal value As String)
                Me("HDDSerial") = value
            End Set
        End Property
        Public Function IsHDDSerialNull() As Boolean
            Return IsNull("HDDSerial")
        End Function

        Public Property Company() As String
            Get
                ' The column is named Company, whatever the property is called on the caller's
                ' side.
                Return CType(Me("Company"), String)
            End Get
            Set(ByVal value As String)
                Me("Company") = value
            End Set
        End Property
        Public Function IsCompanyNull() As Boolean
            Return IsNull("Company")
        End Function
    End Class

End Class
