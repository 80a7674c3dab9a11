' Picks, fetches and prints the documents and labels set up for a document type, customer and
' item, and keeps local copies of document files and printer assignments. Every PrintDocuments
' overload funnels into PrintDocumentsInternal. That method prepares the shared commands through
' CreateQueries, gets the document rows from GetDefaultDocuments and hands each file to
' DoPrinting, which drives an AllPrint Report. Settings written through the properties are read on
' every print call, and c_eDestination is rewritten while printing, so its value carries over
' between documents. Other paths reprint saved carrier PDF labels and send stored Base64 ZPL
' labels to a printer or a screen preview.
Imports DevExpress.XtraEditors
Imports System.IO
Imports DevExpress.XtraBars
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.Drawing.Printing
Imports DevExpress.XtraTreeList.Columns
Imports System.Windows.Forms
Imports Fenbenex.AllPrint
Imports Fenbenex.AllPrint.Report
Imports System.Text

''' <summary>
''' Exposes the class to COM, using the three GUID constants below as its class, interface and
''' events identifiers. Changing any of them gives COM clients a different identity for the same
''' class, so registrations made with the old values no longer match.
''' </summary>
<ComClass(cDocuments.ClassId, cDocuments.InterfaceId, cDocuments.EventsId)> _
Public Class cDocuments
    Implements IDisposable

    Public Const ClassId As String = "de9330f1-1c97-4174-9f01-d6e158681918"
    Public Const InterfaceId As String = "1534069a-fba8-4758-bb16-160c8e7b96f7"
    Public Const EventsId As String = "5e50d49a-2de7-43d9-8962-eba09838b8ee"

#Region "VariableDeclarations"
    ''' <summary>
    ''' Numbered from 1, so the value 0 that Nothing produces for this enum matches no named
    ''' carrier. The short PrintDocuments overloads pass Nothing, which arrives as that unnamed 0.
    ''' </summary>
    Public Enum CarrierTypeEnum
        Ltl = 1
        FedEx = 2
        UPS = 3
        DHL = 4
        USPS = 5
    End Enum
    ''' <summary>
    ''' Copied into each Report as its PrintJobID in DoPrinting. It stays empty unless a caller sets
    ''' PrintJobID.
    ''' </summary>
    Private c_sPrintJobID As String = "" 'V4.2
    ''' <summary>
    ''' When True, PrintDocumentsInternal prints a row even if no printer is assigned to it, and
    ''' DoPrinting passes the flag on to the Report.
    ''' </summary>
    Private c_bFromBrowser As Boolean = False 'V4.2
    ''' <summary>
    ''' Selects which query set CreateQueries builds. When True, PrintDocumentsInternal gets its
    ''' rows from GetDefaultDocuments; when False, it takes the default-printer and printer-chooser
    ''' path instead.
    ''' </summary>
    Private c_bUseNewLogic As Boolean = True
    ''' <summary>
    ''' Runs every query in this class. Its SystemType (Macola, SAP or HANA) chooses between SQL
    ''' variants throughout. It starts on the company database and can be replaced through the
    ''' SqlProcessor property.
    ''' </summary>
    Private c_oSqlProcessor As cSqlProcessor = New cSqlProcessor(TrxEnums.DatabaseType.CompanyData)
    ''' <summary>
    ''' Reusable commands whose text and parameters are built by CreateQueries. They have no SQL
    ''' until GetDefaultDocuments or PrintDocumentsInternal has run on this instance, and their
    ''' parameter values are overwritten on each use.
    ''' </summary>
    Private c_oCmdLabelRead As New SqlClient.SqlCommand
    Private c_oCmdLabelCustomerRead As New SqlClient.SqlCommand
    Private c_oCmdLabelCustomerTypeRead As New SqlClient.SqlCommand
    Private c_oCmdCartonRead As New SqlClient.SqlCommand
    Private c_oCmdLabelItemRead As New SqlClient.SqlCommand
    Private c_oCmdLabelItemCatRead As New SqlClient.SqlCommand
    Private c_oCmdGetCustType As New SqlClient.SqlCommand
    Private c_oCmdGetProdCat As New SqlClient.SqlCommand
    Private c_oCmdGetDocuments As New SqlClient.SqlCommand
    Private c_oCmdCheckForNewCol As New SqlClient.SqlCommand
    ''' <summary>
    ''' Output target handed to each Report. Screen is only the starting value:
    ''' PrintDocumentsInternal, ReprintShippingLabel and DoPrinting all overwrite it, and the last
    ''' value set stays in force for later documents and calls on the same instance.
    ''' </summary>
    Private c_eDestination As DestinationEnum = DestinationEnum.crDTScreen
    Private c_sPrinterName As String = ""
    Private c_sPaperSize As String = ""
    Private c_sScreenTitle As String = ""
    ''' <summary>
    ''' Filled from DefaultPrinterName only when c_bUseNewLogic is False. DoPrinting copies it into
    ''' c_sPrinterName when no printer name was passed in.
    ''' </summary>
    Private c_sDefaultPrinter As String = ""
    Private c_eCurrentVersion As TrxEnums.MacolaVersion = TrxEnums.MacolaVersion.VersionES
    Private c_sCurrentServer As String = ""
    Private c_sCurrentDataBase As String = ""
    Private c_sCurrentUser As String = ""
    Private c_sCurrentPassword As String = ""
    ''' <summary>
    ''' Legacy mode prints every document row whatever its assigned printer. It also keeps the
    ''' caller's Destination instead of deriving the destination from the printer name.
    ''' </summary>
    Private c_bLegacyApp As Boolean = False
    ''' <summary>
    ''' Folder of the last screen output. DoPrinting sets it from the Report after each successful
    ''' print. For repository ZPL labels it is created once as a GUID subfolder of the temp path and
    ''' reused while it is non-empty.
    ''' </summary>
    Private c_sPrintToScreenOutputPath As String = ""
    Private disposedValue As Boolean = False        ' To detect redundant calls

#End Region

#Region "Properties"
    Public Property PrintJobID As String
        Get
            Return c_sPrintJobID
        End Get
        Set(ByVal sNewValue As String)
            c_sPrintJobID = sNewValue
        End Set
    End Property
    Public Property FromBrowser As Boolean
        Get
            Return c_bFromBrowser
        End Get
        Set(ByVal bNewValue As Boolean)
            c_bFromBrowser = bNewValue
        End Set
    End Property
    ''' <summary>
    ''' Write-only switch into legacy mode; see c_bLegacyApp for how it changes row selection and
    ''' destination in PrintDocumentsInternal.
    ''' </summary>
    Public WriteOnly Property LegacyApp As Boolean
        Set(value As Boolean)
            c_bLegacyApp = value
        End Set
    End Property
    ''' <summary>
    ''' Lets code in the same assembly swap the processor. CreateQueries reads SystemType each time
    ''' it runs, so the switch takes effect on the next print or lookup.
    ''' </summary>
    Friend WriteOnly Property SqlProcessor As cSqlProcessor
        Set(ByVal oNewValue As cSqlProcessor)
            c_oSqlProcessor = oNewValue
        End Set
    End Property
    Friend WriteOnly Property CurrentVersion As TrxEnums.MacolaVersion
        Set(ByVal eNewValue As TrxEnums.MacolaVersion)
            c_eCurrentVersion = eNewValue
        End Set
    End Property
    ''' <summary>
    ''' This value and the database, user and password values are copied into each Report's
    ''' ConnectionValues in DoPrinting. All four start empty.
    ''' </summary>
    Friend WriteOnly Property CurrentServer As String
        Set(ByVal eNewValue As String)
            c_sCurrentServer = eNewValue
        End Set
    End Property
    Friend WriteOnly Property CurrentDataBase As String
        Set(ByVal eNewValue As String)
            c_sCurrentDataBase = eNewValue
        End Set
    End Property
    Friend WriteOnly Property CurrentUser As String
        Set(ByVal sNewValue As String)
            c_sCurrentUser = sNewValue
        End Set
    End Property
    Friend WriteOnly Property CurrentPassword As String
        Set(ByVal sNewValue As String)
            c_sCurrentPassword = sNewValue
        End Set
    End Property
    ''' <summary>
    ''' Fallback printer for documents with no entry in the printer collection, and the printer used
    ''' in legacy mode. When c_bDebugMode is True, the setter shows the value in a modal message
    ''' box.
    ''' </summary>
    Public WriteOnly Property PrinterName As String
        Set(ByVal sNewValue As String)
            c_sPrinterName = sNewValue
            If c_bDebugMode Then
                MsgBox("Passed in printer name = " & c_sPrinterName, MsgBoxStyle.Information)
            End If
        End Set
    End Property
    ''' <summary>
    ''' A non-blank value here overrides each document printer's own paper size in
    ''' PrintDocumentsInternal. Debug mode echoes it in a message box.
    ''' </summary>
    Public WriteOnly Property PaperSize As String
        Set(ByVal sNewValue As String)
            c_sPaperSize = sNewValue
            If c_bDebugMode Then
                MsgBox("Passed in Paper Size = " & c_sPaperSize, MsgBoxStyle.Information)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept as set only in legacy mode. Otherwise PrintDocumentsInternal replaces it for each
    ''' document, based on the printer name.
    ''' </summary>
    Public WriteOnly Property Destination As DestinationEnum
        Set(ByVal eNewValue As DestinationEnum)
            c_eDestination = eNewValue
        End Set
    End Property
    ''' <summary>
    ''' Passed to Report.ScreenTitle for every document in DoPrinting.
    ''' </summary>
    Public WriteOnly Property ScreenTitle As String
        Set(ByVal sNewValue As String)
            c_sScreenTitle = sNewValue
        End Set
    End Property

    ''' <summary>
    ''' Lets callers find the files produced by the last screen print or repository label run.
    ''' </summary>
    Public ReadOnly Property PrintToScreenOutputPath As String
        Get
            Return c_sPrintToScreenOutputPath
        End Get
    End Property

    ''' <summary>
    ''' When True, neither DoPrinting nor PrintDocumentFromRepository opens the preview window after
    ''' producing screen output.
    ''' </summary>
    Public Property HidePrintPreview As Boolean = False
    ''' <summary>
    ''' Passed to frmPrintPreview as DisplaySettings. The constructor fills it with a new settings
    ''' object.
    ''' </summary>
    Public Property PrintPreviewSettings As PrintPreviewDisplaySettngs
    ''' <summary>
    ''' Copied into each Report as ApplicationName in DoPrinting.
    ''' </summary>
    Public Property ApplicationName As String = ""
#End Region

