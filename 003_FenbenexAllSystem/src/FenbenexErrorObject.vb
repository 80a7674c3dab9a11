''' <summary>
''' The details of the last error of a connection, shown to the user by frmErrorMessage
''' (ConnectionInfo.ShowErrorScreen). Every text starts empty, never Nothing, because the screen trims
''' each one.
''' </summary>
Public Class FenbenexErrorObject
    Public Property ErrorCode As Integer = 0
    Public Property UserFriendlyErrorMessage As String = ""
    Public Property TechnicalErrorMessage As String = ""
    Public Property HelpMessage As String = ""
    Public Property HyperTextHelp As String = ""
    Public Property ExtraInformation As String = ""
    Public Property ObjectName As String = ""
    Public Property Procedure As String = ""
    Public Property ReturnErrorCode As String = ""
    Public Property ReturnErrorPoint As String = ""
    Public Property ItemNumber As String = ""
    Public Property Location As String = ""
    Public Property BinNumber As String = ""
    Public Property SerialLot As String = ""
    Public Property OrderNo As String = ""
    Public Property ReturnQuantity As String = ""
End Class
