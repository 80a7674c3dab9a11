' Holds the in-memory data objects that this add-on passes between its forms and exposes to COM
' clients: bin and serial/lot quantity lists, bin-to-bin transfer lines, search and document
' parameter lists, document-to-printer mappings, date filter choices, toolbar and form records,
' and a routine that fills in a settings DataSet schema. Each list class wraps a private ArrayList
' and hands out a small enumerator that walks that same live list by position. A caller fills a
' bin list through its add function, adds serial/lot lines to each bin's SerialLotNumbers, and
' only then calls Consolidate. Consolidate merges duplicate bins and then duplicate lots inside
' each surviving bin. Every quantity passes through rounding driven by the shared settings
' g_bUseCustomPrecision and g_iDecimalPlacesForQtyTrx.
Imports SAPbobsCOM
Imports System.Runtime.InteropServices
''' <summary>
''' The outer class is registered for COM through ComClass with the three GUID constants below.
''' Other code reaches the nested types through this class, as in DataStructures.ItemBin.
''' </summary>
<ComClass(DataStructures.ClassId, DataStructures.InterfaceId, DataStructures.EventsId)> _
Public Class DataStructures
    Implements System.IDisposable

#Region "COM GUIDs"
    ''' <summary>
    ''' These identifiers give the class its COM identity, so changing any of them changes what
    ''' registered COM clients must use to create or bind to the class.
    ''' </summary>
    Public Const ClassId As String = "62b67b8f-4324-44fa-ab83-644424b9a425"
    Public Const InterfaceId As String = "b2812441-4e8a-4bae-b147-b8a204fab650"
    Public Const EventsId As String = "3cd9c828-e8a0-4c80-82ef-416f7af2af5a"
#End Region

#Region "Constructor and destructors"

    ''' <summary>
    ''' COM clients can only create a ComClass type through a public parameterless constructor, so
    ''' this empty one must stay even though it does no work.
    ''' </summary>
    Public Sub New()
    End Sub
#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose call so that later calls are recognised as repeats.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region
#End Region

#Region "Methods"
    ''' <summary>
    ''' Brings a settings DataSet up to the expected layout without touching data already in it.
    ''' Each table is added only when missing. For Settings, ProjectAgilityLastUsed and
    ''' ProjectFormStudioLastUsed, each column is also added only when missing, so calling the
    ''' method again on the same DataSet adds nothing. Example: a DataSet whose Settings table
    ''' already has ProjectTabUsed gets only a MaintenanceFilter column there, plus whatever the
    ''' other tables lack. A Nothing DataSet fails on the first Tables access.
    ''' </summary>
    Public Sub BuildAgilityDesignerXml(ByVal dsAgilityDesigner As DataSet)
        ' obj only serves as a handle to the column just added, so that its DataType and
        ' DefaultValue can be set in the following lines. Its initial instance is replaced on the
        ' first Columns.Add.
        Dim obj As New DataColumn()
        Dim ContentJobTable As New DataTable()
        ' The table must exist before the With block below, because Tables("Settings") would
        ' return Nothing and the Columns calls would then fail.
        If dsAgilityDesigner.Tables.Contains("Settings") = False Then
            dsAgilityDesigner.Tables.Add("Settings")
        End If
        With dsAgilityDesigner.Tables("Settings")
            If dsAgilityDesigner.Tables("Settings").Columns.Contains("ProjectTabUsed") = False Then
                obj = .Columns.Add("ProjectTabUsed")
                ' The type is set right after Columns.Add while the column is new. Columns added
                ' without a DataType, such as MaintenanceFilter, Company, ProjectID and Name, keep
                ' the DataColumn default type of String.
                obj.DataType = System.Type.GetType("System.Int16")
                obj.DefaultValue = 0
            End If
            If dsAgilityDesigner.Tables("Settings").Columns.Contains("MaintenanceFilter") = False Then
                obj = .Columns.Add("MaintenanceFilter")
            End If
        End With

        ' Same add-if-missing pattern as Settings. Each of the four columns is checked on its own,
        ' so a table saved with only some of them is completed rather than rebuilt.
        If dsAgilityDesigner.Tables.Contains("ProjectAgilityLastUsed") = False Then
            dsAgilityDesigner.Tables.Add("ProjectAgilityLastUsed")
        End If
        With dsAgilityDesigner.Tables("ProjectAgilityLastUsed")
            If dsAgilityDesigner.Tables("ProjectAgilityLastUsed").Columns.Contains("Company") = False Then
                obj = .Columns.Add("Company")
            End If
            If dsAgilityDesigner.Tables("ProjectAgilityLastUsed").Columns.Contains("ProjectID") = False Then
                obj = .Columns.Add("ProjectID")
            End If
            If dsAgilityDesigner.Tables("ProjectAgilityLastUsed").Columns.Contains("Name") = False Then
                obj = .Columns.Add("Name")
            End If
            ' UseDate is the only typed column in this table. Its DateTime type lets the values be
            ' compared and sorted as dates rather than as text.
            If dsAgilityDesigner.Tables("ProjectAgilityLastUsed").Columns.Contains("UseDate") = False Then
                obj = .Columns.Add("UseDate")
                obj.DataType = System.Type.GetType("System.DateTime")
            End If
        End With

        ' Unlike the other three tables, DesignerSettings gets its columns only when the table
        ' itself is created here. If the table is already present, its columns are not checked and
        ' nothing is added to it.
        If dsAgilityDesigner.Tables.Contains("DesignerSettings") = False Then
            dsAgilityDesigner.Tables.Add("DesignerSettings")
            With dsAgilityDesigner.Tables("DesignerSettings")
                ' Each row holds one named setting. ValueType sits alongside the typed columns
                ' StringValue, IntValue, DecimalValue, DateValue and BooleanValue, one per kind of
                ' value. Defaults are given to every value column except DateValue, so a new row
                ' has a defined value in those columns.
                obj = .Columns.Add("SettingName")
                obj.DataType = System.Type.GetType("System.String")
                obj = .Columns.Add("ValueType")
                obj.DataType = System.Type.GetType("System.Int16")
                obj.DefaultValue = 0
                obj = .Columns.Add("StringValue")
                obj.DataType = System.Type.GetType("System.String")
                obj.DefaultValue = ""
                obj = .Columns.Add("IntValue")
                obj.DataType = System.Type.GetType("System.Int32")
                obj.DefaultValue = 0
                obj = .Columns.Add("DecimalValue")
                obj.DataType = System.Type.GetType("System.Double")
                obj.DefaultValue = 0
                obj = .Columns.Add("DateValue")
                obj.DataType = System.Type.GetType("System.DateTime")
                obj = .Columns.Add("BooleanValue")
                obj.DataType = System.Type.GetType("System.Boolean")
                obj.DefaultValue = -1
            End With
        End If

        ' Has the same four columns, the same types and the same add-if-missing checks as
        ' ProjectAgilityLastUsed, so code that reads one table can read the other.
        If dsAgilityDesigner.Tables.Contains("ProjectFormStudioLastUsed") = False Then
            dsAgilityDesigner.Tables.Add("ProjectFormStudioLastUsed")
        End If
        With dsAgilityDesigner.Tables("ProjectFormStudioLastUsed")
            If dsAgilityDesigner.Tables("ProjectFormStudioLastUsed").Columns.Contains("Company") = False Then
                obj = .Columns.Add("Company")
            End If
            If dsAgilityDesigner.Tables("ProjectFormStudioLastUsed").Columns.Contains("ProjectID") = False Then
                obj = .Columns.Add("ProjectID")
            End If
            If dsAgilityDesigner.Tables("ProjectFormStudioLastUsed").Columns.Contains("Name") = False Then
                obj = .Columns.Add("Name")
            End If
            If dsAgilityDesigner.Tables("ProjectFormStudioLastUsed").Columns.Contains("UseDate") = False Then
                obj = .Columns.Add("UseDate")
                obj.DataType = System.Type.GetType("System.DateTime")
            End If
        End With
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Public entry point of the standard dispose pattern. It runs the shared Dispose(True) and
    ''' then tells the garbage collector to skip finalization for this instance.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#Region "Global Data Structures"

#Region "Documents"


#End Region

#Region "Form Open"

    ''' <summary>
    ''' Groups a view's identifier, display name and DataSet so they can be passed around as one
    ''' object. The DataSet is held by reference, so changes made through ViewXML are seen by
    ''' everyone holding the same DataSet.
    ''' </summary>
    Public Class HostedView
        Private c_sViewID As String = ""
        Private c_sViewName As String = ""
        Private c_dsViewXML As DataSet = Nothing

        ''' <summary>
        ''' Takes all three values at once, so there is no empty-construction path. The field
        ''' initializers are replaced by the arguments on every construction.
        ''' </summary>
        Public Sub New(ByVal sViewID As String, ByVal sViewName As String, ByVal dsViewXML As DataSet)
            c_sViewID = sViewID
            c_sViewName = sViewName
            c_dsViewXML = dsViewXML
        End Sub

        Public Property ViewXML() As DataSet
            Get
                Return c_dsViewXML
            End Get
            Set(ByVal value As DataSet)
                c_dsViewXML = value
            End Set
        End Property
        Public Property ViewName() As String
            Get
                Return c_sViewName
            End Get
            Set(ByVal Value As String)
                c_sViewName = Value
            End Set
        End Property
        Public Property ViewID() As String
            Get
                Return c_sViewID
            End Get
            Set(ByVal Value As String)
                c_sViewID = Value
            End Set
        End Property
    End Class
#Region "Order Status"

#End Region

#End Region

#Region "Drop Ship Orders"

    ''' <summary>
    ''' Pairs a numeric payment type with a text code and a description, so one entry can be looked
    ''' up from either form of the code.
    ''' </summary>
    Public Class ShippingPaymentTypeData
        Private c_sDescription As String = ""
        ''' <summary>
        ''' The -1 initial value is replaced in the only constructor, so every instance starts with
        ''' the number passed in.
        ''' </summary>
        Private c_iPaymentTypeSDK As Integer = -1
        Private c_sAPIPaymentTypeCode As String = ""

        Public Sub New(ByVal iPaymentTypeSDK As Integer, ByVal sAPIPaymentTypeCode As String, ByVal sDescription As String)
            c_iPaymentTypeSDK = iPaymentTypeSDK
            c_sAPIPaymentTypeCode = sAPIPaymentTypeCode
            c_sDescription = sDescription
        End Sub

        Public Property sDescription() As String
            Get
                Return c_sDescription
            End Get
            Set(ByVal Value As String)
                c_sDescription = Value
            End Set
        End Property

        Public Property PaymentTypeSDK() As Integer
            Get
                Return c_iPaymentTypeSDK
            End Get
            Set(ByVal Value As Integer)
                c_iPaymentTypeSDK = Value
            End Set
        End Property
        Public Property APIPaymentTypeCode() As String
            Get
                Return c_sAPIPaymentTypeCode
            End Get
            Set(ByVal Value As String)
                c_sAPIPaymentTypeCode = Value
            End Set
        End Property
    End Class
