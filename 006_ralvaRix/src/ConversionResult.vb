''' <summary>
''' The outcome of converting one wsProcess record (ADConversion, FSConversion): which record, and
''' whether it was skipped, converted, or failed with a message.
''' </summary>
Public Class ConversionResult
    Public Property ProcessId As String = ""
    Public Property Name As String = ""
    Public Property IsSkipped As Boolean = False
    Public Property IsSuccessful As Boolean = False
    Public Property ResultMessage As String = ""
End Class
