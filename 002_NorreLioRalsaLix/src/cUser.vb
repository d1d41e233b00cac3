Option Strict On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security

Friend Class cUser

    '---- declare field variables ----

    Dim m_Password As String
    ''' <summary>
    ''' Name has no initializer, so it is Nothing until assigned, unlike the contact and location
    ''' strings below, which start as empty strings.
    ''' </summary>
    Friend Name As String
    ''' <summary>
    ''' CellNumber and Email start as empty strings rather than Nothing, so string methods can be
    ''' called on a fresh instance without a null check.
    ''' </summary>
    Friend CellNumber As String = ""
    Friend Email As String = ""
    Friend IsLockedOut As Boolean ' default false for new instance
    Friend IsMustChange As Boolean ' default false for new instance
    Friend IsDefaultUser As Boolean 'Default false for new instance 
    ''' <summary>
    ''' LastLogon is stamped with the local clock time when the object is constructed, so a new
    ''' instance reports its creation moment until a stored value is copied over it.
    ''' </summary>
    Friend LastLogon As Date = Now
    ''' <summary>
    ''' Filled by UpdateDefaultLocation; it starts empty so it can be read before that call runs.
    ''' </summary>
    Friend DefaultInvLocation As String = ""

    ''' <summary>
    ''' Gates the UserName setter: once this is True, assigning UserName throws, so code that loads
    ''' a saved user must assign UserName before setting this flag to True.
    ''' </summary>
    Friend m_IsInDatabase As Boolean

    'FOR INVOICE CLASS
    Dim m_UserName As String  'key
    ''' <summary>
    ''' strUserName is a separate string from m_UserName; nothing in this class copies one into the
    ''' other, and UpdateDefaultLocation looks users up by m_UserName only.
    ''' </summary>
    Friend strUserName As String = ""
    ''' <summary>
    ''' Each of these number strings starts as an empty string rather than Nothing.
    ''' </summary>
    Friend InvNumber As String = ""
    Friend SONumber As String = ""
    Friend QuoteNumber As String = ""
    Friend PINumber As String = ""
    Friend PONumber As String = ""
    Friend RCNumber As String = ""
    Friend DPNumber As String = ""
    Friend JENumber As String = ""
    Friend CNNumber As String = ""
    Friend DNNumber As String = ""
    Friend RQNumber As String = ""
    Friend QuSysNumber As String = ""
    Friend GRVNumber As String = ""
    Friend TKNumber As String = ""
    Friend SHNumber As String = ""
    Friend MSNumber As String = ""
    ''' <summary>
    ''' IsAdmin defaults to False; when True every access property getter below returns True
    ''' regardless of its stored flag, so every HasAny aggregate is True as well.
    ''' </summary>
    Friend IsAdmin As Boolean

    'Access Rights Fields
    'OverAll Hierarchy (First Level)
    'Company
    Private m_CoFileHandling As Boolean
    Private m_CompanySetup As Boolean
    Private m_CompanyAdmin As Boolean
    Private m_MainSummary As Boolean

    'General Ledger
    Private m_GLAccounts As Boolean
    Private m_GLDepartments As Boolean
    Private m_GLAcctSets As Boolean
    Private m_GLJournalCodes As Boolean
    Private m_SubLedger As Boolean
    Private m_GLJourEnt As Boolean
    Private m_GLBankTrans As Boolean
    Private m_GLDepositSlips As Boolean
    Private m_GLRecon As Boolean
    Private m_GLReports As Boolean

    'Accounts Payable
    Private m_APVendors As Boolean
    Private m_APPurchaseInvoices As Boolean
    Private m_APPurchaseOrders As Boolean
    Private m_APPurchaseRequisitions As Boolean
    Private m_APPayments As Boolean
    Private m_APBrowser As Boolean
    Private m_APPayTaxes As Boolean
    Private m_APBatches As Boolean
    Private m_APReports As Boolean

    'Accounts Receivable
    Private m_ARCustomers As Boolean
    Private m_ARCreditControl As Boolean
    Private m_ARSalesPersons As Boolean
    Private m_ARSalesInvoices As Boolean
    Private m_ARSalesOrders As Boolean
    Private m_ARSalesQuotes As Boolean
    Private m_ARSalesQuSystem As Boolean
    Private m_ARCycle As Boolean
    Private m_ARInterest As Boolean
    Private m_ARCollectLetters As Boolean
    Private m_ARReceipts As Boolean
    Private m_ARBrowser As Boolean
    Private m_ARBatches As Boolean
    Private m_ARReports As Boolean
    Private m_AREmail As Boolean

    'Inventory
    Private m_InvItems As Boolean
    Private m_InvPricelists As Boolean
    Private m_InvLocations As Boolean
    Private m_InvCategories As Boolean
    Private m_InvAssembly As Boolean
    Private m_InvAdjustments As Boolean
    Private m_InvTransfer As Boolean
    Private m_InvCount As Boolean
    Private m_InvCountPDT As Boolean
    Private m_InvReports As Boolean

    'Warehouse
    Private m_WHReceiving As Boolean
    Private m_WHPickTickets As Boolean
    Private m_WHPrintPickTickets As Boolean
    Private m_WHStockPick As Boolean
    Private m_WHInvBrowser As Boolean
    Private m_WHShipments As Boolean
    Private m_WHPrintPackSlips As Boolean
    Private m_WHContainers As Boolean
    Private m_WHPrintManifests As Boolean
    Private m_WHShipmentBrowser As Boolean
    Private m_WHReports As Boolean

    'Business Manager
    Private m_BusManager As Boolean
    Private m_Cashbook As Boolean
    Private m_Centers As Boolean
    Private m_Templates As Boolean
    Private m_JobCost As Boolean
    Private m_Files As Boolean
    Private m_BusinessReports As Boolean


    'Sms Terminal
    Private m_SMSMessages As Boolean
    Private m_SMSReminders As Boolean
    Private m_SMSMarketing As Boolean
    Private m_SMSCollection As Boolean
    Private m_SMSBulk As Boolean
    Private m_SMSCredits As Boolean
    Private m_SMSReports As Boolean

    'POS Terminal
    Private m_POSDrawers As Boolean
    Private m_POSCashier As Boolean
    Private m_POSDrop As Boolean
    Private m_POSReports As Boolean

    ''' <summary>
    ''' Sets DefaultInvLocation either from the user's own row or, for the default user, from the
    ''' location flagged as the default; m_UserName must be set first for the non-default path.
    ''' </summary>
    Friend Sub UpdateDefaultLocation()
        ' Starts True and flips to False only if this method opens the connection itself, so the
        ' Finally block closes only a connection it opened and leaves a caller's open connection
        ' alone.
        Dim ConWasOpen As Boolean = True
        Try
            If cn.State <> ConnectionState.Open Then
                ' The connection is opened on demand when the caller has not already opened it.
                cn.Open()
                ConWasOpen = False
            End If
            ' Non-default users get the location stored on their own user row, keyed by
            ' m_UserName.
            If IsDefaultUser = False Then
                ' The user name is passed as a parameter rather than concatenated into the SQL
                ' text; AddWithValue infers the parameter type from the .NET string.
                Dim Sql As New SqlCommand("SELECT strLocName FROM tblUsers WHERE strUserName = @SQUserName", cn)
                Sql.Parameters.AddWithValue("@SQUserName", m_UserName)
                ' Convert.ToString turns both a missing row (Nothing) and a NULL column (DBNull)
                ' into an empty string, so an unknown user or a user with no location yields "".
                DefaultInvLocation = Convert.ToString(Sql.ExecuteScalar)
            Else
                ' ISNULL covers a NULL name on the flagged row; if several rows have bitDefault =
                ' 1, ExecuteScalar returns the first column of whichever row the server sends
                ' first, since the query has no ORDER BY.
                Dim Sql1 As New SqlCommand("SELECT ISNULL(strLocName,'') FROM tblInvLoc WHERE bitDefault = 1", cn)
                ' When no row has bitDefault = 1, ExecuteScalar returns Nothing and CStr passes it
                ' through, so DefaultInvLocation becomes Nothing rather than an empty string in
                ' that case.
                DefaultInvLocation = CStr(Sql1.ExecuteScalar)
            End If
        Catch ex As Exception
            ' Query and connection failures propagate to the caller, and the Finally block still
            ' runs before they leave this method.
            Throw ex
        Finally
            ' The close is wrapped in its own Try so an error while closing cannot replace an
            ' exception already propagating from the query, nor turn a successful lookup into a
            ' failure.
            Try
                ' ConWasOpen = False means this method did the opening; the state check skips
                ' closing a connection that is already closed.
                If ConWasOpen = False AndAlso cn.State <> ConnectionState.Closed Then cn.Close()
            Catch
            End Try
        End Try
    End Sub
    'Aggregate Fields
    Friend ReadOnly Property HasAnyGL() As Boolean
        Get
            ' Each aggregate reads the public properties, not the backing fields, so IsAdmin makes
            ' it True at the first check; otherwise it returns True at the first granted flag and
            ' False only when all ten GL flags are off.
            If GLAccounts Then Return True
            If SubLedger Then Return True
            If GLAcctSets Then Return True
            If GLDepartments Then Return True
            If GLBankTrans Then Return True
            If GLDepositSlips Then Return True
            If GLJournalCodes Then Return True
            If GLJourEnt Then Return True
            If GLRecon Then Return True
            If GLReports Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Covers all nine AP flags; a user granted only APVendors passes the first eight checks as
    ''' False and returns True on the ninth.
    ''' </summary>
    Friend ReadOnly Property HasAnyAP() As Boolean
        Get
            If APBatches Then Return True
            If APBrowser Then Return True
            If APPayments Then Return True
            If APPayTaxes Then Return True
            If APPurchaseInvoices Then Return True
            If APPurchaseOrders Then Return True
            If APPurchaseRequisitions Then Return True
            If APReports Then Return True
            If APVendors Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Checks all fifteen AR flags, including ARCollectionLetters, whose backing field is named
    ''' m_ARCollectLetters.
    ''' </summary>
    Friend ReadOnly Property HasAnyAR() As Boolean
        Get
            If ARBatches Then Return True
            If ARBrowser Then Return True
            If ARCreditControl Then Return True
            If ARCustomers Then Return True
            If ARReceipts Then Return True
            If ARReports Then Return True
            If ARSalesInvoices Then Return True
            If ARSalesOrders Then Return True
            If ARSalesQuotes Then Return True
            If ARSalesQuSystem Then Return True
            If ARCycle Then Return True
            If ARInterest Then Return True
            If ARSalesPersons Then Return True
            If AREmail Then Return True
            If ARCollectionLetters Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Ten inventory flags; InvCountPDT counts on its own, so a user granted only that flag still
    ''' has inventory access here.
    ''' </summary>
    Friend ReadOnly Property HasAnyInv() As Boolean
        Get
            If InvAdjustments Then Return True
            If InvAssembly Then Return True
            If InvCategories Then Return True
            If InvCount Then Return True
            If InvCountPDT Then Return True
            If InvItems Then Return True
            If InvLocations Then Return True
            If InvPricelists Then Return True
            If InvReports Then Return True
            If InvTransfer Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' All eleven warehouse flags, checked in declaration order.
    ''' </summary>
    Friend ReadOnly Property HasAnyWarehouse() As Boolean
        Get
            If WHReceiving Then Return True
            If WHPickTickets Then Return True
            If WHPrintPickTickets Then Return True
            If WHStockPick Then Return True
            If WHInvBrowser Then Return True
            If WHShipments Then Return True
            If WHPrintPackSlips Then Return True
            If WHContainers Then Return True
            If WHPrintManifests Then Return True
            If WHShipmentBrowser Then Return True
            If WHReports Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Seven flags; BusManager is only one of them, so a user without BusManager but with Cashbook
    ''' still gets True.
    ''' </summary>
    Friend ReadOnly Property HasAnyBus() As Boolean
        Get
            If BusinessReports Then Return True
            If BusManager Then Return True
            If Cashbook Then Return True
            If Centers Then Return True
            If Templates Then Return True
            If JobCost Then Return True
            If Files Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' All seven SMS flags; any single grant is enough.
    ''' </summary>
    Friend ReadOnly Property HasAnySMS() As Boolean
        Get
            If SMSBulk Then Return True
            If SMSCollection Then Return True
            If SMSCredits Then Return True
            If SMSMarketing Then Return True
            If SMSMessages Then Return True
            If SMSReminders Then Return True
            If SMSReports Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' All four POS flags; any single grant is enough.
    ''' </summary>
    Friend ReadOnly Property HasAnyPOS() As Boolean
        Get
            If POSCashier Then Return True
            If POSDrawers Then Return True
            If POSDrop Then Return True
            If POSReports Then Return True
            Return False
        End Get
    End Property

    'Property Definitions
    'OverAll Hierarchy (First Level)
    'Company
    Friend Property CoFileHandling() As Boolean
        Get
            ' Every access getter follows this pattern: IsAdmin short-circuits to True, otherwise
            ' the stored flag is returned; the stored flag is never altered by IsAdmin, so turning
            ' IsAdmin off later brings back the individually granted rights.
            If IsAdmin Then Return True
            Return m_CoFileHandling
        End Get
        Set(ByVal Value As Boolean)
            ' Setters store the value even while IsAdmin is True; e.g. with IsAdmin True, setting
            ' CoFileHandling to False still reads back True, and it reads False only after IsAdmin
            ' is set to False.
            m_CoFileHandling = Value
        End Set
    End Property

    Friend Property CompanySetup() As Boolean
        Get
            ' Same admin override; the company properties are not polled by any of the HasAny
            ' aggregates above.
            If IsAdmin Then Return True
            Return m_CompanySetup
        End Get
        Set(ByVal Value As Boolean)
            m_CompanySetup = Value
        End Set
    End Property
    Friend Property CompanyAdmin() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_CompanyAdmin
        End Get
        Set(ByVal Value As Boolean)
            m_CompanyAdmin = Value
        End Set
    End Property

    Friend Property MainSummary() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_MainSummary
        End Get
        Set(ByVal Value As Boolean)
            m_MainSummary = Value
        End Set
    End Property

    'General Ledger
    Friend Property GLAccounts() As Boolean
        Get
            ' GL group: same admin override; these ten properties are exactly the ones HasAnyGL
            ' polls.
            If IsAdmin Then Return True
            Return m_GLAccounts
        End Get
        Set(ByVal Value As Boolean)
            m_GLAccounts = Value
        End Set
    End Property

    Friend Property GLDepartments() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLDepartments
        End Get
        Set(ByVal Value As Boolean)
            m_GLDepartments = Value
        End Set
    End Property

    Friend Property GLAcctSets() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLAcctSets
        End Get
        Set(ByVal Value As Boolean)
            m_GLAcctSets = Value
        End Set
    End Property


    Friend Property GLJournalCodes() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLJournalCodes
        End Get
        Set(ByVal Value As Boolean)
            m_GLJournalCodes = Value
        End Set
    End Property

    Friend Property SubLedger() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SubLedger
        End Get
        Set(ByVal Value As Boolean)
            m_SubLedger = Value
        End Set
    End Property

    Friend Property GLJourEnt() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLJourEnt
        End Get
        Set(ByVal Value As Boolean)
            m_GLJourEnt = Value
        End Set
    End Property

    Friend Property GLBankTrans() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLBankTrans
        End Get
        Set(ByVal Value As Boolean)
            m_GLBankTrans = Value
        End Set
    End Property

    Friend Property GLDepositSlips() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLDepositSlips
        End Get
        Set(ByVal Value As Boolean)
            m_GLDepositSlips = Value
        End Set
    End Property


    Friend Property GLRecon() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLRecon
        End Get
        Set(ByVal Value As Boolean)
            m_GLRecon = Value
        End Set
    End Property

    Friend Property GLReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_GLReports
        End Get
        Set(ByVal Value As Boolean)
            m_GLReports = Value
        End Set
    End Property

    'Accounts Payable
    Friend Property APVendors() As Boolean
        Get
            ' AP group: same admin override; these nine properties are the ones HasAnyAP polls.
            If IsAdmin Then Return True
            Return m_APVendors
        End Get
        Set(ByVal Value As Boolean)
            m_APVendors = Value
        End Set
    End Property

    Friend Property APPurchaseInvoices() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APPurchaseInvoices
        End Get
        Set(ByVal Value As Boolean)
            m_APPurchaseInvoices = Value
        End Set
    End Property

    Friend Property APPurchaseOrders() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APPurchaseOrders
        End Get
        Set(ByVal Value As Boolean)
            m_APPurchaseOrders = Value
        End Set
    End Property

    Friend Property APPurchaseRequisitions() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APPurchaseRequisitions
        End Get
        Set(ByVal Value As Boolean)
            m_APPurchaseRequisitions = Value
        End Set
    End Property

    Friend Property APPayments() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APPayments
        End Get
        Set(ByVal Value As Boolean)
            m_APPayments = Value
        End Set
    End Property

    Friend Property APBrowser() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APBrowser
        End Get
        Set(ByVal Value As Boolean)
            m_APBrowser = Value
        End Set
    End Property

    Friend Property APPayTaxes() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APPayTaxes
        End Get
        Set(ByVal Value As Boolean)
            m_APPayTaxes = Value
        End Set
    End Property

    Friend Property APBatches() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APBatches
        End Get
        Set(ByVal Value As Boolean)
            m_APBatches = Value
        End Set
    End Property

    Friend Property APReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_APReports
        End Get
        Set(ByVal Value As Boolean)
            m_APReports = Value
        End Set
    End Property

    'Accounts Receivable
    Friend Property ARCustomers() As Boolean
        Get
            ' AR group: same admin override; these fifteen properties are the ones HasAnyAR polls.
            If IsAdmin Then Return True
            Return m_ARCustomers
        End Get
        Set(ByVal Value As Boolean)
            m_ARCustomers = Value
        End Set
    End Property

    Friend Property ARCreditControl() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARCreditControl
        End Get
        Set(ByVal Value As Boolean)
            m_ARCreditControl = Value
        End Set
    End Property

    Friend Property ARSalesPersons() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARSalesPersons
        End Get
        Set(ByVal Value As Boolean)
            m_ARSalesPersons = Value
        End Set
    End Property

    Friend Property ARSalesInvoices() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARSalesInvoices
        End Get
        Set(ByVal Value As Boolean)
            m_ARSalesInvoices = Value
        End Set
    End Property

    Friend Property ARSalesOrders() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARSalesOrders
        End Get
        Set(ByVal Value As Boolean)
            m_ARSalesOrders = Value
        End Set
    End Property

    Friend Property ARSalesQuotes() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARSalesQuotes
        End Get
        Set(ByVal Value As Boolean)
            m_ARSalesQuotes = Value
        End Set
    End Property

    Friend Property ARSalesQuSystem() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARSalesQuSystem
        End Get
        Set(ByVal Value As Boolean)
            m_ARSalesQuSystem = Value
        End Set
    End Property

    Friend Property ARCycle() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARCycle
        End Get
        Set(ByVal Value As Boolean)
            m_ARCycle = Value
        End Set
    End Property

    Friend Property ARInterest() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARInterest
        End Get
        Set(ByVal Value As Boolean)
            m_ARInterest = Value
        End Set
    End Property

    ''' <summary>
    ''' The public name ARCollectionLetters differs from its backing field m_ARCollectLetters, so
    ''' code inside the class that touches the field directly must use the shorter name.
    ''' </summary>
    Friend Property ARCollectionLetters() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARCollectLetters
        End Get
        Set(ByVal Value As Boolean)
            m_ARCollectLetters = Value
        End Set
    End Property
   
    Friend Property ARReceipts() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARReceipts
        End Get
        Set(ByVal Value As Boolean)
            m_ARReceipts = Value
        End Set
    End Property

    Friend Property ARBrowser() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARBrowser
        End Get
        Set(ByVal Value As Boolean)
            m_ARBrowser = Value
        End Set
    End Property

    Friend Property ARBatches() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARBatches
        End Get
        Set(ByVal Value As Boolean)
            m_ARBatches = Value
        End Set
    End Property

    Friend Property AREmail() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_AREmail
        End Get
        Set(ByVal Value As Boolean)
            m_AREmail = Value
        End Set
    End Property

    Friend Property ARReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_ARReports
        End Get
        Set(ByVal Value As Boolean)
            m_ARReports = Value
        End Set
    End Property

    'Inventory
    Friend Property InvItems() As Boolean
        Get
            ' Inventory group: same admin override; these ten properties are the ones HasAnyInv
            ' polls.
            If IsAdmin Then Return True
            Return m_InvItems
        End Get
        Set(ByVal Value As Boolean)
            m_InvItems = Value
        End Set
    End Property

    
    Friend Property InvPricelists() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvPricelists
        End Get
        Set(ByVal Value As Boolean)
            m_InvPricelists = Value
        End Set
    End Property

    Friend Property InvLocations() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvLocations
        End Get
        Set(ByVal Value As Boolean)
            m_InvLocations = Value
        End Set
    End Property

    Friend Property InvCategories() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvCategories
        End Get
        Set(ByVal Value As Boolean)
            m_InvCategories = Value
        End Set
    End Property

    Friend Property InvAssembly() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvAssembly
        End Get
        Set(ByVal Value As Boolean)
            m_InvAssembly = Value
        End Set
    End Property

    Friend Property InvAdjustments() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvAdjustments
        End Get
        Set(ByVal Value As Boolean)
            m_InvAdjustments = Value
        End Set
    End Property

    Friend Property InvTransfer() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvTransfer
        End Get
        Set(ByVal Value As Boolean)
            m_InvTransfer = Value
        End Set
    End Property

    Friend Property InvCount() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvCount
        End Get
        Set(ByVal Value As Boolean)
            m_InvCount = Value
        End Set
    End Property

    Friend Property InvCountPDT() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvCountPDT
        End Get
        Set(ByVal Value As Boolean)
            m_InvCountPDT = Value
        End Set
    End Property

    Friend Property InvReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_InvReports
        End Get
        Set(ByVal Value As Boolean)
            m_InvReports = Value
        End Set
    End Property

    'Warehouse
    Friend Property WHReceiving() As Boolean
        Get
            ' Warehouse group: same admin override; these eleven properties are the ones
            ' HasAnyWarehouse polls.
            If IsAdmin Then Return True
            Return m_WHReceiving
        End Get
        Set(ByVal Value As Boolean)
            m_WHReceiving = Value
        End Set
    End Property
    Friend Property WHPickTickets() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHPickTickets
        End Get
        Set(ByVal Value As Boolean)
            m_WHPickTickets = Value
        End Set
    End Property
    Friend Property WHPrintPickTickets() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHPrintPickTickets
        End Get
        Set(ByVal Value As Boolean)
            m_WHPrintPickTickets = Value
        End Set
    End Property
    Friend Property WHStockPick() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHStockPick
        End Get
        Set(ByVal Value As Boolean)
            m_WHStockPick = Value
        End Set
    End Property
    Friend Property WHInvBrowser() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHInvBrowser
        End Get
        Set(ByVal Value As Boolean)
            m_WHInvBrowser = Value
        End Set
    End Property
    Friend Property WHShipments() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHShipments
        End Get
        Set(ByVal Value As Boolean)
            m_WHShipments = Value
        End Set
    End Property
    Friend Property WHPrintPackSlips() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHPrintPackSlips
        End Get
        Set(ByVal Value As Boolean)
            m_WHPrintPackSlips = Value
        End Set
    End Property
    Friend Property WHContainers() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHContainers
        End Get
        Set(ByVal Value As Boolean)
            m_WHContainers = Value
        End Set
    End Property
    Friend Property WHPrintManifests() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHPrintManifests
        End Get
        Set(ByVal Value As Boolean)
            m_WHPrintManifests = Value
        End Set
    End Property
    Friend Property WHShipmentBrowser() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHShipmentBrowser
        End Get
        Set(ByVal Value As Boolean)
            m_WHShipmentBrowser = Value
        End Set
    End Property
    Friend Property WHReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_WHReports
        End Get
        Set(ByVal Value As Boolean)
            m_WHReports = Value
        End Set
    End Property

    'Business Manager
    Friend Property BusManager() As Boolean
        Get
            ' Business Manager group: same admin override; these seven properties are the ones
            ' HasAnyBus polls.
            If IsAdmin Then Return True
            Return m_BusManager
        End Get
        Set(ByVal Value As Boolean)
            m_BusManager = Value
        End Set
    End Property
    Friend Property Cashbook() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_Cashbook
        End Get
        Set(ByVal Value As Boolean)
            m_Cashbook = Value
        End Set
    End Property
    Friend Property Centers() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_Centers
        End Get
        Set(ByVal Value As Boolean)
            m_Centers = Value
        End Set
    End Property

    Friend Property Templates() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_Templates
        End Get
        Set(ByVal Value As Boolean)
            m_Templates = Value
        End Set
    End Property
   
    Friend Property JobCost() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_JobCost
        End Get
        Set(ByVal Value As Boolean)
            m_JobCost = Value
        End Set
    End Property
    Friend Property Files() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_Files
        End Get
        Set(ByVal Value As Boolean)
            m_Files = Value
        End Set
    End Property

    Friend Property BusinessReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_BusinessReports
        End Get
        Set(ByVal Value As Boolean)
            m_BusinessReports = Value
        End Set
    End Property


    'SMS Terminal
    Friend Property SMSMessages() As Boolean
        Get
            ' SMS group: same admin override; these seven properties are the ones HasAnySMS polls.
            If IsAdmin Then Return True
            Return m_SMSMessages
        End Get
        Set(ByVal Value As Boolean)
            m_SMSMessages = Value
        End Set
    End Property

    Friend Property SMSReminders() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SMSReminders
        End Get
        Set(ByVal Value As Boolean)
            m_SMSReminders = Value
        End Set
    End Property
    
    Friend Property SMSMarketing() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SMSMarketing
        End Get
        Set(ByVal Value As Boolean)
            m_SMSMarketing = Value
        End Set
    End Property

    Friend Property SMSCollection() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SMSCollection
        End Get
        Set(ByVal Value As Boolean)
            m_SMSCollection = Value
        End Set
    End Property
    
    Friend Property SMSBulk() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SMSBulk
        End Get
        Set(ByVal Value As Boolean)
            m_SMSBulk = Value
        End Set
    End Property
    Friend Property SMSCredits() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SMSCredits
        End Get
        Set(ByVal Value As Boolean)
            m_SMSCredits = Value
        End Set
    End Property

    Friend Property SMSReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_SMSReports
        End Get
        Set(ByVal Value As Boolean)
            m_SMSReports = Value
        End Set
    End Property

    'POS Terminal
    Friend Property POSDrawers() As Boolean
        Get
            ' POS group: same admin override; these four properties are the ones HasAnyPOS polls.
            If IsAdmin Then Return True
            Return m_POSDrawers
        End Get
        Set(ByVal Value As Boolean)
            m_POSDrawers = Value
        End Set
    End Property
   
    Friend Property POSCashier() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_POSCashier
        End Get
        Set(ByVal Value As Boolean)
            m_POSCashier = Value
        End Set
    End Property
    Friend Property POSDrop() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_POSDrop
        End Get
        Set(ByVal Value As Boolean)
            m_POSDrop = Value
        End Set
    End Property
    Friend Property POSReports() As Boolean
        Get
            If IsAdmin Then Return True
            Return m_POSReports
        End Get
        Set(ByVal Value As Boolean)
            m_POSReports = Value
        End Set
    End Property

    'UserName can't be changed once the user is saved
    Friend Property UserName() As String
        Get
            ' Returns Nothing until assigned, since m_UserName has no initializer;
            ' UpdateDefaultLocation uses this same field as its lookup key.
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            ' The name can change freely until m_IsInDatabase is set; after that any assignment,
            ' even of the current value, throws InvalidOperationException.
            If m_IsInDatabase = False Then
                m_UserName = Value
            Else
                Throw New InvalidOperationException("UserName can't be changed once saved.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hashes the candidate exactly as SetPasswordPlainText does and compares the result with the
    ''' stored hash, so both must keep the same encoding, algorithm and Base64 formatting or every
    ''' check fails.
    ''' </summary>
    Friend Function TestPasswordMatches(ByVal EnteredPassword As String) As Boolean
        Dim toEncodeAsBytes As Byte()
        Dim encoding As New UnicodeEncoding()
        ' UnicodeEncoding with default settings gives UTF-16 little-endian bytes without a byte
        ' order mark, so "abc" becomes six bytes; a Nothing password makes GetBytes throw
        ' ArgumentNullException.
        toEncodeAsBytes = encoding.GetBytes(EnteredPassword)
        Dim hashProvider As New SHA384Managed()
        ' SHA-384 always yields 48 bytes, which Base64 encodes as exactly 64 characters with no
        ' padding, since 48 divides evenly into 16 groups of three bytes.
        Dim hashedBytes As Byte() = hashProvider.ComputeHash(toEncodeAsBytes)
        Dim hashString As String = Convert.ToBase64String(hashedBytes)
        ' Binary comparison is case-sensitive, which Base64 needs; if no hash has been stored,
        ' StrComp treats the Nothing as an empty string, which never equals a 64-character hash,
        ' so the result is False.
        If StrComp(hashString, m_Password, CompareMethod.Binary) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    
    'returns the stored hash (as kept in the database)
    Friend ReadOnly Property ReadHashedPassword() As String
        Get
            ' Returns whatever either setter stored last, or Nothing if neither has run; paired
            ' with SetPasswordHashed it lets a hash round-trip to and from the database unchanged.
            Return m_Password
        End Get
    End Property

    'pass in the plain text password that you want to hash
    Friend WriteOnly Property SetPasswordPlainText() As String
        Set(ByVal Value As String)
            Dim toEncodeAsBytes As Byte()
            Dim encoding As New UnicodeEncoding()
            ' Same encoding and hashing steps as TestPasswordMatches, with a new SHA384Managed
            ' created on each assignment.
            toEncodeAsBytes = encoding.GetBytes(Value)
            Dim hashProvider As New SHA384Managed()
            Dim hashedBytes As Byte() = hashProvider.ComputeHash(toEncodeAsBytes)
            Dim hashString As String = Convert.ToBase64String(hashedBytes)
            ' Only the 64-character Base64 hash is kept; the plain text is not stored on the
            ' object.
            m_Password = hashString
        End Set
    End Property

    'pass in an already hashed password that you got from reading it from the database
    'for writing to the database
    Friend WriteOnly Property SetPasswordHashed() As String
        Set(ByVal Value As String)
            ' Stored as-is with no format check, so a value not produced by the same UTF-16,
            ' SHA-384 and Base64 steps will never match in TestPasswordMatches.
            m_Password = Value
        End Set
    End Property

End Class
