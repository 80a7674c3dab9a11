''' <summary>
''' Collects the enumerations shared across transaction processing, together with a nested attribute
''' class and two shared reflection helpers. Many members carry a StringValue attribute holding a
''' short code or key text. GetStringValue reads that text back from a member, so code that needs
''' the code letter must call it rather than ToString. GetEnumName turns a raw integer into a member
''' name and falls back to a second integer when the first is not defined. The class implements
''' IDisposable, but disposal only sets a private flag; the enums and the shared helpers need no
''' instance at all.
''' </summary>
Public Class TrxEnums
    Implements IDisposable

    ''' <summary>
    ''' Identifier strings exposed as constants. Because they are Const, their values are copied
    ''' into each compiled caller at build time, so changing one means rebuilding those callers.
    ''' </summary>
    Public Const ClassId As String = "444f4aa7-e36a-40d7-b44d-11c1b55ee55c"
    Public Const InterfaceId As String = "d33d2ef0-ea5e-430c-83c1-bed63714a057"
    Public Const EventsId As String = "b0edab47-9d4c-48bc-b3b6-75bf018ab09a"
    ''' <summary>
    ''' The constructor sets this False and Dispose(Boolean) sets it True; it is read only inside
    ''' that method.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' Numbered 1 to 3, so the default value 0 of this type names no member.
    ''' </summary>
    Enum AccountSegment
        Account = 1
        CostUnit = 2
        CostCenter = 3
    End Enum

    Enum SystemType
        ''' <summary>
        ''' Members without explicit values count from 0 in declaration order, so the first member
        ''' is 0, Unknown is 3 and the ninth member is 8. Inserting a member above any of them
        ''' shifts every later value.
        ''' </summary>
        Macola
        SAP
        HANA
        ' Names the callers test that no caller shows to be one of the systems above.
        Unknown
        SqlCompact
        DataBase
        PES
        SQLSERVER
        ECI
        ' The processor's SQL Server branch, which the Macola queries of cDocuments and TrxCommon
        ' go through.
        SQL = Macola
        ''' <summary>
        ''' These names, with SQL above, all equal 0, the value of the first member. Enum.GetName
        ''' and ToString for 0 may return any name that shares it, so only the numeric value is
        ''' stable. A member appended after the last alias would take 1 and collide with the second
        ''' member.
        ''' </summary>
        Normal = Macola
        AllSystem = Macola
        CompanyData = Macola
    End Enum

    Enum Action
        None = 0
        Soft = 1
        Hard = 2
    End Enum
    Enum ActivityStatus
        Inactive = 0
        Active = 1
        Forecasted = 2
        Obsolete = 3
        Planning = 4
    End Enum
    Enum BinStatus
        ''' <summary>
        ''' This is the only member, and GetStringValue returns "A" for it. Any other integer cast
        ''' to this type names no field, so GetStringValue throws on it.
        ''' </summary>
        <TrxEnums.StringValue("A")> Active = 1
    End Enum

    Enum FenbenexApplication
        Other = 0
        Agility = 1
        AgilityDesigner = 2
        FormStudio = 3
        AgilityMobile = 4
    End Enum
    Enum FenbenexLicenseCode
        Distribution = 1
        Distribution_SDK = 2
        SerialLot = 3
        PickPack = 4
        SFC = 5
        SFC_SDK = 6
        POP = 7
        POP_SDK = 8
        Agility_Fenbenex = 9
        Agility_Developer = 10
        Agility_Administrator = 11
        Agility_EndUser = 12
        Agility_Analytics = 13
    End Enum

    Enum FenbenexPackage
        ''' <summary>
        ''' Unknown takes 0, so a default value of this type is Unknown rather than an unnamed
        ''' number.
        ''' </summary>
        Unknown = 0
        Pickpack = 1
        PopDesktop = 2
        Agility = 3
        ShopfloorDesktop = 4
        PickTickets = 5
        AgilityDesigner = 6
        FormStudio = 7
        PocketES = 8
        AgilityWeb = 9
        SapAgility = 10
    End Enum

    Enum TimeCardType
        Holiday = 1
        Sick = 2
        Vacation = 3
        Work = 4
    End Enum


    Enum CarrierName
        enumUPS = 1
        enumFedEx = 2
        enumDHL = 3
        enumUSPS = 4
    End Enum

    Enum ConfirmShipBillPost
        ''' <summary>
        ''' The integer and the letter are unrelated. For example, ConfirmPick is 2 but
        ''' GetStringValue returns "P" for it, so converting between the stored letter and the value
        ''' needs the helper.
        ''' </summary>
        <TrxEnums.StringValue("B")> ConfirmBill = 1
        <TrxEnums.StringValue("P")> ConfirmPick = 2
        <TrxEnums.StringValue("S")> ConfirmShip = 3
    End Enum

    Enum DateGetType
        <TrxEnums.StringValue("@@TODAY")> Today = 1
        <TrxEnums.StringValue("@@TODAY_PLUS_WEEKDAY")> TodayPlusWeekday
        <TrxEnums.StringValue("@@FIRST_OF_MONTH")> FirstOfMonth
        <TrxEnums.StringValue("@@LAST_OF_MONTH")> LastDayOfMonth
        <TrxEnums.StringValue("@@FIRST_WEEKDAY_THIS_WEEK")> FirstWeekdayThisWeek
        <TrxEnums.StringValue("@@LAST_WEEKDAY_THIS_WEEK")> LastWeekdayThisWeek
        <TrxEnums.StringValue("@@FIRST_WEEKDAY_THIS_MONTH")> FirstWeekdayThisMonth
        <TrxEnums.StringValue("@@LAST_WEEKDAY_THIS_MONTH")> LastWeekdayThisMonth
        <TrxEnums.StringValue("@@FIRST_OF_YEAR")> FirstOfYear
        <TrxEnums.StringValue("@@LAST_OF_YEAR")> LastOfYear
        <TrxEnums.StringValue("@@FIRSTOFNEXTYEAR")> FirstOfNextYear
    End Enum

    Enum DatePeriodType
        Today = 1
        Yesterday = 2
        ThisWeek = 3
        LastWeek = 4
        NextWeek = 5
        ThisMonth = 6
        NextMonth = 7
        ThisWeekNextWeek = 8
        ThisMonthNextMonth = 9
        LastWeekThisWeekNextWeek = 10
        LastMonthThisMonthNextMonth = 11
        AllDates = 12
        DateRange = 13
        GreaterEqualToday = 14
        GreaterToday = 15
        LessEqualToday = 16
        LessToday = 17
        FirstCalQtr = 18
        SecondCalQtr = 19
        ThirdCalQtr = 20
        FourthCalQtr = 21
        ''' <summary>
        ''' LastMonth (22) and LastYear (23) come after the quarters, so numeric order does not
        ''' follow calendar order. A range test such as value &lt;= ThisMonth does not cover them.
        ''' </summary>
        LastMonth = 22
        LastYear = 23
    End Enum
    Enum DateRangeFilterType
        MovingRange = 0
        Period = 1
        FixedRange = 2
    End Enum
    Enum ImOrdBldType
        ''' <summary>
        ''' Starts at 2, and no member is 0 or 1, so an unassigned variable of this type has no
        ''' field and GetStringValue throws on it.
        ''' </summary>
        <TrxEnums.StringValue("S")> ShopFloor = 2
        <TrxEnums.StringValue("O")> OrderEntry = 3
        <TrxEnums.StringValue("P")> Pop = 4
        <TrxEnums.StringValue("C")> CreditMemo = 5
        <TrxEnums.StringValue("Q")> Quote = 6
    End Enum

    Enum LandedCostType
        ItemVendor = 0
        InventoryItem = 1
        ItemLocation = 2
        Setup = 3
        Transit = 4
        Vendor = 5
    End Enum

    Enum OECalculateCommissionMethod
        <TrxEnums.StringValue("I")> ItemPctAmt = 1
        <TrxEnums.StringValue("M")> SaleAmtMinusCostAmt = 2
        <TrxEnums.StringValue("S")> TotalSaleAmt = 3
    End Enum

    Enum OeOrderTypeEnum
        ''' <summary>
        ''' CreditMemo uses the letter "C" here as it does in ImOrdBldType, but its value is 3 here
        ''' and 5 there. Quote is 6 with "Q" in both enums.
        ''' </summary>
        <TrxEnums.StringValue("O")> Order = 1
        <TrxEnums.StringValue("B")> Blanket = 2
        <TrxEnums.StringValue("C")> CreditMemo = 3
        <TrxEnums.StringValue("I")> Invoice = 4
        <TrxEnums.StringValue("M")> Master = 5
        <TrxEnums.StringValue("Q")> Quote = 6
    End Enum

    Enum InTransitStatus
        <TrxEnums.StringValue("P")> Pending = 1
        <TrxEnums.StringValue("A")> Approved = 2
        <TrxEnums.StringValue("S")> Shipped = 3
        <TrxEnums.StringValue("R")> Received = 4
        <TrxEnums.StringValue("C")> Closed = 5
    End Enum

    Enum InTransitTransferRoute
        ToTempLocation = 1
        FromTempLocation = 2
        UnShipTempLocation = 3
        UnReceiveToLocation = 4
    End Enum
    Enum KitFeaturePriceOptionsEnum
        esRollupPrice = 1
        esRollupIncludeParent = 2
        esRolledOptionCost = 3
        esNoRollupUseItemLoc = 4
    End Enum

    Enum DispositionType
        None = 0
        Accepted = 1
        Destroyed = 2
        Returned = 3
        Scrapped = 4
        Review = 5
        Reworked = 6
    End Enum

    Enum DispositionReasonType
        ReceivingInspection = 1
        MaterialReview = 2
    End Enum

    Enum POPOrderStatus
        <TrxEnums.StringValue("U")> Unreleased = 1
        <TrxEnums.StringValue("R")> Released = 2
        <TrxEnums.StringValue("P")> Printed = 3
        <TrxEnums.StringValue("C")> Closed = 4
        ''' <summary>
        ''' ProductionStarted uses "I", not "P", which Printed already holds. Every letter in this
        ''' enum differs from the others.
        ''' </summary>
        <TrxEnums.StringValue("I")> ProductionStarted = 5
        <TrxEnums.StringValue("D")> Disassembly = 6
    End Enum

    Enum OrderLineType
        <TrxEnums.StringValue("I")> InventoryItem = 1
        ''' <summary>
        ''' NonStockedItem maps to an empty string. GetStringValue returns the same result for a
        ''' member with no attribute, so an empty return alone does not tell the two apart.
        ''' </summary>
        <TrxEnums.StringValue("")> NonStockedItem = 2
        <TrxEnums.StringValue("S")> ServiceItem = 3
    End Enum

    Enum OeOrderStatus
        Released = 1
        Hold = 2
    End Enum

    Enum SAPDBType
        ''' <summary>
        ''' Implicit numbering from 0 makes the first member 0 and MSSQL through MSSQL2019 1 to 8,
        ''' so MSSQL2012 is 4.
        ''' </summary>
        HANADB
        MSSQL
        MSSQL2005
        MSSQL2008
        MSSQL2012
        MSSQL2014
        MSSQL2016
        MSSQL2017
        MSSQL2019
        ' Other names the callers use for the HANA database.
        HANA = HANADB
        SAPHANA = HANADB
        SAP_HANA = HANADB
        dst_HANADB = HANADB
        SAP = HANADB
        SAPServer = HANADB
        ''' <summary>
        ''' All eight names for 0 share that value, so GetName for 0 may return any of them. A
        ''' member appended after this line would take 1 and collide with MSSQL.
        ''' </summary>
        CompanyData = HANADB
    End Enum

    Enum ScreenStyle
        Standard
        Agility
    End Enum
    Enum LicenseTypeEnum
        SeatLimit
        NamedUser
        ConcurrentUser
        DeviceConcurrent
        WebUserConcurrent
    End Enum

    Enum MacolaVersion
        Undetermined
        ''' <summary>
        ''' NotSet equals Undetermined (0). Implicit numbering continues from the alias, so
        ''' Version7x is 1 and VersionES is 2.
        ''' </summary>
        NotSet = Undetermined
        Version7x
        VersionES
    End Enum

    Enum InventoryCostMethod
        <TrxEnums.StringValue("A")> Average = 1
        ''' <summary>
        ''' Letters are the stored codes, not initials of the names. Last yields "R" and LIFO yields
        ''' "L", while "R" is not used by any other member here.
        ''' </summary>
        <TrxEnums.StringValue("R")> Last = 2
        <TrxEnums.StringValue("S")> Standard = 3
        <TrxEnums.StringValue("L")> LIFO = 4
        <TrxEnums.StringValue("F")> FIFO = 5
    End Enum
    Enum ItemCommissionMethod
        <TrxEnums.StringValue("A")> Amount = 1
        <TrxEnums.StringValue("C")> PercentOfCost = 2
        <TrxEnums.StringValue("M")> PercentOfMargin = 3
        <TrxEnums.StringValue("P")> PercentOfPrice = 4
    End Enum

    Enum InventoryTagCountStatus
        <TrxEnums.StringValue("C")> Counted = 1
        ''' <summary>
        ''' NotCounted maps to "", which is also what GetStringValue returns for a member with no
        ''' attribute.
        ''' </summary>
        <TrxEnums.StringValue("")> NotCounted = 2
    End Enum

    Enum InventoryTagType
        <TrxEnums.StringValue("P")> Physical = 1
        <TrxEnums.StringValue("C")> Cycle = 2
    End Enum

    Enum PPCsTrxType
        ''' <summary>
        ''' ConfirmShip is 0, so it is also the default value of this type.
        ''' </summary>
        ConfirmShip = 0
        UnConfirmShip = 1
    End Enum

    Enum PriceCodeCostTypeEnum
        esStandard = 1
        esAverage = 2
        esLast = 3
    End Enum

    Enum PriceCodeUseEnum
        esNone = 1
        esBest = 2
        esPriority = 3
    End Enum

    Enum PriceAmtOrQtyEnum
        esQuantity = 1
        esAmount = 2
    End Enum

    Enum PriceBasisEnum
        esDiscount = 1
        esFlatAmountDiscount = 2
        esMarkup = 3
        esPrice = 4
    End Enum

    Enum PriceMethodEnum
        esWholeOrder = 1
        esLineItem = 2
        esProdCat = 3
    End Enum

    Enum QuoteCurrentCostPrice
        <TrxEnums.StringValue("B")> Both = 1
        <TrxEnums.StringValue("C")> Cost = 2
        <TrxEnums.StringValue("N")> Neither = 3
        <TrxEnums.StringValue("P")> Price = 4
    End Enum

    Enum ReCalcForWholeOrderPricing
        ''' <summary>
        ''' The short attribute name resolves to the nested StringValue class. With no explicit
        ''' values, NoRecalc is 0 and yields "N", so unlike most coded enums here the default value
        ''' has a code.
        ''' </summary>
        <StringValue("N")>
        NoRecalc
        <StringValue("P")>
        ProductCategory
        <StringValue("W")>
        WholeOrderQty
    End Enum

    Enum TaxApplyMinMaxTo
        Item = 1
        TotalSalesPurch = 2
    End Enum

    Enum TaxCalculateBasis
        SalesPurchAmt = 1
        SalesPurchAmtPlusTax = 2
    End Enum

    Enum TaxMethod
        PercentOfSalesPurchAmt = 1
        PercentOfCostAmount = 2
        AmountPerUnit = 3
    End Enum
    Enum TaxOptions
        TaxableTax = 1
        TaxFreight = 2
        TaxMiscellanousCharges = 3
    End Enum

    Enum Package
        ''' <summary>
        ''' NONE is 1 and maps to "", and every other member maps to its own name; for example GL
        ''' (7) yields "GL". No member is 0.
        ''' </summary>
        <TrxEnums.StringValue("")> NONE = 1
        <TrxEnums.StringValue("AP")> AP = 2
        <TrxEnums.StringValue("AR")> AR = 3
        <TrxEnums.StringValue("BB")> BB = 4
        <TrxEnums.StringValue("CM")> CM = 5
        <TrxEnums.StringValue("AD")> AD = 6
        <TrxEnums.StringValue("GL")> GL = 7
        <TrxEnums.StringValue("IM")> IM = 8
        <TrxEnums.StringValue("OE")> OE = 9
        <TrxEnums.StringValue("PO")> PO = 10
        <TrxEnums.StringValue("PR")> PR = 11
        <TrxEnums.StringValue("PP")> PP = 12
        <TrxEnums.StringValue("MC")> MC = 13
    End Enum

    Enum PeriodJournalKey
        ''' <summary>
        ''' Members 1 to 21 map to key text whose casing can differ from the member name. For
        ''' example, ES_IM_TRX_PROCESSING yields "ES_IM_Trx_Processing", so ToString cannot stand in
        ''' for GetStringValue. ES_IM_PHYSICAL_COUNT_PROC (3) and ES_IM_Physical_Count_Process (17)
        ''' are separate keys with different text.
        ''' </summary>
        <TrxEnums.StringValue("ES_PO_Receiving_Trx_Processing")> ES_PO_RECEIVING_TRX_PROCESSING = 1
        <TrxEnums.StringValue("ES_IM_Trx_Processing")> ES_IM_TRX_PROCESSING = 2
        <TrxEnums.StringValue("ES_IM_Physical_Count_Proc")> ES_IM_PHYSICAL_COUNT_PROC = 3
        <TrxEnums.StringValue("ES_Order_Entry_Sales_Journal")> ES_ORDER_ENTRY_SALES_JOURNAL = 4
        <TrxEnums.StringValue("ES_OE_Processing_Sales_Journal")> ES_OE_PROCESSING_SALES_JOURNAL = 5
        <TrxEnums.StringValue("ES_POP_Production_Trx_Posting")> ES_POP_PRODUCTION_TRX_POSTING = 6
        <TrxEnums.StringValue("ES_POP_Work_Order_Processing")> ES_POP_WORK_ORDER_PROCESSING = 7
        <TrxEnums.StringValue("ES_AP_Check_Register")> ES_AP_Check_Register = 8
        <TrxEnums.StringValue("ES_AP_Check_Voiding_Register")> ES_AP_Check_Voiding_Register = 9
        <TrxEnums.StringValue("ES_AP_Open_Item_Adjust_Reg")> ES_AP_Open_Item_Adjust_Reg = 10
        <TrxEnums.StringValue("ES_AP_Trx_Register")> ES_AP_Trx_Register = 11
        <TrxEnums.StringValue("ES_AR_Cash_Receipts_Journal")> ES_AR_Cash_Receipts_Journal = 12
        <TrxEnums.StringValue("ES_AR_Finance_Charges_Journal")> ES_AR_Finance_Charges_Journal = 13
        <TrxEnums.StringValue("ES_AR_Sales_Journal")> ES_AR_Sales_Journal = 14
        <TrxEnums.StringValue("ES_AR_Service_Journal")> ES_AR_Service_Journal = 15
        <TrxEnums.StringValue("ES_Cost_Activity_Trx_Journal")> ES_Cost_Activity_Trx_Journal = 16
        <TrxEnums.StringValue("ES_IM_Physical_Count_Process")> ES_IM_Physical_Count_Process = 17
        <TrxEnums.StringValue("ES_Order_Entry_Cash_Journal")> ES_Order_Entry_Cash_Journal = 18
        <TrxEnums.StringValue("ES_Payroll_Manual_Register")> ES_Payroll_Manual_Register = 19
        <TrxEnums.StringValue("ES_Payroll_Register")> ES_Payroll_Register = 20
        <TrxEnums.StringValue("Match_journal")> Match_journal = 21
        ' ES_PO_RECEIVING_TRX_PROCESSING ' Request for Receipt of Goods or Services
        ' ES_IM_TRX_PROCESSING ' Inventory Transactions - Issue, Return, Adjust, Receipt
        ' ES_IM_PHYSICAL_COUNT_PROC ' Inventory Count Proceessing 
        ' ES_ORDER_ENTRY_SALES_JOURNAL ' Order Entry Sales Journal
        ' ES_OE_PROCESSING_SALES_JOURNAL 'OE Shipment Transactions - Ship, Bill, Post, Cancel
        ' ES_POP_PRODUCTION_TRX_POSTING ' POP Production Trx Posting - Report Order, Scrap, Push Order, Final
        ' ES_POP_WORK_ORDER_PROCESSING ' Manufacturing Work Order Processing
        <TrxEnums.StringValue("1")> PROG_GL_PRD_KEY = 22
        ''' <summary>
        ''' From PROG_GL_PRD_KEY (22) on, each key is one character: the digits "1" to "9", then "A"
        ''' to "D". For example, PROG_PO_PRD_KEY (31) yields "A" and PROG_MC_PRD_KEY (34) yields
        ''' "D".
        ''' </summary>
        <TrxEnums.StringValue("2")> PROG_AR_PRD_KEY = 23
        <TrxEnums.StringValue("3")> PROG_AP_PRD_KEY = 24
        <TrxEnums.StringValue("4")> PROG_PR_PRD_KEY = 25
        <TrxEnums.StringValue("5")> PROG_AD_PRD_KEY = 26
        <TrxEnums.StringValue("6")> PROG_BB_PRD_KEY = 27
        <TrxEnums.StringValue("7")> PROG_CM_PRD_KEY = 28
        <TrxEnums.StringValue("8")> PROG_IM_PRD_KEY = 29
        <TrxEnums.StringValue("9")> PROG_OE_PRD_KEY = 30
        <TrxEnums.StringValue("A")> PROG_PO_PRD_KEY = 31
        <TrxEnums.StringValue("B")> PROG_BM_PRD_KEY = 32
        <TrxEnums.StringValue("C")> PROG_JE_PRD_KEY = 33
        <TrxEnums.StringValue("D")> PROG_MC_PRD_KEY = 34
    End Enum

    Enum DocumentType
        Issue = 1
        Receipt = 2
        Transfer = 3
        Allocation = 4
        OnOrdered = 5
        BeginningBalance = 6
        BinAdjustment = 7
        CostAdjustment = 8
        PhysicalCycleCount = 9
        QuantityAdjustment = 10
        ReportedProduction = 11
        LotSerialAdjustment = 12
        WipIssue = 13
        StageTransfer = 15
        ''' <summary>
        ''' ClearAllocations (14) is declared after StageTransfer (15). Enum.GetValues returns
        ''' members sorted by value, so it lists 14 first.
        ''' </summary>
        ClearAllocations = 14
        SelectForBilling = 16
        ResetPopAllocations = 99
    End Enum
    Enum DocumentSource
        NA = 1
        CustomerOrder = 2
        Internal = 3
        Manufacturing = 4
        PurchaseOrder = 5
        CreditMemo = 6
        Invoice = 7
    End Enum
    Enum DocumentSubType
        None = 0
        Reject = 1
        Staging = 2
        UnconfirmShip = 3
        SelectForBilling = 4
        Change = 5
        ConfirmBill = 6
        ReceivingDisposition = 7
        MaterialReview = 8
        RMA = 9
        POPPicking = 10
        CreditMemo = 11
        InTransit = 12
        InTransitApprovalChange = 13
        SFScrap = 14
    End Enum

    Enum PkgLinTrxType
        ''' <summary>
        ''' This enum and PkgSlTrxType match value for value and letter for letter. PkgLsTrxType has
        ''' no UnconfirmShipped, so from Add on its values are one lower: 5 is UnconfirmShipped here
        ''' but Add there. A cast between them by integer changes the meaning, while the letters
        ''' stay aligned.
        ''' </summary>
        <TrxEnums.StringValue("T")> Transfer = 1
        <TrxEnums.StringValue("I")> Issue = 2
        <TrxEnums.StringValue("R")> Returned = 3
        <TrxEnums.StringValue("S")> Ship = 4
        <TrxEnums.StringValue("U")> UnconfirmShipped = 5
        <TrxEnums.StringValue("A")> Add = 6
        <TrxEnums.StringValue("D")> Delete = 7
        <TrxEnums.StringValue("Q")> QtyAdjustment = 8
    End Enum

    Enum PkgLsTrxType
        <TrxEnums.StringValue("T")> Transfer = 1
        <TrxEnums.StringValue("I")> Issue = 2
        <TrxEnums.StringValue("R")> Returned = 3
        <TrxEnums.StringValue("S")> Ship = 4
        <TrxEnums.StringValue("A")> Add = 5
        <TrxEnums.StringValue("D")> Delete = 6
        <TrxEnums.StringValue("Q")> QtyAdjustment = 7
    End Enum

    Enum PkgSlTrxType
        <TrxEnums.StringValue("T")> Transfer = 1
        <TrxEnums.StringValue("I")> Issue = 2
        <TrxEnums.StringValue("R")> Returned = 3
        <TrxEnums.StringValue("S")> Ship = 4
        <TrxEnums.StringValue("U")> UnconfirmShipped = 5
        <TrxEnums.StringValue("A")> Add = 6
        <TrxEnums.StringValue("D")> Delete = 7
        <TrxEnums.StringValue("Q")> QtyAdjustment = 8
    End Enum

    Enum PkgTrxType
        <TrxEnums.StringValue("T")> Transfer = 1
        <TrxEnums.StringValue("I")> Issue = 2
        <TrxEnums.StringValue("R")> Returned = 3
        <TrxEnums.StringValue("S")> Ship = 4
        <TrxEnums.StringValue("U")> UnconfirmShipped = 5
        <TrxEnums.StringValue("A")> Add = 6
        <TrxEnums.StringValue("D")> Delete = 7
        ''' <summary>
        ''' Values 1 to 7 match PkgLinTrxType, but 8 differs: BinAssignment ("B") here,
        ''' QtyAdjustment ("Q") there.
        ''' </summary>
        <TrxEnums.StringValue("B")> BinAssignment = 8
        <TrxEnums.StringValue("L")> LineChange = 9
        <TrxEnums.StringValue("P")> ParentAssignment = 10
    End Enum

    Enum PkgLinTrxAction
        ''' <summary>
        ''' Starts at 4. From Move (5) through LetDownPartial (13), this enum matches PkgTrxAction
        ''' in both number and text. At 14 they part, with Transfer here and PutOnHold there, and
        ''' Add (4) shares its number with Build.
        ''' </summary>
        <TrxEnums.StringValue("Add")> Add = 4
        <TrxEnums.StringValue("Move")> Move = 5
        <TrxEnums.StringValue("IssPop")> PopIssue = 6
        <TrxEnums.StringValue("IssSF")> SFIssue = 7
        <TrxEnums.StringValue("Ship")> Ship = 8
        <TrxEnums.StringValue("StgShip")> StageShipping = 9
        <TrxEnums.StringValue("StgPro")> StageProduction = 10
        <TrxEnums.StringValue("IssPart")> IssuePartial = 11
        <TrxEnums.StringValue("LetDownW")> LetDownWhole = 12
        <TrxEnums.StringValue("LetDownP")> LetDownPartial = 13
        <TrxEnums.StringValue("Transfer")> Transfer = 14
        <TrxEnums.StringValue("Removed")> Removed = 15
        <TrxEnums.StringValue("QtyChg")> QtyChanged = 16
        <TrxEnums.StringValue("CountAdj")> CountAdj = 20
    End Enum

    Enum PkgTrxAction
        ''' <summary>
        ''' Create is 0, the default of this type. The longest texts run to eight characters, for
        ''' example "Consolid" and "LineRmvd".
        ''' </summary>
        <TrxEnums.StringValue("Create")> Create = 0
        <TrxEnums.StringValue("Split")> Split = 1
        <TrxEnums.StringValue("Destroy")> Destroy = 2
        <TrxEnums.StringValue("Consolid")> Consolidate = 3
        <TrxEnums.StringValue("Build")> Build = 4
        <TrxEnums.StringValue("Move")> Move = 5
        <TrxEnums.StringValue("IssPop")> PopIssue = 6
        <TrxEnums.StringValue("IssSF")> SFIssue = 7
        <TrxEnums.StringValue("Ship")> Ship = 8
        <TrxEnums.StringValue("StgShip")> StageShipping = 9
        <TrxEnums.StringValue("StgPro")> StageProduction = 10
        <TrxEnums.StringValue("IssPart")> IssuePartial = 11
        <TrxEnums.StringValue("LetDownW")> LetDownWhole = 12
        <TrxEnums.StringValue("LetDownP")> LetDownPartial = 13
        <TrxEnums.StringValue("OnHold")> PutOnHold = 14
        <TrxEnums.StringValue("OffHold")> ReleaseFromHold = 15
        <TrxEnums.StringValue("BinChg")> BinChange = 16
        <TrxEnums.StringValue("LineAdd")> LineAdd = 17
        <TrxEnums.StringValue("LineRmvd")> LineRmvd = 18
        <TrxEnums.StringValue("QtyAdj")> QtyAdj = 19
    End Enum

    Enum ObjectTrxType
        ''' <summary>
        ''' esNoTrx stands apart at 99, and 0 names no member.
        ''' </summary>
        esPopBackfill = 1
        esPopCreate = 2
        esSfCreateGeneratedOrder = 3
        esPopReleased = 4
        esPoCreate = 5
        esNoTrx = 99
    End Enum

    Enum PDSStatus
        <TrxEnums.StringValue("O")> Order = 1
        <TrxEnums.StringValue("S")> Billed = 2
        <TrxEnums.StringValue("I")> Invoiced = 3
        <TrxEnums.StringValue("P")> Posted = 4
        <TrxEnums.StringValue("H")> Hold = 5
    End Enum
    Enum PopBackfillMode
        BackfillOnly
        NoBackfill
        OptionalBackfill
    End Enum
    Enum PopComponentIssueCloseWarning
        None
        OverIssueSoft
        OverIssueHard
        OverIssueAndNoReturnsSoft
        OverIssueAndNoReturnsHard
    End Enum
    Enum PopComponentIssueWarning
        None
        CheckIfPartialIssuedHard
        CheckIfPartialIssuedSoft
        CheckIfFullyIssuedHard
        CheckIfFullyIssuedSoft
    End Enum
    Enum PopOverProductionWarning
        None
        Hard
        Soft
    End Enum

    Enum PopDefaultQuantity
        None
        QtyRemaining
        FixedValue
        QuantityPerCube
    End Enum

    Enum PopCompleteMethodEnum
        ''' <summary>
        ''' Undefined is -1, and implicit numbering continues from it, so
        ''' AlwaysCompleteOrderWhenReporting is 0 and NeverCompleteOrderWhenReporting is 3. A
        ''' default value of this type is therefore AlwaysCompleteOrderWhenReporting, not Undefined.
        ''' </summary>
        Undefined = -1
        AlwaysCompleteOrderWhenReporting
        CompleteWhenOrderIsFullyReported
        AllowUserToDecideWhenToComplete
        NeverCompleteOrderWhenReporting
    End Enum
    Enum SelectBillingMode
        CalculateOnly = 1
        LineItemSelect = 2
        FinalPost = 3
        HeaderUpdate = 4
    End Enum
    Enum PaperOrientationEnum
        ''' <summary>
        ''' Landscape (2) is declared before Portrait (1). Only the values decide what a stored
        ''' number means, not the declaration order.
        ''' </summary>
        DefaultPaperOrientation = 0
        Landscape = 2
        Portrait = 1
    End Enum
    Enum TransactionAction
        ''' <summary>
        ''' Commit is 0, so it is the default value of this type. No member is 2, and NoTransaction
        ''' is 3.
        ''' </summary>
        Commit = 0
        Rollback = 1
        NoTransaction = 3
    End Enum
    Enum TrxSourceAllocation
        ''' <summary>
        ''' Across every TrxSource enum and Source below, each source keeps one number: Inventory 1,
        ''' ShopFloor 2, OrderEntry 3, POP 4, PurchaseOrder 5. An integer therefore keeps its source
        ''' when cast between them, wherever the target enum has that member.
        ''' </summary>
        Inventory = 1
        OrderEntry = 3
        ShopFloor = 2
        POP = 4
    End Enum
    Enum TrxSourceBinAdjust
        Inventory = 1
    End Enum
    Enum TrxSourceIssue
        Inventory = 1
        ShopFloor = 2
        OrderEntry = 3
        POP = 4
        PurchaseOrder = 5
    End Enum
    Enum TrxSourceOnOrder
        Inventory = 1
        ShopFloor = 2
        POP = 4
        PurchaseOrder = 5
    End Enum
    Enum TrxSourceReceipt
        Inventory = 1
        ShopFloor = 2
        OrderEntry = 3
        POP = 4
        PurchaseOrder = 5
    End Enum
    Enum TrxSourceSLAdjust
        Inventory = 1
    End Enum
    Enum TrxSourceTransfer
        Inventory = 1
    End Enum

    Enum PreloadTrxType
        ''' <summary>
        ''' Only IMISSUE has an explicit value, and the rest count on from it, so PPCREATE is 26.
        ''' IMBINADJ (18) yields "IMBINADJUST", the only member here whose text differs from its
        ''' name.
        ''' </summary>
        <TrxEnums.StringValue("IMISSUE")> IMISSUE = 1
        <TrxEnums.StringValue("IMRECEIPT")> IMRECEIPT
        <TrxEnums.StringValue("IMTRANSFER")> IMTRANSFER
        <TrxEnums.StringValue("ITRECEIVE")> ITRECEIVE
        <TrxEnums.StringValue("ITSHIP")> ITSHIP
        <TrxEnums.StringValue("OESHIP")> OESHIP
        <TrxEnums.StringValue("PKGPACKPALLET")> PKGPACKPALLET
        <TrxEnums.StringValue("PORECEIPT")> PORECEIPT
        <TrxEnums.StringValue("PPISSUE")> PPISSUE
        <TrxEnums.StringValue("PPPROD")> PPPROD
        <TrxEnums.StringValue("PPRETURN")> PPRETURN
        <TrxEnums.StringValue("SFACTIVITY")> SFACTIVITY
        <TrxEnums.StringValue("SFISSUE")> SFISSUE
        <TrxEnums.StringValue("SFRETURN")> SFRETURN
        <TrxEnums.StringValue("OEBILL")> OEBILL
        <TrxEnums.StringValue("ITUNRECEIVE")> ITUNRECEIVE
        <TrxEnums.StringValue("ITUNSHIP")> ITUNSHIP
        <TrxEnums.StringValue("IMBINADJUST")> IMBINADJ
        <TrxEnums.StringValue("IMLSADJUST")> IMLSADJUST
        <TrxEnums.StringValue("PORCVDISP")> PORCVDISP
        <TrxEnums.StringValue("POMATREVDISP")> POMATREVDISP
        <TrxEnums.StringValue("PICKITEM")> PICKITEM
        <TrxEnums.StringValue("RMARECEIPT")> RMARECEIPT
        <TrxEnums.StringValue("OESTAGING")> OESTAGING
        <TrxEnums.StringValue("PPSTAGING")> PPSTAGING
        <TrxEnums.StringValue("PPCREATE")> PPCREATE
    End Enum

    ''' <summary>
    ''' CompanyData is 0, and Maclock and Fenbenex follow as 1 and 2.
    ''' </summary>
    Enum DatabaseType

        CompanyData = 0
        Maclock
        Fenbenex
        ''' <summary>
        ''' Trx follows as 3. Because the values are implicit, inserting a member above it renumbers
        ''' it.
        ''' </summary>
        Trx
    End Enum

    Enum CycleCountPKGPostAction
        ''' <summary>
        ''' NoChange is 1 here but 3 in CycleCountPostAction, with the same letter "C" in both.
        ''' </summary>
        <TrxEnums.StringValue("C")> NoChange = 1
    End Enum

    Enum CycleCountPostAction
        <TrxEnums.StringValue("A")> Add = 1
        <TrxEnums.StringValue("D")> Delete = 2
        <TrxEnums.StringValue("C")> NoChange = 3
    End Enum

    Enum BatchPickHeaderStatus
        <TrxEnums.StringValue("G")> Generated = 1
        <TrxEnums.StringValue("R")> Released = 2
        <TrxEnums.StringValue("C")> Closed = 3
    End Enum

    Enum SortOrder
        Ascending = 0
        Descending = 1
    End Enum
    Enum SerialOrLot
        <TrxEnums.StringValue("S")> Serial = 1
        <TrxEnums.StringValue("L")> Lot = 2
        <TrxEnums.StringValue("N")> Neither = 3
    End Enum
    Enum SerialLotStatus
        <TrxEnums.StringValue("A")> Available = 1
        <TrxEnums.StringValue("H")> ManualHold = 2
    End Enum

    Enum SerialLotIssuePackages
        ''' <summary>
        ''' Values 2 to 4 match SerialLotPackages, but 1 is Pickpack here and PurchaseOrder there.
        ''' </summary>
        Pickpack = 1
        InventoryMaintenance = 2
        ShopFloor = 3
        POP = 4
    End Enum

    Enum SerialLotPackages
        ''' <summary>
        ''' The codes match those of Source for the same package, but the numbers do not.
        ''' PurchaseOrder is 1 here and 5 in Source, and InventoryMaintenance is 2 here while
        ''' Source.Inventory is 1. Only the code text carries across.
        ''' </summary>
        <TrxEnums.StringValue("PO")> PurchaseOrder = 1
        <TrxEnums.StringValue("IM")> InventoryMaintenance = 2
        <TrxEnums.StringValue("SF")> ShopFloor = 3
        <TrxEnums.StringValue("PP")> POP = 4
    End Enum

    Enum SerialLotBuildType
        ''' <summary>
        ''' StaticGlobal is 1, and the next twelve members count on to JulianDay at 13.
        ''' DayOfWeekMonday and DayOfWeekSunday are set explicitly to 14 and 15, the same values
        ''' implicit numbering would have given them.
        ''' </summary>
        StaticGlobal = 1
        LookupTableColumn
        DateValue
        TimeValue
        SeqGlobal
        PocketEsFields
        Year
        Month
        Day
        JulianDate
        MacolaImSetup
        Manual
        JulianDay
        DayOfWeekMonday = 14
        DayOfWeekSunday = 15
    End Enum

    Enum SerialLotDefinitionType
        ''' <summary>
        ''' Undefined takes 0, so it is the default value of this type.
        ''' </summary>
        Undefined
        IMSetup
        Manual
        FenbenexBuild
    End Enum

    Enum Source
        ''' <summary>
        ''' Implicit values after Inventory = 1 give ShopFloor 2, OrderEntry 3, POP 4 and
        ''' PurchaseOrder 5, the same numbers as the TrxSource enums.
        ''' </summary>
        <TrxEnums.StringValue("IM")> Inventory = 1
        <TrxEnums.StringValue("SF")> ShopFloor
        <TrxEnums.StringValue("OE")> OrderEntry
        <TrxEnums.StringValue("PP")> POP
        <TrxEnums.StringValue("PO")> PurchaseOrder
    End Enum

    Enum EndItemCodesEnum
        esFeatureItem = 1
        esKitItem = 2
        esOther = 3
    End Enum
    Enum FilterType
        StartsWith
        Contains
        NotContains
        NotStartsWith
    End Enum

    Enum ControlTypesEnum

        ''' <summary>
        ''' None gets 0 implicitly, and the other members are set explicitly to 1 through 6.
        ''' </summary>
        None

        TextBox = 1

        ComboBox = 2

        DateEdit = 3

        TextBoxSearch = 4

        NumberTextBox = 5

        CheckEdit = 6

    End Enum

    Enum BurdenType
        Standard = 1
        Current = 2
        Projected = 3
    End Enum

    Public Sub New()
        ' A Boolean field already starts False, so this line only restates the initial state.
        disposedValue = False
    End Sub