#End Region

#Region "Toolbar Navigator"
    ''' <summary>
    ''' Carries a date filter's type code and start/end dates from one form to another.
    ''' PulledStartDate is a separate flag that callers set after construction; neither constructor
    ''' sets it.
    ''' </summary>
    Public Class PassingDateRange
        Private c_bPulledStartDate As Boolean = False
        Private c_sTypeCode As String = ""
        ''' <summary>
        ''' Both dates start at the same fixed value rather than Date.MinValue. Code that checks
        ''' whether a date was supplied has to compare against this exact value.
        ''' </summary>
        Private c_dtStartDate As Date = #1/1/1753#
        Private c_dtEndDate As Date = #1/1/1753#

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Sets the code and both dates. PulledStartDate keeps its False initial value.
        ''' </summary>
        Public Sub New(ByVal sTypeCode As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date)
            c_sTypeCode = sTypeCode
            c_dtStartDate = dtStartDate
            c_dtEndDate = dtEndDate
        End Sub

        Public Property PulledStartDate() As Boolean
            Get
                Return c_bPulledStartDate
            End Get
            Set(ByVal value As Boolean)
                c_bPulledStartDate = value
            End Set
        End Property
        Public Property TypeCode() As String
            Get
                Return c_sTypeCode
            End Get
            Set(ByVal Value As String)
                c_sTypeCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the type code, so any string conversion of this object, including list display,
        ''' shows the code. DateFilterType returns its description instead.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return c_sTypeCode
        End Function

        Public Property StartDate() As Date
            Get
                Return c_dtStartDate
            End Get
            Set(ByVal Value As Date)
                c_dtStartDate = Value
            End Set
        End Property
        Public Property EndDate() As Date
            Get
                Return c_dtEndDate
            End Get
            Set(ByVal Value As Date)
                c_dtEndDate = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Describes one entry in a date filter list: a short type code, a description, and the period
    ''' kind derived from that code.
    ''' </summary>
    Public Class DateFilterType
        Private c_sTypeCode As String = ""
        Private c_sTypeDescription As String = ""
        ''' <summary>
        ''' DateRangeType does not read this field. The property derives its value from c_sTypeCode
        ''' on every read.
        ''' </summary>
        Private c_eDateRangeType As TrxEnums.DatePeriodType = TrxEnums.DatePeriodType.AllDates

        Public Sub New()
        End Sub
        ''' <summary>
        ''' The period kind is not passed in. It follows from sTypeCode through DateRangeType each
        ''' time it is read.
        ''' </summary>
        Public Sub New(ByVal sTypeCode As String, ByVal sDescription As String)
            c_sTypeCode = sTypeCode
            c_sTypeDescription = sDescription
        End Sub

        ''' <summary>
        ''' Returns the description so that list controls bound to these objects show readable text
        ''' while the code stays available in TypeCode.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return c_sTypeDescription
        End Function
        ''' <summary>
        ''' Maps the stored code to a period kind each time it is read, so setting TypeCode later
        ''' changes the result straight away. Example: TypeCode "TWNW" gives ThisWeekNextWeek,
        ''' "1CFQ" gives FirstCalQtr, and an unlisted code such as "XYZ" gives AllDates.
        ''' </summary>
        Public ReadOnly Property DateRangeType() As TrxEnums.DatePeriodType
            Get
                ' The codes are matched as whole strings, so a code stored with extra spaces does
                ' not match its entry and falls through to Case Else.
                Select Case c_sTypeCode
                    Case "LMTMNM"
                        Return TrxEnums.DatePeriodType.LastMonthThisMonthNextMonth
                    Case "LW"
                        Return TrxEnums.DatePeriodType.LastWeek
                    Case "LWTWNW"
                        Return TrxEnums.DatePeriodType.LastWeekThisWeekNextWeek
                    Case "NM"
                        Return TrxEnums.DatePeriodType.NextMonth
                    Case "NW"
                        Return TrxEnums.DatePeriodType.NextWeek
                    Case "TM"
                        Return TrxEnums.DatePeriodType.ThisMonth
                    Case "TMNM"
                        Return TrxEnums.DatePeriodType.ThisMonthNextMonth
                    Case "TW"
                        Return TrxEnums.DatePeriodType.ThisWeek
                    Case "TWNW"
                        Return TrxEnums.DatePeriodType.ThisWeekNextWeek
                    Case "T"
                        Return TrxEnums.DatePeriodType.Today
                    Case "Y"
                        Return TrxEnums.DatePeriodType.Yesterday
                    Case "DR"
                        Return TrxEnums.DatePeriodType.DateRange
                    Case "GET"
                        Return TrxEnums.DatePeriodType.GreaterEqualToday
                    Case "GT"
                        Return TrxEnums.DatePeriodType.GreaterToday
                    Case "LET"
                        Return TrxEnums.DatePeriodType.LessEqualToday
                    Case "LT"
                        Return TrxEnums.DatePeriodType.LessToday
                    Case "1CFQ"
                        Return TrxEnums.DatePeriodType.FirstCalQtr
                    Case "2CFQ"
                        Return TrxEnums.DatePeriodType.SecondCalQtr
                    Case "3CFQ"
                        Return TrxEnums.DatePeriodType.ThirdCalQtr
                    Case "4CFQ"
                        Return TrxEnums.DatePeriodType.FourthCalQtr
                    Case "LM"
                        Return TrxEnums.DatePeriodType.LastMonth
                    Case "LY"
                        Return TrxEnums.DatePeriodType.LastYear
                    ' Every code not listed, including a TypeCode that was never set, yields
                    ' AllDates. That means no date restriction rather than an error.
                    Case Else
                        Return TrxEnums.DatePeriodType.AllDates
                End Select
            End Get
        End Property
        Public Property TypeCode() As String
            Get
                Return c_sTypeCode
            End Get
            Set(ByVal Value As String)
                c_sTypeCode = Value
            End Set
        End Property
        Public Property TypeDescription() As String
            Get
                Return c_sTypeDescription
            End Get
            Set(ByVal Value As String)
                c_sTypeDescription = Value
            End Set
        End Property
    End Class
#End Region

#Region "Toolbar"
    ''' <summary>
    ''' Plain record of a toolbar button's identity, placement, type and enabling rules. It has
    ''' public fields and no behaviour, so every field starts at its type default until the caller
    ''' fills it.
    ''' </summary>
    Public Class ToolbarButton
        Public ButtonGuid As String
        Public Enabled As Boolean
        Public ButtonLocation As String
        Public BypassSQL As Boolean
        Public ButtonType As String
        Public Caption As String
        Public AllowNoRowSelected As Boolean
        Public AllowEmptyGrid As Boolean

        Public Sub New()

        End Sub

    End Class
#End Region

#Region "Ribbonbar"
    ''' <summary>
    ''' Record of a ribbon page's identifier and default marker. IsDefault is a String, not a
    ''' Boolean, so callers compare it as text.
    ''' </summary>
    Public Class RibbonbarPage
        Public PageGuid As String
        Public IsDefault As String

        Public Sub New()

        End Sub

    End Class
    ''' <summary>
    ''' Record of one open form's view identifier, current layout and two flags, filled field by
    ''' field after construction.
    ''' </summary>
    Public Class cOpenForms
        Public ViewGuid As String
        Public CurrentLayout As String
        Public Focused As Boolean
        Public ExecuteFilter As Boolean

        Public Sub New()

        End Sub

    End Class
#End Region

