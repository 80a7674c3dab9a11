''' <summary>
''' These three GUIDs are the class, interface and events identifiers that COM clients register
''' against. Keep them fixed. A new GUID, or one reused in another class, changes the COM identity
''' of this class.
''' </summary>
<ComClass(Constants.ClassId, Constants.InterfaceId, Constants.EventsId)>
Public Class Constants
    ''' <summary>
    ''' Each GUID must stay unique across all COM classes.
    ''' </summary>
    Public Const ClassId As String = "f45701aa-07cb-445f-b5a4-2f421a6ec990"
    ''' <summary>
    ''' ComClass takes this GUID as its second argument, the interface generated for the class's
    ''' public members. Swapping it with ClassId or EventsId changes which COM identity each GUID
    ''' names.
    ''' </summary>
    Public Const InterfaceId As String = "c1ac0efc-4253-4eda-888c-e8ca7b4b7a46"
    ''' <summary>
    ''' ComClass takes this GUID as its third argument, the events interface through which COM
    ''' clients would receive the class's events.
    ''' </summary>
    Public Const EventsId As String = "7f6913aa-6e38-4503-a2e3-781e45fa106b"

#Region " Security Constants "

    ''' <summary>
    ''' This message is Public, so other assemblies can read it. The two constants below are Friend
    ''' and can be referred to only from inside this assembly.
    ''' </summary>
    Public Const APP_ROLE_ERROR As String = "Error calling AppRole Security"

    ''' <summary>
    ''' The user name and the password on the next line are paired by name. Both are Friend, so code
    ''' outside this assembly cannot refer to either of them.
    ''' </summary>
    Friend Const FENBENEX_SQL_USER As String = "FenbeNexUser"
    ''' <summary>
    ''' This is declared Friend like FENBENEX_SQL_USER, so the pair stays out of the class's public
    ''' member list.
    ''' </summary>
    Friend Const FENBENEX_SQL_PASSWORD As String = "<SQL_PASSWORD>"

#End Region


#Region " Crystal Constants "

    ''' <summary>
    ''' The version string and public key token together name one strong-named assembly. Wherever
    ''' they are used to build a reference, both must match the installed assembly.
    ''' </summary>
    Public Const CRYSTAL_DFT_VERSION As String = "13.0.2000.0"
    ''' <summary>
    ''' A public key token is sixteen hex digits, as this one is. It must be written exactly as the
    ''' installed assembly reports it, or a reference built from it will not bind.
    ''' </summary>
    Public Const CRYSTAL_DFT_TOKEN As String = "692fbea5521e1304"
#End Region


#Region " Fenbenex Application Settings "

    ''' <summary>
    ''' This is a Public Const, so every assembly that references it copies this text at compile
    ''' time and keeps the old text until it is rebuilt.
    ''' </summary>
    Public Const BACKDOOR_USER As String = "FenbenexSupport"
#End Region


#Region " Updater Constants "

    ''' <summary>
    ''' These are distinct numeric choices, not bit flags. If these numbers are saved anywhere,
    ''' renumbering them changes the meaning of the saved values.
    ''' </summary>
    Public Const UPDATER_WARNING_CONTACT_ADMINISTRATOR As Short = 0
    ''' <summary>
    ''' Both values are Short, so a caller can keep either one in a 16-bit field. A Public Const is
    ''' copied into callers at compile time, so a renumbered value reaches another assembly only
    ''' when that assembly is rebuilt.
    ''' </summary>
    Public Const UPDATER_PREVENT_IF_REQUIRED As Short = 1

#End Region


#Region " SCALE CONSTANTS "

    ''' <summary>
    ''' The scale names are upper case with underscores. An ordinal, case-sensitive comparison
    ''' matches them only against text spelled and cased the same way.
    ''' </summary>
    Public Const SCALE_NAME_FAIRBANKS_ULTEGRA As String = "FAIRBANKS_ULTEGRA"
    ''' <summary>
    ''' This value and the other two scale names share no common prefix, so a comparison on the
    ''' first characters still tells them apart.
    ''' </summary>
    Public Const SCALE_NAME_METTLER_PS60 As String = "METTLER_PS60"
    ''' <summary>
    ''' This value is distinct from both scale names above it, which keeps it usable as a separate
    ''' choice in any comparison.
    ''' </summary>
    Public Const SCALE_NAME_USB_OTHER As String = "USB_OTHER"
#End Region


#Region " REPRINT CONSTANTS "

    ''' <summary>
    ''' This value is six capital letters. The three carrier reprint names below use mixed case and
    ''' end in Reprint.
    ''' </summary>
    Public Const REPRINT_LABEL_DOCTYPE As String = "PKGPLR"
    ''' <summary>
    ''' This value starts with the same letters as SHIPPING_UPS but is a different string, so one
    ''' cannot stand in for the other in a comparison.
    ''' </summary>
    Public Const REPRINT_UPS_LABEL_DOC As String = "UPSReprint"
    ''' <summary>
    ''' This value keeps the mixed case FedEx. SHIPPING_FEDEX is all capitals, so an ordinal
    ''' comparison between the two never matches.
    ''' </summary>
    Public Const REPRINT_FEDEX_LABEL_DOC As String = "FedExReprint"
    ''' <summary>
    ''' Like the other two reprint names, this value is the carrier name followed by Reprint with no
    ''' separator.
    ''' </summary>
    Public Const REPRINT_USPS_LABEL_DOC As String = "USPSReprint"

#End Region


#Region " Assembly signing "
    ''' <summary>
    ''' Because this is a Boolean Const, an If on it is resolved when the caller compiles. Flipping
    ''' it takes effect only in code that is rebuilt.
    ''' </summary>
    Public Const USE_STRONG_NAME As Boolean = True

#End Region


#Region " SQL Field/table size "

    ''' <summary>
    ''' 32767 equals Short.MaxValue and the SQL Server smallint maximum. TIMY_INT_MAX is 255, the
    ''' top of the SQL Server tinyint range of 0 to 255.
    ''' </summary>
    Public Const SMALL_INT_MAX As Short = 32767
    ''' <summary>
    ''' This is declared As Short and not Byte. The value 255 fits both types, and Short lets it be
    ''' compared with SMALL_INT_MAX without a conversion.
    ''' </summary>
    Public Const TIMY_INT_MAX As Short = 255

#End Region


#Region " Color name Constants "

    ''' <summary>
    ''' Except for COLOR_FENBENEX_BLUE, these are DevExpress skin names. They must match character
    ''' for character, spaces and case included.
    ''' </summary>
    Public Const COLOR_FENBENEX_BLUE As String = "FenbeNexBlue"
    ''' <summary>
    ''' The three Office 2010 names share the prefix "Office 2010 " and differ only in the last
    ''' word.
    ''' </summary>
    Public Const COLOR_OFFICE_BLUE As String = "Office 2010 Blue"
    ''' <summary>
    ''' A skin name is matched as the whole string, so a trailing space or a different case gives a
    ''' different name.
    ''' </summary>
    Public Const COLOR_OFFICE_BLACK As String = "Office 2010 Black"
    ''' <summary>
    ''' This value is the third of the names that share the "Office 2010 " prefix.
    ''' </summary>
    Public Const COLOR_OFFICE_SILVER As String = "Office 2010 Silver"
    ''' <summary>
    ''' "Seven" is a prefix of "Seven Classic" on the next line. A StartsWith or Contains test for
    ''' this name would also match COLOR_WIN_7C.
    ''' </summary>
    Public Const COLOR_WIN_7 As String = "Seven"
    ''' <summary>
    ''' This value differs from COLOR_WIN_7 only by the added word Classic, so only a whole-string
    ''' comparison tells the two apart.
    ''' </summary>
    Public Const COLOR_WIN_7C As String = "Seven Classic"
    ''' <summary>
    ''' This value is a single word with no spaces, unlike most of the skin names around it.
    ''' </summary>
    Public Const COLOR_APPLE_MAC As String = "McSkin"
    ''' <summary>
    ''' This value shares the word "Office" with several other names but no longer prefix, so a
    ''' match on the full text finds only this one.
    ''' </summary>
    Public Const COLOR_OFFICE_2003 As String = "Office 2003"
    ''' <summary>
    ''' "Office 2013" is a prefix of the Dark Gray and Light Gray names below. A prefix or Contains
    ''' test for it matches all three.
    ''' </summary>
    Public Const COLOR_OFFICE2013 As String = "Office 2013"
    ''' <summary>
    ''' This value extends COLOR_OFFICE2013 with the words Dark Gray, so it must be matched as a
    ''' whole string.
    ''' </summary>
    Public Const COLOR_OFFICE2013_DARK_GRAY As String = "Office 2013 Dark Gray"
    ''' <summary>
    ''' This value extends COLOR_OFFICE2013 with the words Light Gray. It differs from the line
    ''' above only in its first added word.
    ''' </summary>
    Public Const COLOR_OFFICE2013_LIGHT_GRAY As String = "Office 2013 Light Gray"
    ''' <summary>
    ''' The three names on this line and the next two share one long prefix and differ only in the
    ''' last word: Blue, Light or Dark.
    ''' </summary>
    Public Const COLOR_VISUAL_STUDIO_BLUE As String = "Visual Studio 2013 Blue"
    ''' <summary>
    ''' Only the last word separates this value from its two neighbours, so a prefix match on the
    ''' shared part is ambiguous.
    ''' </summary>
    Public Const COLOR_VISUAL_STUDIO_LIGHT As String = "Visual Studio 2013 Light"
    ''' <summary>
    ''' This value is the third name in the group that differs only in its final word.
    ''' </summary>
    Public Const COLOR_VISUAL_STUDIO_DARK As String = "Visual Studio 2013 Dark"
    ''' <summary>
    ''' "Metropolis" is a prefix of "Metropolis Dark" on the next line. A prefix test for this name
    ''' matches both.
    ''' </summary>
    Public Const COLOR_METRO As String = "Metropolis"
    ''' <summary>
    ''' This value extends COLOR_METRO with " Dark", so only an exact comparison keeps the two
    ''' apart.
    ''' </summary>
    Public Const COLOR_METRO_DARK As String = "Metropolis Dark"
    ''' <summary>
    ''' This is the only skin name here that ends in the word Style.
    ''' </summary>
    Public Const COLOR_DEVEXPRESS_DARK As String = "DevExpress Dark Style"
    ''' <summary>
    ''' The two Office 2016 names share the prefix "Office 2016 " and differ only in the last word.
    ''' </summary>
    Public Const COLOR_OFFICE_2016_COLOR As String = "Office 2016 Colorful"
    ''' <summary>
    ''' This value is the darker partner of COLOR_OFFICE_2016_COLOR and is told apart from it only
    ''' by the final word.
    ''' </summary>
    Public Const COLOR_OFFICE_2016_DARK As String = "Office 2016 Dark"

    ''' <summary>
    ''' 16777215 is &amp;HFFFFFF: all three 8-bit color channels at 255 and no alpha byte. It reads
    ''' the same in RGB and BGR order.
    ''' </summary>
    Public Const COLOR_TRANSPARENT As Integer = 16777215

#End Region

#Region " MES Layout Code "

    ''' <summary>
    ''' Same text as g_sGROUP_TYPE_ONEPLACE, so the two compare equal.
    ''' </summary>
    Public Const ONEPLACE As String = "ONEPLACE"
    ''' <summary>
    ''' This value is three capital letters. Unlike ONEPLACE, it matches none of the g_sGROUP_TYPE
    ''' values further down.
    ''' </summary>
    Public Const WMS As String = "WMS"

#End Region

#Region " SystemText "
    ''' <summary>
    ''' The four accepted letters are written into the text. A new credit limit method needs this
    ''' message edited by hand as well.
    ''' </summary>
    Public Const UNSUPPORTED_CREDIT_LIMIT_METHOD As String = "Unsupported credit limit method, must be 'B', 'L', 'N', or 'T'"
    ''' <summary>
    ''' The message is plain text with no placeholder, so it names no customer. A caller that wants
    ''' to show the customer must add it.
    ''' </summary>
    Public Const CUSTOMER_OVER_CREDIT_NOT_ALLOWED As String = "Customer is over credit limit order can not be added"

    ''' <summary>
    ''' Sentinel values that stand in for missing data. A real value equal to one of them cannot be
    ''' told apart from the sentinel. -32766 sits two above the Short minimum of -32768.
    ''' </summary>
    Public Const NullInt16Value As Short = -32766
    ''' <summary>
    ''' Declared As Double and holding the same -38766 as NullDoubleValue, so a test against either
    ''' constant also matches the other.
    ''' </summary>
    Public Const NullIntValue As Double = -38766
    ''' <summary>
    ''' -38766 is below the Short minimum of -32768, so this sentinel cannot be stored in a Short,
    ''' unlike NullInt16Value. As a Double it is an exact whole number, so an equality test against
    ''' a value set from it matches.
    ''' </summary>
    Public Const NullDoubleValue As Double = -38766
    ''' <summary>
    ''' This value is six characters, angle brackets included. A real text value of exactly
    ''' "&lt;NULL&gt;" would read as missing, and a column narrower than six characters cannot hold
    ''' the sentinel whole.
    ''' </summary>
    Public Const NullStringValue As String = "<NULL>"
    ''' <summary>
    ''' 1/1/1753 is the lowest date a SQL Server datetime column accepts. VB date literals are
    ''' always month/day/year, whatever the machine culture.
    ''' </summary>
    Public Const NullDateValue As Date = #1/1/1753#
    ''' <summary>
    ''' Within the SQL Server datetime range, whose maximum is 12/31/9999.
    ''' </summary>
    Public Const HighDateValue As Date = #12/31/2100#
    ''' <summary>
    ''' The word "All", distinct from the one-letter ALL_DATES code "A".
    ''' </summary>
    Public Const All As String = "All"
    ''' <summary>
    ''' The same date as NullDateValue in yyyyMMdd form. Change both together.
    ''' </summary>
    Public Const NulLDateValueString As String = "17530101"
    ''' <summary>
    ''' This value is all capitals. An ordinal comparison with "Unknown" in mixed case does not
    ''' match, even though the constant's name is written that way.
    ''' </summary>
    Public Const Unknown As String = "UNKNOWN"

    ''' <summary>
    ''' This is a .NET custom date format. The digits 1 and 1900 are copied as literals, so only the
    ''' time comes from the value. For example, 14:05:09.123 formats as "1/1/1900 14:05:09.123",
    ''' pinning every time to 1 January 1900, the SQL Server datetime base date. HH is the 24-hour
    ''' clock and fff is milliseconds. "/" is the culture's date separator, so a culture that uses
    ''' "." prints "1.1.1900".
    ''' </summary>
    Public Const STD_TIME_FORMAT As String = "1/1/1900 HH:mm:ss.fff"
    ''' <summary>
    ''' Fifteen Z characters. This is a top bound only where nothing sorts above "Z". Under ordinal
    ''' comparison, lowercase letters and several symbols sort above it. A longer string that starts
    ''' with fifteen Z's also sorts after it.
    ''' </summary>
    Public Const TEXT_HIGH_VALUE As String = "ZZZZZZZZZZZZZZZ"
    ''' <summary>
    ''' The message states no number of decimal places. The limit comes from company settings when
    ''' the code runs, not from this text.
    ''' </summary>
    Public Const NUMBER_DECIMAL_EXCEEDED As String = "Transaction quantity decimal places exceeds company settings"
    ''' <summary>
    ''' This message and the three that follow are distinct texts, so a caller comparing message
    ''' text can tell which item state stopped the transaction.
    ''' </summary>
    Public Const ITEM_ON_HOLD As String = "Item on hold in Item/Location"
    ''' <summary>
    ''' This value differs from ITEM_OBSOLETE on the next line only in its last word.
    ''' </summary>
    Public Const ITEM_INACTIVE As String = "Item is inactive"
    ''' <summary>
    ''' This value shares the "Item is " opening with the lines around it, so only the final word
    ''' identifies the state.
    ''' </summary>
    Public Const ITEM_OBSOLETE As String = "Item is obsolete"
    ''' <summary>
    ''' This value is the fourth of the item-state messages, each with its own text.
    ''' </summary>
    Public Const ITEM_PLANNING As String = "Item is a planning item"
#End Region

#Region " Shipping Provider "

    ''' <summary>
    ''' The shipping codes are upper case. SHIPPING_FEDEX is all capitals while
    ''' REPRINT_FEDEX_LABEL_DOC is mixed case, so the two sets are not interchangeable.
    ''' </summary>
    Public Const SHIPPING_LTL As String = "LTL"
    ''' <summary>
    ''' This value differs in case from the FedEx in REPRINT_FEDEX_LABEL_DOC, so an ordinal
    ''' comparison treats them as different text.
    ''' </summary>
    Public Const SHIPPING_FEDEX As String = "FEDEX"
    ''' <summary>
    ''' This value is a prefix of REPRINT_UPS_LABEL_DOC, so a StartsWith test for it would also
    ''' match the reprint name.
    ''' </summary>
    Public Const SHIPPING_UPS As String = "UPS"
    ''' <summary>
    ''' This value is a prefix of REPRINT_USPS_LABEL_DOC. Like SHIPPING_UPS, it must be compared as
    ''' a whole string.
    ''' </summary>
    Public Const SHIPPING_USPS As String = "USPS"

#End Region

#Region " BIN "

    ''' <summary>
    ''' 98 meets the greater-than-zero rule stated by BIN_PRIORITY_GREATER_THAN_ZERO.
    ''' </summary>
    Public Const BIN_PRIORITY_DEFAULT As Integer = 98

