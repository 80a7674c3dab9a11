''' <summary>
''' Holds a fixed group of option values, mostly enumerations plus two flags, and exposes them to
''' COM clients as read-only properties. Each public property just returns a private field. The
''' matching Friend setter is the only way to change that field, so code outside this assembly can
''' read the options but not alter them. Setters overwrite with no validation. Dispose releases
''' nothing; it only records that disposal happened.
''' </summary>
<ComClass(cPopSettings.ClassId, cPopSettings.InterfaceId, cPopSettings.EventsId)>
Public Class cPopSettings
    Implements IDisposable

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs fix the COM identity of the class, interface and events interface named in
    ''' ComClass; changing any of them breaks COM clients already bound to them.
    ''' </summary>
    Public Const ClassId As String = "d138d3cc-e8d3-4506-8ff7-1aee86b723b3"
    Public Const InterfaceId As String = "fca988f7-3a43-4768-b41a-f23104d6bac9"
    Public Const EventsId As String = "a54f8aa3-1a48-48fd-ae6e-bdcbc32699cc"
#End Region

    ''' <summary>
    ''' Becomes True on the first Dispose call and stays True on later calls.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Private c_eDefaultQtyOption As TrxEnums.PopDefaultQuantity = TrxEnums.PopDefaultQuantity.None
    Private c_eCompIssueProdWarning As TrxEnums.PopComponentIssueWarning = TrxEnums.PopComponentIssueWarning.None
    Private c_eCompOverIssueProdWarning As TrxEnums.PopComponentIssueCloseWarning = TrxEnums.PopComponentIssueCloseWarning.None
    Private c_eOverProductionWarning As TrxEnums.PopOverProductionWarning = TrxEnums.PopOverProductionWarning.None
    ''' <summary>
    ''' Defaults to True, unlike the backflush flag, so receipt into an existing lot is allowed
    ''' until SetAllowReceiptIntoExistingLotValue says otherwise.
    ''' </summary>
    Private c_bAllowReceiptIntoExistingLot As Boolean = True
    Private c_bIssueBackflushAtProduction As Boolean = False

    ''' <summary>
    ''' Friend, so only code in this assembly can create and fill an instance.
    ''' </summary>
    Friend Sub New()

    End Sub

    Public ReadOnly Property IssueBackflushAtProduction As Boolean
        Get
            Return c_bIssueBackflushAtProduction
        End Get
    End Property

    ''' <summary>
    ''' Friend setter: the only path that changes the value read by IssueBackflushAtProduction.
    ''' </summary>
    Friend Sub SetIssueBackflushAtProductionValue(eValue As Boolean)
        c_bIssueBackflushAtProduction = eValue
    End Sub


    Public ReadOnly Property AllowReceiptIntoExistingLot As Boolean
        Get
            Return c_bAllowReceiptIntoExistingLot
        End Get
    End Property

    Friend Sub SetAllowReceiptIntoExistingLotValue(eValue As Boolean)
        c_bAllowReceiptIntoExistingLot = eValue
    End Sub


    Public ReadOnly Property DefaultQtyOptions As TrxEnums.PopDefaultQuantity
        Get
            Return c_eDefaultQtyOption
        End Get
    End Property

    Friend Sub SetDefaultQtyOptionValue(eValue As TrxEnums.PopDefaultQuantity)
        c_eDefaultQtyOption = eValue
    End Sub

    Public ReadOnly Property CompIssueProdWarning As TrxEnums.PopComponentIssueWarning
        Get
            Return c_eCompIssueProdWarning
        End Get
    End Property

    Friend Sub SetCompIssueProdWarningValue(eValue As TrxEnums.PopComponentIssueWarning)
        c_eCompIssueProdWarning = eValue
    End Sub

    Public ReadOnly Property CompOverIssueProdWarning As TrxEnums.PopComponentIssueCloseWarning
        Get
            Return c_eCompOverIssueProdWarning
        End Get
    End Property

    Friend Sub SetCompOverIssueProdWarningValue(eValue As TrxEnums.PopComponentIssueCloseWarning)
        c_eCompOverIssueProdWarning = eValue
    End Sub

    Public ReadOnly Property OverProductionWarning As TrxEnums.PopOverProductionWarning
        Get
            Return c_eOverProductionWarning
        End Get
    End Property

    Friend Sub SetOverProductionWarningValue(eValue As TrxEnums.PopOverProductionWarning)
        c_eOverProductionWarning = eValue
    End Sub

    ''' <summary>
    ''' No resources are freed here; both the disposing and finalizer paths only set disposedValue.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(disposing As Boolean) above.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
