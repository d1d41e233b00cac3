''' <summary>
''' Typed DataSet of the SMS gateway account (clServerSetSMS). Only the members the settings
''' classes call: the table, its New and Add row methods, and each column with its Is...Null.
''' </summary>
Public Class dsServerSetSMS
    Inherits DataSet

    ''' <summary>
    ''' Created with each dsServerSetSMS and registered in Tables by the constructor, so whole-set
    ''' operations reach this table.
    ''' </summary>
    Public ReadOnly Property tblServerSetSMS As New tblServerSetSMSDataTable

    Public Sub New()
        MyBase.New("dsServerSetSMS")
        Tables.Add(tblServerSetSMS)
    End Sub

    Public Class tblServerSetSMSDataTable
        Inherits clTypedTable(Of tblServerSetSMSRow)

        Public Sub New()
            ' LastReplyID is the only column that is not a String. It is listed with GetType(Long)
            ' to match the cast in its getter.
            MyBase.New("tblServerSetSMS", Function(b) New tblServerSetSMSRow(b), _
                "UserName", GetType(String), "Password", GetType(String), _
                "LastReplyID", GetType(Long))
        End Sub

        Public Function NewtblServerSetSMSRow() As tblServerSetSMSRow
            ' Returns a detached row that joins Rows only through AddtblServerSetSMSRow.
            Return CType(NewRow(), tblServerSetSMSRow)
        End Function

        Public Sub AddtblServerSetSMSRow(ByVal row As tblServerSetSMSRow)
            ' Throws ArgumentException for a row already in this table or made by another table.
            Rows.Add(row)
        End Sub
    End Class

    Public Class tblServerSetSMSRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property UserName() As String
            Get
                ' Like every getter here, this throws on DBNull, so check IsUserNameNull first.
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

        Public Property LastReplyID() As Long
            Get
                ' An unset LastReplyID does not read as 0, because CType of DBNull to Long throws
                ' InvalidCastException. Test IsLastReplyIDNull before reading it.
                Return CType(Me("LastReplyID"), Long)
            End Get
            Set(ByVal value As Long)
                Me("LastReplyID") = value
            End Set
        End Property
        Public Function IsLastReplyIDNull() As Boolean
            Return IsNull("LastReplyID")
        End Function
    End Class

End Class