#Region "Purchase Orders"

    ''' <summary>
    ''' Describes one order line to be created: item, quantity and location, plus Par_ and Org_
    ''' fields that carry parent and originating order references. Nothing here checks that those
    ''' fields are filled.
    ''' </summary>
    Public Class cPOPOrderToCreate
        Public ItemNo As String
        Public Quantity As Double
        Public Loc As String
        Public Par_ord_no As String
        Public Par_ord_type As String
        Public Par_Seq_no As Short
        Public Par_lev_no As Short
        Public Org_ord_no As String
        Public Org_item_no As String
        Public Org_level As Short

        Public Sub New()

        End Sub

    End Class
#End Region

#Region "Bins, SerialLots and Warehouses"

#Region "Bin Structures - Item Bins, Item Bin Serial Number Lots"

    ''' <summary>
    ''' A COM-visible, enumerable list of ItemBin entries for one item. Callers add bins with add,
    ''' attach serial/lot lines to each returned bin, and may call Consolidate to merge bins that
    ''' share a bin number. Item, Count and For Each all work on the same underlying ArrayList.
    ''' </summary>
    <ComClass(ItemBins.ClassId, ItemBins.InterfaceId, ItemBins.EventsId)> _
    Public Class ItemBins
        Implements System.Collections.IEnumerable, _
                    System.IDisposable

        Public Const ClassId As String = "c2dee9ea-fe1d-41fb-bbe8-68807996e7af"
        Public Const InterfaceId As String = "f0ac14f0-f8e8-40cd-abb8-946debf77813"
        Public Const EventsId As String = "70eb75f8-ead9-4239-9bb0-3a83cc114a1b"

        ''' <summary>
        ''' Holds ItemBin objects in the order they were added, and Consolidate keeps first-seen
        ''' order. Only add and Consolidate change this list.
        ''' </summary>
        Private m_Bins As _
        New System.Collections.ArrayList

        ''' <summary>
        ''' Merges bins whose BinNumber matches without regard to case into the first one seen.
        ''' Quantities are summed and the later bins' serial/lot lines are copied into it. Then each
        ''' survivor's lots are merged as well. Example: a1 (qty 2, lot L1 qty 1), A1 (qty 3, lot L1
        ''' qty 3) and B2 (qty 1) become the original a1 object with qty 5 and a single L1 of qty 4,
        ''' followed by B2. The function sets no return value, so callers receive Nothing; the
        ''' result is the reordered list itself.
        ''' </summary>
        Public Function Consolidate() As Object
            Dim CreatedBins As New Microsoft.VisualBasic.Collection
            Dim oBin As DataStructures.ItemBin
            Dim oCreatedBin As DataStructures.ItemBin
            Dim oItemSerialLot As DataStructures.ItemSerialLot

            ' A bin whose BinNumber is Nothing throws at ToUpper, so every bin must have a number
            ' before this runs.
            For Each oBin In m_Bins
                ' The Collection key is the upper-cased bin number, so "a1" and "A1" count as the
                ' same bin. The first bin with a key is stored as-is and becomes the one that
                ' collects the later matches.
                If CreatedBins.Contains(oBin.BinNumber.ToUpper) = False Then
                    CreatedBins.Add(oBin, oBin.BinNumber.ToUpper)
                Else
                    ' The surviving bin is changed in place, so any reference a caller kept to
                    ' that first bin sees the new total and the added lots.
                    oCreatedBin = CType(CreatedBins.Item(oBin.BinNumber.ToUpper), DataStructures.ItemBin)
                    oCreatedBin.Quantity += oBin.Quantity
                    ' Only the duplicate bin's serial/lot lines are carried over. Its own user
                    ' fields, comments and FromBinNumber are not, so the surviving bin keeps only
                    ' its own values for those.
                    For Each oItemSerialLot In oBin.SerialLotNumbers
                        ' Each lot is re-created through Add instead of moving the existing
                        ' object, so the new line gets a fresh ItemSerialLot with the same number
                        ' and quantity. Its attributes are then copied field by field below. Any
                        ' field added to ItemSerialLot later must also be added to this list to
                        ' survive the merge.
                        With oCreatedBin.SerialLotNumbers.Add(oItemSerialLot.SerialLotNumber, oItemSerialLot.Quantity)
                            .HoldFlag = oItemSerialLot.HoldFlag
                            .MfgBatchNo = oItemSerialLot.MfgBatchNo
                            .MfgSerialLotNumber = oItemSerialLot.MfgSerialLotNumber
                            .HoldReason = oItemSerialLot.HoldReason
                            .Comment1 = oItemSerialLot.Comment1
                            .Comment2 = oItemSerialLot.Comment2
                            .EffectiveDate = oItemSerialLot.EffectiveDate
                            .ExpirationDate = oItemSerialLot.ExpirationDate
                            .Release = oItemSerialLot.Release
                            .User_14_date = oItemSerialLot.User_14_date
                            .User_15_date = oItemSerialLot.User_15_date
                            .User_16_date = oItemSerialLot.User_16_date
                            .User_def_fld_1 = oItemSerialLot.User_def_fld_1
                            .User_def_fld_2 = oItemSerialLot.User_def_fld_2
                            .User_def_fld_3 = oItemSerialLot.User_def_fld_3
                            .User_def_fld_4 = oItemSerialLot.User_def_fld_4
                            .User_def_fld_5 = oItemSerialLot.User_def_fld_5
                            .User_fld_10 = oItemSerialLot.User_fld_10
                            .User_fld_11 = oItemSerialLot.User_fld_11
                            .User_fld_12 = oItemSerialLot.User_fld_12
                            .User_fld_13 = oItemSerialLot.User_fld_13
                            .User_fld_17 = oItemSerialLot.User_fld_17
                            .User_fld_18 = oItemSerialLot.User_fld_18
                            .User_fld_19 = oItemSerialLot.User_fld_19
                            .User_fld_20 = oItemSerialLot.User_fld_20
                            .User_fld_6 = oItemSerialLot.User_fld_6
                            .User_fld_7 = oItemSerialLot.User_fld_7
                            .User_fld_8 = oItemSerialLot.User_fld_8
                            .User_fld_9 = oItemSerialLot.User_fld_9
                        End With
                    Next
                End If
            Next
            ' The list is emptied only after all merging is done, because the loop above was still
            ' enumerating it.
            m_Bins.Clear()
            ' A VB Collection enumerates in the order items were added, so the rebuilt list keeps
            ' the first-seen order of the bin numbers.
            For Each oCreatedBin In CreatedBins
                ' Lots are merged after the bin merge so that lines copied in from duplicate bins
                ' are combined with the survivor's own lines of the same number.
                oCreatedBin.SerialLotNumbers.Consolidate()
                m_Bins.Add(oCreatedBin)
            Next
            ' Clearing the Collection only drops its keys; the bin objects stay referenced by
            ' m_Bins.
            CreatedBins.Clear()

        End Function

        ''' <summary>
        ''' Reflects the list as it is now, so after Consolidate it counts distinct bin numbers
        ''' rather than the number of add calls.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_Bins.Count()
            End Get
        End Property

        ''' <summary>
        ''' Creates the bin, appends it and returns it so the caller can set further fields or add
        ''' serial/lots on it. Adding the same bin number twice gives two entries until Consolidate
        ''' runs.
        ''' </summary>
        Public Function add(ByVal sBinNumber As String, _
                            ByVal dQuantity As Double) As ItemBin
            Dim oBin As New ItemBin(sBinNumber, dQuantity)
            m_Bins.Add(oBin)
            Return oBin
        End Function

        ''' <summary>
        ''' IndexKey is an untyped value passed to the ArrayList indexer, so it acts as a zero-based
        ''' position, not a bin-number key. Example: Item(0) is the first bin, and a position at or
        ''' past Count throws.
        ''' </summary>
        Public ReadOnly Property Item(ByVal IndexKey) As ItemBin
            Get
                Return CType(m_Bins(IndexKey), ItemBin)
            End Get
        End Property

        ''' <summary>
        ''' Each call returns a new enumerator positioned before the first bin, so nested or
        ''' repeated For Each loops do not disturb one another's position.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator _
              Implements System.Collections.IEnumerable.GetEnumerator

            Return New BinEnumerator(m_Bins)

        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Walks the owning list by index. It reads the live ArrayList, not a copy, so entries
        ''' added during a loop are visited and a Clear part-way through ends the loop at the next
        ''' MoveNext.
        ''' </summary>
        Private Class BinEnumerator
            Implements System.Collections.IEnumerator

            Private m_Bins As System.Collections.ArrayList
            ''' <summary>
            ''' -1 means before the first element. Reading Current before the first MoveNext uses
            ''' index -1 and throws.
            ''' </summary>
            Private m_Position As Integer = -1

            Public Sub New(ByVal Bins As System.Collections.ArrayList)
                m_Bins = Bins
            End Sub

            Public ReadOnly Property Current() As Object _
               Implements System.Collections.IEnumerator.Current
                Get
                    ' Valid only after MoveNext has returned True. After it returns False the
                    ' position equals Count and reading Current throws.
                    Return m_Bins(m_Position)
                End Get
            End Property

            Public Function MoveNext() As Boolean _
                Implements System.Collections.IEnumerator.MoveNext
                ' The position is advanced before the check, so the first call moves to index 0.
                ' Example: with 2 bins, the calls return True, True and then False.
                m_Position += 1
                If m_Position >= m_Bins.Count Then
                    Return False
                Else
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Returns to the before-first state so the next MoveNext yields index 0 again.
            ''' </summary>
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Position = -1
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' One bin line for an item: bin number, optional source bin, quantity, and the serial/lot
    ''' lines received into that bin. Its user fields and comments belong to the bin line and are
    ''' separate from those on each serial/lot.
    ''' </summary>
    <ComClass(ItemBin.ClassId, ItemBin.InterfaceId, ItemBin.EventsId)> _
    Public Class ItemBin

        Public Const ClassId As String = "c0cd3c40-6d03-4096-a555-866f5c3a514a"
        Public Const InterfaceId As String = "96308338-f54d-445e-94ac-ad3ce6040917"
        Public Const EventsId As String = "208cc4da-94c9-4564-974e-3baf9d5e8269"

        ''' <summary>
        ''' Neither bin number has an initializer, so both stay Nothing until set. A bin with no
        ''' BinNumber makes ItemBins.Consolidate throw.
        ''' </summary>
        Private c_sBinNumber As String
        Private c_sFromBinNumber As String
        Private c_dQty As Double
        Private c_sUser_def_fld_1 As String = ""
        Private c_sUser_def_fld_2 As String = ""
        Private c_sUser_def_fld_3 As String = ""
        Private c_sUser_def_fld_4 As String = ""
        Private c_sUser_def_fld_5 As String = ""
        Private c_sUser_fld_6 As String = ""
        Private c_sUser_fld_7 As String = ""
        Private c_dUser_fld_8 As Double = 0
        Private c_dUser_fld_9 As Double = 0
        Private c_dUser_fld_10 As Double = 0
        Private c_dUser_fld_11 As Double = 0
        Private c_dUser_fld_12 As Double = 0
        Private c_dUser_fld_13 As Double = 0
        Private c_dtUser_14_date As Date = #1/1/1753#
        Private c_dtUser_15_date As Date = #1/1/1753#
        Private c_dtUser_16_date As Date = #1/1/1753#
        Private c_iUser_fld_17 As Short = 0
        Private c_iUser_fld_18 As Short = 0
        Private c_iUser_fld_19 As Short = 0
        Private c_iUser_fld_20 As Short = 0
        Private c_sComment_1 As String = ""
        Private c_sComment_2 As String = ""
        ''' <summary>
        ''' Each bin starts with its own empty lot list, so adding lots to one bin never affects
        ''' another unless the list object is shared through the SerialLotNumbers setter.
        ''' </summary>
        Private c_oSerialLotNumbersRecievedWithBins As New DataStructures.ItemSerialLots
        Public Property SerialLotNumbers() As DataStructures.ItemSerialLots
            Get
                Return c_oSerialLotNumbersRecievedWithBins
            End Get
            Set(ByVal Value As DataStructures.ItemSerialLots)
                c_oSerialLotNumbersRecievedWithBins = Value
            End Set
        End Property

        ''' <summary>
        ''' With g_bUseCustomPrecision off, the quantity is rounded to g_iDecimalPlacesForQtyTrx
        ''' places at construction. Example: 1.236 with 2 places is stored as 1.24. With it on, the
        ''' exact value is stored.
        ''' </summary>
        Public Sub New(ByVal BinNumber As String, ByVal Quantity As Double)
            c_sBinNumber = BinNumber
            ' The setting is read at the moment of construction, so changing it later does not
            ' change quantities already stored.
            If g_bUseCustomPrecision Then
                c_dQty = Quantity
            Else
                c_dQty = Math.Round(Quantity, g_iDecimalPlacesForQtyTrx)
            End If
        End Sub

        Public Property BinNumber() As String
            Get
                Return c_sBinNumber
            End Get
            Set(ByVal Value As String)
                c_sBinNumber = Value
            End Set
        End Property
        Public Property FromBinNumber() As String
            Get
                Return c_sFromBinNumber
            End Get
            Set(ByVal Value As String)
                c_sFromBinNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' With g_bUseCustomPrecision off, both reading and writing round, so the value a caller
        ''' reads always has the configured number of places. With it on, the full stored value is
        ''' returned.
        ''' </summary>
        Public Property Quantity() As Double
            Get
                If g_bUseCustomPrecision Then
                    Return c_dQty
                Else
                    Return Math.Round(c_dQty, g_iDecimalPlacesForQtyTrx)
                End If
            End Get
            Set(ByVal Value As Double)
                ' Math.Round with no mode rounds halfway values to the even neighbour, so
                ' Math.Round(2.5, 0) gives 2, not 3.
                If g_bUseCustomPrecision Then
                    c_dQty = Value
                Else
                    c_dQty = Math.Round(Value, g_iDecimalPlacesForQtyTrx)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives the quantity at the configured number of places in either mode. With custom
        ''' precision on, it rounds the exact stored value for the transaction, while Quantity still
        ''' returns the exact value. Example: stored 1.236 with 2 places gives Quantity 1.236 and
        ''' TrxQuantity 1.24. With custom precision off, the stored value is already rounded and is
        ''' returned as-is.
        ''' </summary>
        Public ReadOnly Property TrxQuantity() As Double
            Get
                If g_bUseCustomPrecision Then
                    Return Math.Round(c_dQty, g_iDecimalPlacesForQtyTrx)
                Else
                    Return c_dQty
                End If
            End Get
        End Property

        ''' <summary>
        ''' User_def_fld_1 to User_def_fld_5, User_fld_6 and User_fld_7 are text, User_fld_8 to
        ''' User_fld_13 are Double, User_14_date to User_16_date are Date and User_fld_17 to
        ''' User_fld_20 are Short. Each is a plain stored value with no checks.
        ''' </summary>
        Public Property User_def_fld_1() As String
            Get
                Return c_sUser_def_fld_1
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_1 = Value
            End Set
        End Property
        Public Property User_def_fld_2() As String
            Get
                Return c_sUser_def_fld_2
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_2 = Value
            End Set
        End Property
        Public Property User_def_fld_3() As String
            Get
                Return c_sUser_def_fld_3
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_3 = Value
            End Set
        End Property
        Public Property User_def_fld_4() As String
            Get
                Return c_sUser_def_fld_4
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_4 = Value
            End Set
        End Property
        Public Property User_def_fld_5() As String
            Get
                Return c_sUser_def_fld_5
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_5 = Value
            End Set
        End Property
        Public Property User_fld_6() As String
            Get
                Return c_sUser_fld_6
            End Get
            Set(ByVal Value As String)
                c_sUser_fld_6 = Value
            End Set
        End Property
        Public Property User_fld_7() As String
            Get
                Return c_sUser_fld_7
            End Get
            Set(ByVal Value As String)
                c_sUser_fld_7 = Value
            End Set
        End Property
        ''' <summary>
        ''' These Double fields are not rounded, unlike Quantity, so they keep whatever precision is
        ''' assigned.
        ''' </summary>
        Public Property User_fld_8() As Double
            Get
                Return c_dUser_fld_8
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_8 = Value
            End Set
        End Property
        Public Property User_fld_9() As Double
            Get
                Return c_dUser_fld_9
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_9 = Value
            End Set
        End Property
        Public Property User_fld_10() As Double
            Get
                Return c_dUser_fld_10
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_10 = Value
            End Set
        End Property
        Public Property User_fld_11() As Double
            Get
                Return c_dUser_fld_11
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_11 = Value
            End Set
        End Property
        Public Property User_fld_12() As Double
            Get
                Return c_dUser_fld_12
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_12 = Value
            End Set
        End Property
        Public Property User_fld_13() As Double
            Get
                Return c_dUser_fld_13
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_13 = Value
            End Set
        End Property
        ''' <summary>
        ''' The three date fields start at the same fixed date as the other dates in this class, not
        ''' at Date.MinValue.
        ''' </summary>
        Public Property User_14_date() As Date
            Get
                Return c_dtUser_14_date
            End Get
            Set(ByVal Value As Date)
                c_dtUser_14_date = Value
            End Set
        End Property
        Public Property User_15_date() As Date
            Get
                Return c_dtUser_15_date
            End Get
            Set(ByVal Value As Date)
                c_dtUser_15_date = Value
            End Set
        End Property
        Public Property User_16_date() As Date
            Get
                Return c_dtUser_16_date
            End Get
            Set(ByVal Value As Date)
                c_dtUser_16_date = Value
            End Set
        End Property
        ''' <summary>
        ''' These are Short, so assigning a value outside the Short range from a wider type raises
        ''' an overflow error.
        ''' </summary>
        Public Property User_fld_17() As Short
            Get
                Return c_iUser_fld_17
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_17 = Value
            End Set
        End Property
        Public Property User_fld_18() As Short
            Get
                Return c_iUser_fld_18
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_18 = Value
            End Set
        End Property
        Public Property User_fld_19() As Short
            Get
                Return c_iUser_fld_19
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_19 = Value
            End Set
        End Property
        Public Property User_fld_20() As Short
            Get
                Return c_iUser_fld_20
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_20 = Value
            End Set
        End Property
        ''' <summary>
        ''' Comment_1 and Comment_2 belong to the bin. The serial/lot base class has its own
        ''' Comment1 and Comment2, and Consolidate copies those between lots but never these.
        ''' </summary>
        Public Property Comment_1() As String
            Get
                Return c_sComment_1
            End Get
            Set(ByVal Value As String)
                c_sComment_1 = Value
            End Set
        End Property
        Public Property Comment_2() As String
            Get
                Return c_sComment_2
            End Get
            Set(ByVal Value As String)
                c_sComment_2 = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A COM-visible, enumerable list of ItemSerialLot lines. Each ItemBin and ItemBinTransfer owns
    ''' one as SerialLotNumbers. The bin classes' Consolidate calls this list's Consolidate after
    ''' merging bins.
    ''' </summary>
    <ComClass(ItemSerialLots.ClassId, ItemSerialLots.InterfaceId, ItemSerialLots.EventsId)> _
    Public Class ItemSerialLots
        Implements System.Collections.IEnumerable, _
                    System.IDisposable

        Public Const ClassId As String = "9ea703cc-f059-4014-9b9e-f6de0042ab6d"
        Public Const InterfaceId As String = "cee4a62d-9541-4b5c-bd67-50c1b6a2dccc"
        Public Const EventsId As String = "3fbfa483-9001-4c94-8a2e-e7422fd4713c"

        Private m_SerialLotsItems As _
        New System.Collections.ArrayList

        ''' <summary>
        ''' Merges lines whose serial/lot number matches after trimming and upper-casing, keeping
        ''' the first line of each number and adding the later quantities to it. Example: " l1" qty
        ''' 2, "L1" qty 3 and "L2" qty 1 become " l1" qty 5 and "L2" qty 1. Only quantities are
        ''' combined; the hold, date, batch and user fields of the later lines are dropped. Callers
        ''' receive Nothing.
        ''' </summary>
        Public Function Consolidate() As Object
            Dim CreatedSerialLots As New Microsoft.VisualBasic.Collection
            Dim oItemSerialLot As DataStructures.ItemSerialLot
            Dim oCreatedSerialLot As DataStructures.ItemSerialLot

            For Each oItemSerialLot In m_SerialLotsItems
                ' Trimming makes a number padded by the SerialLotNumber setter match the same
                ' number stored unpadded through the constructor or Add. A Nothing number throws
                ' here.
                If CreatedSerialLots.Contains(oItemSerialLot.SerialLotNumber.Trim.ToUpper) = False Then
                    CreatedSerialLots.Add(oItemSerialLot, oItemSerialLot.SerialLotNumber.Trim.ToUpper)
                Else
                    oCreatedSerialLot = CType(CreatedSerialLots.Item(oItemSerialLot.SerialLotNumber.Trim.ToUpper), DataStructures.ItemSerialLot)
                    ' The sum passes through the Quantity getter and setter, so with custom
                    ' precision off the total is rounded to the configured places again.
                    oCreatedSerialLot.Quantity += oItemSerialLot.Quantity
                End If
            Next
            ' The list is cleared only after the loop, because the loop was enumerating it. It is
            ' then refilled with one line per distinct number in first-seen order.
            m_SerialLotsItems.Clear()
            ' The rebuilt list holds the same first-seen objects, so outside references to those
            ' lines stay valid and show the new totals.
            For Each oCreatedSerialLot In CreatedSerialLots
                m_SerialLotsItems.Add(oCreatedSerialLot)
            Next
            CreatedSerialLots.Clear()

        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_SerialLotsItems.Count()
            End Get
        End Property

        ''' <summary>
        ''' Creates and appends a line without checking for an existing line with the same number,
        ''' so duplicates remain until Consolidate. The number goes through the constructor, which
        ''' does not pad it.
        ''' </summary>
        Public Function Add(ByVal sSerialLotNumber As String, _
                            ByVal dQuantity As Double) As ItemSerialLot
            Dim oSerialLot As New ItemSerialLot(sSerialLotNumber, dQuantity)
            m_SerialLotsItems.Add(oSerialLot)
            Return oSerialLot
        End Function

        ''' <summary>
        ''' IndexKey is used as a zero-based position in the ArrayList, not as a serial/lot number.
        ''' An out-of-range position throws.
        ''' </summary>
        Public ReadOnly Property Item(ByVal IndexKey) As ItemSerialLot
            Get
                Return CType(m_SerialLotsItems(IndexKey), ItemSerialLot)
            End Get
        End Property

        ''' <summary>
        ''' Each call starts a new enumerator over the live list, so loops see the list as it is at
        ''' each step.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator _
              Implements System.Collections.IEnumerable.GetEnumerator

            Return New SerialLotItemEnumerator(m_SerialLotsItems)

        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Same index-based walk as BinEnumerator. It starts at -1, moves forward one place per
        ''' MoveNext and stops when the position reaches the current Count.
        ''' </summary>
        Private Class SerialLotItemEnumerator
            Implements System.Collections.IEnumerator

            Private m_SerialLotsItems As System.Collections.ArrayList
            Private m_Position As Integer = -1

            Public Sub New(ByVal SerialLotItems As System.Collections.ArrayList)
                m_SerialLotsItems = SerialLotItems
            End Sub

            Public ReadOnly Property Current() As Object _
               Implements System.Collections.IEnumerator.Current
                Get
                    Return m_SerialLotsItems(m_Position)
                End Get
            End Property

            Public Function MoveNext() As Boolean _
                Implements System.Collections.IEnumerator.MoveNext
                m_Position += 1
                If m_Position >= m_SerialLotsItems.Count Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Position = -1
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' A single serial/lot line with its number and quantity. It inherits the descriptive fields
    ''' from SerialLotItemBase. It uses ClassInterface AutoDual with an explicit Guid instead of
    ''' ComClass, so COM sees the class interface directly, including the inherited properties.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.AutoDual), _
    Guid("e8141544-602f-4ddd-9037-18f02add23ed")> _
    Public Class ItemSerialLot
        Inherits DataStructures.SerialLotItemBase

        ''' <summary>
        ''' ClassId repeats the Guid attribute value above. The two must be kept identical if either
        ''' is changed.
        ''' </summary>
        Public Const ClassId As String = "e8141544-602f-4ddd-9037-18f02add23ed"
        Public Const InterfaceId As String = "9cbd9b64-1022-40c9-aa2e-201fc55d3d42"
        Public Const EventsId As String = "55370983-ab33-4f50-8bab-5c1e88843535"

        Private c_sSerialLotNumber As String
        Private c_dQty As Double

        ''' <summary>
        ''' Stores the number exactly as passed, without padding, and rounds the quantity when
        ''' custom precision is off, as ItemBin does.
        ''' </summary>
        Public Sub New(ByVal SerialLotNumber As String, ByVal RecieptQuantity As Double)
            c_sSerialLotNumber = SerialLotNumber
            If g_bUseCustomPrecision Then
                c_dQty = RecieptQuantity
            Else
                c_dQty = Math.Round(RecieptQuantity, g_iDecimalPlacesForQtyTrx)
            End If
        End Sub

        Public Property SerialLotNumber() As String
            Get
                Return c_sSerialLotNumber
            End Get
            Set(ByVal Value As String)
                ' Only numbers assigned through this setter are padded on the left with spaces to
                ' 15 characters. Example: "L12" becomes 12 spaces followed by "L12", while a
                ' number of 15 or more characters is left unchanged. A Nothing value throws.
                ' Comparisons should trim, as Consolidate does.
                c_sSerialLotNumber = Value.PadLeft(15, " "c)
            End Set
        End Property

        ''' <summary>
        ''' Same rounding rules as ItemBin.Quantity: with custom precision off, values are rounded
        ''' on both read and write to g_iDecimalPlacesForQtyTrx places.
        ''' </summary>
        Public Property Quantity() As Double
            Get
                If g_bUseCustomPrecision Then
                    Return c_dQty
                Else
                    Return Math.Round(c_dQty, g_iDecimalPlacesForQtyTrx)
                End If
            End Get
            Set(ByVal Value As Double)
                If g_bUseCustomPrecision Then
                    c_dQty = Value
                Else
                    c_dQty = Math.Round(Value, g_iDecimalPlacesForQtyTrx)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives the quantity at the configured places for a transaction. With custom precision on,
        ''' it rounds the exact stored value. With it off, the stored value is already rounded and
        ''' is returned as-is.
        ''' </summary>
        Public ReadOnly Property TrxQuantity() As Double
            Get
                If g_bUseCustomPrecision Then
                    Return Math.Round(c_dQty, g_iDecimalPlacesForQtyTrx)
                Else
                    Return c_dQty
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' MustInherit base that holds the descriptive fields of a serial/lot line: dates, batch and
    ''' serial numbers, hold and release state, comments and the user fields. The number and
    ''' quantity live in ItemSerialLot. Every property here is a plain stored value with no checks.
    ''' </summary>
    Public MustInherit Class SerialLotItemBase
        ''' <summary>
        ''' Dates start at a fixed value instead of Date.MinValue, matching the bin classes, so "no
        ''' date" checks compare against this value.
        ''' </summary>
        Private c_dtExpirationDate As Date = #1/1/1753#
        Private c_iExpirationDays As Integer = 0
        Private c_dtEffectiveDate As Date = #1/1/1753#
        Private c_sParentSerialLotNumber As String = ""
        ''' <summary>
        ''' MfgBatchNo is a Long, while MfgSerialLotNumber is text. The bin Consolidate routines
        ''' copy both when re-creating a lot.
        ''' </summary>
        Private c_lMfgBatchNo As Long = 0
        Private c_sMfgSerialLotNumber As String = ""
        Private c_sComment1 As String = ""
        Private c_sComment2 As String = ""
        Private c_sHold_rsn As String = ""
        ''' <summary>
        ''' Hold status and release state are two separate flags. Nothing here keeps them consistent
        ''' with each other or with HoldReason.
        ''' </summary>
        Private c_bHold_status_flag As Boolean = False
        Private c_bRelease_Flag As Boolean = False
        Private c_sUser_def_fld_1 As String = ""
        Private c_sUser_def_fld_2 As String = ""
        Private c_sUser_def_fld_3 As String = ""
        Private c_sUser_def_fld_4 As String = ""
        Private c_sUser_def_fld_5 As String = ""
        Private c_sUser_fld_6 As String = ""
        Private c_sUser_fld_7 As String = ""
        Private c_dUser_fld_8 As Double = 0
        Private c_dUser_fld_9 As Double = 0
        Private c_dUser_fld_10 As Double = 0
        Private c_dUser_fld_11 As Double = 0
        Private c_dUser_fld_12 As Double = 0
        Private c_dUser_fld_13 As Double = 0
        Private c_dtUser_14_date As Date = #1/1/1753#
        Private c_dtUser_15_date As Date = #1/1/1753#
        Private c_dtUser_16_date As Date = #1/1/1753#
        Private c_iUser_fld_17 As Short = 0
        Private c_iUser_fld_18 As Short = 0
        Private c_iUser_fld_19 As Short = 0
        Private c_iUser_fld_20 As Short = 0

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Release and HoldFlag start as False, and HoldReason starts as an empty string, for every
        ''' new line.
        ''' </summary>
        Public Property Release() As Boolean
            Get
                Return c_bRelease_Flag
            End Get
            Set(ByVal Value As Boolean)
                c_bRelease_Flag = Value
            End Set
        End Property
        Public Property HoldFlag() As Boolean
            Get
                Return c_bHold_status_flag
            End Get
            Set(ByVal Value As Boolean)
                c_bHold_status_flag = Value
            End Set
        End Property
        Public Property HoldReason() As String
            Get
                Return c_sHold_rsn
            End Get
            Set(ByVal Value As String)
                c_sHold_rsn = Value
            End Set
        End Property
        Public Property ExpirationDate() As Date
            Get
                Return c_dtExpirationDate
            End Get
            Set(ByVal Value As Date)
                c_dtExpirationDate = Value
            End Set
        End Property
        Public Property ExpirationDays() As Integer
            Get
                Return c_iExpirationDays
            End Get
            Set(ByVal Value As Integer)
                c_iExpirationDays = Value
            End Set
        End Property
        Public Property EffectiveDate() As Date
            Get
                Return c_dtEffectiveDate
            End Get
            Set(ByVal Value As Date)
                c_dtEffectiveDate = Value
            End Set
        End Property
        Public Property ParentSerialLotNumber() As String
            Get
                Return c_sParentSerialLotNumber
            End Get
            Set(ByVal Value As String)
                c_sParentSerialLotNumber = Value
            End Set
        End Property
        Public Property MfgBatchNo() As Long
            Get
                Return c_lMfgBatchNo
            End Get
            Set(ByVal Value As Long)
                c_lMfgBatchNo = Value
            End Set
        End Property
        Public Property MfgSerialLotNumber() As String
            Get
                Return c_sMfgSerialLotNumber
            End Get
            Set(ByVal Value As String)
                c_sMfgSerialLotNumber = Value
            End Set
        End Property
        Public Property User_def_fld_1() As String
            Get
                Return c_sUser_def_fld_1
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_1 = Value
            End Set
        End Property
        Public Property User_def_fld_2() As String
            Get
                Return c_sUser_def_fld_2
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_2 = Value
            End Set
        End Property
        Public Property User_def_fld_3() As String
            Get
                Return c_sUser_def_fld_3
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_3 = Value
            End Set
        End Property
        Public Property User_def_fld_4() As String
            Get
                Return c_sUser_def_fld_4
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_4 = Value
            End Set
        End Property
        Public Property User_def_fld_5() As String
            Get
                Return c_sUser_def_fld_5
            End Get
            Set(ByVal Value As String)
                c_sUser_def_fld_5 = Value
            End Set
        End Property
        Public Property User_fld_6() As String
            Get
                Return c_sUser_fld_6
            End Get
            Set(ByVal Value As String)
                c_sUser_fld_6 = Value
            End Set
        End Property
        Public Property User_fld_7() As String
            Get
                Return c_sUser_fld_7
            End Get
            Set(ByVal Value As String)
                c_sUser_fld_7 = Value
            End Set
        End Property
        Public Property User_fld_8() As Double
            Get
                Return c_dUser_fld_8
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_8 = Value
            End Set
        End Property
        Public Property User_fld_9() As Double
            Get
                Return c_dUser_fld_9
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_9 = Value
            End Set
        End Property
        Public Property User_fld_10() As Double
            Get
                Return c_dUser_fld_10
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_10 = Value
            End Set
        End Property
        Public Property User_fld_11() As Double
            Get
                Return c_dUser_fld_11
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_11 = Value
            End Set
        End Property
        Public Property User_fld_12() As Double
            Get
                Return c_dUser_fld_12
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_12 = Value
            End Set
        End Property
        Public Property User_fld_13() As Double
            Get
                Return c_dUser_fld_13
            End Get
            Set(ByVal Value As Double)
                c_dUser_fld_13 = Value
            End Set
        End Property
        Public Property User_14_date() As Date
            Get
                Return c_dtUser_14_date
            End Get
            Set(ByVal Value As Date)
                c_dtUser_14_date = Value
            End Set
        End Property
        Public Property User_15_date() As Date
            Get
                Return c_dtUser_15_date
            End Get
            Set(ByVal Value As Date)
                c_dtUser_15_date = Value
            End Set
        End Property
        Public Property User_16_date() As Date
            Get
                Return c_dtUser_16_date
            End Get
            Set(ByVal Value As Date)
                c_dtUser_16_date = Value
            End Set
        End Property
        Public Property User_fld_17() As Short
            Get
                Return c_iUser_fld_17
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_17 = Value
            End Set
        End Property
        Public Property User_fld_18() As Short
            Get
                Return c_iUser_fld_18
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_18 = Value
            End Set
        End Property
        Public Property User_fld_19() As Short
            Get
                Return c_iUser_fld_19
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_19 = Value
            End Set
        End Property
        Public Property User_fld_20() As Short
            Get
                Return c_iUser_fld_20
            End Get
            Set(ByVal Value As Short)
                c_iUser_fld_20 = Value
            End Set
        End Property
        Public Property Comment1() As String
            Get
                Return c_sComment1
            End Get
            Set(ByVal Value As String)
                c_sComment1 = Value
            End Set
        End Property
        Public Property Comment2() As String
            Get
                Return c_sComment2
            End Get
            Set(ByVal Value As String)
                c_sComment2 = Value
            End Set
        End Property
    End Class

#End Region

#End Region

#Region "Search Parameters"
    ''' <summary>
    ''' A COM-visible, enumerable list of SearchParameter entries kept in insertion order. It does
    ''' no lookup by name, so duplicate names are kept and callers find a parameter by position or
    ''' by walking the list.
    ''' </summary>
    <ComClass(SearchParameters.ClassId, SearchParameters.InterfaceId, SearchParameters.EventsId)> _
    Public Class SearchParameters
        Implements System.Collections.IEnumerable

        Public Const ClassId As String = "2fbf46d5-82c3-4035-9531-fc2a52ecfa51"
        Public Const InterfaceId As String = "37866d07-aeb9-480f-9574-aaa92574bc9e"
        Public Const EventsId As String = "3c807cc4-a0b3-40f4-bc9d-1dc9ca10b7e6"

        Private m_Parameters As _
        New System.Collections.ArrayList

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Parameters.Count()
            End Get
        End Property

        ''' <summary>
        ''' Appends an existing parameter object and returns it. The same object can be appended to
        ''' more than one list.
        ''' </summary>
        Public Function add(ByVal oParameter As SearchParameter) As SearchParameter
            m_Parameters.Add(oParameter)
            Return oParameter
        End Function
        ''' <summary>
        ''' Builds a parameter from a name and value, appends it and returns it so the caller can
        ''' add child parameters through its SearchParameters property.
        ''' </summary>
        Public Function add(ByVal sParameterName As String, _
                            ByVal sParameterValue As Object) As SearchParameter
            Dim oParameter As New SearchParameter(sParameterName, sParameterValue)
            m_Parameters.Add(oParameter)
            Return oParameter
        End Function


        ''' <summary>
        ''' IndexKey is passed to the ArrayList indexer as a zero-based position, not as a parameter
        ''' name.
        ''' </summary>
        Public ReadOnly Property Item(ByVal IndexKey) As SearchParameter
            Get
                Return CType(m_Parameters(IndexKey), SearchParameter)
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.IEnumerator _
              Implements System.Collections.IEnumerable.GetEnumerator

            Return New SrchEnumerator(m_Parameters)

        End Function
        ''' <summary>
        ''' Walks the live ArrayList by position. It starts before the first entry and reports False
        ''' once the position reaches the current Count.
        ''' </summary>
        Private Class SrchEnumerator
            Implements System.Collections.IEnumerator

            Private m_Parameters As System.Collections.ArrayList
            Private m_Position As Integer = -1

            Public Sub New(ByVal Docs As System.Collections.ArrayList)
                m_Parameters = Docs
            End Sub

            Public ReadOnly Property Current() As Object _
               Implements System.Collections.IEnumerator.Current
                Get
                    Return m_Parameters(m_Position)
                End Get
            End Property

            Public Function MoveNext() As Boolean _
                Implements System.Collections.IEnumerator.MoveNext
                m_Position += 1
                If m_Position >= m_Parameters.Count Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Position = -1
            End Sub

        End Class

    End Class
    ''' <summary>
    ''' Generic Parameter In XML document Used for Selection ComboBoxes in forms
    ''' </summary>
    ''' <remarks>Example: &lt; DataItem ParameterName="" ParameterValue="" /&gt;</remarks>
    <ComClass(SearchParameter.ClassId, SearchParameter.InterfaceId, SearchParameter.EventsId)> _
    Public Class SearchParameter

        ''' <summary>
        ''' These GUIDs give SearchParameter its COM identity through the ComClass attribute.
        ''' </summary>
        Public Const ClassId As String = "0df9ad9a-4508-4633-bb8c-347c45692c60"
        Public Const InterfaceId As String = "10d4e93d-444b-45ed-a907-cd7e45602433"
        Public Const EventsId As String = "ae1fe47e-bbd0-4656-b2f9-59ec29288386"

        Private c_sParameterName As String = ""
        Private c_oParameterValue As Object
        ''' <summary>
        ''' Every parameter starts with its own empty child list, which allows a tree of parameters,
        ''' each holding further SearchParameters.
        ''' </summary>
        Private c_oSearchParameters As New SearchParameters
        ''' <summary>
        ''' Collection of Tables in XML Search Sql
        ''' </summary>
        Public Property SearchParameters() As SearchParameters
            Get
                Return c_oSearchParameters
            End Get
            Set(ByVal Value As SearchParameters)
                c_oSearchParameters = Value
            End Set
        End Property

        ''' <summary>
        ''' Only the name and value are set; the child list starts empty from its field initializer.
        ''' </summary>
        Public Sub New(ByVal ParameterName As String, _
                       ByVal ParameterValue As Object)
            c_sParameterName = ParameterName
            c_oParameterValue = ParameterValue
        End Sub

        Public Property ParameterName() As String
            Get
                Return c_sParameterName
            End Get
            Set(ByVal Value As String)
                c_sParameterName = Value
            End Set
        End Property
        ''' <summary>
        ''' The value is stored as an Object but read and written as a String, so a non-string value
        ''' passed to the constructor is converted to text when read.
        ''' </summary>
        Public Property ParameterValue() As String
            Get
                Return c_oParameterValue
            End Get
            Set(ByVal Value As String)
                c_oParameterValue = Value
            End Set
        End Property

    End Class
#End Region

#Region "DESKTOP FILE ITEMS"
    ''' <summary>
    ''' A COM-visible list that maps a document type and document name to a printer and paper size.
    ''' FindPrinterObject and FindPrinter look entries up by those two keys.
    ''' </summary>
    <ComClass(DocumentPrinters.ClassId, DocumentPrinters.InterfaceId, DocumentPrinters.EventsId)> _
    Public Class DocumentPrinters
        Implements System.Collections.IEnumerable

        Public Const ClassId As String = "e1c73478-f135-42ce-a8ff-0d648c63511c"
        Public Const InterfaceId As String = "001a9785-f3cb-4ff4-96a5-cf027eacd4a4"
        Public Const EventsId As String = "41e4b7ef-4599-49b9-a67c-105d3c1e573c"

        Private m_Parameters As Collections.ArrayList = New Collections.ArrayList


        Public ReadOnly Property Count() As Integer
            Get
                Return m_Parameters.Count()
            End Get
        End Property
        ''' <summary>
        ''' Adds a mapping with an empty paper size through the four-argument DocumentPrinter
        ''' constructor. It does not check for an existing entry with the same keys.
        ''' </summary>
        Public Function add(ByVal DocumentType As String, _
                            ByVal DocumentName As String, _
                            ByVal PrinterName As String) As DocumentPrinter
            Dim oParameter As New DocumentPrinter(DocumentType, DocumentName, PrinterName, "")
            m_Parameters.Add(oParameter)
            Return oParameter

        End Function


        ''' <summary>
        ''' Adds a mapping with a paper size. A duplicate type and name pair is appended; the find
        ''' methods return only the earliest one.
        ''' </summary>
        Public Function add(ByVal DocumentType As String, _
                       ByVal DocumentName As String, _
                       ByVal PrinterName As String, _
                       ByVal PaperSize As String) As DocumentPrinter
            Dim oParameter As New DocumentPrinter(DocumentType, DocumentName, PrinterName, PaperSize)
            m_Parameters.Add(oParameter)
            Return oParameter

        End Function


        ''' <summary>
        ''' Returns the first entry whose type and name match after trimming and upper-casing both
        ''' sides. Example: a search for " invoice" and "Std " finds an entry stored as
        ''' "INVOICE"/"std". It returns Nothing when no entry matches, and a Nothing argument
        ''' throws.
        ''' </summary>
        Public Function FindPrinterObject(ByVal DocumentType As String, _
                                    ByVal DocumentName As String) As DocumentPrinter

            Dim bFound As Boolean = False
            Dim oParameter As DocumentPrinter
            For Each oParameter In m_Parameters
                With oParameter
                    ' DocumentType already comes back trimmed and upper-cased from its getter; the
                    ' extra Trim.ToUpper here also normalises the argument so both sides compare
                    ' in the same form.
                    If .DocumentType.Trim.ToUpper = DocumentType.Trim.ToUpper AndAlso _
                       .DocumentName.Trim.ToUpper = DocumentName.Trim.ToUpper Then
                        bFound = True
                        Return oParameter
                    End If
                End With
            Next
            ' Reached only when the loop found no match, because a match returns from inside the
            ' loop.
            If bFound = False Then
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Uses the same matching as FindPrinterObject but returns only the printer name. When
        ''' nothing matches it returns an empty string instead of Nothing, so callers test for ""
        ''' rather than for Nothing.
        ''' </summary>
        Public Function FindPrinter(ByVal DocumentType As String, _
                                    ByVal DocumentName As String) As String

            Dim bFound As Boolean = False
            For Each oParameter As DocumentPrinter In m_Parameters
                With oParameter
                    If .DocumentType.Trim.ToUpper = DocumentType.Trim.ToUpper AndAlso _
                       .DocumentName.Trim.ToUpper = DocumentName.Trim.ToUpper Then
                        bFound = True
                        ' PrinterName is already trimmed by its getter, so this returns the name
                        ' without surrounding spaces.
                        Return .PrinterName.Trim
                    End If
                End With
            Next
            If bFound = False Then
                Return ""
            End If
        End Function

        ''' <summary>
        ''' IndexKey is used as a zero-based position in the ArrayList, not as a document name.
        ''' </summary>
        Public ReadOnly Property Item(ByVal IndexKey) As DocumentPrinter
            Get
                Return CType(m_Parameters(IndexKey), DocumentPrinter)
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.IEnumerator _
              Implements System.Collections.IEnumerable.GetEnumerator

            Return New DocEnumerator(m_Parameters)

        End Function
        Private Class DocEnumerator
            Implements System.Collections.IEnumerator

            Private m_Parameters As System.Collections.ArrayList
            Private m_Position As Integer = -1

            Public Sub New(ByVal Docs As System.Collections.ArrayList)
                m_Parameters = Docs
            End Sub

            Public ReadOnly Property Current() As Object _
               Implements System.Collections.IEnumerator.Current
                Get
                    Return m_Parameters(m_Position)
                End Get
            End Property

            Public Function MoveNext() As Boolean _
                Implements System.Collections.IEnumerator.MoveNext
                m_Position += 1
                If m_Position >= m_Parameters.Count Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Position = -1
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' One document-to-printer mapping, plus flags that printing code sets during a print run:
    ''' enabled, Crystal report or not, cancelled, save-output-change, and whether the setting was
    ''' found in the XML. The getters trim the text fields, and DocumentType also upper-cases.
    ''' </summary>
    <ComClass(DocumentPrinter.ClassId, DocumentPrinter.InterfaceId, DocumentPrinter.EventsId)> _
    Public Class DocumentPrinter

        Public Const ClassId As String = "c44d04e6-fd3f-4421-9594-758cc2e03339"
        Public Const InterfaceId As String = "3947ecb6-665f-415c-94e5-f5f08beb5615"
        Public Const EventsId As String = "8befa658-a5cc-42cb-9d8f-debe716b2c55"

        Private c_sDocumentName As String = ""
        Private c_sPrinterName As String = ""
        Private c_sDocumentType As String = ""
        ''' <summary>
        ''' SaveOutputChangeToXML and PrintingCancelled start False and are changed only through
        ''' their setters.
        ''' </summary>
        Private c_bSaveOutputChangeToXML As Boolean = False
        Private c_bPrintingCancelled As Boolean = False
        ''' <summary>
        ''' On Initilalization Look if the Setting exists in Current XML Code Base
        ''' </summary>
        ''' <remarks></remarks>
        Private c_bThisDocFoundInXML As Boolean = True
        ''' <summary>
        ''' A new mapping is assumed to be a Crystal report and starts disabled until a caller sets
        ''' Enabled.
        ''' </summary>
        Private c_bIsCrystalReport As Boolean = True
        Private c_bEnabled As Boolean = False
        Private c_sPaperSize As String = ""

        ''' <summary>
        ''' The values are stored exactly as passed, spaces and case included. Trimming and
        ''' upper-casing are applied only when they are read back through the properties.
        ''' </summary>
        Public Sub New(ByVal DocumentType As String, _
                       ByVal DocumentName As String, _
                       ByVal PrinterName As String, _
                       ByVal PaperSize As String)
            c_sDocumentName = DocumentName
            c_sPrinterName = PrinterName
            c_sDocumentType = DocumentType
            c_sPaperSize = PaperSize
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return c_bEnabled
            End Get
            Set(ByVal Value As Boolean)
                c_bEnabled = Value
            End Set
        End Property
        Public Property IsCrystalReport() As Boolean
            Get
                Return c_bIsCrystalReport
            End Get
            Set(ByVal Value As Boolean)
                c_bIsCrystalReport = Value
            End Set
        End Property
        ''' <summary>
        ''' On Initilalization Look if the Setting exists in Current XML Code Base
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ThisDocFoundInXML() As Boolean
            Get
                Return c_bThisDocFoundInXML

            End Get
            Set(ByVal value As Boolean)
                c_bThisDocFoundInXML = value
            End Set
        End Property
