' Creates SAP Business One user-defined tables, fields, keys and views through the DI API, driven
' by a DataSet loaded from XML or from a HANA catalog query, and shows progress in a grid on this
' form. The caller sets the connection and mode properties, then showing the form calls
' CreateTables or CreateUDF, which connect to the company, fill dsTables, bind its list table to
' the grid and start bwImport. The worker walks the grid rows and calls one chain per table:
' ImportXML, CreateIdentityColumn, CreateKeys and CreateViews. It calls ImportXMLUDF per field, or
' CreateIdentityColumn alone when fixing identity columns. Progress values below 2000 mark the
' current row. The value 2000 ends the run on success or error: it disconnects the company, clears
' bWorking and closes the form, which refuses to close while bWorking is set.
Imports System.Data.SqlClient
Imports SAPbobsCOM
Imports System.ComponentModel
Imports System.Data.Odbc

Public Class frmImportSAPTables
#Region "Enumerations"
    ''' <summary>
    ''' Database server kinds with fixed numeric values, typed for c_oDBType.
    ''' </summary>
    Public Enum c_eDataServerType
        HANADB = 9
        MSSQL = 1
        MSSQL2005 = 4
        MSSQL2008 = 6
        MSSQL2012 = 7
        MSSQL2014 = 8
    End Enum
    ''' <summary>
    ''' Chooses where the rows come from: File reads FileName as XML, Stream parses the XML string,
    ''' and FixIdentityColumn lists existing tables from the catalog and makes the worker only
    ''' rebuild identity columns.
    ''' </summary>
    Public Enum c_eExecutionType
        File
        Stream
        FixIdentityColumn
    End Enum
    ''' <summary>
    ''' UDT creates whole user tables from the "TableNames" list; UDF adds fields to existing tables
    ''' from the "UDF" list. Read by the Shown handler and by bwImport_DoWork.
    ''' </summary>
    Public Enum c_eImportType
        UDT
        UDF
    End Enum
#End Region
#Region "Class Fields"
    ''' <summary>
    ''' Result code and message shared by the worker-thread methods; they outlive each row, so a
    ''' value set earlier on this form is still seen by the next row's check.
    ''' </summary>
    Dim c_iRtn As Integer
    Dim c_sRtnErr As String
    Dim c_sFileName As String = ""
    Dim c_sXML As String = ""
    ''' <summary>
    ''' Holds the loaded schema. For tables this is the "TableNames" list, one table per source
    ''' table with name, datatype, size and delete columns, an optional "&lt;table&gt;_Keys" table,
    ''' and one "&lt;table&gt;_&lt;key name&gt;" table per key listing its columns. For fields it
    ''' holds the "UDF" list.
    ''' </summary>
    Dim dsTables As New DataSet
    Dim c_oSQLConn As SqlConnection
    Dim c_oSQLCMD As SqlCommand
    Dim c_oODBCConn As OdbcConnection
    Dim c_oODBCCMD As OdbcCommand

    Dim c_sServer As String = ""
    Dim c_sDBUserName As String = ""
    Dim c_sDBPassword As String = ""
    Dim c_sDB As String = ""
    Dim c_sSAPUser As String = ""
    Dim c_sSAPPassword As String = ""
    Dim c_oDBType As c_eDataServerType
    Dim c_oExecutionType As c_eExecutionType
    Dim c_oImportType As c_eImportType
    Dim c_bHide As Boolean = False
#End Region
    ''' <summary>
    ''' Set when the worker starts and cleared by the 2000 progress report; FormClosing cancels any
    ''' close while it is True.
    ''' </summary>
    Dim bWorking As Boolean = False

#Region "Class Properties"
    Public Property RunHidden() As Boolean
        Get
            RunHidden = c_bHide
        End Get
        Set(ByVal value As Boolean)
            c_bHide = value
        End Set
    End Property
    ''' <summary>
    ''' Server, database and user settings are passed to SAPConnect by CreateTables and CreateUDF,
    ''' so they must be set before the form is shown.
    ''' </summary>
    Public Property Server() As String
        Get
            Server = c_sServer
        End Get
        Set(ByVal value As String)
            c_sServer = value
        End Set
    End Property
    ''' <summary>
    ''' Used as the company name for SAPConnect, as the schema name in catalog queries and ALTER
    ''' statements, and as the database argument for view SQL.
    ''' </summary>
    Public Property CompanyDB() As String
        Get
            CompanyDB = c_sDB
        End Get
        Set(ByVal value As String)
            c_sDB = value
        End Set
    End Property
    Public Property DBUserName() As String
        Get
            DBUserName = c_sDBUserName
        End Get
        Set(ByVal value As String)
            c_sDBUserName = value
        End Set
    End Property
    Public Property DBPassword() As String
        Get
            DBPassword = c_sDBPassword
        End Get
        Set(ByVal value As String)
            c_sDBPassword = value
        End Set
    End Property
    Public Property SAPUser() As String
        Get
            SAPUser = c_sSAPUser
        End Get
        Set(ByVal value As String)
            c_sSAPUser = value
        End Set
    End Property
    Public Property SAPPassword() As String
        Get
            SAPPassword = c_sSAPPassword
        End Get
        Set(ByVal value As String)
            c_sSAPPassword = value
        End Set
    End Property
    Public Property ExecutionType() As c_eExecutionType
        Get
            ExecutionType = c_oExecutionType
        End Get
        Set(ByVal value As c_eExecutionType)
            c_oExecutionType = value
        End Set
    End Property
    Public Property ImportType() As c_eImportType
        Get
            ImportType = c_oImportType
        End Get
        Set(ByVal value As c_eImportType)
            c_oImportType = value
        End Set
    End Property

    ''' <summary>
    ''' Read only when ExecutionType is File.
    ''' </summary>
    Public Property FileName() As String
        Get
            FileName = c_sFileName
        End Get
        Set(ByVal value As String)
            c_sFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Parsed only when ExecutionType is Stream.
    ''' </summary>
    Public Property XML() As String
        Get
            XML = c_sXML
        End Get
        Set(ByVal value As String)
            c_sXML = value
        End Set
    End Property
