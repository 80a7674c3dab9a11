Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Public NotInheritable Class ComHelper
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Release COM interop object from the application domain
    ''' </summary>
    ''' <param name="oComObject">The COM object itself</param>
    Public Shared Sub ReleaseObject(ByVal oComObject As Object)
        ' ReleaseComObject lowers the runtime wrapper's count by one, so call this once per
        ' reference taken. Every exception is swallowed, including the ArgumentException thrown
        ' for an object that is not a COM object.
        Try

            'Initial check for null object.  This check is required to prevent the error
            'ArgumentNullException was unhandled. Value cannot be null. Parameter name: o
            If Not oComObject Is Nothing Then
                'Decrement the reference counter.  See below note (Microsoft 328863) 
                'in why this was done
                'Note: If this is a server side process, all COM reference counts must reach 0.
                'If not, the client will keep the COM server process active even after the client
                'has properly shut down.
                'This bug appears on SP4 and the server OS is on Windows 2000 or 2003
                'Since we HAVE reference counted up in our code, this has to happen to avoid a leak

                ReleaseComObject(oComObject)
            End If
        Catch ex As Exception
            'Do not do anything here since you'll get the error:
            'ArgumentNullException was unhandled. Value cannot be null. Parameter name: o
        End Try

    End Sub
End Class
