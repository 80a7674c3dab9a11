' Resolves which printer, or the screen, each document of a document type should use for the
' current user. It combines three sources: the documents defined in wsDocuments, the user's saved
' choices in wsDeviceSettings, and the printers installed on this workstation.
' BuildDocumentPrinterCollection is the entry point: RefreshPrinterListFromDeviceSettings builds
' the collection and blanks printers that are not installed, AllowUserPrinterChoice shows
' frmChoosePrinter for enabled documents still lacking a printer, and
' InsertNewPrinterInfoIntoWsDeviceSettings writes remembered choices and adds missing rows.
' Methods return 0 for success and -1 for failure, with the error text in a ByRef message prefixed
' by the method name. The debug flag read in the constructor controls the diagnostic message boxes
' shown along the way.
Option Explicit On
Imports Fenbenex.AllPrint
Public Class Printers
    ''' <summary>
    ''' Rows of DocType, DocumentName, Printer and an optional PaperSize, read by
    ''' ReturnPrinterDocTypeAssociationCollection; this is the layout CreateMissingDataTables gives
    ''' the Printers table.
    ''' </summary>
    Private c_dtDocumentPrinters As DataTable
    ''' <summary>
    ''' Rows of DocType and Output, read by DefaultOutputDestination, which treats Nothing or an
    ''' empty table as having no entry.
    ''' </summary>
    Private c_dtDocTypeOutput As DataTable
    ''' <summary>
    ''' When True, BuildDocumentPrinterCollection skips the printer dialog and the wsDeviceSettings
    ''' writes that follow it.
    ''' </summary>
    Public Property IsBrowserApp As Boolean = False

    Private ReadOnly Property DocumentPrinters As DataTable
        Get
            Return c_dtDocumentPrinters
        End Get
    End Property

    Private ReadOnly Property OutputDestination As DataTable
        Get
            Return c_dtDocTypeOutput
        End Get
    End Property

#Region "Printer Checks"

    ''' <summary>
    ''' Reports validity through bRtnIsValid, not the return value. A return of 0 means the check
    ''' ran, even when no printer matched; -1 with sRtnErrMsg set means enumerating printers failed.
    ''' Names are compared trimmed and upper-cased, so " hp laser " matches "HP Laser".
    ''' </summary>
    Public Function IsPrinterValid(sPrinterName As String, ByRef bRtnIsValid As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim sPrinter As String = ""
        bRtnIsValid = False
        Try
            For Each sPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                If sPrinterName.Trim.ToUpper = sPrinter.Trim.ToUpper Then
                    bRtnIsValid = True
                End If
            Next ' sPrinter

            Return 0
        Catch ex As Exception
            sRtnErrMsg = "Error trying to determine is printer " & sPrinterName & " is valid:" & ex.Message
            Return -1
        End Try

    End Function

#End Region

#Region "Printer Settings"
    ''' <summary>
    ''' Returns the default "Output" to use when printing.
    ''' </summary>
    Public Function DefaultOutputDestination(sDocType As String, ByRef bDestinationFound As Boolean) As Report.DestinationEnum
        ' Screen is the fallback. The result becomes Printer only when a DocTypeOutput row with
        ' the same DocType (trimmed, case-insensitive) has an Output other than SCREEN. For rows
        ' INVOICE/Screen and INVOICE/Laser, the first is passed over and the second yields Printer
        ' with bDestinationFound True. With only INVOICE/screen, the result stays Screen and
        ' bDestinationFound stays False, as it does when the table is Nothing or empty.
        Dim eDestination As Report.DestinationEnum = Report.DestinationEnum.Screen
        bDestinationFound = False
        If c_dtDocTypeOutput IsNot Nothing AndAlso c_dtDocTypeOutput.Rows.Count > 0 Then
            Dim row As DataRow = Nothing
            For Each row In c_dtDocTypeOutput.Rows
                If row("DocType").ToString.Trim.ToUpper = sDocType.Trim.ToUpper Then 'if this row represents the DocType we are processing check if it is NOT set to print to screen
                    If row("Output").ToString.Trim.ToUpper <> "SCREEN" Then
                        eDestination = Report.DestinationEnum.Printer
                        bDestinationFound = True
                        Exit For
                    End If
                End If
            Next
        End If

        Return eDestination
    End Function

    ''' <summary>
    ''' Sets Enabled on the passed DocumentPrinter from the wsDocuments row for its DocType and
    ''' DocumentName. A row with a NULL enabled value counts as enabled, a row with a value uses
    ''' CBool of it, and no row means disabled. Enabled starts True, so if the query fails it is
    ''' left True while -1 is returned.
    ''' </summary>
    Private Function ValidateDocumentPrinter(ByRef oDocumentPrinter As DataStructures.DocumentPrinter, oDataConnection As ConnectionInfo, ByRef sRtnErrMsg As String) As Integer
        oDocumentPrinter.Enabled = True

        Try

            ' The HANA text wraps the columns in UCASE so they match the upper-cased parameter
            ' values; the default text compares the columns to those values directly.
            Dim sSQL As String = "select enabled from wsDocuments where DocType = @DocType and DocumentName = @DocumentName"
            If oDataConnection.SystemType = TrxEnums.SystemType.HANA Then
                sSQL = "select ENABLED from wsDocuments where UCASE(DOCTYPE) = @DocType and UCASE(DOCUMENTNAME) = @DocumentName"
            End If
            Using cmdW As New SqlClient.SqlCommand(sSQL)
                With cmdW.Parameters
                    .Clear()
                    .Add("@DocType", SqlDbType.Char).Value = oDocumentPrinter.DocumentType.Trim.ToUpper
                    .Add("@DocumentName", SqlDbType.Char).Value = oDocumentPrinter.DocumentName.Trim.ToUpper
                End With

                ' Debug boxes are modal, so with debug printing on, each check waits for the user
                ' to press OK.
                If c_bDebugMode Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Checking if document is enabled." & vbCrLf & vbCrLf _
                                                                  & "DocumentType =" & oDocumentPrinter.DocumentType.Trim.ToString & vbCrLf _
                                                                  & "DocumentName =" & oDocumentPrinter.DocumentName.Trim.ToString _
                                                                  , "Fenbenex Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Dim row As DataRow = Nothing
                Dim bOnFile As Boolean = False
                ' ReturnSingleRow reports whether a row exists through bOnFile. A non-zero status
                ' is passed up with this method's prefix.
                If oDataConnection.SqlProcessor.ReturnSingleRow(cmdW, False, row, bOnFile, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "ValidateDocumentPrinter:" & sRtnErrMsg
                    Return -1
                End If
                If bOnFile Then
                    oDocumentPrinter.Enabled = True
                    If Not IsDBNull(row("enabled")) Then

                        If CBool(row("enabled")) Then
                            oDocumentPrinter.Enabled = True
                        Else
                            oDocumentPrinter.Enabled = False
                        End If

                    Else
                        oDocumentPrinter.Enabled = True
                    End If
                Else
                    oDocumentPrinter.Enabled = False
                End If

                If c_bDebugMode Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Result of enabled check: Document enabled = " + oDocumentPrinter.Enabled.ToString, "Fenbenex Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End Using

        Catch ex As Exception
            sRtnErrMsg = "ValidateDocumentPrinter:" & ex.Message
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Prompts, one document at a time, for documents that meet three tests: they are among the
    ''' defaults GetDefaultDocuments returns for this DocType, customer and item; they are enabled
    ''' in wsDocuments; and their printer is still blank or PRINT TO CHOICE. Results are written
    ''' back into the DocumentPrinter objects of colNewDocumentPrinters: PrinterName receives the
    ''' choice, PrintingCancelled marks a cancelled dialog, and SaveOutputChangeToXML marks a
    ''' remembered choice.
    ''' </summary>
    Private Function AllowUserPrinterChoice(ByVal sDocType As String, sCustomer As String, sItemNo As String, oDataConnection As ConnectionInfo, ByRef colNewDocumentPrinters As DataStructures.DocumentPrinters, ByRef sRtnErr As String) As Integer
        ' dPoint records the last step reached and is appended to the error text on an exception,
        ' so a message ending in "Error point:5.1" points at the default-document name match.
        Dim dPoint As Double = 0
        Try
            Dim sGetDefaultDocsError As String = ""
            Dim bDocsFound As Boolean = False
            Dim dtDefaultDocuments As DataTable = Nothing
            dPoint = 1
            If oDataConnection.Documents.GetDefaultDocuments(sDocType, sCustomer, sItemNo, bDocsFound, dtDefaultDocuments, sGetDefaultDocsError) <> 0 Then
                sRtnErr = "AllowUserPrinterChoice:" & sGetDefaultDocsError
                Return -1
            Else
                If c_bDebugMode Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Results of GetDefaultDocuments:" & bDocsFound.ToString, "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            ' With no default documents, nothing is prompted and the collection is returned
            ' unchanged with success.
            If Not bDocsFound Then
                Return 0 'nothing to print if no Default Documents were found
            End If
            dPoint = 2
            ' One dialog instance is reused for every document. Its labels, mode and Remember box
            ' are reset before each ShowDialog so one document's choice does not carry into the
            ' next.
            Using PrinterForm As New frmChoosePrinter
                dPoint = 3
                Dim sPrinterName As String = ""
                Dim bDefaultDocFound As Boolean = False
                dPoint = 4
                For Each oDocumentPrinter As DataStructures.DocumentPrinter In colNewDocumentPrinters
                    dPoint = 5
                    bDefaultDocFound = False
                    ' Matching is by trimmed, upper-cased DocumentName only. A DocumentPrinter
                    ' whose name is not among the defaults is skipped and keeps its flags and
                    ' printer.
                    For Each row As DataRow In dtDefaultDocuments.Rows
                        dPoint = 5.1
                        If row("DocumentName").ToString.Trim.ToUpper = oDocumentPrinter.DocumentName.Trim.ToUpper Then
                            bDefaultDocFound = True
                            Exit For
                        End If
                    Next
                    dPoint = 6
                    If bDefaultDocFound Then
                        dPoint = 7
                        ' Both flags are reset before any prompt so a value left on the object
                        ' from an earlier pass does not carry into this one.
                        oDocumentPrinter.SaveOutputChangeToXML = False
                        oDocumentPrinter.PrintingCancelled = False
                        dPoint = 8
                        ' sGetDefaultDocsError is reused here as the buffer for the validation
                        ' error text.
                        Dim iValidateResult As Integer = ValidateDocumentPrinter(oDocumentPrinter, oDataConnection, sGetDefaultDocsError)
                        dPoint = 9
                        If iValidateResult <> 0 Then
                            sRtnErr = "AllowUserPrinterChoice:" & sGetDefaultDocsError
                            Return -1
                        End If
                        dPoint = 10

                        If c_bDebugMode Then
                            Dim bDisplayed As Boolean = False
                            If oDocumentPrinter.Enabled And (oDocumentPrinter.PrinterName.Trim = "" Or oDocumentPrinter.PrinterName.Trim = "PRINT TO CHOICE") Then
                                bDisplayed = True
                            End If
                            DevExpress.XtraEditors.XtraMessageBox.Show("Checking if eligible for Printer Selection:" & vbCrLf _
                                                                      & "Is Document Enabled = " & oDocumentPrinter.Enabled.ToString & vbCrLf _
                                                                      & "Printer Name from DocPrintersV4.xml = " & oDocumentPrinter.PrinterName _
                                                                      & vbCrLf & vbCrLf _
                                                                      & "Printer selection will be shown = " & bDisplayed.ToString _
                                                                      , "Fenbenex Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                        dPoint = 11
                        If oDocumentPrinter.Enabled And (oDocumentPrinter.PrinterName.Trim = "" Or oDocumentPrinter.PrinterName.Trim = "PRINT TO CHOICE") Then
                            dPoint = 12
                            ' Screen output is offered only for documents flagged as Crystal
                            ' Reports by RefreshPrinterListFromDeviceSettings.
                            PrinterForm.AllowPrintToScreen = oDocumentPrinter.IsCrystalReport
                            PrinterForm.lblDocumentName.Text = oDocumentPrinter.DocumentName.Trim
                            PrinterForm.lblDocumentType.Text = oDocumentPrinter.DocumentType.Trim
                            PrinterForm.DocumentPrintingMode = True
                            sPrinterName = ""
                            PrinterForm.chkRemember.Checked = False
                            dPoint = 13
                            ' Any dialog result other than Cancel counts as a choice.
                            If PrinterForm.ShowDialog <> DialogResult.Cancel Then
                                sPrinterName = PrinterForm.SelectedPrinter
                                dPoint = 14
                                ' Any output choice other than PRINT TO PRINTER is stored as the
                                ' literal PRINT TO SCREEN, the value that the installed-printer
                                ' check and GetLabelPrinter recognise.
                                If PrinterForm.SelectedOutputChoice.Trim.ToUpper <> "PRINT TO PRINTER" Then
                                    sPrinterName = "PRINT TO SCREEN"
                                End If
                                oDocumentPrinter.PrinterName = sPrinterName
                                ' A remembered choice is written to wsDeviceSettings right away. A
                                ' failed write is only shown in a message box and the loop
                                ' continues, so the choice still applies to this print.
                                If PrinterForm.SelectedChoiceToBeSaved Then
                                    oDocumentPrinter.SaveOutputChangeToXML = PrinterForm.SelectedChoiceToBeSaved
                                    If UpdateDocTypeDocumentPrinterDefinition(oDataConnection, oDocumentPrinter, sRtnErr) <> 0 Then
                                        DevExpress.XtraEditors.XtraMessageBox.Show("Fenbenex Print:" & sRtnErr, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            Else
                                ' Cancelling only marks this document; PrinterName keeps its blank
                                ' or PRINT TO CHOICE value, and the loop moves on to the next
                                ' document.
                                oDocumentPrinter.PrintingCancelled = True
                            End If
                        End If
                    End If

                Next

                dPoint = 15

            End Using

        Catch ex As Exception
            sRtnErr = "AllowUserPrinterChoice:" & ex.Message & vbCrLf & "Error point:" & dPoint.ToString
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Makes sure the dataset holds a Printers table (DocType, DocumentName, Printer, PaperSize)
    ''' and a DocTypeOutput table (DocType, Output). The dataset is ByRef, so a Nothing argument is
    ''' replaced by a new dataset the caller receives. Existing tables are left as they are, even if
    ''' their columns differ. Columns are added without a type, so they hold strings.
    ''' </summary>
    Private Sub CreateMissingDataTables(ByRef dsPrinterXML As DataSet)
        Dim dt As DataTable
        If dsPrinterXML Is Nothing Then
            dsPrinterXML = New DataSet
        End If

        If Not dsPrinterXML.Tables.Contains("Printers") Then
            dt = New DataTable("Printers")
            dt.Columns.Add("DocType")
            dt.Columns.Add("DocumentName")
            dt.Columns.Add("Printer")
            dt.Columns.Add("PaperSize")
            dsPrinterXML.Tables.Add(dt)
        End If

        If Not dsPrinterXML.Tables.Contains("DocTypeOutput") Then
            Dim dtOutput As New DataTable("DocTypeOutput")
            dtOutput.Columns.Add("DocType")
            dtOutput.Columns.Add("Output")
            dsPrinterXML.Tables.Add(dtOutput)
        End If

    End Sub

    ''' <summary>
    ''' Overwrites StringValue, the stored printer name, on the wsDeviceSettings rows for the
    ''' connection's user, the document's DocType and its DocumentName. Only existing rows change;
    ''' adding rows is left to Insert. Values are sent as held on the DocumentPrinter, without
    ''' trimming or upper-casing.
    ''' </summary>
    Public Function UpdateDocTypeDocumentPrinterDefinition(DataConnection As ConnectionInfo, oDocumentPrinter As DataStructures.DocumentPrinter, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSQL As String = "Update wsDeviceSettings " _
            & "set stringValue = @NewPrinter " _
            & "where FenbenexUser = @FenbenexUser " _
            & "and Doctype = @DocType " _
            & "and Name = @DocName"
            Using cmdW As New SqlClient.SqlCommand(sSQL)
                With cmdW.Parameters
                    .Clear()
                    .Add("@NewPrinter", SqlDbType.Char, 150).Value = oDocumentPrinter.PrinterName
                    .Add("@FenbenexUser", SqlDbType.Char, 30).Value = DataConnection.UserName
                    .Add("@DocType", SqlDbType.Char, 30).Value = oDocumentPrinter.DocumentType
                    .Add("@DocName", SqlDbType.Char, 50).Value = oDocumentPrinter.DocumentName
                End With

                If DataConnection.SqlProcessor.ProcessSQL(cmdW, False, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "UpdateDocTypeDocumentPrinterDefinition:" & sRtnErrMsg
                    Return -1
                End If
            End Using
        Catch ex As Exception
            sRtnErrMsg = "UpdateDocTypeDocumentPrinterDefinition:" & ex.Message
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Makes two passes over the collection. First it rewrites the stored printer for every
    ''' document whose choice was marked to be remembered. Then it adds a wsDeviceSettings row for
    ''' each document the user has none for, using its current PrinterName and PaperSize. A document
    ''' never chosen can therefore get a row with a blank printer, which the next refresh again
    ''' treats as needing a choice. The first failure stops both passes and returns -1.
    ''' </summary>
    Public Function InsertNewPrinterInfoIntoWsDeviceSettings(DataConnection As ConnectionInfo, sDocType As String, ByRef colDocumentPrinters As DataStructures.DocumentPrinters, ByRef sRtnErrMsg As String) As Integer
        Try
            'Update Existing ones
            For Each oDocumentPrinter As DataStructures.DocumentPrinter In colDocumentPrinters
                If oDocumentPrinter.SaveOutputChangeToXML Then
                    If UpdateDocTypeDocumentPrinterDefinition(DataConnection, oDocumentPrinter, sRtnErrMsg) <> 0 Then
                        sRtnErrMsg = "InsertNewPrinterInfoIntoWsDeviceSettins:" & sRtnErrMsg
                        Return -1
                    End If
                End If
            Next
            'then check for inserting them
            Dim bPrinterOnFile As Boolean = False
            For Each oDocumentPrinter As DataStructures.DocumentPrinter In colDocumentPrinters
                bPrinterOnFile = False
                If Validate(DataConnection, DataConnection.UserName, oDocumentPrinter.DocumentName, oDocumentPrinter.DocumentType, False, bPrinterOnFile, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "InsertNewPrinterInfoIntoWsDeviceSettins:" & sRtnErrMsg
                    Return -1
                End If
                If Not bPrinterOnFile Then
                    If Insert(DataConnection, DataConnection.UserName, oDocumentPrinter.DocumentName, oDocumentPrinter.PrinterName, oDocumentPrinter.DocumentType, oDocumentPrinter.PaperSize, False, sRtnErrMsg) <> 0 Then
                        sRtnErrMsg = "InsertNewPrinterInfoIntoWsDeviceSettins:" & sRtnErrMsg
                        Return -1
                    End If
                End If
            Next
        Catch ex As Exception
            sRtnErrMsg = "InsertNewPrinterInfoIntoWsDeviceSettins:" & ex.Message
            Return -1
        End Try

        Return 0
    End Function


    ''' <summary>
    ''' Adds one wsDeviceSettings row. Company takes the connection's database name, Device is an
    ''' empty string, ProcessID is NULL, the document name goes into Name and the printer name into
    ''' StringValue. bInTransaction is handed to ProcessSQL so the insert can join a transaction the
    ''' caller holds.
    ''' </summary>
    Public Function Insert(DataConnection As ConnectionInfo, sFenbeNexUser As String, sDocName As String, sPrinterName As String, sDocType As String, sPaperSize As String, bInTransaction As Boolean, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSQL As String = ""
            sSQL = "INSERT INTO wsDeviceSettings"
            sSQL &= "(Company"
            sSQL &= ",Device"
            sSQL &= ",FenbeNexUser"
            sSQL &= ",Name"
            sSQL &= ",StringValue"
            sSQL &= ",ProcessID"
            sSQL &= ",DocType"
            sSQL &= ",PaperSize)"

            sSQL &= "VALUES"
            sSQL &= "(@Company"
            sSQL &= ",@Device"
            sSQL &= ",@FenbeNexUser"
            sSQL &= ",@Name"
            sSQL &= ",@StringValue"
            sSQL &= ",@ProcessID"
            sSQL &= ",@DocType"
            sSQL &= ",@PaperSize)"

            Using cmdW As New SqlClient.SqlCommand(sSQL)
                With cmdW.Parameters
                    .Clear()
                    .Add("@Company", SqlDbType.Char, 20).Value = DataConnection.Database.ToString
                    .Add("@Device", SqlDbType.Char, 10).Value = ""
                    .Add("@FenbeNexUser", SqlDbType.Char, 30).Value = sFenbeNexUser
                    .Add("@Name", SqlDbType.Char, 50).Value = sDocName
                    .Add("@StringValue", SqlDbType.Char, 150).Value = sPrinterName
                    .Add("@ProcessID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    .Add("@DocType", SqlDbType.Char, 30).Value = sDocType
                    .Add("@PaperSize", SqlDbType.VarChar, 100).Value = sPaperSize
                End With
                If DataConnection.SqlProcessor.ProcessSQL(cmdW, bInTransaction, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "wsDeviceSettings:Insert:" & sRtnErrMsg
                    Return -1
                End If
            End Using

        Catch ex As Exception
            sRtnErrMsg = "wsDeviceSettings:" & ex.Message
            Return -1
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Loads every wsDeviceSettings row for the user and DocType into dtRtnPrinterDefs. bOnFile is
    ''' not passed back, so the caller checks the row count instead. On success the function ends
    ''' without a Return statement and yields Integer's default of 0.
    ''' </summary>
    Private Function Read(DataConnection As ConnectionInfo, sFenbeNexUser As String, sDocType As String, bInTransaction As Boolean, ByRef dtRtnPrinterDefs As DataTable, ByRef sRtnErrMsg As String) As Integer

        Try
            Dim sSQL As String = ""

            sSQL = "select * from wsDeviceSettings where FenbeNexUser = @FenbeNexUser and DocType = @DocType "


            Using cmdW As New SqlClient.SqlCommand(sSQL)
                With cmdW.Parameters
                    .Clear()
                    .Add("@FenbeNexUser", SqlDbType.Char, 30).Value = sFenbeNexUser
                    .Add("@DocType", SqlDbType.Char, 30).Value = sDocType
                End With
                Dim bOnFile As Boolean = False
                If DataConnection.SqlProcessor.ReturnValues(cmdW, bInTransaction, dtRtnPrinterDefs, bOnFile, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "wsDeviceSettings:Read:" & sRtnErrMsg
                    Return -1
                End If
            End Using
        Catch ex As Exception
            sRtnErrMsg = "wsDeviceSettings:Read:" & ex.Message
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' Sets bRtnOnFile when a wsDeviceSettings row exists for the user, document name and DocType;
    ''' the row itself is discarded. As with Read, success yields the default 0.
    ''' </summary>
    Private Function Validate(DataConnection As ConnectionInfo, sFenbeNexUser As String, sDocName As String, sDocType As String, bInTransaction As Boolean, ByRef bRtnOnFile As Boolean, ByRef sRtnErrMsg As String) As Integer

        Try
            bRtnOnFile = False
            Dim sSQL As String = ""

            sSQL = "select * from wsDeviceSettings where FenbeNexUser = @FenbeNexUser and Name = @Name and DocType = @DocType "


            Using cmdW As New SqlClient.SqlCommand(sSQL)
                With cmdW.Parameters
                    .Clear()
                    .Add("@FenbeNexUser", SqlDbType.Char, 30).Value = sFenbeNexUser
                    .Add("@Name", SqlDbType.Char, 50).Value = sDocName
                    .Add("@DocType", SqlDbType.Char, 30).Value = sDocType
                End With
                Dim FenbenexRow As DataRow = Nothing
                If DataConnection.SqlProcessor.ReturnSingleRow(cmdW, bInTransaction, FenbenexRow, bRtnOnFile, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "wsDeviceSettings:Validate:" & sRtnErrMsg
                    Return -1
                End If
            End Using
        Catch ex As Exception
            sRtnErrMsg = "wsDeviceSettings:Validate:" & ex.Message
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Builds a new collection from the in-memory Printers table, adding every row whose DocType
    ''' matches after trimming and upper-casing. DocType and DocumentName are stored upper-cased,
    ''' while Printer keeps its case. PaperSize is read only when the table has that column and is
    ''' otherwise empty. The return is always 0; whether anything matched is reported in
    ''' bRtnPrinterFound.
    ''' </summary>
    Public Function ReturnPrinterDocTypeAssociationCollection(sPassedInDocType As String, ByRef bRtnPrinterFound As Boolean, ByRef colDocumentPrinters As DataStructures.DocumentPrinters, ByRef sRtnErrMsg As String) As Integer
        colDocumentPrinters = New DataStructures.DocumentPrinters
        bRtnPrinterFound = False
        If c_dtDocumentPrinters.Rows.Count > 0 Then
            Dim FenbenexRow As DataRow = Nothing
            Dim sDocType As String = ""
            Dim sDocumentName As String = ""
            Dim sPrinter As String = ""
            Dim sPaperSize As String = ""
            Dim bPaperSizeColumnExists As Boolean = False
            bPaperSizeColumnExists = c_dtDocumentPrinters.Columns.Contains("PaperSize")
            For Each FenbenexRow In c_dtDocumentPrinters.Rows
                sDocType = FenbenexRow.Item("DocType").ToString.ToUpper.Trim
                If sPassedInDocType.Trim.ToUpper = sDocType Then 'if this row in the table represents the DocType we are processing write out the printer found
                    bRtnPrinterFound = True
                    sDocumentName = FenbenexRow.Item("DocumentName").ToString.ToUpper.Trim
                    sPrinter = FenbenexRow.Item("Printer").ToString.Trim
                    If bPaperSizeColumnExists Then
                        sPaperSize = FenbenexRow.Item("PaperSize").ToString.Trim
                    Else
                        sPaperSize = ""
                    End If
                    colDocumentPrinters.add(sDocType, sDocumentName, sPrinter, sPaperSize)
                End If
            Next
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns the StringValue of the user's wsDeviceSettings row for the DocType as the printer
    ''' name; when several rows match, ReturnSingleRow decides which one is used. A blank value or a
    ''' missing row is an error, so the caller gets either a name or -1. AddWithValue lets the
    ''' provider infer the parameter types, unlike the Char parameters used elsewhere in this class.
    ''' </summary>
    Public Function GetLabelPrinter(oSQLProcesser As cSqlProcessor, sUserName As String, sDocType As String, ByRef sRtnLabelPrinterName As String, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSQL As String = "Select * from wsDeviceSettings where FenbeNexUser = @FenbeNexUser and docType = @DocType"

            Using Cmd As New SqlClient.SqlCommand(sSQL)
                Cmd.Parameters.AddWithValue("@FenbeNexUser", sUserName)
                Cmd.Parameters.AddWithValue("@DocType", sDocType.Trim.ToUpper)
                Dim FenbenexRow As DataRow = Nothing
                Dim bRecordFound As Boolean = False
                If oSQLProcesser.ReturnSingleRow(Cmd, False, FenbenexRow, bRecordFound, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "GetLabelPrinter:" & sRtnErrMsg
                    Return -1
                End If
                If bRecordFound Then
                    sRtnLabelPrinterName = FenbenexRow("StringValue").ToString.Trim
                    ' Any casing of print to screen is normalised to the upper-case literal that
                    ' callers compare against.
                    If sRtnLabelPrinterName.Trim.ToUpper = "PRINT TO SCREEN" Then
                        sRtnLabelPrinterName = "PRINT TO SCREEN"
                    End If
                    If sRtnLabelPrinterName.Trim = "" Then
                        sRtnErrMsg = "GetLabelPrinter: No printer defined for DocType :" & sDocType.Trim.ToUpper
                        Return -1
                    End If
                Else
                    sRtnErrMsg = "GetLabelPrinter: No printer defined for DocType :" & sDocType.Trim.ToUpper
                    Return -1
                End If

            End Using
        Catch ex As Exception
            sRtnErrMsg = "GetLabelPrinter:" & ex.Message
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Probes each installed printer by assigning its name to a single PrinterSettings object and
    ''' asking IsDefaultPrinter; the first hit is returned at once. With no default printer, or no
    ''' printers at all, the name is empty and the status is still 0; only an exception gives -1.
    ''' </summary>
    Public Function GetDefaultPrinter(ByRef sRtnDefaultPrinterName As String, ByRef sRtnErrMsg As String) As Integer
        Dim p As New System.Drawing.Printing.PrinterSettings()
        Dim sDefaultPrinter As String = ""
        Dim sPrinter As String = ""
        Dim bPrinterFound As Boolean = False
        Try
            For Each sPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                p.PrinterName = sPrinter
                If p.IsDefaultPrinter Then
                    bPrinterFound = True
                    sDefaultPrinter = p.PrinterName & ""
                    sRtnDefaultPrinterName = sDefaultPrinter
                    Return 0
                End If
            Next ' sPrinter
            If Not bPrinterFound Then
                sRtnDefaultPrinterName = ""
                Return 0
            End If
        Catch ex As Exception
            sRtnErrMsg = "Error trying to determine the default printer:" & ex.Message
            sRtnDefaultPrinterName = ""
            Return -1
        Finally
            p = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sets the debug flag used throughout this class from cDebug.DebugPrinting. It runs only from
    ''' the constructor, so a change takes effect only for a new Printers instance.
    ''' </summary>
    Private Sub CheckIfDebugTurnedOn()
        Dim oDebug As New cDebug
        c_bDebugMode = oDebug.DebugPrinting.Value
    End Sub

    ''' <summary>
    ''' Overload for callers with no customer or item; both are passed as empty strings to the
    ''' default-document lookup.
    ''' </summary>
    Public Function BuildDocumentPrinterCollection(oDataConnection As ConnectionInfo, sPassedInDocType As String, ByRef colDocumentPrinters As DataStructures.DocumentPrinters, ByRef sRtnErrMsg As String) As Integer
        Return BuildDocumentPrinterCollection(oDataConnection, sPassedInDocType, "", "", colDocumentPrinters, sRtnErrMsg)
    End Function
    ''' <summary>
    ''' Fills colDocumentPrinters for a DocType. When a choice is needed and the app is not a
    ''' browser app, it also prompts for missing printers and saves the results. In browser mode the
    ''' collection comes back as refreshed, so documents may still have blank printer names. A
    ''' refresh failure is shown in a message box before -1 is returned; failures in the later steps
    ''' only set sRtnErrMsg.
    ''' </summary>
    Public Function BuildDocumentPrinterCollection(oDataConnection As ConnectionInfo, sPassedInDocType As String, sPassedInCustomerNo As String, sPassedInItemNo As String, ByRef colDocumentPrinters As DataStructures.DocumentPrinters, ByRef sRtnErrMsg As String) As Integer
        Dim bNeedsToPickPrinter As Boolean = False
        Dim bPrinterFound As Boolean = False
        ' The DocType is upper-cased once here, so every query and collection entry below uses the
        ' upper-case form.
        sPassedInDocType = sPassedInDocType.Trim.ToUpper
        If RefreshPrinterListFromDeviceSettings(oDataConnection, sPassedInDocType, colDocumentPrinters, bNeedsToPickPrinter, bPrinterFound, sRtnErrMsg) <> 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Failed after RefreshPrinterListFromDeviceSettings:" + sRtnErrMsg, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return -1
        Else
            If c_bDebugMode Then
                DevExpress.XtraEditors.XtraMessageBox.Show("After RefreshPrinterListFromDeviceSettings:p_bRtnNeedsToPickPrinter =" + bNeedsToPickPrinter.ToString + vbCrLf + "IsBrowserApp=" + IsBrowserApp.ToString, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        If bNeedsToPickPrinter AndAlso Not Me.IsBrowserApp Then
            If AllowUserPrinterChoice(sPassedInDocType, sPassedInCustomerNo, sPassedInItemNo, oDataConnection, colDocumentPrinters, sRtnErrMsg) <> 0 Then
                Return -1
            End If

            If InsertNewPrinterInfoIntoWsDeviceSettings(oDataConnection, sPassedInDocType, colDocumentPrinters, sRtnErrMsg) <> 0 Then
                Return -1
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Builds colDocumentPrinters for a DocType from the documents defined for it in wsDocuments
    ''' and the user's saved rows in wsDeviceSettings. Saved rows supply the printer and paper size;
    ''' documents without a saved row are added with blank values; any saved printer not installed
    ''' here is blanked. bRtnPrinterFound tells whether the user had saved rows, and
    ''' bRtnNeedsToPickPrinter tells the caller to run the choice step.
    ''' </summary>
    Private Function RefreshPrinterListFromDeviceSettings(DataConnection As ConnectionInfo, sPassedInDocType As String, ByRef colDocumentPrinters As DataStructures.DocumentPrinters, ByRef bRtnNeedsToPickPrinter As Boolean, ByRef bRtnPrinterFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        Try
            bRtnNeedsToPickPrinter = False

            Dim oTrxCommon As New TrxCommon
            Dim dtAllDocs As New DataTable
            Dim sSQL As String = "select AccessType, DocumentName,fullpath from wsdocuments where doctype = @DocType"


            Using cmdW As New SqlClient.SqlCommand(sSQL)
                With cmdW.Parameters
                    .Add("@Doctype", SqlDbType.Char).Value = sPassedInDocType
                End With

                Dim bOnFile As Boolean = False
                If DataConnection.SqlProcessor.ReturnValues(cmdW, False, dtAllDocs, bOnFile, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "RefreshPrinterListFromXml:" & sRtnErrMsg
                    Return -1
                End If

                ' A DocType with no documents returns success with nothing to pick and the
                ' collection untouched.
                If Not bOnFile Then
                    bRtnPrinterFound = False
                    Return 0
                End If

            End Using

            ' Nothing after this point sets the flag back to False, so any DocType with documents
            ' goes through AllowUserPrinterChoice, which prompts only for enabled documents still
            ' lacking a printer.
            bRtnNeedsToPickPrinter = True

            Dim dtPrinters As DataTable = Nothing
            ' Read the Device settings table and put all rows for the passed in DocType into dtRtnPrinterDefs
            If Read(DataConnection, DataConnection.UserName, sPassedInDocType, bInTransaction:=False, dtRtnPrinterDefs:=dtPrinters, sRtnErrMsg:=sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "RefreshPrinterListFromXml:" & sRtnErrMsg
                Return -1
            End If


            Dim sDocName As String = ""

            'if there are rows in the dt, add them to the document printer collection
            If dtPrinters.Rows.Count > 0 Then
                Dim sPrinterName As String = ""
                Dim sPaperSize As String = ""
                ' Saved rows start a fresh collection, replacing whatever the caller passed in.
                ' Name is upper-cased so it matches the DocumentName comparison below.
                colDocumentPrinters = New DataStructures.DocumentPrinters
                For Each row As DataRow In dtPrinters.Rows
                    bRtnPrinterFound = True
                    sDocName = row("Name").ToString.ToUpper.Trim
                    sPrinterName = row("StringValue").ToString.Trim
                    sPaperSize = row("PaperSize").ToString.Trim
                    colDocumentPrinters.add(sPassedInDocType, sDocName, sPrinterName, sPaperSize)
                Next

                ' Each wsDocuments entry is then matched by upper-cased name against the
                ' collection, which sets ThisDocFoundInXML and IsCrystalReport. A FullPath ending
                ' in RPT counts as a Crystal Report: INV.RPT does, while a path of three
                ' characters or fewer never does.
                Dim sFullPath As String = ""
                Dim bDocFound As Boolean = False
                For Each row As DataRow In dtAllDocs.Rows
                    sDocName = row("DocumentName").ToString.ToUpper.Trim
                    sFullPath = row("FullPath").ToString.ToUpper.Trim
                    bDocFound = False
                    For Each oDocInThisCustomerAssigned As DataStructures.DocumentPrinter In colDocumentPrinters
                        If oDocInThisCustomerAssigned.DocumentName.ToString.Trim.ToUpper = sDocName Then
                            bDocFound = True
                            oDocInThisCustomerAssigned.ThisDocFoundInXML = True
                            If sFullPath.Length > 3 Then
                                If sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "RPT" Then
                                    oDocInThisCustomerAssigned.IsCrystalReport = True
                                Else
                                    oDocInThisCustomerAssigned.IsCrystalReport = False
                                End If
                            Else
                                oDocInThisCustomerAssigned.IsCrystalReport = False
                            End If
                        End If
                    Next

                    ' A document defined for the DocType but with no saved row is added with a
                    ' blank printer and paper size, which the checks below turn into a prompt.
                    If Not bDocFound Then
                        Dim oDocumentPrinter As DataStructures.DocumentPrinter
                        oDocumentPrinter = colDocumentPrinters.add(sPassedInDocType.Trim.ToUpper, sDocName, "", "")
                        oDocumentPrinter.ThisDocFoundInXML = False
                        If sFullPath.Length > 3 Then
                            If sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "RPT" Then
                                oDocumentPrinter.IsCrystalReport = True
                            Else
                                oDocumentPrinter.IsCrystalReport = False
                            End If
                        Else
                            oDocumentPrinter.IsCrystalReport = False
                        End If
                    End If

                Next

            Else
                ' With no saved rows, every document is added with a blank printer to the
                ' collection that was passed in.
                For Each row As DataRow In dtAllDocs.Rows
                    sDocName = row("DocumentName").ToString.ToUpper.Trim
                    colDocumentPrinters.add(sPassedInDocType.Trim.ToUpper, sDocName, "", "")
                Next
            End If

            'Validate that Printer names exist on this workstation
            Dim p_sPrinter As String = ""
            Dim bFound As Boolean = False
            ' A saved printer must be PRINT TO SCREEN or match an installed printer (trimmed,
            ' case-insensitive); otherwise it is blanked. For example, a saved printer named
            ' Office-Laser on a workstation without it becomes blank, so the user is asked again.
            ' Blank names are skipped because they already mean a choice is needed.
            For Each oDocumentPrinter As DataStructures.DocumentPrinter In colDocumentPrinters
                bFound = False
                If oDocumentPrinter.PrinterName.Trim = "" Then Continue For
                If oDocumentPrinter.PrinterName.Trim.ToUpper = "PRINT TO SCREEN" Then
                    bFound = True
                Else
                    For Each p_sPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        If oDocumentPrinter.PrinterName.Trim.ToUpper = p_sPrinter.Trim.ToUpper Then
                            bFound = True
                        End If
                    Next
                    If bFound = False Then
                        oDocumentPrinter.PrinterName = "" 'this will cause it to be treated as "Print to Choice"
                    End If
                End If
            Next

            ' Check if there is a need to prompt to pick the caller's desired printer
            For Each oDocumentPrinter As DataStructures.DocumentPrinter In colDocumentPrinters
                ' Blank and PRINT TO CHOICE both mean no printer has been chosen; the first such
                ' document is enough to set the flag.
                If oDocumentPrinter.PrinterName.Trim = "" Or oDocumentPrinter.PrinterName.Trim.ToUpper = "PRINT TO CHOICE" Then
                    bRtnNeedsToPickPrinter = True
                    Exit For
                End If
            Next

            If c_bDebugMode Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Printer Selection screen needs to be displayed = " + bRtnNeedsToPickPrinter.ToString _
                                                                      , "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If



        Catch ex As Exception
            sRtnErrMsg = "RefreshDocPrinterTable:" & ex.Message
            Return -1
        End Try

        Return 0

    End Function

#End Region

    ''' <summary>
    ''' Reads the debug setting once, so every later call on this instance uses the same value.
    ''' </summary>
    Public Sub New()
        CheckIfDebugTurnedOn()
    End Sub

End Class
