Imports Microsoft.Win32

''' <summary>
''' Reads (and on request writes) one registry value.
''' </summary>
Public Class RegistryFunctions
    Implements IDisposable

    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Returns the value sValueName of the key sKeyPath under eHive, or oDefault when the key or the
    ''' value is missing or cannot be read. With bWriteValue True, oNewValue is written first (the key
    ''' is created when missing) and then returned.
    ''' </summary>
    Public Function RegValue(ByVal eHive As RegistryHive, ByVal sKeyPath As String, ByVal sValueName As String, ByVal oDefault As Object, _
                             ByVal bWriteValue As Boolean, ByVal oNewValue As Object) As Object
        Try
            Dim oBase As RegistryKey = Registry.CurrentUser
            Select Case eHive
                Case RegistryHive.LocalMachine : oBase = Registry.LocalMachine
                Case RegistryHive.ClassesRoot : oBase = Registry.ClassesRoot
                Case RegistryHive.Users : oBase = Registry.Users
                Case RegistryHive.CurrentConfig : oBase = Registry.CurrentConfig
            End Select
            If bWriteValue Then
                Using oKey As RegistryKey = oBase.CreateSubKey(sKeyPath.Trim("\"c))
                    oKey.SetValue(sValueName, oNewValue)
                End Using
            End If
            Using oKey As RegistryKey = oBase.OpenSubKey(sKeyPath.Trim("\"c), False)
                If oKey Is Nothing Then Return oDefault
                Return oKey.GetValue(sValueName, oDefault)
            End Using
        Catch ex As Exception
            Return oDefault
        End Try
    End Function

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
