' Builds a list of SQL Server machine names for the caller, first through SQL-DMO COM automation
' and, if that path throws, through the Win32 NetServerEnum call. GetListOfServers appends SQL-DMO
' results to the collection passed in. The fallback replaces that collection with a new one. The
' SERVER_INFO_100 structure and the two netapi32 declarations serve to read and release the buffer
' NetServerEnum allocates, and both paths return True.
Imports System.Runtime.InteropServices
Public Class clsNetAPI32
    'Do some Error Trapping
    Private Const SV_TYPE_SQLSERVER As Short = &H4
    Private Const ERR_SUCCESS As Integer = 0
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const ERROR_NO_BROWSER_SERVERS_FOUND As Integer = 6118
    ''' <summary>
    ''' Mirrors the native level-100 record: a platform id followed by a pointer to the Unicode
    ''' server name, laid out sequentially so PtrToStructure can read it.
    ''' </summary>
    Private Structure SERVER_INFO_100
        Dim sv100_platform_id As Integer
        Dim sv100_name As IntPtr
    End Structure 'SERVER_INFO_100

    ''' <summary>
    ''' Declared Unicode so the wide-character entry point is used, matching the PtrToStringUni read
    ''' of each name.
    ''' </summary>
    Private Declare Unicode Function NetServerEnum Lib "netapi32" Alias "NetServerEnum" (ByVal servername As IntPtr, ByVal level As Integer, ByRef bufptr As IntPtr, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal servertype As Integer, ByVal domain As IntPtr, ByVal resume_handle As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" Alias "NetApiBufferFree" (ByVal BufPtr As IntPtr) As Integer

    Private Sub ShowServerInstances()

    End Sub

    Public Function GetListOfServers(ByRef colSQLServers As Collection) As Boolean

        Dim lRtnCode As Integer, lBufPtr As IntPtr, lServerInfo100 As SERVER_INFO_100
        Dim lEntriesRead As Integer, lTotalEntries As Integer
        Dim lLevel As Integer, lResumeHandle As Integer
        Dim lPrefMaxLen As Integer, lCurrentEntry As Integer
        Dim objSQLServer2 As Object
        Dim objSQLApp2 As Object, objSqlServersList As Object, intListCount As Short
        Dim intLoop As Short, strCurrentServer As String
        Dim icount As Integer, iRetCode As Integer, colServersList As System.Collections.Specialized.StringCollection
        Dim arrServers() As String, ix As Integer

        Try
            ' Late-bound COM; if SQL-DMO is not registered, CreateObject throws and control moves
            ' to the NetServerEnum fallback.
            objSQLApp2 = CreateObject("SQLDMO.Application")
            intLoop = 0
            strCurrentServer = ""

            'Now, we've collected a list of AVAILABLE servers,
            'you can use this list to collect the active servers,
            ' then use the active servers to bind your SDMO APP.
            objSqlServersList = objSQLApp2.ListAvailableSQLServers
            intListCount = objSqlServersList.Count
            intLoop = 1
            ' The SQL-DMO list is 1-based, hence the loop from 1 to Count.
            Do Until intLoop > intListCount
                strCurrentServer = objSqlServersList.Item(intLoop)
                ' The (LOCAL) alias is replaced by the machine's host name, found by connecting
                ' with Windows authentication; a failed connection also sends control to the
                ' fallback.
                If strCurrentServer.Trim.ToUpper = "(LOCAL)" Then

                    objSQLServer2 = New Object
                    objSQLServer2 = CreateObject("SQLDMO.SQLServer")

                    objSQLServer2.LoginSecure = True
                    objSQLServer2.Connect(strCurrentServer)
                    strCurrentServer = objSQLServer2.HostName
                    objSQLServer2.DisConnect()
                    objSQLServer2 = Nothing

                End If
                colSQLServers.Add(strCurrentServer)
                intLoop = intLoop + 1
            Loop
            GetListOfServers = True
            Exit Function
        Catch ex As Exception
            GoTo Cont_Process
        End Try

Cont_Process:

        lRtnCode = 0
        lBufPtr = Nothing
        lLevel = 100
        lEntriesRead = 0
        lTotalEntries = 0
        ' -1 asks the API to allocate a buffer large enough for all entries in one call.
        lPrefMaxLen = -1
        lCurrentEntry = 0
        lResumeHandle = 0
        colServersList = New System.Collections.Specialized.StringCollection()
        ' The caller's collection is replaced here, so names added by the SQL-DMO loop before it
        ' threw are dropped.
        colSQLServers = New Collection
        lRtnCode = NetServerEnum(Nothing, _
                                  lLevel, _
                                  lBufPtr, _
                                  lPrefMaxLen, _
                                  lEntriesRead, _
                                  lTotalEntries, _
                                  SV_TYPE_SQLSERVER, _
                                  Nothing, _
                                  lResumeHandle)
        ' Only a success code reads entries; any other code leaves the list empty, and the method
        ' still returns True.
        If lRtnCode = ERR_SUCCESS Then
            For icount = 0 To lEntriesRead - 1
                ' Each record sits Marshal.SizeOf bytes after the previous one: in a 64-bit
                ' process the record is 16 bytes, so entry 2 is read at lBufPtr + 32.
                lServerInfo100 = Marshal.PtrToStructure(New IntPtr(lBufPtr.ToInt64() + (lCurrentEntry * Marshal.SizeOf(lServerInfo100))), _
                                                        GetType(SERVER_INFO_100))
                colServersList.Add(Marshal.PtrToStringUni(lServerInfo100.sv100_name))
                lCurrentEntry = lCurrentEntry + 1
            Next
        End If
        ' The buffer is freed only after each name has been copied into a managed string.
        iRetCode = NetApiBufferFree(lBufPtr)

        ' With no names, ReDim gives an empty array whose upper bound is -1, so the copy loop
        ' below does not run.
        ReDim arrServers(colServersList.Count - 1)
        colServersList.CopyTo(arrServers, 0)
        For ix = 0 To arrServers.GetUpperBound(0)

            colSQLServers.Add(arrServers(ix))

        Next
        GetListOfServers = True
    End Function
End Class