#End Region

#Region " DateDimension Constants "

    ''' <summary>
    ''' Range codes are short strings, and some are the prefix of another: T of TM and TWNW, TM of
    ''' TMNM, LW of LWTWNW. They must be matched as whole strings, never by prefix, and each must
    ''' stay unique.
    ''' </summary>
    Public Const ALL_DATES As String = "A"

    ''' <summary>
    ''' This value is two letters and is the prefix of no other code in this region.
    ''' </summary>
    Public Const DATE_RANGE As String = "DR"
    ''' <summary>
    ''' Like DR, this value starts no other code here, so a prefix test on it finds only itself.
    ''' </summary>
    Public Const MOVING_RANGE As String = "MR"
    ''' <summary>
    ''' "NM" is also the final period inside TMNM and LMTMNM, so a suffix or Contains test for it
    ''' matches those combined codes too.
    ''' </summary>
    Public Const NEXT_MONTH As String = "NM"
    ''' <summary>
    ''' "TM" sits in the middle of LMTMNM, so a Contains test for this code would also match that
    ''' combined code.
    ''' </summary>
    Public Const THIS_MONTH As String = "TM"
    ''' <summary>
    ''' This value is both a single-period code and the start of LWTWNW. An exact comparison is the
    ''' only way to keep the two apart.
    ''' </summary>
    Public Const LAST_WEEK As String = "LW"
    ''' <summary>
    ''' "NW" ends both TWNW and LWTWNW, so a suffix or Contains test would confuse it with those
    ''' combined codes.
    ''' </summary>
    Public Const NEXT_WEEK As String = "NW"
    ''' <summary>
    ''' "TW" starts TWNW and also sits in the middle of LWTWNW. A Contains test finds it in both,
    ''' and a prefix test finds it in TWNW.
    ''' </summary>
    Public Const THIS_WEEK As String = "TW"

    ''' <summary>
    ''' The single letter T appears inside many codes here, among them TM, TW, TMNM, GT, LT, GET and
    ''' LET. A Contains test for it would match most of the region.
    ''' </summary>
    Public Const TODAY As String = "T"
    ''' <summary>
    ''' "Y" is the last letter of LY, so a suffix test would confuse YESTERDAY with LAST_YEAR.
    ''' </summary>
    Public Const YESTERDAY As String = "Y"

    ''' <summary>
    ''' Combined codes join the single-period codes in time order. For example, LM + TM + NM gives
    ''' LMTMNM.
    ''' </summary>
    Public Const LAST_MONTH_THIS_MONTH_NEXT_MONTH As String = "LMTMNM"
    ''' <summary>
    ''' LW + TW + NW gives LWTWNW. This follows the same time-order rule as LMTMNM.
    ''' </summary>
    Public Const LAST_WEEK_THIS_WEEK_NEXT_WEEK As String = "LWTWNW"

    ''' <summary>
    ''' TM + NM gives TMNM, which starts with both TM and T.
    ''' </summary>
    Public Const THIS_MONTH_NEXT_MONTH As String = "TMNM"
    ''' <summary>
    ''' TW + NW gives TWNW. It begins with TW as well as T, so two shorter codes are its prefixes.
    ''' </summary>
    Public Const THIS_WEEK_NEXT_WEEK As String = "TWNW"

    ''' <summary>
    ''' "GET" and "GT" share their first and last letters, but GT is not a prefix of GET because the
    ''' second letters differ.
    ''' </summary>
    Public Const GREATER_EQUAL_TODAY As String = "GET"
    ''' <summary>
    ''' This value is two letters and starts no other code in this region.
    ''' </summary>
    Public Const GREATER_TODAY As String = "GT"
    ''' <summary>
    ''' "LET" begins with L like LW, LT, LY and LM. Its second letter E sets it apart from all of
    ''' them.
    ''' </summary>
    Public Const LESS_EQUAL_TODAY As String = "LET"
    ''' <summary>
    ''' "LT" is the prefix of no other code here. LET and LT differ in their second letter.
    ''' </summary>
    Public Const LESS_TODAY As String = "LT"

    ''' <summary>
    ''' These codes begin with the quarter digit, 1 to 4.
    ''' </summary>
    Public Const FIRST_CAL_FISCAL_QTR As String = "1CFQ"
    ''' <summary>
    ''' Only the leading digit differs among these four codes. For example, the first character of
    ''' "3CFQ" is '3', which gives the quarter.
    ''' </summary>
    Public Const SECOND_CAL_FISCAL_QTR As String = "2CFQ"
    ''' <summary>
    ''' This value has the same CFQ tail as its neighbours, so a suffix test cannot tell the
    ''' quarters apart.
    ''' </summary>
    Public Const THIRD_CAL_FISCAL_QTR As String = "3CFQ"
    ''' <summary>
    ''' The digit 4 is the top of the quarter range that these codes start with.
    ''' </summary>
    Public Const FOURTH_CAL_FISCAL_QTR As String = "4CFQ"

    ''' <summary>
    ''' "LY" starts no other code in this region, so a prefix test on it finds only itself.
    ''' </summary>
    Public Const LAST_YEAR As String = "LY"
    ''' <summary>
    ''' "LM" is the prefix of LMTMNM, so it must be matched as a whole string to keep it distinct
    ''' from the combined month code.
    ''' </summary>
    Public Const LAST_MONTH As String = "LM"

#End Region

#Region " Presentation Type Constants"

    ''' <summary>
    ''' All three values share the prefix "PRINT TO ", so only the last word tells them apart. They
    ''' are upper case and contain spaces.
    ''' </summary>
    Public Const PRINT_TO_SCREEN As String = "PRINT TO SCREEN"
    ''' <summary>
    ''' This value differs from the line above only in its final word, PRINTER versus SCREEN.
    ''' </summary>
    Public Const PRINT_TO_PRINTER As String = "PRINT TO PRINTER"
    ''' <summary>
    ''' This is the third presentation value. An ordinal comparison needs the exact capitals and
    ''' spaces.
    ''' </summary>
    Public Const PRINT_TO_CHOICE As String = "PRINT TO CHOICE"
#End Region

#Region " Transaction Type Constants "
    ''' <summary>
    ''' The string value is what is used as the transaction type, not the constant name. The SFC
    ''' constant carries SF_REPORT.
    ''' </summary>
    Public Const XML_TRX_TYPE_PKG_ADD As String = "PKG_ADD"
    ''' <summary>
    ''' This value shares the _REPORT ending with SF_REPORT, so a suffix test on _REPORT matches
    ''' both report types.
    ''' </summary>
    Public Const XML_TRX_TYPE_POP_REPORT As String = "POP_REPORT"
    ''' <summary>
    ''' The value starts with SF_, not SFC_, so a prefix test built from the constant's name would
    ''' not match it.
    ''' </summary>
    Public Const XML_TRX_TYPE_SFC_REPORT As String = "SF_REPORT"
    ''' <summary>
    ''' The value starts with "PO_", which is not a prefix of the "POP_" values, so a test on either
    ''' prefix keeps the two groups apart.
    ''' </summary>
    Public Const XML_TRX_TYPE_PO_RECEIPT As String = "PO_RECEIPT"
    ''' <summary>
    ''' POP_ISSUE and POP_RETURN share the POP_ prefix with POP_REPORT, so that prefix alone does
    ''' not pick out one transaction type.
    ''' </summary>
    Public Const XML_TRX_TYPE_POP_ISSUE As String = "POP_ISSUE"
    ''' <summary>
    ''' This is the third value with the POP_ prefix. Only an exact comparison identifies it.
    ''' </summary>
    Public Const XML_TRX_TYPE_POP_RETURN As String = "POP_RETURN"
#End Region

