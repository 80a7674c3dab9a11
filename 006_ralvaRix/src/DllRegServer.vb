''' <summary>
''' Registers or unregisters one COM DLL of an update (Register = 1) through DLLRegister.RegisterDLL,
''' which runs RegSvr32 on it.
''' </summary>
Public Class DllRegServer

    Private m_sFileName As String

    Public Sub New(ByVal sFileName As String)
        m_sFileName = sFileName
    End Sub

    ''' <summary>
    ''' Throws when the file is not there.
    ''' </summary>
    Public Sub Register()
        RunRegSvr32(False)
    End Sub

    Public Sub UnRegister()
        RunRegSvr32(True)
    End Sub

    Private Sub RunRegSvr32(ByVal bUnReg As Boolean)
        If Not IO.File.Exists(m_sFileName) Then
            Throw New IO.FileNotFoundException("File to register not found: " & m_sFileName, m_sFileName)
        End If
        DLLRegister.RegisterDLL(m_sFileName, bUnReg)
    End Sub

End Class
