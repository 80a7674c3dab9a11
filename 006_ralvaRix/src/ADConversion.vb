' Rewrites the stored XML definitions of captured forms so that version 4.1 and unversioned
' FenbeNex assembly references point at their v5.0 names, then writes each definition back to the
' wsProcess table. ConvertAgilityObjectTransactions loads the wsProcess rows of type EXTERNAL or
' OBJ_TRX and hands each one to ConvertForm. ConvertForm parses the XML into the table layout from
' GetFormDataset, renames the header's object name through ProcessObjectName, rewrites each
' action's AgilityTrxObject, and saves through SaveProcessRecord. Each row yields a
' ConversionResult that is both collected in the caller's list and raised through
' ProcessRecordProcessedEvent. Database access goes through three overridable methods, and the ERP
' type given at construction decides how the process id is bound on update.
Imports System.Data.SqlClient

Public Class ADConversion

    ''' <summary>
    ''' Raised from ConvertForm's Finally block, so it fires once per processed row whether that row
    ''' converted, was skipped or failed. It carries the final result and this instance as sender.
    ''' </summary>
    Public Event ProcessRecordProcessedEvent(ByVal oConversionResult As ConversionResult, ByVal sender As Object)

    ''' <summary>
    ''' Of these values, only Macola changes behavior in this class: SaveProcessRecord binds the
    ''' process id as a uniqueidentifier for it and as NVarChar(36) for the others.
    ''' </summary>
    Enum ERPSystemType As Integer
        Macola = 1
        SAPSQL = 2
        SAPHANA = 3
    End Enum

    ''' <summary>
    ''' Catalog name passed to every database helper call; it is set once by the constructor.
    ''' </summary>
    Private c_sDatabase As String = ""
    Private c_eERPSystemType As ERPSystemType


    Public Property EnableFormBackups As Boolean = False
    Public Property BackupFormPath As String

    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As ERPSystemType)
        c_sDatabase = sDatabase
        c_eERPSystemType = eERPSystemType
    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 on any exception. The count itself comes back through
    ''' iRtnTotalObjCount and any error text through sRtnErrMsg. Its WHERE clause matches the one in
    ''' ConvertAgilityObjectTransactions, which keeps this total equal to the number of rows that
    ''' method walks.
    ''' </summary>
    Public Function GetTotalCapturedObjsToConvert(ByRef iRtnTotalObjCount As Integer, ByRef sRtnErrMsg As String) As Integer

        Dim sSql As String
        Dim sReturnVal As String = ""

        ' Assigning to the function name sets the return value, so leaving the Try without an
        ' exception returns 0.
        GetTotalCapturedObjsToConvert = 0
        iRtnTotalObjCount = 0

        Try

            sSql = "Select count(*) as TotalForms " &
                        "from wsProcess PRO " &
                        "where PRO.type in ( " &
                             " 'EXTERNAL'," &
                             "'OBJ_TRX') "

            sReturnVal = GetOneValuewDB(sSql, c_sDatabase)
            ' A blank or null result leaves the count at 0. A non-numeric value makes
            ' Convert.ToInt32 throw, which returns -1 with the message.
            If Not String.IsNullOrWhiteSpace(sReturnVal) Then
                iRtnTotalObjCount = Convert.ToInt32(sReturnVal)
            End If

        Catch ex As Exception
            sRtnErrMsg = "An issue occurred returning the total number of Design Studio objects to convert. " & ex.Message
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Converts each matching wsProcess row in the order the query returns them, replacing the
    ''' caller's list with one holding a result per row. Returns 0 when there are no rows. Otherwise
    ''' iRtnCode and sRtnErrMsg are overwritten by every ConvertForm call, so they describe the last
    ''' row only, and callers must read the list for per-row outcomes. -1 means the query or the
    ''' loop itself threw.
    ''' </summary>
    Public Function ConvertAgilityObjectTransactions(ByRef oConversionResultList As List(Of ConversionResult), ByRef sRtnErrMsg As String) As Integer

        Dim iRtnCode As Integer = 0
        Dim sSql As String
        Dim ds As DataSet = Nothing
        Dim oResult As ConversionResult

        ' The list is replaced before the Try, so after an error the caller still gets the results
        ' of the rows handled before it.
        oConversionResultList = New List(Of ConversionResult)

        Try
            sSql = "select ProcessID, ProjectID, Name, Description, SubType, Visible, XML " &
                   "from wsProcess where Type in (" & "'EXTERNAL', 'OBJ_TRX')"

            ds = GetDataSetwDB(sSql, c_sDatabase)
            ' A missing dataset, a missing table or zero rows is treated as nothing to convert,
            ' not as an error.
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count <= 0 Then
                Return 0
            End If

            For Each dr As DataRow In ds.Tables(0).Rows

                oResult = Nothing
                ' The returned code is only kept until the next row overwrites it.
                iRtnCode = ConvertForm(dr, oResult, sRtnErrMsg)
                If oResult IsNot Nothing Then oConversionResultList.Add(oResult)
            Next


        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtnCode = -1
        End Try

        Return iRtnCode
    End Function

    ''' <summary>
    ''' Converts one wsProcess row and fills oConversionResult. It returns 0 for a success or a
    ''' skip, and a non-zero code for a failure. The Finally block settles IsSuccessful and
    ''' ResultMessage from iRtnCode, IsSkipped and sRtnErrMsg, so values assigned to them in the
    ''' body are overwritten there.
    ''' </summary>
    Private Function ConvertForm(ByVal oWsProcessRow As DataRow, ByRef oConversionResult As ConversionResult, ByRef sRtnErrMsg As String) As Integer

        Dim iRtnCode As Integer = 0
        Dim ds As DataSet = Nothing
        ' Created before the Try so that the Finally block and the caller always have an object to
        ' fill and report.
        oConversionResult = New ConversionResult

        Try
            oConversionResult.ProcessId = oWsProcessRow("ProcessID").ToString
            oConversionResult.Name = oWsProcessRow("Name").ToString

            ' The XML is read into the predefined layout, so known tables keep the column types
            ' declared in GetFormDataset. The Header table used below is not part of that layout
            ' and must come from the stored XML. If it is absent, ds.Tables("Header") is Nothing
            ' and the next access throws into the Catch as a failure.
            Using objStream As New IO.StringReader(oWsProcessRow("XML"))
                ds = GetFormDataset()
                ds.ReadXml(objStream)
            End Using

            If ds Is Nothing Then
                sRtnErrMsg = "Conversion Failed - Form Definition Could Not Be Read"
                Return -1
            End If

            Dim sNameVal As String = ""
            Dim sAttachmentPathVal As String = ""

            ' A missing ObjectFullName column counts as a skip, not a failure. The method returns
            ' 0, and the Finally block still raises the event with this message.
            If Not ds.Tables("Header").Columns.Contains("ObjectFullName") Then
                sRtnErrMsg = "Conversion Skipped - No ObjectFullName column"
                oConversionResult.IsSkipped = True
                Return 0
            Else
                ' Only the first Header row is read. A Header table with no rows throws here and
                ' is reported as a failure.
                sNameVal = ds.Tables("Header").Rows(0)("ObjectFullName").ToString.Trim
            End If

            ' AttachmentPath is optional; without the column it stays "", which feeds the skip
            ' test below.
            If (ds.Tables("Header").Columns.Contains("AttachmentPath")) Then sAttachmentPathVal = ds.Tables("Header").Rows(0)("AttachmentPath").ToString.Trim

            ' Both sides are upper-cased, so the match ignores case. InStr returns 0 when the text
            ' is absent. Names without a PublicKeyToken part are skipped, unless the name is blank
            ' and the AttachmentPath can build it.
            If InStr(sNameVal.ToUpper, "PublicKeyToken".ToUpper) = 0 AndAlso (sNameVal <> "" OrElse sAttachmentPathVal = "") Then
                With oConversionResult
                    .IsSkipped = True
                    .IsSuccessful = False
                    .Name = oWsProcessRow("NAME").ToString
                    .ProcessId = oWsProcessRow("ProcessID").ToString
                    .ResultMessage = "No PublicKeyToken value found in captured object"
                End With
            End If

            ' Only two kinds of row reach this branch: those whose name contains PublicKeyToken,
            ' and those whose blank name can be built from a non-blank AttachmentPath.
            If Not oConversionResult.IsSkipped Then

                ' sNameVal is passed ByRef and comes back rewritten. The attachment path is passed
                ' ByVal and is not changed, so the line after next writes back the same trimmed
                ' value.
                ProcessObjectName(sNameVal, sAttachmentPathVal)

                ' Both values must go into the dataset before saving, because SaveProcessRecord
                ' serializes the dataset and not these variables.
                ds.Tables("Header").Rows(0)("ObjectFullName") = sNameVal
                If ds.Tables("Header").Columns.Contains("AttachmentPath") Then ds.Tables("Header").Rows(0)("AttachmentPath") = sAttachmentPathVal

                ' Each action row's AgilityTrxObject is rewritten in place. The Boolean from
                ' ConvertAPIVersion4ToVersion5 is not used, so the form is saved even when no
                ' action changed.
                For Each drAction As DataRow In ds.Tables("Actions").Rows
                    ConvertAPIVersion4ToVersion5(drAction)
                Next

                ' SaveProcessRecord catches its own errors and reports them through its return
                ' code and sRtnErrMsg, and that message is prefixed below.
                iRtnCode = SaveProcessRecord(oConversionResult.ProcessId, ds, sRtnErrMsg)

            End If

            If Not oConversionResult.IsSkipped Then
                If iRtnCode <> 0 Then
                    sRtnErrMsg = "Conversion Failed - An issue occurred updating the form. " & sRtnErrMsg
                    Return iRtnCode
                Else
                    sRtnErrMsg = "Conversion Successful"
                    oConversionResult.IsSuccessful = True
                End If
            Else
                sRtnErrMsg = If(oConversionResult.ResultMessage.Trim <> "", oConversionResult.ResultMessage, "Conversion Skipped - No Version 4 Objects Found")
                oConversionResult.IsSkipped = True
            End If
        Catch ex As Exception
            sRtnErrMsg = "Conversion Failed - " & ex.Message
            iRtnCode = -1
            oConversionResult.IsSuccessful = False
            oConversionResult.ResultMessage = sRtnErrMsg
        Finally
            ' Recomputed here so that every exit path, including the early Returns, ends with
            ' IsSuccessful true only for code 0 on a row that was not skipped. For example, the
            ' missing-ObjectFullName skip returns 0 and still leaves IsSuccessful False.
            oConversionResult.IsSuccessful = iRtnCode = 0 AndAlso Not oConversionResult.IsSkipped
            oConversionResult.ResultMessage = sRtnErrMsg
            ' Handlers run inside this Finally block, so an exception thrown by a handler
            ' propagates out of ConvertForm.
            RaiseEvent ProcessRecordProcessedEvent(oConversionResult, Me)
        End Try

        Return iRtnCode

    End Function

    Private Sub ProcessObjectName(ByRef sRtnObjectFullName As String, ByVal sRtnAttachmentPath As String)

        Dim iPos As Int16 = 0
        Dim sObjectName As String = ""

        ' ConvertForm reaches this branch with a blank name only when AttachmentPath is non-blank,
        ' per its skip test.
        If sRtnObjectFullName.ToString.Trim = "" Then

            ' No ObjectFullName, build it from the Attachment Path file name
            sObjectName = sRtnAttachmentPath
            ' LastIndexOf returns -1 when there is no backslash, so iPos becomes 0 and the whole
            ' value is kept. "C:\Forms\FenbeNex.SAPDocument.v4.1.dll" yields
            ' "FenbeNex.SAPDocument.v4.1.dll".
            If sObjectName.Trim.Length > 1 Then
                iPos = sObjectName.LastIndexOf("\") + 1
                sObjectName = sObjectName.Substring(iPos, sObjectName.Length - iPos)
            End If

            ' The test upper-cases both sides, but String.Replace is case-sensitive, so only a
            ' lower-case "v4.1" is rewritten; "V4.1" passes the test and stays as it is. The
            ' example above becomes "FenbeNex.SAPDocument.v5.0.dll".
            If InStr(sObjectName.ToUpper.Trim, "v4.1".ToUpper) <> 0 Then
                sObjectName = sObjectName.Replace("v4.1", "v5.0")
            End If

            If InStr(sObjectName.ToUpper.Trim, "4.1.0.0") <> 0 Then
                sObjectName = sObjectName.Replace("4.1.0.0", "5.0.0.0")
            End If

            If InStr(sObjectName.Trim, "0.0 Culture") <> 0 Then
                sObjectName = sObjectName.Replace("0.0 Culture", "0.0, Culture")
            End If

        Else

            ' Process ObjectFullName
            sObjectName = sRtnObjectFullName.ToString.Trim

            ' Unlike the attachment branch, this branch has no comma fix of its own. That happens
            ' only inside the assembly-specific blocks below.
            If InStr(sObjectName.ToUpper.Trim, "v4.1".ToUpper) <> 0 Then
                sObjectName = sObjectName.Replace("v4.1", "v5.0")
            End If

            If InStr(sObjectName.ToUpper.Trim, "4.1.0.0") <> 0 Then
                sObjectName = sObjectName.Replace("4.1.0.0", "5.0.0.0")
            End If

        End If

        ' Assigned before the assembly-specific blocks so that they act on the already
        ' version-swapped name.
        sRtnObjectFullName = sObjectName

        ' The guard makes a second run a no-op for this assembly, because a converted name no
        ' longer contains "FenbeNex.SAPDocument,".
        If InStr(sRtnObjectFullName.Trim.ToUpper, "FenbeNex.SAPDocument.v5.0".ToUpper) = 0 Then
            If InStr(sRtnObjectFullName.Trim.ToUpper, "FenbeNex.SAPDocument,".ToUpper) <> 0 Then
                sRtnObjectFullName = sRtnObjectFullName.Replace("FenbeNex.SAPDocument,", "FenbeNex.SAPDocument.v5.0,")
                sRtnObjectFullName = sRtnObjectFullName.Replace("1.0.0.0,", "5.0.0.0,")
                sRtnObjectFullName = sRtnObjectFullName.Replace("0.0 Culture", "0.0, Culture")
            End If
        End If

        ' Repeats the SAPDocument rewrite for SAPInventory, guarded by its own v5.0 check.
        If InStr(sRtnObjectFullName.Trim.ToUpper, "FenbeNex.SAPInventory.v5.0".ToUpper) = 0 Then
            If InStr(sRtnObjectFullName.Trim.ToUpper, "FenbeNex.SAPInventory,".ToUpper) <> 0 Then
                sRtnObjectFullName = sRtnObjectFullName.Replace("FenbeNex.SAPInventory,", "FenbeNex.SAPInventory.v5.0,")
                sRtnObjectFullName = sRtnObjectFullName.ToString.Replace("1.0.0.0,", "5.0.0.0,")
                sRtnObjectFullName = sRtnObjectFullName.Replace("0.0 Culture", "0.0, Culture")
            End If
        End If

        ' Same rewrite for SAPCommon; its guard likewise keeps an already converted name
        ' unchanged.
        If InStr(sRtnObjectFullName.Trim.ToUpper, "FenbeNex.SAPCommon.v5.0".ToUpper) = 0 Then
            If InStr(sRtnObjectFullName.Trim.ToUpper, "FenbeNex.SAPCommon,".ToUpper) <> 0 Then
                sRtnObjectFullName = sRtnObjectFullName.Replace("FenbeNex.SAPCommon,", "FenbeNex.SAPCommon.v5.0,")
                sRtnObjectFullName = sRtnObjectFullName.Replace("1.0.0.0,", "5.0.0.0,")
                sRtnObjectFullName = sRtnObjectFullName.Replace("0.0 Culture", "0.0, Culture")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Serializes the modified form dataset and stores it as the XML of the wsProcess row with this
    ''' id. It returns 0 on success, or -1 with the message in sRtnErrMsg. Exceptions are caught
    ''' here, so ConvertForm sees failures only through the code.
    ''' </summary>
    Private Function SaveProcessRecord(ByVal sProcessId As String, ByVal dsForm As DataSet, ByRef sRtnErrMsg As String) As Integer

        Dim iRtnCode As Integer = 0
        Dim sw As New IO.StringWriter()

        Try

            ' Checked first, so a blank id is reported without touching the database.
            If String.IsNullOrWhiteSpace(sProcessId) Then
                sRtnErrMsg = "Form ProcessId was blank"
                Return -1
            End If

            ' Written after ConvertForm has updated the header and action rows, so the stored text
            ' carries the converted names.
            dsForm.WriteXml(sw)

            Using cmd As New SqlCommand()
                cmd.CommandText = "update wsprocess set XML = @XML where processid = @ProcessId"
                ' The XML is bound as a parameter rather than concatenated into the command text.
                cmd.Parameters.AddWithValue("@XML", sw.ToString())

                ' For Macola the id is parsed into a Guid; a non-GUID string makes New Guid throw,
                ' which lands in the Catch and returns -1. Other ERP types pass the text as
                ' NVarChar(36), the length of a hyphenated GUID string.
                If c_eERPSystemType = ERPSystemType.Macola Then
                    Dim sSqlGuid As New Guid(sProcessId)
                    cmd.Parameters.Add("@ProcessId", SqlDbType.UniqueIdentifier, 36).Value = sSqlGuid
                Else
                    cmd.Parameters.Add("@ProcessId", SqlDbType.NVarChar, 36).Value = sProcessId
                End If

                ' The returned string is discarded; only an exception marks the update as failed.
                ExecuteSQLwDB(cmd, c_sDatabase, "Fenbenex Product Updater")
            End Using

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtnCode = -1
        End Try

        Return iRtnCode

    End Function

    ''' <summary>
    ''' The database calls of this class, on SQL Server. ADConversionHANA makes them on HANA.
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

    Private Function ConvertAPIVersion4ToVersion5(ByVal oDataRow As DataRow) As Boolean

        ConvertAPIVersion4ToVersion5 = False

        ' A DBNull value converts to an empty string, so rows without an object are left
        ' untouched.
        If oDataRow("AgilityTrxObject").ToString.Contains("v4.1") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("v4.1", "v5.0")
            ConvertAPIVersion4ToVersion5 = True
        End If

        If oDataRow("AgilityTrxObject").ToString.Contains("4.1.0.0") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("4.1.0.0", "5.0.0.0")
            ConvertAPIVersion4ToVersion5 = True
        End If

        ' Adding ".v5.0" removes the "FenbeNex.SAPDocument," match, so running the conversion
        ' again changes nothing for this assembly.
        If oDataRow("AgilityTrxObject").ToString.Contains("FenbeNex.SAPDocument,") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("FenbeNex.SAPDocument,", "FenbeNex.SAPDocument.v5.0,")
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("1.0.0.0", "5.0.0.0")
            ConvertAPIVersion4ToVersion5 = True
        End If

        If oDataRow("AgilityTrxObject").ToString.Contains("FenbeNex.SAPInventory,") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("FenbeNex.SAPInventory,", "FenbeNex.SAPInventory.v5.0,")
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("1.0.0.0", "5.0.0.0")
            ConvertAPIVersion4ToVersion5 = True
        End If

        If oDataRow("AgilityTrxObject").ToString.Contains("FenbeNex.SAPCommon,") Then
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("FenbeNex.SAPCommon,", "FenbeNex.SAPCommon.v5.0,")
            oDataRow("AgilityTrxObject") = oDataRow("AgilityTrxObject").ToString.Replace("1.0.0.0", "5.0.0.0")
            ConvertAPIVersion4ToVersion5 = True
        End If

    End Function

    ''' <summary>
    ''' Builds the empty table layout that ConvertForm reads each stored form into. Columns added by
    ''' name alone are strings. The Sequence columns get Int16 or Int32, except those of Grids and
    ''' GridColumns, which stay strings. These types govern how ReadXml parses the values and how
    ''' WriteXml writes them back. ConvertForm depends on the Actions table and its AgilityTrxObject
    ''' column defined here.
    ''' </summary>
    Private Function GetFormDataset() As DataSet

        Dim dc As New DataColumn
        Dim ds As New DataSet

        ds.Tables.Clear()

        ' Form header data
        ds.Tables.Add("Form")
        ds.Tables("Form").Columns.Add("Name")
        ds.Tables("Form").Columns.Add("Description")
        ds.Tables("Form").Columns.Add("Icon")
        ds.Tables("Form").Columns.Add("Category")
        ds.Tables("Form").Columns.Add("LabelWidth")
        ds.Tables("Form").Columns.Add("DefaultButton")
        ds.Tables("Form").Columns.Add("CancelButton")
        ds.Tables("Form").Columns.Add("ViewSQL")
        ds.Tables("Form").Columns.Add("ViewSQLError")
        ds.Tables("Form").Columns.Add("ColumnAutoWidth")
        ds.Tables("Form").Columns.Add("StartupSQL")
        ds.Tables("Form").Columns.Add("StartupSQLText")
        ds.Tables("Form").Columns.Add("StartupSQLOnClear")
        ds.Tables("Form").Columns.Add("Formula")
        ds.Tables("Form").Columns.Add("FormulaType")
        ds.Tables("Form").Columns.Add("FormulaMessage")
        ds.Tables("Form").Columns.Add("FormulaExecution")
        ds.Tables("Form").Columns.Add("DefaultExecution")
        ds.Tables("Form").Columns.Add("Visible")
        ds.Tables("Form").Columns.Add("TermsID")

        ' Items added to the form
        ds.Tables.Add("Items")
        ds.Tables("Items").Columns.Add("ItemID")
        ds.Tables("Items").Columns.Add("Name")
        ds.Tables("Items").Columns.Add("Caption")
        ds.Tables("Items").Columns.Add("Control")
        ds.Tables("Items").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("Items").Columns.Add("LookupText")
        ds.Tables("Items").Columns.Add("LookupSQL")
        ds.Tables("Items").Columns.Add("LookupField")
        ds.Tables("Items").Columns.Add("LookupAlias")
        ds.Tables("Items").Columns.Add("LookupSortBySQL")
        ds.Tables("Items").Columns.Add("ValidationText")
        ds.Tables("Items").Columns.Add("ValidationSQL")
        ds.Tables("Items").Columns.Add("ValidationError")
        ds.Tables("Items").Columns.Add("Formula")
        ds.Tables("Items").Columns.Add("FormulaType")
        ds.Tables("Items").Columns.Add("FormulaMessage")
        ds.Tables("Items").Columns.Add("ActionText")
        ds.Tables("Items").Columns.Add("DropDownText")
        ds.Tables("Items").Columns.Add("DropDownItems")
        ds.Tables("Items").Columns.Add("DropDownSQL")
        ds.Tables("Items").Columns.Add("DropDownMnemonic")
        ds.Tables("Items").Columns.Add("Enabled")
        ds.Tables("Items").Columns.Add("isNumeric")
        ds.Tables("Items").Columns.Add("MaxLength")
        ds.Tables("Items").Columns.Add("AllowNull")
        ds.Tables("Items").Columns.Add("ForceFieldStop")
        ds.Tables("Items").Columns.Add("AIAG")
        ds.Tables("Items").Columns.Add("ScanType")
        ds.Tables("Items").Columns.Add("ScanSubStringStart")
        ds.Tables("Items").Columns.Add("ScanSubStringLength")
        ds.Tables("Items").Columns.Add("ScanValidationLength")
        ds.Tables("Items").Columns.Add("ClearStop")
        ds.Tables("Items").Columns.Add("FormulaExecution")
        ds.Tables("Items").Columns.Add("AllowClear")
        ds.Tables("Items").Columns.Add("MultiRecord")
        ds.Tables("Items").Columns.Add("ItemBorder")
        ds.Tables("Items").Columns.Add("KeepHidden")
        ds.Tables("Items").Columns.Add("KeepCaption")
        ds.Tables("Items").Columns.Add("DontClear")
        ds.Tables("Items").Columns.Add("SpecialDataType")
        ds.Tables("Items").Columns.Add("HidingElement")
        ds.Tables("Items").Columns.Add("OldValue")
        ds.Tables("Items").Columns.Add("Required")
        ds.Tables("Items").Columns.Add("RequiringElement")
        ds.Tables("Items").Columns.Add("NeedsValidated")
        ds.Tables("Items").Columns.Add("DoFieldStop")
        ds.Tables("Items").Columns.Add("DateTimeValidated")
        ds.Tables("Items").Columns.Add("AIAGValidated")
        ds.Tables("Items").Columns.Add("MaskCharacter")
        ds.Tables("Items").Columns.Add("TermsID")
        ds.Tables("Items").Columns.Add("AllowNegative")

        ' Form SQL events (not item specific)
        ds.Tables.Add("SQLEvent")
        ds.Tables("SQLEvent").Columns.Add("ItemID")
        ds.Tables("SQLEvent").Columns.Add("SQLEventID")
        ds.Tables("SQLEvent").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("SQLEvent").Columns.Add("SQL")
        ds.Tables("SQLEvent").Columns.Add("SQLErrorMessage")
        ds.Tables("SQLEvent").Columns.Add("Disable")
        ds.Tables("SQLEvent").Columns.Add("FormulaExecution")
        ds.Tables("SQLEvent").Columns.Add("HandleDuplicates")
        ds.Tables("SQLEvent").Columns.Add("UseSAPSQLTransaction")

        ' Form buttons
        ds.Tables.Add("Buttons")
        ds.Tables("Buttons").Columns.Add("Name")
        ds.Tables("Buttons").Columns.Add("Caption")
        ds.Tables("Buttons").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("Buttons").Columns.Add("ActionText")
        ds.Tables("Buttons").Columns.Add("ActionID")
        ds.Tables("Buttons").Columns.Add("OneTrxWrapper")
        ds.Tables("Buttons").Columns.Add("PostValidationText")
        ds.Tables("Buttons").Columns.Add("PostValidationSQL")
        ds.Tables("Buttons").Columns.Add("PostValidationError")
        ds.Tables("Buttons").Columns.Add("FormulaExecution")
        ds.Tables("Buttons").Columns.Add("EnablingElement")
        ds.Tables("Buttons").Columns.Add("PreFormulaExecution")
        ds.Tables("Buttons").Columns.Add("SkipRequiredFieldValidation")
        ds.Tables("Buttons").Columns.Add("TermsID")
        ds.Tables("Buttons").Columns.Add("ButtonType")
        ds.Tables("Buttons").Columns.Add("ParentID")

        ' Formulas
        ds.Tables.Add("Formulas")
        ds.Tables("Formulas").Columns.Add("ItemID")
        ds.Tables("Formulas").Columns.Add("FormulaID")
        ds.Tables("Formulas").Columns.Add("FormulaType")
        ds.Tables("Formulas").Columns.Add("FormulaName")
        ds.Tables("Formulas").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("Formulas").Columns.Add("Message")
        ds.Tables("Formulas").Columns.Add("MessageType")
        ds.Tables("Formulas").Columns.Add("MessageLogic")
        ds.Tables("Formulas").Columns.Add("ClearFormOnTrue")
        ds.Tables("Formulas").Columns.Add("Temp")
        ds.Tables("Formulas").Columns.Add("NoCriteria")
        ds.Tables("Formulas").Columns.Add("ActionSequence", GetType(Int16))

        ' Formula criteria
        ds.Tables.Add("FormulaCriteria")
        ds.Tables("FormulaCriteria").Columns.Add("FormulaID")
        ds.Tables("FormulaCriteria").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("FormulaCriteria").Columns.Add("Param1")
        ds.Tables("FormulaCriteria").Columns.Add("Comparison")
        ds.Tables("FormulaCriteria").Columns.Add("Param2")

        ' Formula item data
        ds.Tables.Add("FormulaData")
        ds.Tables("FormulaData").Columns.Add("FormulaID")
        ds.Tables("FormulaData").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("FormulaData").Columns.Add("Field")
        ds.Tables("FormulaData").Columns.Add("Value")
        ds.Tables("FormulaData").Columns.Add("FunctionID")

        ' Formula made item visibile
        ds.Tables.Add("FormulaItemVisibility")
        ds.Tables("FormulaItemVisibility").Columns.Add("FormulaID")
        ds.Tables("FormulaItemVisibility").Columns.Add("Item")

        ' Formula made button visibile
        ds.Tables.Add("FormulaButtonVisibility")
        ds.Tables("FormulaButtonVisibility").Columns.Add("FormulaID")
        ds.Tables("FormulaButtonVisibility").Columns.Add("Button")

        ' Formula changed item caption
        ds.Tables.Add("FormulaItemCaption")
        ds.Tables("FormulaItemCaption").Columns.Add("FormulaID")
        ds.Tables("FormulaItemCaption").Columns.Add("Item")
        ds.Tables("FormulaItemCaption").Columns.Add("ItemCaption")

        ' Formula made item required
        ds.Tables.Add("FormulaItemRequired")
        ds.Tables("FormulaItemRequired").Columns.Add("FormulaID")
        ds.Tables("FormulaItemRequired").Columns.Add("Item")

        ' System functions
        ds.Tables.Add("Function")
        ds.Tables("Function").Columns.Add("FunctionID")
        ds.Tables("Function").Columns.Add("Type")
        ds.Tables("Function").Columns.Add("Description")

        ' System functions parameters
        ds.Tables.Add("FunctionParams")
        ds.Tables("FunctionParams").Columns.Add("FunctionID")
        ds.Tables("FunctionParams").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("FunctionParams").Columns.Add("Parameter")
        ds.Tables("FunctionParams").Columns.Add("Value")

        ' Form actions
        ds.Tables.Add("Actions")
        ds.Tables("Actions").Columns.Add("ItemID")
        ds.Tables("Actions").Columns.Add("ActionID")
        ' Setting DataType after Add is allowed because the table holds no rows yet. It gives
        ' Int32, while the GetType(Int16) overload used elsewhere gives Int16.
        ds.Tables("Actions").Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
        ds.Tables("Actions").Columns.Add("ActionType")
        ds.Tables("Actions").Columns.Add("ActionDescription")
        ds.Tables("Actions").Columns.Add("RequestType")
        ds.Tables("Actions").Columns.Add("FormID")
        ds.Tables("Actions").Columns.Add("Return")
        ds.Tables("Actions").Columns.Add("Disable")
        ds.Tables("Actions").Columns.Add("BusinessTrxSQL")
        ds.Tables("Actions").Columns.Add("BusinessTrxSQLError")
        ds.Tables("Actions").Columns.Add("SerLotModule")
        ds.Tables("Actions").Columns.Add("SerLotType")
        ds.Tables("Actions").Columns.Add("UseBinSerLotScreen")
        ds.Tables("Actions").Columns.Add("BinSerLotQty")
        ds.Tables("Actions").Columns.Add("BinSerLotItem")
        ds.Tables("Actions").Columns.Add("BinSerLotLoc")
        ds.Tables("Actions").Columns.Add("BinSerLotToLoc")
        ds.Tables("Actions").Columns.Add("BinSerLotOrder")
        ds.Tables("Actions").Columns.Add("BinSerLotLine")
        ds.Tables("Actions").Columns.Add("BinSerLotDefBin")
        ds.Tables("Actions").Columns.Add("BinSerLotToBin")
        ds.Tables("Actions").Columns.Add("SQLErrorMessage")
        ds.Tables("Actions").Columns.Add("FormulaExecution")
        ds.Tables("Actions").Columns.Add("ValidationClass")
        ds.Tables("Actions").Columns.Add("ValidationMethod")
        ds.Tables("Actions").Columns.Add("ValidationError")
        ' The column that ConvertAPIVersion4ToVersion5 rewrites for each action row.
        ds.Tables("Actions").Columns.Add("AgilityTrxObject")
        ds.Tables("Actions").Columns.Add("AgilityTrxClass")
        ds.Tables("Actions").Columns.Add("AgilityTrxMethod")
        ds.Tables("Actions").Columns.Add("AgilityTrxMethodandParameters")
        ds.Tables("Actions").Columns.Add("AgilityTrxProcessID")
        ds.Tables("Actions").Columns.Add("GS1Separator")
        ds.Tables("Actions").Columns.Add("GS1DateFormat")
        ds.Tables("Actions").Columns.Add("GS1DataElement")
        ds.Tables("Actions").Columns.Add("CommitTransaction")
        ds.Tables("Actions").Columns.Add("UseSAPSQLTransaction")

        ' Business transactions (if action = BUSINESSTRX)
        ds.Tables.Add("BusinessTrx")
        ds.Tables("BusinessTrx").Columns.Add("ActionID")
        ds.Tables("BusinessTrx").Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
        ds.Tables("BusinessTrx").Columns.Add("Level")
        ds.Tables("BusinessTrx").Columns.Add("Field")
        ds.Tables("BusinessTrx").Columns.Add("Property")
        ds.Tables("BusinessTrx").Columns.Add("Temp")

        ' Validation inputs (if action = VALIDATE)
        ds.Tables.Add("ValidationInput")
        ds.Tables("ValidationInput").Columns.Add("ActionID")
        ds.Tables("ValidationInput").Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
        ds.Tables("ValidationInput").Columns.Add("InputProperty")
        ds.Tables("ValidationInput").Columns.Add("Parameter")

        ' Validation returns (if action = VALIDATE)
        ds.Tables.Add("ValidationReturn")
        ds.Tables("ValidationReturn").Columns.Add("ActionID")
        ds.Tables("ValidationReturn").Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
        ds.Tables("ValidationReturn").Columns.Add("ReturnField")
        ds.Tables("ValidationReturn").Columns.Add("Property")
        ds.Tables("ValidationReturn").Columns.Add("Alias")

        ' Print parameters table (if ActionID = PRINTPARAMS)
        ds.Tables.Add("PrintParams")
        ds.Tables("PrintParams").Columns.Add("ActionID")
        ds.Tables("PrintParams").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("PrintParams").Columns.Add("Field")
        ds.Tables("PrintParams").Columns.Add("SQL")
        ds.Tables("PrintParams").Columns.Add("Parameter")
        ds.Tables("PrintParams").Columns.Add("Temp")

        ' Open Form parameters table (if ActionID = OPENFORM)
        ds.Tables.Add("OpenFormParams")
        ds.Tables("OpenFormParams").Columns.Add("ActionID")
        ds.Tables("OpenFormParams").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("OpenFormParams").Columns.Add("Field")
        ds.Tables("OpenFormParams").Columns.Add("Parameter")
        ds.Tables("OpenFormParams").Columns.Add("Temp")

        ' Print types table
        ds.Tables.Add("PrintTypes")
        ds.Tables("PrintTypes").Columns.Add("ActionID")
        ds.Tables("PrintTypes").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("PrintTypes").Columns.Add("Field")
        ds.Tables("PrintTypes").Columns.Add("Type")
        ds.Tables("PrintTypes").Columns.Add("Temp")

        ' Serial/lot maping (if ActionID = SERIALLOT)
        ds.Tables.Add("SerLotMap")
        ds.Tables("SerLotMap").Columns.Add("ActionID")
        ds.Tables("SerLotMap").Columns.Add("Sequence", GetType(Int16))
        ds.Tables("SerLotMap").Columns.Add("Parameter")
        ds.Tables("SerLotMap").Columns.Add("DataElement")

        ' Variables
        ds.Tables.Add("Variables")
        ds.Tables("Variables").Columns.Add("Name")
        ds.Tables("Variables").Columns.Add("Guid")
        ds.Tables("Variables").Columns.Add("GuidReset")
        ds.Tables("Variables").Columns.Add("SystemDateTime")
        ds.Tables("Variables").Columns.Add("Type")

        ' Constants
        ds.Tables.Add("Constants")
        ds.Tables("Constants").Columns.Add("Name")
        ds.Tables("Constants").Columns.Add("Value")
        ds.Tables("Constants").Columns.Add("Type")

        ' Paramaters (passed in from a calling form)
        ds.Tables.Add("Parameters")
        ds.Tables("Parameters").Columns.Add("Name")
        ds.Tables("Parameters").Columns.Add("Type")

        'Agility Object Transaction Info
        ds.Tables.Add("AgilityObjectTrx")
        ds.Tables("AgilityObjectTrx").Columns.Add("ActionID")
        ds.Tables("AgilityObjectTrx").Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
        ds.Tables("AgilityObjectTrx").Columns.Add("Field")
        ds.Tables("AgilityObjectTrx").Columns.Add("MethodName")
        ds.Tables("AgilityObjectTrx").Columns.Add("PropertyName")
        ds.Tables("AgilityObjectTrx").Columns.Add("PropertyDataType")
        ds.Tables("AgilityObjectTrx").Columns.Add("RecordType")
        ds.Tables("AgilityObjectTrx").Columns.Add("isEnum")
        ds.Tables("AgilityObjectTrx").Columns.Add("isReturn")

        'GS1 info
        ds.Tables.Add("GS1")
        ds.Tables("GS1").Columns.Add("ActionID")
        ds.Tables("GS1").Columns.Add("Sequence").DataType = Type.GetType("System.Int32")
        ds.Tables("GS1").Columns.Add("Field")
        ds.Tables("GS1").Columns.Add("Description")
        ds.Tables("GS1").Columns.Add("AI")

        'Grids info
        ds.Tables.Add("Grids")
        ds.Tables("Grids").Columns.Add("ItemID")
        ds.Tables("Grids").Columns.Add("Name")
        ' Left as a string column, unlike the typed Sequence columns of most other tables.
        ds.Tables("Grids").Columns.Add("Sequence")
        ds.Tables("Grids").Columns.Add("Control")
        ds.Tables("Grids").Columns.Add("GridSQL")
        ds.Tables("Grids").Columns.Add("StartupRefresh")
        ds.Tables("Grids").Columns.Add("ActionText")
        ds.Tables("Grids").Columns.Add("AutoSelectRow")
        ds.Tables("Grids").Columns.Add("FormLocation")
        ds.Tables("Grids").Columns.Add("SkipRequiredFieldValidation")
        ds.Tables("Grids").Columns.Add("EmptyGridMessage")

        'Grid Columns
        ds.Tables.Add("GridColumns")
        ds.Tables("GridColumns").Columns.Add("ColumnName")
        ds.Tables("GridColumns").Columns.Add("DataType")
        ds.Tables("GridColumns").Columns.Add("Sequence")

        Return ds

    End Function


End Class