#Region " Send sku and or serial "
    ''' <summary>
    ''' The option codes are single upper-case letters. An ordinal comparison does not match a
    ''' lower-case b or s.
    ''' </summary>
    Public Const XML_INTERFACE_OPTION_BOTH As String = "B"
    ''' <summary>
    ''' "S" is distinct from "B". The same letter B is also used by TRX_RTN_TYPE_COND_MSG_OR_AUDIT.
    ''' </summary>
    Public Const XML_INTERFACE_OPTION_SERIAL As String = "S"
#End Region

#Region " Transaction Processing Messages "

    ''' <summary>
    ''' Messages in this region are plain text. A few share the same text with another constant, so
    ''' a caller comparing message text cannot tell those constants apart.
    ''' </summary>
    Public Const THIS_ITEM_NO_BOM As String = "This item has no bill of material"
    ''' <summary>
    ''' This message is plain text with no placeholder, so it does not name the layout that is
    ''' already on file.
    ''' </summary>
    Public Const THIS_LAYOUT_ALREADY_ON_FILE As String = "The layout is already on file"
    ''' <summary>
    ''' The message rejects only negative values. Zero itself passes the rule the text states.
    ''' </summary>
    Public Const VALUE_CANNOT_BE_LESS_THAN_ZERO As String = "Value can't be less than zero"
    ''' <summary>
    ''' The text names two required values in a single message, so it does not say which one was
    ''' missing.
    ''' </summary>
    Public Const REQUIRE_COMPANY_CUST As String = "Must provide company name and customer"
    ''' <summary>
    ''' The message lists three required values together, and a caller cannot tell from it which of
    ''' them was absent.
    ''' </summary>
    Public Const REQUIRE_CUST_ALT_ADR_CARR As String = "Must provide customer, alt address code and carrier code"
    ''' <summary>
    ''' This message names no order number. The caller must supply the number if it needs to be
    ''' shown.
    ''' </summary>
    Public Const ORDER_ALREADY_ON_FILE As String = "This order is already on file, can not use."

    ''' <summary>
    ''' This message and the next share the ending "was provided for this transaction" and differ
    ''' only in what was missing.
    ''' </summary>
    Public Const PO_NO_ITEM_NUMBER As String = "No item number was provided for this transaction"
    ''' <summary>
    ''' This value pairs with PO_NO_ITEM_NUMBER. Both report a blank input, not a failed lookup.
    ''' </summary>
    Public Const PO_NO_LOC As String = "No location was provided for this transaction"
    ''' <summary>
    ''' This is a lookup failure on order and line together, unlike the two blank-input messages
    ''' above it.
    ''' </summary>
    Public Const PO_LINE_NOT_FOUND As String = "Purchase Order/Line not found"

    ''' <summary>
    ''' The seven CLOSE_SF_WARNING texts are all distinct, so a caller can tell which condition was
    ''' found by comparing the text.
    ''' </summary>
    Public Const CLOSE_SF_WARNING_COMP_LESS_ORDER As String = "Complete qty less then order qty."
    ''' <summary>
    ''' Each warning ends with a period, unlike most messages in this region.
    ''' </summary>
    Public Const CLOSE_SF_WARNING_OP_NOT_COMPLETE As String = "Operations are not complete."
    ''' <summary>
    ''' This value differs from CLOSE_SF_WARNING_OP_COST_ZERO only by the word "setup".
    ''' </summary>
    Public Const CLOSE_SF_WARNING_SETUP_COST_ZERO As String = "Operation setup costs are zero."
    ''' <summary>
    ''' This value is worded like the setup-cost warning but without the word "setup".
    ''' </summary>
    Public Const CLOSE_SF_WARNING_OP_COST_ZERO As String = "Operation costs are zero."
    ''' <summary>
    ''' The message speaks of any remaining material quantity that is not zero, positive or
    ''' negative.
    ''' </summary>
    Public Const CLOSE_SF_WARNING_MAT_QTY_REMAIN_NOT_ZERO As String = "Material remaining qty is not zero."
    ''' <summary>
    ''' This value and the next share the words "Outside process" and differ in what is incomplete
    ''' or zero.
    ''' </summary>
    Public Const CLOSE_SF_WARNING_OUTSIDE_NOT_COMPLETE As String = "Outside processes are not complete."
    ''' <summary>
    ''' This value is the outside-process counterpart of CLOSE_SF_WARNING_OP_COST_ZERO.
    ''' </summary>
    Public Const CLOSE_SF_WARNING_OUTSIDE_COST_ZERO As String = "Outside process costs are zero."

    ''' <summary>
    ''' The message states that close is not allowed, unlike the warnings above, which only describe
    ''' a condition.
    ''' </summary>
    Public Const CLOSE_SF_STOP_TRX_NOT_POSTED As String = "Transactions are not posted. close not allowed"
    ''' <summary>
    ''' Released, Started and Ended are written into the text. A change to the accepted statuses
    ''' needs this text changed as well.
    ''' </summary>
    Public Const CLOSE_SF_STOP_INVALID_STATUS As String = "Order status does not allow closure. Must be Released, Started or Ended."

    ''' <summary>
    ''' The text names a required order of calls: the shop order header must be read before closing.
    ''' </summary>
    Public Const MUST_READ_SHOPORDER_HEADER As String = "You must read the Shop order header record before closing"

    ''' <summary>
    ''' This value words the same either-or rule as TAX_CODE_SCHEDULE_REQUIRED, but in different
    ''' text.
    ''' </summary>
    Public Const MUST_ENTER_TAX_CD_OR_SCHD As String = "Must enter tax schedule or tax code"
    ''' <summary>
    ''' This value and INVALID_TAX_CODE differ only in their last word.
    ''' </summary>
    Public Const INVALID_TAX_SCHEDULE As String = "Invalid tax schedule"
    ''' <summary>
    ''' This is a separate text from INVALID_TAX_SCHEDULE, so a caller can tell which of the two
    ''' failed.
    ''' </summary>
    Public Const INVALID_TAX_CODE As String = "Invalid tax code"

    ''' <summary>
    ''' The message says "Package value" and does not name the value that was rejected.
    ''' </summary>
    Public Const INVALID_PACKAGE_CODE As String = "Invalid Package value"
    ''' <summary>
    ''' The text accepts either serial or lot, so an item that is one of the two passes the rule it
    ''' states.
    ''' </summary>
    Public Const MUST_BE_SERIAL_OR_LOT As String = "Must be a serial or lot item"

    ''' <summary>
    ''' The text names a required order: an item must be selected before the method runs.
    ''' </summary>
    Public Const MUST_READ_ITEM As String = "You must select an item before running this method"
    ''' <summary>
    ''' This value reports a missing serial or lot record, unlike MUST_BE_SERIAL_OR_LOT, which
    ''' concerns the item type.
    ''' </summary>
    Public Const SERIAL_LOT_NOT_FOUND As String = "Serial Lot number not on file"
    ''' <summary>
    ''' The text sets a deletion order: every line item must go before the header.
    ''' </summary>
    Public Const MUST_DELETE_LINES_BEFORE_HEADER As String = "You must delete all line items before deleting header"

    ''' <summary>
    ''' The five MUST_READ_HEADER texts each name a different action, so the message shows which
    ''' call was made before the header read.
    ''' </summary>
    Public Const MUST_READ_HEADER_BEFORE_DELETE As String = "You must read the order header record before deleting"
    ''' <summary>
    ''' This value differs from the delete version above only in its last word.
    ''' </summary>
    Public Const MUST_READ_HEADER_BEFORE_UPDATE As String = "You must read the order header record before updating"
    ''' <summary>
    ''' The text is worded for changing a line, not for changing the header itself.
    ''' </summary>
    Public Const MUST_READ_HEADER As String = "You must read the order header record before changing line"
    ''' <summary>
    ''' This message requires both the header and the line, unlike its neighbours, which name only
    ''' the header.
    ''' </summary>
    Public Const MUST_READ_HEADER_LINE As String = "You must read the header and line record"
    ''' <summary>
    ''' The text is the status-change case of the read-header-first rule.
    ''' </summary>
    Public Const MUST_READ_HEADER_BEFORE_STATUS_CHANGE As String = "You must read the order header record before changing status"

    ''' <summary>
    ''' This message and the next are opposite states. Together they reject putting a held order on
    ''' hold and releasing an order that is not held.
    ''' </summary>
    Public Const ORDER_ALREADY_ON_HOLD As String = "Order already on hold"
    ''' <summary>
    ''' This value is the counterpart of ORDER_ALREADY_ON_HOLD.
    ''' </summary>
    Public Const ORDER_IS_NOT_ON_HOLD As String = "Order is not on hold"

    ''' <summary>
    ''' The single letter O is written into the text as the only accepted order type.
    ''' </summary>
    Public Const MUST_BE_O_TYPE As String = "Must be an O type order for this process"
    ''' <summary>
    ''' The text names a mode, Confirm Ship, that the process requires.
    ''' </summary>
    Public Const MUST_BE_CONFIRM_SHIP As String = "Must be in Confirm Ship mode for this process"
    ''' <summary>
    ''' This message limits the method to orders that already exist.
    ''' </summary>
    Public Const ONLY_USED_EXISTING_ORDERS As String = "This method can only be used on existing orders, please see component object"

    ''' <summary>
    ''' The text sets an order of calls: the shipment is read before it is updated.
    ''' </summary>
    Public Const MUST_READ_SHIPMENT_BEFORE_UPDATE As String = "You must read the Shipment record before updating"

    ''' <summary>
    ''' The read-before-update rule applies here to the RMA detail record.
    ''' </summary>
    Public Const MUST_READ_RMA_DETAIL_BEFORE_UPDATE As String = "You must read the RMA detail record before updating"

    ''' <summary>
    ''' This message and the next reject a bin quantity above or below the production quantity, so
    ''' only an exact match passes. For example, a transaction of 10 rejects a bin quantity of 12
    ''' with this text and 8 with the next.
    ''' </summary>
    Public Const REVERSE_BIN_QTY_GREATER As String = "Bin quantity to reverse is greater than production transaction quantity"
    ''' <summary>
    ''' This value is the "less" half of the exact-match rule for bin quantities.
    ''' </summary>
    Public Const REVERSE_BIN_QTY_LESS As String = "Bin quantity to reverse is less than production transaction quantity"
    ''' <summary>
    ''' The same exact-match rule as for bins applies here to serial and lot quantities.
    ''' </summary>
    Public Const REVERSE_SL_QTY_GREATER As String = "Serial/Lot quantity to reverse is greater than production transaction quantity"
    ''' <summary>
    ''' This value is the "less" half of the serial and lot exact-match rule.
    ''' </summary>
    Public Const REVERSE_SL_QTY_LESS As String = "Serial/Lot quantity to reverse is less than production transaction quantity"

    ''' <summary>
    ''' The statuses 4, 6 and 7 are written into the text. If the accepted statuses change, this
    ''' text does not follow.
    ''' </summary>
    Public Const HEADER_STATUS_NOT_PICKED As String = "Header status is not 4 (Picked), 6 (Packed), or 7 (Shipped)"

    ''' <summary>
    ''' This message accepts only type O. The line below accepts O, Q and C, so the two texts name
    ''' different sets.
    ''' </summary>
    Public Const ONLY_ORDER_TYPE_CAN_BE_CHANGED As String = "Only an O type order can be changed"
    ''' <summary>
    ''' The three accepted types are written into the text as O, Q and C.
    ''' </summary>
    Public Const ONLY_ORDER_QUOTE_TYPE_CAN_BE_CHANGED As String = "Only O, Q, and C type orders can be changed"
    ''' <summary>
    ''' This is the delete version of the rule. The text names type O only.
    ''' </summary>
    Public Const ONLY_ORDER_TYPE_CAN_BE_DELETED As String = "Only an O type order can be deleted"

    ''' <summary>
    ''' The accepted statuses 1, 4 and 6 are written into the text.
    ''' </summary>
    Public Const INVALID_HEADER_STATUS As String = "Invalid header status for this process. Must be 1, 4, or 6"

    ''' <summary>
    ''' This message and the next differ in the kind of order named, Shop or Production. Both block
    ''' deleting the OE line.
    ''' </summary>
    Public Const SHOP_ORDER_EXISTS_OE_ORDER_NO_DELETE As String = "Released Shop order exists, OE line item can not be deleted"
    ''' <summary>
    ''' This value is the Production order counterpart of SHOP_ORDER_EXISTS_OE_ORDER_NO_DELETE.
    ''' </summary>
    Public Const POP_ORDER_EXISTS_OE_ORDER_NO_DELETE As String = "Released Production order exists, OE line item can not be deleted"

    ''' <summary>
    ''' This value and the next differ only in which location was missing, the inspection location
    ''' or the MRB location.
    ''' </summary>
    Public Const ITEM_REQUIRES_INSPECTION_NO_INSPECT_LOC As String = "Inspection Required, no inspection loc found"
    ''' <summary>
    ''' This is the MRB counterpart of the missing-inspection-location message.
    ''' </summary>
    Public Const ITEM_REQUIRES_INSPECTION_NO_MRB_LOC As String = "Inspection Required, no MRB loc found"

    ''' <summary>
    ''' This value words the same rule as MUST_PASS_EMP_OR_CREW_WITH_LBR, but in different text,
    ''' word order and case, so the two do not compare equal.
    ''' </summary>
    Public Const MUST_PASS_CREW_EMP_WITH_HRS As String = "Must include a Crew or Employee with labor hours"

    ''' <summary>
    ''' The message does not name the job code that failed.
    ''' </summary>
    Public Const INVALID_JOB_CODE As String = "Invalid job code"

    ''' <summary>
    ''' The message allows exactly one target bin in a staging transaction.
    ''' </summary>
    Public Const ONLY_1_BIN_WITH_STAGING As String = "Only 1 Target Bin Allowed Staging Transaction"
    ''' <summary>
    ''' A staging transaction needs both an order number and a line number, according to this text.
    ''' </summary>
    Public Const STAGING_NEEDS_ORDER_LINE As String = "Must Provide Order No and Line No with Staging Trx"

    ''' <summary>
    ''' This value and the next report a blank parent or component item number. They are not lookup
    ''' failures.
    ''' </summary>
    Public Const PARENT_ITEM_NOT_PROVIDED As String = "A parent item number was not provided"
    ''' <summary>
    ''' This is the component counterpart of PARENT_ITEM_NOT_PROVIDED.
    ''' </summary>
    Public Const COMPONENT_ITEM_NOT_PROVIDED As String = "A component item number was not provided"
    ''' <summary>
    ''' The text names only zero as invalid. It says nothing about negative quantities.
    ''' </summary>
    Public Const QTY_PER_INVALID As String = "Qty per number can not be 0"
    ''' <summary>
    ''' The message covers an item placed under itself as a component.
    ''' </summary>
    Public Const COMPONENT_IS_PARENT As String = "Item Would Become a Component Of Itself"
    ''' <summary>
    ''' 9999 is written into the text. INTRANSIT_RECEIVE_SEQ_NO also uses 9999, the highest value
    ''' this rule allows.
    ''' </summary>
    Public Const SEQ_NO_EXCEED_MAX As String = "Seq number can not exceed 9999"
    ''' <summary>
    ''' This value and the next bar kits and features on the component and parent sides
    ''' respectively.
    ''' </summary>
    Public Const COMPONENT_KIT_FEATURE_NOT_ALLOWED As String = "Component Can Not Be a Kit or Feature"
    ''' <summary>
    ''' This is the parent-side counterpart of COMPONENT_KIT_FEATURE_NOT_ALLOWED.
    ''' </summary>
    Public Const PARENT_KIT_FEATURE_NOT_ALLOWED As String = "Parent Can Not Be a Kit or Feature"

    ''' <summary>
    ''' The accepted letters A, F and O are written into the text, each marked by parentheses.
    ''' </summary>
    Public Const INVALID_ACTIVITY_FLAG As String = "Invalid actvity flag, must be (A)ctve, (F)orecast or (O)bsolete"
    ''' <summary>
    ''' The message does not list the valid line types.
    ''' </summary>
    Public Const INVALID_LINE_TYPE As String = "Invalid line type"
    ''' <summary>
    ''' This message and the next two each report a blank required field, one field per message.
    ''' </summary>
    Public Const MATERIAL_COST_TYPE_BLANK As String = "Material cost type can not be blank"
    ''' <summary>
    ''' The blank-field messages end in "can not be blank", the same pattern as
    ''' MATERIAL_COST_TYPE_BLANK.
    ''' </summary>
    Public Const PRODUCT_CAT_BLANK As String = "Product category can not be blank"
    ''' <summary>
    ''' LOC_BLANK, LOC_ERROR_BLANK and LOCATION_BLANK are three different texts for a blank
    ''' location. Text matching must pick the one that was raised.
    ''' </summary>
    Public Const LOC_BLANK As String = "Loc value can not be blank"

    ''' <summary>
    ''' The value equals the constant's own name, so logged text shows the name directly. It reads
    ''' as a flag, not as a message.
    ''' </summary>
    Public Const DO_NOT_INCREMENT As String = "DO_NOT_INCREMENT"

    ''' <summary>
    ''' This message and NO_ITEM_NO both report a blank item number, but in different text and case.
    ''' </summary>
    Public Const ITEM_ERROR_BLANK As String = "Item Number Can Not Be Blank"
    ''' <summary>
    ''' The limits here (30) and in LOC_ERROR_LARGE (3) are literal text. They do not follow a
    ''' change in field size.
    ''' </summary>
    Public Const ITEM_ERROR_LARGE As String = "Item Number Is Larger Than 30 Characters"
    ''' <summary>
    ''' The message concerns one location and one item together, not either on its own.
    ''' </summary>
    Public Const ITEM_NOT_STOCK_LOC As String = "Item Not Stocked At This Location"
    ''' <summary>
    ''' The message reports a missing allocation record for OE.
    ''' </summary>
    Public Const OE_ALLOC_REC_NOT_FOUND As String = "OE Allocation Record Not Found"
    ''' <summary>
    ''' This value and CUSTOMER_NUMBER_EXISTS have the same form, each for its own kind of record.
    ''' </summary>
    Public Const ITEM_ALREADY_EXISTS As String = "Item Number already exists"
    ''' <summary>
    ''' This value, INVALID_LOCATION, and LOCATION_NOT_VALID say much the same in different text, so
    ''' they do not compare equal.
    ''' </summary>
    Public Const INVALID_LOCATION As String = "Location does not exist"
    ''' <summary>
    ''' This message and the next two report a code that was not found, one message per lookup
    ''' table.
    ''' </summary>
    Public Const INVALID_PROD_CAT As String = "Product Category does not exist"
    ''' <summary>
    ''' Like INVALID_PROD_CAT, this is a lookup failure, unlike the blank-field
    ''' MATERIAL_COST_TYPE_BLANK.
    ''' </summary>
    Public Const INVALID_MAT_CST_TYPE As String = "Material Cost Type does not exist"
    ''' <summary>
    ''' The message names the Buyer Planner lookup. NO_BUYER_PLANNER covers a missing value instead.
    ''' </summary>
    Public Const INVALID_BUYER As String = "Buyer Planner does not exist"
    ''' <summary>
    ''' This is the item counterpart of CUSTOMER_NOT_ADDED.
    ''' </summary>
    Public Const ITEM_NOT_ADDED As String = "New Item was not added"
    ''' <summary>
    ''' The message refers to the location's setting, not to the item's.
    ''' </summary>
    Public Const LOCATION_NOT_BIN As String = "Location does not allow multiple bins"
    ''' <summary>
    ''' The text ties the rule to existing quantities. The flag is blocked only where quantities
    ''' exist.
    ''' </summary>
    Public Const SER_LOT_FLAG_CAN_NOT_BE_CHANGED As String = "Quantities exist, Serial/Lot flag can not be changed."

    ''' <summary>
    ''' The message names the OE Pull record as the one that failed to update.
    ''' </summary>
    Public Const OE_RECORD_DID_NOT_UPDATE As String = "OE Pull Record did not Update"

    ''' <summary>
    ''' This message and the next both concern POP orders, one for not found and one for not
    ''' changeable.
    ''' </summary>
    Public Const POP_ORDER_RECORD_NOT_FOUND As String = "POP Order Record not Found"
    ''' <summary>
    ''' This value differs from SHOP_ORDER_CAN_NOT_BE_CHANGED in both the order type and the
    ''' wording.
    ''' </summary>
    Public Const POP_ORDER_CAN_NOT_BE_CHANGED As String = "POP Order Can't be changed"
    ''' <summary>
    ''' The message bars phantom items from being added.
    ''' </summary>
    Public Const CAN_NOT_ADD_PHANTOM As String = "Can not add a Phantom Item"
    ''' <summary>
    ''' W and N are written into the text as the current and required WIP flag values.
    ''' </summary>
    Public Const WIP_FG_SET_TO_W As String = "WIP flag is set to W for this order.  Must be N for Fenbenex production."
    ''' <summary>
    ''' The text limits quantity changes to an unreleased manufacturing order.
    ''' </summary>
    Public Const CAN_NOT_CHANGE_QTY_MFG_ORDER_RELEASED As String = "Order qty can not be changed, mfg order is no longer unreleased"
    ''' <summary>
    ''' This message and the next two report which quantity level would drop below zero: serial/lot,
    ''' bin or location.
    ''' </summary>
    Public Const SERIAL_LOT_WOULD_GO_NEGATIVE As String = "Serial Lot Would Go Negative"
    ''' <summary>
    ''' This is the bin level of the would-go-negative checks.
    ''' </summary>
    Public Const BINS_WOULD_GO_NEGATIVE As String = "Bins Would Go Negative"
    ''' <summary>
    ''' This is the location level of the same checks.
    ''' </summary>
    Public Const LOC_WOULD_GO_NEGATIVE As String = "Loc Quantity Would Go Negative"

    ''' <summary>
    ''' The six NOT_LICENSED texts each name one module, so the message shows which licence was
    ''' missing.
    ''' </summary>
    Public Const NOT_LICENSED_SL As String = "Not Licensed for Serial/Lot trx"
    ''' <summary>
    ''' This value differs from NOT_LICENSED_SL only in the module named.
    ''' </summary>
    Public Const NOT_LICENSED_BIN As String = "Not Licensed for Bin trx"
    ''' <summary>
    ''' This is the POP module licence message.
    ''' </summary>
    Public Const NOT_LICENSED_POP As String = "Not Licensed for POP trx"
    ''' <summary>
    ''' This is the Shopfloor module licence message.
    ''' </summary>
    Public Const NOT_LICENSED_SFC As String = "Not Licensed for Shopfloor trx"
    ''' <summary>
    ''' This is the Distribution module licence message.
    ''' </summary>
    Public Const NOT_LICENSED_DIST As String = "Not Licensed for Distribution trx"
    ''' <summary>
    ''' This is the Order Entry module licence message.
    ''' </summary>
    Public Const NOT_LICENSED_OE As String = "Not Licensed for Order Entry trx"

    ''' <summary>
    ''' This value and POP_ORDER_CAN_NOT_BE_CHANGED do not share wording, so a text match on one
    ''' misses the other.
    ''' </summary>
    Public Const SHOP_ORDER_CAN_NOT_BE_CHANGED As String = "Shop Order Can't changed"
    ''' <summary>
    ''' The message reports that the shop order has not been allocated.
    ''' </summary>
    Public Const SHOPORDER_NOT_ALLOCATED As String = "Shop Order has not been allocated"
    ''' <summary>
    ''' This message and the next describe component issue methods: manual issue here and backflush
    ''' below.
    ''' </summary>
    Public Const SHOPORDER_HAS_MANUAL As String = "Shop Order has manual issued components"
    ''' <summary>
    ''' This is the backflush counterpart of SHOPORDER_HAS_MANUAL.
    ''' </summary>
    Public Const SHOPORDER_HAS_BACKFLUSH As String = "Shop Order has backflush components"

    ''' <summary>
    ''' This is a not-found message for the detail level. SHOP_ORDER_RECORD_NOT_FOUND covers the
    ''' header.
    ''' </summary>
    Public Const SHOP_ORDER_DETAIL_NOT_FOUND As String = "Shop Order Detail Record not Found"
    ''' <summary>
    ''' The message rejects a WIP issue of an item that is set to backflush.
    ''' </summary>
    Public Const CAN_NOT_WIP_ISSUE_BACKFLUSH_ITEM As String = "Can not WIP Issue a Backflush Item"

    ''' <summary>
    ''' The message reports that the item was not found during an allocation reduction.
    ''' </summary>
    Public Const ALLOCATION_REDUCTION_FAILED As String = "Allocation Reduction failed to find item"

    ''' <summary>
    ''' This is the header-level not-found message, worded differently from CAN_NOT_FIND_SHOP_ORDER.
    ''' </summary>
    Public Const SHOP_ORDER_RECORD_NOT_FOUND As String = "Shop Order Record not Found"
    ''' <summary>
    ''' The message does not name the operation number that was rejected.
    ''' </summary>
    Public Const INVALID_OPERATION_NO As String = "Invalid Operation Number"
    ''' <summary>
    ''' This reports a blank value, unlike SHOP_ORDER_RECORD_NOT_FOUND, which reports a failed
    ''' lookup.
    ''' </summary>
    Public Const ORDER_NUMBER_IS_BLANK As String = "Order Number is Blank"

    ''' <summary>
    ''' This message and MUST_PASS_EMP_OR_CREW_WITH_LBR together allow exactly one of employee or
    ''' crew when labor hours are given.
    ''' </summary>
    Public Const CAN_NOT_PASS_EMP_AND_CREW As String = "Can not pass an Employee and Crew No."
    ''' <summary>
    ''' This is the "at least one" half of the employee-or-crew rule.
    ''' </summary>
    Public Const MUST_PASS_EMP_OR_CREW_WITH_LBR As String = "Must Include Employee or Crew with Labor Hours"
    ''' <summary>
    ''' A crew and a labor grade may not be passed together, according to this text.
    ''' </summary>
    Public Const CAN_NOT_PASS_CREW_AND_LBR_GRADE As String = "Can not pass a Crew and Labor Grade"

    ''' <summary>
    ''' This message and the next require machine number and machine hours to be given together or
    ''' not at all.
    ''' </summary>
    Public Const MUST_INCLUDE_MACH_NO_WITH_HRS As String = "Must Include Machine No. with Machine Hours"
    ''' <summary>
    ''' This is the reverse half of the machine-number and hours pairing.
    ''' </summary>
    Public Const MUST_INCLUDE_MACH_HRS_WITH_NO As String = "Must Include Machine Hours with Machine No."

    ''' <summary>
    ''' This message and the next require scrap quantity and scrap reason code together. Either one
    ''' alone is rejected.
    ''' </summary>
    Public Const MUST_PROVIDE_SCRAP_REASON_CODE As String = "Must Provide Scrap Reason Code with Scrap Qty"
    ''' <summary>
    ''' This is the reverse half of the scrap pairing.
    ''' </summary>
    Public Const MUST_PROVIDE_SCRAP_QTY As String = "Must Provide Scrap Qty with Scrap Reason Code"
    ''' <summary>
    ''' The message reports a code that was given but not found, after the pairing rule has passed.
    ''' </summary>
    Public Const SCRAP_REASON_CODE_NOT_ON_FILE As String = "Scrap Reason Code not on File"

    ''' <summary>
    ''' This message and the next apply the same both-or-neither rule to reject quantity and reject
    ''' reason code.
    ''' </summary>
    Public Const MUST_PROVIDE_REJECT_REASON_CODE As String = "Must Provide Reject Reason Code with Reject Qty"
    ''' <summary>
    ''' This is the reverse half of the reject pairing.
    ''' </summary>
    Public Const MUST_PROVIDE_REJECT_QTY As String = "Must Provide Reject Qty with Reject Reason Code"
    ''' <summary>
    ''' This is the lookup failure for the reject code, the counterpart of
    ''' SCRAP_REASON_CODE_NOT_ON_FILE.
    ''' </summary>
    Public Const REJECT_REASON_CODE_NOT_ON_FILE As String = "Reject Reason Code not on File"

    ''' <summary>
    ''' A reject quantity needs both a reject item and a location, according to this text.
    ''' </summary>
    Public Const MUST_PROVIDE_ITEM_LOC_WITH_REJECT_QTY As String = "Must Provide Reject Item and Location with Reject Qty"

    ''' <summary>
    ''' The message reports a missing RMA record. RMA_NUMBER_IS_BLANK covers a blank number.
    ''' </summary>
    Public Const RMA_RECORD_NOT_FOUND As String = "RMA record not found"

    ''' <summary>
    ''' The text names C as the only RMA action it supports.
    ''' </summary>
    Public Const RMA_ONLY_ACTION_C As String = "Only RMA action settings of C for credit memo is supported at this time"
    ''' <summary>
    ''' The text ends in a comma, so it reads as unfinished unless the caller appends more text.
    ''' </summary>
    Public Const RMA_ORDER_CREATE_MUST As String = "Fenbenex RMA object only supports credit memo creation at RMA creation time. Credit Memo has not been created,"
    ''' <summary>
    ''' Same text as RMA_ORDER_CREATE_MUST, trailing comma included, so the two are identical to
    ''' anyone reading the message.
    ''' </summary>
    Public Const RMA_NO_ORDER_CREATE As String = "Fenbenex RMA object only supports credit memo creation at RMA creation time. Credit Memo has not been created,"
    ''' <summary>
    ''' The message blocks a receipt against a closed RMA.
    ''' </summary>
    Public Const RMA_CLOSED As String = "This RMA has been closed, receipt not allowed"
    ''' <summary>
    ''' The message rejects only a received quantity above the authorized quantity. An equal
    ''' quantity passes the rule.
    ''' </summary>
    Public Const RMQ_QTY_GREATER As String = "The quantity received is greater than the authorized quantity"
    ''' <summary>
    ''' The five messages from here report a blank header code or value, one per field.
    ''' </summary>
    Public Const FOB_CD_BLANK As String = "FOB Code is blank"
    ''' <summary>
    ''' This is the ship-to member of the blank-code group.
    ''' </summary>
    Public Const SHIP_TO_CD_BLANK As String = "Ship To Code is blank"
    ''' <summary>
    ''' This is the terms member of the blank-code group.
    ''' </summary>
    Public Const TERMS_CD_BLANK As String = "Terms Code is blank"
    ''' <summary>
    ''' This message covers a missing Buyer/Planner value, unlike INVALID_BUYER, which reports a
    ''' failed lookup.
    ''' </summary>
    Public Const NO_BUYER_PLANNER As String = "No Buyer/Planner value"
    ''' <summary>
    ''' This message reports a blank vendor number. VENDOR_NO_NOT_FOUND covers a failed lookup.
    ''' </summary>
    Public Const VENDOR_NO_BLANK As String = "Vendor Number is blank"
    ''' <summary>
    ''' The accepted letters O and S are written into the text.
    ''' </summary>
    Public Const OE_EXCHANGE_RATE_FLAG_NOT_SUPPORTED As String = "Your setting for the OE Exchange Rate is not supported, must be (O)rder date or (S)ystem date"
    ''' <summary>
    ''' The message reports an item that is not part of the production order.
    ''' </summary>
    Public Const ITEM_NOT_ON_POP As String = "This Item is not part of the Production Order"

    ''' <summary>
    ''' This message is written in title case, unlike LOC_BLANK and LOCATION_BLANK.
    ''' </summary>
    Public Const LOC_ERROR_BLANK As String = "Location Can Not Be Blank"
    ''' <summary>
    ''' The limit of three characters is written into the text. A four-character value such as ABCD
    ''' is over that limit.
    ''' </summary>
    Public Const LOC_ERROR_LARGE As String = "Location Is Larger Than 3 Characters"

    ''' <summary>
    ''' CAN_NOT_READ_OE_CONTROL_FILE holds this same text, so a text comparison cannot tell the two
    ''' apart.
    ''' </summary>
    Public Const CAN_NOT_READ_CONTROL_FILE As String = "Can Not Read Control File"
    ''' <summary>
    ''' This message names the PO line file, which sets it apart from the control file messages.
    ''' </summary>
    Public Const CAN_NOT_READ_PO_LINE_FILE As String = "Can Not Read PO Line File"
    ''' <summary>
    ''' This value and the next use "Can Not Find" for a missing record, unlike the "Can Not Read"
    ''' messages above.
    ''' </summary>
    Public Const CAN_NOT_FIND_PO_RECORD As String = "Can Not Find PO record"
    ''' <summary>
    ''' This value is distinct from SHOP_ORDER_RECORD_NOT_FOUND, so a text match on one misses the
    ''' other.
    ''' </summary>
    Public Const CAN_NOT_FIND_SHOP_ORDER As String = "Can Not Find Shop Order"

    ''' <summary>
    ''' Same text as CAN_NOT_READ_CONTROL_FILE. The "OE" in the name does not appear in the message.
    ''' </summary>
    Public Const CAN_NOT_READ_OE_CONTROL_FILE As String = "Can Not Read Control File"
    ''' <summary>
    ''' The message names the Comp file.
    ''' </summary>
    Public Const CAN_NOT_READ_COMP_FILE As String = "Can Not Read Comp File"
    ''' <summary>
    ''' The message reports a customer order that was not found.
    ''' </summary>
    Public Const CAN_NOT_FIND_CUST_ORDER As String = "Can Not Find Customer Order"

    ''' <summary>
    ''' The text says that the transaction cost must equal the item cost for this transaction type.
    ''' </summary>
    Public Const TRX_COST_DIFF_USING_STD_AVG As String = "Trx Cost can't Be Different From Item cost for this Trx Type"
    ''' <summary>
    ''' The message reports a record lock held by another user.
    ''' </summary>
    Public Const RECORD_LOCKED As String = "Record is locked by another user"


    ''' <summary>
    ''' This value differs from ORDER_ALREADY_ON_HOLD in wording, so the two do not compare equal.
    ''' </summary>
    Public Const ORDER_ON_HOLD As String = "Order on Hold"
    ''' <summary>
    ''' The message reports a customer that was not found. CUSTOMER_NO_BLANK covers a blank number.
    ''' </summary>
    Public Const CUSTOMER_NOT_FOUND As String = "Customer not found"
    ''' <summary>
    ''' The text limits this transaction to the OE Billing Update setting.
    ''' </summary>
    Public Const THIS_TRX_FOR_BILLING_UPDATE As String = "This Trx is for OE setting Billing Update only"
    ''' <summary>
    ''' This message and ITEM_SELECTED_BILLING_TRX_STOPPED both concern lines selected for billing,
    ''' in different text.
    ''' </summary>
    Public Const LINE_ALREADY_SELECTED As String = "This line already selected for billing"
    ''' <summary>
    ''' The message reports a closed order.
    ''' </summary>
    Public Const ORDER_CLOSED As String = "Order is Closed"
    ''' <summary>
    ''' The text requires a user name whenever an order is locked.
    ''' </summary>
    Public Const MUST_PROVIDE_USER_WITH_LOCK As String = "Must provide a User Name when locking order."
    ''' <summary>
    ''' This message and the next separate a failed lock check from a failed lock write.
    ''' </summary>
    Public Const ERROR_CHECKING_LOCK As String = "Error checking for order number lock"
    ''' <summary>
    ''' The text names the maclock table as the insert target.
    ''' </summary>
    Public Const ERROR_WRITING_LOCK_REC As String = "Error inserting maclock record"

    ''' <summary>
    ''' The message does not say which order status was found.
    ''' </summary>
    Public Const INVALID_ORDER_HEADER_STATUS_TRX As String = "Invalid order status for this transaction"
    ''' <summary>
    ''' The message reports a blank audit action.
    ''' </summary>
    Public Const AUDIT_ACTION_BLANK As String = "Audit Action can not be blank"
    ''' <summary>
    ''' This message and the next bar an order number and a line number on IM transactions.
    ''' </summary>
    Public Const CAN_NOT_PASS_ORDER_ON_IM_TRX As String = "Can not pass order number on IM Trx"
    ''' <summary>
    ''' This is the line-number half of the IM restriction.
    ''' </summary>
    Public Const CAN_NOT_PASS_LINE_ON_IM_TRX As String = "Can not pass line number on IM Trx"
    ''' <summary>
    ''' The text ties the valid transaction types to the transaction source.
    ''' </summary>
    Public Const INVALID_TRX_TYPE As String = "Invalid trx type for the trx source"
    ''' <summary>
    ''' The message reports an item defined as nonstocked, the reverse case of
    ''' ITEM_IS_STOCKED_CAN_NOT_BE_NONSTOCKED.
    ''' </summary>
    Public Const ITEM_NONSTOCKED As String = "Item is defined as nonstocked."
    ''' <summary>
    ''' This is a lookup failure. INVALID_JOB_CODE is a separate text.
    ''' </summary>
    Public Const JOB_NUMBER_NOT_FOUND As String = "Job number not on file"

    ''' <summary>
    ''' This message and the next name the missing DataTable inside the View DataSet, Toolbar or
    ''' TrxProperties.
    ''' </summary>
    Public Const VIEWDATASET_NO_TOOLBAR As String = "The View DataSet does not contain a Toolbar datatable"
    ''' <summary>
    ''' This is the TrxProperties counterpart of VIEWDATASET_NO_TOOLBAR.
    ''' </summary>
    Public Const VIEWDATASET_NO_TRXPROP As String = "The View DataSet does not contain a TrxProperties datatable"

    ''' <summary>
    ''' The message reports a transaction that is not a Fenbenex transaction.
    ''' </summary>
    Public Const NOT_A_FENBENEX_TRX As String = "This is not a Fenbenex Transaction"
    ''' <summary>
    ''' The message reports a failure to create the transaction object.
    ''' </summary>
    Public Const FAILED_OBJECT_CREATE As String = "Failed to create instance of transaction object"
    ''' <summary>
    ''' This message and the next share their opening. The second adds that no host name was
    ''' defined.
    ''' </summary>
    Public Const FAILED_ASSIGN_HOST_TO_SHIP As String = "Failed assigning form Host name to shipping object"
    ''' <summary>
    ''' The added clause is the only difference from FAILED_ASSIGN_HOST_TO_SHIP.
    ''' </summary>
    Public Const NO_HOST_FORM As String = "Failed assigning form Host name to shipping object, no host name defined"

    ''' <summary>
    ''' The text names a precondition: the caller must already hold an open SQL transaction.
    ''' </summary>
    Public Const SQL_TRX_REQUIRED As String = "This transaction requires an open SQL Transaction"

    ''' <summary>
    ''' The message reports an invalid cost type flag.
    ''' </summary>
    Public Const INVALID_COST_TYPE_FLAG As String = "Invalid Cost Type Flag"
    ''' <summary>
    ''' This is a general not-found message with no record type named.
    ''' </summary>
    Public Const RECORD_NOT_FOUND As String = "Record Not Found"

    ''' <summary>
    ''' The count 1000 is literal text in all five of these messages. A retry limit set elsewhere
    ''' does not change what they say.
    ''' </summary>
    Public Const TOO_MANY_TRIES_NEXT_ORD_NO As String = "1000 Attempts to get next available Order Number have failed.  Please review setting in OE control file"
    ''' <summary>
    ''' The Tag Number message also names the IM Tag History, so it is longer than the other four.
    ''' </summary>
    Public Const TOO_MANY_TRIES_NEXT_TAG_NO As String = "1000 Attempts to get next available Tag Number have failed.  Please review the IM Tag History and the Next Count Tag No setting in the IM control file"
    ''' <summary>
    ''' The text names the AR control file as the setting to review.
    ''' </summary>
    Public Const TOO_MANY_TRIES_NEXT_INV_NO As String = "1000 Attempts to get next available Invoice Number have failed.  Please review setting in AR control file"
    ''' <summary>
    ''' The text names the Shop Order control file.
    ''' </summary>
    Public Const TOO_MANY_TRIES_NEXT_SHOP_NO As String = "1000 Attempts to get next available Shop Order Number have failed.  Please review setting in Shop Order control file"
    ''' <summary>
    ''' The text names the AP control file.
    ''' </summary>
    Public Const TOO_MANY_TRIES_NEXT_VOUCHER_NO As String = "1000 Attempts to get next available Voucher Number have failed.  Please review setting in AP control file"

    ''' <summary>
    ''' The message reports an order that is not in billing status.
    ''' </summary>
    Public Const NOT_IN_BILLING_STATUS As String = "Order is not in billing status"

    ''' <summary>
    ''' The message reports a blank user name.
    ''' </summary>
    Public Const USER_ERROR_BLANK As String = "User Name Can Not Be Blank"
    ''' <summary>
    ''' This value and ORDER_NO_FOUND differ in text, plural and case.
    ''' </summary>
    Public Const NO_ORDER_FOUND As String = "No Orders Found"
    ''' <summary>
    ''' The message rejects a non-numeric order number.
    ''' </summary>
    Public Const ORDER_NUMBER_NOT_NUMERIC As String = "Order Number Must Be Numeric"
    ''' <summary>
    ''' This value and the next three are short generic failure texts. None of them names the table
    ''' involved.
    ''' </summary>
    Public Const CONTROL_FILE_NOT_UPDATED As String = "Control File Update Failed"
    ''' <summary>
    ''' This value differs from the three below in naming no specific operation.
    ''' </summary>
    Public Const WRITE_FAILED As String = "Write Failed"

    ''' <summary>
    ''' This message and the next two each name one SQL action.
    ''' </summary>
    Public Const UPDATE_FAILED As String = "Update Failed"
    ''' <summary>
    ''' This is the insert member of the generic failure group.
    ''' </summary>
    Public Const INSERT_FAILED As String = "Insert Failed"
    ''' <summary>
    ''' This is the delete member of the generic failure group.
    ''' </summary>
    Public Const DELETE_FAILED As String = "Delete Failed"
    ''' <summary>
    ''' This value is UPDATE_FAILED narrowed to the OE line.
    ''' </summary>
    Public Const UPDATE_FAILED_OELINE As String = "OE Line Update Failed"
    ''' <summary>
    ''' The message reports that no line number was found.
    ''' </summary>
    Public Const NO_LINE_NO As String = "No Line Number Found"

    ''' <summary>
    ''' The text rejects a zero-quantity transaction when serial or lot numbers are involved.
    ''' </summary>
    Public Const CANNOT_DO_ZERO_TRX_SERIAL_LOT As String = "Can not do a zero transaction with serial/lots"
    ''' <summary>
    ''' This message and the next bar serial/lot numbers and bins on items that require inspection.
    ''' </summary>
    Public Const RECV_INSPECTION_SER_LOT_NOT_ALLOWED As String = "This item requires inspection Serial/Lot Numbers not allowed"
    ''' <summary>
    ''' This is the bin counterpart of RECV_INSPECTION_SER_LOT_NOT_ALLOWED.
    ''' </summary>
    Public Const RECV_INSPECTION_BINS_NOT_ALLOWED As String = "This item requires inspection Bins not allowed"
    ''' <summary>
    ''' The text bars allocation when the source is inventory.
    ''' </summary>
    Public Const NO_ALLOC_FROM_IM As String = "Allocation not allowed with Source Inventory"
    ''' <summary>
    ''' This message and the next report a feature that is not turned on, bins here and serial/lot
    ''' below.
    ''' </summary>
    Public Const NO_BIN_TRX As String = "Bin Trx Not Allowed, Not Turned On"
    ''' <summary>
    ''' This value has different wording from SL_NOT_TURNED_ON, which names the IM Control file.
    ''' </summary>
    Public Const NO_SL_TRX As String = "Serial/Lot Trx Not Allowed, Not Turned On"
    ''' <summary>
    ''' The message rejects serial or lot numbers passed for an item that is not serial/lot.
    ''' </summary>
    Public Const ITEM_NOT_SERIAL_LOT_BUT_PASSED As String = "This item is not serial/lot but serial/lot numbers were passed in"
    ''' <summary>
    ''' The text points to the IM Control file as where the serial/lot flag is set.
    ''' </summary>
    Public Const SL_NOT_TURNED_ON As String = "Serial/Lot flag not turned on in IM Control file"

    ''' <summary>
    ''' The bin details must sum exactly to the header quantity. For example, a header of 10 with
    ''' bins of 4 and 5 totals 9 and gets this message.
    ''' </summary>
    Public Const BIN_NOT_TRX_QTY As String = "The sum of detail Bin quantities Does Not Match Header Trx Qty"
    ''' <summary>
    ''' This value applies the exact-sum rule to serial and lot details.
    ''' </summary>
    Public Const SL_NOT_TRX_QTY As String = "The sum of detail Serial/Lot quantities Does Not Match Header Trx Qty"

    ''' <summary>
    ''' The message reports that no bins were included when bins were required.
    ''' </summary>
    Public Const BINS_REQUIRED As String = "Bins Required For This Transaction, none were included"
    ''' <summary>
    ''' This is the serial/lot counterpart of BINS_REQUIRED.
    ''' </summary>
    Public Const SL_REQUIRED As String = "Serial or Lot Numbers Required For This Transaction, none were included"
    ''' <summary>
    ''' The message reports missing serial/lot transfer data.
    ''' </summary>
    Public Const TRANSFER_SL_DATA_NOT_FOUND As String = "Serial Lot Transfer Data Not Found"

    ''' <summary>
    ''' The message reports a failed delete of allocation records.
    ''' </summary>
    Public Const ALLOCATION_DELETE_FAILED As String = "Delete of allocation records failed"

    ''' <summary>
    ''' This is a generic validation message that names no field.
    ''' </summary>
    Public Const VALIDATION_ERROR As String = "Validation Error"
    ''' <summary>
    ''' This value and the next differ only in the word "Target".
    ''' </summary>
    Public Const TARGET_ITEM_LOC_NOT_ON_FILE As String = "Target item/loc not on file"
    ''' <summary>
    ''' The message covers the item and location together.
    ''' </summary>
    Public Const ITEM_LOC_NOT_ON_FILE As String = "Item/loc not on file"
    ''' <summary>
    ''' This message and the next require a bin number for the to-location and the from-location.
    ''' </summary>
    Public Const BIN_REQUIRED_TARGET As String = "Bin number required for Transfer To Location"
    ''' <summary>
    ''' This is the from-location counterpart of BIN_REQUIRED_TARGET.
    ''' </summary>
    Public Const BIN_REQUIRED_FROM As String = "Bin number required for Transfer From Location"
    ''' <summary>
    ''' The message reports a transfer location that is not binned.
    ''' </summary>
    Public Const TARGET_LOC_NOT_BIN As String = "Transfer Location is not Binned"
    ''' <summary>
    ''' The message reports that no to-location was defined.
    ''' </summary>
    Public Const NO_TO_LOCATION_DEFINED As String = "No To Location defined for this transaction"
    ''' <summary>
    ''' This value and BIN_NOT_FOUND differ in text, so they do not compare equal.
    ''' </summary>
    Public Const BIN_RECORD_NOT_FOUND As String = "Bin record not found"
    ''' <summary>
    ''' The text rejects a bin number passed for an item that is not binned.
    ''' </summary>
    Public Const ITEM_IS_NOT_BINNED As String = "Item is not binned but bin number passed to object"
    ''' <summary>
    ''' This value is the location-level form of ITEM_IS_NOT_BINNED, without the bin-number clause.
    ''' </summary>
    Public Const ITEM_IS_NOT_BINNED_LOCATION As String = "Item is not binned at location"

    ''' <summary>
    ''' The message reports a blank bin value.
    ''' </summary>
    Public Const BIN_BLANK As String = "Bin value can not be blank"
    ''' <summary>
    ''' The message reports a blank issue priority.
    ''' </summary>
    Public Const BIN_ISSUE_PRIORITY_BLANK As String = "Bin Issue Priority value can not be blank"
    ''' <summary>
    ''' The two bounds differ: the TM value may be zero, while a bin priority must be above zero.
    ''' </summary>
    Public Const BIN_ISSUE_PRIORITY_TM As String = "Bin Issue Priority TM value must be greater than or equal to Zero"
    ''' <summary>
    ''' Zero is rejected by this rule. BIN_PRIORITY_DEFAULT's 98 passes it.
    ''' </summary>
    Public Const BIN_PRIORITY_GREATER_THAN_ZERO As String = "Bin Priority must be greater than Zero"
    ''' <summary>
    ''' The blank-value messages from here on each name one field.
    ''' </summary>
    Public Const SERIAL_LOT_BLANK As String = "Serial/Lot value can not be blank"
    ''' <summary>
    ''' Zero is rejected for a tag number, the same strict bound as the bin priority.
    ''' </summary>
    Public Const TAG_NO_GREATER_THAN_ZERO As String = "Tag No must be greater than Zero"
    ''' <summary>
    ''' The message reports a blank batch ID.
    ''' </summary>
    Public Const BATCH_BLANK As String = "Batch ID value can not be blank"
    ''' <summary>
    ''' The message reports a blank package ID.
    ''' </summary>
    Public Const PACKAGE_ID_BLANK As String = "Package ID value can not be blank"
    ''' <summary>
    ''' This message and the next two cover the journal fields.
    ''' </summary>
    Public Const JOURNAL_CODE_BLANK As String = "Journal Code value can not be blank"
    ''' <summary>
    ''' The message reports a blank journal number.
    ''' </summary>
    Public Const JOURNAL_NO_BLANK As String = "Journal Number value can not be blank"
    ''' <summary>
    ''' The text says Null, not blank, unlike its two neighbours.
    ''' </summary>
    Public Const JOURNAL_DATE_BLANK As String = "Journal Date value can not be Null"
    ''' <summary>
    ''' The message reports an account number that is not valid.
    ''' </summary>
    Public Const ACCOUNT_INVALID As String = "Account Number is not valid"
    ''' <summary>
    ''' Zero is allowed for a count quantity, unlike TAG_NO_GREATER_THAN_ZERO.
    ''' </summary>
    Public Const COUNT_QTY_GREATER_EQUAL_ZERO As String = "Count Qty must be greater than or equal to 0"
    ''' <summary>
    ''' This is a package-number blank check, separate from PACKAGE_ID_BLANK.
    ''' </summary>
    Public Const PACKAGE_NO_BLANK As String = "Package No value can not be blank"
    ''' <summary>
    ''' The message reports a blank package line ID.
    ''' </summary>
    Public Const PACKAGE_LINE_ID_BLANK As String = "Package Line ID value can not be blank"
    ''' <summary>
    ''' This message and the next are not-found lookups for tag and package numbers.
    ''' </summary>
    Public Const TAG_NO_NOT_FOUND As String = "Tag No Not Found"
    ''' <summary>
    ''' This is the package counterpart of TAG_NO_NOT_FOUND.
    ''' </summary>
    Public Const PKG_NO_NOT_FOUND As String = "Package No Not Found"
    ''' <summary>
    ''' Worded as a yes/no question, like BIN_NOT_FOUND_ADD_BIN, unlike the plain statements around
    ''' it.
    ''' </summary>
    Public Const ADD_NEW_BIN As String = "Bin record not found. Would you like to add the Bin?"
    ''' <summary>
    ''' The message reports a blank customer number.
    ''' </summary>
    Public Const CUSTOMER_NO_BLANK As String = "Customer No value can not be blank"
    ''' <summary>
    ''' The message reports a blank transaction type.
    ''' </summary>
    Public Const TRX_TYPE_BLANK As String = "Trx Type value can not be blank"
    ''' <summary>
    ''' This message and the next cover voucher and invoice numbers.
    ''' </summary>
    Public Const VOUCHER_BLANK As String = "Voucher No can not be blank"
    ''' <summary>
    ''' The message reports a blank invoice number.
    ''' </summary>
    Public Const INVOICE_NO_BLANK As String = "Invoice No can not be blank"

    ''' <summary>
    ''' The message reports a voucher number that is already in use.
    ''' </summary>
    Public Const VOUCHER_NO_IN_USE As String = "Voucher No in use"
    ''' <summary>
    ''' This is a lookup failure, unlike VENDOR_NO_BLANK.
    ''' </summary>
    Public Const VENDOR_NO_NOT_FOUND As String = "Vendor No not found"
    ''' <summary>
    ''' The four negative-amount messages from here each name one amount. Zero is not negative, so
    ''' zero passes each rule.
    ''' </summary>
    Public Const INVOICE_AMT_NEGATIVE As String = "Invoice amount is negative"
    ''' <summary>
    ''' This is the misc amount in the negative-amount group.
    ''' </summary>
    Public Const MISC_AMT_NEGATIVE As String = "Misc amount is negative"
    ''' <summary>
    ''' This is the freight amount in the negative-amount group.
    ''' </summary>
    Public Const FREIGHT_AMT_NEGATIVE As String = "Freight amount is negative"
    ''' <summary>
    ''' This is the tax amount in the negative-amount group.
    ''' </summary>
    Public Const TAX_AMT_NEGATIVE As String = "Tax amount is negative"
    ''' <summary>
    ''' The text bars deleting an automated distribution.
    ''' </summary>
    Public Const VOUCHER_DISTRIBUTION_NO_DELETE As String = "Automated Distribution can not be deleted"

    ''' <summary>
    ''' The message reports that progression is not supported for this transaction.
    ''' </summary>
    Public Const PROGRESSION_NOT_SUPPORTED As String = "Macola Progression is not supported for this transaction"

    ''' <summary>
    ''' An amount equal to the invoice balance passes the rule in this text; only a greater one is
    ''' rejected.
    ''' </summary>
    Public Const DISCOUNT_AMT_GREATER_THAN_INVOICE As String = "Discount amount greater than invoice balance"
    ''' <summary>
    ''' 100% is still accepted by this rule; only a greater percent is rejected.
    ''' </summary>
    Public Const DISCOUNT_PCT_GREATER_THAN_100 As String = "Discount percent greater than 100%"
    ''' <summary>
    ''' This rule is measured against the invoice amount, not the balance used in
    ''' DISCOUNT_AMT_GREATER_THAN_INVOICE.
    ''' </summary>
    Public Const NON_DISCOUNT_AMT_GREATER_THAN_INVOICE As String = "Non discount amount greater than invoice amt"
    ''' <summary>
    ''' The message reports a receiver that was not found.
    ''' </summary>
    Public Const RECEIVER_NOT_FOUND As String = "Receiver not found"

    ''' <summary>
    ''' This is a general reason-code lookup failure.
    ''' </summary>
    Public Const REASON_CODE_NOT_FOUND As String = "Reason code not on file"

    ''' <summary>
    ''' An equal quantity passes the rule. For example, with 5 issued, a return of 5 is accepted and
    ''' a return of 6 gets this message.
    ''' </summary>
    Public Const RETURN_GREATER_THAN_ISSUE As String = "Return quantity cannot be greater than the total quantity issued"
    ''' <summary>
    ''' The eight messages from here pair a reason code with its quantity for the destroyed,
    ''' returned, scrapped and reviewed quantities.
    ''' </summary>
    Public Const DESTROYED_REASON_ENTERED_NO_QTY As String = "A destroyed reason code was entered but no destroyed quantity"
    ''' <summary>
    ''' This is the quantity-without-reason half of the destroyed pairing.
    ''' </summary>
    Public Const DESTROYED_REASON_NOT_ENTERED_QTY As String = "Destroyed quantity was entered buy no destroyed reason code"
    ''' <summary>
    ''' This is the reason-without-quantity half of the returned pairing.
    ''' </summary>
    Public Const RETURNED_REASON_ENTERED_NO_QTY As String = "A returned reason code was entered but no returned quantity"
    ''' <summary>
    ''' This is the quantity-without-reason half of the returned pairing.
    ''' </summary>
    Public Const RETURNED_REASON_NOT_ENTERED_QTY As String = "Returned quantity was entered buy no returned reason code"
    ''' <summary>
    ''' This is the reason-without-quantity half of the scrapped pairing.
    ''' </summary>
    Public Const SCRAPPED_REASON_ENTERED_NO_QTY As String = "A scrapped reason code was entered but no scrapped quantity"
    ''' <summary>
    ''' This is the quantity-without-reason half of the scrapped pairing.
    ''' </summary>
    Public Const SCRAPPED_REASON_NOT_ENTERED_QTY As String = "Scrapped quantity was entered buy no scrapped reason code"
    ''' <summary>
    ''' This is the reason-without-quantity half of the reviewed pairing.
    ''' </summary>
    Public Const REVIEWED_REASON_ENTERED_NO_QTY As String = "A reviewed reason code was entered but no reviewed quantity"
    ''' <summary>
    ''' This is the quantity-without-reason half of the reviewed pairing.
    ''' </summary>
    Public Const REVIEWED_REASON_NOT_ENTERED_QTY As String = "Reviewed quantity was entered buy no reviewed reason code"
    ''' <summary>
    ''' The message rejects an inspected quantity below the required inspection quantity.
    ''' </summary>
    Public Const QTY_INSPECTED_TOO_LOW As String = "Qty inspected less than required inspection quantity"
    ''' <summary>
    ''' An inspected quantity equal to the counted quantity passes the rule; only a greater one is
    ''' rejected.
    ''' </summary>
    Public Const INSPECTED_QTY_GREATER_COUNTED As String = "Inspected qty cannot be greater than qty counted"
    ''' <summary>
    ''' For example, with 10 counted, quantities of 6 and 5 total 11 and get this message.
    ''' </summary>
    Public Const TOTAL_QTY_CANNOT_EXCEED_COUNTED As String = "Total of all quantities can not exceed qty counted"
    ''' <summary>
    ''' This value applies the same total rule against the review quantity, not the counted
    ''' quantity.
    ''' </summary>
    Public Const TOTAL_QTY_CANNOT_EXCEED_REVIEW_QTY As String = "total of all quantities can not exced review qty"

    ''' <summary>
    ''' This is a general message that names no cause.
    ''' </summary>
    Public Const UNKNOWN_ERROR As String = "Unknown error"

    ''' <summary>
    ''' The message reports that the current year is not valid.
    ''' </summary>
    Public Const YEAR_INVALID As String = "Current Year Not Valid"
    ''' <summary>
    ''' The message reports a failed clock in.
    ''' </summary>
    Public Const CLOCK_IN_FAILED As String = "Clock In Failed"
    ''' <summary>
    ''' This message and the next separate a machine that is not on file from one that is not valid
    ''' for the department or work centre.
    ''' </summary>
    Public Const INVALID_MACHINE As String = "Machine No. is not on File."
    ''' <summary>
    ''' This is the work-centre check that follows the on-file check.
    ''' </summary>
    Public Const INVALID_MACHINE_FOR_WC As String = "Machine No. not Valid for Dept/Wc"
    Public Const INVALID_OE_LINE_TYPE As String = "Invalid order line type"
    ''' <summary>
    ''' The only accepted WIP flag written into this text is N.
    ''' </summary>
    Public Const INVALID_WIP_FLAG As String = "WIP flag must be set to (N)o component GL distributions, allocate only"
    ''' <summary>
    ''' Both messages end in "is " with a trailing space, so the current status can be appended
    ''' directly. For example, appending "C" gives "... current status is C".
    ''' </summary>
    Public Const INVALID_POP_ORDER_STATUS As String = "Order Status must be (I)n Process, (R)eleased or (P)rinted, current status is "
    ''' <summary>
    ''' The text accepts only P, a narrower set than the three letters in INVALID_POP_ORDER_STATUS.
    ''' </summary>
    Public Const INVALID_PO_ORDER_STATUS As String = "Order Status must be (P)rinted, current status is "
    ''' <summary>
    ''' The message reports an error getting dependent orders.
    ''' </summary>
    Public Const ERROR_GETTING_DEPENDENT_ORDERS As String = "Error getting dependent orders"


    ''' <summary>
    ''' The message rejects negative production larger than the production already reported.
    ''' </summary>
    Public Const NEG_PRODUCTION_EXCEEDS_RPT_PRODUCTION As String = "Negative production exceeds previous reported production"
    ''' <summary>
    ''' The message blocks a receipt on a closed order line.
    ''' </summary>
    Public Const PO_ORDER_IS_CLOSED As String = "Order line is closed, receipt not allowed"
    ''' <summary>
    ''' The message stops a transaction on an item that is selected for billing.
    ''' </summary>
    Public Const ITEM_SELECTED_BILLING_TRX_STOPPED As String = "This item is selected for billing, trx stopped"
    ''' <summary>
    ''' The text requires every component to be backflush for a POP backfill.
    ''' </summary>
    Public Const BACKFILL_REQUIRES_BACKFLUSH As String = "POP backfill transaction requires all backflush components"

    ''' <summary>
    ''' This message and the next cover missing login and logout fields.
    ''' </summary>
    Public Const NO_AVAILABLE_LOGIN_FIELDS As String = "No Available Login Fields"
    ''' <summary>
    ''' This is the logout counterpart of NO_AVAILABLE_LOGIN_FIELDS.
    ''' </summary>
    Public Const NO_AVAILABLE_LOGOUT_FIELDS As String = "No Available Logout Fields"
    ''' <summary>
    ''' The text reports that no connection object was assigned before use.
    ''' </summary>
    Public Const NO_CONNECTION_OBJECT As String = "No Fenbenex connection object assigned. Please review your code."