#Region "PublicFunctions"
    ''' <summary>
    ''' Builds the text and parameter lists of all shared commands but sets no values; callers bind
    ''' values just before executing. GetDefaultDocuments and PrintDocumentsInternal call it first,
    ''' so changes to the processor's SystemType take effect on their next call. The new-logic
    ''' branch puts all override rules into one combined query. The other branch builds separate
    ''' customer, customer-type, item and category reads that union rows stored under 'all' with the
    ''' specific rows.
    ''' </summary>
    Private Sub CreateQueries()
        Dim sCmdTxt As String = ""
        Try
            If c_bUseNewLogic Then
                ' Returns one row for each rule table that has an excludeDefaults column.
                ' GetDefaultDocuments treats exactly two rows as both tables having it.
                sCmdTxt = "select null from syscolumns where name = 'excludeDefaults' and id = object_id ('[dbo].wsDocumentCustomer')"
                sCmdTxt = sCmdTxt & "union all "
                sCmdTxt = sCmdTxt & "select null from syscolumns where name = 'excludeDefaults' and id = object_id ('[dbo].wsDocumentitem')"
                c_oCmdCheckForNewCol.CommandText = sCmdTxt

                ' First half of the document query: enabled documents of the type whose AccessType
                ' is 'P' or null, minus any named in a matching customer, customer-type, item or
                ' product-category rule. Example: type INV has A and B as 'P' and C as 'V', and a
                ' customer rule names B and C. The first half yields A and the second half yields
                ' C, so B is dropped and C is added.
                sCmdTxt = "select DOCS.DocNumber, DOCS.PromptFor,'' as RecType,'' as Carrier, DOCS.DocumentName, DOCS.Orientation, 0 as seqNo,  "
                sCmdTxt = sCmdTxt & "DOCS.CalcCarton, DOCS.Collated, "
                sCmdTxt = sCmdTxt & "DOCS.Enabled, DOCS.FullPath, DOCS.AccessType "
                sCmdTxt = sCmdTxt & "from wsDocuments DOCS "
                sCmdTxt = sCmdTxt & "where DOCS.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and DOCS.Enabled = 1 "
                ' c_oSqlProcessor.ISNULL supplies the function name placed before the argument
                ' list, so a null AccessType compares as 'P'.
                sCmdTxt = sCmdTxt & "and " + c_oSqlProcessor.ISNULL + "(DOCS.AccessType,'P') = 'P' "
                'Prompt and print by default then access type 'P' or blank
                sCmdTxt = sCmdTxt & "and DOCS.DocumentName not in "
                sCmdTxt = sCmdTxt & "("
                sCmdTxt = sCmdTxt & "select DocumentName from wsDocumentCustomer DOCCUS "
                sCmdTxt = sCmdTxt & "where DOCCUS.DocType = @DocType "
                ' TableType 0 rows hold a customer number and are compared after trimming leading
                ' spaces. TableType 1 rows hold a customer type code and are compared as stored.
                sCmdTxt = sCmdTxt & "and (ltrim(DOCCUS.Customer) = @CusNumber "
                sCmdTxt = sCmdTxt & "and DOCCUS.TableType = 0) "
                sCmdTxt = sCmdTxt & "or (DOCCUS.Customer = @CusType "
                sCmdTxt = sCmdTxt & "and DOCCUS.TableType = 1) "
                sCmdTxt = sCmdTxt & "union "
                'Need to combine customer and Item records in order to exclude documents defined by item that are to be 
                'excluded by customer.  However, if the access type is "PV" then I want to make sure that we include
                'the documents that are defined by customer/customer type, but we still want to exclude those documents
                'that are defined in the customer table as do not print by default if they are also defined in the Item
                'table.
                'We also cannot exclude all documents that are defined in the Customer table as do not print by default
                'because, if we did, and we have a "PV" documents that has a do not print by default flag then that
                'document would not be used for items that are defined in the excluded table, even if not excluded at the
                'item level.
                sCmdTxt = sCmdTxt & "select DocumentName from wsDocumentItem DOCITEM "
                sCmdTxt = sCmdTxt & "where DOCITEM.DocType = @DocType "
                ' In wsDocumentItem, TableType 0 rows hold an item number and TableType 1 rows
                ' hold a product category; both are compared through the ItemNo column.
                sCmdTxt = sCmdTxt & "and (DOCITEM.ItemNo = @ItemNo "
                sCmdTxt = sCmdTxt & "and DOCITEM.TableType = 0) "
                sCmdTxt = sCmdTxt & "or (DOCITEM.ItemNo = @ProdCat "
                sCmdTxt = sCmdTxt & "and DOCITEM.TableType = 1)"
                sCmdTxt = sCmdTxt & ")"
                sCmdTxt = sCmdTxt & "union "
                'Return all do not print by default documents that are to be overridden by customer or item
                sCmdTxt = sCmdTxt & "select DOCS.DocNumber, DOCS.PromptFor,'' as RecType,'' as Carrier, DOCS.DocumentName, DOCS.Orientation, 0 as seqNo,  "
                sCmdTxt = sCmdTxt & "DOCS.CalcCarton, DOCS.Collated, "
                sCmdTxt = sCmdTxt & "DOCS.Enabled, DOCS.FullPath, DOCS.AccessType "
                sCmdTxt = sCmdTxt & "from wsDocuments DOCS "
                sCmdTxt = sCmdTxt & "where DOCS.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and DOCS.Enabled = 1 "
                sCmdTxt = sCmdTxt & "and DOCS.AccessType = 'V' "
                sCmdTxt = sCmdTxt & "and DOCS.DocumentName in "
                sCmdTxt = sCmdTxt & "("
                sCmdTxt = sCmdTxt & "select DocumentName from wsDocumentCustomer DOCCUS "
                sCmdTxt = sCmdTxt & "where DOCCUS.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and (ltrim(DOCCUS.Customer) = @CusNumber "
                sCmdTxt = sCmdTxt & "and DOCCUS.TableType = 0) "
                sCmdTxt = sCmdTxt & "or (DOCCUS.Customer = @CusType "
                sCmdTxt = sCmdTxt & "and DOCCUS.TableType = 1)"
                sCmdTxt = sCmdTxt & "union "
                sCmdTxt = sCmdTxt & "select DocumentName from wsDocumentItem DOCITEM "
                sCmdTxt = sCmdTxt & "where DOCITEM.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and (DOCITEM.ItemNo = @ItemNo "
                sCmdTxt = sCmdTxt & "and DOCITEM.TableType = 0) "
                sCmdTxt = sCmdTxt & "or (DOCITEM.ItemNo = @ProdCat "
                sCmdTxt = sCmdTxt & "and DOCITEM.TableType = 1)"
                sCmdTxt = sCmdTxt & ")"
                c_oCmdGetDocuments.CommandText = sCmdTxt
                ' Five Char parameters shared by both halves. Each name is bound once and used
                ' everywhere it appears, and GetDefaultDocuments sets all five before each run.
                With c_oCmdGetDocuments.Parameters
                    .Clear()
                    .Add("@DocType", SqlDbType.Char, 30)
                    .Add("@CusNumber", SqlDbType.Char, 20)
                    .Add("@CusType", SqlDbType.Char, 20)
                    .Add("@ItemNo", SqlDbType.Char, 20)
                    .Add("@ProdCat", SqlDbType.Char, 20)
                End With

                ' Macola reads the customer type from arcusfil_sql. Other systems read GroupCode
                ' from OCRD for rows with CardType 'C', aliased as cus_type_cd so callers read one
                ' column name.
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                    sCmdTxt = "select cus_type_cd from arcusfil_sql where ltrim(cus_no) = @customer"
                Else
                    sCmdTxt = "select ""GroupCode"" as ""cus_type_cd"" from OCRD where ""CardType"" = 'C' and ltrim(""CardCode"") = @customer"
                End If
                c_oCmdGetCustType.CommandText = sCmdTxt
                With c_oCmdGetCustType.Parameters
                    .Clear()
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                        .Add("@customer", SqlDbType.Char, 20)
                    Else
                        .Add("@customer", SqlDbType.NVarChar, 15)
                    End If
                End With
                ' Only the Macola query returns cube_qty_per. That is why GetProdCategoryCustType
                ' and CheckForPromptRequirement read that column only when SystemType is Macola.
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                    sCmdTxt = "select prod_cat,cube_qty_per from imitmidx_sql where item_no = @Item_No"
                Else
                    sCmdTxt = "select ""ItmsGrpCod"" as ""prod_cat"" from OITM where ""ItemCode""  = @Item_No"
                End If
                c_oCmdGetProdCat.CommandText = sCmdTxt
                With c_oCmdGetProdCat.Parameters
                    .Clear()
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                        .Add("@Item_No", SqlDbType.Char, 30)
                    Else
                        .Add("@Item_No", SqlDbType.NVarChar, 50)
                    End If
                End With

                'Read for Default documents
                sCmdTxt = "select '' as carrier, D.DocumentName, D.Orientation, D.CalcCarton, D.Enabled,D.PromptFor, D.DocNumber, D.fullPath, D.AccessType from wsDocuments D "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType "
                c_oCmdLabelRead.CommandText = sCmdTxt
                With c_oCmdLabelRead.Parameters
                    .Clear()
                    .Add("@DocType", SqlDbType.Char, 30)
                End With
                'Read for customer 
                sCmdTxt = "select D.AccessType,  D.DocNumber, D.PromptFor, c.customer as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath, c.*  from wsDocumentCustomer c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and ltrim(upper(c.customer)) = @customer and c.Tabletype = 0 "
                sCmdTxt = sCmdTxt & "order by c.seqNo"
                c_oCmdLabelCustomerRead.CommandText = sCmdTxt
                With c_oCmdLabelCustomerRead.Parameters
                    .Clear()
                    .Add("@customer", SqlDbType.Char, 20)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With
                'Read for customer type
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.customer as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath, c.*  from wsDocumentCustomer c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 1 and c.customer  = @Cus_type_cd "
                sCmdTxt = sCmdTxt & "order by c.seqNo "
                c_oCmdLabelCustomerTypeRead.CommandText = sCmdTxt
                With c_oCmdLabelCustomerTypeRead.Parameters
                    .Clear()
                    .Add("@Cus_type_cd", SqlDbType.Char, 8)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With

                'Read for Item
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.ItemNo as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath, c.*  from wsDocumentItem c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 0 "
                sCmdTxt = sCmdTxt & "and upper(c.ItemNo) = @Item_No "
                sCmdTxt = sCmdTxt & "order by c.seqNo"
                c_oCmdLabelItemRead.CommandText = sCmdTxt
                With c_oCmdLabelItemRead.Parameters
                    .Clear()
                    .Add("@Item_No", SqlDbType.Char, 30)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With

                'Read for Item Cat
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.ItemNo as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath, c.*  from wsDocumentItem c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 1 and c.ItemNo = @prod_cat "
                c_oCmdLabelItemCatRead.CommandText = sCmdTxt
                With c_oCmdLabelItemCatRead.Parameters
                    .Clear()
                    .Add("@prod_cat", SqlDbType.Char, 3)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With

                'Read for Carton 
                sCmdTxt = "select carton_ucc128 from wspikpak where shipment = @shipment and carton = @carton "
                c_oCmdCartonRead.CommandText = sCmdTxt
                With c_oCmdCartonRead.Parameters
                    .Clear()
                    .Add("@shipment", SqlDbType.Char, 30)
                    .Add("@carton", SqlDbType.Char, 30)
                End With
            Else
                ' Old-logic query set. Each rule read unions rows stored under the literal 'all'
                ' with the specific customer, type, item or category rows, so defaults and
                ' specifics come back together in seqNo order.
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                    ' Unlike the new-logic version, this compares cus_no as stored, without ltrim.
                    sCmdTxt = "select cus_type_cd from arcusfil_sql where cus_no = @customer"
                Else
                    sCmdTxt = "select ""GroupCode"" as ""cus_type_cd"" from OCRD where ""CardType"" = 'C' and ltrim(""CardCode"") = @customer"
                End If
                c_oCmdGetCustType.CommandText = sCmdTxt
                With c_oCmdGetCustType.Parameters
                    .Clear()
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                        .Add("@customer", SqlDbType.Char, 20)
                    Else
                        .Add("@customer", SqlDbType.NVarChar, 15)
                    End If
                End With
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                    sCmdTxt = "select prod_cat,cube_qty_per from imitmidx_sql where item_no = @Item_No"
                Else
                    sCmdTxt = "select ""ItmsGrpCod"" as ""prod_cat"" from OITM where ""ItemCode""  = @Item_No"
                End If
                c_oCmdGetProdCat.CommandText = sCmdTxt
                With c_oCmdGetProdCat.Parameters
                    .Clear()
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                        .Add("@Item_No", SqlDbType.Char, 30)
                    Else
                        .Add("@Item_No", SqlDbType.NVarChar, 50)
                    End If
                End With

                'Read for Label 
                sCmdTxt = "select '' as carrier, D.DocumentName, D.Orientation, D.CalcCarton, D.Enabled,D.PromptFor, D.DocNumber, D.fullPath, D.AccessType from wsDocuments D "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType "
                c_oCmdLabelRead.CommandText = sCmdTxt
                With c_oCmdLabelRead.Parameters
                    .Clear()
                    .Add("@DocType", SqlDbType.Char, 30)
                End With
                'Read for customer (the default records)
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.customer as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentCustomer c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and c.customer = 'all' and c.Tabletype = 0 "
                sCmdTxt = sCmdTxt & "union "
                'Read for customer (the customer specific records)
                sCmdTxt = sCmdTxt & "select D.AccessType, D.DocNumber, D.PromptFor, c.customer as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentCustomer c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType "
                sCmdTxt = sCmdTxt & "and c.customer = @customer and c.Tabletype = 0 "
                sCmdTxt = sCmdTxt & "order by c.seqNo"
                c_oCmdLabelCustomerRead.CommandText = sCmdTxt
                With c_oCmdLabelCustomerRead.Parameters
                    .Clear()
                    .Add("@customer", SqlDbType.Char, 20)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With
                'Read for customer type
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.customer as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentCustomer c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 1 and c.customer  = @Cus_type_cd "
                sCmdTxt = sCmdTxt & "union "
                sCmdTxt = sCmdTxt & "select D.AccessType, D.DocNumber, D.PromptFor, c.customer as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentCustomer c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 1 "
                sCmdTxt = sCmdTxt & "and c.customer = 'ALL' "
                sCmdTxt = sCmdTxt & "order by c.seqNo "
                c_oCmdLabelCustomerTypeRead.CommandText = sCmdTxt
                With c_oCmdLabelCustomerTypeRead.Parameters
                    .Clear()
                    .Add("@Cus_type_cd", SqlDbType.Char, 8)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With

                'Read for Item (the default records)
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.ItemNo as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentItem c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 0 "
                sCmdTxt = sCmdTxt & "and c.ItemNo = 'all' "
                sCmdTxt = sCmdTxt & "union "
                'Read for Item (the item specific records)
                sCmdTxt = sCmdTxt & "select D.AccessType, D.DocNumber, D.PromptFor, c.ItemNo as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentItem c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 0 "
                sCmdTxt = sCmdTxt & "and c.ItemNo = @Item_No "
                sCmdTxt = sCmdTxt & "order by c.seqNo"
                c_oCmdLabelItemRead.CommandText = sCmdTxt
                With c_oCmdLabelItemRead.Parameters
                    .Clear()
                    .Add("@Item_No", SqlDbType.Char, 30)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With

                'Read for Item Cat
                sCmdTxt = "select D.AccessType, D.DocNumber, D.PromptFor, c.ItemNo as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentItem c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 1 and c.ItemNo = @prod_cat "
                sCmdTxt = sCmdTxt & "union "
                sCmdTxt = sCmdTxt & "select D.AccessType, D.DocNumber, D.PromptFor, c.ItemNo as RecType, c.Carrier, c.DocumentName, D.Orientation, c.seqNo, d.CalcCarton,D.Enabled, D.fullPath  from wsDocumentItem c "
                sCmdTxt = sCmdTxt & "inner join wsDocuments D on D.DocumentName = c.DocumentName and D.DocType = c.DocType "
                sCmdTxt = sCmdTxt & "where D.DocType = @DocType and c.Tabletype = 1 "
                sCmdTxt = sCmdTxt & "and c.ItemNo = 'ALL' "
                sCmdTxt = sCmdTxt & "order by c.seqNo "
                c_oCmdLabelItemCatRead.CommandText = sCmdTxt
                With c_oCmdLabelItemCatRead.Parameters
                    .Clear()
                    .Add("@prod_cat", SqlDbType.Char, 3)
                    .Add("@DocType", SqlDbType.Char, 30)
                End With

                'Read for Carton 
                sCmdTxt = "select carton_ucc128 from wspikpak where shipment = @shipment and carton = @carton "
                c_oCmdCartonRead.CommandText = sCmdTxt
                With c_oCmdCartonRead.Parameters
                    .Clear()
                    .Add("@shipment", SqlDbType.Char, 30)
                    .Add("@carton", SqlDbType.Char, 30)
                End With
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the CrystalVersion and CrystalToken settings from wssettings_sql through the ByRef
    ''' arguments. Both start at built-in defaults. Each is replaced only by a matching row whose
    ''' stringvalue is non-null and non-blank, with setting names compared in upper case after
    ''' trimming. A failed query or an exception leaves the defaults in place.
    ''' </summary>
    Private Function GetCrystalVersionToUse( _
                                    ByRef sRtnCrystalVersion As String, _
                                    ByRef sRtnCrystalToken As String) As Integer
        Dim sCmdText As String = "select settingname, stringvalue from wssettings_sql where settingname in ('CrystalVersion', 'CrystalToken')"
        Dim dtSettings As System.Data.DataTable = Nothing
        Dim bRecFound As Boolean = False
        Dim sErrMsg As String = ""
        Dim drSettingsRow As System.Data.DataRow = Nothing
        sRtnCrystalVersion = "13.0.2000.0"
        sRtnCrystalToken = "692fbea5521e1304"
        Try
            Using cmdCrystalVersion As New System.Data.SqlClient.SqlCommand(sCmdText)

                If c_oSqlProcessor.ReturnValues(cmdCrystalVersion, False, dtSettings, bRecFound, sErrMsg) = 0 Then
                    If bRecFound Then
                        For Each drSettingsRow In dtSettings.Rows()
                            Select Case drSettingsRow("settingname").ToString.Trim.ToUpper
                                Case "CrystalVersion".ToUpper
                                    If IsDBNull(drSettingsRow("stringvalue")) Then
                                        sRtnCrystalVersion = "13.0.2000.0"
                                    Else
                                        If drSettingsRow("stringvalue").ToString.Trim = "" Then
                                            sRtnCrystalVersion = "13.0.2000.0"
                                        Else
                                            sRtnCrystalVersion = drSettingsRow("stringvalue").ToString
                                        End If
                                    End If
                                Case "CrystalToken".ToUpper
                                    If IsDBNull(drSettingsRow("stringvalue")) Then
                                        sRtnCrystalToken = "692fbea5521e1304"
                                    Else
                                        If drSettingsRow("stringvalue").ToString.Trim = "" Then
                                            sRtnCrystalToken = "692fbea5521e1304"
                                        Else
                                            sRtnCrystalToken = drSettingsRow("stringvalue").ToString
                                        End If

                                    End If
                            End Select
                        Next
                    End If
                End If
            End Using
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Maps the NicelabelVersion setting to the string handed to Report.NiceLabelVerToUse. A
    ''' trimmed value of exactly 6 or 2017 is returned as is. Every other case yields 5: another
    ''' value, no row, a failed query or an exception. Example: a stored ' 2017 ' returns 2017,
    ''' while 7 returns 5.
    ''' </summary>
    Private Function GetNiceLabelVerToUse() As String
        Dim sCmdText As String = "select stringvalue from wssettings_sql where settingname = 'NicelabelVersion'"
        Dim drSettingsRow As System.Data.DataRow = Nothing
        Dim bRecFound As Boolean = False
        Dim sErrMsg As String = ""
        Try
            GetNiceLabelVerToUse = "5"
            Using cmdNicelabelVer As New System.Data.SqlClient.SqlCommand(sCmdText)

                If c_oSqlProcessor.ReturnSingleRow(cmdNicelabelVer, False, drSettingsRow, bRecFound, sErrMsg) = 0 Then
                    If bRecFound Then
                        If drSettingsRow("stringvalue").ToString.Trim = "6" Then
                            GetNiceLabelVerToUse = "6"
                            Exit Function
                        ElseIf drSettingsRow("stringvalue").ToString.Trim = "2017" Then ' FOR NICELABEL SDK V19
                            GetNiceLabelVerToUse = "2017"
                            Exit Function
                        Else
                            GetNiceLabelVerToUse = "5"
                            Exit Function
                        End If
                    Else
                        GetNiceLabelVerToUse = "5"
                        Exit Function
                    End If
                End If
            End Using
        Catch ex As Exception
            GetNiceLabelVerToUse = "5"
        End Try

    End Function
    ''' <summary>
    ''' Reprints a saved carrier label PDF for one package. It reads the optional archive settings,
    ''' finds the package's tracking number and parcel type, and locates the PDF in the reprint
    ''' folder named in wssettings_sql. It then shows or prints the PDF through a Report and moves
    ''' it to the archive folder if one is set. Every failure returns -1 with sRtnErrMsg set;
    ''' success falls through with the Integer default 0.
    ''' </summary>
    Public Function ReprintShippingLabel(ByVal iPkgNo As Integer, _
                                         ByRef colDocumentPrinters As DataStructures.DocumentPrinters, _
                                         ByRef sRtnErrMsg As String) As Integer
        Dim sLabelArchiveFolder As String = ""
        Dim drSettingsRow As System.Data.DataRow = Nothing
        Dim bRecFound As Boolean = False
        Dim sSqlCommand As String = "Select * from wssettings_sql where settingGroup = @settingGroup and SettingName = @SettingName"
        Using cmdCmd As New System.Data.SqlClient.SqlCommand(sSqlCommand)
            ' First read is PikPak/PPLabelMoveToArchive. Only an IntValue of 1 triggers the second
            ' read, which reuses the same command with new values to get the folder from ws
            ' setup/PPLabelArchiveFolder.
            cmdCmd.Parameters.AddWithValue("@settingGroup", "PikPak")
            cmdCmd.Parameters.AddWithValue("@SettingName", "PPLabelMoveToArchive")
            If c_oSqlProcessor.ReturnSingleRow(cmdCmd, _
                                                False, _
                                                drSettingsRow, _
                                                bRecFound, _
                                                sRtnErrMsg) <> 0 Then

                ' A failed settings read returns -1 with the processor's message. A missing PikPak
                ' row only means no archive folder is used.
                ReprintShippingLabel = -1
                Exit Function
            End If
            If bRecFound Then
                If drSettingsRow("IntValue").ToString.Trim = "1" Then
                    cmdCmd.Parameters("@settingGroup").Value = "ws setup"
                    cmdCmd.Parameters("@SettingName").Value = "PPLabelArchiveFolder"
                    If c_oSqlProcessor.ReturnSingleRow(cmdCmd, _
                                                        False, _
                                                        drSettingsRow, _
                                                        bRecFound, _
                                                        sRtnErrMsg) <> 0 Then
                        ReprintShippingLabel = -1
                        Exit Function
                    End If
                    If bRecFound Then
                        sLabelArchiveFolder = drSettingsRow("stringvalue").ToString.Trim
                    End If
                End If
            End If
        End Using
        Dim sNiceLabelVerToUse As String = GetNiceLabelVerToUse()
        ' All three prefixes contain an asterisk, which Directory.GetFiles treats as a wildcard,
        ' so any text may sit at that spot in the saved file name.
        Dim sUPSFilePrefix As String = "ShipRush* UPS Label for"
        Dim sFedExFilePrefix As String = "ShipRush* fedex Label for"
        Dim sUSPSFilePrefix As String = "ShipRush* USPS Label for"
        Dim sReprintFilePrefix As String = ""
        Dim sParcelType = ""
        Dim sTrackingNo As String = ""
        Dim sDocNameToUsedDoctype As String = "UPSReprint"
        bRecFound = False
        ' Joins the package to its shipment to get the tracking number and parcel type. A package
        ' with no row returns -1 with a message naming the package number.
        sSqlCommand = "select trackingno, ParcelType  from wsPKG "
        sSqlCommand = sSqlCommand & "inner join wspkgshipment on wspkgshipment.Shipment_No = wspkg.Shipment_No "
        sSqlCommand = sSqlCommand & "where PKG_No = @Pkg_no"
        Using cmdCmd As New System.Data.SqlClient.SqlCommand(sSqlCommand)
            cmdCmd.Parameters.AddWithValue("@pkg_no", iPkgNo)
            If c_oSqlProcessor.ReturnSingleRow(cmdCmd, _
                                                False, _
                                                drSettingsRow, _
                                                bRecFound, _
                                                sRtnErrMsg) <> 0 Then
                ReprintShippingLabel = -1
                Exit Function
            End If
            If Not bRecFound Then
                sRtnErrMsg = "Package record not found for package number:" & iPkgNo.ToString
                ReprintShippingLabel = -1
                Exit Function
            End If
            If Not IsDBNull(drSettingsRow("ParcelType")) Then
                sParcelType = drSettingsRow("ParcelType").ToString.Trim.ToUpper
            End If
            If Not IsDBNull(drSettingsRow("trackingno")) Then
                sTrackingNo = drSettingsRow("trackingno").ToString.Trim
            End If
            ' Parcel type maps to a doc name: USPS or P gives USPSReprint, FEDEX or F gives
            ' FedExReprint, and anything else, including blank, gives UPSReprint. That doc name
            ' then picks both the file prefix below and the printer lookup key.
            Select Case sParcelType.ToUpper.ToString
                Case "USPS", "P"
                    sDocNameToUsedDoctype = "USPSReprint"
                Case "FEDEX", "F"
                    sDocNameToUsedDoctype = "FedExReprint"
                Case Else
                    sDocNameToUsedDoctype = "UPSReprint"
            End Select
            Select Case sDocNameToUsedDoctype.Trim.ToUpper
                Case "FedExReprint".ToUpper
                    sReprintFilePrefix = sFedExFilePrefix
                Case "USPSReprint".ToUpper
                    sReprintFilePrefix = sUSPSFilePrefix
                Case Else
                    'default to UPS as this should never occur but just in case.
                    sReprintFilePrefix = sUPSFilePrefix
            End Select
        End Using

        bRecFound = False
        ' The reprint folder must be found, non-blank and an existing directory, and the tracking
        ' number must be non-blank, before any file search happens; each check that fails returns
        ' -1 with its own message.
        sSqlCommand = "SELECT stringvalue,longvalue, SettingName AS setting, IntValue  FROM wsSettings_sql WHERE SettingName = 'PPLabelReprintFolder'"
        Using cmdCmd As New System.Data.SqlClient.SqlCommand(sSqlCommand)
            If c_oSqlProcessor.ReturnSingleRow(cmdCmd, _
                                              False, _
                                              drSettingsRow, _
                                              bRecFound, _
                                              sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "Failed reading wssettings table for Reprint Folder location"
                ReprintShippingLabel = -1
                Exit Function
            End If
            If bRecFound = False Then
                sRtnErrMsg = "Failed to find reprint label folder location entry in the wssettings table.  Check your ShipRush settings under APS options."
                ReprintShippingLabel = -1
                Exit Function
            End If
            Dim sReprintFolderLoc As String = ""
            sReprintFolderLoc = drSettingsRow("StringValue").ToString.Trim
            If sReprintFolderLoc.Trim = "" Then
                sRtnErrMsg = "No entry has been made for reprint label folder location entry in the wssettings table.  Check your ShipRush settings under APS options."
                ReprintShippingLabel = -1
                Exit Function
            End If
            If Not Directory.Exists(sReprintFolderLoc) Then
                sRtnErrMsg = "The folder name entered as the Label Reprint folder on the Agility\Options\Pickpack\Shipping screen does not exist." & vbCrLf _
                             & sReprintFolderLoc.Trim & "  Check your ShipRush settings under APS options."
                ReprintShippingLabel = -1
                Exit Function

            End If
            If sTrackingNo.Trim = "" Then
                sRtnErrMsg = "The tracking number is blank, must have a valid tracking number."
                ReprintShippingLabel = -1
                Exit Function
            End If
            Dim sFileNameToSearchFor As String = ""
            ' Example: tracking number ABC123 on a FedEx package searches the reprint folder for
            ' the FedEx prefix, a space, ABC123 and .pdf, with the prefix's asterisk matching any
            ' text.
            sFileNameToSearchFor = sReprintFilePrefix & " " & sTrackingNo
            'See if there is a PDF file to reprint:
            Dim sFileElements() As String = Directory.GetFiles(sReprintFolderLoc & "\", sFileNameToSearchFor.Trim & ".pdf")
            If sFileElements.Length <= 0 Then
                sRtnErrMsg = "No reprint PDF file exists for tracking number (" & sReprintFolderLoc & "\" & sFileNameToSearchFor.Trim & ".pdf)" & vbCrLf _
                             & "If this is your first time using this feature please contact your Fenbenex consultant"
                ReprintShippingLabel = -1
                Exit Function

            End If
            ' Replaces sTrackingNo with the first match's file name without its extension, so the
            ' report name and the archive move below use the actual file name the wildcard
            ' matched.
            For Each sFileElement As String In sFileElements
                'There should only be one pdf file, therefore grab the tracking number of it:
                sTrackingNo = Path.GetFileNameWithoutExtension(sFileElement)
                Exit For
            Next
            ' The archive folder is checked before printing, so a missing archive folder fails
            ' without printing anything.
            If sLabelArchiveFolder.Trim <> "" Then
                If Not Directory.Exists(sLabelArchiveFolder) Then
                    sRtnErrMsg = "The folder name entered as the Label Archive folder on the Agility\Options\Pickpack\Shipping screen does not exist." & vbCrLf _
                                 & sLabelArchiveFolder.Trim & "  Check your ShipRush settings under APS options."
                    ReprintShippingLabel = -1
                    Exit Function

                End If
            End If
            'Ok, so we have the file name let's PRINT!!!!!!!!!!!!  The PDF itself should already be in the correct format.
            Using oReport As New Fenbenex.AllPrint.Report
                oReport.NiceLabelVerToUse = sNiceLabelVerToUse   'V4.2
                Dim oDocPrinter As DataStructures.DocumentPrinter = Nothing
                ' Printer lookup uses document type PKGPLR with the reprint doc name. With no
                ' match, the instance's PrinterName is used, and a blank name marks printing
                ' cancelled, so nothing prints and 0 is returned.
                If colDocumentPrinters.Count > 0 Then
                    oDocPrinter = colDocumentPrinters.FindPrinterObject("PKGPLR", sDocNameToUsedDoctype)
                End If
                If oDocPrinter Is Nothing Then
                    oDocPrinter = New DataStructures.DocumentPrinter("PKGPLR", sDocNameToUsedDoctype, c_sPrinterName, "")
                    If oDocPrinter.PrinterName.Trim = "" Then
                        oDocPrinter.PrintingCancelled = True
                    End If
                End If
                Dim sDocPrinterName As String = ""
                If oDocPrinter.PrintingCancelled = False And oDocPrinter.PrinterName.Trim <> "" Then

                    ' The literal PRINT TO SCREEN, in any case, sends the PDF to the screen with
                    ' no printer name; any other name prints to that printer.
                    If oDocPrinter.PrinterName.Trim.ToUpper = "PRINT TO SCREEN" Then
                        c_eDestination = DestinationEnum.crDTScreen
                        sDocPrinterName = ""
                    Else
                        c_eDestination = DestinationEnum.crDTDefault
                        sDocPrinterName = oDocPrinter.PrinterName
                    End If
                    ' ShowReport gets the reprint folder and the file name separately, and prints
                    ' the PDF as stored, without parameters.
                    oReport.ReportProperties.ReportFullName = sTrackingNo.Trim & ".pdf"
                    oReport.PrinterName = sDocPrinterName
                    If oReport.ShowReport(sReprintFolderLoc, c_oSqlProcessor.SystemType.ToString, sRtnErrMsg) <> 0 Then
                        ReprintShippingLabel = -1
                        Exit Function
                    Else
                        If sLabelArchiveFolder.Trim <> "" Then
                            Try
                                ' The move runs only after a successful ShowReport. It is skipped
                                ' when the archive already holds a file of that name, leaving the
                                ' reprint copy where it was.
                                If Not File.Exists(sLabelArchiveFolder & "\" & sTrackingNo.Trim & ".pdf") Then
                                    File.Move(sReprintFolderLoc & "\" & sTrackingNo.Trim & ".pdf", sLabelArchiveFolder.Trim & "\" & sTrackingNo.Trim & ".pdf")
                                End If

                            Catch ex As Exception
                                sRtnErrMsg = "Failed to move label (" & sTrackingNo.Trim & ".pdf) to the archive folder(" & sLabelArchiveFolder.Trim & ") :" & ex.Message
                                ReprintShippingLabel = -1
                                Exit Function
                            End Try
                        End If

                    End If
                Else
                    'Document being ignored because the user choose not to pick from the Print Preview screen
                End If
            End Using

        End Using

    End Function
    ''' <summary>
    ''' Overloads without a printer collection pass an empty DocumentPrinters, so every document
    ''' falls back to PrinterName. Overloads without an order quantity pass 0, and those without a
    ''' carrier pass Nothing. All of them hand back PrintDocumentsInternal's code: 0 on success,
    ''' non-zero with sRtnErrMsg set on failure.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                    ByVal sDocType As String, _
                                    ByVal sCustomerNo As String, _
                                    ByVal sItemNo As String, _
                                    ByVal dOrderQty As Double, _
                                    ByVal eCarrierType As Fenbenex.AllSystem.cDocuments.CarrierTypeEnum, _
                                    ByVal colRptParameters As DataStructures.DocumentParameters, _
                                    ByVal iNoOfCopies As Short, _
                                    ByRef sRtnErrMsg As String)
        Dim colDocPrinters As New DataStructures.DocumentPrinters
        Return PrintDocumentsInternal(sApplicationPath, _
                             sDocType, _
                             sCustomerNo, _
                             sItemNo, _
                             dOrderQty, _
                             eCarrierType, _
                             colRptParameters, _
                             colDocPrinters, _
                             iNoOfCopies, _
                             sRtnErrMsg)


    End Function
    ''' <summary>
    ''' Same as the first overload with an order quantity of 0. Carton-based copy counts therefore
    ''' drop to the minimum of one unless the document prompts for copies.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                    ByVal sDocType As String, _
                                    ByVal sCustomerNo As String, _
                                    ByVal sItemNo As String, _
                                    ByVal eCarrierType As Fenbenex.AllSystem.cDocuments.CarrierTypeEnum, _
                                    ByVal colRptParameters As DataStructures.DocumentParameters, _
                                    ByVal iNoOfCopies As Short, _
                                    ByRef sRtnErrMsg As String)
        Dim colDocPrinters As New DataStructures.DocumentPrinters
        Return PrintDocumentsInternal(sApplicationPath, _
                             sDocType, _
                             sCustomerNo, _
                             sItemNo, _
                             0, _
                             eCarrierType, _
                             colRptParameters, _
                             colDocPrinters, _
                             iNoOfCopies, _
                             sRtnErrMsg)


    End Function
    ''' <summary>
    ''' With customer and item blank, GetProdCategoryCustType skips both lookups, and only documents
    ''' not tied to a matching customer or item rule are chosen.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                   ByVal sDocType As String, _
                                   ByVal colRptParameters As DataStructures.DocumentParameters, _
                                   ByVal iNoOfCopies As Short, _
                                   ByRef sRtnErrMsg As String)
        Dim colDocPrinters As New DataStructures.DocumentPrinters
        Return PrintDocumentsInternal(sApplicationPath, _
                             sDocType, _
                             "", _
                             "", _
                             0, _
                             Nothing, _
                             colRptParameters, _
                             colDocPrinters, _
                             iNoOfCopies, _
                             sRtnErrMsg)

    End Function
    ''' <summary>
    ''' Customer and item are given but no quantity or carrier, so carton-based documents print one
    ''' copy unless they prompt.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                   ByVal sDocType As String, _
                                   ByVal sCustomerNo As String, _
                                   ByVal sItemNo As String, _
                                   ByVal colRptParameters As DataStructures.DocumentParameters, _
                                   ByVal iNoOfCopies As Short, _
                                   ByRef sRtnErrMsg As String)
        Dim colDocPrinters As New DataStructures.DocumentPrinters
        Return PrintDocumentsInternal(sApplicationPath, _
                             sDocType, _
                             sCustomerNo, _
                             sItemNo, _
                             0, _
                             Nothing, _
                             colRptParameters, _
                             colDocPrinters, _
                             iNoOfCopies, _
                             sRtnErrMsg)

    End Function

    ''' <summary>
    ''' Takes the caller's printer collection, letting each document name be matched to its own
    ''' printer in PrintDocumentsInternal.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                   ByVal sDocType As String, _
                                   ByVal sCustomerNo As String, _
                                   ByVal sItemNo As String, _
                                   ByVal dOrderQty As Double, _
                                   ByVal eCarrierType As Fenbenex.AllSystem.cDocuments.CarrierTypeEnum, _
                                   ByVal colRptParameters As DataStructures.DocumentParameters, _
                                   ByRef colDocumentPrinters As DataStructures.DocumentPrinters, _
                                   ByVal iNoOfCopies As Short, _
                                   ByRef sRtnErrMsg As String)

        Return PrintDocumentsInternal(sApplicationPath, _
                             sDocType, _
                             sCustomerNo, _
                             sItemNo, _
                             dOrderQty, _
                             eCarrierType, _
                             colRptParameters, _
                             colDocumentPrinters, _
                             iNoOfCopies, _
                             sRtnErrMsg)


    End Function
    ''' <summary>
    ''' Caller's printer collection with no order quantity; carton-based counts fall to one copy.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                   ByVal sDocType As String, _
                                   ByVal sCustomerNo As String, _
                                   ByVal sItemNo As String, _
                                   ByVal eCarrierType As Fenbenex.AllSystem.cDocuments.CarrierTypeEnum, _
                                   ByVal colRptParameters As DataStructures.DocumentParameters, _
                                   ByRef colDocumentPrinters As DataStructures.DocumentPrinters, _
                                   ByVal iNoOfCopies As Short, _
                                   ByRef sRtnErrMsg As String)

        Return PrintDocumentsInternal(sApplicationPath, _
                             sDocType, _
                             sCustomerNo, _
                             sItemNo, _
                             0, _
                             eCarrierType, _
                             colRptParameters, _
                             colDocumentPrinters, _
                             iNoOfCopies, _
                             sRtnErrMsg)

    End Function

    ''' <summary>
    ''' Caller's printer collection with doc type only; no customer, type, item or category
    ''' qualifiers reach the document query.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                  ByVal sDocType As String, _
                                  ByVal colRptParameters As DataStructures.DocumentParameters, _
                                  ByRef colDocumentPrinters As DataStructures.DocumentPrinters, _
                                  ByVal iNoOfCopies As Short, _
                                  ByRef sRtnErrMsg As String)
        Return PrintDocumentsInternal(sApplicationPath, _
                              sDocType, _
                              "", _
                              "", _
                              0, _
                              Nothing, _
                              colRptParameters, _
                              colDocumentPrinters, _
                              iNoOfCopies, _
                              sRtnErrMsg)
    End Function


    ''' <summary>
    ''' Caller's printer collection with customer and item but no quantity or carrier.
    ''' </summary>
    Public Function PrintDocuments(ByVal sApplicationPath As String, _
                                   ByVal sDocType As String, _
                                   ByVal sCustomerNo As String, _
                                   ByVal sItemNo As String, _
                                   ByVal colRptParameters As DataStructures.DocumentParameters, _
                                   ByRef colDocumentPrinters As DataStructures.DocumentPrinters, _
                                   ByVal iNoOfCopies As Short, _
                                   ByRef sRtnErrMsg As String)
        Return PrintDocumentsInternal(sApplicationPath, _
                                     sDocType, _
                                     sCustomerNo, _
                                     sItemNo, _
                                     0, _
                                     Nothing, _
                                     colRptParameters, _
                                     colDocumentPrinters, _
                                     iNoOfCopies, _
                                     sRtnErrMsg)
    End Function

    ''' <summary>
    ''' Writes the stored file for every wsDocuments row of the listed doc types into sLocalPath,
    ''' named after DocumentName. The extension comes from the last three characters of fullPath. A
    ''' failure on one row only overwrites sRtnErrMsg and the loop moves on, so the message reports
    ''' the last failure and the return value stays 0. Only a failed query or an outer exception
    ''' returns -1.
    ''' </summary>
    Public Function SaveDocumentsToLocal(ByVal sLocalPath As String, _
                                         ByVal colDocTypes As Collection, _
                                         ByVal bIsSAP As Boolean, _
                                         ByRef sRtnErrMsg As String) As Integer
        Dim colDocType As String
        Dim sCmdText As String = ""
        Dim drDatarow As System.Data.DataRow
        Dim dsData As New System.Data.DataSet
        Dim bRecordsFound As Boolean = False
        Dim bytDoc() As Byte
        Try
            Dim sSearchForText As String = ""
            Dim sDocTypeList = ""
            Dim sParamName As String = ""
            Dim oCmdDocTypes As New SqlClient.SqlCommand
            ' Each doc type gets its own numbered parameter, trimmed and upper-cased. Example:
            ' types 'pal' and ' cal' produce '(@DocType0, @DocType1)' bound to PAL and CAL.
            For Each colDocType In colDocTypes
                sSearchForText = colDocType.ToString
                sParamName = "@DocType" & oCmdDocTypes.Parameters.Count.ToString
                oCmdDocTypes.Parameters.AddWithValue(sParamName, sSearchForText.Trim.ToUpper)
                If sDocTypeList.Trim = "" Then
                    sDocTypeList = "(" + sParamName
                Else
                    sDocTypeList = sDocTypeList & ", " & sParamName

                End If
            Next


            If sDocTypeList.Trim <> "" Then
                sDocTypeList = sDocTypeList & ")"
            Else
                sDocTypeList = sDocTypeList & "()"
            End If

            sCmdText = "select DocumentName, ID, fullPath from wsDocuments where doctype in " & sDocTypeList
            oCmdDocTypes.CommandText = sCmdText
            If c_oSqlProcessor.ReturnValues(oCmdDocTypes, _
                                                   False, _
                                                   dsData, _
                                                   bRecordsFound, _
                                                   sRtnErrMsg) <> 0 Then
                Return -1
            End If
            If IsNothing(dsData) Then
                Exit Function

            End If

            Dim iID As Integer = 0
            Dim sFullPath As String = ""
            Dim bErrorFlag As Boolean = False
            For Each drDatarow In dsData.Tables(0).Rows
                Try
                    bErrorFlag = False
                    ' Old .rpt, .wlb and .lbl copies are removed first. If any delete throws, the
                    ' row is skipped and its file is not rewritten.
                    Try
                        If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt") Then
                            File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt")
                        End If
                        If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb") Then
                            File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb")
                        End If
                        If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl") Then
                            File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl")
                        End If
                    Catch ex As Exception
                        bErrorFlag = True
                    End Try

                    If bErrorFlag = False Then
                        sFullPath = drDatarow("fullpath").ToString.Trim
                        iID = CInt(drDatarow("id"))
                        sCmdText = "select attachment from wsDocuments where id = " & iID
                        ' GetAttachment fills bytDoc with the stored bytes for that id; a non-zero
                        ' result skips the row without any message.
                        If c_oSqlProcessor.GetAttachment(sCmdText, False, bIsSAP, bytDoc, sRtnErrMsg) = 0 Then

                            ' RPT, LBL, PDF and WLB keep their own extension. Anything else, or a
                            ' fullPath of three characters or fewer, is saved as .unk. CreateFile
                            ' uses FileMode.Create, so an existing .pdf or .unk is overwritten
                            ' without a prior delete.
                            If sFullPath.Length > 3 Then
                                Select Case sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper
                                    Case "RPT"
                                        CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt", bytDoc)
                                    Case "LBL"
                                        CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl", bytDoc)
                                    Case "PDF"
                                        CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".pdf", bytDoc)
                                    Case "WLB"
                                        CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb", bytDoc)
                                    Case Else
                                        CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".unk", bytDoc)
                                End Select
                            Else
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".unk", bytDoc)
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ' The error text names the file using the same extension mapping as the write
                    ' above.
                    If sFullPath.Length > 3 Then
                        Select Case sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper
                            Case "RPT"
                                sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt :" & ex.Message
                            Case "WLB"
                                sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb :" & ex.Message
                            Case "LBL"
                                sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl :" & ex.Message
                            Case "PDF"
                                sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".pdf :" & ex.Message
                            Case Else
                                sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".unk :" & ex.Message
                        End Select
                    Else
                        sRtnErrMsg = "SaveDocumentsToLocal:Unknown error:" & ex.Message
                    End If
                End Try
            Next
        Catch ex As Exception
            sRtnErrMsg = "SaveReportsToLocal A:" & ex.Message
            SaveDocumentsToLocal = -1
        End Try
    End Function
    ''' <summary>
    ''' Downloads every document of one doc type into sLocalPath and leaves the query result in
    ''' dtRtnDocumentsToPrint for the caller. Unlike the collection overload, the first failure
    ''' stops the loop with -1: an unknown extension, or any exception while deleting or writing. No
    ''' rows, or a Nothing table, returns 0 without touching the folder.
    ''' </summary>
    Public Function SaveDocumentsToLocalInternal(ByVal sDocType As String, _
                                                    ByVal sLocalPath As String, _
                                                    ByVal bIsSAP As Boolean, _
                                                    ByRef dtRtnDocumentsToPrint As System.Data.DataTable, _
                                                    ByRef sRtnErrMsg As String) As Integer
        Dim sCmdText As String = ""
        Dim drDatarow As System.Data.DataRow
        Dim bRecordsFound As Boolean = False
        Dim bytDoc() As Byte
        Try
            sCmdText = "select DocumentName, ID,fullPath from wsDocuments where doctype = @Doctype"
            Dim oCmdCommand As New SqlClient.SqlCommand(sCmdText)
            With oCmdCommand.Parameters
                .Clear()
                ' Bound as Char(30) exactly as passed in, without trimming or case change.
                .Add("@Doctype", SqlDbType.Char, 30).Value = sDocType
            End With
            If c_oSqlProcessor.ReturnValues(oCmdCommand, _
                                                  False, _
                                                  dtRtnDocumentsToPrint, _
                                                  bRecordsFound, _
                                                  sRtnErrMsg) <> 0 Then
                SaveDocumentsToLocalInternal = -1
                Exit Function
            End If

            If IsNothing(dtRtnDocumentsToPrint) Then
                Exit Function

            End If

            Dim iID As Integer = 0
            Dim sFullPath As String = ""
            If Not bRecordsFound Then
                Exit Function
            End If
            For Each drDatarow In dtRtnDocumentsToPrint.Rows
                Try
                    ' Removes existing .rpt, .wlb, .lbl, .pdf and .jpg copies. This also clears a
                    ' copy left under another extension when the stored file type has changed.
                    If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt") Then
                        File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt")
                    End If
                    If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb") Then
                        File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb")
                    End If
                    If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl") Then
                        File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl")
                    End If
                    If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".pdf") Then
                        File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".pdf")
                    End If
                    If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".jpg") Then
                        File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".jpg")
                    End If

                    sFullPath = drDatarow("fullpath").ToString.Trim
                    iID = CInt(drDatarow("id"))
                    sCmdText = "select attachment from wsDocuments where id = " & iID
                    If c_oSqlProcessor.GetAttachment(sCmdText, False, bIsSAP, bytDoc, sRtnErrMsg) = 0 Then

                        ' Accepts RPT, WLB, LBL, PDF and JPG endings on fullPath. Any other ending
                        ' ends the method with -1 and an 'Invalid file type' message. A fullPath
                        ' of three characters or fewer is written as .rpt.
                        If sFullPath.Length > 3 Then
                            If sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "RPT" Then
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt", bytDoc)
                            ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "WLB" Then
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb", bytDoc)
                            ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "LBL" Then
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl", bytDoc)
                            ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "PDF" Then
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".pdf", bytDoc)
                            ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "JPG" Then
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".jpg", bytDoc)
                            Else
                                sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim _
                                            & " Invalid file type"
                                SaveDocumentsToLocalInternal = -1
                                Exit Function

                            End If

                        Else
                            CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt", bytDoc)
                        End If

                    End If
                Catch ex As Exception
                    ' The error text names the file by its fullPath type; LBL and any unrecognised
                    ' type are both reported with .lbl.
                    If sFullPath.Length > 3 Then
                        If sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "RPT" Then
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt :" & ex.Message
                            SaveDocumentsToLocalInternal = -1
                            Exit Function
                        ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "PDF" Then
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".pdf :" & ex.Message
                            SaveDocumentsToLocalInternal = -1
                            Exit Function
                        ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "WLB" Then
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".wlb :" & ex.Message
                            SaveDocumentsToLocalInternal = -1
                            Exit Function
                        ElseIf sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "JPG" Then
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & "jpg :" & ex.Message
                            SaveDocumentsToLocalInternal = -1
                            Exit Function
                        Else
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl :" & ex.Message
                            SaveDocumentsToLocalInternal = -1
                            Exit Function
                        End If

                    Else
                        sRtnErrMsg = "SaveDocumentsToLocal:Unknown error:" & ex.Message
                        SaveDocumentsToLocalInternal = -1
                        Exit Function
                    End If
                End Try
            Next
        Catch ex As Exception
            sRtnErrMsg = "SaveDocumentsToLocal:" & ex.Message
            SaveDocumentsToLocalInternal = -1
        End Try
    End Function
    ''' <summary>
    ''' Resolves the Docs application folder through TrxCommon.GetFenbenexAppFolder, returns it in
    ''' sRtnDocuemntsPath and downloads the doc type's files there. A failed folder lookup only
    ''' prefixes sRtnErrMsg; the download still runs with whatever path came back.
    ''' </summary>
    Public Function SaveDocumentsToLocal(ByVal sDocType As String, _
                                         ByVal bIsSAP As Boolean, _
                                        ByRef dtRtnDocumentsToPrint As System.Data.DataTable, _
                                        ByRef sRtnDocuemntsPath As String, _
                                        ByRef sRtnErrMsg As String) As Integer
        Dim iRetCode As Integer = 0
        Dim oTrxCommon As New TrxCommon
        Dim sDocsPath As String = ""
        If sDocsPath.Trim <> "" Then
            sRtnDocuemntsPath = sDocsPath
        Else
            'donot want to create a docs folder under the data directory V5.0
            iRetCode = oTrxCommon.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.Docs, sRtnDocuemntsPath, sRtnErrMsg)
        End If
        If iRetCode <> 0 Then
            sRtnErrMsg = "Error retrieving Docs path from your Application Data folder:" & sRtnErrMsg
        End If
        iRetCode = SaveDocumentsToLocalInternal(sDocType, sRtnDocuemntsPath, bIsSAP, dtRtnDocumentsToPrint, sRtnErrMsg)
        Return iRetCode
    End Function
    ''' <summary>
    ''' Uses sWebReportRepositoryPath when it is non-blank, otherwise the Docs application folder.
    ''' The chosen folder is returned in sRtnDocuemntsPath before downloading.
    ''' </summary>
    Public Function SaveDocumentsToLocal(ByVal sDocType As String, _
                                         ByVal bIsSAP As Boolean, _
                                        ByVal sWebReportRepositoryPath As String, _
                                        ByRef dtRtnDocumentsToPrint As System.Data.DataTable, _
                                        ByRef sRtnDocuemntsPath As String, _
                                        ByRef sRtnErrMsg As String) As Integer
        Dim iRetCode As Integer = 0
        Dim oTrxCommon As New TrxCommon
        If sWebReportRepositoryPath.Trim <> "" Then
            sRtnDocuemntsPath = sWebReportRepositoryPath
        Else
            'do not create a Docs folder under the AppData directory.
            iRetCode = oTrxCommon.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.Docs, sRtnDocuemntsPath, sRtnErrMsg)
        End If
        If iRetCode <> 0 Then
            sRtnErrMsg = "Error retrieving Docs path from your Application Data folder:" & sRtnErrMsg
        End If
        iRetCode = SaveDocumentsToLocalInternal(sDocType, sRtnDocuemntsPath, bIsSAP, dtRtnDocumentsToPrint, sRtnErrMsg)
        Return iRetCode

    End Function

    ''' <summary>
    ''' Downloads into a caller-given folder and discards the document list by passing a local
    ''' table.
    ''' </summary>
    Public Function SaveDocumentsToLocal(ByVal sDocType As String, _
                                         ByVal sLocalPath As String, _
                                         ByVal bIsSAP As Boolean, _
                                         ByRef sRtnErrMsg As String) As Integer
        Dim dtDocTable As New System.Data.DataTable
        Return SaveDocumentsToLocalInternal(sDocType, sLocalPath, bIsSAP, dtDocTable, sRtnErrMsg)

    End Function
    ''' <summary>
    ''' Downloads every document of a fixed set of doc types. Only two outcomes are written: a
    ''' fullPath ending in RPT, or of three characters or fewer, gives .rpt, and every other type,
    ''' including PDF, is saved as .lbl. As in the collection overload, per-row errors only set
    ''' sRtnErrMsg and the loop continues. No rows returns 0 early.
    ''' </summary>
    Public Function SaveDocumentsToLocal(ByVal sLocalPath As String, _
                                         ByVal bIsSAP As Boolean, _
                                         ByRef sRtnErrMsg As String) As Integer
        Dim sCmdText As String = ""
        Dim drDatarow As System.Data.DataRow
        Dim dsData As New System.Data.DataSet
        Dim bRecordsFound As Boolean = False
        Dim bytDoc() As Byte
        Try
            sCmdText = "select DocumentName, ID,fullPath from wsDocuments where doctype in ('PAL','CAL','INV','CAC','SHD','LPP','SFC','PCK','PPK', 'LPO', 'STD', 'SHPL')"
            If c_oSqlProcessor.ReturnValues(sCmdText, _
                                                   False, _
                                                   dsData, _
                                                   bRecordsFound, _
                                                   sRtnErrMsg) <> 0 Then
                Return -1
            End If
            If IsNothing(dsData) Then
                Exit Function

            End If

            Dim iID As Integer = 0
            Dim sFullPath As String = ""
            If dsData.Tables.Count = 0 Then
                Exit Function

            ElseIf dsData.Tables(0).Rows.Count = 0 Then
                Exit Function

            End If
            Dim bErrorFlag As Boolean = False
            For Each drDatarow In dsData.Tables(0).Rows
                Try
                    bErrorFlag = False
                    Try
                        If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt") Then
                            File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt")
                        End If
                        If File.Exists(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl") Then
                            File.Delete(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl")
                        End If
                    Catch ex As Exception
                        'If the delete fails, then that is not necessarily an issue,
                        'it could fail because we are overwriting a file or because
                        'the file is in use by the calling program.
                        bErrorFlag = True
                    End Try

                    If bErrorFlag = False Then
                        sFullPath = drDatarow("fullpath").ToString.Trim
                        iID = CInt(drDatarow("id"))
                        sCmdText = "select attachment from wsDocuments where id = " & iID
                        If c_oSqlProcessor.GetAttachment(sCmdText, False, bIsSAP, bytDoc, sRtnErrMsg) = 0 Then

                            If sFullPath.Length > 3 Then
                                If sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "RPT" Then
                                    CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt", bytDoc)
                                Else
                                    CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl", bytDoc)
                                End If

                            Else
                                CreateFile(sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt", bytDoc)
                            End If

                        End If
                    End If
                Catch ex As Exception
                    If sFullPath.Length > 3 Then
                        If sFullPath.Substring(sFullPath.Length - 3, 3).ToUpper = "RPT" Then
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".rpt :" & ex.Message
                        Else
                            sRtnErrMsg = "Failed saving document to local:" & sLocalPath & "\" & drDatarow("DocumentName").ToString.Trim & ".lbl :" & ex.Message
                        End If
                    Else
                        sRtnErrMsg = "SaveDocumentsToLocal:Unknown error:" & ex.Message
                    End If
                End Try
            Next
        Catch ex As Exception
            sRtnErrMsg = "SaveReportsToLocal B:" & ex.Message
            SaveDocumentsToLocal = -1
        End Try
    End Function
    ''' <summary>
    ''' Writes the whole byte array to the given full file path, creating the file or truncating an
    ''' existing one. An empty array gives an empty file, and a Nothing array throws, which the
    ''' callers catch per row.
    ''' </summary>
    Public Sub CreateFile(ByVal sTargetDir As String, _
                           ByVal sAttachment() As Byte)
        Using fsNewFile As FileStream = New FileStream(sTargetDir, FileMode.Create, FileAccess.Write)
            fsNewFile.Write(sAttachment, 0, sAttachment.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Returns in dtRtnDefaultDocuments the documents to print for a doc type, customer and item.
    ''' It uses the combined new-logic query, or the HANA text from GetHANADefaultDocsSQL. It
    ''' rebuilds all shared commands first and resolves customer type and product category through
    ''' GetProdCategoryCustType. On Macola and SAP it first requires both rule tables to have the
    ''' excludeDefaults column.
    ''' </summary>
    Public Function GetDefaultDocuments(ByVal sDocType As String, _
                                         ByVal sCustomer As String, _
                                         ByVal sItemNo As String, _
                                         ByRef bRtnRecordsFound As Boolean, _
                                         ByRef dtRtnDefaultDocuments As System.Data.DataTable, _
                                         ByRef sRtnErrMsg As String) As Integer
        bRtnRecordsFound = False
        'For performance reasons just call and create this query at the beginning instead of within the subs of this object.
        'It's not a huge performance factor so maybe come back and revisit this if we start identifying printing
        'performance as an issue.
        CreateQueries()
        Try
            Dim bNewColsExists As Boolean = False
            Dim dtTest As System.Data.DataTable = Nothing
            If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Or _
                c_oSqlProcessor.SystemType = TrxEnums.SystemType.SAP Then
                ' A failed column check only prefixes the message and carries on to the document
                ' query. Only a successful check with the wrong row count, or no rows, stops
                ' early.
                If c_oSqlProcessor.ReturnValues(c_oCmdCheckForNewCol, False, dtTest, bRtnRecordsFound, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "GetDefaultDocuments:" & sRtnErrMsg
                    If c_bDebugMode Then
                        XtraMessageBox.Show("GetDefaultDocuments:Failed checking fields in table", "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    If bRtnRecordsFound Then
                        If dtTest.Rows.Count = 2 Then
                            bNewColsExists = True
                        Else
                            If c_bDebugMode Then
                                XtraMessageBox.Show("GetDefaultDocuments: Failed checking row count", "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            ' Cleared before leaving, so the check's own rows are not reported as
                            ' documents; the method returns 0 with no table.
                            bRtnRecordsFound = False
                            Exit Function

                        End If
                    Else
                        If c_bDebugMode Then
                            XtraMessageBox.Show("GetDefaultDocuments: Failed to find doc table check records", "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Exit Function

                    End If
                End If

            End If

            Dim sCustType As String = ""
            Dim sProdCat As String = ""
            Dim iNoOfCopiesFromItemTable As Short = 1
            'Get Customer Type
            If GetProdCategoryCustType(sCustomer, sItemNo, sCustType, sProdCat, iNoOfCopiesFromItemTable, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "GetDefaultDocuments:" & sRtnErrMsg
            End If
            Dim sSql As String = ""

            ' HANA builds a fresh command on each call with AddWithValue parameters. Its text
            ' applies UPPER only to the stored customer, type, item and category values, so those
            ' arguments must already be upper case to match.
            If c_oSqlProcessor.SystemType = TrxEnums.SystemType.HANA Then
                Using hanaCmd As New System.Data.SqlClient.SqlCommand()
                    hanaCmd.CommandText = GetHANADefaultDocsSQL()

                    sSql = hanaCmd.CommandText

                    hanaCmd.Parameters.AddWithValue("@DocType", sDocType)
                    hanaCmd.Parameters.AddWithValue("@CusNumber", sCustomer)
                    hanaCmd.Parameters.AddWithValue("@CusType", sCustType)
                    hanaCmd.Parameters.AddWithValue("@ItemNo", sItemNo)
                    hanaCmd.Parameters.AddWithValue("@ProdCat", sProdCat)
                    If c_oSqlProcessor.ReturnValues(hanaCmd, False, dtRtnDefaultDocuments, bRtnRecordsFound, sRtnErrMsg) <> 0 Then
                        sRtnErrMsg = "GetDefaultDocuments:" & sRtnErrMsg
                    End If
                End Using
            Else
                ' Other systems reuse the prepared command; only the customer number is trimmed
                ' before binding.
                With c_oCmdGetDocuments.Parameters
                    .Item("@DocType").Value = sDocType
                    .Item("@CusNumber").Value = sCustomer.Trim
                    .Item("@CusType").Value = sCustType
                    .Item("@ItemNo").Value = sItemNo
                    .Item("@ProdCat").Value = sProdCat
                End With
                If c_bDebugMode Then
                    XtraMessageBox.Show("GetDefaultDocuments: Ready to run cmdGetDocuments query", "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If c_oSqlProcessor.ReturnValues(c_oCmdGetDocuments, False, dtRtnDefaultDocuments, bRtnRecordsFound, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "GetDefaultDocuments:" & sRtnErrMsg
                End If
                If c_bDebugMode Then
                    XtraMessageBox.Show("GetDefaultDocuments: After cmdGetDocuments query: results, record found=" & bRtnRecordsFound.ToString, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If bRtnRecordsFound Then
                    If c_bDebugMode Then
                        XtraMessageBox.Show("GetDefaultDocuments: After cmdGetDocuments query: 1st Document name:" & dtRtnDefaultDocuments.Rows(0).Item("DocumentName").ToString, _
                                            "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            End If

            ' The debug form shows the SQL actually run, every bound value and the row count, and
            ' blocks until closed.
            If c_bDebugMode Then
                Using oDebug As New frmDocPrintDebug
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.HANA Then
                        oDebug.SqlTextDetail = sSql
                    Else
                        oDebug.SqlTextDetail = c_oCmdGetDocuments.CommandText
                    End If
                    oDebug.lblDocType.Text = sDocType
                    oDebug.lblCustomer.Text = sCustomer
                    oDebug.lblCustType.Text = sCustType
                    oDebug.lblItemNo.Text = sItemNo
                    oDebug.lblProdCat.Text = sProdCat

                    If bRtnRecordsFound = False Then
                        oDebug.lblCount.Text = 0
                    Else
                        oDebug.lblCount.Text = dtRtnDefaultDocuments.Rows.Count.ToString.Trim
                    End If
                    oDebug.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetDefaultDocuments:" & ex.Message
            GetDefaultDocuments = -1
        End Try
    End Function
    ''' <summary>
    ''' HANA form of the combined document query, using quoted upper-case identifiers, IFNULL for
    ''' the null check and UPPER on the rule columns. Its two halves mirror the SQL Server text in
    ''' CreateQueries, and both have to change together for both systems to pick the same documents.
    ''' </summary>
    Private Function GetHANADefaultDocsSQL() As String
        Dim sSQL As New StringBuilder

        sSQL.AppendLine("Select DOCS.""DOCNUMBER"", DOCS.""PROMPTFOR"",'' AS ""RECTYPE"",'' AS ""CARRIER"", DOCS.""DOCUMENTNAME"", DOCS.""ORIENTATION"", 0 AS ""SEQNO"", ")
        sSQL.AppendLine("DOCS.""CALCCARTON"", DOCS.""COLLATED"", ")
        sSQL.AppendLine("DOCS.""ENABLED"", DOCS.""FULLPATH"", DOCS.""ACCESSTYPE"" ")
        sSQL.AppendLine("From WSDOCUMENTS DOCS ")
        sSQL.AppendLine("Where DOCS.""DOCTYPE"" = @DOCTYPE ")
        sSQL.AppendLine("And DOCS.""ENABLED"" = 1 ")
        sSQL.AppendLine("And IFNULL(DOCS.""ACCESSTYPE"",'P') = 'P' ")

        sSQL.AppendLine("And DOCS.""DOCUMENTNAME"" Not In ")
        sSQL.AppendLine("(")
        sSQL.AppendLine("Select ""DOCUMENTNAME"" FROM WSDOCUMENTCUSTOMER DOCCUS ")
        sSQL.AppendLine("WHERE DOCCUS.""DOCTYPE"" = @DOCTYPE ")
        sSQL.AppendLine("And (UPPER(LTRIM(DOCCUS.""CUSTOMER"")) = @CUSNUMBER ")
        sSQL.AppendLine("And DOCCUS.""TABLETYPE"" = 0) ")
        sSQL.AppendLine("Or (UPPER(DOCCUS.""CUSTOMER"") = @CUSTYPE ")
        sSQL.AppendLine("And DOCCUS.""TABLETYPE"" = 1) ")
        sSQL.AppendLine("UNION ")
        sSQL.AppendLine("Select ""DOCUMENTNAME"" FROM WSDOCUMENTITEM DOCITEM ")
        sSQL.AppendLine("WHERE DOCITEM.""DOCTYPE"" = @DOCTYPE ")
        sSQL.AppendLine("And (UPPER(DOCITEM.""ITEMNO"") = @ITEMNO ")
        sSQL.AppendLine("And DOCITEM.""TABLETYPE"" = 0)")
        sSQL.AppendLine("Or (UPPER(DOCITEM.""ITEMNO"") = @PRODCAT ")
        sSQL.AppendLine("And DOCITEM.""TABLETYPE"" = 1)")
        sSQL.AppendLine(")")
        sSQL.AppendLine("UNION ")
        sSQL.AppendLine("Select DOCS.""DOCNUMBER"", DOCS.""PROMPTFOR"",'' AS ""RECTYPE"",'' AS ""CARRIER"", DOCS.""DOCUMENTNAME"", DOCS.""ORIENTATION"", 0 AS ""SEQNO"",  ")
        sSQL.AppendLine("DOCS.""CALCCARTON"", DOCS.""COLLATED"", ")
        sSQL.AppendLine("DOCS.""ENABLED"", DOCS.""FULLPATH"", DOCS.""ACCESSTYPE"" ")
        sSQL.AppendLine("From WSDOCUMENTS DOCS ")
        sSQL.AppendLine("Where DOCS.""DOCTYPE"" = @DOCTYPE ")
        sSQL.AppendLine("And DOCS.""ENABLED"" = 1 ")
        sSQL.AppendLine("And DOCS.""ACCESSTYPE"" = 'V' ")
        sSQL.AppendLine("And DOCS.""DOCUMENTNAME"" In ")
        sSQL.AppendLine("(")
        sSQL.AppendLine("Select ""DOCUMENTNAME"" FROM WSDOCUMENTCUSTOMER DOCCUS ")
        sSQL.AppendLine("WHERE DOCCUS.""DOCTYPE"" = @DOCTYPE ")
        sSQL.AppendLine("And (UPPER(LTRIM(DOCCUS.""CUSTOMER"")) = @CUSNUMBER ")
        sSQL.AppendLine("And DOCCUS.""TABLETYPE"" = 0) ")
        sSQL.AppendLine("Or (UPPER(DOCCUS.""CUSTOMER"") = @CUSTYPE ")
        sSQL.AppendLine("And DOCCUS.""TABLETYPE"" = 1)")
        sSQL.AppendLine("UNION ")
        sSQL.AppendLine("Select DOCUMENTNAME FROM WSDOCUMENTITEM DOCITEM ")
        sSQL.AppendLine("WHERE DOCITEM.""DOCTYPE"" = @DOCTYPE ")
        sSQL.AppendLine("And (UPPER(DOCITEM.""ITEMNO"") = @ITEMNO ")
        sSQL.AppendLine("And DOCITEM.""TABLETYPE"" = 0) ")
        sSQL.AppendLine("Or (UPPER(DOCITEM.""ITEMNO"") = @PRODCAT ")
        sSQL.AppendLine("And DOCITEM.""TABLETYPE"" = 1)")
        sSQL.AppendLine(")")
        Return sSQL.ToString
    End Function

    ''' <summary>
    ''' Builds the WSDOCREPOSITORY select with one AND clause for each filter that is set; 'WHERE 1
    ''' = 1' lets every clause begin with AND. GetDocumentRepositoryRecords adds a parameter only
    ''' under the same conditions, so the two must stay in step. Example: ShipmentNo 15, PackageNo
    ''' 0, no job id and file type ZPL give only the shipment and file-type clauses.
    ''' </summary>
    Private Function GetWsDocRepositorySQL(ByVal oWsReporsitoryParameters As Fenbenex.AllPrint.WsRepositoryPrintParameters) As String
        Dim sSQL As New StringBuilder

        sSQL.AppendLine("SELECT ""USERNAME"", ")
        sSQL.AppendLine("       ""PROCESSID"", ")
        sSQL.AppendLine("       ""PRINTJOBID"", ")
        sSQL.AppendLine(vbTab & vbTab & """SHIPMENTNO"", ")
        sSQL.AppendLine("       ""PKGNO"", ")
        sSQL.AppendLine("       ""FILETYPE"", ")
        sSQL.AppendLine("       ""SEQNO"", ")
        sSQL.AppendLine("       ""DOCUMENT"", ")
        sSQL.AppendLine("       ""PRINTDATE"", ")
        sSQL.AppendLine("       ""REPORTNAME"", ")
        sSQL.AppendLine("       ""DOCUMENTPARAMETERS"", ")
        sSQL.AppendLine("       ""LASTACCESSEDDATE"" ")
        sSQL.AppendLine("FROM WSDOCREPOSITORY ")
        sSQL.AppendLine("WHERE 1 = 1 ")
        If oWsReporsitoryParameters.ShipmentNo > 0 Then
            sSQL.AppendLine("AND ""SHIPMENTNO"" = @SHIPMENTNO ")
        End If
        If oWsReporsitoryParameters.PackageNo > 0 Then
            sSQL.AppendLine("AND ""PKGNO"" = @PKGNO ")
        End If
        If Not String.IsNullOrWhiteSpace(oWsReporsitoryParameters.PrintJobId) Then
            sSQL.AppendLine("AND ""PRINTJOBID"" = @PRINTJOBID ")
        End If
        If oWsReporsitoryParameters.FileType <> Fenbenex.AllPrint.WsRepositoryPrintParameters.FileTypeSelection.NONE Then
            sSQL.AppendLine("AND ""FILETYPE"" = @FILETYPE ")
        End If

        Return sSQL.ToString
    End Function
    ''' <summary>
    ''' This and the next three builders return the HANA and SQL Server texts for stored ZPL labels
    ''' of one shipment, with or without a package filter. Each orders by SEQNO, so labels print in
    ''' their stored sequence.
    ''' </summary>
    Private Function GetHanaZplRecordsWithPkgNo() As String
        Dim sSQL As New StringBuilder

        sSQL.AppendLine("SELECT ""DOCUMENT"" FROM WSDOCREPOSITORY ")
        sSQL.AppendLine("WHERE ""FILETYPE"" = @FILETYPE AND ""SHIPMENTNO"" = @SHIPMENTNO ")
        sSQL.AppendLine("AND ""PKGNO"" = @PKGNO ")
        sSQL.AppendLine("ORDER BY ""SEQNO""")

        Return sSQL.ToString
    End Function
    Private Function GetSQLZplRecordsWithPkgNo() As String
        Dim sSQL As New StringBuilder

        sSQL.AppendLine("SELECT DOCUMENT FROM WSDOCREPOSITORY ")
        sSQL.AppendLine("WHERE FILETYPE = @FILETYPE AND SHIPMENTNO = @SHIPMENTNO ")
        sSQL.AppendLine("AND PKGNO = @PKGNO ")
        sSQL.AppendLine("ORDER BY SEQNO")

        Return sSQL.ToString
    End Function
    Private Function GetSQLZplRecordsSQL() As String
        Dim sSQL As New StringBuilder

        sSQL.AppendLine("SELECT DOCUMENT FROM WSDOCREPOSITORY ")
        sSQL.AppendLine("WHERE FILETYPE = @FILETYPE AND SHIPMENTNO = @SHIPMENTNO ")
        sSQL.AppendLine("ORDER BY SEQNO")

        Return sSQL.ToString
    End Function
    Private Function GetHANAZplRecordsSQL() As String
        Dim sSQL As New StringBuilder

        sSQL.AppendLine("SELECT ""DOCUMENT"" FROM WSDOCREPOSITORY ")
        sSQL.AppendLine("WHERE ""FILETYPE"" = @FILETYPE AND ""SHIPMENTNO"" = @SHIPMENTNO ")
        sSQL.AppendLine("ORDER BY SEQNO")

        Return sSQL.ToString
    End Function
    ''' <summary>
    ''' Reads the debug-printing flag from AllPrint's cDebug into c_bDebugMode. Only
    ''' PrintDocumentsInternal calls this, so methods called directly see whatever value the flag
    ''' already had.
    ''' </summary>
    Private Sub CheckIfDebugTurnedOn()
        Dim oCDebug As New Fenbenex.AllPrint.cDebug()
        c_bDebugMode = oCDebug.DebugPrinting.Value
    End Sub

    ''' <summary>
    ''' Resolves the customer's type code and the item's product category with the prepared
    ''' commands. On Macola it also reads the item's cube_qty_per as the pack quantity for
    ''' carton-based copies. A blank customer or item skips that lookup and leaves its output as
    ''' passed in, and a missing item row leaves category and pack quantity unchanged. Query
    ''' failures return -1 at once, so after a customer failure the item is never read.
    ''' </summary>
    Private Function GetProdCategoryCustType(ByVal sCustomerNo As String, _
                                             ByVal sItemNo As String, _
                                             ByRef sRtnCustType As String, _
                                             ByRef sRtnProdCat As String, _
                                             ByRef iNoOfCopiesFromItemTable As Short, _
                                             ByRef sRtnErrMsg As String) As Integer
        Try
            'Get Customer Type
            If sCustomerNo.Trim <> "" Then
                c_oCmdGetCustType.Parameters("@customer").Value = sCustomerNo
                If c_oSqlProcessor.ReturnSingleValue(c_oCmdGetCustType, False, sRtnCustType, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "GetProdCategoryCustType:CmdGetCustType:" & sRtnErrMsg
                    Return -1
                End If
                If c_bDebugMode Then
                    XtraMessageBox.Show("GetProdCategoryCustType: Customer Type found:" & sRtnCustType, "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                sRtnCustType = sRtnCustType.Trim
            End If

            'Get Product Category
            Dim drDataRow As System.Data.DataRow = Nothing
            Dim bRecFound As Boolean = False
            If sItemNo.Trim <> "" Then
                c_oCmdGetProdCat.Parameters("@Item_No").Value = sItemNo
                If c_oSqlProcessor.ReturnSingleRow(c_oCmdGetProdCat, False, drDataRow, bRecFound, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "GetProdCategoryCustType:CmdGetProdCat:" & sRtnErrMsg
                    Return -1
                End If
                If bRecFound Then
                    sRtnProdCat = drDataRow.Item("prod_cat").ToString.Trim
                    If c_bDebugMode Then
                        XtraMessageBox.Show("GetProdCategoryCustType: Product category found:" & sRtnProdCat, "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                        ' A null value reads as 1, and values below 1 become 1. Example:
                        ' cube_qty_per 12 gives 12, and 0 gives 1; non-Macola systems always get
                        ' 1.
                        iNoOfCopiesFromItemTable = CInt(IIf(IsDBNull(drDataRow.Item("cube_qty_per")), 1, drDataRow.Item("cube_qty_per")))
                        If iNoOfCopiesFromItemTable < 1 Then
                            iNoOfCopiesFromItemTable = 1
                        End If
                    Else
                        iNoOfCopiesFromItemTable = 1
                    End If
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetProdCategoryCustType:" & ex.Message
            GetProdCategoryCustType = -1
        End Try
    End Function

    ''' <summary>
    ''' Prints the stored documents that match the repository parameters. Each row's DOCUMENT is
    ''' Base64 text holding ASCII printer commands, and only ZPL rows are handled. A ZPL row is
    ''' either rendered to a PDF file for the preview window or sent raw to the named printer. Rows
    ''' with a null DOCUMENT, non-ZPL rows, and ZPL rows with neither the screen flag nor a printer
    ''' name are skipped.
    ''' </summary>
    Public Function PrintDocumentFromRepository(ByVal oWsReporsitoryParameters As Fenbenex.AllPrint.WsRepositoryPrintParameters, _
                                                ByRef sRtnErrMsg As String) As Integer

        Dim iRetCode As Integer = 0
        Dim dtWsDocRepository As System.Data.DataTable = Nothing
        Dim bRecordsFound As Boolean = False
        Dim iLabelCount As Integer = 0
        Try
            If oWsReporsitoryParameters Is Nothing Then
                sRtnErrMsg = "Report Parameters have not been supplied"
                Return -1
            End If

            ' Requires a print job id or a positive shipment number; a call with neither returns
            ' -1 before any query.
            If String.IsNullOrWhiteSpace(oWsReporsitoryParameters.PrintJobId) Then
                If oWsReporsitoryParameters.ShipmentNo <= 0 Then
                    sRtnErrMsg = "A Shipment or PrintJob is required"
                    Return -1
                End If
            End If

            iRetCode = GetDocumentRepositoryRecords(oWsReporsitoryParameters, dtWsDocRepository, sRtnErrMsg)
            If iRetCode <> 0 Then
                Return iRetCode
            End If

            ' No table or no rows is not an error: the method returns 0 and shows no preview.
            If dtWsDocRepository Is Nothing Then
                Return 0
            Else
                If dtWsDocRepository.Rows.Count <= 0 Then
                    Return 0
                End If
            End If

            For Each dr As DataRow In dtWsDocRepository.Rows

                If Not IsDBNull(dr.Item("DOCUMENT")) Then
                    ' determine the file type in order to pass into the apropriate printing method 
                    If IsDBNull(dr.Item("FILETYPE")) OrElse String.IsNullOrWhiteSpace(dr.Item("FILETYPE")) Then
                        sRtnErrMsg = "A wsDocRepository Document contained a blank or unknown FileType"
                        Return -1
                    Else
                        ' Decodes the Base64 text to bytes and then to an ASCII string. A
                        ' malformed Base64 value throws, and the outer handler turns that into -1
                        ' with the exception text.
                        Dim byteArray As Byte() = System.Convert.FromBase64String(dr.Item("Document").ToString)
                        Dim sDocument As String = System.Text.Encoding.ASCII.GetString(byteArray)

                        If dr.Item("FILETYPE").ToString = "ZPL" Then
                            ' Screen output is chosen by the PrintToScreen flag, or by a printer
                            ' named PRINT TO SCREEN in any case.
                            If oWsReporsitoryParameters.PrintToScreen OrElse oWsReporsitoryParameters.PrinterName.Trim.ToUpper = "PRINT TO SCREEN" Then
                                iLabelCount += 1
                                ' The name is Label_, the running count within this call, an
                                ' underscore, then the year, month, minute and second with no
                                ' padding. Labels from one call therefore stay distinct by their
                                ' count.
                                Dim sLabelName As String = String.Format("Label_{0}_{1}{2}{3}{4}", iLabelCount.ToString, Date.Now.Year.ToString, Date.Now.Month.ToString, Date.Now.Minute.ToString, Date.Now.Second.ToString)
                                ' The GUID subfolder is made only when no output path is set yet,
                                ' so all screen labels of this instance share one folder.
                                If String.IsNullOrWhiteSpace(PrintToScreenOutputPath) Then
                                    c_sPrintToScreenOutputPath = System.IO.Path.GetTempPath + Guid.NewGuid.ToString + "\"
                                End If

                                ' Renders a PDF at 203 DPI with a label height of 6 and a width of
                                ' 8, rotated as the parameters ask. Any failure returns its code
                                ' at once, with no preview.
                                iRetCode = Fenbenex.AllPrint.PrintZplHelper.PrintZPLToFile(New Fenbenex.AllPrint.ZPLLabelParameters With { _
                                                                                             .ZPLCommands = sDocument, _
                                                                                             .OutputPath = c_sPrintToScreenOutputPath, _
                                                                                             .FileNameWithoutExt = sLabelName, _
                                                                                             .OutputFormat = Fenbenex.AllPrint.ZPLLabelParameters.ZPLOutputFormat.PDF, _
                                                                                             .AntiAlias = True, _
                                                                                             .DPI = 203, _
                                                                                             .LabelHeight = 6, _
                                                                                             .LabelWidth = 8, _
                                                                                             .OutputRotation = oWsReporsitoryParameters.OutputRotation _
                                                                                        }, _
                                                                                        sRtnErrMsg)
                                If iRetCode <> 0 Then
                                    Return iRetCode
                                End If
                                ' Reused to mean that at least one label was rendered to the
                                ' screen, which is the condition for opening the preview below.
                                bRecordsFound = True
                            ElseIf Not String.IsNullOrWhiteSpace(oWsReporsitoryParameters.PrinterName) Then
                                ' print to physical printer
                                Dim oZplPrinter As New Fenbenex.AllPrint.PrintZplHelper
                                oZplPrinter.SendStringToPrinter(oWsReporsitoryParameters.PrinterName, sDocument)
                            End If

                        Else

                            ' print report - future
                        End If

                    End If
                End If
            Next

            ' PRINT PREVIEW
            If HidePrintPreview = False Then
                ' The preview loads every document in the output folder and is told to delete that
                ' folder when it closes.
                If bRecordsFound Then
                    Using ppreview As New frmPrintPreview
                        ppreview.DisplaySettings = PrintPreviewSettings
                        ppreview.PreviewPath = c_sPrintToScreenOutputPath
                        ppreview.LoadAllPreviewDocumentsFromPath()
                        ppreview.DeletePreviewPathOnExit = True
                        ppreview.ShowDialog()
                    End Using

                End If
            End If

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRetCode = -1
        End Try

        Return iRetCode

    End Function
    ''' <summary>
    ''' Runs the filtered repository query. dtWsDocRepository is set to Nothing first, so on any
    ''' failure the caller sees Nothing together with a non-zero code. FileType is bound by its enum
    ''' name.
    ''' </summary>
    Private Function GetDocumentRepositoryRecords(ByVal oWsReporsitoryParameters As Fenbenex.AllPrint.WsRepositoryPrintParameters, _
                                                  ByRef dtWsDocRepository As System.Data.DataTable, _
                                                  ByRef sRtnErrMsg As String) As Integer
        Dim iRetCode As Integer = 0
        Dim bRecordsFound As Boolean = False
        dtWsDocRepository = Nothing
        Try
            Using sqlCmd As New System.Data.SqlClient.SqlCommand
                sqlCmd.CommandText = GetWsDocRepositorySQL(oWsReporsitoryParameters)

                If oWsReporsitoryParameters.ShipmentNo > 0 Then
                    sqlCmd.Parameters.AddWithValue("@SHIPMENTNO", oWsReporsitoryParameters.ShipmentNo)
                End If
                If oWsReporsitoryParameters.PackageNo > 0 Then
                    sqlCmd.Parameters.AddWithValue("@PKGNO", oWsReporsitoryParameters.PackageNo)
                End If
                If Not String.IsNullOrWhiteSpace(oWsReporsitoryParameters.PrintJobId) Then
                    sqlCmd.Parameters.AddWithValue("@PRINTJOBID", oWsReporsitoryParameters.PrintJobId)
                End If
                If oWsReporsitoryParameters.FileType <> Fenbenex.AllPrint.WsRepositoryPrintParameters.FileTypeSelection.NONE Then
                    sqlCmd.Parameters.AddWithValue("@FILETYPE", oWsReporsitoryParameters.FileType.ToString)
                End If

                iRetCode = Me.c_oSqlProcessor.ReturnValues(sqlCmd, False, dtWsDocRepository, bRecordsFound, sRtnErrMsg)

                If iRetCode <> 0 Then
                    Return iRetCode
                End If

            End Using
        Catch ex As Exception
            sRtnErrMsg = "GetDocumentRepositoryRecords: " & ex.Message
            iRetCode = -1
        End Try

        Return iRetCode
    End Function
    ''' <summary>
    ''' Sends every stored ZPL label of a shipment, or of one package when iPkgNo is positive, to
    ''' the label printer set for the user and doc type. Rows arrive in SEQNO order; each Base64
    ''' DOCUMENT is decoded to ASCII and sent raw, and null documents are skipped. A query or
    ''' printer lookup failure returns -1; success falls through with the Integer default 0.
    ''' </summary>
    Public Function PrintLabelsFromZPL(ByVal iShipmentNo As Integer, _
                                       ByVal iPkgNo As Integer, _
                                       ByVal sUserName As String, _
                                       ByVal sDocType As String, _
                                       ByRef bRtnRecordsFound As Boolean, _
                                       ByRef sRtnErrMsg As String) As Integer
        Try
            Dim iRetCode As Integer = 0
            Dim dtPkgDataTable As New System.Data.DataTable
            If c_oSqlProcessor.SystemType = TrxEnums.SystemType.HANA Then
                Using sqlCmd As New System.Data.SqlClient.SqlCommand()
                    If iPkgNo > 0 Then
                        sqlCmd.CommandText = GetHanaZplRecordsWithPkgNo()
                        sqlCmd.Parameters.AddWithValue("@SHIPMENTNO", iShipmentNo)
                        sqlCmd.Parameters.AddWithValue("@PKGNO", iPkgNo)
                        sqlCmd.Parameters.AddWithValue("@FILETYPE", "ZPL")
                    Else
                        sqlCmd.CommandText = GetHANAZplRecordsSQL()
                        sqlCmd.Parameters.AddWithValue("@SHIPMENTNO", iShipmentNo)
                        sqlCmd.Parameters.AddWithValue("@FILETYPE", "ZPL")
                    End If

                    iRetCode = c_oSqlProcessor.ReturnValues(sqlCmd, False, dtPkgDataTable, bRtnRecordsFound, sRtnErrMsg)
                End Using
            Else
                Using sqlCmd As New System.Data.SqlClient.SqlCommand()
                    If iPkgNo > 0 Then
                        sqlCmd.CommandText = GetSQLZplRecordsWithPkgNo()
                        sqlCmd.Parameters.AddWithValue("@SHIPMENTNO", iShipmentNo)
                        sqlCmd.Parameters.AddWithValue("@PKGNO", iPkgNo)
                        sqlCmd.Parameters.AddWithValue("@FILETYPE", "ZPL")
                    Else
                        sqlCmd.CommandText = GetSQLZplRecordsSQL()
                        sqlCmd.Parameters.AddWithValue("@SHIPMENTNO", iShipmentNo)
                        sqlCmd.Parameters.AddWithValue("@FILETYPE", "ZPL")
                    End If

                    iRetCode = c_oSqlProcessor.ReturnValues(sqlCmd, False, dtPkgDataTable, bRtnRecordsFound, sRtnErrMsg)
                End Using
            End If
            If iRetCode <> 0 Then
                sRtnErrMsg = "PrintLabelsFromZPL:" & sRtnErrMsg
                Return -1
            End If

            If bRtnRecordsFound Then
                Dim drDataRow As System.Data.DataRow = Nothing
                Dim oPrint As New Fenbenex.AllPrint.PrintZplHelper
                Dim sReadString As String = ""
                Dim bData() As Byte
                Dim sPrinterName As String = ""

                ' The printer is looked up only when labels exist. A lookup failure returns -1
                ' before anything is sent.
                Dim oPrinters As New Printers
                iRetCode = oPrinters.GetLabelPrinter(c_oSqlProcessor, sUserName, sDocType, sPrinterName, sRtnErrMsg)

                If iRetCode <> 0 Then
                    sRtnErrMsg = "PrintLabelsFromZPL:" & sRtnErrMsg
                    Return -1
                End If

                For Each drDataRow In dtPkgDataTable.Rows
                    If Not IsDBNull(drDataRow.Item("Document")) Then
                        bData = System.Convert.FromBase64String(drDataRow.Item("Document"))
                        sReadString = New System.Text.ASCIIEncoding().GetString(bData)

                        oPrint.SendStringToPrinter(sPrinterName, sReadString)
                    End If
                Next
            End If
        Catch ex As Exception
            sRtnErrMsg = "PrintLabelsFromZPL:" & ex.Message
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' Shared engine behind every PrintDocuments overload. It rebuilds the commands, reads the
    ''' debug flag, resolves customer type, product category and pack quantity, and gets the
    ''' document rows. For each row it then picks a printer and destination, appends the file
    ''' extension, works out the copy count and calls DoPrinting. The first DoPrinting failure stops
    ''' the loop with its code, leaving earlier documents printed; any exception returns -1 with
    ''' sStep naming the last step reached.
    ''' </summary>
    Private Function PrintDocumentsInternal(ByVal sApplicationPath As String, _
                                            ByVal sDocType As String, _
                                            ByVal sCustomerNo As String, _
                                            ByVal sItemNo As String, _
                                            ByVal dOrderQty As Double, _
                                            ByVal eCarrierType As Fenbenex.AllSystem.cDocuments.CarrierTypeEnum, _
                                            ByRef colRptParameters As DataStructures.DocumentParameters, _
                                            ByRef colDocumentPrinters As DataStructures.DocumentPrinters, _
                                            ByVal iNoCopies As Short, _
                                            ByRef sRtnErrMsg As String) As Integer

        'This routine assumes that the colDocumentPrinters is filled
        'with all the documents to be printed.  Also, it assumes
        'that if no printer name is provided then and no default printer
        'and no selected printer then cancel printing.

        Dim sStep As String = "Start"
        Try
            CreateQueries() 'Sets up the generated queries
            CheckIfDebugTurnedOn()
            If c_bDebugMode = True Then XtraMessageBox.Show("Debug mode is turned on.", "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Requested copies below 1 become 1. This value replaces the table's copy count only
            ' for documents flagged PromptFor.
            If iNoCopies < 1 Then
                iNoCopies = 1
            End If

            ' sApplicationPath is the folder in which DoPrinting looks for the document files, so
            ' a blank value returns -1 at once.
            If sApplicationPath.Trim = "" Then
                sRtnErrMsg = "ReturnDocuments:You must provide a value for the sApplicationPath parameter"
                Return -1
            End If

            sStep = "DefaultPrinterName"
            ' Old logic only: finds the system default printer, and when neither a passed-in nor a
            ' default printer exists, asks the user through frmChoosePrinter. Making no choice
            ' ends the call with -1.
            If c_bUseNewLogic = False Then
                c_sDefaultPrinter = DefaultPrinterName()
                If c_sDefaultPrinter Is Nothing Then
                    c_sDefaultPrinter = ""
                End If
            End If
            If c_sPrinterName Is Nothing Then
                c_sPrinterName = ""
            End If
            sStep = "DefaultPrinterName2"
            'If the user did not send in a printer name
            'and there is no default printer than see if
            'the user wants to select a printer from the screen.
            If c_bUseNewLogic = False Then
                If c_sPrinterName.Trim = "" And c_sDefaultPrinter.Trim = "" Then
                    With New frmChoosePrinter
                        If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            c_sPrinterName = .SelectedPrinter
                        End If
                        .Dispose()
                    End With

                    If c_sPrinterName.Trim = "" Then
                        sRtnErrMsg = "No printer name passed, no default printer defined and no printer selected from printer list"
                        Return -1
                    End If
                End If
            End If
            sStep = "PrintDocumentsInternal 3"
            Dim sCustType As String = ""
            Dim sProdCat As String = ""
            Dim iNoOfCopiesFromItemTable As Integer = 1
            Dim iReturnCode As Integer = 0
            ' Printing carries on even if this lookup fails, using whatever values it left; they
            ' start as blank and 1.
            iReturnCode = GetProdCategoryCustType(sCustomerNo, sItemNo, sCustType, sProdCat, iNoOfCopiesFromItemTable, sRtnErrMsg)
            ' The upper-cased doc type is what GetDefaultDocuments and the printer lookup receive,
            ' so callers may pass any case.
            sDocType = sDocType.Trim.ToUpper
            sStep = "PrintDocumentsInternal 10"
            Dim dtDoctoPrint As System.Data.DataTable = Nothing 'This will hold all the document to be printed for this doc type
            Dim bRecFound As Boolean = False

            If c_bUseNewLogic Then
                sStep = "PrintDocumentsInternal 11"
                iReturnCode = GetDefaultDocuments(sDocType, _
                                                  sCustomerNo, _
                                                  sItemNo, _
                                                  bRecFound, _
                                                  dtDoctoPrint, _
                                                  sRtnErrMsg)
                sStep = "PrintDocumentsInternal 12"
                If iReturnCode <> 0 Then
                    XtraMessageBox.Show("Error while trying to determine which documents to print:" & sRtnErrMsg, "Fenbenex", _
                                         MessageBoxButtons.OK, _
                                         MessageBoxIcon.Error)
                    Return -1
                End If
            End If
            Dim collPrinter As New Collection

            sStep = "PrintDocumentsInternal 12.1"
            Dim sNicelabelToUseVersion As String = GetNiceLabelVerToUse()
            sStep = "PrintDocumentsInternal 12.2"
            Dim NewReport = New Fenbenex.AllPrint.Report
            sStep = "PrintDocumentsInternal 12.3"
            NewReport.NiceLabelVerToUse = sNicelabelToUseVersion    'V4.2
            NewReport.Dispose()
            sStep = "PrintDocumentsInternal 12.4"
            Dim iShipment As Integer = 0
            Dim iPkgNo As Integer = 0
            sStep = "PrintDocumentsInternal 13"
            For Each rdr As DataStructures.DocumentParameter In colRptParameters
                If rdr.ParameterName.Trim.ToUpper = "Shipment".ToUpper Then
                    If iShipment < 1 Then
                        iShipment = CInt(rdr.ParameterValue)
                    End If
                End If
                If rdr.ParameterName.ToUpper = "PkgNo".ToUpper Then
                    If iPkgNo < 1 Then
                        iPkgNo = CInt(rdr.ParameterValue)
                    End If
                End If
            Next
            sStep = "PrintDocumentsInternal 14"

            sStep = "Error point 6"
            sStep = "Error point 8"
            ' Only the new-logic branch fills dtDoctoPrint. A Nothing or empty table ends the call
            ' with 0 and nothing printed.
            If dtDoctoPrint Is Nothing Then
                If c_bDebugMode Then XtraMessageBox.Show("No documents found to print", "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return 0
            Else
                If dtDoctoPrint.Rows.Count = 0 Then
                    Return 0
                End If
            End If

            Dim sLabelName As String = ""
            Dim sLabelOrient As String = ""
            Dim bCollated As Boolean = False
            sStep = "Error point 9"
            Dim iDocPrintCount As Integer = 1
            Dim bPromptUser As Boolean = False
            Dim iQueryNumOfCopies As Integer = 0
            Dim sLocalPath As String = ""
            Dim sDocPrinterName As String = ""
            Dim sLabelExt As String = ""
            For Each dataRow As DataRow In dtDoctoPrint.Rows
                sLabelName = dataRow.Item("DocumentName").ToString.Trim
                'Get the printer assigned to the document
                Dim oDocPrinter As DataStructures.DocumentPrinter = Nothing
                ' The printer is matched on the upper-cased doc type and on DocumentName before
                ' its extension is appended.
                If colDocumentPrinters.Count > 0 Then
                    oDocPrinter = colDocumentPrinters.FindPrinterObject(sDocType, sLabelName)
                Else
                    If c_bDebugMode Then
                        XtraMessageBox.Show("No printer defined for this Doc type:" & sDocType.Trim & _
                                            " / Doc name:" & sLabelName.Trim, "Print Debug", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                ' The fallback assignment uses the instance's PrinterName and PaperSize, and a
                ' blank printer name marks the row cancelled.
                If oDocPrinter Is Nothing Then
                    oDocPrinter = New DataStructures.DocumentPrinter(sDocType, sLabelName, c_sPrinterName, c_sPaperSize)
                    If oDocPrinter.PrinterName.Trim = "" Then
                        oDocPrinter.PrintingCancelled = True
                    End If
                End If
                If c_bDebugMode And c_bLegacyApp Then
                    XtraMessageBox.Show("You are in Legacy print mode.")
                End If
                ' And binds tighter than Or. A row therefore prints when it has an uncancelled,
                ' non-blank printer, or in legacy mode, or when called from a browser, whatever
                ' its printer.
                If oDocPrinter.PrintingCancelled = False _
                        And oDocPrinter.PrinterName.Trim <> "" _
                        Or c_bLegacyApp = True _
                        Or c_bFromBrowser = True Then

                    If c_bFromBrowser = True Then
                        c_eDestination = DestinationEnum.crDTWebRequestStream
                    End If
                    ' Outside legacy mode the printer name decides the destination for each row:
                    ' PRINT TO SCREEN in any case goes to the screen with no printer, and any
                    ' other name prints to that printer.
                    If c_bLegacyApp = False Then
                        If oDocPrinter.PrinterName.Trim.ToUpper = "PRINT TO SCREEN" Then
                            c_eDestination = DestinationEnum.crDTScreen
                            sDocPrinterName = ""
                            If c_bDebugMode = True Then XtraMessageBox.Show("Printing document " & sLabelName.Trim & " to Screen", "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            c_eDestination = DestinationEnum.crDTDefault
                            sDocPrinterName = oDocPrinter.PrinterName
                            If c_bDebugMode = True Then XtraMessageBox.Show("Printing document " & sLabelName.Trim & " to " & vbCrLf & sDocPrinterName.Trim, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        ' Legacy mode keeps the destination set by the caller and prints to
                        ' PrinterName, except when that destination is the screen.
                        If c_eDestination = DestinationEnum.crDTScreen Then
                            sDocPrinterName = ""
                        Else
                            sDocPrinterName = c_sPrinterName
                        End If
                        If c_bDebugMode = True Then
                            Dim sDestination As String = "Printer"
                            If c_eDestination = DestinationEnum.crDTMail Then
                                sDestination = "Email Attachment"
                            ElseIf c_eDestination = DestinationEnum.crDTPdf Then
                                sDestination = "PDF File"
                            ElseIf c_eDestination = DestinationEnum.crDTScreen Then
                                sDestination = "Screen"
                            End If
                            XtraMessageBox.Show("Legacy mode:" & vbCrLf _
                                  & "Printer name=" & sDocPrinterName.Trim & vbCrLf _
                                  & "Destination=" & sDestination)
                        End If
                    End If
                    ' A null Collated or CalcCarton reads as False and a null fullPath as blank.
                    ' fullPath is upper-cased, so the extension taken from it is upper case.
                    bCollated = If(IsDBNull(dataRow.Item("Collated")), False, dataRow.Item("Collated"))
                    sLabelOrient = dataRow.Item("Orientation").ToString.Trim
                    Dim bCalcCarton As Boolean = If(IsDBNull(dataRow.Item("CalcCarton")), False, dataRow.Item("CalcCarton"))
                    sLocalPath = If(IsDBNull(dataRow.Item("fullPath")), "", dataRow.Item("fullPath").ToString.Trim.ToUpper)

                    ' Example: DocumentName Packing with fullPath C:\DOCS\PACK.RPT becomes
                    ' Packing.RPT, the file name DoPrinting expects in sApplicationPath. A
                    ' fullPath of three characters or fewer sets an error message and leaves the
                    ' name without an extension.
                    If sLocalPath.Length > 3 Then
                        sLabelExt = sLocalPath.Substring(sLocalPath.Length - 3, 3)
                    Else
                        sLabelExt = ""
                    End If
                    If sLabelExt.Trim = "" Then
                        sRtnErrMsg = "ReturnDocuments:No file extension found for :" & sLabelName.Trim
                        iReturnCode = -1
                    Else
                        sLabelName = sLabelName & "." & sLabelExt
                    End If

                    ' PromptFor marks documents whose copy count comes from the caller. DocNumber
                    ' holds the configured copy count, and null means 1.
                    bPromptUser = IIf(IsDBNull(dataRow.Item("PromptFor")), False, dataRow.Item("PromptFor"))
                    iQueryNumOfCopies = IIf(IsDBNull(dataRow.Item("DocNumber")), 1, dataRow.Item("DocNumber"))
                    ' The carton-based count is the order quantity divided by the pack quantity,
                    ' rounded up. CInt rounds to nearest with halves to even, and one is added
                    ' whenever the quotient still exceeds the result. Examples: 10/4 = 2.5 gives
                    ' CInt 2, then 3; 10/3 = 3.33 gives 3, then 4; 11/4 = 2.75 gives 3 with no
                    ' increment.
                    If bCalcCarton Then
                        If iNoOfCopiesFromItemTable <= 0 Then
                            iNoOfCopiesFromItemTable = 1
                        End If
                        iDocPrintCount = CInt(dOrderQty / iNoOfCopiesFromItemTable)
                        If dOrderQty / iNoOfCopiesFromItemTable > iDocPrintCount Then
                            iDocPrintCount = iDocPrintCount + 1
                        End If
                        If bPromptUser Then
                            iDocPrintCount = iNoCopies
                        End If
                        If c_bDebugMode Then
                            XtraMessageBox.Show("Number of copies request:iNoCopies=" & iNoCopies.ToString _
                                                & vbCrLf & "Prompt flag is set to:" & bPromptUser.ToString _
                                                & vbCrLf & "CALCULATED number of copies=" & iDocPrintCount.ToString _
                                                , "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        iDocPrintCount = iQueryNumOfCopies
                        If bPromptUser Then
                            iDocPrintCount = iNoCopies
                        End If
                        If c_bDebugMode Then
                            If c_bLegacyApp = True Then
                                XtraMessageBox.Show("Number of copies request:iNoCopies=" & iNoCopies.ToString _
                                    & vbCrLf & "Adjusted number of copies=" & iDocPrintCount.ToString _
                                    , "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                XtraMessageBox.Show("Number of copies request:iNoCopies=" & iNoCopies.ToString _
                                    & vbCrLf & "Prompt flag is set to:" & bPromptUser.ToString _
                                    & vbCrLf & "Adjusted number of copies=" & iDocPrintCount.ToString _
                                    , "Print Debug", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                    ' Zero or negative counts, such as from an order quantity of 0 or a DocNumber
                    ' of 0, are raised to one copy.
                    If iDocPrintCount <= 0 Then
                        iDocPrintCount = 1
                    End If
                    ' A non-blank PaperSize set on this instance overrides the paper size stored
                    ' with the document's printer.
                    Dim sPaperSize As String = oDocPrinter.PaperSize.Trim
                    If c_sPaperSize.Trim <> "" Then
                        sPaperSize = c_sPaperSize
                    End If

                    iReturnCode = DoPrinting(sApplicationPath, _
                                          sLabelName.Trim, _
                                          sLabelOrient.Trim, _
                                          colRptParameters, _
                                          sDocPrinterName, _
                                          iDocPrintCount, _
                                          sPaperSize, _
                                          bCollated, _
                                          sRtnErrMsg)
                    If iReturnCode <> 0 Then
                        Return iReturnCode
                    End If

                End If
            Next
        Catch ex As Exception
            sRtnErrMsg = "PrintDocuments:" & ex.Message & " : " & sStep
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Reports through bRequiresPrompt whether any document the rule tables pick for this doc type,
    ''' customer and item has PromptFor set. It resolves customer type and product category itself,
    ''' then tries customer, customer-type, item and category rules in that order. bRequiresPrompt
    ''' is only ever set to True, so a False result is the caller's own value. It uses the prepared
    ''' commands without calling CreateQueries, so a print or GetDefaultDocuments call must have run
    ''' on this instance first.
    ''' </summary>
    Public Function CheckForPromptRequirement(ByVal sDocType As String, _
                                             ByVal sItemNo As String, _
                                             ByVal sCustomerNo As String, _
                                             ByVal dOrderQty As Double, _
                                             ByVal eCarrierType As Fenbenex.AllSystem.cDocuments.CarrierTypeEnum, _
                                             ByRef bRequiresPrompt As Boolean, _
                                             ByRef sRtnErrMsg As String) As Integer
        Try
            Dim iRetCode As Integer = 0
            Dim sCusttype As String = ""
            Dim sProdCat As String = ""
            'Get Customer Type
            sDocType = sDocType.Trim.ToUpper
            If sCustomerNo.Trim <> "" Then
                c_oCmdGetCustType.Parameters("@customer").Value = sCustomerNo

                iRetCode = c_oSqlProcessor.ReturnSingleValue(c_oCmdGetCustType, False, sCusttype, sRtnErrMsg)
                If iRetCode <> 0 Then
                    sRtnErrMsg = "CheckForPromptRequirement:CmdGetCustType:" & sRtnErrMsg
                    Return -1
                End If
                sCusttype = sCusttype.Trim
            End If

            'Get Product Category
            Dim drDataRow As System.Data.DataRow = Nothing
            Dim bRecFound As Boolean = False
            Dim iNoOfCopiesFromItemTable As Integer = 1
            If sItemNo.Trim <> "" Then
                c_oCmdGetProdCat.Parameters("@Item_No").Value = sItemNo
                iRetCode = c_oSqlProcessor.ReturnSingleRow(c_oCmdGetProdCat, False, drDataRow, bRecFound, sRtnErrMsg)
                If iRetCode <> 0 Then
                    sRtnErrMsg = "CheckForPromptRequirement:CmdGetProdCat:" & sRtnErrMsg
                    Return -1
                End If
                If bRecFound Then
                    sProdCat = drDataRow.Item("prod_cat").ToString.Trim
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.Macola Then
                        ' Only Macola supplies cube_qty_per; a null value reads as 1, and anything
                        ' below 1 is raised to 1.
                        iNoOfCopiesFromItemTable = IIf(IsDBNull(drDataRow.Item("cube_qty_per")), 1, drDataRow.Item("cube_qty_per"))
                    End If
                    If iNoOfCopiesFromItemTable < 1 Then
                        iNoOfCopiesFromItemTable = 1
                    End If
                End If
            End If

            'Search for documents with these three and a blank item.
            Dim dsDocs As System.Data.DataSet = Nothing
            Dim bRecordsFound As Boolean = False

            Dim dtLabelCustomerSpecific As System.Data.DataTable = Nothing
            Dim dtLabelCustomerTypeSpecific As System.Data.DataTable = Nothing
            Dim dtLabelItemSpecific As System.Data.DataTable = Nothing
            Dim dtLabelItemCatSpecific As System.Data.DataTable = Nothing
            Dim dtLabelNoQualifiers As System.Data.DataTable = Nothing

            ' The customer number is upper-cased to match the query's comparison against the
            ' upper-cased, left-trimmed stored customer.
            If sCustomerNo.Trim <> "" Then
                With c_oCmdLabelCustomerRead.Parameters
                    .Item("@customer").Value = sCustomerNo.ToUpper
                    .Item("@DocType").Value = sDocType.Trim.ToUpper
                End With

                iRetCode = c_oSqlProcessor.ReturnValues(c_oCmdLabelCustomerRead, False, dsDocs, bRecordsFound, sRtnErrMsg)
                If iRetCode <> 0 Then
                    sRtnErrMsg = "CheckForPromptRequirement:CmdLabelCustomerRead:" & sRtnErrMsg
                    Return -1
                End If
                If bRecordsFound Then
                    dtLabelCustomerSpecific = dsDocs.Tables(0)
                End If
            End If
            ' Each next level runs only while bRecordsFound is still False from the one before.
            ' One matching customer rule therefore hides every type, item and category rule.
            If Not bRecordsFound Then
                If sCusttype.Trim <> "" Then
                    With c_oCmdLabelCustomerTypeRead.Parameters
                        .Item("@Cus_type_cd").Value = sCusttype.ToUpper
                        .Item("@DocType").Value = sDocType.Trim.ToUpper
                    End With
                    iRetCode = c_oSqlProcessor.ReturnValues(c_oCmdLabelCustomerTypeRead, False, dsDocs, bRecordsFound, sRtnErrMsg)
                    If iRetCode <> 0 Then
                        sRtnErrMsg = "CheckForPromptRequirement:CmdLabelCustomerTypeRead:" & sRtnErrMsg
                        Return -1
                    End If
                    If bRecordsFound Then
                        dtLabelCustomerTypeSpecific = dsDocs.Tables(0)
                    End If
                End If
            End If
            If Not bRecordsFound Then
                If sItemNo.Trim <> "" Then
                    With c_oCmdLabelItemRead.Parameters
                        .Item("@Item_No").Value = sItemNo.Trim.ToUpper
                        .Item("@DocType").Value = sDocType.Trim.ToUpper

                    End With
                    iRetCode = c_oSqlProcessor.ReturnValues(c_oCmdLabelItemRead, False, dsDocs, bRecordsFound, sRtnErrMsg)
                    If iRetCode <> 0 Then
                        sRtnErrMsg = "CheckForPromptRequirement:CmdLabelItemRead:" & sRtnErrMsg
                        Return -1
                    End If
                    If bRecordsFound Then
                        dtLabelItemSpecific = dsDocs.Tables(0)
                    End If
                End If

            End If

            If Not bRecordsFound Then
                If sProdCat.Trim <> "" Then
                    With c_oCmdLabelItemCatRead.Parameters
                        .Item("@prod_cat").Value = sProdCat
                        .Item("@DocType").Value = sDocType.Trim.ToUpper
                    End With
                    iRetCode = c_oSqlProcessor.ReturnValues(c_oCmdLabelItemCatRead, False, dsDocs, bRecordsFound, sRtnErrMsg)
                    If iRetCode <> 0 Then
                        sRtnErrMsg = "CheckForPromptRequirement:CmdLabelItemCatRead:" & sRtnErrMsg
                        Return -1
                    End If
                    If bRecordsFound Then
                        dtLabelItemCatSpecific = dsDocs.Tables(0)
                    End If
                End If
            End If
            'Determine if there are just no qualifier records
            If sProdCat.Trim = "" And sCustomerNo.Trim = "" And sItemNo.Trim = "" And sCusttype.Trim = "" Then
                c_oCmdLabelRead.Parameters("@DocType").Value = sDocType.Trim.ToUpper
                iRetCode = c_oSqlProcessor.ReturnValues(c_oCmdLabelRead, False, dsDocs, bRecordsFound, sRtnErrMsg)

                If iRetCode <> 0 Then
                    sRtnErrMsg = "CheckForPromptRequirement:oCmdLabelRead:" & sRtnErrMsg
                    Return -1
                End If
                If bRecordsFound Then
                    dtLabelNoQualifiers = dsDocs.Tables(0)
                End If
            End If


            Dim dTabletoPrint As System.Data.DataTable = Nothing
            Dim bTableFound As Boolean = False
            ' Picks the first non-empty table in the order customer, customer type, item,
            ' category, plain list.
            If Not dtLabelCustomerSpecific Is Nothing Then
                If dtLabelCustomerSpecific.Rows.Count > 0 Then
                    bTableFound = True
                    dTabletoPrint = dtLabelCustomerSpecific
                End If
            End If
            If Not dtLabelCustomerTypeSpecific Is Nothing And bTableFound = False Then
                If dtLabelCustomerTypeSpecific.Rows.Count > 0 Then
                    bTableFound = True
                    dTabletoPrint = dtLabelCustomerTypeSpecific
                End If
            End If
            If Not dtLabelItemSpecific Is Nothing And bTableFound = False Then
                If dtLabelItemSpecific.Rows.Count > 0 Then
                    bTableFound = True
                    dTabletoPrint = dtLabelItemSpecific
                End If
            End If
            If Not dtLabelItemSpecific Is Nothing And bTableFound = False Then
                If dtLabelItemSpecific.Rows.Count > 0 Then
                    bTableFound = True
                    dTabletoPrint = dtLabelItemSpecific
                End If
            End If
            If Not dtLabelItemCatSpecific Is Nothing And bTableFound = False Then
                If dtLabelItemCatSpecific.Rows.Count > 0 Then
                    bTableFound = True
                    dTabletoPrint = dtLabelItemCatSpecific
                End If
            End If
            If Not dtLabelNoQualifiers Is Nothing And bTableFound = False Then
                If dtLabelNoQualifiers.Rows.Count > 0 Then
                    bTableFound = True
                    dTabletoPrint = dtLabelNoQualifiers
                End If
            End If
            'Check if there is anything to print
            If bTableFound Then
            Else
                Return 0
            End If

            Dim collPrinter As New Collection
            If dTabletoPrint.Rows.Count = 0 Then
                Return 0
            End If

            ' start 1.4 Task 607 - Add Repeating Of Reports/Labels by quantity of the item by Pack Quantity
            Dim sLabelName As String
            Dim sLabelOrient As String
            Dim iDocPrintCount As Integer = 1
            Dim bPromptUser As Boolean = False
            Dim iQueryNumOfCopies As Integer = 0
            Dim sLocalPath As String
            ' Returns 0 with bRequiresPrompt True at the first row flagged PromptFor, whether or
            ' not that row is carton-based.
            For Each dataRow As DataRow In dTabletoPrint.Rows
                sLabelName = dataRow.Item("DocumentName").ToString.Trim
                sLabelOrient = dataRow.Item("Orientation").ToString.Trim
                Dim bCalcCarton As Boolean = IIf(IsDBNull(dataRow.Item("CalcCarton")), False, dataRow.Item("CalcCarton"))
                sLocalPath = IIf(IsDBNull(dataRow.Item("fullPath")), "", dataRow.Item("fullPath").ToString.Trim.ToUpper)

                bPromptUser = IIf(IsDBNull(dataRow.Item("PromptFor")), False, dataRow.Item("PromptFor"))
                iQueryNumOfCopies = IIf(IsDBNull(dataRow.Item("DocNumber")), 1, dataRow.Item("DocNumber"))

                If bCalcCarton Then
                    If iNoOfCopiesFromItemTable <= 0 Then
                        iNoOfCopiesFromItemTable = 1
                    End If
                    iDocPrintCount = CInt(dOrderQty / iNoOfCopiesFromItemTable)
                    If dOrderQty / iNoOfCopiesFromItemTable > iDocPrintCount Then
                        iDocPrintCount = iDocPrintCount + 1
                    End If
                    If bPromptUser Then
                        bRequiresPrompt = True
                        Return 0
                    End If
                Else
                    iDocPrintCount = iQueryNumOfCopies
                    If bPromptUser Then
                        bRequiresPrompt = True
                        Return 0
                    End If
                End If

            Next
            ' end 1.4 Task 607

            Return 0
        Catch ex As Exception
            sRtnErrMsg = "CheckForPromptRequirement:" & ex.Message
            CheckForPromptRequirement = -1
        End Try
    End Function
    ''' <summary>
    ''' Walks the installed printers and returns the first whose settings report IsDefaultPrinter.
    ''' It returns an empty string when none is the default. On an exception it shows a message box
    ''' and also returns an empty string. Appending an empty string turns a Nothing name into an
    ''' empty one.
    ''' </summary>
    Public Shared Function DefaultPrinterName() As String
        Dim oPrintSettings As New System.Drawing.Printing.PrinterSettings
        Dim sTestPrinterName As String = ""
        Dim bPrinterFound As Boolean = False
        Try
            For Each sTestPrinterName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                oPrintSettings.PrinterName = sTestPrinterName
                If oPrintSettings.IsDefaultPrinter Then
                    bPrinterFound = True
                    Return oPrintSettings.PrinterName & ""
                End If
            Next
            If bPrinterFound = False Then
                Return ""
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error trying to determine the default printer:" & ex.Message, "Fenbenex", _
               MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        Finally
            oPrintSettings = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes the data set as DocPrinters.xml in an existing folder, replacing any earlier file. A
    ''' missing folder returns -1 without creating it, and success returns the Integer default 0.
    ''' </summary>
    Public Function SaveDocPrinterDataSet(ByVal dsDocPrinter As System.Data.DataSet, _
                                          ByVal sPath As String, _
                                          ByRef sRtnErrMsg As String) As Integer


        Try
            If System.IO.Directory.Exists(sPath) Then
                dsDocPrinter.WriteXml(sPath & "\DocPrinters.xml")
            Else
                sRtnErrMsg = "Save to path could not be found:" & sPath
                Return -1
            End If

        Catch ex As Exception
            sRtnErrMsg = "Error saving printer document association file:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Adds parent rows to the caller's tree table: one for each wspkgtype row whose 'PKG' plus
    ''' pkg_type doc type is not present yet, then INV (Invoices) and SHD (Bill of lading) if they
    ''' are absent. Each new row gets ParentID NONE and an ID ending in _PARENT. The table must
    ''' already have Doctype, DocName, ParentID and ID columns. Example: pkg_type CTN not yet listed
    ''' adds Doctype PKGCTN with ID PKGCTN_PARENT.
    ''' </summary>
    Private Function GetDocumentTypeDataTableV4(ByRef bRtnRecFound As Boolean, _
                                                ByRef dtRtnDocumentTypesAndDocs As System.Data.DataTable, _
                                                 ByRef sRtnErrMsg As String) As Integer
        Dim sCmdText As String = "select 'PKG' + pkg_type as [pkg_type], description, displayDesc, ID from wspkgtype order by pkg_type"
        Dim dtDocTypeData As New System.Data.DataTable
        Dim bRecFound As Boolean = False
        Dim sErrMsg As String = ""
        Dim dtRow As System.Data.DataRow
        Dim bFoundDocTYPE As Boolean = False
        If c_oSqlProcessor.ReturnValues(sCmdText, False, dtDocTypeData, bRecFound, sErrMsg) <> 0 Then
            sRtnErrMsg = "Error reading wspkgtype table:" & sErrMsg
            Return -1
        End If
        If bRecFound Then
            For Each dtDataRow As DataRow In dtDocTypeData.Rows
                bFoundDocTYPE = False
                For Each dtDocDataRow As DataRow In dtRtnDocumentTypesAndDocs.Rows
                    If dtDocDataRow.Item("Doctype").ToString.Trim.ToUpper = dtDataRow.Item("pkg_type").ToString.Trim.ToUpper Then
                        bFoundDocTYPE = True
                        Exit For
                    End If
                Next
                If bFoundDocTYPE = False Then
                    dtRow = dtRtnDocumentTypesAndDocs.NewRow

                    dtRow.Item("Doctype") = dtDataRow.Item("pkg_type").ToString.Trim.ToUpper
                    dtRow.Item("DocName") = dtDataRow.Item("description").ToString
                    dtRow.Item("ParentID") = "NONE"
                    dtRow.Item("ID") = dtDataRow.Item("pkg_type").ToString.Trim.ToUpper & "_PARENT"
                    dtRtnDocumentTypesAndDocs.Rows.Add(dtRow)
                End If
            Next

        End If
        bFoundDocTYPE = False
        For Each dtDocDataRow As DataRow In dtRtnDocumentTypesAndDocs.Rows
            If dtDocDataRow.Item("Doctype").ToString.Trim.ToUpper = "INV" Then
                bFoundDocTYPE = True
                Exit For
            End If
        Next
        If bFoundDocTYPE = False Then
            dtRow = dtRtnDocumentTypesAndDocs.NewRow

            dtRow.Item("Doctype") = "INV"
            dtRow.Item("DocName") = "Invoices"
            dtRow.Item("ParentID") = "NONE"
            dtRow.Item("ID") = "INV_PARENT"

            dtRtnDocumentTypesAndDocs.Rows.Add(dtRow)
        End If
        bFoundDocTYPE = False
        For Each dtDocDataRow As DataRow In dtRtnDocumentTypesAndDocs.Rows
            If dtDocDataRow.Item("Doctype").ToString.Trim.ToUpper = "SHD" Then
                bFoundDocTYPE = True
                Exit For
            End If
        Next
        If bFoundDocTYPE = False Then
            dtRow = dtRtnDocumentTypesAndDocs.NewRow

            dtRow.Item("Doctype") = "SHD"
            dtRow.Item("DocName") = "Bill of lading"
            dtRow.Item("ParentID") = "NONE"
            dtRow.Item("ID") = "ISHD_PARENT"
            dtRtnDocumentTypesAndDocs.Rows.Add(dtRow)
        End If
    End Function
    ''' <summary>
    ''' Returns every package doc type with its description: PKG plus each wspkgtype code, plus
    ''' PKGINV, PKGMBOL and PKGBOL. UNION drops duplicate pairs, and the list is sorted by PkgType.
    ''' On a query error a message box is shown and the table is returned as filled so far; on an
    ''' exception the function returns Nothing.
    ''' </summary>
    Public Function GetListOfAllValidPP4DocTypes() As System.Data.DataTable
        Try
            Dim sCmdText As String = ""
            sCmdText = "select RTRIM('PKG' + pkg_type) as [PkgType], Description from wspkgtype "
            sCmdText = sCmdText & "Union "
            sCmdText = sCmdText & "select 'PKGINV' as [PkgType], 'Invoices' as [Description] "
            sCmdText = sCmdText & "Union "
            sCmdText = sCmdText & "select 'PKGMBOL' as [PkgType], 'Master BOL' as [Description] "
            sCmdText = sCmdText & "Union "
            sCmdText = sCmdText & "select 'PKGBOL' as [PkgType], 'BOL' as [Description] "
            sCmdText = sCmdText & "order by [PkgType]"
            Dim dtDataTable As New System.Data.DataTable
            Dim sErrMsg As String = ""
            Dim bRecFound As Boolean = False
            If c_oSqlProcessor.ReturnValues(sCmdText, False, dtDataTable, bRecFound, sErrMsg) <> 0 Then
                XtraMessageBox.Show("Error building Doc Type data table:" & sErrMsg, "Fenbenex", _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return dtDataTable
            End If
            Return dtDataTable
        Catch ex As Exception
            XtraMessageBox.Show("Error building Doc Type data table:" & ex.Message, "Fenbenex", _
                                                  MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function

    ''' <summary>
    ''' Sets bRtnIsValid to whether a wsDocuments row exists for the trimmed doc type and name. It
    ''' returns -1 only when the lookup itself fails.
    ''' </summary>
    Public Function IsValidDoc(ByVal sDocType As String, _
                               ByVal sDocName As String, _
                               ByRef bRtnIsValid As Boolean, _
                               ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sCmdText As String
            Dim oCmd As System.Data.SqlClient.SqlCommand
            sCmdText = "select * from wsDocuments where DocType = @DocType and DocumentName = @DocumentName"
            oCmd = New System.Data.SqlClient.SqlCommand(sCmdText)
            With oCmd.Parameters
                .Clear()
                .Add("@DocType", SqlDbType.Char).Value = sDocType.Trim
                .Add("@DocumentName", SqlDbType.Char).Value = sDocName.Trim
            End With

            Dim drRow As System.Data.DataRow = Nothing
            If c_oSqlProcessor.ReturnSingleRow(oCmd, False, drRow, bRtnIsValid, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "IsValidDoc:" & sRtnErrMsg
                Return -1
            End If
        Catch ex As Exception
            sRtnErrMsg = "IsValidDoc:" & ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Lists the documents for the PKGINV, PKGMBOL and PKGBOL types plus every PKG-prefixed package
    ''' type, each with a blank Printer and a PrimaryOutput of 'S'. A failed query shows a message
    ''' box and returns -1.
    ''' </summary>
    Public Function GetDocumentsDataTable(ByRef p_bRtnRecFound As Boolean, _
                                            ByRef dtRtnDocuments As System.Data.DataTable) As Integer
        Dim sCmdText As String = ""
        Dim sErrMsg As String = ""
        sCmdText = "select RTRIM(DocType) as [DocType], DocumentName, '' as Printer,'S' as PrimaryOutput, ID from wsDocuments "
        sCmdText = sCmdText & "where doctype in ('PKGINV','PKGMBOL', 'PKGBOL') "
        sCmdText = sCmdText & "union "
        sCmdText = sCmdText & "select RTRIM(DocType) as [DocType], DocumentName,'' as Printer,'S' as PrimaryOutput, ID from wsDocuments "
        sCmdText = sCmdText & "where doctype in (select 'PKG' + pkg_type from wspkgtype) "
        sCmdText = sCmdText & "ORDER BY DOCTYPE "
        If c_oSqlProcessor.ReturnValues(sCmdText, False, dtRtnDocuments, p_bRtnRecFound, sErrMsg) <> 0 Then
            XtraMessageBox.Show("Error building defined document data table:" & sErrMsg, "Fenbenex", _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Always hands back a new data set, filled from DocPrintersV4.xml when that file exists.
    ''' bRtnFound is only ever set to True, so False means the file was absent or is the caller's
    ''' initial value. Read errors are shown in a message box, and the partly filled set is
    ''' returned.
    ''' </summary>
    Public Function ReadExistingDocumentPrinterDataSetV4(ByVal sPath As String, _
                                                      ByRef bRtnFound As Boolean, _
                                                      ByRef dsRtnDocPrinters As System.Data.DataSet) As Integer

        Try
            dsRtnDocPrinters = New System.Data.DataSet
            If System.IO.File.Exists(sPath & "\DocPrintersV4.xml") Then
                bRtnFound = True
                dsRtnDocPrinters.ReadXml(sPath & "\DocPrintersV4.xml")
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error reading the Document printer association file." & vbCrLf _
                                & sPath & "\DocPrintersV4.xml" & vbCrLf _
                                & ex.Message, "Fenbenex", _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Returns a new, empty version-4 data set holding the DocumentsPrinter and LabelPrinters
    ''' tables.
    ''' </summary>
    Public Function GetDocumentPrinterDataSetV4(ByVal sPath As String, _
                                              ByRef dsRtnDocPrinters As System.Data.DataSet) As Integer

        dsRtnDocPrinters = CreateEmptyDocumentPrinterDataSet(True)
        If dsRtnDocPrinters.Tables.Count <= 1 Then
            AddEmptyDataTableToDataSet(True, dsRtnDocPrinters)
        End If

        Return 0

    End Function
    ''' <summary>
    ''' Loads DocPrinters.xml from sPath, or starts an empty non-version-4 set. It then adds a
    ''' DocumentsPrinter row for each PAL, CAL, INV, SHD or SHPL document not already listed,
    ''' matching doc type and name case-insensitively; new rows are gathered during the scan and
    ''' added after it. Finally every row gets a sequential ID from 1 and its changes are accepted.
    ''' Example: three saved rows plus two new documents end with IDs 1 to 5.
    ''' </summary>
    Public Function GetDocPrinterDataSet(ByVal sPath As String) As System.Data.DataSet
        Dim oDP As New DataStructures.DocumentPrinters

        'If the file does not exists then just create an empty
        'DataSet and code the return values based on the values
        'coming back from the stored database procedure.
        Dim dsDocPrinter As New System.Data.DataSet
        If System.IO.File.Exists(sPath & "\DocPrinters.xml") Then
            dsDocPrinter.ReadXml(sPath & "\DocPrinters.xml")
        Else
            dsDocPrinter = CreateEmptyDocumentPrinterDataSet(False)
        End If

        'Find the actual documents
        Dim sCmdText As String = ""
        sCmdText = "select DOCTYPE, DocumentName, ID from wsDocuments "
        sCmdText = sCmdText & "where doctype in ('PAL','CAL','INV','SHD', 'SHPL') ORDER BY DOCTYPE"
        Dim dtDocTable As New System.Data.DataTable
        Dim bRecFound As Boolean = False
        Dim sErrMsg As String = ""
        ' If the document query fails, the loaded or empty set is still renumbered and returned.
        If c_oSqlProcessor.ReturnValues(sCmdText, False, dtDocTable, bRecFound, sErrMsg) = 0 Then
            Dim dtRow As System.Data.DataRow
            Dim bFoundRecord As Boolean = False
            Dim sDocType As String = ""
            Dim sDocName As String = ""
            Dim sTypeValue As String = ""
            Dim oColl As New Collection
            For Each dtDataRow As DataRow In dtDocTable.Rows
                sDocType = dtDataRow.Item("DocType").ToString.Trim.ToUpper
                sDocName = dtDataRow.Item("DocumentName").ToString.Trim.ToUpper
                sTypeValue = dtDataRow.Item("ID").ToString.Trim.ToUpper

                'Look for existing record
                bFoundRecord = False
                If dsDocPrinter.Tables.Count > 0 Then
                    For Each dtDocDataRow As DataRow In dsDocPrinter.Tables("DocumentsPrinter").Rows
                        If dtDocDataRow.Item("doctype").ToString.Trim.ToUpper = sDocType Then
                            If dtDocDataRow.Item("DocName").ToString.Trim.ToUpper = sDocName Then
                                bFoundRecord = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If bFoundRecord = False Then
                    oColl.Add(dtDataRow)
                End If
            Next

            'Add records 
            If dsDocPrinter.Tables.Count > 0 Then
                For Each dtDataRow As DataRow In oColl
                    dtRow = dsDocPrinter.Tables("DocumentsPrinter").NewRow

                    dtRow.Item("Doctype") = dtDataRow.Item("DocType").ToString
                    dtRow.Item("DocName") = dtDataRow.Item("DocumentName").ToString

                    dsDocPrinter.Tables("DocumentsPrinter").Rows.Add(dtRow)
                Next
            End If
        End If
        Dim iCounter As Short = 0
        If dsDocPrinter.Tables.Count > 0 Then
            'Set IDs to make unique index
            For Each dtDataRow As DataRow In dsDocPrinter.Tables("DocumentsPrinter").Rows
                iCounter = iCounter + 1
                dtDataRow.Item("ID") = iCounter
                dtDataRow.Table.AcceptChanges()
            Next
        End If
        Return dsDocPrinter
    End Function


#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Prints one document file from sLocalPath through a new Report. It sets the document kind
    ''' from the extension, then the printer, destination, paper size, collation, connection values,
    ''' orientation and parameters, and calls ShowReport. The Finally block clears the email
    ''' recipients and disposes the Report on every path, including the early exit for an absent
    ''' file.
    ''' </summary>
    Private Function DoPrinting(ByVal sLocalPath As String, _
                                    ByVal sDocumentToPrint As String, _
                                    ByVal sOrientation As String, _
                                    ByVal colRptParameters As DataStructures.DocumentParameters, _
                                    ByVal sLinkedPrinter As String, _
                                    ByVal iNoOfCopies As Short, _
                                    ByVal sPaperSize As String, _
                                    ByVal bCollated As Boolean, _
                                    ByRef sRtnErrMsg As String) As Integer

        Dim sNicelabelToUseVersion As String = GetNiceLabelVerToUse()
        Dim NewReport = New Fenbenex.AllPrint.Report
        NewReport.NiceLabelVerToUse = sNicelabelToUseVersion

        Try
            Dim dsReportData As New System.Data.DataSet
            '- determine the type of document to be printed
            Dim eDocType As Report.DocumentTypeEnum = DocumentTypeEnum.PDFReport

            Try
                ' LBL files are treated as NiceLabel documents and WLB files as ZPL documents;
                ' every other extension, and any error while checking, means a PDF report.
                If sDocumentToPrint.Length > 3 Then
                    If sDocumentToPrint.Substring(sDocumentToPrint.Length - 3, 3).ToUpper = "LBL" Then
                        eDocType = DocumentTypeEnum.NiceLabelReport
                    ElseIf sDocumentToPrint.Substring(sDocumentToPrint.Length - 3, 3).ToUpper = "WLB" Then
                        eDocType = DocumentTypeEnum.ZPLReport
                    End If
                End If
            Catch ex As Exception
                eDocType = DocumentTypeEnum.PDFReport
            End Try

            ' NiceLabel documents always go to the default printer destination. The change is
            ' stored in c_eDestination, so it also applies to later documents that do not reset
            ' it.
            If eDocType = DocumentTypeEnum.NiceLabelReport Then
                c_eDestination = DestinationEnum.crDTDefault
            End If

            ' A blank linked printer leaves the Report's printer at its own default.
            If sLinkedPrinter.Trim <> "" Then
                NewReport.PrinterName = sLinkedPrinter
            End If
            NewReport.ScreenTitle = c_sScreenTitle

            Select Case c_eDestination
                Case 1 '- DestinationEnum.crDTDefault
                Case 2 '- DestinationEnum.crDTScreen
                Case 3 '- DestinationEnum.crDTWebRequestStream
                Case 4 '- DestinationEnum.crDTMail
                ' Any destination value outside 1 through 4 becomes the screen, and that choice is
                ' stored on the instance as well.
                Case Else
                    'if no valid destination has been selected then default to Print to Screen on the Load.
                    c_eDestination = DestinationEnum.crDTScreen
            End Select
            NewReport.Destination = c_eDestination
            NewReport.PaperSizeDefinedValue = sPaperSize
            If c_sPrinterName.Trim = "" Then
                c_sPrinterName = c_sDefaultPrinter
            End If
            NewReport.Collated = bCollated

            Dim ConnectionValues As cConnectionValues

            ' Copies the four connection values set through the Friend properties into the
            ' Report's connection settings.
            With NewReport.ReportProperties
                ConnectionValues = .ConnectionValues
                ConnectionValues.Database = c_sCurrentDataBase
                ConnectionValues.Password = c_sCurrentPassword
                ConnectionValues.Server = c_sCurrentServer 'V4.2In
                ConnectionValues.UserName = c_sCurrentUser
            End With

            Dim sErrMsg As String = ""

            ' The file must exist as sLocalPath, a backslash and the file name, for example
            ' C:\App\Packing.RPT; otherwise the method returns -1 and nothing prints.
            If File.Exists(sLocalPath & "\" & sDocumentToPrint) Then
            Else
                sRtnErrMsg = sLocalPath & "\" & sDocumentToPrint & "  does not exist."
                DoPrinting = -1
                Exit Function
            End If

            Dim sWorkOrient As String = sOrientation.ToUpper
            ' Orientation text is matched case-insensitively. Anything but PORTRAIT or LANDSCAPE,
            ' including blank, uses the report's default orientation.
            Select Case sWorkOrient
                Case "PORTRAIT"
                    NewReport.ReportProperties.PaperOrientation = ReportProperties.PaperOrientationEnum.crPortrait
                Case "LANDSCAPE"
                    NewReport.ReportProperties.PaperOrientation = ReportProperties.PaperOrientationEnum.crLandscape
                Case Else
                    NewReport.ReportProperties.PaperOrientation = ReportProperties.PaperOrientationEnum.crDefaultPaperOrientation
            End Select
            For Each docParameter As DataStructures.DocumentParameter In colRptParameters
                ' A SCHEMA parameter is rewritten before assignment: on SAP to the database name
                ' plus .DBO, and on HANA to the current HANA database in upper case. Other systems
                ' keep the caller's value.
                If docParameter.ParameterName.ToString.ToUpper = "SCHEMA" Then
                    Select Case c_oSqlProcessor.SystemType
                        Case TrxEnums.SystemType.SAP
                            docParameter.ParameterValue = c_sCurrentDataBase.Trim & ".DBO"
                        Case TrxEnums.SystemType.HANA
                            docParameter.ParameterValue = c_oSqlProcessor.HANACurrentDatabase.ToUpper.Trim
                        Case Else
                            ' Crystal Report requires a schema, even if blank when passed to OLEDB mechanism
                    End Select
                End If
                ' Errors from AssignParameter land in sErrMsg but do not stop printing; ShowReport
                ' reuses the same variable for its own message.
                NewReport.AssignParameter(docParameter.ParameterName.ToString, docParameter.ParameterValue, _
                                          sErrMsg)

            Next

            NewReport.ReportProperties.ReportFullName = sDocumentToPrint
            NewReport.NumberOfCopies = iNoOfCopies
            NewReport.FromBrowser = c_bFromBrowser
            NewReport.PrintJobID = c_sPrintJobID
            NewReport.ApplicationName = ApplicationName
            NewReport.UserName = c_sCurrentUser
            If NewReport.ShowReport(sLocalPath, c_oSqlProcessor.SystemType.ToString(), sErrMsg) <> 0 Then
                sRtnErrMsg = "Error Printing Document:" & sDocumentToPrint & ":" & sErrMsg
                Return -1
            Else
                ' Print to screen tpical output path of archieved documents for web reports
                c_sPrintToScreenOutputPath = NewReport.PrintToScreenOutputPath

                ' Only ZPL documents sent to the screen open the preview here, and only when
                ' HidePrintPreview is False.
                If eDocType = DocumentTypeEnum.ZPLReport AndAlso c_eDestination = DestinationEnum.crDTScreen AndAlso Me.HidePrintPreview = False Then
                    Using ppreview As New frmPrintPreview
                        ppreview.DisplaySettings = PrintPreviewSettings
                        ppreview.PreviewPath = NewReport.PrintToScreenOutputPath
                        ppreview.LoadAllPreviewDocumentsFromPath()
                        ppreview.DeletePreviewPathOnExit = True
                        ppreview.ShowDialog()
                    End Using

                End If
            End If

            Return 0

        Catch ex As Exception
            sRtnErrMsg = "Error Printing Documents:" & ex.Message
            Return -1
        Finally
            NewReport.EmailParameters.ClearAllRecipients()
            NewReport.Dispose()
        End Try
    End Function

    'This routine will add an empty DataTable to the passed in DataSet
    'Also, if it already exists it will not be added a second time.
    Private Function AddEmptyDataTableToDataSet(ByVal bVersion4 As Boolean, _
                                                ByVal dsDocPrinter As System.Data.DataSet) As System.Data.DataSet
        Dim dtCustomers As System.Data.DataTable
        ' DocumentsPrinter gets DocType, DocName, Printer, ID and ParentID columns, with
        ' empty-string defaults on the last three; an existing table of that name is left as it
        ' is.
        If Not dsDocPrinter.Tables.Contains("DocumentsPrinter") Then
            dsDocPrinter.Tables.Add("DocumentsPrinter")
            dtCustomers = dsDocPrinter.Tables("DocumentsPrinter")
            dtCustomers.Columns.Add("DocType")
            dtCustomers.Columns.Add("DocName")
            dtCustomers.Columns.Add("Printer").DefaultValue = ""
            dtCustomers.Columns.Add("ID").DefaultValue = ""
            dtCustomers.Columns.Add("ParentID").DefaultValue = ""
            ' Version 4 also adds an OutputToScreen column defaulting to S.
            If bVersion4 Then
                dtCustomers.Columns.Add("OutputToScreen").DefaultValue = "S"
            End If
        End If
        Dim dtLabelPrinters As System.Data.DataTable
        ' Version 4 also ensures a LabelPrinters table and appends one row each for UPS, FEDEX and
        ' USPS on every version-4 call.
        If bVersion4 Then
            If Not dsDocPrinter.Tables.Contains("LabelPrinters") Then
                dsDocPrinter.Tables.Add("LabelPrinters")
                dtLabelPrinters = dsDocPrinter.Tables("LabelPrinters")
                dtLabelPrinters.Columns.Add("Carrier")
                dtLabelPrinters.Columns.Add("LabelType").DefaultValue = ""
                dtLabelPrinters.Columns.Add("Manifest").DefaultValue = ""
                dtLabelPrinters.Columns.Add("LabelPrinter").DefaultValue = ""
            End If
            Dim CurrentRow2 = dtLabelPrinters.NewRow
            CurrentRow2.Item("Carrier") = "UPS"
            dtLabelPrinters.Rows.Add(CurrentRow2)
            CurrentRow2 = dtLabelPrinters.NewRow
            CurrentRow2.Item("Carrier") = "FEDEX"
            dtLabelPrinters.Rows.Add(CurrentRow2)
            CurrentRow2 = dtLabelPrinters.NewRow
            CurrentRow2.Item("Carrier") = "USPS"
            dtLabelPrinters.Rows.Add(CurrentRow2)
        End If

        Return dsDocPrinter
    End Function
    ''' <summary>
    ''' Returns a new data set holding only the empty tables built by AddEmptyDataTableToDataSet.
    ''' </summary>
    Private Function CreateEmptyDocumentPrinterDataSet(ByVal bVersion4 As Boolean) As System.Data.DataSet

        Dim dsDocPrinter As New System.Data.DataSet
        AddEmptyDataTableToDataSet(bVersion4, dsDocPrinter)
        Return dsDocPrinter

    End Function

    ''' <summary>
    ''' Only code in this assembly can create instances with New. The constructor gives
    ''' PrintPreviewSettings a new settings object, so the preview windows receive a non-Nothing
    ''' value unless a caller replaces it.
    ''' </summary>
    Friend Sub New()
        Me.PrintPreviewSettings = New PrintPreviewDisplaySettngs()
    End Sub

    ''' <summary>
    ''' Holds no resources of its own; it only records that disposal happened, so repeated calls do
    ''' nothing further.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