#Region "Properties"

        Public Property PrintingCancelled() As Boolean
            Get
                Return c_bPrintingCancelled
            End Get
            Set(ByVal Value As Boolean)
                c_bPrintingCancelled = Value
            End Set
        End Property
        Public Property SaveOutputChangeToXML() As Boolean
            Get
                Return c_bSaveOutputChangeToXML
            End Get
            Set(ByVal Value As Boolean)
                c_bSaveOutputChangeToXML = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter trims on every read. Example: a name stored as "Pick List " reads as "Pick
        ''' List".
        ''' </summary>
        Public Property DocumentName() As String
            Get
                Return c_sDocumentName.Trim
            End Get
            Set(ByVal Value As String)
                c_sDocumentName = Value
            End Set
        End Property
        Public Property PaperSize() As String
            Get
                Return c_sPaperSize.Trim
            End Get
            Set(ByVal Value As String)
                c_sPaperSize = Value
            End Set
        End Property
        Public Property PrinterName() As String
            Get
                Return c_sPrinterName.Trim
            End Get
            Set(ByVal Value As String)
                c_sPrinterName = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads back trimmed and upper-cased, so a type stored as " so " reads as "SO".
        ''' FindPrinterObject and FindPrinter compare against this normalised form.
        ''' </summary>
        Public Property DocumentType() As String
            Get
                Return c_sDocumentType.Trim.ToUpper
            End Get
            Set(ByVal Value As String)
                c_sDocumentType = Value
            End Set
        End Property
