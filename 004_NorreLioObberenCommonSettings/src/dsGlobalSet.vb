''' <summary>
''' Typed DataSet of the global settings file of one edition (clGlobalSet). Only the members the
''' settings classes call: the table, its New and Add row methods, and each column with its
''' Is...Null.
''' </summary>
Public Class dsGlobalSet
    Inherits DataSet

    ''' <summary>
    ''' Created with the DataSet, before New runs; the settings classes reach the table only through
    ''' this property.
    ''' </summary>
    Public ReadOnly Property tblGlobalSet As New tblGlobalSetDataTable

    Public Sub New()
        MyBase.New("dsGlobalSet")
        ' Without this registration, ReadXml with IgnoreSchema finds no matching table and
        ' discards the whole file's data.
        Tables.Add(tblGlobalSet)
    End Sub

    Public Class tblGlobalSetDataTable
        Inherits clTypedTable(Of tblGlobalSetRow)

        Public Sub New()
            ' Sixteen columns give 32 arguments, so the base loop runs i = 0, 2, …, 30, taking the
            ' name from i and the type from i + 1. The names are the file's element names,
            ' MainPanelRigthWidth included, so a respelt name loses the stored value. The types
            ' set how ReadXml converts each element's text.
            MyBase.New("tblGlobalSet", Function(b) New tblGlobalSetRow(b), _
                "ShowOptsDoc", GetType(Boolean), "LastUpdateReminder", GetType(Date), _
                "LastUsedDatabase", GetType(String), "LastUsedUserName", GetType(String), _
                "ErrorSendProdKey", GetType(Boolean), "ErrorContactMe", GetType(Boolean), _
                "ErrorEmailAddress", GetType(String), "MainHeight", GetType(Integer), _
                "MainWidth", GetType(Integer), "MainState", GetType(Integer), _
                "MainPanelLeftWidth", GetType(Integer), "MainPanelRigthWidth", GetType(Integer), _
                "MainPanelBottomHeight", GetType(Integer), _
                "MainSplitContainRightDistance", GetType(Integer), _
                "MainDisplayCriteriaAP", GetType(Integer), _
                "MainDisplayCriteriaAR", GetType(Integer))
        End Sub

        Public Function NewtblGlobalSetRow() As tblGlobalSetRow
            ' Safe to cast because the base class makes every row through the lambda above.
            Return CType(NewRow(), tblGlobalSetRow)
        End Function

        Public Sub AddtblGlobalSetRow(ByVal row As tblGlobalSetRow)
            ' DataRowCollection.Add throws ArgumentException for a row that already belongs to a
            ' table, so each new row can be added once.
            Rows.Add(row)
        End Sub
    End Class

    Public Class tblGlobalSetRow
        Inherits DataRow

        ''' <summary>
        ''' Friend keeps row creation inside the assembly, where the table makes rows through its
        ''' builder.
        ''' </summary>
        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ShowOptsDoc() As Boolean
            Get
                ' A file without ShowOptsDoc leaves DBNull here, and DBNull cannot be cast to
                ' Boolean, so this throws; check IsShowOptsDocNull first to fall back to a
                ' default.
                Return CType(Me("ShowOptsDoc"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                ' The value is stored as Boolean, so WriteXml writes it back as the XML text true
                ' or false.
                Me("ShowOptsDoc") = value
            End Set
        End Property
        ''' <summary>
        ''' IsNull reads only the null state and converts nothing, so it does not throw for a DBNull
        ''' column.
        ''' </summary>
        Public Function IsShowOptsDocNull() As Boolean
            Return IsNull("ShowOptsDoc")
        End Function

        Public Property LastUpdateReminder() As Date
            Get
                ' Throws on DBNull like the other getters; the Date column type is what turns the
                ' stored XML date text back into a Date on read.
                Return CType(Me("LastUpdateReminder"), Date)
            End Get
            Set(ByVal value As Date)
                Me("LastUpdateReminder") = value
            End Set
        End Property
        Public Function IsLastUpdateReminderNull() As Boolean
            Return IsNull("LastUpdateReminder")
        End Function

        Public Property LastUsedDatabase() As String
            Get
                ' Throws on DBNull as well; an empty element in the file and a missing one are
                ' told apart only through IsLastUsedDatabaseNull.
                Return CType(Me("LastUsedDatabase"), String)
            End Get
            Set(ByVal value As String)
                Me("LastUsedDatabase") = value
            End Set
        End Property
        Public Function IsLastUsedDatabaseNull() As Boolean
            Return IsNull("LastUsedDatabase")
        End Function

        Public Property LastUsedUserName() As String
            Get
                ' Reading this without IsLastUsedUserNameNull throws when the file has no such
                ' element.
                Return CType(Me("LastUsedUserName"), String)
            End Get
            Set(ByVal value As String)
                Me("LastUsedUserName") = value
            End Set
        End Property
        Public Function IsLastUsedUserNameNull() As Boolean
            Return IsNull("LastUsedUserName")
        End Function

        Public Property ErrorSendProdKey() As Boolean
            Get
                ' Boolean column: a missing value throws here rather than reading as False.
                Return CType(Me("ErrorSendProdKey"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ErrorSendProdKey") = value
            End Set
        End Property
        Public Function IsErrorSendProdKeyNull() As Boolean
            Return IsNull("ErrorSendProdKey")
        End Function

        Public Property ErrorContactMe() As Boolean
            Get
                ' Same rule as ErrorSendProdKey: check IsErrorContactMeNull first or a missing
                ' value throws.
                Return CType(Me("ErrorContactMe"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ErrorContactMe") = value
            End Set
        End Property
        Public Function IsErrorContactMeNull() As Boolean
            Return IsNull("ErrorContactMe")
        End Function

        Public Property ErrorEmailAddress() As String
            Get
                ' The address is returned exactly as stored; this class checks nothing about its
                ' form.
                Return CType(Me("ErrorEmailAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("ErrorEmailAddress") = value
            End Set
        End Property
        Public Function IsErrorEmailAddressNull() As Boolean
            Return IsNull("ErrorEmailAddress")
        End Function

        Public Property MainHeight() As Integer
            Get
                ' Integer column: DBNull throws InvalidCastException, so a missing height must be
                ' caught through IsMainHeightNull.
                Return CType(Me("MainHeight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainHeight") = value
            End Set
        End Property
        Public Function IsMainHeightNull() As Boolean
            Return IsNull("MainHeight")
        End Function

        Public Property MainWidth() As Integer
            Get
                ' Same DBNull rule as MainHeight.
                Return CType(Me("MainWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainWidth") = value
            End Set
        End Property
        Public Function IsMainWidthNull() As Boolean
            Return IsNull("MainWidth")
        End Function

        Public Property MainState() As Integer
            Get
                ' The integer is returned as stored; this class gives it no meaning and checks no
                ' range.
                Return CType(Me("MainState"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainState") = value
            End Set
        End Property
        Public Function IsMainStateNull() As Boolean
            Return IsNull("MainState")
        End Function

        Public Property MainPanelLeftWidth() As Integer
            Get
                Return CType(Me("MainPanelLeftWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainPanelLeftWidth") = value
            End Set
        End Property
        Public Function IsMainPanelLeftWidthNull() As Boolean
            Return IsNull("MainPanelLeftWidth")
        End Function

        Public Property MainPanelRigthWidth() As Integer
            Get
                ' The property keeps the column's spelling, since that string is the XML element
                ' name read from and written to the file.
                Return CType(Me("MainPanelRigthWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainPanelRigthWidth") = value
            End Set
        End Property
        Public Function IsMainPanelRigthWidthNull() As Boolean
            Return IsNull("MainPanelRigthWidth")
        End Function

        Public Property MainPanelBottomHeight() As Integer
            Get
                ' Missing values throw here; callers check IsMainPanelBottomHeightNull first.
                Return CType(Me("MainPanelBottomHeight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainPanelBottomHeight") = value
            End Set
        End Property
        Public Function IsMainPanelBottomHeightNull() As Boolean
            Return IsNull("MainPanelBottomHeight")
        End Function

        Public Property MainSplitContainRightDistance() As Integer
            Get
                ' Throws on DBNull like every typed getter in this row.
                Return CType(Me("MainSplitContainRightDistance"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainSplitContainRightDistance") = value
            End Set
        End Property
        Public Function IsMainSplitContainRightDistanceNull() As Boolean
            Return IsNull("MainSplitContainRightDistance")
        End Function

        Public Property MainDisplayCriteriaAP() As Integer
            Get
                ' Returned as stored; this class checks no range.
                Return CType(Me("MainDisplayCriteriaAP"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainDisplayCriteriaAP") = value
            End Set
        End Property
        Public Function IsMainDisplayCriteriaAPNull() As Boolean
            Return IsNull("MainDisplayCriteriaAP")
        End Function

        Public Property MainDisplayCriteriaAR() As Integer
            Get
                ' Same DBNull rule: check IsMainDisplayCriteriaARNull before reading.
                Return CType(Me("MainDisplayCriteriaAR"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("MainDisplayCriteriaAR") = value
            End Set
        End Property
        Public Function IsMainDisplayCriteriaARNull() As Boolean
            Return IsNull("MainDisplayCriteriaAR")
        End Function
    End Class

End Class
