''' <summary>
''' The licence attachments of a TrxCommon: holds the connection that TrxCommon.Connection hands on.
''' </summary>
Public Class cLicenseAttachments
    Implements IDisposable

    Private c_oConnectionInfo As ConnectionInfo
    Private disposedValue As Boolean = False

    Public Function Connection(ByRef oConnectionInfo As ConnectionInfo) As Integer
        c_oConnectionInfo = oConnectionInfo
        Return goodReturnCode
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                c_oConnectionInfo = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
