Imports System.Runtime.InteropServices

''' <summary>
''' This registers a user ODBC data source for label printing through odbccp32.dll.
''' </summary>
Module modDataSource

    ''' <summary>
    ''' Only ODBC_ADD_DSN and ODBC_REMOVE_DSN are passed below, which makes these user DSNs
    ''' rather than system DSNs.
    ''' </summary>
    Private Const ODBC_ADD_DSN As Integer = 1
    Private Const ODBC_CONFIG_DSN As Integer = 2
    Private Const ODBC_REMOVE_DSN As Integer = 3
    Private Const ODBC_ADD_SYS_DSN As Integer = 4
    Private Const ODBC_CONFIG_SYS_DSN = 5
    Private Const ODBC_REMOVE_SYS_DSN = 6
    Private Const ODBC_REMOVE_DEFAULT_DSN = 7

    ''' <summary>
    ''' The primary DSN uses the "SQL Server" driver and the secondary DSN uses "SQL Native
    ''' Client".
    ''' </summary>
    Private Const DSN_NAME As String = "FenbeNex"
    Private Const DSN_NAME2 As String = "FenbeNex2"
    Private Const DRIVER_NAME As String = "SQL Server"
    Private Const DRIVER_NAME2 As String = "SQL Native Client"
    Private Const DSN_DESCRIPTION As String = "Fenbenex ODBC link for NiceLabel"
    ' -----------------------------------------------------------------
    ' Authentication methods.
    ' -----------------------------------------------------------------
    Private Const AUTHENTICATION_MODE_SQL As String = "TRUSTED_CONNECTION=NO"
    Private Const AUTHENTICATION_MODE_NT As String = "TRUSTED_CONNECTION=YES"

    ''' <summary>
    ''' Passing 0 as hwndParent tells the ODBC installer not to show any dialog.
    ''' </summary>
    Public Declare Auto Function SQLConfigDataSource Lib "odbccp32.dll" Alias "SQLConfigDataSource" (ByVal hwndParent As Integer, _
    ByVal fRequest As Integer, _
    ByVal lpszDriver As String, _
    ByVal lpszAttributes As String) As Long

    ''' <summary>
    ''' The attributes are key=value pairs, each ending in a NUL, with an extra NUL at the end.
    ''' For example:
    ''' "DSN=FenbeNex\0SERVER=srv\0DESCRIPTION=...\0DATABASE=db\0TRUSTED_CONNECTION=NO\0\0". This
    ''' returns the API result, or -1 with sRtnErrMsg set if an exception occurs.
    ''' </summary>
    Public Function CreateSQLServerDSN(ByVal ServerName As String, ByVal Database As String, ByVal bPrimaryDSN As Boolean, ByRef sRtnErrMsg As String) As Long
        Dim lpszAttributes As String = String.Empty
        Dim AttributesBuffer As New System.Text.StringBuilder
        Try
            ' -----------------------------------------------------------------
            ' Construct property list that specify options for the new DSN.
            ' -----------------------------------------------------------------
            ' Specify name of the 
            ' data source.
            If bPrimaryDSN = True Then
                AttributesBuffer.Append("DSN=")
                AttributesBuffer.Append(DSN_NAME)
            Else
                AttributesBuffer.Append("DSN=")
                AttributesBuffer.Append(DSN_NAME2)
            End If

            ' The NUL separates this pair from the next one.
            AttributesBuffer.Append(ControlChars.NullChar)
            ' Specify name of the SQL Server.
            AttributesBuffer.Append("SERVER=")
            AttributesBuffer.Append(ServerName.Trim)
            AttributesBuffer.Append(ControlChars.NullChar)
            ' Specify description of the data source.
            AttributesBuffer.Append("DESCRIPTION=")
            AttributesBuffer.Append(DSN_DESCRIPTION)
            AttributesBuffer.Append(ControlChars.NullChar)
            ' Specify initial database (skip this line if no need to specify explicitly)
            AttributesBuffer.Append("DATABASE=")
            AttributesBuffer.Append(Database.Trim)
            AttributesBuffer.Append(ControlChars.NullChar)
            ' specify authentication mode.
            AttributesBuffer.Append(AUTHENTICATION_MODE_SQL)
            AttributesBuffer.Append(ControlChars.NullChar)
            ' terminate with a null
            AttributesBuffer.Append(ControlChars.NullChar)
            lpszAttributes = AttributesBuffer.ToString()

            ' -----------------------------------------------------------------
            ' Delete the data source. Ignore errors.
            ' -----------------------------------------------------------------
            If bPrimaryDSN = True Then
                ' The existing DSN is removed first so that a re-run replaces it. The delete
                ' result is ignored, so a missing DSN does not stop creation. The literal name
                ' here must match DSN_NAME, and the one below must match DSN_NAME2.
                DeleteDSN(DRIVER_NAME, "DSN=FenbeNex" & Chr(0) & Chr(0))
                Return CreateDSN(DRIVER_NAME, lpszAttributes)
            Else
                DeleteDSN(DRIVER_NAME2, "DSN=FenbeNex2" & Chr(0) & Chr(0))
                Return CreateDSN(DRIVER_NAME2, lpszAttributes)
            End If

        Catch ex As Exception
            sRtnErrMsg = "CreateSQLServerDSN:" & ex.Message
            Return -1
        End Try
    End Function
    Private Function CreateDSN(ByVal sDriver As String, ByVal sAttributes As String) As Long
        Return (SQLConfigDataSource(0, ODBC_ADD_DSN, sDriver, sAttributes) And &HFFFFFFFFL)
    End Function
    Private Function DeleteDSN(ByVal sDriver As String, ByVal sAttributes As String) As Long
        Return (SQLConfigDataSource(0, ODBC_REMOVE_DSN, sDriver, sAttributes) And &HFFFFFFFFL)
    End Function

End Module