#End Region
#Region "Class Methods"
    ''' <summary>
    ''' Returns 0 once the import has started, not when it finishes, because the work runs on
    ''' bwImport. A failed connect returns its code unchanged, and a missing list table gives -1
    ''' with sRtnErr set.
    ''' </summary>
    Public Function CreateTables(ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer = 0

        'connect to the SAP Company
        iRtn = SQLControl.SAPConnect(c_sDB, c_sSAPUser, c_sSAPPassword, False, sRtnErr, c_sServer, c_sDBUserName, c_sDBPassword)

        If iRtn = 0 Then
            'clear out the data sets
            dsTables.Tables.Clear()
            ' An exception from ReadXml is not caught here and reaches the caller.
            If c_oExecutionType = c_eExecutionType.File Then
                dsTables.ReadXml(c_sFileName)
            ElseIf c_oExecutionType = c_eExecutionType.Stream Then
                Dim reader As System.IO.TextReader = New System.IO.StringReader(c_sXML)
                dsTables.ReadXml(reader)
            ElseIf c_oExecutionType = c_eExecutionType.FixIdentityColumn Then
                ' GetTablesForIdentityCreate replaces dsTables with a catalog result renamed to
                ' "TableNames", so the structure checks below apply to it as well.
                iRtn = GetTablesForIdentityCreate(sRtnErr)
                If iRtn <> 0 Then Return iRtn
            End If

            ' An empty DataSet and one without the "TableNames" table both count as an invalid
            ' structure.
            If dsTables.Tables.Count = 0 Then
                sRtnErr = "Import tables for SAP: Invalid file structure"
                iRtn = -1
            ElseIf dsTables.Tables.Contains("TableNames") = False Then
                sRtnErr = "Import tables for SAP: Invalid file structure"
                iRtn = -1
            Else
                'add a column for our tick mark and clock
                If dsTables.Tables("TableNames").Columns.Contains("icon") = False Then
                    dsTables.Tables("TableNames").Columns.Add("icon", GetType(Image))
                    For Each oRow As DataRow In dsTables.Tables("TableNames").Rows
                        oRow("icon") = ImageList1.Images(2)
                    Next
                End If

                gcTables.DataSource = dsTables.Tables("TableNames")
                ' Row 0 gets the in-progress image here, because the progress handler only marks
                ' the row after the one it reports.
                gvTables.SetRowCellValue(0, "icon", DLLRegister.UpdateImage)
                ' RunWorkerAsync throws if the worker is still busy, so this start can happen only
                ' once per run.
                bwImport.RunWorkerAsync()

            End If
        End If
        Return iRtn
    End Function
    ''' <summary>
    ''' Same flow as CreateTables, but it requires a "UDF" table whose rows each describe one field,
    ''' and it shows the "columnname" grid column before binding.
    ''' </summary>
    Public Function CreateUDF(ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer = 0

        'connect to the SAP Company
        iRtn = SQLControl.SAPConnect(c_sDB, c_sSAPUser, c_sSAPPassword, False, sRtnErr, c_sServer, c_sDBUserName, c_sDBPassword)

        If iRtn = 0 Then
            'clear out the data sets
            dsTables.Tables.Clear()
            If c_oExecutionType = c_eExecutionType.File Then
                dsTables.ReadXml(c_sFileName)
            ElseIf c_oExecutionType = c_eExecutionType.Stream Then
                Dim reader As System.IO.TextReader = New System.IO.StringReader(c_sXML)
                dsTables.ReadXml(reader)
            ElseIf c_oExecutionType = c_eExecutionType.FixIdentityColumn Then
                iRtn = GetTablesForIdentityCreate(sRtnErr)
                If iRtn <> 0 Then Return iRtn
            End If

            If dsTables.Tables.Count = 0 Then
                sRtnErr = "Import UDF for SAP: Invalid file structure"
                iRtn = -1
            ElseIf dsTables.Tables.Contains("UDF") = False Then
                sRtnErr = "Import UDF for SAP: Invalid file structure"
                iRtn = -1
            Else
                'add a column for our tick mark and clock
                If dsTables.Tables("UDF").Columns.Contains("icon") = False Then
                    dsTables.Tables("UDF").Columns.Add("icon", GetType(Image))
                    For Each oRow As DataRow In dsTables.Tables("UDF").Rows
                        oRow("icon") = ImageList1.Images(2)
                    Next
                End If
                ' Only the field import makes the columnname grid column visible.
                gvTables.Columns("columnname").Visible = True
                gcTables.DataSource = dsTables.Tables("UDF")
                gvTables.SetRowCellValue(0, "icon", DLLRegister.UpdateImage)
                bwImport.RunWorkerAsync()

            End If
        End If
        Return iRtn
    End Function
    Private Function GetTablesForIdentityCreate(ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer
        Dim sSQL As String = ""

        'clear out the data sets
        dsTables.Tables.Clear()
        ' Single quotes in the schema name are doubled to keep the literal intact; @ is a literal
        ' character of the table names in the LIKE pattern.
        sSQL = "select object_name as ""tablename"" from sys.objects where schema_name = '" & Replace(c_sDB, "'", "''") & "' and object_name like '@AGY%' and object_type = 'TABLE'"
        dsTables = SQLControl.GetDataSetwDBODBC(sSQL, "")
        ' When the query yields no table, nothing is renamed and CreateTables then reports an
        ' invalid structure.
        If dsTables.Tables.Count > 0 Then dsTables.Tables(0).TableName = "TableNames"
        Return iRtn
    End Function
    ''' <summary>
    ''' Runs on the worker thread. For each grid row it derives the user-table name, then imports
    ''' fields, converts Code to an identity column, adds keys and rebuilds the view, in that order.
    ''' It stops at the first error, and each step is logged to the Application event log.
    ''' </summary>
    Public Sub ThreadForTableCreate()
        Dim iLoopCounter As Integer, sTableName As String

        Dim EventLogger As New EventLog()
        EventLogger.Source = "Application"
        Try
            'loop through the tables in the table view
            For iLoopCounter = 0 To gvTables.RowCount - 1
                ' ProgressChanged sets image 0 on this row and image 4 on the next. Row indexes
                ' must stay below 2000, which is reserved for ending the run.
                bwImport.ReportProgress(iLoopCounter)
                sTableName = gvTables.GetRowCellValue(iLoopCounter, "tablename").ToString

                ' A leading WS or WI in any case is cut off, AGY is prefixed and the result is cut
                ' to 19 characters. Example: "wsCustomerOrderLines" becomes "CustomerOrderLines",
                ' then "AGYCustomerOrderLines" with 21 characters, then "AGYCustomerOrderLin".
                If Mid(sTableName.ToUpper, 1, 2) = "WS" Or Mid(sTableName.ToUpper, 1, 2) = "WI" Then
                    sTableName = Strings.Right(sTableName, Len(sTableName) - 2)
                End If
                sTableName = "AGY" & sTableName
                sTableName = Mid(sTableName, 1, 19)

                ' Every failure below exits the loop, so this check only sees a non-zero value
                ' left from before this row ran.
                If c_iRtn <> 0 Then
                    MsgBox(c_sRtnErr)
                    bwImport.ReportProgress(2000)
                    Exit Sub
                Else
                    EventLogger.WriteEntry("Product Updater: Adding/Updating Table: " & sTableName, EventLogEntryType.Information)
                    ' ImportXML gets both names: the shortened one names the user table, and the
                    ' original one selects the field table in dsTables.
                    c_iRtn = ImportXML(sTableName, gvTables.GetRowCellValue(iLoopCounter, "tablename").ToString, c_sRtnErr)
                    If c_iRtn <> 0 Then
                        MsgBox(c_sRtnErr)
                        bwImport.ReportProgress(2000)
                        Exit Sub
                    Else
                        EventLogger.WriteEntry("Product Updater: Creating Identity Column for Table: " & sTableName, EventLogEntryType.Information)
                        ' This step comes after ImportXML because the table must exist before its
                        ' Code column can be replaced.
                        c_iRtn = CreateIdentityColumn(sTableName, c_sRtnErr)
                        If c_iRtn <> 0 Then
                            MsgBox(c_sRtnErr)
                            bwImport.ReportProgress(2000)
                            Exit Sub
                        Else
                            EventLogger.WriteEntry("Product Updater: Creating Keys for Table: " & sTableName, EventLogEntryType.Information)
                            ' Keys come after the fields because their elements refer to field
                            ' aliases created by ImportXML.
                            c_iRtn = CreateKeys(sTableName, gvTables.GetRowCellValue(iLoopCounter, "tablename").ToString, c_sRtnErr)
                            If c_iRtn <> 0 Then
                                MsgBox(c_sRtnErr)
                                bwImport.ReportProgress(2000)
                                Exit Sub
                            Else
                                EventLogger.WriteEntry("Product Updater: Creating Views for Table: " & sTableName, EventLogEntryType.Information)
                                ' The completion entry is written before the result is checked, so
                                ' it is logged even when view creation failed.
                                c_iRtn = CreateViews(sTableName, gvTables.GetRowCellValue(iLoopCounter, "tablename").ToString, c_sRtnErr)
                                EventLogger.WriteEntry("Product Updater: View Creation Complete for Table: " & sTableName, EventLogEntryType.Information)
                                If c_iRtn <> 0 Then
                                    MsgBox(c_sRtnErr)
                                    bwImport.ReportProgress(2000)
                                    Exit Sub
                                End If

                            End If
                        End If
                    End If
                End If

            Next
            ' 2000 makes ProgressChanged disconnect, clear bWorking and close the form; it is also
            ' sent on every error exit in this method.
            bwImport.ReportProgress(2000)
        Catch ex As Exception
            ' An exception with an empty message falls back to the DI API's last error
            ' description.
            If ex.Message = "" Then
                MsgBox(g_oCompany.GetLastErrorDescription)
            Else
                MsgBox(ex.Message)
            End If

            bwImport.ReportProgress(2000)
        End Try


    End Sub
    ''' <summary>
    ''' Worker-thread loop for field import. Each "UDF" row supplies target table, column,
    ''' description, data type, size and delete flag to ImportXMLUDF, and the first non-zero result
    ''' stops the run.
    ''' </summary>
    Public Sub ThreadForUDFCreate()
        Dim iLoopCounter As Integer, sTableName As String
        ' iSize is declared outside the loop, so a row with an empty size reuses the previous
        ' row's value.
        Dim iSize As Integer = 0
        Try
            'loop through the tables in the table view
            For iLoopCounter = 0 To gvTables.RowCount - 1
                bwImport.ReportProgress(iLoopCounter)
                sTableName = gvTables.GetRowCellValue(iLoopCounter, "tablename").ToString

                If gvTables.GetRowCellValue(iLoopCounter, "size").ToString <> "" Then
                    ' The size text is converted to Integer implicitly, so non-numeric text throws
                    ' and ends in the Catch.
                    iSize = gvTables.GetRowCellValue(iLoopCounter, "size").ToString
                End If
                ' The delete cell text is converted implicitly to the Boolean bDelete, so it must
                ' hold text such as True or False.
                c_iRtn = ImportXMLUDF(sTableName, gvTables.GetRowCellValue(iLoopCounter, "columnname").ToString, gvTables.GetRowCellValue(iLoopCounter, "columndescription").ToString, gvTables.GetRowCellValue(iLoopCounter, "datatype").ToString, iSize, gvTables.GetRowCellValue(iLoopCounter, "delete").ToString, c_sRtnErr)
                If c_iRtn <> 0 Then
                    MsgBox(c_sRtnErr)
                    bwImport.ReportProgress(2000)
                    Exit Sub
                End If
            Next
            bwImport.ReportProgress(2000)
        Catch ex As Exception
            If ex.Message = "" Then
                MsgBox(g_oCompany.GetLastErrorDescription)
            Else
                MsgBox(ex.Message)
            End If
            bwImport.ReportProgress(2000)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Code column of user table @&lt;name&gt; as an INTEGER identity on HANA, unless
    ''' table_columns already shows Code as GENERATED BY DEFAULT AS IDENTITY. It drops the primary
    ''' key, drops Code, adds Code as identity and puts the primary key back on it. The key is
    ''' dropped first because it is defined on Code, and existing Code values are lost with the
    ''' drop. Returns -1 with sRtnerr at the first failed statement, otherwise 0.
    ''' </summary>
    Private Function CreateIdentityColumn(sTableName As String, ByRef sRtnerr As String) As Integer
        Dim sSQL As String = ""
        Try
            ' Callers pass the name without @; it is upper-cased and prefixed, so "AGYOrders"
            ' becomes "@AGYORDERS".
            sTableName = "@" & sTableName.ToUpper
            sSQL = SQLControl.GetOneValuewDBODBC("select count(1) From table_columns where schema_name = '" & Replace(c_sDB, "'", "''") & "' and table_name = '" & Replace(sTableName, "'", "''") & "' and column_name = 'Code' and generation_type = 'BY DEFAULT AS IDENTITY'", "")
            ' The count comes back as text; only "0" triggers the rebuild, so a rerun skips tables
            ' that are already converted.
            If sSQL = "0" Then

                ' ExecuteSQLwDBODBC returns an error text, empty on success, which becomes
                ' sRtnerr. QuoteIdentifier keeps the @ and the upper case intact in the
                ' identifier.
                sSQL = SQLControl.ExecuteSQLwDBODBC("alter table " & QuoteIdentifier(c_sDB) & "." & QuoteIdentifier(sTableName) & " drop primary key", "", "Fenbenex Product Updater")
                If sSQL <> "" Then
                    CreateIdentityColumn = -1
                    sRtnerr = sSQL
                    Exit Function
                End If

                ' If this or a later statement fails, the steps already done stay in place, so the
                ' table may be left without its key or its Code column.
                sSQL = SQLControl.ExecuteSQLwDBODBC("alter table " & QuoteIdentifier(c_sDB) & "." & QuoteIdentifier(sTableName) & " drop (""Code"")", "", "Fenbenex Product Updater")
                If sSQL <> "" Then
                    CreateIdentityColumn = -1
                    sRtnerr = sSQL
                    Exit Function
                End If

                sSQL = SQLControl.ExecuteSQLwDBODBC("alter table " & QuoteIdentifier(c_sDB) & "." & QuoteIdentifier(sTableName) & " add (""Code"" INTEGER CS_INT GENERATED BY DEFAULT AS IDENTITY)", "", "Fenbenex Product Updater")
                If sSQL <> "" Then
                    CreateIdentityColumn = -1
                    sRtnerr = sSQL
                    Exit Function
                End If

                sSQL = SQLControl.ExecuteSQLwDBODBC("alter table " & QuoteIdentifier(c_sDB) & "." & QuoteIdentifier(sTableName) & " add PRIMARY KEY (""Code"")", "", "Fenbenex Product Updater")
                If sSQL <> "" Then
                    CreateIdentityColumn = -1
                    sRtnerr = sSQL
                    Exit Function
                End If
            End If
        Catch ex As Exception
            CreateIdentityColumn = -1
            sRtnerr = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Creates the user table when GetByKey finds no name, then adds, enlarges or removes its
    ''' fields from the XML rows of sOriginalTableName. A new table skips the CheckFieldID lookup
    ''' and treats every field as new. Returns 0, a DI API code from GetLastError, or -1 with a
    ''' prefixed message on exception.
    ''' </summary>
    Private Function ImportXML(sTableName As String, sOriginalTableName As String, ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer, bExists As Boolean = False, bUpdate As Boolean = True, iFieldID As Integer
        Dim oUserTable As SAPbobsCOM.UserTablesMD
        Dim oUserFields As SAPbobsCOM.UserFieldsMD
        Dim sSQL As String = "", bNewTable As Boolean = False

        Try
            oUserTable = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserTables)
            ' The shortened, upper-cased name without @ is used for the table and field objects,
            ' while the field lookup and the field GetByKey prefix it with @.
            sSQL = Mid(sTableName, 1, 19)
            oUserTable.GetByKey(sSQL.ToUpper)
            ' An empty TableName after GetByKey is taken to mean the table does not exist yet.
            If oUserTable.TableName = "" Then
                bNewTable = True
                oUserTable.TableName = sSQL.ToUpper
                oUserTable.TableDescription = ""
                oUserTable.TableType = BoUTBTableType.bott_NoObjectAutoIncrement
                iRtn = oUserTable.Add
                If iRtn <> 0 Then
                    ' A result of -1 from Add is accepted as success; any other non-zero result is
                    ' replaced by GetLastError's code and message and returned.
                    If iRtn = -1 Then
                        iRtn = 0
                    Else
                        g_oCompany.GetLastError(iRtn, sRtnErr)
                        If Not IsNothing(oUserTable) Then
                            Fenbenex.Common.ComHelper.ReleaseObject(oUserTable)
                            oUserTable = Nothing
                            System.GC.Collect()
                        End If
                        Return iRtn
                    End If
                End If
            End If
            ' The table object is released explicitly and GC.Collect is forced, so the COM
            ' reference is freed before the fields object is taken.
            If Not IsNothing(oUserTable) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oUserTable)
                oUserTable = Nothing
                System.GC.Collect()
            End If

            oUserFields = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserFields)
            oUserFields.TableName = sSQL.ToUpper
            ' dsTables must hold a table with the original name and name, datatype, size and
            ' delete columns; if it is missing, this throws into the Catch.
            For Each row As DataRow In dsTables.Tables(sOriginalTableName).Rows
                Dim iSize As Integer = 0
                'check whether value is in SAP
                Integer.TryParse(row("size").ToString, iSize)
                ' Fields of a freshly created table are all added without looking them up.
                If bNewTable Then
                    bExists = False
                    bUpdate = True
                Else
                    If CheckFieldID("@" & sSQL, row("name").ToString, row("datatype").ToString, iSize, bExists, bUpdate, iFieldID, sRtnErr) <> 0 Then
                        If Not IsNothing(oUserFields) Then
                            Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                            oUserFields = Nothing
                            System.GC.Collect()
                        End If
                        Return iRtn
                    End If
                End If

                'if we have already set up the table we dont need to set it up again
                If bUpdate = True AndAlso oUserFields Is Nothing Then
                    oUserFields = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserFields)
                    oUserFields.TableName = sSQL.ToUpper
                End If


                ' An existing field is loaded by its FieldID when it needs resizing or when its
                ' row is marked for deletion.
                If bExists = True AndAlso (bUpdate = True OrElse row("delete")) Then

                    If oUserFields.GetByKey("@" & sSQL, iFieldID) = False Then 'should result in a get if its available
                        sRtnErr = "Unable To acquire Field To Update"
                        c_iRtn = -1
                        If Not IsNothing(oUserFields) Then
                            Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                            oUserFields = Nothing
                            System.GC.Collect()
                        End If
                        Return iRtn

                    Else


                        ' A failed Remove fills iRtn and sRtnErr from GetLastError, and processing
                        ' continues with the next row.
                        If row("delete") = True Then
                            iRtn = oUserFields.Remove()
                            If iRtn <> 0 Then
                                g_oCompany.GetLastError(iRtn, sRtnErr)
                            End If
                        End If
                    End If
                End If
                ' Rows not marked for deletion are added when new or updated when an update was
                ' asked for. The name is upper-cased, and the original text becomes the
                ' description.
                If row("delete") = False Then

                    'do the following to create a field
                    If bUpdate = True Then
                        oUserFields.Name = row("name").ToString.ToUpper
                        oUserFields.Description = row("name").ToString
                        ' XML types map to DI API types: nvarchar to alphanumeric capped at 254,
                        ' numeric to float quantity, smallint to numeric size 5, int to numeric
                        ' size 11, datetime to date and ntext to memo. Any other name leaves the
                        ' type unset. Example: nvarchar with size 300 gets Size and EditSize 254.
                        Select Case row("datatype").ToString
                            Case "nvarchar"
                                oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Alpha
                                oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                                If CType(row("size").ToString, Integer) > 254 Then
                                    oUserFields.Size = 254
                                    oUserFields.EditSize = 254
                                Else
                                    oUserFields.Size = CType(row("size").ToString, Integer)
                                    oUserFields.EditSize = CType(row("size").ToString, Integer)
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

                        ' Add results 0 and -1 pass, and -2035 is reset to 0; any other code
                        ' returns GetLastError's code and message.
                        If bExists = False Then
                            iRtn = oUserFields.Add()
                            If iRtn = 0 Or iRtn = -1 Then

                            ElseIf iRtn = -2035 Then
                                iRtn = 0
                            Else
                                g_oCompany.GetLastError(iRtn, sRtnErr)
                                If Not IsNothing(oUserFields) Then
                                    Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                                    oUserFields = Nothing
                                    System.GC.Collect()
                                End If

                                Return iRtn
                            End If

                        Else
                            If bUpdate = True Then
                                iRtn = oUserFields.Update()
                                If iRtn <> 0 Then
                                    g_oCompany.GetLastError(iRtn, sRtnErr)
                                    If Not IsNothing(oUserFields) Then
                                        Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                                        oUserFields = Nothing
                                        System.GC.Collect()
                                    End If

                                    Return iRtn

                                End If
                            End If
                        End If
                    End If


                End If
            Next
            ' The fields object is released once after the last row, with GC.Collect forced.
            If Not IsNothing(oUserFields) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                oUserFields = Nothing
                System.GC.Collect()
            End If
        Catch ex As Exception
            ' An exception from any DI API call becomes -1 with this prefixed message.
            sRtnErr = "Exception importing tables For SAP: " + ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function

    ''' <summary>
    ''' Handles one field on an existing table, using the same upper-cased table name for TableName,
    ''' the lookup and GetByKey. CheckFieldID decides whether the field exists and must change.
    ''' Returns 0, a DI API code from GetLastError, or -1 with a prefixed message on exception.
    ''' </summary>
    Private Function ImportXMLUDF(sTableName As String, sColumnName As String, sColumnDescription As String, sDataType As String, iSize As Integer, bDelete As Boolean, ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer, bExists As Boolean = False, bUpdate As Boolean = True, iFieldID As Integer
        Dim oUserFields As SAPbobsCOM.UserFieldsMD

        Try
            'do the following to create a field
            oUserFields = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserFields)
            oUserFields.TableName = sTableName.ToUpper

            If CheckFieldID(sTableName.ToUpper, sColumnName, sDataType, iSize, bExists, bUpdate, iFieldID, sRtnErr) <> 0 Then
                If Not IsNothing(oUserFields) Then
                    Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                    oUserFields = Nothing
                    System.GC.Collect()
                End If
                Return iRtn
            End If

            'if we have already set up the table we dont need to set it up again
            If bExists = True Then
                If bUpdate = True Then
                    If oUserFields.GetByKey(sTableName.ToUpper, iFieldID) = False Then 'should result in a get if its available
                        sRtnErr = "Unable To acquire Field To Update"
                        c_iRtn = -1
                        If Not IsNothing(oUserFields) Then
                            Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                            oUserFields = Nothing
                            System.GC.Collect()
                        End If
                        Return iRtn

                    Else

                        'do the following to delete a field
                        If bDelete = True Then
                            iRtn = oUserFields.Remove()
                            If iRtn <> 0 Then
                                g_oCompany.GetLastError(iRtn, sRtnErr)
                            End If

                        End If
                    End If
                End If
            End If

            'do the following to create a field
            If bDelete = False Then
                If bUpdate = True Then
                    oUserFields.Name = sColumnName
                    oUserFields.Description = sColumnDescription
                    ' Same type mapping as ImportXML, but the column name keeps its case, the
                    ' description comes from the row, and the given iSize is used. Example:
                    ' nvarchar with iSize 80 gives Size and EditSize 80, and 400 gives 254.
                    Select Case sDataType
                        Case "nvarchar"
                            oUserFields.Type = SAPbobsCOM.BoFieldTypes.db_Alpha
                            oUserFields.SubType = SAPbobsCOM.BoFldSubTypes.st_None
                            If iSize > 254 Then
                                oUserFields.Size = 254
                                oUserFields.EditSize = 254
                            Else
                                oUserFields.Size = iSize
                                oUserFields.EditSize = iSize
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

                    ' An existing field reaching here was loaded by GetByKey above, so Update
                    ' writes the new definition over it.
                    If bExists = False Then
                        iRtn = oUserFields.Add()
                        ' 0 and -1 both count as success, and -2035 is reset to 0; any other code
                        ' returns GetLastError's code and message.
                        If iRtn = 0 Then

                        ElseIf iRtn = -1 Then

                        ElseIf iRtn = -2035 Then
                            iRtn = 0
                        Else
                            g_oCompany.GetLastError(iRtn, sRtnErr)
                            If Not IsNothing(oUserFields) Then
                                Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                                oUserFields = Nothing
                            End If

                            Return iRtn
                        End If

                    Else
                        iRtn = oUserFields.Update()
                        If iRtn <> 0 Then
                            g_oCompany.GetLastError(iRtn, sRtnErr)
                            If Not IsNothing(oUserFields) Then
                                Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                                oUserFields = Nothing
                            End If

                            Return iRtn

                        End If
                    End If
                End If
            End If
            If Not IsNothing(oUserFields) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oUserFields)
                oUserFields = Nothing
            End If
        Catch ex As Exception
            sRtnErr = "Exception importing UDF For SAP: " + ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function
    ''' <summary>
    ''' Reports through ByRef values whether a field exists, its FieldID, and whether the requested
    ''' definition needs an update, based on the recordset's FieldID and EditSize. nvarchar needs an
    ''' update when the new size exceeds EditSize, int when EditSize is below 11, and other types
    ''' never. Example: nvarchar size 100 over EditSize 50 gives True; size 30 gives False. Returns
    ''' 0, or -1 on exception.
    ''' </summary>
    Private Function CheckFieldID(sTable As String, sField As String, sDataType As String, iSize As Integer, ByRef bFound As Boolean, ByRef bUpdate As Boolean, ByRef iFieldID As Integer, ByRef sRtnErr As String) As Integer
        Dim sSQL As String = "", oDS As New DataSet

        ' The query text uses HANA syntax, with quoted mixed-case column names and ifnull.
        sSQL = "select ""FieldID"",ifnull(""EditSize"",'') ""EditSize"" from cufd where ""TableID"" = '" & sTable & "' and ""AliasID"" = '" & sField & "'"
        Dim oRecordset As SAPbobsCOM.Recordset = Nothing
        Dim iEditSize As Integer

        Try
            oRecordset = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
            sSQL = "select FieldID, isnull(EditSize,'') EditSize from cufd where tableid = '" & sTable & "' and aliasid = '" & sField & "'"

            ' When there is no row, the field counts as new: bUpdate True and FieldID -1.
            If oRecordset.EoF = True Then
                bFound = False
                bUpdate = True
                iFieldID = -1
            Else


                bFound = True
                ' TryParse yields 0 for an empty or non-numeric value, so an empty EditSize makes
                ' any positive nvarchar size, and any int, need an update.
                Integer.TryParse(oRecordset.Fields.Item("FieldID").Value.ToString, iFieldID)
                Integer.TryParse(oRecordset.Fields.Item("EditSize").Value.ToString, iEditSize)
                Select Case sDataType.ToUpper
                    Case "NVARCHAR"
                        bUpdate = If(iSize > iEditSize, True, False)
                    Case "INT"
                        bUpdate = If(iEditSize < 11, True, False)
                    Case Else
                        bUpdate = False
                End Select


            End If
            CheckFieldID = 0
        Catch ex As Exception
            CheckFieldID = -1
        Finally

            ' The recordset is released in Finally so it is freed on success and on exception
            ' alike.
            If Not IsNothing(oRecordset) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oRecordset)
                oRecordset = Nothing
                System.GC.Collect()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Sets bFound from whether the OUKD query returns a row for the given table and key name, with
    ''' quotes in both names doubled. Returns 0, or -1 on exception, which leaves bFound unchanged.
    ''' </summary>
    Private Function CheckKeyExists(sTable As String, sKeyName As String, ByRef bFound As Boolean, ByRef sRtnErr As String) As Integer
        Dim sSQL As String = ""
        Dim oRecordset As SAPbobsCOM.Recordset = Nothing
        Try
            sSQL = "select ""KeyName"" from OUKD where ""TableName"" = '" & Replace(sTable, "'", "''") & "' and ""KeyName"" = '" & Replace(sKeyName, "'", "''") & "'"
            oRecordset = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.BoRecordset)
            oRecordset.DoQuery(sSQL)

            If oRecordset.EoF = True Then

                bFound = False

            Else
                bFound = True

            End If
            CheckKeyExists = 0
        Catch ex As Exception
            CheckKeyExists = -1
        Finally

            If Not IsNothing(oRecordset) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oRecordset)
                oRecordset = Nothing
                System.GC.Collect()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Removes each key that oukd lists for table @&lt;name&gt;, one at a time through UserKeysMD.
    ''' Returns 0 when there are none or when each Remove gives 0 or -1, and 0 for the exception
    ''' "Data too large for the field". Other failures return GetLastError's code, or -1 with a
    ''' message.
    ''' </summary>
    Private Function DeleteKeys(sTableName As String, sOriginalTableName As String, ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer
        Dim oUserKeys As SAPbobsCOM.UserKeysMD
        Dim oDS As New DataSet
        Try
            ' The key ids are read over ODBC; the table name gets @ and doubled quotes.
            oDS = SQLControl.GetDataSetwDBODBC("select ""KeyId"" from oukd where ""TableName"" = '@" & Replace(sTableName, "'", "''") & "'", c_sDB)
            If oDS.Tables.Count = 0 Then Exit Function
            If oDS.Tables(0).Rows.Count = 0 Then Exit Function
            oUserKeys = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserKeys)
            oUserKeys.TableName = Mid(sTableName, 1, 19).ToUpper

            For Each row As DataRow In oDS.Tables(0).Rows
                ' row("keyid") finds the KeyId column because DataRow column lookup ignores case
                ' when the name is unambiguous.
                If oUserKeys.GetByKey("@" & sTableName, row("keyid")) = False Then
                    g_oCompany.GetLastError(DeleteKeys, sRtnErr)
                    Exit Function
                Else
                    iRtn = oUserKeys.Remove
                    If iRtn <> 0 Then
                        If iRtn = -1 Then
                            iRtn = 0
                            sRtnErr = ""
                        Else
                            g_oCompany.GetLastError(DeleteKeys, sRtnErr)
                            Exit Function
                        End If
                    End If
                End If
            Next
            Fenbenex.Common.ComHelper.ReleaseObject(oUserKeys)
            oUserKeys = Nothing
        Catch ex As System.Exception
            If Not IsNothing(oUserKeys) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oUserKeys)
                oUserKeys = Nothing
            End If

            If ex.Message = "Data too large for the field" Then
                sRtnErr = ""
                DeleteKeys = 0
            Else
                sRtnErr = "Exception Creating Keys for SAP: " + ex.Message
                DeleteKeys = -1
                Exit Function
            End If

        End Try
    End Function
    ''' <summary>
    ''' Adds one user key per row of "&lt;original&gt;_Keys" that is not already present, naming the
    ''' key index_id minus 1 and taking its columns from "&lt;original&gt;_&lt;key name&gt;".
    ''' Example: a row with index_id 2, name IX_Cust and is_unique True on "Orders" gives a unique
    ''' key named "1", with columns read from table "Orders_IX_Cust".
    ''' </summary>
    Private Function CreateKeys(sTableName As String, sOriginalTableName As String, ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer, bFound As Boolean
        Dim oUserOKey As SAPbobsCOM.UserKeysMD

        Try
            ' Tables(name) returns Nothing for a missing table, so a source table without keys
            ' succeeds at once.
            If IsNothing(dsTables.Tables(sOriginalTableName & "_Keys")) Then
                CreateKeys = 0
                sRtnErr = ""
                Exit Function
            End If

            For Each oKEYRow As DataRow In dsTables.Tables(sOriginalTableName & "_Keys").Rows
                Dim oRow As DataRow
                Dim iCount As Integer
                Dim iKeyID As Integer = CInt(oKEYRow("index_id")) - 1
                ' Only bFound from this check decides whether the key is added.
                CheckKeyExists("@" & sTableName, iKeyID, bFound, sRtnErr) 'checks whether its in SAP
                If bFound = False Then
                    oUserOKey = g_oCompany.GetBusinessObject(SAPbobsCOM.BoObjectTypes.oUserKeys)
                    oUserOKey.TableName = Mid(sTableName, 1, 19).ToUpper
                    oUserOKey.KeyName = iKeyID
                    If oKEYRow("is_unique") = True Then
                        oUserOKey.Unique = BoYesNoEnum.tYES
                    Else
                        oUserOKey.Unique = BoYesNoEnum.tNO
                    End If

                    iCount = 0
                    ' The first column fills the element the key object starts with, and each
                    ' later column calls Elements.Add first, so n columns give n elements.
                    For Each oRow In dsTables.Tables(sOriginalTableName & "_" & oKEYRow("name").ToString).Rows
                        If iCount > 0 Then
                            oUserOKey.Elements.Add()
                        End If
                        oUserOKey.Elements.ColumnAlias = oRow("name").ToString.ToUpper
                        iCount = iCount + 1
                    Next

                    iRtn = oUserOKey.Add()

                    If iRtn <> 0 Then
                        'this is throwing an error stating the fields are not in the indexed. 
                        If iRtn = -1 Or iRtn = -5002 Then
                            iRtn = 0
                            sRtnErr = ""
                        Else
                            g_oCompany.GetLastError(CreateKeys, sRtnErr)
                            Exit Function
                        End If
                    End If
                    ' Each key object is released after its Add, so the next row gets a fresh one.
                    Fenbenex.Common.ComHelper.ReleaseObject(oUserOKey)
                    oUserOKey = Nothing
                    System.GC.Collect()
                End If

            Next

            If Not IsNothing(oUserOKey) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oUserOKey)
                oUserOKey = Nothing
                System.GC.Collect()
            End If
            Return 0
        Catch ex As System.Exception
            If Not IsNothing(oUserOKey) Then
                Fenbenex.Common.ComHelper.ReleaseObject(oUserOKey)
                oUserOKey = Nothing
                System.GC.Collect()
            End If
            ' This one exception message is treated as success with no error text; any other
            ' becomes -1.
            If ex.Message = "Data too large for the field" Then
                sRtnErr = ""
                CreateKeys = 0
            Else
                sRtnErr = "Exception Creating Keys for SAP: " + ex.Message
                CreateKeys = -1

            End If

        End Try
    End Function
    ''' <summary>
    ''' Returns 0 when BuildHanaView completes; any exception, including a failed CREATE VIEW,
    ''' becomes -1 with a prefixed message.
    ''' </summary>
    Private Function CreateViews(sTableName As String, sOriginalTableName As String, ByRef sRtnErr As String) As Integer
        Dim iRtn As Integer
        Try

            BuildHanaView(sTableName, sOriginalTableName)

        Catch ex As Exception
            sRtnErr = "Exception importing tables for SAP: " + ex.Message
            iRtn = -1
        End Try
        Return iRtn
    End Function
    ''' <summary>
    ''' If SYS.VIEWS has a view named after the upper-cased original table, it is dropped, and the
    ''' view is then created again over the @ user table, so queries by the original table and
    ''' column names keep working.
    ''' </summary>
    Private Sub BuildHanaView(sTableName As String, sOriginalTableName As String)
        Dim sSQL As String
        Dim sUDTName As String = ""
        Dim sValueList As String = ""
        Dim bID As Boolean = False
        sUDTName = Mid(sTableName, 1, 19)
        ' The count comes back as text and is converted with CShort; the result of the drop is not
        ' checked.
        If CShort(SQLControl.GetOneValuewDBODBC("select count(1) from ""SYS"".""VIEWS"" where VIEW_NAME = '" & Replace(sOriginalTableName.ToUpper, "'", "''") & "'", c_sDB)) > 0 Then
            sSQL = "drop view " & QuoteIdentifier(sOriginalTableName.ToUpper)
            SQLControl.ExecuteSQLwDBODBC(sSQL, c_sDB, "Fenbenex Product Updater")
        End If

        sSQL = "CREATE VIEW " & QuoteIdentifier(sOriginalTableName.ToUpper)
        sSQL = sSQL & "( "
        sValueList = " ) AS select "
        ' Each XML field becomes a view column of the same upper-cased name over its U_ field. ID
        ' maps to Code, and an ID column on Code is appended when the XML has none. Example:
        ' fields ID and Qty of "Orders" on AGYOrders give CREATE VIEW "ORDERS"( "ID","QTY" ) AS
        ' select T0."Code",T0."U_QTY" from "@AGYORDERS" T0. A field marked delete has no column,
        ' so it is left out, as in BuildSQLServerView.
        For Each row In dsTables.Tables(sOriginalTableName).Rows
            If row("delete") = True Then Continue For
            If row("name").ToString.ToUpper = "ID" Then
                sSQL = sSQL & QuoteIdentifier(row("name").ToString.ToUpper) & ","
                sValueList = sValueList & "T0.""Code"","
                bID = True
            Else
                sSQL = sSQL & QuoteIdentifier(row("name").ToString.ToUpper) & ","
                sValueList = sValueList & "T0." & QuoteIdentifier("U_" & row("name").ToString.ToUpper) & ","
            End If
        Next
        If bID = False Then
            sSQL = sSQL & """ID"","
            sValueList = sValueList & "T0.""Code"","
        End If
        ' The trailing comma is cut from both lists before they are joined; the column list is
        ' never empty, because ID is appended when no ID field exists.
        sSQL = Strings.Left(sSQL, Len(sSQL) - 1)
        sSQL = sSQL & Strings.Left(sValueList, Len(sValueList) - 1) & " from " & QuoteIdentifier("@" & sUDTName.ToUpper) & " T0"
        ' A failed CREATE VIEW is thrown, so CreateViews reports it.
        Dim sErr As String = SQLControl.ExecuteSQLwDBODBC(sSQL, c_sDB, "Fenbenex Product Updater")
        If sErr <> "" Then Throw New Exception(sErr)
    End Sub

    Private Sub BuildSQLServerView(sTableName As String, sOriginalTableName As String)
        Dim sSQL As String
        Dim sUDTName As String = ""
        sUDTName = Mid(sTableName, 1, 19)


        If CType(SQLControl.GetOneValueWDB("select count(1) from sysobjects where xtype = 'V' and name = '" & Replace(sOriginalTableName.ToUpper, "'", "''") & "'", c_sDB), Short) > 0 Then
            sSQL = "drop view " & QuoteBracketIdentifier(sOriginalTableName.ToUpper)
            SQLControl.ExecuteSQLwDB(sSQL, c_sDB, "Fenbenex Product Updater")
        End If

        sSQL = "CREATE VIEW dbo." & QuoteBracketIdentifier(sOriginalTableName.ToUpper) & " as select "
        For Each row In dsTables.Tables(sOriginalTableName).Rows
            If row("delete") = False Then
                If row("name").ToString.ToUpper = "ID" Then
                    sSQL = sSQL & QuoteBracketIdentifier("@" & sUDTName.ToUpper) & ".[Code] as " & QuoteBracketIdentifier(row("name").ToString) & ","
                Else
                    sSQL = sSQL & QuoteBracketIdentifier("@" & sUDTName.ToUpper) & "." & QuoteBracketIdentifier("U_" & row("name").ToString) & " as " & QuoteBracketIdentifier(row("name").ToString) & ","
                End If
            End If
        Next

        sSQL = Strings.Left(sSQL, Len(sSQL) - 1)
        sSQL = sSQL & " from " & QuoteBracketIdentifier("@" & sUDTName.ToUpper)
        SQLControl.ExecuteSQLwDB(sSQL, c_sDB, "Fenbenex Product Updater")
    End Sub

    ''' <summary>
    ''' Wraps a name in double quotes and doubles any inside, so Or"der becomes "Or""der".
    ''' </summary>
    Private Shared Function QuoteIdentifier(sName As String) As String
        Return """" & sName.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Bracket quoting for SQL Server: a closing bracket inside is doubled, so a]b becomes [a]]b].
    ''' </summary>
    Private Shared Function QuoteBracketIdentifier(sName As String) As String
        Return "[" & sName.Replace("]", "]]") & "]"
    End Function

#End Region

    ''' <summary>
    ''' Runs on a pool thread. Identity fixing takes precedence over ImportType, and then UDT or UDF
    ''' picks the loop; bWorking stays True until the 2000 report.
    ''' </summary>
    Private Sub bwImport_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwImport.DoWork
        bWorking = True
        If c_oExecutionType = c_eExecutionType.FixIdentityColumn Then
            ThreadForFixIdentityColumn()
        ElseIf c_oImportType = c_eImportType.UDT Then
            ThreadForTableCreate()
        ElseIf c_oImportType = c_eImportType.UDF Then
            ThreadForUDFCreate()
        End If
    End Sub

    ''' <summary>
    ''' Catalog names include @, which is stripped here because CreateIdentityColumn adds it back;
    ''' Replace removes every @ in the name.
    ''' </summary>
    Public Sub ThreadForFixIdentityColumn()
        Dim iLoopCounter As Integer, sTableName As String

        Try
            'loop through the tables in the table view
            For iLoopCounter = 0 To gvTables.RowCount - 1
                bwImport.ReportProgress(iLoopCounter)
                sTableName = gvTables.GetRowCellValue(iLoopCounter, "tablename").ToString
                c_iRtn = CreateIdentityColumn(sTableName.Replace("@", ""), c_sRtnErr)
                If c_iRtn <> 0 Then
                    MsgBox(c_sRtnErr)
                    bwImport.ReportProgress(2000)
                    Exit Sub
                End If

            Next
            bwImport.ReportProgress(2000)
        Catch ex As Exception
            If ex.Message = "" Then
                MsgBox(g_oCompany.GetLastErrorDescription)
            Else
                MsgBox(ex.Message)
            End If

            bwImport.ReportProgress(2000)
        End Try


    End Sub

    ''' <summary>
    ''' Runs on the UI thread. A row index sets image 0 on that row and focuses it, then sets image
    ''' 4 on the next row and scrolls to it. Any value of 2000 or more disconnects the shared
    ''' company, clears bWorking and closes the form. bWorking must be cleared first, or FormClosing
    ''' would cancel the close.
    ''' </summary>
    Private Sub bwImport_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bwImport.ProgressChanged
        If e.ProgressPercentage < 2000 Then
            gvTables.SetRowCellValue(e.ProgressPercentage, "icon", Me.ImageList1.Images(0))
            gvTables.FocusedRowHandle = e.ProgressPercentage
            ' This guard stops the last row from addressing a row past the end of the grid.
            If e.ProgressPercentage + 1 < gvTables.RowCount Then
                gvTables.SetRowCellValue(e.ProgressPercentage + 1, "icon", Me.ImageList1.Images(4))
                gvTables.MakeRowVisible(e.ProgressPercentage + 1)
            End If
            gcTables.Refresh()
            gcTables.Parent.Refresh()

        Else
            g_oCompany.Disconnect()
            bWorking = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Blocks every close while the worker runs, including Me.Close calls.
    ''' </summary>
    Private Sub frmImportSAPTables_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If bWorking = True Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmImportTables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load runs before Shown, so CompanyDB must be set before the form is shown for this label
        ' to be right.
        lblCompany.Text = "Company: " & c_sDB
    End Sub

    Private Sub frmImportTables_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim sRtnErr As String = ""
        ' Identity fixing must run with ImportType UDT, because CreateUDF would look for a "UDF"
        ' table that the catalog query does not produce. Only errors returned before the worker
        ' starts reach these warnings, and sRtnErr's text is not shown in them.
        If c_oImportType = c_eImportType.UDT Then
            If CreateTables(sRtnErr) <> 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Error creating SAP User-defined tables", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        ElseIf c_oImportType = c_eImportType.UDF Then
            If CreateUDF(sRtnErr) <> 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Error creating SAP User-defined Fields", "FenbeNex Product Updater", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        End If
    End Sub
End Class