#End Region

#Region " Document Printer Association File "

    ''' <summary>
    ''' Bare file names with no folder, so the caller decides where they live. The V4 name differs,
    ''' so both files can sit in the same folder.
    ''' </summary>
    Public Const DOC_PRINTER_ASSOCIATION_FILE As String = "DocPrinters.xml"
    ''' <summary>
    ''' This name is the base name with V4 inserted before the extension.
    ''' </summary>
    Public Const DOC_PRINTER_ASSOCIATION_FILEV4 As String = "DocPrintersV4.xml"

#End Region

#Region " FoxStudio Settings file "

    ''' <summary>
    ''' Both FS_ names end in Settings.xml, so a search on that ending also matches the AM_, AL_ and
    ''' Agility setting files.
    ''' </summary>
    Public Const FS_MAIN_SETTINGS As String = "FSSettings.xml"
    ''' <summary>
    ''' This value differs from FS_MAIN_SETTINGS by the word Lookup.
    ''' </summary>
    Public Const FS_LOOKUP_SETTINGS As String = "FSLookupSettings.xml"

#End Region

#Region " AllMaint Settings file "

    ''' <summary>
    ''' This is a bare file name like its neighbours, so the folder comes from the caller.
    ''' </summary>
    Public Const AM_DEBUG_SETTINGS As String = "DebugSettings.xml"
    ''' <summary>
    ''' The AM prefix in this value mirrors the constant's own prefix.
    ''' </summary>
    Public Const AM_APPLICATION_SETTINGS As String = "AMApplicationSettings.xml"

