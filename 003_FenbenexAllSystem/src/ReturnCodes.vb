''' <summary>
''' Defines the integer status codes that methods return: zero for success, -1 for general failure,
''' other negative values for specific outcomes, and one positive code.
''' </summary>
Public Module ReturnCodes
    Public Const SUCCESSFUL = 0
    Public Const FAILED = -1
    ' The names TrxCommon uses for the same two codes.
    Public Const goodReturnCode = SUCCESSFUL
    Public Const badReturnCode = FAILED
    Public Const FAILED_FRIENDLY_MSG = -11
    Public Const RULE_QUESTION = -12
    Public Const WARNING = -10
    Public Const FENBENEX_SECURITY_NOT_FOUND = -5
    Public Const RECORD_LOCKED_BY_ANOTHER_USER = -2
    Public Const UNRESOLVEABLE_ERROR = -3
    Public Const SHUT_DOWN = -4
    Public Const FENBENEX_TRX_INPROCESS = -99
    Public Const NOT_FOUND = -100
    Public Const ITEM_QTY_PER_CHECK_FAILED = -101
    Public Const USER_CANCEL = -102
    ''' <summary>
    ''' This value lies far below every other code here, so a range test over the small negative
    ''' codes does not include it.
    ''' </summary>
    Public Const DUPLICATE_KEY = -2146232060
    Public Const NO_DOCUMENTS_DEFINED = -150
    Public Const BINS_REQUIRED = -200
    Public Const BIN_REQUIRED_TARGET = -210

    Public Const MUST_DECLARE_VARIABLE = 137

    ' SAP addin specific return codes
    Public Const HANDLED_ERROR As Short = -300
    Public Const REDIRECT_TO_UI = -399

End Module
