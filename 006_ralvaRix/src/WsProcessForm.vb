''' <summary>
''' WsProcessForm
''' </summary>
Public Class WsProcessForm

    ''' <summary>
    ''' Plain public fields with no checks: until assigned, the strings and the DataSet are Nothing,
    ''' the Booleans False and AMFormType 0.
    ''' </summary>
    Public ProjectId As String
    Public FormId As String
    Public FormName As String
    Public FormDescription As String
    Public CategoryId As String
    Public CategoryName As String
    Public Enabled As Boolean
    Public Visible As Boolean

    Public FormDefinitionDataset As DataSet
    Public AMFormType As Integer

End Class
