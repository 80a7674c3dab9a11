' Records and checks row locks in a MACLOCKS table held in a separate SQL Server database, so that
' one session can see which rows another session holds. The constructor prebuilds a set of
' parameterised commands. Connection must then supply the server name, connection string and
' session id, which the other methods stamp into those commands before the lock processor runs
' them. A lock is found by server, database, table and row id whoever owns it. It is attributed to
' this instance when its SessionID equals the current session id. Methods return 0 for success and
' -1 for failure, with details in a ByRef message.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

''' <summary>
''' Exposes the class to COM under the three identifiers declared below, so COM clients create it
''' through its class id.
''' </summary>
<ComClass(MacLockFunctions.ClassId, MacLockFunctions.InterfaceId, MacLockFunctions.EventsId)>
Public Class MacLockFunctions

    Public Const ClassId As String = "b107868b-105f-418c-863f-e81a6128d41d"
    Public Const InterfaceId As String = "76ff0fa1-3ec6-49c7-b734-44f34c262a3a"
    Public Const EventsId As String = "77669e28-da43-4d2e-b45e-c327497e458c"

    ''' <summary>
    ''' Runs every command in this class against the lock database; its connection string is only
    ''' set in Connection.
    ''' </summary>
    Private g_oSQLMacLockProcessor As New cSqlProcessorMacLock(TrxEnums.DatabaseType.Maclock)

    ''' <summary>
    ''' Session id written into inserted locks and compared against the owner of a found lock; it
    ''' stays 0 until Connection or Spid sets it.
    ''' </summary>
    Private c_iSpid As Integer = 0

    Private c_oDataConnection As ConnectionInfo
    Private c_eVersion As TrxEnums.MacolaVersion = TrxEnums.MacolaVersion.VersionES

    ''' <summary>
    ''' The command objects below are built once by CreateQueries and reused; each call overwrites
    ''' their parameter values, so two calls at once on one instance would overwrite each other's
    ''' values.
    ''' </summary>
    Private c_oCmdInsert As New System.Data.SqlClient.SqlCommand
    Private c_oCmdRead As New System.Data.SqlClient.SqlCommand
    Private c_oCmdDelete As New System.Data.SqlClient.SqlCommand
    Private c_oCmdDeleteIdOnly As New System.Data.SqlClient.SqlCommand
    Private c_oCmdSpecialDelete As New System.Data.SqlClient.SqlCommand
    Private c_oCmdDeleteWithRowID As New System.Data.SqlClient.SqlCommand

    ''' <summary>
    ''' Building the queries here means every command exists before Connection is called; the status
    ''' CreateQueries returns is not checked here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        CreateQueries()

    End Sub

    Public Property Spid() As Integer
        Get

            Return c_iSpid
        End Get
        Set(value As Integer)

            c_iSpid = value
        End Set
    End Property

    ''' <summary>
    ''' Copies connection details into this instance and always returns 0; it replaces any session
    ''' id set earlier through Spid, and the lock methods rely on the server name and connection
    ''' string stored here.
    ''' </summary>
    Public Function Connection(ByRef oDataConnection As ConnectionInfo) As Integer

        c_oDataConnection = oDataConnection
        c_eVersion = oDataConnection.MacolaVersion
        g_oSQLMacLockProcessor.MacLockConnString = oDataConnection.MacLockConnectionString
        c_iSpid = oDataConnection.SessionId

        Return 0

    End Function


    ''' <summary>
    ''' Fills the text and parameter list of every shared command. Each parameter collection is
    ''' cleared first, so a repeat call, as InsertLockRecord makes when the insert text is blank,
    ''' does not add duplicate parameters. It returns -1 if building throws and, having no explicit
    ''' success return, 0 otherwise.
    ''' </summary>
    Private Function CreateQueries() As Integer

        Dim sSQL As String = ""

        Try

            'INSERT QUERY
            sSQL = "INSERT INTO MACLOCKS(SessionID, ServerName, "
            sSQL &= "DBName, TableName, RowID)"
            sSQL &= "VALUES(@SessionID, @ServerName, @DBName, "
            sSQL &= "@TableName, @RowID)"

            c_oCmdInsert.CommandText = sSQL
            Dim oInsParams As System.Data.SqlClient.SqlParameterCollection = c_oCmdInsert.Parameters
            oInsParams.Clear()
            ' The declared sizes bound the values sent: SqlClient cuts longer strings to 50 or 255
            ' characters before they reach the table.
            oInsParams.Add("@SessionID", System.Data.SqlDbType.Int, 4)
            oInsParams.Add("@ServerName", System.Data.SqlDbType.Char, 50)
            oInsParams.Add("@DBName", System.Data.SqlDbType.Char, 50)
            oInsParams.Add("@TableName", System.Data.SqlDbType.Char, 50)
            oInsParams.Add("@RowID", System.Data.SqlDbType.Char, 255)

            'READ QUERY
            sSQL = "SELECT * FROM MACLOCKS "
            sSQL &= "Where "
            sSQL &= "ServerName = @ServerName and "
            sSQL &= "DBName = @DBName and "
            sSQL &= "TableName = @TableName and "
            sSQL &= "RowID = @RowID"

            c_oCmdRead.CommandText = sSQL
            Dim oReadParams As System.Data.SqlClient.SqlParameterCollection = c_oCmdRead.Parameters
            oReadParams.Clear()
            oReadParams.Add("@ServerName", System.Data.SqlDbType.Char, 50)
            oReadParams.Add("@DBName", System.Data.SqlDbType.Char, 50)
            oReadParams.Add("@TableName", System.Data.SqlDbType.Char, 50)
            oReadParams.Add("@RowID", System.Data.SqlDbType.Char, 255)

            'DELETE QUERY - DELETE WITH RowID
            sSQL = "DELETE FROM MACLOCKS "
            sSQL &= "Where SessionID = @SessionID and "
            sSQL &= "ServerName = @ServerName and "
            sSQL &= "DBName = @DBName and "
            sSQL &= "TableName = @TableName and "
            sSQL &= "RowID = @RowID"

            c_oCmdDeleteWithRowID.CommandText = sSQL
            Dim oDeleteParamsWithRowID As System.Data.SqlClient.SqlParameterCollection = c_oCmdDeleteWithRowID.Parameters
            oDeleteParamsWithRowID.Clear()
            oDeleteParamsWithRowID.Add("@SessionID", System.Data.SqlDbType.Int, 4)
            oDeleteParamsWithRowID.Add("@ServerName", System.Data.SqlDbType.Char, 50)
            oDeleteParamsWithRowID.Add("@DBName", System.Data.SqlDbType.Char, 50)
            oDeleteParamsWithRowID.Add("@TableName", System.Data.SqlDbType.Char, 50)
            oDeleteParamsWithRowID.Add("@RowID", System.Data.SqlDbType.Char, 255)

            'DELETE QUERY - DELETE WITH NO RowID
            sSQL = "DELETE FROM MACLOCKS "
            sSQL &= "Where SessionID = @SessionID and "
            sSQL &= "ServerName = @ServerName and "
            sSQL &= "DBName = @DBName and "
            sSQL &= "TableName = @TableName"

            c_oCmdDelete.CommandText = sSQL
            Dim oDeleteParams As System.Data.SqlClient.SqlParameterCollection = c_oCmdDelete.Parameters
            oDeleteParams.Clear()
            oDeleteParams.Add("@SessionID", System.Data.SqlDbType.Int, 4)
            oDeleteParams.Add("@ServerName", System.Data.SqlDbType.Char, 50)
            oDeleteParams.Add("@DBName", System.Data.SqlDbType.Char, 50)
            oDeleteParams.Add("@TableName", System.Data.SqlDbType.Char, 50)

            'DELETE QUERY - DELETE ALL RECORDS BASED ON ID Number only.
            sSQL = "DELETE FROM MACLOCKS "
            sSQL &= "Where SessionID = @SessionID and rowID <> 'TRX'"

            c_oCmdDeleteIdOnly.CommandText = sSQL
            Dim oDeleteParamsIdOnly As System.Data.SqlClient.SqlParameterCollection = c_oCmdDeleteIdOnly.Parameters
            oDeleteParamsIdOnly.Clear()
            oDeleteParamsIdOnly.Add("@SessionID", System.Data.SqlDbType.Int, 4)

            'DELETE QUERY
            sSQL = "DELETE FROM MACLOCKS "

            sSQL &= "Where SessionID < 0 and "
            sSQL &= "DBName = @DBName and "
            sSQL &= "TableName = @TableName"

            c_oCmdSpecialDelete.CommandText = sSQL
            Dim oSpecialDeleteParams As System.Data.SqlClient.SqlParameterCollection = c_oCmdSpecialDelete.Parameters
            oSpecialDeleteParams.Clear()
            oSpecialDeleteParams.Add("@DBName", System.Data.SqlDbType.Char, 50)
            oSpecialDeleteParams.Add("@TableName", System.Data.SqlDbType.Char, 50)

        Catch Excep As System.Exception

            Return (-1)

        End Try

    End Function

    ' CTS-Full-Version-Start 

    Public Function LookForLockRecord(ByVal sTableName As String, ByVal sDatabase As String, ByVal sRowID As String,
                                  ByRef bRtnRecordFound As Boolean, ByRef bRtnLockedByThisUser As Boolean, ByRef sRtnErrMsg As String) As Long

        ' Overload for callers that do not need blocking details; the details are still collected,
        ' then discarded.
        Dim sRtnBlockingSessionInformation As String = ""
        Return LookForLockRecord(sTableName, sDatabase, sRowID, bRtnRecordFound, bRtnLockedByThisUser, sRtnBlockingSessionInformation, sRtnErrMsg)

    End Function

    ''' <summary>
    ''' Returns 0 whether or not a lock exists; bRtnRecordFound and bRtnLockedByThisUser carry the
    ''' answer, and -1 means the lookup itself failed.
    ''' </summary>
    Public Function LookForLockRecord(ByVal sTableName As String, ByVal sDatabase As String, ByVal sRowID As String,
                                  ByRef bRtnRecordFound As Boolean, ByRef bRtnLockedByThisUser As Boolean,
                                  ByRef sRtnBlockingSessionInformation As String, ByRef sRtnErrMsg As String) As Long

        Try

            Dim oMacLocksRow As DataRow = Nothing


            bRtnLockedByThisUser = False
            bRtnRecordFound = False
            sRtnBlockingSessionInformation = ""

            With c_oCmdRead.Parameters
                .Item("@ServerName").Value = c_oDataConnection.ServerRealName
                .Item("@DBName").Value = sDatabase
                .Item("@TableName").Value = sTableName
                .Item("@RowID").Value = sRowID
            End With

            ' Preset to True and passed ByRef, so its final value is whatever ReturnSingleRow
            ' leaves in it.
            bRtnRecordFound = True
            ' A non-zero processor status stops here, before oMacLocksRow is read.
            If g_oSQLMacLockProcessor.ReturnSingleRow(c_oCmdRead, False, oMacLocksRow, bRtnRecordFound, sRtnErrMsg) <> 0 Then
                Return -1
            End If

            If bRtnRecordFound = True Then

                Dim iLockingSessionID As Integer = 0

                ' A null owner counts as session 0, which matches this instance only while c_iSpid
                ' is still 0. Example: a row owned by session 57 with c_iSpid 57 sets
                ' bRtnLockedByThisUser; with c_iSpid 63, owner 57 is looked up as the blocker.
                iLockingSessionID = IIf(IsDBNull(oMacLocksRow("SessionID")) = True, 0, oMacLocksRow("SessionID"))
                If iLockingSessionID = c_iSpid Then
                    bRtnLockedByThisUser = True
                Else
                    bRtnLockedByThisUser = False
                    ' Its status is not checked, so the method still returns 0 even if this lookup
                    ' wrote an error into sRtnErrMsg.
                    GetBlockingSessionInformation(iLockingSessionID, sRtnBlockingSessionInformation, sRtnErrMsg)
                End If

            End If

            Return 0

        Catch Excep As System.Exception

            sRtnErrMsg = Excep.Message
            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Builds a readable description of the blocking session. Every path yields at least the
    ''' session id, e.g. "Blocked By SessionID: 57". Host, login and program names are added on
    ''' separate lines when the session row is found.
    ''' </summary>
    Private Function GetBlockingSessionInformation(iSessionID As Integer, ByRef sRtnBlockingSessionInformation As String, ByRef sRtnErrMsg As String) As Integer

        'This function will return the information on the user causing the blocking.

        Dim iRetStatus As Integer = 0
        Dim bRecordFound As Boolean = False
        Dim oBlockingSessionInformationRow As DataRow = Nothing

        Try

            Using oSessionInformationCmd As New SqlCommand()
                oSessionInformationCmd.CommandText = GetBlockingSessionInformationSQL()
                oSessionInformationCmd.Parameters.AddWithValue("@spid", iSessionID)

                ' Runs through the lock processor, so sys.sysprocesses is read on the lock
                ' database's server, where the owner id stored in MACLOCKS is matched as a spid.
                iRetStatus = g_oSQLMacLockProcessor.ReturnSingleRow(oSessionInformationCmd, False, oBlockingSessionInformationRow, bRecordFound, sRtnErrMsg)

                If iRetStatus = 0 AndAlso bRecordFound = True AndAlso oBlockingSessionInformationRow IsNot Nothing Then

                    sRtnBlockingSessionInformation = "Blocked By SessionID: " & iSessionID.ToString() & Environment.NewLine & "Host Name: " & If(IsDBNull(oBlockingSessionInformationRow("hostname")), "", oBlockingSessionInformationRow("hostname").ToString.Trim()) &
                                              Environment.NewLine & "Login Name: " & If(IsDBNull(oBlockingSessionInformationRow("loginame")), "", oBlockingSessionInformationRow("loginame").ToString.Trim()) &
                                   Environment.NewLine & "Program Name: " & If(IsDBNull(oBlockingSessionInformationRow("program_name")), "", oBlockingSessionInformationRow("program_name").ToString.Trim())
                Else

                    sRtnBlockingSessionInformation = "Blocked By SessionID: " & iSessionID.ToString()

                End If

            End Using

        Catch excep As Exception

            ' An exception degrades to the short form; the returned status is whatever was set
            ' before the failure, possibly 0.
            sRtnBlockingSessionInformation = "Blocked By SessionID: " & iSessionID.ToString()

        End Try

        Return iRetStatus

    End Function

    Private Function GetBlockingSessionInformationSQL() As String


        ' sys.sysprocesses is SQL Server's per-connection view; its name columns are fixed width,
        ' hence the trims above.
        Return "select hostname,loginame, program_name from sys.sysprocesses where spid = @spid "


    End Function


    ' CTS-Full-Version-End

    Public Function DeleteRecord(ByVal sDatabase As String, ByVal sTableName As String, ByVal sRowID As String, ByRef sRtnErrMsg As String) As Integer

        ' Releases one row lock held by this session; arguments are database, table, row, unlike
        ' the table-first overload below. Deleting nothing still counts as success, and success
        ' returns 0 through the function's default value.
        Try

            Dim iSQLRetVal As Short = 0

            With c_oCmdDeleteWithRowID.Parameters
                .Item("@SessionID").Value = c_iSpid
                .Item("@ServerName").Value = c_oDataConnection.ServerRealName
                .Item("@DBName").Value = sDatabase
                .Item("@TableName").Value = sTableName
                .Item("@RowID").Value = sRowID
            End With

            If g_oSQLMacLockProcessor.ProcessSQL(c_oCmdDeleteWithRowID, False, iSQLRetVal, sRtnErrMsg) <> 0 Then
                Return -1
            End If

        Catch excep As Exception

            sRtnErrMsg = excep.Message
            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Bulk release for this session. It is skipped when c_iSpid is 0, so an unset session never
    ''' removes rows, and both the skip and success return 0.
    ''' </summary>
    Public Function DeleteAllForUsedSessionId(ByRef sRtnErrMsg As String) As Integer

        Try

            Dim iDeleted As Integer = 0

            With c_oCmdDeleteIdOnly.Parameters
                If c_iSpid <> 0 Then

                    .Item("@SessionID").Value = c_iSpid
                    If g_oSQLMacLockProcessor.ProcessSQL(c_oCmdDeleteIdOnly, False, iDeleted, sRtnErrMsg) <> 0 Then
                        Return -1
                    End If

                End If
            End With

        Catch excep As Exception

            sRtnErrMsg = excep.Message
            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Releases all of this session's locks on one table; arguments are table then database. Only
    ''' exceptions get the class and method prefix; processor errors pass through unchanged.
    ''' </summary>
    Public Function DeleteRecord(ByVal sTableName As String, ByVal sDatabase As String, ByRef sRtnErrMsg As String) As Integer

        Try

            Dim iSQLRetVal As Integer = 0

            With c_oCmdDelete.Parameters
                .Item("@SessionID").Value = c_iSpid
                .Item("@ServerName").Value = c_oDataConnection.ServerRealName
                .Item("@DBName").Value = sDatabase
                .Item("@TableName").Value = sTableName
            End With
            If g_oSQLMacLockProcessor.ProcessSQL(c_oCmdDelete, False, iSQLRetVal, sRtnErrMsg) <> 0 Then
                Return -1
            End If

        Catch Excep As Exception

            sRtnErrMsg = "MacLockFunctions: DeleteRecord: " & Excep.Message
            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Turns a user name into a negative number built from character codes. Example: "abc" is
    ''' trimmed and uppercased to "ABC", padded to "ABC ", giving codes 65, 66, 67, 32, which are
    ''' joined as "65666732" and negated to -65666732. Names longer than four characters use only
    ''' their first four.
    ''' </summary>
    Private Function GetUserSessionNo(ByVal sUserName As String) As Integer

        Dim iCnt As Short
        Dim iAscI As Short
        Dim sAnsi As String

        Try

            iCnt = 0
            iAscI = 0
            sAnsi = ""
            sUserName = sUserName.Trim.ToUpper
            If sUserName.Length > 4 Then
                sUserName = sUserName.Substring(0, 4).ToUpper
            End If
            sUserName = sUserName.PadRight(4, Chr(32))
            For iCnt = 0 To 3
                iAscI = Asc(sUserName.Substring(iCnt, 1))
                sAnsi = sAnsi & iAscI.ToString.Trim
            Next
            ' Val parses the joined digits as a Double; four three-digit codes, as in "{{{{"
            ' giving 123123123123, exceed the Integer range, so CInt throws and the catch returns
            ' -9999.
            GetUserSessionNo = CInt(Val(sAnsi) * -1)

        Catch Excep As Exception

            GetUserSessionNo = -9999

        End Try

    End Function

    ' CTS-Full-Version-Start 
    Public Function InsertLockRecord(ByVal sTableName As String, ByVal sDatabase As String,
        ByVal sRowID As String, ByRef iRtnRecordsInserted As Integer,
        ByRef iRtnSessionIDUsed As Integer, ByRef sRtnErrMsg As String) As Long

        ' Writes a lock for this session, retrying while no row is inserted. It returns 0 only
        ' when a row went in, otherwise -1 with a prefixed message; iRtnSessionIDUsed reports the
        ' session id stamped on the lock.
        Try

            Dim iSQLRetVal As Integer
            Dim iRetry As Short = 0

            iRtnRecordsInserted = 0
            iSQLRetVal = 0
            iRtnSessionIDUsed = c_iSpid

            ' Rebuilds the commands if the insert text is blank, so the insert still has its text
            ' and parameters.
            If c_oCmdInsert.CommandText.Trim = "" Then
                CreateQueries()
            End If

            With c_oCmdInsert.Parameters

                .Item("@SessionID").Value = c_iSpid
                .Item("@ServerName").Value = c_oDataConnection.ServerRealName
                .Item("@DBName").Value = sDatabase
                .Item("@TableName").Value = sTableName
                .Item("@RowID").Value = sRowID
                ' Allows up to 11 attempts: iRetry runs from 0 to 10 before the test ends the
                ' loop. Each attempt that inserts nothing sleeps 250 ms, so a persistent failure
                ' waits about 2.75 s, and only the last attempt's status and message survive.
                Do Until iRetry > 10 Or iRtnRecordsInserted <> 0
                    iSQLRetVal = g_oSQLMacLockProcessor.ProcessSQL(c_oCmdInsert, False, iRtnRecordsInserted, sRtnErrMsg)
                    iRetry = iRetry + 1
                    If iRtnRecordsInserted <> 0 Then
                        Exit Do
                    Else
                        System.Threading.Thread.Sleep(250)
                    End If
                Loop

            End With

            ' A processor error is reported first; a run with no processor error that still
            ' inserted no row is also a failure.
            If iSQLRetVal <> 0 Then

                sRtnErrMsg = "cMacLocks:InsertRecord:" & sRtnErrMsg
                Return -1

            Else

                If iRtnRecordsInserted = 0 Then

                    sRtnErrMsg = "cMacLocks:InsertRecord:Failed"
                    Return -1

                End If

            End If

        Catch Excep As System.Exception

            sRtnErrMsg = "cMacLocks Write Failed " & Excep.Message
            Return -1

        End Try

    End Function

    ' CTS-Full-Version-End


End Class