#Region "Method"


    ''' <summary>
    ''' Finds the public field named by value.ToString() on the value's enum type and returns the
    ''' Value of its first StringValue attribute, or an empty string when the member has none. For
    ''' example, InventoryCostMethod.Last gives "R". A value that names no member, such as 0 for an
    ''' enum starting at 1, turns into digit text. GetField then returns Nothing, and reading its
    ''' attributes throws. A Nothing argument throws at GetType. For aliased values, ToString may
    ''' pick any of the names that share the number.
    ''' </summary>
    Public Shared Function GetStringValue(ByVal [value] As [Enum]) As String

        ' Get the type

        Dim type As Type = [value].[GetType]()

        ' Get fieldinfo for this type

        Dim fieldInfo As System.Reflection.FieldInfo = type.GetField([value].ToString())

        '  Get the stringvalue attributes

        Dim attribs As TrxEnums.StringValue() = CType(fieldInfo.GetCustomAttributes(GetType(TrxEnums.StringValue), False), StringValue())

        ' Return the first if there was one

        Return If((attribs.Length > 0), attribs(0).Value, String.Empty)

    End Function

    ''' <summary>
    ''' Returns the member name for iEnumValue, or the name for iAltEnumValue when the first is
    ''' undefined. For example, with GetType(TrxEnums.DocumentType), (50, 99) returns
    ''' "ResetPopAllocations", (14, 99) returns "ClearAllocations", and (50, Nothing) returns an
    ''' empty string. Enum.IsDefined checks against the enum's underlying type, so an enum not based
    ''' on Integer makes it throw.
    ''' </summary>
    Public Shared Function GetEnumName(enumType As System.Type, iEnumValue As Integer, iAltEnumValue As Integer?) As String
        ' Stays empty only when iEnumValue is undefined and no alternative was passed.
        Dim sRtn As String = String.Empty

        If Not enumType.IsEnum Then
            Throw New ArgumentException("Type must be an enumeration")
        Else
            ' A defined first value wins, and the alternative is not examined in that case.
            If [Enum].IsDefined(enumType, iEnumValue) Then
                sRtn = [Enum].GetName(enumType, iEnumValue)
            Else
                If iAltEnumValue.HasValue Then
                    If [Enum].IsDefined(enumType, iAltEnumValue) Then
                        sRtn = [Enum].GetName(enumType, iAltEnumValue)
                    Else
                        ' When an alternative is given, this is the only failure case: both values
                        ' are undefined.
                        Throw New ArgumentException("No valid enumeration values found")
                    End If
                End If
            End If
        End If
        Return sRtn
    End Function

    ''' <summary>
    ''' Releases nothing. The If block is empty and the disposing argument is not read, so every
    ''' call just sets disposedValue to True, and a second call has the same effect as the first.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub



#End Region

#Region " StringValue Attribute "

    ''' This attribute is used to represent a string value
    ''' for a value in an enum.
    Public Class StringValue

        Inherits Attribute

#Region " Properties "

        ''' <summary>
        ''' Only the constructor sets this, and it is exposed read-only through Value, so an
        ''' attribute's text is fixed once it is declared.
        ''' </summary>
        Dim c_sValue As String
        ''' Holds the stringvalue for a value in an enum.
        Public ReadOnly Property Value() As String
            Get
                Return Me.c_sValue
            End Get
        End Property

#End Region

#Region " Constructors "

        ''' Constructor used to init a StringValue Attribute
        Public Sub New(ByVal svalue As String)
            ' Stores the text as given. An empty string is accepted, and several members above use
            ' one.
            Me.c_sValue = svalue
        End Sub

#End Region

    End Class
#End Region

#Region "IDisposable Support"

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Dispose(True) has already set the flag. This call tells the runtime to skip finalization
        ' for the instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