#End Region

    End Class

#End Region

#Region "Document Parameters"
    ''' <summary>
    ''' A COM-visible, enumerable list of DocumentParameter entries. It works like SearchParameters:
    ''' insertion order is kept, duplicates are allowed and Item uses positions.
    ''' </summary>
    <ComClass(DocumentParameters.ClassId, DocumentParameters.InterfaceId, DocumentParameters.EventsId)> _
    Public Class DocumentParameters
        Implements System.Collections.IEnumerable

        Public Const ClassId As String = "3e22a26e-7b85-474c-b505-5117e5ddf193"
        Public Const InterfaceId As String = "d9a0df87-124a-4917-a14b-f9343bbce550"
        Public Const EventsId As String = "77ca7c80-ea19-4930-bf34-4d876c4d5fe9"

        Private m_Parameters As Collections.ArrayList = New Collections.ArrayList


        Public ReadOnly Property Count() As Integer
            Get
                Return m_Parameters.Count()
            End Get
        End Property

        ''' <summary>
        ''' Appends the given object as-is and returns it, so the caller keeps the same reference.
        ''' </summary>
        Public Function add(ByVal oParameter As DocumentParameter) As DocumentParameter
            m_Parameters.Add(oParameter)
            Return oParameter
        End Function
        Public Function add(ByVal sParameterName As String, _
                            ByVal sParameterValue As Object) As DocumentParameter
            Dim oParameter As New DocumentParameter(sParameterName, sParameterValue)
            m_Parameters.Add(oParameter)
            Return oParameter
        End Function


        Public ReadOnly Property Item(ByVal IndexKey) As DocumentParameter
            Get
                Return CType(m_Parameters(IndexKey), DocumentParameter)
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.IEnumerator _
              Implements System.Collections.IEnumerable.GetEnumerator

            Return New DocEnumerator(m_Parameters)

        End Function
        ''' <summary>
        ''' Walks the live list by index from -1. Current is valid only while the last MoveNext
        ''' returned True.
        ''' </summary>
        Private Class DocEnumerator
            Implements System.Collections.IEnumerator

            Private m_Parameters As System.Collections.ArrayList
            Private m_Position As Integer = -1

            Public Sub New(ByVal Docs As System.Collections.ArrayList)
                m_Parameters = Docs
            End Sub

            Public ReadOnly Property Current() As Object _
               Implements System.Collections.IEnumerator.Current
                Get
                    Return m_Parameters(m_Position)
                End Get
            End Property

            Public Function MoveNext() As Boolean _
                Implements System.Collections.IEnumerator.MoveNext
                m_Position += 1
                If m_Position >= m_Parameters.Count Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Position = -1
            End Sub

        End Class

    End Class
    ''' <summary>
    ''' Generic Parameter In XML document Used for Selection ComboBoxes in forms
    ''' </summary>
    ''' <remarks>Example: &lt; DataItem ParameterName="" ParameterValue="" /&gt;</remarks>
    <ComClass(DocumentParameter.ClassId, DocumentParameter.InterfaceId, DocumentParameter.EventsId)> _
    Public Class DocumentParameter

        Public Const ClassId As String = "c6473b6f-6033-454b-81f7-a09e2830b414"
        Public Const InterfaceId As String = "cf7a62d9-d424-4dd8-ae3d-4e8e003d349e"
        Public Const EventsId As String = "5babd8bb-46dd-46a5-919d-1031a1ee53ca"

        Private c_sParameterName As String = ""
        Private c_oParameterValue As Object
        ''' <summary>
        ''' Each parameter starts with its own empty child list, so parameters can be nested to any
        ''' depth.
        ''' </summary>
        Private c_oDocumentParameters As New DocumentParameters
        ''' <summary>
        ''' Collection of Tables in XML Search Sql
        ''' </summary>
        Public Property DocumentParameters() As DocumentParameters
            Get
                Return c_oDocumentParameters
            End Get
            Set(ByVal Value As DocumentParameters)
                c_oDocumentParameters = Value
            End Set
        End Property

        Public Sub New(ByVal ParameterName As String, _
                       ByVal ParameterValue As Object)
            c_sParameterName = ParameterName
            c_oParameterValue = ParameterValue
        End Sub

        Public Property ParameterName() As String
            Get
                Return c_sParameterName
            End Get
            Set(ByVal Value As String)
                c_sParameterName = Value
            End Set
        End Property
        ''' <summary>
        ''' Stores an Object but exposes a String, so a value passed to the constructor is converted
        ''' to text when read.
        ''' </summary>
        Public Property ParameterValue() As String
            Get
                Return c_oParameterValue
            End Get
            Set(ByVal Value As String)
                c_oParameterValue = Value
            End Set
        End Property

    End Class