#End Region

#Region " AllMaint Settings file "

    ''' <summary>
    ''' This region has the same name as the one above. #Region names do not need to be unique and
    ''' do not affect the compiled class.
    ''' </summary>
    Public Const AL_DESIGNER_SETTINGS As String = "ALDesignerSettings.xml"

#End Region

#Region " Support Text "
    ''' <summary>
    ''' This message and the next together state a rule of exactly one of tax code or tax schedule.
    ''' </summary>
    Public Const TAX_CODE_SCHEDULE_REQUIRED As String = "Tax Code or Tax Schedule required"
    ''' <summary>
    ''' This is the "not both" half of that rule.
    ''' </summary>
    Public Const TAX_CODE_SCHEDULE_NOT_BOTH As String = "Can not have Tax Code and Tax Schedule"
    ''' <summary>
    ''' The message reports that ship via is required.
    ''' </summary>
    Public Const SHIP_VIA_REQUIRED As String = "Ship via is a required field"
    ''' <summary>
    ''' The message reports that customer type is required.
    ''' </summary>
    Public Const CUSTOMER_TYPE_REQUIRED As String = "Customer Type is a required field"
    ''' <summary>
    ''' The message reports a customer number that already exists.
    ''' </summary>
    Public Const CUSTOMER_NUMBER_EXISTS As String = "Customer Number already exists"
    ''' <summary>
    ''' The message reports that an administration value is required.
    ''' </summary>
    Public Const ADMINISTRATION_REQUIRED As String = "Administration Value required"
    ''' <summary>
    ''' The message reports that a customer name is required.
    ''' </summary>
    Public Const CUSTOMER_NAME_REQUIRED As String = "Customer Name required"
    ''' <summary>
    ''' This is the customer counterpart of ITEM_NOT_ADDED.
    ''' </summary>
    Public Const CUSTOMER_NOT_ADDED As String = "New Customer was not added"
    ''' <summary>
    ''' This message and the next depend on whether customer numbers are numeric.
    ''' </summary>
    Public Const CUSTOMER_NO_MUST_BE_NUMERIC As String = "Customer No must be numeric"
    ''' <summary>
    ''' Under non-numeric numbering, only a blank customer number is rejected, according to this
    ''' text.
    ''' </summary>
    Public Const CUSTOMER_NO_REQUIRED_WHEN_NOT_NUMERIC As String = "Customer can't be blank if not using numeric customers"
    ''' <summary>
    ''' This message and the next separate a blank license value from one that was not found.
    ''' </summary>
    Public Const SHIPRUSH_LICENSE_BLANK As String = "ShipRush license value in wms settings is blank"
    ''' <summary>
    ''' This is the not-found half of the license pair.
    ''' </summary>
    Public Const SHIPRUSH_LICENSE_NOT_FOUND As String = "ShipRush license not found in wms settings"
    ''' <summary>
    ''' The message reports that an order type is required.
    ''' </summary>
    Public Const MUST_PROVIDE_ORDER_TYPE As String = "Must provide an order type"

    ''' <summary>
    ''' The messages from here to INVALID_SHIP_TO report lookup failures, one per field.
    ''' </summary>
    Public Const INVALID_VENDOR As String = "Invalid Vendor"
    ''' <summary>
    ''' This is the terms code lookup failure.
    ''' </summary>
    Public Const INVALID_TERMS As String = "Invalid Terms Code"
    ''' <summary>
    ''' This is the ship via lookup failure.
    ''' </summary>
    Public Const INVALID_SHIP_VIA As String = "Invalid Ship Via"
    ''' <summary>
    ''' This is the FOB lookup failure.
    ''' </summary>
    Public Const INVALID_FOB As String = "Invalid FOB"
    ''' <summary>
    ''' This is the ship-to lookup failure.
    ''' </summary>
    Public Const INVALID_SHIP_TO As String = "Invalid Ship To"
    ''' <summary>
    ''' This is one of three differently worded texts for a blank location.
    ''' </summary>
    Public Const LOCATION_BLANK As String = "Location value can not be blank"

    ''' <summary>
    ''' The message reports an order that is not released.
    ''' </summary>
    Public Const PO_ORDER_NOT_RELEASED As String = "Order not released"
    ''' <summary>
    ''' The message reports a PO header that is not on file.
    ''' </summary>
    Public Const PO_HEADER_NOT_FOUND As String = "PO Header not on file"


    ''' <summary>
    ''' This value reports a blank item number in different wording from ITEM_ERROR_BLANK.
    ''' </summary>
    Public Const NO_ITEM_NO As String = "Item Number value is blank"
    ''' <summary>
    ''' This value and the next separate a missing item from a missing item and location pair.
    ''' </summary>
    Public Const ITEM_NO_NOT_FOUND As String = "Item Number not found"
    ''' <summary>
    ''' This is the item and location form of ITEM_NO_NOT_FOUND.
    ''' </summary>
    Public Const ITEM_NO_LOC_NOT_FOUND As String = "Item Number/Location not found"
    ''' <summary>
    ''' This value is different text from INVALID_LOCATION, so a text match on one misses the other.
    ''' </summary>
    Public Const LOCATION_NOT_VALID As String = "Location not valid"
    ''' <summary>
    ''' This message and the next bar feature items and kit items separately.
    ''' </summary>
    Public Const FEATURE_ITEM_NOT_ALLOWED As String = "Feature Item not allowed"
    ''' <summary>
    ''' This is the kit counterpart of FEATURE_ITEM_NOT_ALLOWED.
    ''' </summary>
    Public Const KIT_ITEM_NOT_ALLOWED As String = "Kit Item not allowed"
    ''' <summary>
    ''' The message reports a failed PO status change.
    ''' </summary>
    Public Const PO_STATUS_CHANGE_FAILED As String = "PO Status Change failed"

    ''' <summary>
    ''' The message reports that a bin number is required for this transaction.
    ''' </summary>
    Public Const MUST_PASS_BIN_NO As String = "Must pass in a bin number for this transaction"
    ''' <summary>
    ''' The text reports that no transaction data was passed in.
    ''' </summary>
    Public Const NO_TRX_DATA_PASSED_IN As String = "No transaction data passed in, nothing to do"
    ''' <summary>
    ''' The message reports a missing item bin record.
    ''' </summary>
    Public Const ITEM_BIN_NOT_FOUND As String = "Item bin record not found"
    ''' <summary>
    ''' The message reports an order number that is not available.
    ''' </summary>
    Public Const ORDER_NO_NOT_AVAILABLE As String = "Order number not available"
    ''' <summary>
    ''' The message reports an order that is being edited.
    ''' </summary>
    Public Const ORDER_IS_BEING_EDITED As String = "Order is being edited"

    ''' <summary>
    ''' This message and the next name the order state that is required, picked or shipped.
    ''' </summary>
    Public Const ORDER_MUST_BE_PICKED As String = "Order must be picked"
    ''' <summary>
    ''' This is the shipped counterpart of ORDER_MUST_BE_PICKED.
    ''' </summary>
    Public Const ORDER_MUST_BE_SHIPPED As String = "Order must be shipped"
    ''' <summary>
    ''' This value and NO_ORDER_FOUND differ in text, plural and case.
    ''' </summary>
    Public Const ORDER_NO_FOUND As String = "Order not found"
    ''' <summary>
    ''' This message and the next separate an order not selected for invoicing from one not advanced
    ''' to invoice status.
    ''' </summary>
    Public Const ORDER_NOT_SELECTED_FOR_INVOICE As String = "Order not selected for Invoicing"
    ''' <summary>
    ''' This is the second step after selection, according to its neighbour's wording.
    ''' </summary>
    Public Const ORDER_NOT_ADVANCED_TO_INVOICE As String = "Order not advanced to invoice status"
    ''' <summary>
    ''' The message reports an order that was not in lock mode.
    ''' </summary>
    Public Const ORDER_WAS_NOT_IN_LOCK_MODE As String = "Order was not in lock in mode"
    ''' <summary>
    ''' The message reports an order that is locked.
    ''' </summary>
    Public Const ORDER_IS_LOCKED As String = "Order is locked"
    ''' <summary>
    ''' The message reports that the order number and line number were not found together.
    ''' </summary>
    Public Const ORDER_LINE_NOT_FOUND As String = "Order number and line number not found"
    ''' <summary>
    ''' The accepted statuses 1, 4, 6 and C are written into the text.
    ''' </summary>
    Public Const ORDER_CAN_NOT_BE_CHANGED_STATUS_MUST_1 As String = "This order can not be changed, status must be 1, 4, 6, or C"
    ''' <summary>
    ''' The single accepted selection code, C, is written into the text.
    ''' </summary>
    Public Const ORDER_CAN_NOT_BE_CHANGED_SEL_CD_MUST_C As String = "This order can not be changed, selection_cd must be C"
    ''' <summary>
    ''' The text gives no reason why the order can't be deleted, unlike
    ''' ONLY_ORDER_TYPE_CAN_BE_DELETED.
    ''' </summary>
    Public Const ORDER_CAN_NOT_BE_DELETED As String = "This order can not be deleted"
    ''' <summary>
    ''' This is the reverse case of ITEM_NONSTOCKED.
    ''' </summary>
    Public Const ITEM_IS_STOCKED_CAN_NOT_BE_NONSTOCKED As String = "Item is stocked, can't be entered as a nonstocked item"

    ''' <summary>
    ''' The message reports an alternate address that was not found.
    ''' </summary>
    Public Const ALT_ADDRESS_NOT_FOUND As String = "Alternate Address not found"
    ''' <summary>
    ''' The message reports that no validation information was found.
    ''' </summary>
    Public Const NO_VALIDATION_INFO_FOUND As String = "No Validation Information Found"

    ''' <summary>
    ''' This value differs from ADD_NEW_BIN only by the word "Item" at the start.
    ''' </summary>
    Public Const BIN_NOT_FOUND_ADD_BIN As String = "Item Bin record not found. Would you like to add the Bin?"
    ''' <summary>
    ''' This value and ITEM_NOT_ON_SHOP_ORDER differ in which kind of order is named.
    ''' </summary>
    Public Const ITEM_NOT_FOUND_ON_ORDER As String = "Item not found on the Order"
    ''' <summary>
    ''' This is a third not-found text for bins, distinct from BIN_RECORD_NOT_FOUND and
    ''' ITEM_BIN_NOT_FOUND.
    ''' </summary>
    Public Const BIN_NOT_FOUND As String = "Bin No not found"
    ''' <summary>
    ''' This value is different text from SERIAL_LOT_NOT_FOUND, so the two do not compare equal.
    ''' </summary>
    Public Const SERIAL_LOT_NO_NOT_FOUND As String = "Serial/Lot No not found"

    ''' <summary>
    ''' The message reports a blank purchase order type.
    ''' </summary>
    Public Const PO_TYPE_BLANK As String = "Purchase Order Type is blank"
    ''' <summary>
    ''' The text bars receiving against a blanket order type.
    ''' </summary>
    Public Const NO_RECEIPT_BLANKET_ORDER As String = "Can Not Receive against a Blanket Order Type"
    ''' <summary>
    ''' The message reports a missing PO item record.
    ''' </summary>
    Public Const PO_ITEM_NOT_FOUND As String = "PO Item record not Found"
    ''' <summary>
    ''' The message reports that receiving to a new lot is required.
    ''' </summary>
    Public Const RECEIVE_TO_NEW_LOT_REQUIRED As String = "Receive to New Lot Required"
    ''' <summary>
    ''' The message reports that every component on the order is backflushed.
    ''' </summary>
    Public Const ALL_COMPONENTS_BACKFLUSHED As String = "All Components are Backflushed on this order"
    ''' <summary>
    ''' The message reports that no quantity has been issued for the item.
    ''' </summary>
    Public Const NO_QTY_ISSUED_FOR_COMPONENT As String = "No Qty has been issued for this item"
    ''' <summary>
    ''' The message reports a serial or lot that was not issued to this order.
    ''' </summary>
    Public Const SERIAL_LOT_NOT_ISSUED_ORDER As String = "The Serial/Lot was not issued to this Order"
    ''' <summary>
    ''' This message covers bin and serial/lot items. The next one covers serial/lot only.
    ''' </summary>
    Public Const BIN_SERIAL_LOT_EXISTS_ON_BOM As String = "Bin, Ser/Lot Items exist on BOM"
    ''' <summary>
    ''' This is the serial/lot-only form of BIN_SERIAL_LOT_EXISTS_ON_BOM.
    ''' </summary>
    Public Const SERIAL_LOT_EXISTS_ON_BOM As String = "Ser/Lot Items exist on BOM"
    ''' <summary>
    ''' The message reports an item not found on the shop order.
    ''' </summary>
    Public Const ITEM_NOT_ON_SHOP_ORDER As String = "Item Not Found on Shop Order"
    ''' <summary>
    ''' The message reports a shipment number that was not found.
    ''' </summary>
    Public Const SHIPMENT_NOT_FOUND As String = "Shipment No not found"
    ''' <summary>
    ''' The pallet messages from here each report one pallet condition.
    ''' </summary>
    Public Const PALLET_NOT_FOUND As String = "Pallet not found"
    ''' <summary>
    ''' The message reports a pallet that holds the wrong item.
    ''' </summary>
    Public Const PALLET_INCORRECT_ITEM As String = "Pallet does not contain the correct item"
    ''' <summary>
    ''' The message bars loading a mixed pallet onto the shipment.
    ''' </summary>
    Public Const MIXED_PALLET_ON_SHIPMENT As String = "A mixed pallet cannot be loaded onto the shipment"
    ''' <summary>
    ''' The message reports a pallet that has already shipped.
    ''' </summary>
    Public Const PALLET_SHIPPED As String = "Pallet has already been shipped"
    ''' <summary>
    ''' The text does not name the pallet status that was found.
    ''' </summary>
    Public Const INVALID_PALLET_STATUS As String = "Invalid pallet status"
    ''' <summary>
    ''' The message reports a pallet that is not in the bin being packed.
    ''' </summary>
    Public Const PALLET_NOT_EXIST_IN_PACKING_BIN As String = "Pallet does not exist in the bin being packed"
    ''' <summary>
    ''' The message reports a batch ID that was not found.
    ''' </summary>
    Public Const BATCH_NOT_FOUND As String = "Batch ID not found"
    ''' <summary>
    ''' The message reports that no pallet was found for this item.
    ''' </summary>
    Public Const PALLET_NOT_FOUND_FOR_ITEM As String = "Pallet Not Found For This Item"
    ''' <summary>
    ''' The message bars issuing mixed pallets.
    ''' </summary>
    Public Const MIXED_PALLET_ISSUE As String = "Mixed Pallets May Not Be Issued"
    ''' <summary>
    ''' The message reports a serial number that has already been counted.
    ''' </summary>
    Public Const SERIAL_NO_COUNTED As String = "Serial No has been counted"
    ''' <summary>
    ''' The blank-value messages from here use "cannot be blank" as one word, unlike the older "can
    ''' not be blank" texts.
    ''' </summary>
    Public Const TRANSIT_NO_BLANK As String = "Transit No cannot be blank"
    ''' <summary>
    ''' The message reports a blank from-location.
    ''' </summary>
    Public Const FROM_LOC_BLANK As String = "From Loc cannot be blank"
    ''' <summary>
    ''' The message reports a blank temporary location.
    ''' </summary>
    Public Const TEMP_LOC_BLANK As String = "Temp Loc cannot be blank"
    ''' <summary>
    ''' The message reports a blank to-location.
    ''' </summary>
    Public Const TO_LOC_BLANK As String = "To Loc cannot be blank"
    ''' <summary>
    ''' Zero is rejected by this rule, unlike COUNT_QTY_GREATER_EQUAL_ZERO.
    ''' </summary>
    Public Const QTY_GREATER_THAN_ZERO As String = "Qty must be greater than zero"
    ''' <summary>
    ''' Together with SEQ_NO_EXCEED_MAX, this text bounds a sequence number to 1 through 9999.
    ''' </summary>
    Public Const SEQ_NO_GREATER_THAN_ZERO As String = "Sequence No must be greater than zero"
    ''' <summary>
    ''' The date messages from here each report one blank date field.
    ''' </summary>
    Public Const SHIP_DATE_BLANK As String = "Ship Date cannot be blank"
    ''' <summary>
    ''' The message reports a blank document date.
    ''' </summary>
    Public Const DOCUMENT_DATE_BLANK As String = "Document Date cannot be blank"
    ''' <summary>
    ''' The message reports a blank due date.
    ''' </summary>
    Public Const DUE_DATE_BLANK As String = "Due Date cannot be blank"
    ''' <summary>
    ''' The message reports a blank receipt date.
    ''' </summary>
    Public Const RECEIPT_DATE_BLANK As String = "Receipt Date cannot be blank"
    ''' <summary>
    ''' This is a lookup failure, unlike TRANSIT_NO_BLANK.
    ''' </summary>
    Public Const TRANSIT_NO_NOT_FOUND As String = "Transit No not found"
    ''' <summary>
    ''' The message rejects a transfer where the two locations are the same.
    ''' </summary>
    Public Const TRANSFER_LOCATIONS_MUST_BE_DIFFERENT As String = "Transfer locations must be different"
    ''' <summary>
    ''' A shipped total equal to the approved quantity passes the rule; only a greater total is
    ''' rejected.
    ''' </summary>
    Public Const TOTAL_QTY_SHIP_EXCEEDS_APPROVED As String = "Total qty shipped exceeds approved qty"
    ''' <summary>
    ''' For example, 12 received against 10 shipped gets this message, and 10 received does not.
    ''' </summary>
    Public Const TOTAL_QTY_RECEIVED_EXCEEDS_SHIPPED As String = "Total qty received exceeds shipped qty"
    ''' <summary>
    ''' The message reports that the transfer locations cannot be changed.
    ''' </summary>
    Public Const LOC_CANNOT_BE_CHANGED As String = "Transfer Locations cannot be changed"
    ''' <summary>
    ''' The message reports an order type that is not valid.
    ''' </summary>
    Public Const INVALID_ORDER_TYPE As String = "Order Type is not valid"
    ''' <summary>
    ''' A Short among the message strings. 9999 equals the ceiling in SEQ_NO_EXCEED_MAX, so no
    ''' sequence number that passes that rule can exceed it.
    ''' </summary>
    Public Const INTRANSIT_RECEIVE_SEQ_NO As Short = 9999
    ''' <summary>
    ''' This message and the next report blank record and comment types.
    ''' </summary>
    Public Const RECORD_TYPE_BLANK As String = "Record Type cannot be blank"
    ''' <summary>
    ''' The message reports a blank comment type.
    ''' </summary>
    Public Const COMMENT_TYPE_BLANK As String = "Comment Type cannot be blank"
    ''' <summary>
    ''' The salesperson commission percents must total exactly 100.
    ''' </summary>
    Public Const TOTAL_SALES_COMMISSION_INVALID As String = "Total salesperson commission percent does not equal 100"
    ''' <summary>
    ''' The message reports an order line that has not been shipped.
    ''' </summary>
    Public Const ORDER_LINE_NOT_SHIPPED As String = "Order line has not been shipped"
    ''' <summary>
    ''' The message reports a blank RMA number.
    ''' </summary>
    Public Const RMA_NUMBER_IS_BLANK As String = "RMA Number is Blank"
    ''' <summary>
    ''' The text tells the user to report against the parent order when parent reporting is
    ''' selected.
    ''' </summary>
    Public Const PARENT_LEVEL_REPORTING_SELECTED As String = "Parent reporting selected. Report production against parent order."
    ''' <summary>
    ''' The blank-field messages from here each name one field.
    ''' </summary>
    Public Const CHARACTERISTIC_CODE_BLANK As String = "Characteristic Code cannot be blank"
    ''' <summary>
    ''' The message reports a blank source.
    ''' </summary>
    Public Const SOURCE_BLANK As String = "Source cannot be blank"
    ''' <summary>
    ''' The message reports a blank status.
    ''' </summary>
    Public Const STATUS_BLANK As String = "Status cannot be blank"
    ''' <summary>
    ''' The message reports a blank ID.
    ''' </summary>
    Public Const ID_BLANK As String = "Id cannot be blank"
    ''' <summary>
    ''' The message reports a blank pick group.
    ''' </summary>
    Public Const PICK_GROUP_BLANK As String = "Pick Group cannot be blank"
    ''' <summary>
    ''' This message and the next separate a missing batch pick header from a missing line.
    ''' </summary>
    Public Const BATCH_PICK_HEADER_NOT_FOUND As String = "Batch pick header not found"
    ''' <summary>
    ''' This is the line-level counterpart of BATCH_PICK_HEADER_NOT_FOUND.
    ''' </summary>
    Public Const BATCH_PICK_LINE_NOT_FOUND As String = "Batch pick line not found"
    ''' <summary>
    ''' This message and the next report an invalid status at header and line level.
    ''' </summary>
    Public Const BATCH_PICK_HEADER_STATUS As String = "Invalid batch status"
    ''' <summary>
    ''' This is the line-level counterpart of BATCH_PICK_HEADER_STATUS.
    ''' </summary>
    Public Const BATCH_PICK_LINE_STATUS As String = "Invalid batch line status for this transaction"
    ''' <summary>
    ''' A return equal to the quantity picked passes the rule; only a greater return is rejected.
    ''' </summary>
    Public Const BATCH_PICK_QTY_RETURN_EXCEEDS_PICKED As String = "Qty returned exceeds what was picked"
    ''' <summary>
    ''' The message reports a blank order type.
    ''' </summary>
    Public Const ORDER_TYPE_BLANK As String = "Order type cannot be blank"
    ''' <summary>
    ''' The message reports a blank control number.
    ''' </summary>
    Public Const CONTROL_NO_BLANK As String = "Control no cannot be blank"
    ''' <summary>
    ''' The text ties receiving to the PO having been printed.
    ''' </summary>
    Public Const PO_NOT_PRINTED As String = "Receiving not allowed. PO not printed"
    ''' <summary>
    ''' The message reports an item that was not found in the bin.
    ''' </summary>
    Public Const ITEM_NOT_FOUND_IN_BIN As String = "Item not found in Bin"

#End Region

#Region "Style Constants"
    ''' <summary>
    ''' The style values are upper case and match only text with the same case under an ordinal
    ''' comparison.
    ''' </summary>
    Public Const STYLE_DEFAULT As String = "DEFAULT"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_BRICK As String = "BRICK"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_BROWN As String = "BROWN"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_DESERT As String = "DESERT"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_GRAY As String = "GRAY"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_MAPLE As String = "MAPLE"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_OLIVE As String = "OLIVE"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_SILVER As String = "SILVER"
    ''' <summary>
    ''' "BLUE" is the tail of "SOLID_BLUE", so an EndsWith or Contains test for it matches both
    ''' values.
    ''' </summary>
    Public Const STYLE_BLUE As String = "BLUE"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_SLATE As String = "SLATE"
    ''' <summary>
    ''' This is a single-word style name.
    ''' </summary>
    Public Const STYLE_VAGABOND As String = "VAGABOND"
    ''' <summary>
    ''' This is the only style value with an underscore. It contains STYLE_BLUE's text.
    ''' </summary>
    Public Const STYLE_SOLID_BLUE As String = "SOLID_BLUE"
    ''' <summary>
    ''' The two grid styles share the VIEW ending, so a suffix test cannot tell them apart.
    ''' </summary>
    Public Const GRID_STYLE_GRIDVIEW As String = "GRIDVIEW"
    ''' <summary>
    ''' This is the second grid style value, with the same VIEW ending as the first.
    ''' </summary>
    Public Const GRID_STYLE_LAYOUTVIEW As String = "LAYOUTVIEW"
#End Region

    ''' <summary>
    ''' This constant sits outside any #Region. Regions affect only the editor, so its place here
    ''' has no effect on the class.
    ''' </summary>
    Public Const TRANSACTION_PERIOD_CLOSED As String = "Transaction cannot occur in a closed period"
    ''' <summary>
    ''' This is the W3C XML Schema namespace. XML namespaces are compared as exact strings, so any
    ''' change in spelling, case or a trailing slash makes it a different namespace.
    ''' </summary>
    Public Const SAP_XML_NAMESPACE As String = "http://www.w3.org/2001/XMLSchema"
#Region "Agility Constants"
    ''' <summary>
    ''' The settings file names here are bare file names, like the ones in the earlier regions.
    ''' </summary>
    Public Const g_sAGILITY_SETTING_FILE As String = "AgilitySettings.xml"
    ''' <summary>
    ''' "DesignerSettings.xml" is the tail of "ALDesignerSettings.xml", so an EndsWith test for this
    ''' name also matches AL_DESIGNER_SETTINGS.
    ''' </summary>
    Public Const g_sAGILITY_DESIGNER_SETTING_FILE As String = "DesignerSettings.xml"
    ''' <summary>
    ''' This is a bare file name, so the folder is chosen by the caller.
    ''' </summary>
    Public Const g_sAGILITY_DESIGNER_VIEWlIST As String = "ViewList.xml"
    ''' <summary>
    ''' This is a bare file name, so the folder is chosen by the caller.
    ''' </summary>
    Public Const g_sAGILITY_LAST_USED_LAYOUT As String = "LastLayout.xml"
    ''' <summary>
    ''' This value also ends in Settings.xml, like most setting file names in the class.
    ''' </summary>
    Public Const g_sAGILITY_GRID_SETTINGS As String = "GridSettings.xml"
    ''' <summary>
    ''' The data-type values are upper-case single words, matched as whole strings.
    ''' </summary>
    Public Const g_sDATA_TYPE_CUSTOMER As String = "CUSTOMER"
    ''' <summary>
    ''' This is a single-word data type value.
    ''' </summary>
    Public Const g_sDATA_TYPE_CONTROL As String = "CONTROL"
    ''' <summary>
    ''' This is a single-word data type value.
    ''' </summary>
    Public Const g_sDATA_TYPE_ORDER As String = "ORDER"
    ''' <summary>
    ''' This is a single-word data type value.
    ''' </summary>
    Public Const g_sDATA_TYPE_VENDOR As String = "VENDOR"
    ''' <summary>
    ''' This value joins two words with no separator.
    ''' </summary>
    Public Const g_sDATA_TYPE_SHOPORDER As String = "SHOPORDER"
    ''' <summary>
    ''' This is a single-word data type value.
    ''' </summary>
    Public Const g_sDATA_TYPE_INVOICE As String = "INVOICE"
    ''' <summary>
    ''' This value joins two words with no separator, like SHOPORDER.
    ''' </summary>
    Public Const g_sDATA_TYPE_SERIALLOT As String = "SERIALLOT"
    ''' <summary>
    ''' APP_TITLE is a prefix of this title, so a StartsWith test for the shorter title matches
    ''' both.
    ''' </summary>
    Public Const APP_TITLE_DESIGNER As String = "Fenbenex Agility Design Studio"
    ''' <summary>
    ''' This value is the shorter title that APP_TITLE_DESIGNER starts with.
    ''' </summary>
    Public Const APP_TITLE As String = "Fenbenex Agility"
    ''' <summary>
    ''' This value is a Short among string constants, so it is compared as a number.
    ''' </summary>
    Public Const g_iGENERIC_WINDOW As Short = 191
    ''' <summary>
    ''' Despite the g_i prefix, the values from here to g_iDOC_TYPE_FORM are Strings. Most of them
    ''' are two parts joined by a hyphen.
    ''' </summary>
    Public Const g_iDOC_TYPE_OE_SCHEDULE As String = "OE-S"
    ''' <summary>
    ''' This is a hyphenated document type, a String despite the g_i prefix.
    ''' </summary>
    Public Const g_iDOC_TYPE_PICKPACK_VIEW As String = "PP-V"
    ''' <summary>
    ''' This value shares its OE prefix with g_iDOC_TYPE_OE_SCHEDULE and differs after the hyphen.
    ''' </summary>
    Public Const g_iDOC_TYPE_OE_VIEW As String = "OE-V"
    ''' <summary>
    ''' This is the only document type whose first part has three letters.
    ''' </summary>
    Public Const g_iDOC_TYPE_POP_SCHEDULE As String = "POP-S"
    ''' <summary>
    ''' This is a hyphenated document type, a String despite the g_i prefix.
    ''' </summary>
    Public Const g_iDOC_TYPE_TRX_MANAGER As String = "TRX-M"
    ''' <summary>
    ''' This is a hyphenated document type, a String despite the g_i prefix.
    ''' </summary>
    Public Const g_iDOC_TYPE_VIEW_MAINT As String = "VIEW-M"
    ''' <summary>
    ''' This is a hyphenated document type, a String despite the g_i prefix.
    ''' </summary>
    Public Const g_iDOC_TYPE_GENERIC_GRID As String = "GRID-G"
    ''' <summary>
    ''' This is the one document type with no hyphen.
    ''' </summary>
    Public Const g_iDOC_TYPE_FORM As String = "FORM"
    ''' <summary>
    ''' The record-type values are matched as whole strings.
    ''' </summary>
    Public Const g_sREC_TYPE_COND As String = "COND"
    ''' <summary>
    ''' "SQL" is a prefix of "SQL SCRIPT", so a StartsWith test for this value also matches
    ''' g_sREC_TYPE_SQL_SCRIPT.
    ''' </summary>
    Public Const g_sREC_TYPE_SQL As String = "SQL"
    ''' <summary>
    ''' The value is TRANSFER, not the IM_TRANSFER in the constant's name.
    ''' </summary>
    Public Const g_sREC_TYPE_IM_TRANSFER As String = "TRANSFER"
    ''' <summary>
    ''' This is a single-word record type.
    ''' </summary>
    Public Const g_sREC_TYPE_EMAIL As String = "EMAIL"
    ''' <summary>
    ''' This value contains a space, so the full text with the space is needed for a match.
    ''' </summary>
    Public Const g_sREC_TYPE_SQL_SCRIPT As String = "SQL SCRIPT"
    ''' <summary>
    ''' This value joins DOC and PRINT with no separator.
    ''' </summary>
    Public Const g_sREC_TYPE_DOC_TYPE_PRINT As String = "DOCPRINT"
    ''' <summary>
    ''' This value must stay equal to ONEPLACE. Changing one without the other breaks equality
    ''' between them.
    ''' </summary>
    Public Const g_sGROUP_TYPE_ONEPLACE As String = "ONEPLACE"
    ''' <summary>
    ''' This is a single-word group type.
    ''' </summary>
    Public Const g_sGROUP_TYPE_SEARCH As String = "SEARCH"
    ''' <summary>
    ''' This is a two-letter group type, unlike the longer group type words above.
    ''' </summary>
    Public Const g_sGROUP_TYPE_HANDHELD As String = "HH"
    ''' <summary>
    ''' This value and the next are upper-case single words.
    ''' </summary>
    Public Const g_sCRYSTAL As String = "CRYSTAL"
    ''' <summary>
    ''' This is a single-word upper-case value.
    ''' </summary>
    Public Const g_sNICELABEL As String = "NICELABEL"
    ''' <summary>
    ''' Numerically, DEVELOPER is 40, ADMINITRATOR 50, DEVELOPER_W_TRX 60 and FENBENEX_DEV 99. A
    ''' &gt;= check therefore ranks DEVELOPER_W_TRX above ADMINITRATOR, whatever the declaration
    ''' order.
    ''' </summary>
    Public Const g_iSECURITY_LEVEL_FENBENEX_DEV As Short = 99
    ''' <summary>
    ''' With these numbers, a check of at least 50 admits ADMINITRATOR, DEVELOPER_W_TRX and
    ''' FENBENEX_DEV, but not DEVELOPER.
    ''' </summary>
    Public Const g_iSECURITY_LEVEL_ADMINITRATOR As Short = 50
    ''' <summary>
    ''' A check of at least 40 admits all four levels. A check of at least 99 admits only
    ''' FENBENEX_DEV.
    ''' </summary>
    Public Const g_iSECURITY_LEVEL_DEVELOPER As Short = 40
    ''' <summary>
    ''' This level is declared last, but its value of 60 places it between ADMINITRATOR and
    ''' FENBENEX_DEV.
    ''' </summary>
    Public Const g_iSECURITY_LEVEL_DEVELOPER_W_TRX As Short = 60
    ''' <summary>
    ''' Each short code is followed by a longer text held in a separate constant, so changing one
    ''' string leaves the other unchanged.
    ''' </summary>
    Public Const g_sBOM_EXPLORER As String = "BOM_EXPLORER"
    ''' <summary>
    ''' This is the longer text paired by name with g_sBOM_EXPLORER.
    ''' </summary>
    Public Const g_sBOM_FULL As String = "BOM Explorer"
    ''' <summary>
    ''' This code follows the same NAME_EXPLORER form as g_sBOM_EXPLORER.
    ''' </summary>
    Public Const g_sPICKPACK_EXPLORER As String = "PICKPACK_EXPLORER"
    ''' <summary>
    ''' This is the longer text paired by name with g_sPICKPACK_EXPLORER.
    ''' </summary>
    Public Const g_sPICKPACK_FULL As String = "PickPack Explorer"
    ''' <summary>
    ''' This value is three capital letters.
    ''' </summary>
    Public Const g_sATP As String = "ATP"
    ''' <summary>
    ''' This is the longer text paired by name with g_sATP.
    ''' </summary>
    Public Const g_sATP_FULL As String = "Available to promise"
    ''' <summary>
    ''' These one-letter return codes must stay distinct from each other.
    ''' </summary>
    Public Const TRX_RTN_TYPE_STD_MESSAGE_BOX As String = "M"
    ''' <summary>
    ''' "A" is also the ALL_DATES code, so the value alone cannot show which set it came from.
    ''' </summary>
    Public Const TRX_RTN_TYPE_AUDIT_FORM As String = "A"
    ''' <summary>
    ''' "B" equals XML_INTERFACE_OPTION_BOTH, so the two compare equal as strings.
    ''' </summary>
    Public Const TRX_RTN_TYPE_COND_MSG_OR_AUDIT As String = "B"
    ''' <summary>
    ''' This value is the single letter N.
    ''' </summary>
    Public Const TRX_RTN_TYPE_NEITHER As String = "N"
#End Region

#Region "Macola Version Checking"
    ''' <summary>
    ''' The value is held as an Integer, so version checks are numeric. For example, 97500 compares
    ''' greater than 97400.
    ''' </summary>
    Public Const MACOLAES_INTRANSIT_UPGRADE_VERSION As Integer = 97400
#End Region

End Class
