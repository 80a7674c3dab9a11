' Helper routines that run SQL against SQL Server through SqlClient and against SAP HANA through
' ODBC or a late-bound HANA provider, and that create SAP Business One user tables and fields
' through the DI API. Server names, credentials and connection strings live in the module's public
' fields, which callers must fill before any helper runs. The query and execute helpers open a
' fresh connection per call and close it in Finally. Execute helpers return an error message,
' empty on success, while lookups return Nothing or an empty DataSet, so callers check those
' values rather than catch exceptions. SAP table work goes through DLLRegister.g_oCompany, which
' SAPConnect connects.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Math
Imports System.Xml
Imports SAPbobsCOM
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports Fenbenex.Common

Module SQLControl
    ''' <summary>
    ''' Password given to the WISYSLABELS and WISYSUSER HANA users and to the FenbeNexUser SQL
    ''' Server login by the AddFenbeNex* routines; changing it changes what those accounts are
    ''' created or reset with.
    ''' </summary>
    Const m_sSQL_LOGIN_PASS As String = "CHANGE_ME_PASSWORD"
    Public sServer As String
    ''' <summary>
    ''' Used as the "data source" of every SqlClient connection string here, so it names the server
    ''' or instance; the database comes from each call's catalog argument.
    ''' </summary>
    Public sDB As String
    ''' <summary>
    ''' SQL login name, paired with sPass; every SQL Server connection built here uses this pair,
    ''' except GetDataSetwDB when bWinAuth is set.
    ''' </summary>
    Public sUser As String
    Public sPass As String
    ''' <summary>
    ''' Read only by GetDataSetwDB, which then switches to integrated security.
    ''' </summary>
    Public bWinAuth As Boolean = False
    Public bLoginSso As Boolean
    Public bDisableDbLogin As Boolean
    ''' <summary>
    ''' When True, ExecuteSQLwDB and ExecuteSQLwDBODBC show a dialog on database errors; when False
    ''' they stay silent and only return the message.
    ''' </summary>
    Public pBol_ShowErr As Boolean = True
    'HANA Connection
    Public sHANAServer As String = ""
    ''' <summary>
    ''' sHANAServer, sHANAUser and sHANAPass build the provider connection in UpdateAttachment;
    ''' sHANAUser and sHANAPass are also the default database login in SAPConnect and
    ''' CreateSAPHistDB.
    ''' </summary>
    Public sHANAUser As String = ""
    Public sHANAPass As String = ""
    Public sHANATenantName As String = ""
    Public sHANATenantPort As String = ""
    ''' <summary>
    ''' Default SAP server for SAPConnect and the server passed to frmImportSAPTables by
    ''' CreateSAPHistDB.
    ''' </summary>
    Public sHANACompanyServer As String = ""
    Public sHANAServerPort As String = ""
    ''' <summary>
    ''' Connection string for every OdbcConnection opened here; it must be set before any *ODBC
    ''' helper runs.
    ''' </summary>
    Public sHANAODBCConnectionString As String = ""
    Public sHANAADOConnectionString As String = ""

    ''' <summary>
    ''' Creates the HANA control table FENBENEX.WSCOMPANIESUPDATER when missing. The result is True
    ''' on every path, so a failed create surfaces only through a dialog.
    ''' </summary>
    Public Function CreateCompaniesDB() As Boolean
        Dim bRtn As Boolean
        Try
            bRtn = True
            'Add control table
            If GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'WSCOMPANIESUPDATER'", "") = "0" Then
                ' The returned error string is not examined; a failure shows up only through
                ' ExecuteSQLwDBODBC's dialog when pBol_ShowErr is True.
                ExecuteSQLwDBODBC("CREATE COLUMN TABLE ""FENBENEX"".""WSCOMPANIESUPDATER""(""CONTRACT"" CHAR(30), ""VERSION"" Char(12),""COMPANYDB"" CHAR(30),""COMPANYNAME"" VARCHAR(100),""SELECTED"" SMALLINT,""USERNAME"" VARCHAR(256),""PASSWORD"" VARCHAR(256),""SYSTEMTYPE"" VARCHAR(20),""SYSTEMSUBTYPE"" SMALLINT) UNLOAD PRIORITY 5 AUTO MERGE ", "", "Fenbenex Product Updater")
            End If
        Catch ex As Exception
            ' Any exception becomes a message box naming this method, while bRtn keeps its True
            ' value.
            XtraMessageBox.Show(MethodBase.GetCurrentMethod.Name & " - " & ex.Message, "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return bRtn
    End Function


    ''' <summary>
    ''' Runs a SELECT on SQL Server and returns the filled DataSet. It uses Windows authentication
    ''' when bWinAuth is set and the SQL login otherwise. The result is never Nothing: on failure
    ''' the caller gets an empty or partly filled DataSet, with a message box only for SqlException.
    ''' </summary>
    Public Function GetDataSetwDB(ByVal sSQL As String, ByVal sCatalog As String) As DataSet
        Dim ds As New DataSet("MyTable")
        Dim da As SqlDataAdapter
        Dim sconn As SqlConnection
        Dim iIndex As Short
        Try
            If bWinAuth Then
                sconn = New SqlConnection("data source=" & sDB & ";initial catalog=" & sCatalog & ";integrated security=SSPI")
            Else
                sconn = New SqlConnection("data source=" & sDB & ";initial catalog=" & sCatalog & ";user=" & sUser & ";password=" & sPass)
            End If

            sconn.Open()
            da = New SqlDataAdapter(sSQL, sconn)

            ' Fill adds one DataTable per result set to ds; callers normally read Tables(0).
            iIndex = da.Fill(ds)
            If sconn.State = ConnectionState.Open Then
                sconn.Close()
            End If
        Catch se As SqlException
            MsgBox("Error in db [" & sCatalog & "] at GetDataSetwDB() for SQL:" & vbCr & sSQL & vbCr & se.Message)
        Catch ex As Exception
        Finally
            If sconn IsNot Nothing AndAlso sconn.State = ConnectionState.Open Then
                sconn.Close()
            End If
            ' Assigning the result in Finally means the DataSet is returned on both the success
            ' and the failure path.
            GetDataSetwDB = ds
        End Try
    End Function

    ''' <summary>
    ''' HANA counterpart of GetDataSetwDB over ODBC. A non-empty sCatalog becomes the session schema
    ''' first, so unqualified table names in sSQL resolve there. ODBC failures raise OdbcException,
    ''' which falls into the general Catch, so errors return an empty DataSet silently.
    ''' </summary>
    Public Function GetDataSetwDBODBC(ByVal sSQL As String, ByVal sCatalog As String) As DataSet
        Dim ds As New DataSet("MyTable")
        Dim odbcconn As OdbcConnection = Nothing
        Try
            Dim odbccmd As OdbcCommand
            Dim odbcda As OdbcDataAdapter
            Dim sRtn As String
            Dim iInd As Integer
            Dim sCheckSQL As String
            Dim sPID As String = ""
            Dim sTime As String = ""

            odbcconn = New OdbcConnection(sHANAODBCConnectionString)

            odbcconn.Open()

            If sCatalog <> "" Then
                ' Double quotes in the catalog are doubled so the name stays one quoted
                ' identifier. For example, MY"DB becomes Set Schema "MY""DB".
                odbccmd = New OdbcCommand("Set Schema """ & Replace(sCatalog, """", """""") & """", odbcconn)
                sRtn = odbccmd.ExecuteScalar()
            End If
            odbcda = New OdbcDataAdapter(sSQL, odbcconn)

            iInd = odbcda.Fill(ds)
            If odbcconn.State = ConnectionState.Open Then
                odbcconn.Close()
            End If
        Catch se As SqlException
            MsgBox("Error in db [" & sCatalog & "] at GetDataSetwDB() for SQL:" & vbCr & sSQL & vbCr & se.Message)
        Catch ex As Exception
        Finally
            If odbcconn IsNot Nothing AndAlso odbcconn.State = ConnectionState.Open Then
                odbcconn.Close()
            End If
            ' As in GetDataSetwDB, the DataSet is returned from Finally on every path.
            GetDataSetwDBODBC = ds
        End Try
    End Function

    'Attachments:
    Public Function UpdateAttachment(ByVal sItem As String, _
                                    ByVal sFileLoc As String, _
                                    ByVal scontract As String, _
                                    ByVal srelease As String, _
                                    ByVal bAttachment() As Byte, _
                                    ByVal bCompressed As Boolean, _
                                    ByRef sRtnErr As String) As Int16
        ' Stores bAttachment in the attachment column of the wsproductupdater row that matches
        ' item, file type, contract and release, binding the bytes as a Blob parameter. The return
        ' is -1 only for a SqlException. When the user cancels the retry dialog, sRtnErr receives
        ' the message and stack trace but the return stays 0, so callers must check sRtnErr as
        ' well.
        Dim dotry As Boolean = True
        Dim icheck As Int32 = 0
        Dim attachment() As Byte
        Dim scon As Object = Nothing
        Try
            UpdateAttachment = 0
            attachment = bAttachment
            ' The provider's connection, command and parameter come back typed as Object, so every
            ' member used below is resolved late at run time.
            scon = HANAProvider.GetNewHANAConnection(icheck, sRtnErr)
            scon.ConnectionString = "Server=" & sHANAServer & ";UserID=" & sHANAUser & ";Password=" & sHANAPass
            scon.Open()
            Dim scmd As Object = HANAProvider.GetNewHANACommand(icheck, sRtnErr)
            ' The table name in the UPDATE is unqualified, so the session schema must be set to
            ' FENBENEX first.
            scmd.CommandText = "Set Schema ""FENBENEX"""
            scmd.Connection = scon
            scmd.ExecuteScalar()

            'Change the ODBC Query to fit HANA ODBC Driver (tick "HANA uses ESCAPE CLAUSE for LIKE condition escape characters") 
            scmd.CommandText = "UPDATE wsproductupdater SET attachment=? WHERE itemcode='" & Replace(sItem, "'", "''") & "' and filetype = '" & Replace(sFileLoc, "'", "''") & "' and contract = '" & Replace(scontract, "'", "''") & "' and release = '" & Replace(srelease, "'", "''") & "'"
            ' The parameter is bound by position to the single "?" marker; its name "@image" does
            ' not appear in the command text. Size is the byte count of the array.
            Dim oHANAParam As Object = HANAProvider.GetNewHANAParameter(icheck, sRtnErr)
            oHANAParam.ParameterName = "@image"
            oHANAParam.HanaDbType = HANAProvider.GetHANADbType("Blob", icheck, sRtnErr)
            oHANAParam.Size = attachment.Length
            oHANAParam.Direction = ParameterDirection.Input
            oHANAParam.IsNullable = False
            oHANAParam.Precision = 0
            oHANAParam.Scale = 0
            oHANAParam.SourceVersion = DataRowVersion.Original
            oHANAParam.Value = attachment
            scmd.Parameters.Add(oHANAParam)

            ' Retries the same command and parameter until it succeeds or the user picks Cancel.
            ' The connection is closed once the loop is about to end.
            Do While dotry
                Try
                    Dim iRes As Integer = scmd.ExecuteNonQuery()
                    dotry = False
                Catch ex As Exception
                    Dim dDecide As New DialogResult
                    dDecide = XtraMessageBox.Show("Update operation failed. Do you want to retry?" + vbCrLf + vbCrLf + "Detail: " & ex.Message, "FenbeNex Product Updater", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
                    If dDecide = DialogResult.Retry Then
                        dotry = True
                    Else
                        dotry = False
                        icheck = -1
                        sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
                    End If

                Finally
                    If Not dotry Then
                        scon.Close()
                    End If
                End Try
            Loop
            ' Reached both after success and after a cancelled retry, so a cancelled update still
            ' returns 0.
            UpdateAttachment = 0
        Catch ex As SqlException
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
            UpdateAttachment = -1
        Finally
            If scon IsNot Nothing Then
                scon.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Replaces the release 'SAP' row of wsproductupdater for an item: it deletes the old row, then
    ''' inserts a new one whose attachment is empty. UpdateAttachment later fills the attachment by
    ''' matching the same itemcode, filetype, contract and release. It returns 0 on success and -1
    ''' with sRtnErr set on failure. The two statements run separately, so a failed insert leaves
    ''' the row deleted.
    ''' </summary>
    Public Function CreateIteminwsProductUpdater(ByVal sItem As String, _
                                                 ByVal sDateTime As String, _
                                                 ByVal sMacVersion As String, _
                                                 ByVal sRegister As String, _
                                                 ByVal sTargetDir As String, _
                                                 ByVal sTargetDirProgression As String, _
                                                 ByVal sContract As String, _
                                                 ByVal sFileLocation As String, _
                                                 ByVal sFileType As String, _
                                                 ByRef sRtnErr As String) As Int16


        Dim ssql As String = ""
        ' Types not mapped below fall back to sFileLocation as the stored filetype.
        Dim sFileTypeN As String = sFileLocation
        Try
            CreateIteminwsProductUpdater = 0
            ' Mapping of incoming type codes to stored filetype values: "6", "7", "9", "S" and "M"
            ' are kept as they are, "13" becomes "f", "14" becomes "r" and "15" becomes "C". For
            ' example, sFileType "13" deletes and inserts rows with filetype 'f'.
            If sFileType = "6" Or sFileType = "7" Or sFileType = "9" Or sFileType = "S" Or sFileType = "M" Then
                sFileTypeN = sFileType
            ElseIf sFileType = "13" Then 'PS
                sFileTypeN = "f"
            ElseIf sFileType = "14" Then
                sFileTypeN = "r"
            ElseIf sFileType = "15" Then 'CR
                sFileTypeN = "C"
            End If

            'First Delete it
            ssql = "delete from wsproductupdater where itemcode = '" & Replace(sItem, "'", "''") & "' and filetype = '" & Replace(sFileTypeN, "'", "''") & "' "

            ' The delete is keyed on itemcode, filetype and release only, so the matching row of
            ' any contract is removed before the insert.
            ssql &= " and release = 'SAP'"
            ' Passing "FENBENEX" as the catalog sets the session schema, so the unqualified table
            ' name resolves there.
            Dim sExecErr As String = ExecuteSQLwDBODBC(ssql, "FENBENEX")
            If sExecErr <> "" Then
                sRtnErr = sExecErr
                CreateIteminwsProductUpdater = -1
                Exit Function
            End If

            ' The column order here must match the values appended below: itemcode, fileversion,
            ' attachment (empty), register, targetdir, filetype, release, contract.
            ssql = "insert into wsproductupdater (itemcode,fileversion,attachment,register,targetdir,filetype,release,contract) values ( '" & Replace(sItem, "'", "''") & "',"
            ' The fileversion stored is the current time, turned into text with the current
            ' culture's date format.
            ssql &= "'" & Date.Now & "','','" & Replace(sRegister, "'", "''") & "',"
            ssql &= "'" & Replace(sTargetDir, "'", "''") & "',"
            ssql &= "'" & Replace(sFileTypeN, "'", "''") & "',"
            ssql &= "'SAP',"
            ssql &= "'" & Replace(sContract, "'", "''") & "')"

            'Exec the Insert string
            sExecErr = ExecuteSQLwDBODBC(ssql, "FENBENEX")
            If sExecErr <> "" Then
                sRtnErr = sExecErr
                CreateIteminwsProductUpdater = -1
            End If

        Catch exx As Exception
            CreateIteminwsProductUpdater = -1
            sRtnErr = exx.Message & vbCrLf & vbCrLf & exx.StackTrace
        End Try
    End Function


    Function GetPointer(ByVal cn As SqlConnection, ByVal sItemCode As String, ByVal sContract As String) As Byte()
        Dim ptrSQL As String, ptr() As Byte
        ' Get the pointer to the data for the named row.
        ptrSQL = String.Format("SELECT TEXTPTR({0}) FROM {1} WHERE {2}=@id and contract=@Contract", "attachment", "wsProductUpdater", "itemcode")
        Dim cmd As New SqlCommand(ptrSQL, cn)
        cmd.Parameters.AddWithValue("@id", sItemCode)
        cmd.Parameters.AddWithValue("@Contract", sContract)
        ptr = cmd.ExecuteScalar
        cmd.Dispose()
        GetPointer = ptr
    End Function

    ''' <summary>
    ''' Builds, but does not open, a SQL-login connection to database vDb on sDB and hands it back
    ''' through vcn. False is returned only when the constructor rejects the connection string.
    ''' </summary>
    Public Function SetDataConn(ByRef vcn As SqlConnection, ByVal vDb As String) As Boolean
        Try
            vcn = New SqlConnection("data source=" & sDB & ";initial catalog=" & vDb & ";user=" & sUser & ";password=" & sPass)
            SetDataConn = True
        Catch ex As Exception
            SetDataConn = False
        End Try
    End Function


    ''' <summary>
    ''' Runs a non-query on SQL Server against sCatalog with the SQL login and returns "" on success
    ''' or the error text. For a SqlException, frmSQLError also shows the message and script, with
    ''' vFileName in its caption, when pBol_ShowErr is True. Other exceptions only return their
    ''' message.
    ''' </summary>
    Public Function ExecuteSQLwDB(ByVal sSQL As String, _
                                  ByVal sCatalog As String, _
                                  Optional ByVal vFileName As String = "Fenbenex Product Updater") As String
        Dim sConn As SqlConnection
        Dim sReturn As String = ""

        Try
            sConn = New SqlConnection("data source=" & sDB & ";initial catalog=" & sCatalog & ";user=" & sUser & ";password=" & sPass)
            sConn.Open()
            Dim cmd As SqlCommand = sConn.CreateCommand()
            ' Ten minutes instead of the default 30 seconds, for long-running setup scripts.
            cmd.CommandTimeout = 600
            cmd.CommandText = sSQL
            cmd.ExecuteNonQuery()
        Catch se As SqlException
            sReturn = se.Message

            If pBol_ShowErr Then
                Dim DForm As New frmSQLError
                DForm.SetValues(sReturn, sSQL, "Error in Script : " & vFileName & " DB:" & sCatalog)
                DForm.ShowDialog()
            End If

        Catch ex As Exception
            sReturn = ex.Message
        Finally
            If Not sConn.State = ConnectionState.Closed Then
                sConn.Close()
            End If

            ExecuteSQLwDB = sReturn
        End Try
    End Function

    ''' <summary>
    ''' Overload for a prepared SqlCommand with parameters: it attaches a new connection to
    ''' sCatalog, replacing any the caller set, and runs it with the same ten-minute timeout. Errors
    ''' return the message; a SqlException shows a plain MessageBox when pBol_ShowErr is True.
    ''' </summary>
    Public Function ExecuteSQLwDB(ByVal CMD As SqlCommand, _
                                 ByVal sCatalog As String, _
                                 Optional ByVal vFileName As String = "Fenbenex Product Updater") As String
        Dim sConn As SqlConnection
        Dim sReturn As String = ""
        Try
            sConn = New SqlConnection("data source=" & sDB & ";initial catalog=" & sCatalog & ";user=" & sUser & ";password=" & sPass)
            sConn.Open()
            CMD.CommandTimeout = 600
            CMD.Connection = sConn
            CMD.ExecuteNonQuery()
        Catch se As SqlException
            sReturn = se.Message
            If pBol_ShowErr Then
                MessageBox.Show(sReturn)
            End If
        Catch ex As Exception
            sReturn = ex.Message
        Finally
            If Not sConn.State = ConnectionState.Closed Then
                sConn.Close()
            End If
            ExecuteSQLwDB = sReturn
        End Try
    End Function
    ''' <summary>
    ''' HANA version of ExecuteSQLwDB: it runs sSQL over ODBC, optionally inside schema sCatalog,
    ''' and returns "" or the error text. An OdbcException opens frmSQLError when pBol_ShowErr is
    ''' True; other exceptions only return their message.
    ''' </summary>
    Public Function ExecuteSQLwDBODBC(ByVal sSQL As String, _
                                  ByVal sCatalog As String, _
                                  Optional ByVal vFileName As String = "Fenbenex Product Updater",
                                  Optional ByVal aParams() As OdbcParameter = Nothing) As String
        Dim odbcconn As OdbcConnection
        Dim sReturn As String = ""
        Dim sPID As String = ""
        Dim sTime As String = ""

        Try

            odbcconn = New OdbcConnection(sHANAODBCConnectionString)
            odbcconn.Open()
            ' One command object serves both the Set Schema statement and sSQL, so the schema is
            ' set on the same connection the statement then runs on. With an empty catalog the Set
            ' Schema step is skipped and the connection's default schema applies.
            Dim odbccmd As OdbcCommand = New OdbcCommand("Set Schema """ & Replace(sCatalog, """", """""") & """", odbcconn)
            If sCatalog <> "" Then
                odbccmd.ExecuteScalar()
            End If

            ' The timeout is set after Set Schema, so only the main statement gets the ten-minute
            ' limit.
            odbccmd.CommandTimeout = 600
            odbccmd.CommandText = sSQL
            ' aParams are bound in order to the "?" markers of sSQL.
            If aParams IsNot Nothing Then odbccmd.Parameters.AddRange(aParams)
            odbccmd.ExecuteNonQuery()

        Catch se As OdbcException
            sReturn = se.Message

            If pBol_ShowErr Then
                Dim DForm As New frmSQLError
                DForm.SetValues(sReturn, sSQL, "Error in Script : " & vFileName & " DB:" & sCatalog)
                DForm.ShowDialog()
            End If

        Catch ex As Exception
            sReturn = ex.Message
        Finally
            If Not odbcconn.State = ConnectionState.Closed Then
                odbcconn.Close()
            End If
            ExecuteSQLwDBODBC = sReturn
        End Try
    End Function

    ''' <summary>
    ''' The HANA counterpart of ExecuteSQLwDB(SqlCommand): the command's text runs with each of its @name
    ''' parameters as a "?" marker, bound in the order the names appear in the text. Other @ words (such as
    ''' "@TABLE" user table names) stay as they are.
    ''' </summary>
    Public Function ExecuteSQLwDBODBC(ByVal CMD As SqlCommand, _
                                  ByVal sCatalog As String, _
                                  Optional ByVal vFileName As String = "Fenbenex Product Updater") As String
        Dim lParams As New List(Of OdbcParameter)
        ' Each @word in the text that is also a parameter name of CMD is turned into "?" and its
        ' value is queued in match order. For example, "UPDATE @TBL SET A=@p1 WHERE B=@p2", with
        ' parameters @p1 and @p2, becomes "UPDATE @TBL SET A=? WHERE B=?" with values bound as
        ' @p1, @p2. A name that occurs twice is queued twice, which keeps the positional binding
        ' aligned.
        Dim sSQL As String = Text.RegularExpressions.Regex.Replace(CMD.CommandText, "@\w+",
            Function(oMatch)
                If Not CMD.Parameters.Contains(oMatch.Value) Then Return oMatch.Value
                lParams.Add(New OdbcParameter(oMatch.Value, CMD.Parameters(oMatch.Value).Value))
                Return "?"
            End Function)
        ' Only the text and parameter values of CMD are used; its connection, timeout and command
        ' type are ignored.
        Return ExecuteSQLwDBODBC(sSQL, sCatalog, vFileName, lParams.ToArray())
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text from sCatalog on SQL Server, for example
    ''' "0" for a count. It returns Nothing when there is no row and when any exception occurs,
    ''' because the function result is never assigned on those paths. A NULL value fails its String
    ''' conversion and also ends as Nothing.
    ''' </summary>
    Public Function GetOneValuewDB(ByVal sSQL As String, ByVal sCatalog As String) As String
        Dim sconn As SqlConnection
        Dim sRtn As String = ""

        Try

            sconn = New SqlConnection("data source=" & sDB & ";initial catalog=" & sCatalog & ";user=" & sUser & ";password=" & sPass)
            Dim cmd As New SqlCommand(sSQL, sconn)
            sconn.Open()
            ' ExecuteScalar's object is converted to String on assignment, so numbers arrive
            ' already as text.
            sRtn = cmd.ExecuteScalar()
            If IsNothing(sRtn) Then
                GetOneValuewDB = Nothing
            Else
                GetOneValuewDB = sRtn.ToString
            End If

            sconn.Close()

        Catch ex As SqlException
            If Not sconn.State = ConnectionState.Closed Then
                sconn.Close()
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' HANA counterpart of GetOneValuewDB. It sets schema sCatalog when non-empty, then reads one
    ''' scalar on the same command. Nothing means no row or a failure; both exception paths close
    ''' the connection if it was opened.
    ''' </summary>
    Public Function GetOneValuewDBODBC(ByVal sSQL As String, ByVal sCatalog As String) As String
        Dim sconn As OdbcConnection
        Dim sRtn As String = ""

        Try
            sconn = New OdbcConnection(sHANAODBCConnectionString)
            sconn.Open()

            Dim odbccmd As OdbcCommand = New OdbcCommand("Set Schema """ & Replace(sCatalog, """", """""") & """", sconn)
            If sCatalog <> "" Then
                odbccmd.ExecuteScalar()
            End If

            odbccmd.CommandText = sSQL
            sRtn = odbccmd.ExecuteScalar()
            If IsNothing(sRtn) Then
                GetOneValuewDBODBC = Nothing
            Else
                GetOneValuewDBODBC = sRtn.ToString
            End If

            sconn.Close()

        Catch ex As SqlException
            If Not sconn.State = ConnectionState.Closed Then
                sconn.Close()
            End If

        Catch ex As Exception
            If sconn IsNot Nothing AndAlso Not sconn.State = ConnectionState.Closed Then
                sconn.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Creates dbo.wsUsersUpdater in the FENBENEX database on SQL Server when it is missing. The
    ''' result is True on every path.
    ''' </summary>
    Public Function CreateUsersDB() As Boolean
        Dim bRtn As Boolean
        bRtn = True
        'Add control table
        If GetOneValuewDB("select name from sysobjects where name = 'wsUsersUpdater'", "FENBENEX") = "" Then
            ExecuteSQLwDB("CREATE TABLE dbo.wsUsersUpdater ( Contract char (30) NULL, Version char (12) NULL , CompanyDB char (30) NULL , UserID char (256) NULL , Selected bit NULL)", "FENBENEX")
        End If

        Return bRtn
    End Function

    ''' <summary>
    ''' Creates FENBENEX.WSHISTUPDATER on HANA when the count lookup returns "0". True means the
    ''' CREATE was issued, not that it succeeded; False means the table exists or the lookup failed,
    ''' since Nothing is not "0".
    ''' </summary>
    Public Function CreateHistDB(ByVal vDb As String) As Boolean

        Dim bRtn As Boolean = False

        'Check if Storage table exists
        If GetOneValuewDBODBC("select count(1) from sys.objects where schema_name = 'FENBENEX' and object_name = 'WSHISTUPDATER'", "") = "0" Then
            ExecuteSQLwDBODBC("CREATE COLUMN TABLE ""FENBENEX"".""WSHISTUPDATER""(""CONTRACT"" CHAR(30),""FNAME"" Char(100), ""FSIZE"" Char(12), ""FVERSION"" CHAR(12), ""FDATE"" CHAR(10), ""FDESC"" CHAR(60), ""FSTATUS"" CHAR(12), ""FDONE"" CHAR(10)) UNLOAD PRIORITY 5 AUTO MERGE ", "", "Fenbenex Product Updater")
            bRtn = True
        Else
            bRtn = False
        End If
        Return bRtn
    End Function

    ''' <summary>
    ''' Creates the wsHistUpdater SAP user table in company database vDb through frmImportSAPTables,
    ''' fed with GetSAPHistUpdaterXML. The SAP user and password come from the first row of
    ''' DLLRegister.dtSAPCompanyLogininfo whose name equals vDb; with no such row, indexing (0)
    ''' throws to the caller. The result is True on every path that returns.
    ''' </summary>
    Public Function CreateSAPHistDB(ByVal vDb As String) As Boolean
        'Check if SAP HISTORY table exists
        Dim bRtn As Boolean
        Dim sServerLoginInfo As DataRow()
        ' Quotes are doubled for the DataTable.Select filter: a vDb of A'B gives name='A''B'.
        sServerLoginInfo = DLLRegister.dtSAPCompanyLogininfo.Select("name='" & Replace(vDb, "'", "''") & "'")
        Dim oImpTbl As New frmImportSAPTables
        oImpTbl.ExecutionType = frmImportSAPTables.c_eExecutionType.Stream
        oImpTbl.XML = GetSAPHistUpdaterXML()
        oImpTbl.Server = sHANACompanyServer
        oImpTbl.CompanyDB = vDb
        oImpTbl.DBUserName = sHANAUser
        oImpTbl.DBPassword = sHANAPass
        oImpTbl.SAPUser = sServerLoginInfo(0)("userid")
        oImpTbl.SAPPassword = sServerLoginInfo(0)("password")
        oImpTbl.WindowState = FormWindowState.Minimized
        ' The form runs modally but minimized and creates the table from the XML definition.
        oImpTbl.ShowDialog()
        oImpTbl.Dispose()
        bRtn = True
        Return bRtn
    End Function

    ''' <summary>
    ''' XML definition of the wsHistUpdater user table. TableNames lists the table, and each column
    ''' is one repeated wsHistUpdater element with name, datatype, size and delete. The eight
    ''' nvarchar columns and sizes (Contract 30, FName 100, FSize 12, FVersion 12, FDate 10, FDesc
    ''' 60, FStatus 12, FDone 10) match the HANA WSHISTUPDATER table built in CreateHistDB, so a
    ''' column change belongs in both places.
    ''' </summary>
    Public Function GetSAPHistUpdaterXML() As String
        Dim sRtn As String
        sRtn = _
        "<?xml version='1.0' standalone='yes'?> " & _
        "<FenbeNexTables> " & _
        "<TableNames> " & _
        "<tablename>wsHistUpdater</tablename> " & _
        "</TableNames> " & _
        "<wsHistUpdater> " & _
        "<name>Contract</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>30</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FName</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>100</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FSize</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>12</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FVersion</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>12</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FDate</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>10</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FDesc</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>60</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FStatus</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>12</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "<wsHistUpdater> " & _
        "<name>FDone</name> " & _
        "<datatype>nvarchar</datatype> " & _
        "<size>10</size> " & _
        "<delete>false</delete> " & _
        "</wsHistUpdater> " & _
        "</FenbeNexTables>"

        Return sRtn
    End Function

    ''' <summary>
    ''' Disposes any table the caller passes and replaces it through ByRef with an empty one whose
    ''' Name, Datatype and Size columns are strings. These are the columns CreateSAPTable and
    ''' BuildSAPView read.
    ''' </summary>
    Public Sub InitializeSAPFieldsDatatable(ByRef dtFields As DataTable)
        'DataTable now to store all important column properties we need in order to create the HIST table in SAP
        If Not IsNothing(dtFields) Then dtFields.Dispose()
        dtFields = New DataTable
        dtFields.Columns.Add("Name")
        dtFields.Columns.Add("Datatype")
        dtFields.Columns.Add("Size")
    End Sub

    ''' <summary>
    ''' Creates an SAP user table, if absent, and adds one user field per row of dtFields. It needs
    ''' DLLRegister.g_oCompany already connected, for example by SAPConnect. The table name is the
    ''' first 19 characters, uppercased: "wsHistUpdaterExtended" becomes WSHISTUPDATEREXTEND. It
    ''' returns 0 on success, the DI API error code with sRtnErr from GetLastError on a failed Add,
    ''' or -1 on an exception.
    ''' </summary>
    Public Function CreateSAPTable(ByVal sTableName As String, ByVal dtFields As DataTable, ByRef sRtnErr As String) As Integer
        Dim oUserTbls As UserTablesMD
        Dim oUserFields As UserFieldsMD
        Dim icheck As Integer = 0
        Dim sTblName As String = ""

        Try
            oUserTbls = DLLRegister.g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserTables)
            'We want to create the table
            sTblName = Mid(sTableName, 1, 19)
            oUserTbls.GetByKey(sTblName.ToUpper)
            If oUserTbls.TableName = "" Then 'Table doesn't exist
                oUserTbls.TableName = sTblName.ToUpper
                oUserTbls.TableDescription = ""
                oUserTbls.TableType = BoUTBTableType.bott_NoObjectAutoIncrement
                ' An Add result of 0 or -1 is treated as success; any other code is replaced by
                ' GetLastError's code and text, and the method exits through LC.
                icheck = oUserTbls.Add()
                If icheck <> 0 Then
                    If icheck = -1 Then
                        icheck = 0
                    Else
                        DLLRegister.g_oCompany.GetLastError(icheck, sRtnErr)
                        Fenbenex.Common.ComHelper.ReleaseObject(oUserTbls)
                        oUserTbls = Nothing
                        GoTo LC
                    End If
                End If
            End If

            ' The metadata objects are released and cleared on each path: before the fields object
            ' is fetched, on both error exits and after the loop.
            Fenbenex.Common.ComHelper.ReleaseObject(oUserTbls)
            oUserTbls = Nothing
            '-----------------------------------------------------------------------------------------------------
            'Rebuild the fields list:
            oUserFields = DLLRegister.g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserFields)
            oUserFields.TableName = sTblName.ToUpper
            ' One UserFieldsMD object is reused for every row. The field name is uppercased while
            ' the description keeps the original case.
            For Each oAttRow In dtFields.Rows
                oUserFields.Name = oAttRow("Name").ToString.ToUpper
                oUserFields.Description = oAttRow("Name").ToString
                Select Case oAttRow("Datatype").ToString
                    Case "nvarchar"
                        oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Alpha
                        oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                        ' nvarchar sizes are capped at 254: a Size of 300 becomes 254, and 100
                        ' stays 100. The Size column must hold digits, or CInt throws and the
                        ' method returns -1.
                        If CInt(oAttRow("Size").ToString) > 254 Then
                            oUserFields.Size = 254
                            oUserFields.EditSize = 254
                        Else
                            oUserFields.Size = oAttRow("Size").ToString
                            oUserFields.EditSize = oAttRow("Size").ToString
                        End If
                    Case "numeric"
                        oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Float
                        oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_Quantity
                        oUserFields.Size = 0
                    Case "smallint"
                        oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Numeric
                        oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                        oUserFields.Size = 5
                        oUserFields.EditSize = 5
                    Case "int"
                        oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Numeric
                        oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                        oUserFields.Size = 11
                        oUserFields.EditSize = 11
                    Case "datetime"
                        oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Date
                        oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                    Case "ntext"
                        oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Memo
                        oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                End Select
                ' Add results of 0, -1 and -2035 let the loop continue; any other code stops at
                ' the first failing field, so fields added before it remain.
                icheck = oUserFields.Add()
                If icheck <> 0 AndAlso icheck <> -1 Then
                    If icheck = -2035 Then
                        ' the field exists already but SAP didn't catch it by GetByKey (Fixes "Failed Add User Fields:Field already exists SBO-Common (10) " error)
                        icheck = 0
                    Else
                        DLLRegister.g_oCompany.GetLastError(icheck, sRtnErr)
                        Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                        oUserFields = Nothing
                        GoTo LC
                    End If
                End If
            Next

            Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
            oUserFields = Nothing

            '-----------------------------------------------------------------------------------------------------------

        Catch ex As Exception
            sRtnErr = "Exception importing tables for SAP: " & ex.Message
            icheck = -1
        End Try

