Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs that a job opens while a test drives it on its own thread: each message box or
''' modal form is recorded in Seen ("Type: text") and closed with the answer chosen for it (by default a message
''' box's first button, and Cancel for other forms). WaitUntil pumps the thread's messages while a job's
''' background worker reports back.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private WithEvents oTimer As New Timer With {.Interval = 100}
    Private ReadOnly fAnswer As Func(Of Form, String, DialogResult)

    Public Sub New(Optional answer As Func(Of Form, String, DialogResult) = Nothing)
        fAnswer = answer
        oTimer.Start()
    End Sub

    Public Shared Function MessageText(oForm As Form) As String
        Dim oField As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(oField Is Nothing, oForm.Text, CStr(oField.GetValue(oForm)))
    End Function

    Public Function SeenText() As String
        Return String.Join(vbLf, Seen)
    End Function

    Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If oForm.Modal AndAlso oForm.Visible AndAlso Not oForm.IsDisposed Then
                Dim sText As String = MessageText(oForm)
                Seen.Add(oForm.GetType().Name & ": " & sText)
                Dim eResult As DialogResult = DialogResult.Cancel
                If fAnswer IsNot Nothing Then
                    eResult = fAnswer(oForm, sText)
                ElseIf oForm.GetType().Name = "MessageBoxForm" Then
                    Dim oButtons As Object = oForm.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm)
                    Dim oButton As Button = CType(oButtons, Button()).First(Function(b) b IsNot Nothing)
                    ' Mono's message box buttons may carry no DialogResult (OK, Yes): their click sets it.
                    If oButton.DialogResult = DialogResult.None Then oButton.PerformClick() : Continue For
                    eResult = oButton.DialogResult
                End If
                oForm.DialogResult = eResult
            End If
        Next
    End Sub

    Public Shared Function WaitUntil(fCondition As Func(Of Boolean), Optional iSeconds As Integer = 60) As Boolean
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do Until fCondition()
            If Now > dEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Stop()
        oTimer.Dispose()
    End Sub

End Class
