''' <summary>
''' Holds enumerations for accounts, customer and vendor transactions, inventory, purchasing, sales,
''' reports, and product and release numbers. Several enums fix their values from 1, such as
''' PL_AccountType, PL_GroupCode, PL_InvTrackingModuleTypes and the transaction and document types,
''' so a zero-initialized field holds no named member. The rest count from 0 in declaration order,
''' so a zeroed PL_SpellCheckMode reads as EnglishUnitedKingdom rather than Disabled. PL_InvItemType
''' skips values (Item 1, Service 4, Expense 5, ItemService 6), and CalneroProductNumber has no 2.
''' Nothing here maps PL_AccountClass members onto PL_AccountType.
''' </summary>
Public Module mEnums
    Public Enum PL_AccountClass
        Asset
        AssetCash
        Bank
        AccountsReceivable
        AllowanceForBadDebts
        Inventory
        Investments
        FixedAsset
        AccumAmortAndDepreciation
        OtherAsset
        Liability
        LiablityCash
        CreditCard
        AccountsPayable
        OtherPayable
        SalesTaxPayable
        PayrollTaxPayable
        EmployeeDeductionsPayable
        IncomeTaxPayable
        ShortTermDebt
        LongTermDebt
        Equity
        EquityCash
        OwnerParnterContributions
        OwnerPartnerWithdrawls
        ShareCapital
        Dividends
        RetainedEarnings
        CurrentEarnings
        Revenue
        OperatingRevenue
        NonOperatingRevenue
        OtherRevenue
        Gain
        Expense
        CostOfGoodsSold
        OperatingExpense
        GeneralAndAdminExpense
        AmortAndDepreciationExpense
        BadDebtExpense
        EmployeeBenefitExpense
        PayrollExpense
        InterestExpense
        IncomeTaxExpense
        NonOperatingExpense
        Loss
    End Enum

    Public Enum PL_AccountType
        Asset = 1
        Liability = 2
        Equity = 3
        Revenue = 4
        Expense = 5
    End Enum

    Public Enum PL_CreditNoteReasonReq
        Allow
        Warning
        ErrorOut
    End Enum

    Public Enum PL_CustTransDTType
        Invoice = 1
        Receipt = 2
        Discount = 3
    End Enum

    Public Enum PL_CustTransType
        Invoice = 1
        Deposit = 2
    End Enum

    Public Enum PL_CustomReportModules
        GL
        AP
        AR
        Inv
        ENT_Bus
        ENT_SMS
        ENT_POS
        ENT_Warehouse
    End Enum

    Public Enum PL_DelMethod
        Print
        Email
    End Enum

    Public Enum PL_DeliveryType
        Driver
        Vehicle
        Route
    End Enum

    Public Enum PL_GroupCode
        GroupAccount = 1
        SubAccount = 2
        SubTotal = 3
        GroupHeading = 4
        GroupTotal = 5
    End Enum

    Public Enum PL_InvItemType
        Item = 1
        Service = 4
        Expense = 5
        ItemService = 6
    End Enum

    Public Enum PL_InvLocationTypes
        Warehouse
        InTransit
        Repairs
    End Enum

    Public Enum PL_InvPricelistRoundPrices
        Whole
        Five
        One
        ZeroOne
    End Enum

    Public Enum PL_InvPricelistType
        List
        Markup
    End Enum

    Public Enum PL_InvTrackingModuleTypes
        Purchases = 1
        Sales = 2
        BOMAndAssembly = 3
        AdjustmentsAndStockCount = 4
        Transfer = 5
        LandedCost = 6
        PurchasesDocsAdjEntries = 7
        SalesDocsAdjEntries = 8
    End Enum

    Public Enum PL_LedgerConsolidationMode
        ModeOn
        NoJEEntries
        ModeOff
    End Enum

    Public Enum PL_OrderDocType
        SalesOrder = 1
        Quote = 2
    End Enum

    Public Enum PL_PayRecPaidBy
        Cash
        Cheque
        EFT
        CreditCard
    End Enum

    Public Enum PL_Processing
        NormalYes
        NormalNo
        QuickYes
        QuickNo
    End Enum

    Public Enum PL_PurchSalesModeType
        Inventory
        Services
        Journal
        Combined
    End Enum

    Public Enum PL_PurchSalesPaidBy
        OnAccount
        Cash
        Cheque
        EFT
        CreditCard
    End Enum

    Public Enum PL_PurchaseDocType
        PurchaseOrder = 1
        Requisition = 2
    End Enum

    Public Enum PL_SalesRefCheck
        Disabled
        Warning
        ErrorOut
    End Enum

    Public Enum PL_SalesRefReq
        Allow
        Warning
        ErrorOut
    End Enum

    Public Enum PL_SpellCheckMode
        EnglishUnitedKingdom
        Disabled
        EnglishAustralia
        EnglishCanada
        EnglishUnitedStates
    End Enum

    Public Enum PL_VendTransDTType
        Invoice = 1
        Payment = 2
        Discount = 3
    End Enum

    Public Enum PL_VendTransType
        Invoice = 1
        Deposit = 2
    End Enum

    Public Enum PL_VendorERPSystem
        AccountMateV6
        AccountMateV7
        AccountMateV8
    End Enum

    Public Enum CalneroProductNumber
        Business = 0
        Individual = 1
        Enterprise = 3
        RST = 4
        SMS = 5
        Server = 6
    End Enum

    Public Enum CalneroReleaseNumber
        Year2008
        Year2009
        Year2010
        Year2011
        Year2012
    End Enum
End Module
