''' <summary>
''' Groups enumerations for the auto-complete module, POS price handling, POS embedding type, cash
''' drawer state, projects and payment terms. Members without explicit values count from 0 in
''' declaration order, so inserting a member renumbers every later one. PL_AutoCompleteModule starts
''' at 1, so 0 names no member. PL_ProjectStatus jumps at InactiveClosed: the six active states are
''' 0 to 5 and the four inactive states are 20 to 23, so a test of status &gt;= 20 separates them.
''' PL_TermsStatementDateIs runs from a1stDay = 0 to a28thDay = 27, with LastDay = 28.
''' </summary>
Public Module mEntEnums
    Public Enum PL_AutoCompleteModule
        Purchases = 1
        Sales = 2
    End Enum
    Public Enum PL_POSPriceOpts
        NoPriceChanges
        RequireManager
        RequireAdmin
        UseItemDef
    End Enum
    Public Enum PL_POSEmbeddingType
        Quantity
        Price
        Both
    End Enum
    Public Enum PL_POSDrawerStatus
        Assigned
        InUse
        CashedOut
        Closed
    End Enum
    Public Enum PL_ProjectType
        DrawSchedule
        ProgressPayment
        TimeMaterials
        BudgetInternal
    End Enum
    Public Enum PL_ProjectStatus
        ActiveBidSubmitted
        ActiveAccepted
        ActiveInProgress
        ActiveDelayed
        ActiveWaiting
        ActiveRetainage
        InactiveClosed = 20
        InactiveCompleted
        InactiveNotAccepted
        InactiveTerminated
    End Enum
    Public Enum PL_TermType
        Standard
        Calendar
    End Enum

    Public Enum PL_TermsAllowedIn
        Receivables
        Payables
        ReceivablesPayables
    End Enum

    Public Enum PL_TermsNetCalculatedFrom
        InvoiceDate
        StatementDate
    End Enum

    Public Enum PL_TermsSettleCalculatedFrom
        InvoiceDate
        StatementDate
    End Enum

    Public Enum PL_TermsCalNetCalculatedBy
        SameMonth
        NextMonth
        NextFollowingMonth
    End Enum

    Public Enum PL_TermsStatementDateIs
        a1stDay
        a2ndDay
        a3rdDay
        a4thDay
        a5thDay
        a6thDay
        a7thDay
        a8thDay
        a9thDay
        a10thDay
        a11thDay
        a12thDay
        a13thDay
        a14thDay
        a15thDay
        a16thDay
        a17thDay
        a18thDay
        a19thDay
        a20thDay
        a21stDay
        a22ndDay
        a23rdDay
        a24thDay
        a25thDay
        a26thDay
        a27thDay
        a28thDay
        LastDay
    End Enum
End Module
