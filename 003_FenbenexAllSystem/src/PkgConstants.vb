' Holds the shared constants for packing and shipping: numeric payment, service and carrier codes,
' one-letter status codes, string command keys and the text of validation messages. There is no
' logic and no state, and every member is a Const, so callers read the values through the class
' name and the compiler copies each value into the code that uses it. Payment codes reuse the same
' numbers for each carrier, so a payment code has meaning only when paired with a carrier type.
' Service codes come from one shared numbering space in which no value is used twice.
Imports System.Runtime.InteropServices

''' <summary>
''' ComClass takes its class, interface and events identifiers from the first three constants. COM
''' registrations and clients bind to these exact values, so changing any of them breaks existing
''' registrations.
''' </summary>
<ComClass(PkgConstants.ClassId, PkgConstants.InterfaceId, PkgConstants.EventsId)> _
Public Class PkgConstants
    Public Const ClassId As String = "bcbe0b1a-9dd0-4f45-8390-ab7f2153bb45"
    Public Const InterfaceId As String = "7dd86823-39e8-4bed-b0a4-72ee1e7b8ab3"
    Public Const EventsId As String = "7d409579-ce44-4105-9c68-47c2e6ce8b75"

    ''' <summary>
    ''' Payment codes for the first carrier group: 0 to 3 are the basic billing choices, 10 and 11
    ''' appear in every carrier group, and 4 to 9 are unused. The same numbers recur in each group,
    ''' for example 0 is both PAYMENT_CODE_UPS_PREPAID and PAYMENT_CODE_FEDEX_SENDER. A stored
    ''' payment code therefore has to be read together with the carrier type to know which name
    ''' applies.
    ''' </summary>
    Public Const PAYMENT_CODE_UPS_PREPAID As Int16 = 0
    Public Const PAYMENT_CODE_UPS_FREIGHT_COLLECT As Int16 = 1
    Public Const PAYMENT_CODE_UPS_CONSIGEE_BILLED As Int16 = 2
    Public Const PAYMENT_CODE_UPS_THIRD_PARTY As Int16 = 3
    Public Const PAYMENT_CODE_UPS_NO_FREIGHT As Int16 = 10
    Public Const PAYMENT_CODE_UPS_FREIGHT_PAY_CODE As Int16 = 11
    ''' <summary>
    ''' This is the only undefined marker, and it is declared once for all carriers. Its value of -1
    ''' lies outside every group's range, so it cannot collide with a real payment choice.
    ''' </summary>
    Public Const PAYMENT_CODE_UNDEFINED As Int16 = -1


    ''' <summary>
    ''' The second group mirrors the first number for number. Here 3 is declared before 2, but each
    ''' value is explicit, so the order of declaration has no effect.
    ''' </summary>
    Public Const PAYMENT_CODE_FEDEX_SENDER As Int16 = 0
    Public Const PAYMENT_CODE_FEDEX_COLLECT As Int16 = 1
    Public Const PAYMENT_CODE_FEDEX_THIRD_PARTY As Int16 = 3
    Public Const PAYMENT_CODE_FEDEX_RECEIPIENT As Int16 = 2
    Public Const PAYMENT_CODE_FEDEX_NO_FREIGHT As Int16 = 10
    Public Const PAYMENT_CODE_FEDEX_FREIGHT_PAY_CODE As Int16 = 11

    ''' <summary>
    ''' The postal group names only 0, 10 and 11. A value such as 2, read alongside this carrier,
    ''' matches no constant in this group.
    ''' </summary>
    Public Const PAYMENT_CODE_USPS_PREPAID As Int16 = 0
    Public Const PAYMENT_CODE_USPS_NO_FREIGHT As Int16 = 10
    Public Const PAYMENT_CODE_USPS_FREIGHT_PAY_CODE As Int16 = 11

    ''' <summary>
    ''' Service codes share one numbering space across all carriers. Every value in the service
    ''' block is distinct, so a service code on its own identifies its carrier. The first carrier
    ''' holds 0 to 12 and the second holds 13 to 30.
    ''' </summary>
    Public Const SERVICE_Next_Day_Air_UPS As Int16 = 0
    Public Const SERVICE_Next_Day_Air_Early_AM_UPS As Int16 = 1
    Public Const SERVICE_Next_Day_Air_Saver_UPS As Int16 = 2
    Public Const SERVICE_2_Day_Air_UPS As Int16 = 3
    Public Const SERVICE_2_Day_Air_AM_UPS As Int16 = 4
    Public Const SERVICE_3_Day_Select_UPS As Int16 = 5
    Public Const SERVICE_Ground_UPS As Int16 = 6
    Public Const SERVICE_Worldwide_Express_Plus_UPS As Int16 = 7
    Public Const SERVICE_Worldwide_Express_UPS As Int16 = 8
    Public Const SERVICE_Worldwide_Saver_UPS As Int16 = 9
    Public Const SERVICE_Worldwide_Expedited_UPS As Int16 = 10
    Public Const SERVICE_Intl_Economy_UPS As Int16 = 11
    Public Const SERVICE_Standard_UPS As Int16 = 12

    Public Const SERVICE_First_Overnight_FedEx As Int16 = 13
    Public Const SERVICE_Priority_Overnight_FedEx As Int16 = 14
    Public Const SERVICE_Standard_Overnight_FedEx As Int16 = 15
    Public Const SERVICE_2Day_FedEx As Int16 = 16
    Public Const SERVICE_Express_Saver_FedEx As Int16 = 17
    Public Const SERVICE_1_Day_Freight_FedEx As Int16 = 18
    Public Const SERVICE_2_day_Freight_FedEx As Int16 = 19
    Public Const SERVICE_3_day_Freight_FedEx As Int16 = 20
    Public Const SERVICE_Ground_FedEx As Int16 = 21
    Public Const SERVICE_Home_Delivery_FedEx As Int16 = 22
    Public Const SERVICE_Extra_Hours_FedEx As Int16 = 23
    Public Const SERVICE_International_First_FedEx As Int16 = 24
    Public Const SERVICE_International_Priority_FedEx As Int16 = 25
    Public Const SERVICE_International_Economy_FedEx As Int16 = 26
    Public Const SERVICE_Extra_Hours2_FedEx As Int16 = 27
    Public Const SERVICE_International_Priority_Freight_FedEx As Int16 = 28
    Public Const SERVICE_International_Economy_Freight_FedEx As Int16 = 29
    Public Const SERVICE_International_Ground_FedEx As Int16 = 30
    ''' <summary>
    ''' The numbers jump here to 58, then 80 and 81, leaving 31 to 36 and other stretches free. A
    ''' new service must take a number that no carrier already uses, or two services would become
    ''' indistinguishable.
    ''' </summary>
    Public Const SERVICE_SmartPost_FedEx As Int16 = 58
    Public Const SERVICE_Priority_Freight_FedEx As Int16 = 80
    Public Const SERVICE_Economy_Freight_FedEx As Int16 = 81

    ''' <summary>
    ''' This is a second range for the first carrier, 37 to 42, separate from its 0 to 12 block. The
    ''' names ending in 2 keep these apart from the earlier Standard and 3 Day Select entries, which
    ''' carry different numbers.
    ''' </summary>
    Public Const SERVICE_Expedited_UPS As Int16 = 37
    Public Const SERVICE_Express_Saver_UPS As Int16 = 38
    Public Const SERVICE_Express_UPS As Int16 = 39
    Public Const SERVICE_Express_Plus_UPS As Int16 = 40
    Public Const SERVICE_Standard2_UPS As Int16 = 41
    Public Const SERVICE_3_Day_Select2_UPS As Int16 = 42

    ''' <summary>
    ''' Postal services use 43 to 47, 49, 53 to 55 and 59. Because 59 sits next to 58 from the
    ''' second carrier, the ranges interleave instead of forming one block per carrier.
    ''' </summary>
    Public Const SERVICE_First_Class_USPS As Int16 = 43
    Public Const SERVICE_Priority_USPS As Int16 = 44
    Public Const SERVICE_Media_Mail_USPS As Int16 = 45
    Public Const SERVICE_Parcel_Post_USPS As Int16 = 46
    Public Const SERVICE_Express_USPS As Int16 = 47
    Public Const SERVICE_Library_Mail_USPS As Int16 = 49
    Public Const SERVICE_Intl_Express_USPS As Int16 = 53
    Public Const SERVICE_IntlPriority_USPS As Int16 = 54
    Public Const SERVICE_Intl_First_Class_USPS As Int16 = 55
    Public Const SERVICE_Parcel_Select_USPS As Int16 = 59

    ''' <summary>
    ''' These two-letter codes name what happens after a click: no action, a new package, or the
    ''' first, current or last package.
    ''' </summary>
    Public Const AFTER_CLICK_NO_ACTION = "NA"
    Public Const AFTER_CLICK_NEW_PACKAGE = "NP"
    Public Const AFTER_CLICK_FIRST_PACAKGE = "FP"
    Public Const AFTER_CLICK_CURRENT_PACKAGE = "CP"
    Public Const AFTER_CLICK_LAST_PACKAGE = "LP"

    ''' <summary>
    ''' Numeric carrier types form a set parallel to the CARRIER_ strings further down. Values 0 to
    ''' 5 are consecutive, and the discount postal type jumps to 17. Three different numbers
    ''' describe postal variants, so a test against one postal value does not match the other two.
    ''' </summary>
    Public Const UPSCarrierType As Int16 = 0
    Public Const FedExCarrierType As Int16 = 1
    Public Const DHLCarrierType As Int16 = 2
    Public Const USPSCarrierType As Int16 = 3
    Public Const USPS_ENDICIA_CarrierType As Int16 = 4
    Public Const USPS_STAMPS_CarrierType As Int16 = 5
    Public Const USPS_DISCOUNT_CarrierType As Int16 = 17

    ''' <summary>
    ''' Shipments, packages and lines use the same letters for hold, confirm-shipped and shipped, so
    ''' a status can be compared across the three levels. Only the starting state differs: N for new
    ''' shipments and packages, and P for packed lines.
    ''' </summary>
    Public Const STATUS_SHP_NEW As String = "N"
    Public Const STATUS_SHP_HOLD As String = "H"
    Public Const STATUS_SHP_CONFIRM_SHIPPED As String = "C"
    Public Const STATUS_SHP_SHIPPED As String = "S"
    Public Const STATUS_PKG_NEW As String = "N"
    Public Const STATUS_PKG_HOLD As String = "H"
    Public Const STATUS_PKG_CONFIRM_SHIPPED As String = "C"
    Public Const STATUS_PKG_SHIPPED As String = "S"
    Public Const STATUS_LIN_PACKED As String = "P"
    Public Const STATUS_LIN_HOLD As String = "H"
    Public Const STATUS_LIN_CONFIRM_SHIPPED As String = "C"
    Public Const STATUS_LIN_SHIPPED As String = "S"


    ''' <summary>
    ''' Carrier names as strings do not line up one to one with the numeric types above. LTL has no
    ''' numeric type, and several numeric types have no string here.
    ''' </summary>
    Public Const CARRIER_LTL As String = "LTL"
    Public Const CARRIER_UPS As String = "UPS"
    Public Const CARRIER_FEDEX As String = "FEDEX"
    Public Const CARRIER_POSTAL As String = "USPS"

    ''' <summary>
    ''' Each command key is a distinct string, so a single comparison selects the action. The two
    ''' TREE_ keys lack the PKGTREE_ prefix but are equally distinct from the others.
    ''' </summary>
    Public Const PKGTREE_DELETE_ITEM As String = "DELETE_ITEM"
    Public Const PKGTREE_DELETE_PKG As String = "DELETE_PKG"
    Public Const PKGTREE_ADD_PKG As String = "ADD_PKG"
    Public Const PKGTREE_ADD_PKG_INNER As String = "ADD_PKG_INNER"
    Public Const TREE_EXPAND As String = "TREE_EXPAND"
    Public Const TREE_COLLAPSE As String = "TREE_COLLAPSE"
    Public Const PKGTREE_PRINT_PKG As String = "PRINT_PKG"
    Public Const PKGTREE_REPLICATE As String = "REPLICATE_PKG"
    Public Const PKGTREE_BACKOUT As String = "BACKOUT_SHIPMENT"
    Public Const PKGTREE_PRINT_PKG_DOCS As String = "PRINT_PKG_DOCUMENTS"

    ''' <summary>
    ''' User-facing message texts start here. Several come in pairs that state the same rule for a
    ''' shipment and for a package, such as INVALID_ORDER_ADDRESS and INVALID_ORDER_ADDRESS_PKG.
    ''' </summary>
    Public Const PKG_NONE_BINNED As String = "You can not add a binned item to a non-binned package"
    Public Const PKG_BINNED As String = "You can not add a non-binned item to a binned package"
    Public Const PKG_BINNED_EMPTY As String = "This empty package was defined with a bin, you can not add a non-binned item to a binned package"
    Public Const PKG_TYPES_NO_MATCH As String = "Package types must be of the same kind on this level"
    Public Const INVALID_PKG_STATUS As String = "Attempt to set package to invalid status"
    Public Const LINE_ITEM_NOT_FOUND As String = "Line was not found on passed in order"
    ''' <summary>
    ''' The accepted package types PLT and CTN exist here only inside this message text. If the
    ''' accepted types change, this sentence has to be edited to match.
    ''' </summary>
    Public Const INVALID_PKG_TYPE As String = "Invalid package type, must be PLT or CTN"
    Public Const SHIPMENT_NOT_FOUND As String = "Shipment number not found"
    Public Const SHIPMENT_STATUS_NO_CHANGE As String = "Shipment status does not allow changes"
    Public Const NO_PACKAGE_NUMBER_CREATED As String = "No package number returned during add"
    Public Const ITEM_NOT_ON_ORDER_LINE As String = "This item is not on the passed in order/line record"
    Public Const COMP_ITEM_NOT_ON_ORDER_LINE As String = "This component item is not on the passed in captured bill order/line record"
    Public Const INVALID_STATUS_PACKING As String = "Invalid order status, must be printed or shipped orders"
    Public Const INVALID_ORDER_ADDRESS As String = "This order is to be shipped to a different address than the orders already added to this shipment."
    Public Const INVALID_ORDER_ADDRESS_PKG As String = "This order is to be shipped to a different address than the orders already on this package."
    Public Const INVALID_PO_NUMBER As String = "The purchase order on this order does not match other purchase orders on this shipment."
    Public Const INVALID_PO_NUMBER_PKG As String = "The purchase order on this order does not match other purchase orders on this package."
    Public Const INVALID_ORDER_ADDRESS_DC As String = "This shipment is defined as a distribution center shipment but this order is not defined as a distribution center order."
    Public Const INVALID_ORDER_ADDRESS_DC_NOMATCH As String = "This distribution center address of this shipment does not match the distribution center address of this order."
    Public Const INVALID_ORDER_ADDRESS_NOT_DC As String = "This order is for a distribution center shipment but the other orders are not."
    Public Const INVALID_ORDER_SHP_EDI_ORDER_NOT_EDI As String = "Other orders on this shipment are defined as EDI orders, this order is not."
    Public Const INVALID_ORDER_SHP_NOT_EDI_ORDER_EDI As String = "Other orders on this shipment are NOT defined as EDI orders, this order is an EDI order."
    Public Const INVALID_ORDER_ALL_ORDERS_EDI As String = "Orders on the shipment must be all EDI or all non-EDI, add failed"
    ''' <summary>
    ''' vbNewLine breaks these messages into lines. The concatenation is a constant expression
    ''' evaluated at compile time, so the results are still valid Const values.
    ''' </summary>
    Public Const INVALID_ORDER_PO_EDI_RULE_CUST_NO_MATCH As String = "The first customer added to this shipment has the ASN by purchase order rule turned on." & vbNewLine & "The means that all orders on this shipment must be for the same customer."
    Public Const INVALID_ORDER_PO_EDI_RULE_CUST_NO_MATCH_PKG As String = "The first customer added to this package has the ASN by purchase order rule turned on." & vbNewLine & "The means that all orders on this package must be for the same customer."
    Public Const INVALID_ORDER_PO_EDI_RULE_PO_MUST_MATCH_PKG As String = "The first customer added to this package has the ASN by purchase order rule turned on." & vbNewLine & "The means that all purchase orders on this package must match." & vbNewLine & "You are attempting to add an order with a purchase order that does not match existing purchase orders."
    Public Const INVALID_ORDER_STATUS_INVOICED As String = "This order has already been invoiced, can not be added"
    Public Const PARENT_CHILD_BOTH_EDI As String = "Invalid EDI package types.  Outer pack and inner pack can not both be EDI packages"
    Public Const ORDER_NOT_PICKED_STATUS As String = "Order is not eligible to packing, has not been picked"
    Public Const INVALID_PACK_LOCATION As String = "Location passed in does not match location on order"
    Public Const ORDER_SHIP_NO_DELETE As String = "This shipment has already shipped, can not be deleted, use Backout function"
    Public Const ORDER_ON_OTHER_SHIPMENT As String = "This order is unposted and already on another shipment.  You can not add it to this shipment."
    ''' <summary>
    ''' This message ends with a label and two spaces, so any text joined onto its end reads after a
    ''' gap.
    ''' </summary>
    Public Const ORDER_AND_LINE_ON_OTHER_SHIPMENT As String = "This order and line is unposted and already on another shipment. " & vbNewLine & "It is recommended that you avoid backing out this shipment." & vbNewLine & "Call Fenbenex support for more details. Other shipment  "
    Public Const PARENT_PKGID_NOT_FOUND As String = "Parent PkgID not found"
    Public Const PARENT_PKGNO_NOT_FOUND As String = "Parent PkgNo not found"
    Public Const PKGNO_NOT_FOUND As String = "Package number not found"
    Public Const PKGLINE_ID_BLANK As String = "Package line ID can not be blank"
    Public Const INVALID_PKG_NO As String = "Must provide a valid package number"
    Public Const MUST_BE_FLOAT As String = "This method can only be used on a floating package"
    Public Const NOT_A_FLOATING_PKG As String = "This method is only for floating packages"
    Public Const INVALID_SHIPMENT_NO As String = "Invalid shipment number"
    Public Const PASSED_BIN_MUST_MATCH_PKG_BIN As String = "The passed in bin must match existing package bin"
    Public Const PASSED_LOC_MUST_MATCH_PKG_LOC As String = "The passed in location must match existing package location"
    Public Const UPDATE_FAILED_NO_ERROR As String = "Update failed, no error returned."
    ''' <summary>
    ''' The allowed source letters R, P, S and O appear only in this text, so like the package-type
    ''' message it must be updated by hand if the accepted letters change.
    ''' </summary>
    Public Const INVALID_SOURCE = "Org_source value is invalid, must be R, P, S or O"
    Public Const ORDER_NO_BLANK_IF_SOURCE = "Order number can not be blank if passing a Source value"
    Public Const PKG_SERIAL_LOT_NOT_MATCH_NEW_ITEM As String = "Existing serial/lot type of items in package do not match serial/lot type of new item"
    Public Const PARENT_PKG_NOT_FOUND As String = "Parent package not found"
    Public Const PARENT_PKG_NOT_PASSED_IN As String = "Parent package not passed into object"
    Public Const PKGLINE_ITEM_LOC_NOT_MATCH_ORDER_LINE As String = "An Item and/or location in wsPkgLin table does not match with passed in order and line"
    ''' <summary>
    ''' There are two zero-quantity messages: one for a zero total passed in, and one for a zero
    ''' quantity per package.
    ''' </summary>
    Public Const NOTHING_TO_PACK_ZERO As String = "Nothing to pack, 0 quantity passed in"
    Public Const NOTHING_TO_PACK_PKG_QTY_ZERO As String = "Nothing to pack, qty per package passed in is 0"
    Public Const METHOD_FOR_PACKAGES_ONE_ITEM As String = "This method can only be used if package contains only 1 item number"
    ''' <summary>
    ''' The last three messages cover empty results for a shipment: no packages, no package line
    ''' records, or nothing at all to ship.
    ''' </summary>
    Public Const NO_PACKAGES_FOUND As String = "No packages found for this shipment"
    Public Const NO_PACKAGES_LINES_FOUND As String = "No packages line records found for this shipment"
    Public Const NOTHING_TO_SHIP As String = "Nothing to ship"

End Class
