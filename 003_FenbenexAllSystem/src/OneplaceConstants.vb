''' <summary>
''' Gathers the string codes used across the application for layouts, cell formats, buttons, rules,
''' object types, transaction types, variable names, screen modes and grid events. Every member is a
''' Const, so callers read it through the class name without an instance, and .NET compiles the
''' value into each caller; assemblies using these must be rebuilt after a value changes. Other code
''' matches on the exact value, not the member name. Several groups reuse the same short letters, so
''' a code only has meaning within its own group.
''' </summary>
Public Class OnePlaceConstants
    Public Const BASE_LAYOUT_NAME As String = "[Default]"
    Public Const LOOP_BEGIN As String = "LOOPBEGIN"
    Public Const LOOP_END As String = "LOOPEND"
    'Cell Format Rules (promote to standard layout setting)
    Public Const FONT_TAHOMA As String = "Tahoma"
    Public Const FONT_HELVETICA As String = "Helvetica"
    Public Const FONT_CALIBRI As String = "Calibri"
    ' Format based on 
    Public Const FORMAT_BASED_ON_VALUE As String = "BOV"
    Public Const FORMAT_BASED_ON_DATE As String = "BOD"
    Public Const FORMAT_BASED_ON_EXPRESSION As String = "BOUDE"
    ' Format only 
    Public Const FORMAT_ONLY_TOP_BOTTOM_RANKED_VALUES As String = "OTBRV"
    Public Const FORMAT_ONLY_VALUES_ABOVE_BELOW_AVG As String = "VABA"
    Public Const FORMAT_ONLY_VALUES_THAT_CONTAIN As String = "VC"
    Public Const FORMAT_ONLY_UNIQUE_DUPLICATE_VALUES As String = "UDV"
    ' Format style (all applied formats to each Cell format
    Public Const FORMAT_USING_2_COLOR_SCALES As String = "U2CS"
    Public Const FORMAT_USING_3_COLOR_SCALES As String = "U3CS"
    Public Const FORMAT_USING_DATA_BAR As String = "UDB"
    Public Const FORMAT_USING_ICONS As String = "UI"
    ''' <summary>
    ''' These two hold file names. The .xml extension and the exact spelling are part of the value,
    ''' so changing either points at a different file.
    ''' </summary>
    Public Const AGILITY_DESIGNER_SETTINGS As String = "AgilityDesinger.xml"
    Public Const AGILITY_EXPLORER_MENU As String = "AgilityExplorerMenu5.xml"
    ' Link value sources
    Public Const LINK_VALUE_SOURCE_VIEW As String = "VIEW"
    Public Const LINK_VALUE_SOURCE_VARIABLE As String = "VAR"
    Public Const LINK_VALUE_SOURCE_FIELD As String = "FIELD"
    Public Const LINK_VALUE_SOURCE_NA As String = "NA"
    ' Button Types
    Public Const BUTTON_TYPE_VIEW As String = "V"
    Public Const BUTTON_TYPE_TRX As String = "T"
    Public Const BUTTON_TYPE_PLUGIN As String = "X"
    Public Const BUTTON_TYPE_URL As String = "U"
    Public Const BUTTON_TYPE_EXACT As String = "E"
    ' Button location
    Public Const BUTTON_LOC_HYPERLINK As String = "H"
    Public Const BUTTON_LOC_TOOLBAR_TOP As String = "T"
    Public Const BUTTON_LOC_LINKBAR As String = "L"
    Public Const BUTTON_LOC_NAVBAR As String = "N"
    Public Const BUTTON_LOC_DIALOG As String = "D"
    Public Const BUTTON_LOC_GRIDROW As String = "R"
    Public Const BUTTON_LOC_RIBBON As String = "B"
    ' Rule types
    Public Const RULE_VISIBLE As String = "VISISBLE"
    Public Const RULE_ENABLED As String = "ENABLED"
    Public Const RULE_REQUIRED As String = "REQUIRED"
    Public Const RULE_DECIMAL As String = "DECIMAL"
    Public Const RULE_CONDITION As String = "CONDITION"
    ' Refresh style
    Public Const REFRESH_STYLE_TOP As String = "T"
    Public Const REFRESH_STYLE_BOTTOM As String = "B"
    Public Const REFRESH_STYLE_LAST As String = "L"
    Public Const TABLE_REAL_NAME As String = "TableRealName"
    'General Object types
    Public Const DIALOG As String = "DIALOG"
    Public Const PIVOT As String = "PIVOT"
    Public Const PIVOT_GRAPH As String = "PIVOT_GRAPH"
    Public Const GRID As String = "GRID"
    Public Const GRID_DIALOG As String = "GRID_DIALOG"
    Public Const HEADER_DETAIL As String = "HEADER_DETAIL"
    Public Const PANEL As String = "PANEL"
    Public Const GRID_PROCESS As String = "GRID_PROCESS"
    Public Const POP_GANTT As String = "POP_GANTT"
    Public Const GRAPH As String = "GRAPH"
    Public Const SEARCH As String = "SEARCH"
    Public Const FORM As String = "FORM"
    Public Const CALENDAR As String = "CAL"
    Public Const CRYSTAL As String = "CRYSTAL"
    Public Const DASHBOARD As String = "DASHBOARD"
    Public Const EXPLORER As String = "EXPLORER"
    Public Const GAUGE As String = "GAUGE"
    Public Const EXTERNAL_CONTROL As String = "EXTERNAL"
    Public Const OBJECT_TRX As String = "OBJ_TRX"
    Public Const DATA_QUERY As String = "DATA_QUERY"
    Public Const STORED_PROC As String = "STORED_PROC"
    Public Const BUTTON As String = "BUTTON"
    Public Const SUMMARY As String = "SUMMARY"
    Public Const OUTLOOK As String = "OUTLOOK"
    Public Const WINFORM As String = "WINFORM"
    Public Const NICELABEL As String = "NICELABEL"
    Public Const PICKPACK As String = "PICKPACK"
    Public Const OBJECT_EVENT As String = "OBJ_EVENT"
    Public Const SQL_SCRIPT As String = "SQL_SCRIPT"
    Public Const OE_LINE_GRID As String = "OE_LINE_GRID"
    Public Const GANTT As String = "GANTT"
    Public Const ANALYTIC_DASHBOARD As String = "ANALYTIC_DASHBOARD"
    Public Const QUICK_SEARCH As String = "QUICK_SEARCH"
    ' Transaction Code/Name
    Public Const TRX_TYPE_IM_ISSUE As String = "IM-ISSUE"
    Public Const TRX_TYPE_IM_RECEIPT As String = "IM-RECEIPT"
    Public Const TRX_TYPE_IM_TRANS As String = "IM-TRANS"
    Public Const TRX_TYPE_POP_PRODUCTION As String = "POP-PRODUCTION"
    Public Const TRX_TYPE_POP_MAT_ISSUE As String = "POP-MAT-ISSUE"
    Public Const TRX_TYPE_POP_MAT_RETURN As String = "POP-MAT-RETURN"
    Public Const TRX_TYPE_POP_RELEASE As String = "POP-REL"
    Public Const TRX_TYPE_POP_CREATE As String = "POP-CREATE"
    Public Const TRX_TYPE_POP_CREATE_I As String = "POP-CREATE-I"
    Public Const TRX_TYPE_POP_CLOSE As String = "POP-CLOSE"
    Public Const TRX_TYPE_POP_REPRINT As String = "POP-REPRINT"
    Public Const TRX_TYPE_OE_LINE_CHANGE As String = "OE-LINE-CHANGE"
    Public Const TRX_TYPE_PO_RECEIPT As String = "PO-RECEIPT"
    ' Standard variable name
    ' These are used in transaction, outlook object, NicelabelObject, etc.
    ' Define OE Order Trx variable
    Public Const OE_TRX_ORD_TYPE As String = "@!ORDER_TYPE"
    Public Const OE_TRX_ORD_NO As String = "@!ORDER_NO"
    Public Const OE_TRX_ORD_ITEM_NO As String = "@!ITEM_NO"
    ' OE shipmennt/Bill
    Public Const TRX_TYPE_OE_CONFIRM_SHIP As String = "OE-CONFIRM-SHIP"
    Public Const TRX_TYPE_OE_CONFIRM_BILL As String = "OE-CONFIRM-BILL"
    Public Const TRX_TYPE_OE_SELECT_BILLING As String = "OE-SELECT-BILLING"
    Public Const TRX_TYPE_OE_UNCONFIRM_SHIP As String = "OE-UNCONFIRM-SHIP"
    Public Const TRX_TYPE_OE_FILL_BO As String = "OE-FILLBO"
    Public Const TRX_TYPE_SF_REPORT As String = "SF-REPORT"
    Public Const TRX_TYPE_SF_MAT_ISSUE As String = "SF-MAT-ISSUE"
    Public Const TRX_TYPE_SF_MAT_RETURN As String = "SF-MAT-RETURN"
    ''' <summary>
    ''' TRX_TYPE_EXTERNAL and EXTERNAL_CONTROL both hold "EXTERNAL", so they are told apart only by
    ''' which list is checked.
    ''' </summary>
    Public Const TRX_TYPE_EXTERNAL As String = "EXTERNAL"
    'rtn variable type
    Public Const RTN_TYPE_ERR_MSG As String = "@ERR_MSG"
    Public Const RTN_TYPE_ORDER_NO As String = "@ORDER_NO"
    Public Const RTN_TYPE_COUNT As String = "@COUNT"
    Public Const RTN_TYPE_BOOLEAN As String = "@BOOLEAN"
    Public Const RTN_TYPE_TEXT As String = "@TEXT"
    Public Const RTN_TYPE_NUMBER As String = "@NUMBER"
    Public Const RTN_TYPE_RECEIVER As String = "@RECEIVER"
    Public Const RTN_TYPE_PACKAGE As String = "@PACKAGE"
    Public Const RTN_TYPE_POST_TRX_MSG As String = "@POST_TRX_MSG"
    Public Const NA As String = "N/A"
    ''' <summary>
    ''' Short screen mode codes pair with the _FULL texts below: "1" with "Add", "2" with "Delete",
    ''' "3" with "Change", "-1" with "Loading", "" with "".
    ''' </summary>
    Public Const TRX_SCR_MODE_NONE As String = ""
    Public Const TRX_SCR_MODE_ADD As String = "1"
    Public Const TRX_SCR_MODE_DELETE As String = "2"
    Public Const TRX_SCR_MODE_CHANGE As String = "3"
    Public Const TRX_SCR_MODE_LOADING As String = "-1"
    Public Const TRX_SCR_MODE_NONE_FULL As String = ""
    Public Const TRX_SCR_MODE_ADD_FULL As String = "Add"
    Public Const TRX_SCR_MODE_ADD_FULL_REPETITIVE As String = "Add(Repetitive)"
    Public Const TRX_SCR_MODE_DELETE_FULL As String = "Delete"
    Public Const TRX_SCR_MODE_CHANGE_FULL As String = "Change"
    Public Const TRX_SCR_MODE_LOADING_FULL As String = "Loading"
    Public Const TRX_SCR_MODE_EXECUTING_TRX As String = "Executing Transaction"
    ' Transaction grid events
    Public Const TRX_GRID_EVENT_BEFORE_ADD As String = "BEFORE_ADD"
    Public Const TRX_GRID_EVENT_ADD As String = "ADD"
    Public Const TRX_GRID_EVENT_AFTER_ADD As String = "AFTER_ADD"
    Public Const TRX_GRID_EVENT_CHANGE As String = "CHANGE"
    Public Const TRX_GRID_EVENT_BEFORE_DELETE As String = "BEFORE_DELETE"
    Public Const TRX_GRID_EVENT_DELETE As String = "DELETE"
    Public Const TRX_GRID_EVENT_AFTER_DELETE As String = "AFTER_DELETE"
    ''' <summary>
    ''' The two focus events match on the texts held here, which contain DELETE; compare by
    ''' constant, not by words from the member name.
    ''' </summary>
    Public Const TRX_GRID_EVENT_FIELD_GOT_FOCUS As String = "GOT_DELETE"
    Public Const TRX_GRID_EVENT_FIELD_LOST_FOCUS As String = "LOST_DELETE"
    Public Const TRX_GRID_EVENT_AFTER_ITEM_VALIDATED As String = "AFTER_ITEM_NO_VALIDATED"
    Public Const TRX_GRID_EVENT_HEADER As String = "OE_HEADER"
End Class
