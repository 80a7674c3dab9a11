Imports System.Runtime.InteropServices
Module FontHelper
    Private Const WM_FONTCHANGE As Int32 = (&H1D)
    Private Const HWND_BROADCAST As Int32 = &HFFFF

    <DllImport("gdi32", EntryPoint:="AddFontResource")> _
    Public Function AddFontResource(ByVal lpFileName As String) As Int32

    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Public Function SendMessage(ByVal hWnd As Int32, ByVal Msg As UInt32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    End Function


    <DllImport("kernel32.dll", SetLastError:=True)> _
    Public Function WriteProfileString(ByVal lpszSection _
       As String, ByVal lpszKeyName As String, _
       ByVal lpszString As String) As Integer
    End Function

    Public Function InstallFont(ByVal sFontPath As String, _
                                ByVal sFontName As String, _
                            ByRef sRtnErr As String) As Int16
        Dim FileInfo As System.IO.FileInfo = New System.IO.FileInfo(sFontPath)
        Try
            InstallFont = 0

            If AddFontResource(sFontPath) = 0 Then
                InstallFont = -1
                sRtnErr = "The font could not be added: " & sFontPath
                Exit Function
            End If

            ' Register the font into the Windows API.
            ' This will make it accessible to Crystal Reports 
            ' and other programs that query the Windows Font Table.
            ' This does not copy any files. If you copy a new font 
            ' file to your fonts\ folder make sure to include this call.
            WriteProfileString("fonts", sFontName & " (TrueType)", _
               FileInfo.Name)

            SendMessage(HWND_BROADCAST, CUInt(WM_FONTCHANGE), 0, 0)

        Catch ex As Exception
            InstallFont = -1
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try

    End Function

End Module