' Single exit point; icheck holds 0, the DI API error code, or -1 from the Catch.
LC:     CreateSAPTable = icheck

    End Function

    Private Function BuildSAPView(ByVal sDB As String, ByVal sTableName As String, ByVal dtFields As DataTable, ByRef sRtnErr As String) As Integer
        Dim sSQL As String
        Dim sCheck As String
        Dim sTblName As String = ""

        sTblName = Mid(sTableName, 1, 19)

        sCheck = "select count(1) from sysobjects where xtype = 'V' and name = '" + Replace(sTableName.ToUpper, "'", "''") + "'"
        ' A failed lookup returns Nothing, which CShort turns into 0, so the drop is skipped and
        ' the create runs.
        If CShort(GetOneValuewDB(sCheck, sDB)) > 0 Then
            sSQL = "drop view " & sTableName.ToUpper
            sRtnErr = ExecuteSQLwDB(sSQL, sDB)
            If sRtnErr <> "" Then
                BuildSAPView = -1
                Exit Function
            End If
        End If

        sSQL = "CREATE VIEW dbo." & sTableName.ToUpper & " as select "

        For Each oAttRow In dtFields.Rows
            ' The ID field maps to the user table's Code column; every other field maps to its
            ' U_-prefixed column.
            If oAttRow("name").ToString.ToUpper = "ID" Then
                sSQL &= "[@" & sTblName.ToUpper & "].Code as " & oAttRow("name").ToString & ","
            Else
                sSQL &= "[@" & sTblName.ToUpper & "].U_" & oAttRow("name").ToString & " as " & oAttRow("name").ToString & ","
            End If
        Next

        ' Removes the trailing comma left by the loop, so dtFields needs at least one row for
        ' valid SQL.
        sSQL = Left(sSQL, Len(sSQL) - 1)
        sSQL &= " from [@" & sTblName.ToUpper & "]"

        sRtnErr = ExecuteSQLwDB(sSQL, sDB)
        If sRtnErr <> "" Then
            BuildSAPView = -1
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Sets up and adds one field on a UserFieldsMD object the caller prepared, with the same type
    ''' mapping and 254-character cap as CreateSAPTable. Here the name is not uppercased, and any
    ''' non-zero Add result is a failure, -1 included. On failure it reads GetLastError, ends
    ''' g_oCompany's transaction with a rollback, shows a message captioned with sDB, and returns
    ''' -1; otherwise it returns the default 0.
    ''' </summary>
    Public Function AddSAPFieldToTable(ByVal sDB As String, ByVal oUserFieldsMD As SAPbobsCOM.UserFieldsMD, _
                                        ByVal sFieldName As String, ByVal sDatatype As String, ByVal sSize As String, _
                                        ByRef sRtnErr As String) As Integer

        Dim iErr As Integer

        iErr = 0

        oUserFieldsMD.Name = sFieldName
        oUserFieldsMD.Description = sFieldName
        Select Case sDatatype
            Case "nvarchar"
                oUserFieldsMD.Type = SAPbobsCOM.BoFieldTypes.db_Alpha
                oUserFieldsMD.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                If CInt(sSize) > 254 Then
                    oUserFieldsMD.Size = 254
                    oUserFieldsMD.EditSize = 254
                Else
                    oUserFieldsMD.Size = CInt(sSize)
                    oUserFieldsMD.EditSize = CInt(sSize)
                End If
            Case "numeric"
                oUserFieldsMD.Type = SAPbobsCOM.BoFieldTypes.db_Float
                oUserFieldsMD.SubType = SAPbobsCOM.BoFldSubTypes.st_Quantity
                oUserFieldsMD.Size = 0
            Case "smallint"
                oUserFieldsMD.Type = SAPbobsCOM.BoFieldTypes.db_Numeric
                oUserFieldsMD.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                oUserFieldsMD.Size = 5
                oUserFieldsMD.EditSize = 5
            Case "int"
                oUserFieldsMD.Type = SAPbobsCOM.BoFieldTypes.db_Numeric
                oUserFieldsMD.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                oUserFieldsMD.Size = 11
                oUserFieldsMD.EditSize = 11
            Case "datetime"
                oUserFieldsMD.Type = SAPbobsCOM.BoFieldTypes.db_Date
                oUserFieldsMD.SubType = SAPbobsCOM.BoFldSubTypes.st_None
            Case "ntext"
                oUserFieldsMD.Type = SAPbobsCOM.BoFieldTypes.db_Memo
                oUserFieldsMD.SubType = SAPbobsCOM.BoFldSubTypes.st_None
        End Select
        iErr = oUserFieldsMD.Add()

        If iErr <> 0 Then
            DLLRegister.g_oCompany.GetLastError(iErr, sRtnErr)
            DLLRegister.g_oCompany.EndTransaction(SAPbobsCOM.BoWfTransOpt.wf_RollBack)
            XtraMessageBox.Show("Error Adding Field to Hist Updater Table:" & sRtnErr, "DB: " & sDB, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AddSAPFieldToTable = -1
        End If
    End Function

    ''' <summary>
    ''' Connects the shared DLLRegister.g_oCompany to HANA company sCatalog with the given SAP user.
    ''' If the company is already connected it returns 0 without checking which database it is on.
    ''' It returns 0 on success, Connect's error code with its description in sRtnErr, or -1 on an
    ''' exception. With bTestOnly set, a successful connection is closed again at once.
    ''' </summary>
    Public Function SAPConnect(ByVal sCatalog As String, ByVal sSAPUser As String, ByVal sSAPPassword As String, ByVal bTestOnly As Boolean, ByRef sRtnErr As String,
                               Optional ByVal sServer As String = "", Optional ByVal sDBUserName As String = "", Optional ByVal sDBPassword As String = "") As Integer
        Dim lRetCode As Long
        Dim lErrCode As Integer

        Try
            sRtnErr = ""
            If DLLRegister.g_oCompany.Connected = False Then

                DLLRegister.g_oCompany.UseTrusted = False
                ' The server and database login given by the caller (frmImportSAPTables), else the
                ' ones of File > Connect.
                DLLRegister.g_oCompany.Server = If(sServer = "", sHANACompanyServer, sServer)
                DLLRegister.g_oCompany.DbUserName = If(sDBUserName = "", sHANAUser, sDBUserName)
                DLLRegister.g_oCompany.DbPassword = If(sDBPassword = "", sHANAPass, sDBPassword)
                ' The server type is fixed to HANA, so this method cannot reach a SQL Server
                ' company.
                DLLRegister.g_oCompany.DbServerType = BoDataServerTypes.dst_HANADB
                DLLRegister.g_oCompany.CompanyDB = sCatalog
                DLLRegister.g_oCompany.UserName = sSAPUser
                DLLRegister.g_oCompany.Password = sSAPPassword
                DLLRegister.g_oCompany.language = SAPbobsCOM.BoSuppLangs.ln_English
                lRetCode = DLLRegister.g_oCompany.Connect()
                ' Connect returns 0 on success; lErrCode then keeps its initial 0.
                If lRetCode = 0 Then
                    If bTestOnly Then
                        DLLRegister.g_oCompany.Disconnect()
                    End If
                Else
                    lErrCode = lRetCode
                    sRtnErr = "Connect to SAP: " & DLLRegister.g_oCompany.GetLastErrorDescription()
                End If
            End If

        Catch ex As Exception
            lErrCode = -1
            sRtnErr = "Connect to SAP: " & ex.Message
        End Try

        SAPConnect = lErrCode
    End Function

    ''' <summary>
    ''' Reads the SQL Server major version from the Master database and maps it to a DI API server
    ''' type. "11.0.7001.0" has its first '.' at position 3, so substring 1..2 gives "11" and
    ''' dst_MSSQL2012. Majors other than 8 to 12 leave oSQLVersion unchanged but still return 0; -1
    ''' only means the query returned Nothing.
    ''' </summary>
    Public Function GetSQLVersion(ByRef oSQLVersion As SAPbobsCOM.BoDataServerTypes, ByRef sRtnErr As String) As Integer
        Dim sSQL As String = ""

        sSQL = GetOneValuewDB("SELECT substring(cast(SERVERPROPERTY('productversion') as varchar(20)),1,charindex('.',cast(SERVERPROPERTY('productversion') as varchar(20)))-1)", "Master")
        If IsNothing(sSQL) Then
            sRtnErr = "Failed to get SQL version"
            GetSQLVersion = -1
        Else
            Select Case sSQL
                Case "8"
                    oSQLVersion = BoDataServerTypes.dst_MSSQL
                Case "9"
                    oSQLVersion = BoDataServerTypes.dst_MSSQL2005
                Case "10"
                    oSQLVersion = BoDataServerTypes.dst_MSSQL2008
                Case "11"
                    oSQLVersion = BoDataServerTypes.dst_MSSQL2012
                Case "12"
                    oSQLVersion = BoDataServerTypes.dst_MSSQL2014
            End Select
            GetSQLVersion = 0
        End If
    End Function


    ''' <summary>
    ''' Ensures the HANA user WISYSLABELS exists and gives it SELECT on schema sCatalog. A missing
    ''' user is created with m_sSQL_LOGIN_PASS, no forced first change, and no password lifetime. It
    ''' returns 0, or -1 with the message; ODBC errors arrive through the general Catch.
    ''' </summary>
    Public Function AddFenbeNexLabelUserODBC(ByVal sCatalog As String, ByRef sRtnErr As String) As Integer
        Dim odbcconn As New OdbcConnection
        Dim sSQL As String = ""
        Dim odbccmd As New OdbcCommand
        Dim sRtn As String

        Try
            AddFenbeNexLabelUserODBC = 0
            odbcconn.ConnectionString = sHANAODBCConnectionString
            odbcconn.Open()
            odbccmd.Connection = odbcconn
            sSQL = "SELECT 1 FROM SYS.USERS WHERE USER_NAME = 'WISYSLABELS'"
            odbccmd.CommandText = sSQL
            ' ExecuteScalar gives Nothing when SYS.USERS has no matching row, and CStr keeps
            ' Nothing, which marks the user as missing.
            If IsNothing(CStr(odbccmd.ExecuteScalar())) Then
                sSQL = "CREATE USER WISYSLABELS PASSWORD """ & m_sSQL_LOGIN_PASS & """ NO FORCE_FIRST_PASSWORD_CHANGE"
                odbccmd.CommandText = sSQL
                sRtn = odbccmd.ExecuteNonQuery()
                sSQL = "alter user WISYSLABELS DISABLE PASSWORD LIFETIME"
                odbccmd.CommandText = sSQL
                sRtn = odbccmd.ExecuteNonQuery()
            End If

            odbccmd.CommandText = "Set Schema """ & Replace(sCatalog, """", """""") & """"
            odbccmd.ExecuteScalar()
            ' The schema name is quoted with inner quotes doubled, as in Set Schema, so a name
            ' such as A"B grants on "A""B".
            sSQL = "GRANT SELECT ON SCHEMA """ & Replace(sCatalog, """", """""") & """ To WISYSLABELS"
            odbccmd.CommandText = sSQL
            sRtn = odbccmd.ExecuteScalar()

        Catch se As SqlException
            AddFenbeNexLabelUserODBC = -1
            sRtnErr = se.Message
        Catch ex As Exception
            AddFenbeNexLabelUserODBC = -1
            sRtnErr = ex.Message
        Finally
            If Not odbcconn.State = ConnectionState.Closed Then
                odbcconn.Close()
            End If
        End Try

    End Function


    ''' <summary>
    ''' Same pattern as AddFenbeNexLabelUserODBC for the HANA user WISYSUSER, but with broad grants
    ''' on sCatalog, SBOCOMMON and COMMON. The statements run one after another on one connection,
    ''' so a failure stops the later grants while the earlier ones stay in effect.
    ''' </summary>
    Public Function AddFenbeNexUserODBC(ByVal sCatalog As String, ByRef sRtnErr As String) As Integer
        Dim odbcconn As New OdbcConnection
        Dim sSQL As String = ""
        Dim odbccmd As New OdbcCommand
        Dim sRtn As String

        Try
            AddFenbeNexUserODBC = 0
            odbcconn.ConnectionString = sHANAODBCConnectionString
            odbcconn.Open()
            odbccmd.Connection = odbcconn
            sSQL = "SELECT 1 FROM SYS.USERS WHERE USER_NAME = 'WISYSUSER'"
            odbccmd.CommandText = sSQL
            If IsNothing(CStr(odbccmd.ExecuteScalar())) Then
                sSQL = "CREATE USER WISYSUSER PASSWORD """ & m_sSQL_LOGIN_PASS & """ NO FORCE_FIRST_PASSWORD_CHANGE"
                odbccmd.CommandText = sSQL
                sRtn = odbccmd.ExecuteNonQuery()
                sSQL = "alter user WISYSUSER DISABLE PASSWORD LIFETIME"
                odbccmd.CommandText = sSQL
                sRtn = odbccmd.ExecuteNonQuery()
            End If

            odbccmd.CommandText = "Set Schema """ & Replace(sCatalog, """", """""") & """"
            odbccmd.ExecuteScalar()
            sSQL = "GRANT CREATE ANY,SELECT,DELETE,UPDATE,INSERT,DROP,EXECUTE ON SCHEMA """ & Replace(sCatalog, """", """""") & """ To WISYSUSER"
            odbccmd.CommandText = sSQL
            sRtn = odbccmd.ExecuteScalar()
            sSQL = "GRANT CREATE ANY,SELECT,DELETE,UPDATE,INSERT,DROP,EXECUTE ON SCHEMA ""SBOCOMMON"" To WISYSUSER"
            odbccmd.CommandText = sSQL
            sRtn = odbccmd.ExecuteScalar()
            sSQL = "GRANT CREATE ANY,SELECT,DELETE,UPDATE,INSERT,DROP,EXECUTE ON SCHEMA ""COMMON"" To WISYSUSER"
            odbccmd.CommandText = sSQL
            sRtn = odbccmd.ExecuteScalar()
        Catch se As SqlException
            AddFenbeNexUserODBC = -1
            sRtnErr = se.Message
        Catch ex As Exception
            AddFenbeNexUserODBC = -1
            sRtnErr = ex.Message
        Finally
            If Not odbcconn.State = ConnectionState.Closed Then
                odbcconn.Close()
            End If
        End Try

    End Function


    ''' <summary>
    ''' On SQL Server: creates the FenbeNexUser login, or resets its password when it exists, adds
    ''' it to sysadmin and confirms the role. It then recreates the login's user in database
    ''' sCatalog as db_owner. It returns 0, or -1 with the message in sRtnErr.
    ''' </summary>
    Public Function AddFenbeNexUser(ByVal sCatalog As String, ByRef sRtnErr As String) As Integer
        Dim sqlconn As New SqlConnection
        Dim sSQL As String = ""
        Dim cmd As New SqlCommand
        Dim sRtn As String = ""

        Try
            AddFenbeNexUser = 0
            sqlconn.ConnectionString = "data source=" & sDB & ";initial catalog=" & "Master" & ";user=" & sUser & ";password=" & sPass
            sqlconn.Open()
            cmd.Connection = sqlconn
            sSQL = "SELECT 1 FROM dbo.syslogins WHERE name = 'FenbeNexUser'"
            cmd.CommandText = sSQL
            sRtn = cmd.ExecuteScalar()
            ' A missing syslogins row makes ExecuteScalar return Nothing, so the login is created;
            ' otherwise only its password is reset.
            If IsNothing(sRtn) Then                         ' User Does Not Exist
                sSQL = "exec sp_addlogin @loginame='FenbeNexUser', @passwd='" & m_sSQL_LOGIN_PASS & "'"
                cmd.CommandText = sSQL
                sRtn = cmd.ExecuteNonQuery()
            Else                                        ' User Exists
                sSQL = "EXEC sp_password @old=NULL, @new='" & m_sSQL_LOGIN_PASS & "', @loginame='FenbeNexUser'"
                cmd.CommandText = sSQL
                sRtn = cmd.ExecuteNonQuery()
            End If
            'Give user server-wide permission
            sSQL = "EXEC master..sp_addsrvrolemember @loginame = N'FenbeNexUser', @rolename = N'sysadmin'"
            cmd.CommandText = sSQL
            sRtn = cmd.ExecuteNonQuery()

            sSQL = "SELECT sysadmin FROM dbo.syslogins WHERE name = 'FenbeNexUser'"
            cmd.CommandText = sSQL
            sRtn = cmd.ExecuteScalar()
            If IsNothing(sRtn) Then
                Throw New Exception("Unable to get the Server Roles status for the FenbeNexUser.")
            Else
                ' The sysadmin column arrives as text: "1" passes and "0" throws, ending the
                ' method with -1.
                If sRtn.Equals("0") Then
                    Throw New Exception("Unable to assign the server-wide sysadmin privilege to the FenbeNexUser.")
                End If
            End If

            ' The rest runs on the same connection switched to the company database, so the user
            ' is created there rather than in master.
            sqlconn.ChangeDatabase(sCatalog)                ' Connect to the company's specified database 

            sSQL = "SELECT 1 FROM dbo.sysusers WHERE name = 'FenbeNexUser'"
            cmd.CommandText = sSQL
            sRtn = cmd.ExecuteScalar()
            If IsNothing(sRtn) Then                         ' User Does Not Exist
                'Give user database_owner permission (this is for the FenbeNexUser to create stored procedures and other database-related scripts)
                sSQL = "exec sp_adduser @loginame='FenbeNexUser', @name_in_db='FenbeNexUser', @grpname='db_owner'"
                cmd.CommandText = sSQL
                sRtn = cmd.ExecuteNonQuery()
            Else
                ' An existing user is dropped and added again, so it is remapped to the login and
                ' placed in db_owner.
                sSQL = "exec sp_dropuser @name_in_db='FenbeNexUser'"
                cmd.CommandText = sSQL
                sRtn = cmd.ExecuteNonQuery()
                sSQL = "exec sp_adduser @loginame='FenbeNexUser', @name_in_db='FenbeNexUser', @grpname='db_owner'"
                cmd.CommandText = sSQL
                sRtn = cmd.ExecuteNonQuery()
            End If

        Catch se As SqlException
            AddFenbeNexUser = -1
            sRtnErr = se.Message
        Catch ex As Exception
            AddFenbeNexUser = -1
            sRtnErr = ex.Message
        Finally
            If Not sqlconn.State = ConnectionState.Closed Then
                sqlconn.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Repeats the db_owner user setup of AddFenbeNexUser in every database whose sysobjects has an
    ''' ASN or Company table. It reuses one connection and switches database per row. Master and
    ''' model are skipped, as are databases with status bit 4096 or 512 set. It needs the
    ''' FenbeNexUser login to exist already. It returns -1 only when the listing itself fails;
    ''' otherwise the result is the default 0.
    ''' </summary>
    Public Function AddFenbeNexUserToEDI(ByRef sRtnErr As String) As Short
        Dim dsLD As DataSet = Nothing
        Dim dr As DataRow
        Dim icnt As Int16
        Dim cmd As SqlCommand = Nothing
        Dim cn As SqlConnection = Nothing
        Dim ssql As String
        Dim sRtn As String

        Try
            dsLD = New DataSet
            cmd = New SqlCommand
            cn = New SqlConnection("data source=" & sDB & ";initial catalog=" & "Master" & ";user=" & sUser & ";password=" & sPass)
            cn.Open()

            ssql = "SELECT cast(0 as bit) AS selected, db.name FROM sysdatabases db " & _
                    "WHERE db.name NOT IN ('master', 'model') " & _
                    "AND ((db.status & 4096) = 0) AND ((db.status & 512) = 0)"

            icnt = New SqlDataAdapter(ssql, cn).Fill(dsLD)
            ' No tables or no rows means there is nothing to process, and Exit Try still runs
            ' Finally.
            If dsLD.Tables.Count = 0 Then
                Exit Try
            ElseIf dsLD.Tables(0).Rows.Count = 0 Then
                Exit Try
            End If
            For Each dr In dsLD.Tables(0).Rows
                ' Errors for one database are swallowed so the loop goes on to the next.
                Try

                    cn.ChangeDatabase(dr!name.ToString.Trim)            'Switch to Selected Database
                    ssql = "select name from sysobjects where name in ('ASN','Company')"
                    cmd.Connection = cn
                    'Check for V.3 Structure
                    cmd.CommandText = ssql
                    ' ExecuteScalar returns the first matching table name, or Nothing when neither
                    ' table exists, in which case the database is left alone.
                    If Not IsNothing(CStr(cmd.ExecuteScalar())) Then
                        ssql = "SELECT 1 FROM dbo.sysusers WHERE name = 'FenbeNexUser'"
                        cmd.CommandText = ssql
                        If IsNothing(CStr(cmd.ExecuteScalar())) Then      ' User Does Not Exist
                            ssql = "exec sp_adduser @loginame='FenbeNexUser', @name_in_db='FenbeNexUser', @grpname='db_owner'"
                            cmd.CommandText = ssql
                            sRtn = cmd.ExecuteNonQuery()
                        Else
                            ssql = "exec sp_dropuser @name_in_db='FenbeNexUser'"
                            cmd.CommandText = ssql
                            sRtn = cmd.ExecuteNonQuery()
                            ssql = "exec sp_adduser @loginame='FenbeNexUser', @name_in_db='FenbeNexUser', @grpname='db_owner'"
                            cmd.CommandText = ssql
                            sRtn = cmd.ExecuteNonQuery()
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            sRtnErr = ex.Message
            AddFenbeNexUserToEDI = -1
        Finally
            If cn IsNot Nothing AndAlso cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
        End Try
    End Function

    'Creates AppRole
    Public Function AppRoleAdd(ByVal sCatalog As String, ByVal vGuest As Boolean) As Int32
        ' Opens a SQL-login connection to sCatalog and passes it to DLLRegister.setapprole, and to
        ' DLLRegister.addGuest when vGuest is set. It returns setapprole's value, or 0 when an
        ' exception occurs before that call; all exceptions are swallowed.
        Dim sqlconn As SqlConnection
        Dim iErr As Int32 = 0
        Try

            sqlconn = New SqlConnection("data source=" & sDB & ";initial catalog=" & sCatalog & ";user=" & sUser & ";password=" & sPass)
            sqlconn.Open()

            iErr = DLLRegister.setapprole(sqlconn)
            If vGuest Then
                DLLRegister.addGuest(sqlconn)
            End If


        Catch se As SqlException
        Catch ex As Exception
        Finally
            If Not sqlconn.State = ConnectionState.Closed Then
                sqlconn.Close()
            End If

            AppRoleAdd = iErr

        End Try
    End Function


End Module
