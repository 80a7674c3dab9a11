' Rewrites stored user form definitions so that version 4.1 text in their transaction-object
' action entries becomes version 5.0. ConvertAgilityObjectTransactions reads every UserForm row of
' wsProcess, passes each row to ConvertForm, and collects one ConversionResult per row.
' ConvertForm parses the row's XML into the fixed schema built by GetFormDataset, can export a
' backup through BackupForm, rewrites each Actions row with ConvertAPIVersion4ToVersion5, and then
' writes the XML back through SaveForm. Every step reports through an Integer code, where 0 means
' success and -1 means failure, plus a ByRef message, and FormProcessedEvent fires once per form
' as it finishes. All database and export work goes through four Overridable members, so a
' subclass can send it to another database while the conversion logic stays the same.
Imports System.IO
Imports System.Data.SqlClient

Public Class FSConversion
    ''' <summary>
    ''' The values are set explicitly to 1, 2 and 3. Here only value 1 changes behaviour: it makes
    ''' SaveForm send the ProcessId as a uniqueidentifier. The value is also passed on to the backup
    ''' exporter.
    ''' </summary>
    Enum ERPSystemType
        [Macola] = 1
        [SAPSQL] = 2
        [SAPHANA] = 3
    End Enum
    ''' <summary>
    ''' Raised from ConvertForm's Finally block, so it fires for every row handed to ConvertForm,
    ''' whether that form was converted, skipped or failed. It fires only after IsSuccessful and
    ''' ResultMessage have their final values, and sender is this instance.
    ''' </summary>
    Event FormProcessedEvent(ByVal oConversionResult As ConversionResult, ByVal sender As Object)


    ''' <summary>
    ''' The catalog is passed to every database call and to the backup export. The ERP type selects
    ''' the ProcessId parameter type when saving. Only the constructor sets either value.
    ''' </summary>
    Protected c_sDatabase As String = "", c_eERPSystemType As ERPSystemType
    ''' <summary>
    ''' When True, ConvertForm exports each form that has matching actions before changing it. A
    ''' failed export stops that form's conversion with a non-zero code.
    ''' </summary>
    Property EnableFormBackups As Boolean = False
    ''' <summary>
    ''' When this is blank or whitespace, BackupForm uses a fixed subfolder of the machine-wide
    ''' application data folder instead.
    ''' </summary>
    Property BackupFormPath As String
    ''' <summary>
    ''' Only the catalog and ERP type are taken here; set the backup properties before calling
    ''' ConvertAgilityObjectTransactions.
    ''' </summary>
    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As ERPSystemType)
        c_sDatabase = sDatabase
        c_eERPSystemType = eERPSystemType
    End Sub
    ''' <summary>
    ''' Counts every UserForm row in wsProcess, including rows that ConvertForm will later skip for
    ''' their SubType or for having nothing to convert. The number is an upper bound on forms
    ''' changed, not a count of them. The count comes back through iTotalFormCount, which stays 0
    ''' for a blank result or an error. The return value is 0 on success and -1 when the query or
    ''' the Int32 conversion throws.
    ''' </summary>
    Public Function GetTotalFormsToConvert(ByRef iTotalFormCount As Integer, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0, sFormCount = ""
        iTotalFormCount = 0
        Try
            ' Uses the same Type filter as the load query in ConvertAgilityObjectTransactions, so
            ' the count equals the number of rows that loop visits.
            sFormCount = GetOneValuewDB("select count(*) as TotalForms from wsProcess where Type = 'UserForm' ", c_sDatabase)

            If Not String.IsNullOrWhiteSpace(sFormCount) Then
                iTotalFormCount = Convert.ToInt32(sFormCount)
            End If

        Catch ex As Exception
            sRtnErrMsg = "An issue occurred returning the total number of forms to convert. " & ex.Message
            iRtnCode = -1
        End Try
        Return iRtnCode
    End Function
    ''' <summary>
    ''' Loads every UserForm row and runs ConvertForm on each in turn. ConvertForm catches its own
    ''' exceptions, so one bad form does not stop the loop. The list is always replaced with a new
    ''' one, and an empty query result returns 0 with that empty list. iRtnCode and sRtnErrMsg are
    ''' overwritten on each pass, so afterwards they hold the last form's code and message, not a
    ''' summary. Read each form's outcome from the result list.
    ''' </summary>
    Public Function ConvertAgilityObjectTransactions(ByRef oConversionResultList As List(Of ConversionResult), ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0

        oConversionResultList = New List(Of ConversionResult)

        Try
            Dim oFormDataRows As DataSet = Nothing
            ' XML holds the serialized form definition. The other columns fill the result and the
            ' backup object.
            oFormDataRows = GetDataSetwDB("select ProcessID, ProjectID, Name, Description, SubType, Visible, XML from wsProcess where Type = 'UserForm'", c_sDatabase)

            ' No table or no rows means there is nothing to convert, and that counts as success.
            If oFormDataRows Is Nothing OrElse oFormDataRows.Tables.Count = 0 OrElse oFormDataRows.Tables(0).Rows.Count <= 0 Then Return 0

            For Each oFormRow As DataRow In oFormDataRows.Tables(0).Rows
                Dim oConversionResult As ConversionResult = Nothing
                iRtnCode = ConvertForm(oFormRow, oConversionResult, sRtnErrMsg)
                ' ConvertForm assigns a new result as its first step, so a result is normally
                ' added for every row, including skipped and failed ones.
                If oConversionResult IsNot Nothing Then oConversionResultList.Add(oConversionResult)
            Next
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtnCode = -1
        End Try
        Return iRtnCode
    End Function
    ''' <summary>
    ''' Converts one wsProcess row and fills oConversionResult. It skips with return 0 when SubType
    ''' is null or not 4 or 5, when no action has the matching ActionType, or when no Actions row
    ''' contains version 4 text. It fails with a non-zero code when parsing, backup or save fails.
    ''' The backup runs after the first two checks but before the version scan, so a form with
    ''' matching actions but no version 4 text is still backed up and then reported as skipped.
    ''' </summary>
    Private Function ConvertForm(ByVal oWsProcessRow As DataRow, ByRef oConversionResult As ConversionResult, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0, dsFormDefinition As DataSet = Nothing
        oConversionResult = New ConversionResult
        Try
            ' Filled before any check, so even skipped or failed results identify their form.
            oConversionResult.ProcessId = oWsProcessRow("ProcessID").ToString()
            oConversionResult.Name = oWsProcessRow("Name").ToString()

            ' SubType is compared as trimmed text, so " 5 " passes. A null, or any value other
            ' than 4 or 5, is reported as a skip, not a failure.
            If (IsDBNull(oWsProcessRow("SubType")) OrElse (oWsProcessRow("SubType").ToString.Trim <> "4" AndAlso oWsProcessRow("SubType").ToString.Trim <> "5")) Then
                sRtnErrMsg = "Conversion Skipped - Legacy Form Type"
                oConversionResult.IsSkipped = True
                Return 0
            End If

            'Read in the current form definition
            Using oStringReader As New StringReader(CStr(oWsProcessRow("XML")))
                ' Loading into the prebuilt schema means the tables and columns used below exist
                ' even when the XML lacks them, and Sequence columns get their numeric types.
                dsFormDefinition = GetFormDataset()
                dsFormDefinition.ReadXml(oStringReader)
            End Using

            If dsFormDefinition Is Nothing Then
                sRtnErrMsg = "Conversion Failed - Form Definition Could Not Be Read"
                Return -1
            End If

            'Check if the form have any Agility Business Object transactions that need to be updated
            Dim oAgilityObjectTrxRows As DataRow() = Nothing
            ' This filter only decides whether the form is worth converting. The rewrite below
            ' visits every Actions row, whatever its ActionType.
            oAgilityObjectTrxRows = dsFormDefinition.Tables("Actions").Select("ActionType = 'Agility Obj Trx'")

            If oAgilityObjectTrxRows Is Nothing OrElse oAgilityObjectTrxRows.Length <= 0 Then
                sRtnErrMsg = "Conversion Skipped - No Agility Obj Trx Found"
                oConversionResult.IsSkipped = True
                Return 0
            End If

            'Optionally backup the form before updating
            If EnableFormBackups Then
                ' Called before any Actions row is rewritten, so the exported object carries the
                ' values as loaded from the XML.
                iRtnCode = BackupForm(oWsProcessRow, dsFormDefinition, sRtnErrMsg)
                If iRtnCode <> 0 Then
                    ' The export's own message is kept after this prefix so the cause stays
                    ' visible in the result.
                    sRtnErrMsg = "Conversion Failed - An issue occurred backing up the form. " & sRtnErrMsg
                    Return iRtnCode
                End If
            End If

            'Update the current form definition with the revised transactions
            Dim blnIsNeedSaving As Boolean = False
            ' Every row is visited even after one returns True, so all changes land in the one
            ' save that follows.
            For Each oFormActionRow As DataRow In dsFormDefinition.Tables("Actions").Rows
                If ConvertAPIVersion4ToVersion5(oFormActionRow) Then blnIsNeedSaving = True
            Next

            ' The row is written back only when at least one Actions row changed; otherwise the
            ' database is not touched.
            If blnIsNeedSaving Then
                iRtnCode = SaveForm(oWsProcessRow("ProcessID").ToString(), dsFormDefinition, sRtnErrMsg)
                If iRtnCode <> 0 Then
                    sRtnErrMsg = "Conversion Failed - An issue occurred updating the form. " & sRtnErrMsg
                    Return iRtnCode
                End If
                sRtnErrMsg = "Conversion Successful"
                oConversionResult.IsSuccessful = True
            Else
                ' Matching actions existed, but none held version 4 text. If backups are enabled,
                ' a backup file was still written for this form.
                sRtnErrMsg = "Conversion Skipped - No Version 4 Objects Found"
                oConversionResult.IsSkipped = True
            End If

        Catch ex As Exception
            ' Covers exceptions from reading the row, parsing the XML or running the Select; the
            ' Finally block below then sets the same values again.
            sRtnErrMsg = "Conversion Failed - " & ex.Message
            iRtnCode = -1
            oConversionResult.IsSuccessful = False
            oConversionResult.ResultMessage = sRtnErrMsg
        Finally
            ' Runs on every exit path, including the early Returns. A zero code marks the result
            ' successful, so a skipped form ends with both IsSkipped and IsSuccessful True. Any
            ' non-zero code from backup, save or an exception marks it failed. The message set on
            ' the path taken becomes ResultMessage.
            oConversionResult.IsSuccessful = If(iRtnCode <> 0, False, True)
            oConversionResult.ResultMessage = sRtnErrMsg
            RaiseEvent FormProcessedEvent(oConversionResult, Me)
        End Try
        Return iRtnCode
    End Function
    ''' <summary>
    ''' Builds a WsProcessForm from the wsProcess row and the loaded definition, then exports it to
    ''' a time-stamped XML file. Returns 0 on success and passes back ExportForm's code when the
    ''' export fails. Returns -1 with the exception text when building the object throws, for
    ''' example when the Form table has no row.
    ''' </summary>
    Private Function BackupForm(ByVal oWsProcessRow As DataRow, ByVal dsFormDefinition As DataSet, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0, oFSFormImportObject As New WsProcessForm
        Try
            ' Any SubType other than 4 or 5 falls back to form type 4, although ConvertForm only
            ' calls here for 4 or 5.
            If oWsProcessRow("SubType").ToString.Trim = "4" Then
                oFSFormImportObject.AMFormType = 4
            ElseIf oWsProcessRow("SubType").ToString.Trim = "5" Then
                oFSFormImportObject.AMFormType = 5
            Else
                oFSFormImportObject.AMFormType = 4
            End If
            oFSFormImportObject.Enabled = True
            oFSFormImportObject.FormDefinitionDataset = dsFormDefinition
            oFSFormImportObject.FormDescription = oWsProcessRow("Description").ToString().Trim
            oFSFormImportObject.FormId = oWsProcessRow("ProcessID").ToString().Trim
            oFSFormImportObject.FormName = oWsProcessRow("Name").ToString().Trim
            oFSFormImportObject.ProjectId = oWsProcessRow("ProjectID").ToString().Trim
            ' A null Visible counts as visible. Otherwise only the trimmed text 1 does.
            oFSFormImportObject.Visible = (IsDBNull(oWsProcessRow("Visible")) OrElse oWsProcessRow("Visible").ToString.Trim = "1")

            ' Reads the first Form row. The schema column is named Category, and DataTable column
            ' lookup falls back to a case-insensitive match, so "category" finds it.
            oFSFormImportObject.CategoryId = dsFormDefinition.Tables("Form").Rows(0)("category").ToString().Trim

            ' A blank category id skips the lookup and leaves CategoryName unset.
            If Not String.IsNullOrWhiteSpace(oFSFormImportObject.CategoryId) Then
                Dim sCategoryName As String = ""
                ' Single quotes in the id are doubled so the value cannot end its string literal
                ' early.
                sCategoryName = GetOneValuewDB("Select name from wscategory where categoryid = '" & oFSFormImportObject.CategoryId.Replace("'", "''") & "'", c_sDatabase)
                oFSFormImportObject.CategoryName = sCategoryName.ToString().Trim
            End If

            ' The timestamp runs to milliseconds (17 digits), so repeated backups of the same form
            ' get distinct files. Characters in the form name not allowed in file names become "_".
            Dim sBackupFileName = String.Join("_", oFSFormImportObject.FormName.ToString().Trim.Split(Path.GetInvalidFileNameChars())) & "_" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".xml"
            Dim sBackupFolder = ""

            ' A set path is used exactly as given. Only a blank one triggers the default folder
            ' under the common application data folder.
            If String.IsNullOrWhiteSpace(BackupFormPath) Then
                sBackupFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                sBackupFolder = Path.Combine(sBackupFolder, "Fenbenex", "Agility", "FormConversion")
            Else
                sBackupFolder = BackupFormPath
            End If
            Dim sBackupFilePath = Path.Combine(sBackupFolder, sBackupFileName)
            ' A non-zero export code is returned unchanged. Its message stays in sRtnErrMsg for
            ' ConvertForm to prefix.
            iRtnCode = ExportForm(sBackupFilePath, oFSFormImportObject, sRtnErrMsg)
            If iRtnCode <> 0 Then Return iRtnCode
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtnCode = -1
        End Try
        Return iRtnCode
    End Function
    ''' <summary>
    ''' Serializes the dataset back to XML and updates the XML column of the wsProcess row with this
    ''' id, passing both values as parameters. A blank id returns -1 before any SQL runs. When the
    ''' ERP type is value 1, an id that is not a GUID throws in the Guid constructor and is reported
    ''' as -1.
    ''' </summary>
    Private Function SaveForm(ByVal sProcessId As String, ByVal dsForm As DataSet, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0, oStrWriter As New StringWriter
        Try
            If String.IsNullOrWhiteSpace(sProcessId) Then
                sRtnErrMsg = "Form ProcessId was blank"
                Return -1
            End If

            ' WriteXml with no mode writes data without a schema, matching how ConvertForm reads
            ' it back into GetFormDataset's layout.
            dsForm.WriteXml(oStrWriter)

            Using oSqlCommand As New SqlCommand
                oSqlCommand.CommandText = "update wsprocess set XML = @XML where processid = @ProcessId"
                oSqlCommand.Parameters.AddWithValue("@XML", oStrWriter.ToString)
                ' For ERP type value 1 the id text is parsed and sent as a uniqueidentifier. For
                ' the other types it is sent unchanged as text of up to 36 characters.
                If c_eERPSystemType = FSConversion.ERPSystemType.Macola Then
                    Dim guidRecord As New Guid(sProcessId)
                    oSqlCommand.Parameters.Add("@ProcessId", SqlDbType.UniqueIdentifier, 36).Value = guidRecord
                Else
                    oSqlCommand.Parameters.Add("@ProcessId", SqlDbType.NVarChar, 36).Value = sProcessId
                End If
                ' The returned string is not examined, so only an exception makes the save count
                ' as failed.
                ExecuteSQLwDB(oSqlCommand, c_sDatabase, "Fenbenex Product Updater")
            End Using
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtnCode = -1
        End Try
        Return iRtnCode
    End Function
    ''' <summary>
    ''' The database calls and the backup export of this class, on SQL Server. FSConversionHANA makes them on
    ''' HANA.
    ''' </summary>
    Protected Overridable Function GetOneValuewDB(ByVal sSQL As String, ByVal sCatalog As String) As String
        Return SQLControl.GetOneValuewDB(sSQL, sCatalog)
    End Function
    Protected Overridable Function GetDataSetwDB(ByVal sSQL As String, ByVal sCatalog As String) As DataSet
        Return SQLControl.GetDataSetwDB(sSQL, sCatalog)
    End Function
    Protected Overridable Function ExecuteSQLwDB(ByVal CMD As SqlCommand, ByVal sCatalog As String, ByVal vFileName As String) As String
        Return SQLControl.ExecuteSQLwDB(CMD, sCatalog, vFileName)
    End Function
    Protected Overridable Function ExportForm(ByVal sFilename As String, ByVal oWsProcessForm As WsProcessForm, ByRef sRtnErrMsg As String) As Integer
        ' A new exporter is built on each call, using this instance's catalog and ERP type.
        Return New FSExportForm(c_sDatabase, c_eERPSystemType).ExportForm(sFilename, oWsProcessForm, sRtnErrMsg)
    End Function
    Private Function ConvertAPIVersion4ToVersion5(ByVal oDataRow As DataRow) As Boolean
        Dim blnIsUpdated As Boolean = False

        If oDataRow("AgilityTrxObject").ToString.Contains("v4.1") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("v4.1", "v5.0")
            blnIsUpdated = True
        End If

        If oDataRow("AgilityTrxObject").ToString.Contains("4.1.0.0") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("4.1.0.0", "5.0.0.0")
            blnIsUpdated = True
        End If

        If oDataRow("AgilityTrxObject").ToString.Contains("FenbeNex.SAPDocument,") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("FenbeNex.SAPDocument,", "FenbeNex.SAPDocument.v5.0,")
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("1.0.0.0", "5.0.0.0")
            blnIsUpdated = True
        End If
        If oDataRow("AgilityTrxObject").ToString.Contains("FenbeNex.SAPInventory,") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("FenbeNex.SAPInventory,", "FenbeNex.SAPInventory.v5.0,")
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("1.0.0.0", "5.0.0.0")
            blnIsUpdated = True
        End If
        If oDataRow("AgilityTrxObject").ToString.Contains("FenbeNex.SAPCommon,") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("FenbeNex.SAPCommon,", "FenbeNex.SAPCommon.v5.0,")
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("1.0.0.0", "5.0.0.0")
            blnIsUpdated = True
        End If

        Return blnIsUpdated
    End Function
    ''' <summary>
    ''' Builds an empty DataSet with the fixed tables and columns of a form definition, which
    ''' ConvertForm fills with ReadXml and SaveForm writes out with WriteXml. Columns added without
    ''' a type hold strings. Sequence is Short in most tables and Int32 in Actions, BusinessTrx,
    ''' ValidationInput, ValidationReturn, AgilityObjectTrx and GS1. In Grids and GridColumns it
    ''' stays a string.
    ''' </summary>
    Private Function GetFormDataset() As DataSet
        'create form dataset and its' data tables / tables
        Dim dtCol As New DataColumn
        Dim dsForm As New DataSet
        Dim dtForm As DataTable
        Dim dtItems As DataTable
        Dim dtSQLEvent As DataTable
        Dim dtButtons As DataTable
        Dim dtFormulas As DataTable
        Dim dtFormulaCriteria As DataTable
        Dim dtFormulaData As DataTable
        Dim dtFormulaVisibility As DataTable
        Dim dtFormulaButtonVisibility As DataTable
        Dim dtFormulaItemCaption As DataTable
        Dim dtFormulaItemRequired As DataTable
        Dim dtFunction As DataTable
        Dim dtFunctionParams As DataTable
        Dim dtActions As DataTable
        Dim dtBusinessTrx As DataTable
        Dim dtValidationInput As DataTable
        Dim dtValidationReturn As DataTable
        Dim dtPrintParams As DataTable
        Dim dtOpenFormParams As DataTable
        Dim dtPrintTypeParams As DataTable
        Dim dtSerLotMap As DataTable
        Dim dtVariables As DataTable
        Dim dtConstants As DataTable
        Dim dtParameters As DataTable
        Dim dtAgilityObjectTrx As DataTable
        Dim dtGS1 As DataTable
        Dim dtGrids As DataTable
        Dim dtGridColumns As DataTable

        '********************************************************
        'set up the form dataset and its data tables and columns
        '********************************************************
        With dsForm
            'clear form dataset of any existing tables, add new tables with columns
            .Tables.Clear()

            'Form Level
            .Tables.Add("Form")
            ' Form holds the form-level settings. BackupForm reads its first row for the category
            ' id.
            dtForm = dsForm.Tables("Form")
            dtForm.Columns.Add("Name")
            dtForm.Columns.Add("Description")
            dtForm.Columns.Add("Icon")
            dtForm.Columns.Add("Category")
            dtForm.Columns.Add("LabelWidth")
            dtForm.Columns.Add("DefaultButton")
            dtForm.Columns.Add("CancelButton")
            dtForm.Columns.Add("ViewSQL")
            dtForm.Columns.Add("ViewSQLError")
            dtForm.Columns.Add("ColumnAutoWidth")
            dtForm.Columns.Add("StartupSQL")
            dtForm.Columns.Add("StartupSQLText")
            dtForm.Columns.Add("StartupSQLOnClear")
            dtForm.Columns.Add("Formula")
            dtForm.Columns.Add("FormulaType")
            dtForm.Columns.Add("FormulaMessage")
            dtForm.Columns.Add("FormulaExecution")
            dtForm.Columns.Add("DefaultExecution")
            dtForm.Columns.Add("Visible")
            dtForm.Columns.Add("TermsID")

            'Item Level
            .Tables.Add("Items")
            dtItems = dsForm.Tables("Items")
            dtItems.Columns.Add("ItemID")
            dtItems.Columns.Add("Name")
            dtItems.Columns.Add("Caption")
            dtItems.Columns.Add("Control")
            ' Typed as Short, so Sequence values compare as numbers, 10 after 9, rather than as
            ' text, where 10 sorts before 9.
            dtItems.Columns.Add("Sequence", GetType(Short))
            dtItems.Columns.Add("LookupText")
            dtItems.Columns.Add("LookupSQL")
            dtItems.Columns.Add("LookupField")
            dtItems.Columns.Add("LookupAlias")
            dtItems.Columns.Add("LookupSortBySQL")
            dtItems.Columns.Add("ValidationText")
            dtItems.Columns.Add("ValidationSQL")
            dtItems.Columns.Add("ValidationError")
            dtItems.Columns.Add("Formula")
            dtItems.Columns.Add("FormulaType")
            dtItems.Columns.Add("FormulaMessage")
            dtItems.Columns.Add("ActionText")
            dtItems.Columns.Add("DropDownText")
            dtItems.Columns.Add("DropDownItems")
            dtItems.Columns.Add("DropDownSQL")
            dtItems.Columns.Add("DropDownMnemonic")
            dtItems.Columns.Add("Enabled")
            dtItems.Columns.Add("isNumeric")
            dtItems.Columns.Add("MaxLength")
            dtItems.Columns.Add("AllowNull")
            dtItems.Columns.Add("ForceFieldStop")
            dtItems.Columns.Add("AIAG")
            dtItems.Columns.Add("ScanType")
            dtItems.Columns.Add("ScanSubStringStart")
            dtItems.Columns.Add("ScanSubStringLength")
            dtItems.Columns.Add("ScanValidationLength")
            dtItems.Columns.Add("ClearStop")
            dtItems.Columns.Add("FormulaExecution")
            dtItems.Columns.Add("AllowClear")
            dtItems.Columns.Add("MultiRecord")
            dtItems.Columns.Add("ItemBorder")
            dtItems.Columns.Add("KeepHidden")
            dtItems.Columns.Add("KeepCaption")
            dtItems.Columns.Add("DontClear")
            dtItems.Columns.Add("SpecialDataType")
            dtItems.Columns.Add("HidingElement")
            dtItems.Columns.Add("OldValue")
            dtItems.Columns.Add("Required")
            dtItems.Columns.Add("RequiringElement")
            dtItems.Columns.Add("NeedsValidated")
            dtItems.Columns.Add("DoFieldStop")
            dtItems.Columns.Add("DateTimeValidated")
            dtItems.Columns.Add("AIAGValidated")
            dtItems.Columns.Add("MaskCharacter")
            dtItems.Columns.Add("TermsID")
            dtItems.Columns.Add("AllowNegative")

            'SQLEvent level
            .Tables.Add("SQLEvent")
            dtSQLEvent = dsForm.Tables("SQLEvent")
            dtSQLEvent.Columns.Add("ItemID")
            dtSQLEvent.Columns.Add("SQLEventID")
            dtSQLEvent.Columns.Add("Sequence", GetType(Short))
            dtSQLEvent.Columns.Add("SQL")
            dtSQLEvent.Columns.Add("SQLErrorMessage")
            dtSQLEvent.Columns.Add("Disable")
            dtSQLEvent.Columns.Add("FormulaExecution")
            dtSQLEvent.Columns.Add("HandleDuplicates")
            dtSQLEvent.Columns.Add("UseSAPSQLTransaction")

            'Button level
            .Tables.Add("Buttons")
            dtButtons = dsForm.Tables("Buttons")
            dtButtons.Columns.Add("Name")
            dtButtons.Columns.Add("Caption")
            dtButtons.Columns.Add("Sequence", GetType(Short))
            dtButtons.Columns.Add("ActionText")
            dtButtons.Columns.Add("ActionID")
            dtButtons.Columns.Add("OneTrxWrapper")
            dtButtons.Columns.Add("PostValidationText")
            dtButtons.Columns.Add("PostValidationSQL")
            dtButtons.Columns.Add("PostValidationError")
            dtButtons.Columns.Add("FormulaExecution")
            dtButtons.Columns.Add("EnablingElement")
            dtButtons.Columns.Add("PreFormulaExecution")
            dtButtons.Columns.Add("SkipRequiredFieldValidation")
            dtButtons.Columns.Add("TermsID")
            dtButtons.Columns.Add("ButtonType")
            dtButtons.Columns.Add("ParentID")

            'Formula Level
            .Tables.Add("Formulas")
            dtFormulas = dsForm.Tables("Formulas")
            dtFormulas.Columns.Add("ItemID")
            dtFormulas.Columns.Add("FormulaID")
            dtFormulas.Columns.Add("FormulaType")
            dtFormulas.Columns.Add("FormulaName")
            dtFormulas.Columns.Add("Sequence", GetType(Short))
            dtFormulas.Columns.Add("Message")
            dtFormulas.Columns.Add("MessageType")
            dtFormulas.Columns.Add("MessageLogic")
            dtFormulas.Columns.Add("ClearFormOnTrue")
            dtFormulas.Columns.Add("Temp")
            dtFormulas.Columns.Add("NoCriteria")
            dtFormulas.Columns.Add("ActionSequence", GetType(Short))

            'RegularValidation Criteria Level
            .Tables.Add("FormulaCriteria")
            dtFormulaCriteria = dsForm.Tables("FormulaCriteria")
            dtFormulaCriteria.Columns.Add("FormulaID")
            dtFormulaCriteria.Columns.Add("Sequence", GetType(Short))
            dtFormulaCriteria.Columns.Add("Param1")
            dtFormulaCriteria.Columns.Add("Comparison")
            dtFormulaCriteria.Columns.Add("Param2")

            'FormulaData Level
            .Tables.Add("FormulaData")
            dtFormulaData = dsForm.Tables("FormulaData")
            dtFormulaData.Columns.Add("FormulaID")
            dtFormulaData.Columns.Add("Sequence", GetType(Short))
            dtFormulaData.Columns.Add("Field")
            dtFormulaData.Columns.Add("Value")
            dtFormulaData.Columns.Add("FunctionID")

            'FormulaVisibility table with ItemID
            .Tables.Add("FormulaItemVisibility")
            dtFormulaVisibility = dsForm.Tables("FormulaItemVisibility")
            dtFormulaVisibility.Columns.Add("FormulaID")
            dtFormulaVisibility.Columns.Add("Item")

            .Tables.Add("FormulaButtonVisibility")
            dtFormulaButtonVisibility = dsForm.Tables("FormulaButtonVisibility")
            dtFormulaButtonVisibility.Columns.Add("FormulaID")
            dtFormulaButtonVisibility.Columns.Add("Button")

            'FormulaItemCaption table with ItemID
            .Tables.Add("FormulaItemCaption")
            dtFormulaItemCaption = dsForm.Tables("FormulaItemCaption")
            dtFormulaItemCaption.Columns.Add("FormulaID")
            dtFormulaItemCaption.Columns.Add("Item")
            dtFormulaItemCaption.Columns.Add("ItemCaption")

            'FormulaItemRequired table with ItemID
            .Tables.Add("FormulaItemRequired")
            dtFormulaItemRequired = dsForm.Tables("FormulaItemRequired")
            dtFormulaItemRequired.Columns.Add("FormulaID")
            dtFormulaItemRequired.Columns.Add("Item")

            'Functions table with ItemID
            .Tables.Add("Function")
            dtFunction = dsForm.Tables("Function")
            dtFunction.Columns.Add("FunctionID")
            dtFunction.Columns.Add("Type")
            dtFunction.Columns.Add("Description")

            'FunctionParams table with ItemID
            .Tables.Add("FunctionParams")
            dtFunctionParams = dsForm.Tables("FunctionParams")
            dtFunctionParams.Columns.Add("FunctionID")
            dtFunctionParams.Columns.Add("Sequence", GetType(Short))
            dtFunctionParams.Columns.Add("Parameter")
            dtFunctionParams.Columns.Add("Value")

            'Actions Level
            .Tables.Add("Actions")
            ' Actions is the only table this class changes. ConvertForm filters it on ActionType,
            ' and ConvertAPIVersion4ToVersion5 rewrites one of its columns.
            dtActions = dsForm.Tables("Actions")
            dtActions.Columns.Add("ItemID")
            dtActions.Columns.Add("ActionID")
            ' Int32 here, unlike the Short used for Sequence in the item, button and formula
            ' tables.
            dtActions.Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
            ' The column named in ConvertForm's Select filter; renaming it would make that Select
            ' throw.
            dtActions.Columns.Add("ActionType")
            dtActions.Columns.Add("ActionDescription")
            dtActions.Columns.Add("RequestType")
            dtActions.Columns.Add("FormID")
            dtActions.Columns.Add("Return")
            dtActions.Columns.Add("Disable")
            dtActions.Columns.Add("BusinessTrxSQL")
            dtActions.Columns.Add("BusinessTrxSQLError")
            dtActions.Columns.Add("SerLotModule")
            dtActions.Columns.Add("SerLotType")
            dtActions.Columns.Add("UseBinSerLotScreen")
            dtActions.Columns.Add("BinSerLotQty")
            dtActions.Columns.Add("BinSerLotItem")
            dtActions.Columns.Add("BinSerLotLoc")
            dtActions.Columns.Add("BinSerLotToLoc")
            dtActions.Columns.Add("BinSerLotOrder")
            dtActions.Columns.Add("BinSerLotLine")
            dtActions.Columns.Add("BinSerLotDefBin")
            dtActions.Columns.Add("BinSerLotToBin")
            dtActions.Columns.Add("SQLErrorMessage")
            dtActions.Columns.Add("FormulaExecution")
            dtActions.Columns.Add("ValidationClass")
            dtActions.Columns.Add("ValidationMethod")
            dtActions.Columns.Add("ValidationError")
            ' The column that ConvertAPIVersion4ToVersion5 reads and rewrites. It must stay in
            ' this schema, because looking up a row value by a missing column name throws.
            dtActions.Columns.Add("AgilityTrxObject")
            dtActions.Columns.Add("AgilityTrxClass")
            dtActions.Columns.Add("AgilityTrxMethod")
            dtActions.Columns.Add("AgilityTrxMethodandParameters")
            dtActions.Columns.Add("AgilityTrxProcessID")
            dtActions.Columns.Add("GS1Separator")
            dtActions.Columns.Add("GS1DateFormat")
            dtActions.Columns.Add("GS1DataElement")
            dtActions.Columns.Add("CommitTransaction")
            dtActions.Columns.Add("UseSAPSQLTransaction")

            'BusinessTrx Level with ItemID
            .Tables.Add("BusinessTrx")
            dtBusinessTrx = dsForm.Tables("BusinessTrx")
            dtBusinessTrx.Columns.Add("ActionID")
            dtBusinessTrx.Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
            dtBusinessTrx.Columns.Add("Level")
            dtBusinessTrx.Columns.Add("Field")
            dtBusinessTrx.Columns.Add("Property")
            dtBusinessTrx.Columns.Add("Temp")

            'ValidationInput Level with ItemID
            .Tables.Add("ValidationInput")
            dtValidationInput = dsForm.Tables("ValidationInput")
            dtValidationInput.Columns.Add("ActionID")
            dtValidationInput.Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
            dtValidationInput.Columns.Add("InputProperty")
            dtValidationInput.Columns.Add("Parameter")

            'ValidationReturn Level with ItemID
            .Tables.Add("ValidationReturn")
            dtValidationReturn = dsForm.Tables("ValidationReturn")
            dtValidationReturn.Columns.Add("ActionID")
            dtValidationReturn.Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
            dtValidationReturn.Columns.Add("ReturnField")
            dtValidationReturn.Columns.Add("Property")
            dtValidationReturn.Columns.Add("Alias")

            'PrintParams Level with ItemID
            .Tables.Add("PrintParams")
            dtPrintParams = dsForm.Tables("PrintParams")
            dtPrintParams.Columns.Add("ActionID")
            dtPrintParams.Columns.Add("Sequence", GetType(Short))
            dtPrintParams.Columns.Add("Field")
            dtPrintParams.Columns.Add("SQL")
            dtPrintParams.Columns.Add("Parameter")
            dtPrintParams.Columns.Add("Temp")

            'OpenFormParams Level with ItemID
            .Tables.Add("OpenFormParams")
            dtOpenFormParams = dsForm.Tables("OpenFormParams")
            dtOpenFormParams.Columns.Add("ActionID")
            dtOpenFormParams.Columns.Add("Sequence", GetType(Short))
            dtOpenFormParams.Columns.Add("Field")
            dtOpenFormParams.Columns.Add("Parameter")
            dtOpenFormParams.Columns.Add("Temp")

            'Print Types Level with ItemID
            .Tables.Add("PrintTypes")
            dtPrintTypeParams = dsForm.Tables("PrintTypes")
            dtPrintTypeParams.Columns.Add("ActionID")
            dtPrintTypeParams.Columns.Add("Sequence", GetType(Short))
            dtPrintTypeParams.Columns.Add("Field")
            dtPrintTypeParams.Columns.Add("Type")
            dtPrintTypeParams.Columns.Add("Temp")

            'SerLotMap Level with ItemID
            .Tables.Add("SerLotMap")
            dtSerLotMap = dsForm.Tables("SerLotMap")
            dtSerLotMap.Columns.Add("ActionID")
            dtSerLotMap.Columns.Add("Sequence", GetType(Short))
            dtSerLotMap.Columns.Add("Parameter")
            dtSerLotMap.Columns.Add("DataElement")

            'Variables Level
            .Tables.Add("Variables")
            dtVariables = dsForm.Tables("Variables")
            dtVariables.Columns.Add("Name")
            dtVariables.Columns.Add("Guid")
            dtVariables.Columns.Add("GuidReset")
            dtVariables.Columns.Add("SystemDateTime")
            dtVariables.Columns.Add("Type")

            'Constants Level
            .Tables.Add("Constants")
            dtConstants = dsForm.Tables("Constants")
            dtConstants.Columns.Add("Name")
            dtConstants.Columns.Add("Value")
            dtConstants.Columns.Add("Type")

            'Parameters Level
            .Tables.Add("Parameters")
            dtParameters = dsForm.Tables("Parameters")
            dtParameters.Columns.Add("Name")
            dtParameters.Columns.Add("Type")

            'AgilityObjectTransaction with ActionID
            .Tables.Add("AgilityObjectTrx")
            dtAgilityObjectTrx = dsForm.Tables("AgilityObjectTrx")
            dtAgilityObjectTrx.Columns.Add("ActionID")
            dtAgilityObjectTrx.Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
            dtAgilityObjectTrx.Columns.Add("Field")
            dtAgilityObjectTrx.Columns.Add("MethodName")
            dtAgilityObjectTrx.Columns.Add("PropertyName")
            dtAgilityObjectTrx.Columns.Add("PropertyDataType")
            dtAgilityObjectTrx.Columns.Add("RecordType")
            dtAgilityObjectTrx.Columns.Add("isEnum")
            dtAgilityObjectTrx.Columns.Add("isReturn")

            'GS1 Table with ActionID
            .Tables.Add("GS1")
            dtGS1 = dsForm.Tables("GS1")
            dtGS1.Columns.Add("ActionID")
            dtGS1.Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
            dtGS1.Columns.Add("Field")
            dtGS1.Columns.Add("Description")
            dtGS1.Columns.Add("AI")

            'Grid Level
            .Tables.Add("Grids")
            dtGrids = dsForm.Tables("Grids")
            dtGrids.Columns.Add("ItemID")
            dtGrids.Columns.Add("Name")
            ' Added without a type, so Grids sequences stay strings and compare as text.
            dtGrids.Columns.Add("Sequence")
            dtGrids.Columns.Add("Control")
            dtGrids.Columns.Add("GridSQL")
            dtGrids.Columns.Add("StartupRefresh")
            dtGrids.Columns.Add("ActionText")
            dtGrids.Columns.Add("AutoSelectRow")
            dtGrids.Columns.Add("FormLocation")
            dtGrids.Columns.Add("SkipRequiredFieldValidation")
            dtGrids.Columns.Add("EmptyGridMessage")

            'GridColumn Level
            .Tables.Add("GridColumns")
            dtGridColumns = dsForm.Tables("GridColumns")
            dtGridColumns.Columns.Add("ColumnName")
            dtGridColumns.Columns.Add("DataType")
            ' Also untyped, so grid column sequences compare as text, like those in Grids.
            dtGridColumns.Columns.Add("Sequence")
        End With

        ' Returned with no rows. ConvertForm builds a fresh one for every form, so no data carries
        ' over between forms.
        Return dsForm
    End Function
End Class
