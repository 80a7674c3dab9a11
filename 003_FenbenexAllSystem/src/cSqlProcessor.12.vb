' Runs single-value queries against SQL Server or SAP HANA, picking the connection from state
' shared across the class. ReturnSingleValue routes each call by system type, database type and
' whether the caller is inside a transaction. Transactional calls reuse the main connection and
' transaction; all other calls use the secondary connection, which is lazily given
' c_sCurrentConnString. When a connection is opened, any pending c_sNewDatabase is applied and
' then cleared. HANA calls get a fresh provider command, set the schema first, and then have the
' SqlCommand converted into that command.
Imports System.Data.SqlClient
Imports Fenbenex.Common

Partial Public Class cSqlProcessor

    Private Function SAPGetRecordsAffected(ByRef iRecordsAffected As Integer, ByRef sRtnErr As String) As Integer

        '---------------------------------------------------------------------
        'called after a SAP command has been issued of a particular connection
        'follows SAP extensibility rules by using a separate SqlCommand object to retrieve the number of records affected
        '---------------------------------------------------------------------
        Dim lRtnCode As Integer
        ' Declared up front but only created on the non-HANA path.
        Dim oSQLCommand2 As SqlClient.SqlCommand


        If SAPDBType = TrxEnums.SAPDBType.HANA Then
            Dim oHANACommand As Object

            ' A nonzero lRtnCode skips the query and leaves iRecordsAffected unchanged; sRtnErr
            ' carries the provider's message.
            oHANACommand = HANAProvider.GetNewHANACommand(lRtnCode, sRtnErr)
            If lRtnCode = 0 Then
                ' The connection string is assigned only while the connection is not open, because
                ' an open connection rejects a new string.
                If g_oHANAConnection2.State <> ConnectionState.Open Then g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                oHANACommand.Connection = g_oHANAConnection2
                If oHANACommand.Connection.State <> ConnectionState.Open Then oHANACommand.Connection.Open()
                oHANACommand.CommandText = "select @@ROWCOUNT"
                oHANACommand.CommandTimeout = c_iDefaultTimeout
                iRecordsAffected = oHANACommand.ExecuteScalar
            End If
        Else
            oSQLCommand2 = New SqlClient.SqlCommand
            ' The connection string is filled only when it is blank, so a string set earlier by
            ' another caller is kept.
            If g_oSQLConnection2.ConnectionString().Trim() = "" Then
                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
            End If
            oSQLCommand2.Connection = g_oSQLConnection2
            If oSQLCommand2.Connection.State <> ConnectionState.Open Then
                oSQLCommand2.Connection.Open()
                ' A pending database switch is applied only when the connection is freshly opened.
                ' If ChangeDatabase throws, the clear below is skipped and the switch stays
                ' pending.
                If c_sNewDatabase.Trim <> "" Then oSQLCommand2.Connection.ChangeDatabase(c_sNewDatabase)
                c_sNewDatabase = ""
            End If
            'dont't start a transaction
            oSQLCommand2.CommandText = "select @@ROWCOUNT"
            oSQLCommand2.CommandTimeout = c_iDefaultTimeout
            ' ExecuteScalar returns Object, and the assignment converts it to Integer.
            iRecordsAffected = oSQLCommand2.ExecuteScalar
        End If

        ' On the SQL path lRtnCode is never assigned, so success returns 0.
        Return lRtnCode

    End Function

    ''' <summary>
    ''' Returns 0 on success and -1 on error, with the message in sRtnErrMsg and, for SQL errors,
    ''' the error number in c_iSQLErrorNumber. oRtnValue gets the first column of the first row. If
    ''' SystemType is neither CompanyData, SAP nor HANA, nothing runs: the function returns 0 and
    ''' oRtnValue is left as passed in.
    ''' </summary>
    Public Function ReturnSingleValue(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef oRtnValue As Object, ByRef sRtnErrMsg As String) As Integer

        '----------------------------------------------------------------
        'will return a single value in the first row, first column of the select statement
        '----------------------------------------------------------------

        Dim oHANACommand As Object
        Dim oHANADataAdapter As Object
        ' lRtnCode doubles as the output of the HANAProvider factory calls in the HANA branches.
        Dim lRtnCode As Integer


        lRtnCode = 0
        ' Cleared on each call so a stale error number from an earlier call is not read as this
        ' call's failure.
        c_iSQLErrorNumber = 0

        If SystemType = TrxEnums.SystemType.CompanyData Then

            ' Refreshes c_iDefaultTimeout before it is applied to the command below.
            GetTimeoutValue()
            Try
                Select Case c_eDatabaseType
                    Case TrxEnums.DatabaseType.CompanyData

                        ' Inside a transaction the command must run on the connection that owns
                        ' g_oSQLTransaction. Otherwise SqlClient refuses to execute it.
                        If bInTransaction = True Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString().Trim() = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                    Case TrxEnums.DatabaseType.Maclock
                        If g_oSQLConnection2.ConnectionString().Trim() = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCmdObject.Connection = g_oSQLMacLockConnection

                    Case TrxEnums.DatabaseType.Fenbenex
                        If bInTransaction = True Then
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString().Trim() = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                End Select

                ' Open, isolation and database-switch steps run only when this call opens the
                ' connection. An already-open connection keeps whatever session settings it has.
                If oCmdObject.Connection.State <> ConnectionState.Open Then
                    oCmdObject.Connection.Open()

                    ' Isolation level is a session setting, so it is set only when the secondary
                    ' connection will stay open and keep the setting for later reads.
                    If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen And oCmdObject.Connection Is g_oSQLConnection2 Then 'bRead Uncomminted is used with bLeave...
                        Dim oSqlCommand2 As New System.Data.SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                        oSqlCommand2.Connection = g_oSQLConnection2
                        oSqlCommand2.ExecuteNonQuery()
                    End If

                    If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                    ' Cleared even when c_sNewDatabase was already blank, so the switch is a
                    ' one-shot request.
                    c_sNewDatabase = ""    'reset after successful change
                End If

                oCmdObject.CommandTimeout = c_iDefaultTimeout
                oRtnValue = oCmdObject.ExecuteScalar


            Catch oSQLException As SqlException

                ' Set only for SqlException. Other exceptions leave it at 0 from the reset above.
                c_iSQLErrorNumber = oSQLException.Number    'added 2/10/2004 ; check for deadlock on cure once
                ' The prefix differs from the general handler's, which tells a SqlException apart
                ' from other failures in the message.
                sRtnErrMsg = "ReturnValues :" & oSQLException.Message
                lRtnCode = -1

            Catch oException As Exception

                sRtnErrMsg = "ReturnSingleValue :" & oException.Message
                lRtnCode = -1

            Finally
                ' Only the secondary connection is ever closed here. The transactional connection
                ' stays open for the caller's transaction.
                If Not bInTransaction And c_bLeaveNonTrxConnectionOpen = False Then g_oSQLConnection2.Close()

            End Try

        ElseIf SystemType = TrxEnums.SystemType.SAP Or SystemType = TrxEnums.SystemType.HANA Then

            Try

                If c_eDatabaseType = TrxEnums.DatabaseType.Fenbenex Then

                    ' g_oSAPDBType selects between HANA and SQL Server storage for the add-on
                    ' tables.
                    If g_oSAPDBType = TrxEnums.SAPDBType.HANA Then
                        'HANA - connection2 used for select statements
                        'change 1 - don't declare a global default HANACommand object because it will share a connection with HANAConnection2.  Need to create a new command for every connection.
                        '  In this case we will create a single command local to this select statement

                        If g_oHANAConnection2.State = ConnectionState.Closed Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                            ' Opened only when fully Closed. A connection in any other state is
                            ' used as it is.
                            g_oHANAConnection2.Open()
                        End If


                        oHANACommand = HANAProvider.GetNewHANACommand(lRtnCode, sRtnErrMsg)
                        ' A Return inside Try still runs the Finally block, so the secondary
                        ' connection may be closed on this early exit.
                        If lRtnCode <> 0 Then Return lRtnCode
                        oHANACommand.Connection = g_oHANAConnection2

                        ' Add-on tables are read from the FENBENEX schema. The schema is reset on
                        ' each call because g_oHANAConnection2 is shared with the company-schema
                        ' path.
                        oHANACommand.CommandText = "SET SCHEMA FENBENEX"
                        ' Runs on the same command object. The converted statement then replaces
                        ' CommandText below.
                        oHANACommand.ExecuteNonQuery()

                        'convert the command here to hana syntax
                        HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACommand)
                        ' CommandTimeout is not set on this path, unlike the company-schema HANA
                        ' path.
                        oRtnValue = oHANACommand.ExecuteScalar

                    Else
                        If bInTransaction = True Then
                            ' Fails with -1 when SAPSqlTransactionInUse returns False, before any
                            ' connection is assigned.
                            If SAPSqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                            oCmdObject.Connection = g_oSQLConnection
                            oCmdObject.Transaction = g_oSQLTransaction
                        Else
                            If g_oSQLConnection2.ConnectionString().Trim() = "" Then
                                g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                            End If
                            oCmdObject.Connection = g_oSQLConnection2
                        End If

                        If oCmdObject.Connection.State <> ConnectionState.Open Then
                            oCmdObject.Connection.Open()

                            If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then 'bRead Uncomminted is used with bLeave...
                                Dim oSqlCommand2 As New System.Data.SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                                oSqlCommand2.Connection = g_oSQLConnection2
                                oSqlCommand2.ExecuteNonQuery()
                            End If

                            If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                            c_sNewDatabase = ""    'reset after successful change
                        End If

                        oCmdObject.CommandTimeout = c_iDefaultTimeout
                        oRtnValue = oCmdObject.ExecuteScalar

                    End If

                ElseIf SystemType = TrxEnums.SystemType.HANA Then
                    'Startup HANA objects (once)
                    oHANADataAdapter = HANAProvider.GetNewHANADataAdapter(lRtnCode, sRtnErrMsg)
                    ' The data adapter is created so creation failures are caught, but it is not
                    ' used later in this branch.
                    If lRtnCode <> 0 Then Return lRtnCode
                    oHANACommand = HANAProvider.GetNewHANACommand(lRtnCode, sRtnErrMsg)
                    If lRtnCode <> 0 Then Return lRtnCode

                    If bInTransaction = True Then
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                        oHANACommand.Connection = g_oHANAConnection
                        ' Transactional HANA reads use the main HANA connection and its
                        ' transaction, mirroring the SQL Server path.
                        oHANACommand.Transaction = g_oHANATransaction
                    Else
                        If g_oHANAConnection2.State <> ConnectionState.Open Then
                            g_oHANAConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oHANACommand.Connection = g_oHANAConnection2
                    End If

                    If oHANACommand.Connection.State <> ConnectionState.Open Then
                        oHANACommand.Connection.Open()
                    End If

                    'Need this or we would run into "Iinvalid Schema Name" errors
                    oHANACommand.CommandText = "SET SCHEMA " & g_sSAPCompanyDB
                    oHANACommand.ExecuteNonQuery()

                    'convert the command here to hana syntax
                    HANAProvider.ConvertHANACommandObject(oCmdObject, oHANACommand)
                    ' The timeout is set after conversion so it applies to the command that
                    ' actually runs.
                    oHANACommand.CommandTimeout = c_iDefaultTimeout

                    oRtnValue = oHANACommand.ExecuteScalar
                    If Not IsNothing(oRtnValue) Then
                        ' The type name is compared as a string, so this code needs no
                        ' compile-time reference to the HANA client types.
                        Select Case oRtnValue.GetType.Name
                            Case "HanaDecimal"
                                ' Goes through the invariant-culture string, so a HANA decimal
                                ' printing as "12.50" becomes the Double 12.5 whatever the
                                ' machine's locale. Other types pass through unchanged.
                                oRtnValue = Convert.ToDouble(oRtnValue.ToString(), System.Globalization.CultureInfo.InvariantCulture)
                        End Select
                    End If

                Else
                    'SQL connection
                    If bInTransaction = True Then
                        ' Same transaction guard as the add-on path: an unavailable transaction
                        ' returns -1 without querying.
                        If SAPSqlTransactionInUse(sRtnErrMsg) = False Then Return -1
                        oCmdObject.Connection = g_oSQLConnection
                        oCmdObject.Transaction = g_oSQLTransaction
                    Else
                        If g_oSQLConnection2.ConnectionString().Trim() = "" Then
                            g_oSQLConnection2.ConnectionString = c_sCurrentConnString
                        End If
                        oCmdObject.Connection = g_oSQLConnection2
                    End If

                    If oCmdObject.Connection.State <> ConnectionState.Open Then
                        oCmdObject.Connection.Open()

                        If c_bReadUncommitted And c_bLeaveNonTrxConnectionOpen Then 'bRead Uncomminted is used with bLeave...
                            Dim oSqlCommand2 As New System.Data.SqlClient.SqlCommand("set transaction isolation level READ UNCOMMITTED")
                            oSqlCommand2.Connection = g_oSQLConnection2
                            oSqlCommand2.ExecuteNonQuery()
                        End If

                        If c_sNewDatabase.Trim <> "" Then oCmdObject.Connection.ChangeDatabase(c_sNewDatabase)
                        c_sNewDatabase = ""    'reset after successful change
                    End If

                    oCmdObject.CommandTimeout = c_iDefaultTimeout
                    oRtnValue = oCmdObject.ExecuteScalar

                End If

            Catch oSQLException As SqlException
                ' Same error capture as the CompanyData branch, so callers read failures the same
                ' way for every system type.
                c_iSQLErrorNumber = oSQLException.Number    'added 2/10/2004 ; check for deadlock on cure once
                sRtnErrMsg = "ReturnValues :" & oSQLException.Message
                lRtnCode = -1
            Catch oException As Exception
                sRtnErrMsg = "ReturnSingleValue :" & oException.Message
                lRtnCode = -1
            Finally
                ' Branches on SAPDBType rather than bInTransaction. When not left open, the
                ' secondary connection is closed even after a transactional call.
                If SAPDBType = TrxEnums.SAPDBType.HANA Then
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oHANAConnection2.Close()
                Else
                    If c_bLeaveNonTrxConnectionOpen = False Then g_oSQLConnection2.Close()
                End If

            End Try
        End If

        ' Reached after any caught exception as well, with lRtnCode already set to -1.
        Return lRtnCode

    End Function

End Class
