Public Class clsNetAPI32
    Private Structure SERVER_INFO_100
        Dim sv100_platform_id As Integer
        Dim sv100_name As IntPtr
    End Structure

    Private Const SV_TYPE_SQLSERVER As Short = &H4 'SQL server
    Private Const ERR_SUCCESS As Integer = 0
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const ERROR_NO_BROWSER_SERVERS_FOUND As Integer = 6118

    Private Declare Unicode Function NetServerEnum Lib "netapi32" Alias "NetServerEnum" (ByVal servername As IntPtr, ByVal level As Integer, ByRef bufptr As IntPtr, ByVal prefmaxlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByVal servertype As Integer, ByVal domain As IntPtr, ByVal resume_handle As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" Alias "NetApiBufferFree" (ByVal BufPtr As IntPtr) As Integer


    ''' <summary>
    ''' Lists servers that announce themselves as SQL Servers. colSQLServers is always replaced. It
    ''' stays empty when the call fails or finds nothing, and the function still returns True.
    ''' </summary>
    Public Function GetListOfServers(ByRef colSQLServers As Collection) As Boolean
        Dim ptrBuff As IntPtr = IntPtr.Zero
        Dim intLevel As Integer = 100
        Dim pBuf As IntPtr
        ' -1 lets NetServerEnum allocate as large a buffer as it needs.
        Dim intPrefmaxlen As Integer = -1
        Dim iEntriesRead As Integer, iTotalEntries As Integer
        Dim iResumeHandle As Integer = 0
        Dim si100 As SERVER_INFO_100
        Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(si100)
        Dim oRSS As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection
        colSQLServers = New Collection

        'These were stored as unicode strings...    
        Dim saRet As String()

        Dim i As Integer
        Dim iCnt As Integer

        ' Only a zero status is read. Any other code, including ERROR_MORE_DATA, leaves the list
        ' empty.
        If NetServerEnum(ptrBuff, intLevel, pBuf, intPrefmaxlen, iEntriesRead, iTotalEntries, SV_TYPE_SQLSERVER, Nothing, iResumeHandle) = 0 Then
            'NetServerEnum returns zero if successful

            'Loop through the unmanaged memory
            For iCnt = 0 To iEntriesRead - 1
                'Get the information from the buffer and store it as a managed structure.    
                si100 = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(New IntPtr(pBuf.ToInt64 + iSize * iCnt), GetType(SERVER_INFO_100)), SERVER_INFO_100)

                'Add the server name to the collection
                oRSS.Add(System.Runtime.InteropServices.Marshal.PtrToStringUni(si100.sv100_name))
            Next
        End If


        'Free the allocated memory   
        NetApiBufferFree(pBuf)

        'Dump the collection into the array
        ReDim saRet(oRSS.Count - 1)
        oRSS.CopyTo(saRet, 0)

        'We have them all so put in collection
        For i = 0 To saRet.GetUpperBound(0)
            colSQLServers.Add(saRet(i))
        Next

        Return True
    End Function


End Class