#End Region

#Region "Bin Locations - Transfer Object"

    ''' <summary>
    ''' A COM-visible list of bin-to-bin transfer lines for an item, each with a source bin, a
    ''' destination bin, a quantity and serial/lot lines. Consolidate merges lines that share the
    ''' same source and destination pair.
    ''' </summary>
    <ComClass(ItemBinsTransfer.ClassId, ItemBinsTransfer.InterfaceId, ItemBinsTransfer.EventsId)> _
    Public Class ItemBinsTransfer
        Implements System.Collections.IEnumerable

        Public Const ClassId As String = "1b6db993-c5ef-4454-acd8-5c78ee28ecdc"
        Public Const InterfaceId As String = "895be6aa-1f68-4852-8d86-7a7350aaca43"
        Public Const EventsId As String = "277e3769-23d2-4a61-90db-050289679414"

        Private m_Bins As _
        New System.Collections.ArrayList

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Bins.Count()
            End Get
        End Property

        ''' <summary>
        ''' Merges lines with the same source and destination bins into the first one seen.
        ''' Quantities are summed and the serial/lot lines of later duplicates are copied into the
        ''' survivor. Then the lots in each survivor are merged. Example: A→B qty 2, a→b qty 3 and
        ''' A→C qty 1 become A→B qty 5 and A→C qty 1. The function sets no return value, so callers
        ''' receive Nothing.
        ''' </summary>
        Public Function Consolidate() As Object
            Dim CreatedBins As New Microsoft.VisualBasic.Collection
            Dim cFrmToBinsAreTheSame As New Microsoft.VisualBasic.Collection
            Dim cFrmToBins As Microsoft.VisualBasic.Collection
            Dim oBin As DataStructures.ItemBinTransfer
            Dim oCreatedBin As DataStructures.ItemBinTransfer
            Dim oItemSerialLot As DataStructures.ItemSerialLot
            Dim sKey As String

            For Each oBin In m_Bins
                ' The key is the length of the upper-cased from-bin number, a colon, the upper-cased
                ' from-bin number and then the upper-cased to-bin number. Neither number may be
                ' Nothing.
                sKey = CStr(oBin.FromBinNumber.ToUpper.Length) & ":" & oBin.FromBinNumber.ToUpper & oBin.ToBinNumber.ToUpper
                ' The length prefix keeps different pairs from producing the same key. Example:
                ' from "A" to "BC" gives "1:ABC", while from "AB" to "C" gives "2:ABC". Without
                ' the prefix both would be "ABC" and would be merged wrongly.
                If CreatedBins.Contains(sKey) = False Then
                    CreatedBins.Add(oBin, sKey)
                    cFrmToBins = New Microsoft.VisualBasic.Collection
                Else
                    oCreatedBin = CType(CreatedBins.Item(sKey), DataStructures.ItemBinTransfer)
                    ' The survivor is updated in place, and the sum passes through the Quantity
                    ' getter and setter, so it is rounded again when custom precision is off.
                    oCreatedBin.Quantity += oBin.Quantity
                    ' Each lot is re-created through Add and then has its fields copied one by
                    ' one. A field left out of this list takes the new line's default value
                    ' instead of the duplicate's.
                    For Each oItemSerialLot In oBin.SerialLotNumbers
                        With oCreatedBin.SerialLotNumbers.Add(oItemSerialLot.SerialLotNumber, oItemSerialLot.Quantity)
                            .Comment1 = oItemSerialLot.Comment1
                            .Comment2 = oItemSerialLot.Comment2
                            .EffectiveDate = oItemSerialLot.EffectiveDate
                            .ExpirationDate = oItemSerialLot.ExpirationDate
                            .Release = oItemSerialLot.Release
                            .User_14_date = oItemSerialLot.User_14_date
                            .User_15_date = oItemSerialLot.User_15_date
                            .User_16_date = oItemSerialLot.User_16_date
                            .User_def_fld_1 = oItemSerialLot.User_def_fld_1
                            .User_def_fld_2 = oItemSerialLot.User_def_fld_2
                            .User_def_fld_3 = oItemSerialLot.User_def_fld_3
                            .User_def_fld_4 = oItemSerialLot.User_def_fld_4
                            .User_def_fld_5 = oItemSerialLot.User_def_fld_5
                            .User_fld_10 = oItemSerialLot.User_fld_10
                            .User_fld_11 = oItemSerialLot.User_fld_11
                            .User_fld_12 = oItemSerialLot.User_fld_12
                            .User_fld_13 = oItemSerialLot.User_fld_13
                            .User_fld_17 = oItemSerialLot.User_fld_17
                            .User_fld_18 = oItemSerialLot.User_fld_18
                            .User_fld_19 = oItemSerialLot.User_fld_19
                            .User_fld_20 = oItemSerialLot.User_fld_20
                            .User_fld_6 = oItemSerialLot.User_fld_6
                            .User_fld_7 = oItemSerialLot.User_fld_7
                            .User_fld_8 = oItemSerialLot.User_fld_8
                            .User_fld_9 = oItemSerialLot.User_fld_9
                            .MfgBatchNo = oItemSerialLot.MfgBatchNo
                            .MfgSerialLotNumber = oItemSerialLot.MfgSerialLotNumber
                        End With

                    Next
                End If
            Next
            ' The list is rebuilt from the Collection after the loop, in first-seen key order, and
            ' only after enumeration of m_Bins has finished.
            m_Bins.Clear()
            For Each oCreatedBin In CreatedBins
                oCreatedBin.SerialLotNumbers.Consolidate()
                m_Bins.Add(oCreatedBin)
            Next
            CreatedBins.Clear()

        End Function
        ''' <summary>
        ''' Creates and appends a transfer line without checking for an existing pair. Duplicates
        ''' stay separate until Consolidate.
        ''' </summary>
        Public Function add(ByVal sFromBinNumber As String, ByVal sToBinNumber As String, _
                            ByVal dQuantity As Double) As ItemBinTransfer
            Dim oBin As New ItemBinTransfer(sFromBinNumber, sToBinNumber, dQuantity)
            m_Bins.Add(oBin)
            Return oBin
        End Function

        Public ReadOnly Property Item(ByVal IndexKey) As ItemBinTransfer
            Get
                Return CType(m_Bins(IndexKey), ItemBinTransfer)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator _
              Implements System.Collections.IEnumerable.GetEnumerator

            Return New BinEnumerator(m_Bins)

        End Function
        Private Class BinEnumerator
            Implements System.Collections.IEnumerator

            Private m_Bins As System.Collections.ArrayList
            Private m_Position As Integer = -1

            Public Sub New(ByVal Bins As System.Collections.ArrayList)
                m_Bins = Bins
            End Sub

            Public ReadOnly Property Current() As Object _
               Implements System.Collections.IEnumerator.Current
                Get
                    Return m_Bins(m_Position)
                End Get
            End Property

            Public Function MoveNext() As Boolean _
                Implements System.Collections.IEnumerator.MoveNext
                m_Position += 1
                If m_Position >= m_Bins.Count Then
                    Return False
                Else
                    Return True
                End If
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                m_Position = -1
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' One transfer line between two bins, with its own list of serial/lot lines. Unlike ItemBin,
    ''' it has no user fields or comments.
    ''' </summary>
    <ComClass(ItemBinTransfer.ClassId, ItemBinTransfer.InterfaceId, ItemBinTransfer.EventsId)> _
    Public Class ItemBinTransfer

        Public Const ClassId As String = "dc31a530-ad5f-4b32-acc1-dda20b9cb17d"
        Public Const InterfaceId As String = "feb410dd-8af7-46be-be6a-99af6dd9adcf"
        Public Const EventsId As String = "85f77a26-d9e1-4019-9d3c-ca23b40cd1e4"

        Private c_sFromBinNumber As String
        Private c_sToBinNumber As String
        Private c_dQty As Double
        Private c_oSerialLotNumbersRecievedWithBins As New DataStructures.ItemSerialLots
        Public Property SerialLotNumbers() As DataStructures.ItemSerialLots
            Get
                Return c_oSerialLotNumbersRecievedWithBins
            End Get
            Set(ByVal Value As DataStructures.ItemSerialLots)
                c_oSerialLotNumbersRecievedWithBins = Value
            End Set
        End Property

        ''' <summary>
        ''' The quantity is stored as passed, without the rounding that ItemBin's constructor
        ''' applies. With custom precision off, the Quantity getter still returns it rounded, and
        ''' any later write through the setter stores a rounded value.
        ''' </summary>
        Public Sub New(ByVal FromBinNumber As String, ByVal ToBinNumber As String, ByVal Quantity As Double)
            c_sFromBinNumber = FromBinNumber
            c_sToBinNumber = ToBinNumber
            c_dQty = Quantity
        End Sub

        Public Property FromBinNumber() As String
            Get
                Return c_sFromBinNumber
            End Get
            Set(ByVal Value As String)
                c_sFromBinNumber = Value
            End Set
        End Property
        Public Property ToBinNumber() As String
            Get
                Return c_sToBinNumber
            End Get
            Set(ByVal Value As String)
                c_sToBinNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' With g_bUseCustomPrecision off, values are rounded to g_iDecimalPlacesForQtyTrx places
        ''' on read and on write. With it on, the stored value is used unchanged.
        ''' </summary>
        Public Property Quantity() As Double
            Get
                If g_bUseCustomPrecision Then
                    Return c_dQty
                Else
                    Return Math.Round(c_dQty, g_iDecimalPlacesForQtyTrx)
                End If
            End Get
            Set(ByVal Value As Double)
                If g_bUseCustomPrecision Then
                    c_dQty = Value
                Else
                    c_dQty = Math.Round(Value, g_iDecimalPlacesForQtyTrx)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives the quantity rounded to the configured places in either mode. With custom
        ''' precision off, the raw stored value is returned, which is only rounded if it was last
        ''' set through the Quantity setter. Example: a line built with 1.236 and 2 places keeps
        ''' 1.236 here until Quantity is assigned.
        ''' </summary>
        Public ReadOnly Property TrxQuantity() As Double
            Get
                If g_bUseCustomPrecision Then
                    Return Math.Round(c_dQty, g_iDecimalPlacesForQtyTrx)
                Else
                    Return c_dQty
                End If
            End Get

        End Property

    End Class


#End Region

#End Region

End Class
