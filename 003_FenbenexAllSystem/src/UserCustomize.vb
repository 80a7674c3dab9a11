Imports DevExpress.XtraEditors
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Xml
Imports DevExpress.Data.Filtering
Imports TRXSYS = Fenbenex.AllSystem
Imports System.IO

''' <title>UserCustomize</title>
Public Class UserCustomize
    Implements IDisposable

    ''' <summary>
    ''' The processor that runs every command; it starts on the company database and can be swapped
    ''' through SqlProcessor. Its SystemType decides, in CreateQueries, whether ID parameters are
    ''' UniqueIdentifier or NVarChar(36), and, in each method, whether a Guid or its upper-case text
    ''' is assigned.
    ''' </summary>
    Private c_oSqlProcessor As New cSqlProcessor(TrxEnums.DatabaseType.CompanyData)
    ''' <summary>
    ''' Every command field below is reused across calls: CreateQueries sets its text and clears and
    ''' re-adds its parameters each time it runs, so any value assigned before CreateQueries is
    ''' lost.
    ''' </summary>
    Private c_cmdReadMisc As SqlCommand = New SqlCommand
    Private c_cmdHeaderMiscUpdate As SqlCommand = New SqlCommand
    Private c_cmdDeleteAll As SqlCommand = New SqlCommand
    Private c_cmdDeleteByLayoutID As SqlCommand = New SqlCommand
    Private c_cmdDeleteDetailOnlyAll As SqlCommand = New SqlCommand
    Private c_cmdHeaderInsert As SqlCommand = New SqlCommand
    Private c_cmdHeaderMiscInsert As SqlCommand = New SqlCommand
    Private c_cmdHeaderFullUpdate As SqlCommand = New SqlCommand
    Private c_cmdHeaderDelete As SqlCommand = New SqlCommand
    Private c_cmdHeaderRead As SqlCommand = New SqlCommand
    Private c_cmdHeaderStream4Read As SqlCommand = New SqlCommand
    Private c_cmdRead As SqlCommand = New SqlCommand
    Private c_cmdReadWithRoleLogic As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Set by SaveLayout just before the insert executes, so it holds the ID of the last save
    ''' attempted on this instance, even when that insert then fails.
    ''' </summary>
    Private c_sLastLayoutIDSaved As String
    Private c_cmdReadByProIdLayoutName As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Compared with MemoryStream.Length, so the limit counts bytes of serialized layout text:
    ''' 30,000,000 bytes, about 28.6 MiB.
    ''' </summary>
    Const c_iLAYOUT_SIZE_LIMIT As Integer = 30000000
    Private c_sLocalConnStr As String = ""
    ''' <summary>
    ''' When non-empty, SaveLayout deletes the row with exactly this LayoutID and reinserts under
    ''' the same ID, instead of matching by name and process. It is kept trimmed and upper-case, and
    ''' nothing in this class clears it, so later saves on the same instance keep targeting the same
    ''' row.
    ''' </summary>
    Private c_sOriginalLayoutID As String = ""

    ''' <summary>
    ''' Schema prefix spliced as text into the role query by CreateQueries; SqlProcessor,
    ''' RestoreLayout and SaveLayout reset it from SystemType before queries are built.
    ''' </summary>
    Private c_sWISYSDB As String = "FENBENEX.dbo"

    ''' <summary>
    ''' SaveLayout turns these values into the three-letter Type column: Grid→GRD, VertGrid→VGR,
    ''' Search→SRC, Dialog→DLG, PivotGrid→PVT, Graph→GRP, Panel→PNL, Calendar→CAL, FormBuilder→FBL,
    ''' AgilityTrxScreen→SCR. Dashboard and TreeList have no mapping and are stored as UNK.
    ''' </summary>
    Public Enum LayoutTypes As Integer

        Grid = 1
        VertGrid = 2
        Search = 3
        Dialog = 4
        PivotGrid = 5
        Graph = 6
        Panel = 7
        Calendar = 8
        Dashboard = 9
        TreeList = 10
        FormBuilder = 99
        AgilityTrxScreen = 1000

    End Enum

    ''' <summary>
    ''' Friend, so only code in the same assembly can create an instance; the field initializers do
    ''' all setup, and the command texts are built later by CreateQueries.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Holds the text form produced by Guid.ToString, which is lower-case, whereas rows on
    ''' non-SQL-Server systems store the same ID upper-case.
    ''' </summary>
    Public ReadOnly Property LastLayoutIDSaved() As String
        Get
            Return Me.c_sLastLayoutIDSaved
        End Get
    End Property

    ''' <summary>
    ''' Nothing is ignored and leaves the previous ID in place; an empty or blank string clears it,
    ''' because it trims to "". Any other value is stored trimmed and upper-cased.
    ''' </summary>
    Public WriteOnly Property OriginalLayoutID() As String
        Set(ByVal value As String)
            If value Is Nothing = False Then
                c_sOriginalLayoutID = value.Trim.ToUpper
            End If

        End Set
    End Property

#Region " Public Properties "
    ''' <summary>
    ''' Besides replacing the processor, this sets the schema prefix that CreateQueries puts into
    ''' the role query: "FENBENEX" on HANA, "FENBENEX.dbo" otherwise.
    ''' </summary>
    Friend WriteOnly Property SqlProcessor() As TRXSYS.cSqlProcessor
        Set(ByVal Value As TRXSYS.cSqlProcessor)
            ' Swapping the processor changes SystemType, which CreateQueries reads on its next run
            ' to choose the parameter types of every shared command.
            c_oSqlProcessor = Value
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.HANA Then
                c_sWISYSDB = "FENBENEX"
            Else
                c_sWISYSDB = "FENBENEX.dbo"
            End If
        End Set
    End Property
#End Region

#Region " Restore Changes (private File system only) "
    ''' <summary>
    ''' Reads one wsLayout row by name and process ID and turns its text columns into MemoryStreams
    ''' for the caller's controls. Each ByRef stream is replaced only when its column holds a
    ''' non-empty string; a NULL column leaves the caller's stream as passed, and the RestoreChanges
    ''' overloads pass empty ones so they can test Length = 0. Stream5 holds XML that is loaded into
    ''' dtMiscData, which must therefore be an existing table when that column has content. Returns
    ''' 0 by falling through on success, and -1 on a read failure, a missing row or any exception.
    ''' </summary>
    Private Function RestoreLayout(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sLangCode As String, ByRef oRtnLayoutStream As System.IO.MemoryStream, ByRef oRtnLayoutStream2 As System.IO.MemoryStream, ByRef oRtnLayoutStream3 As System.IO.MemoryStream, ByRef oRtnLayoutStream4 As System.IO.MemoryStream, ByRef oRtnAppearenceStream As System.IO.MemoryStream, ByRef oRtnAppearenceStream2 As System.IO.MemoryStream, ByRef oRtnDockPanelStream As System.IO.MemoryStream, ByVal dtMiscData As DataTable, ByRef bRtnRecordFound As Boolean, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer
        Dim dtRow As DataRow

        Dim bDebug As Boolean = False
        If bDebug Then MsgBox("Beginning of RestoreLayout function")
        Try
            '*** Init output
            bRtnRecordFound = False

            ' Refreshed here because CreateQueries, called next, splices this prefix into the role
            ' query text.
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.HANA Then
                c_sWISYSDB = "FENBENEX"
            Else
                c_sWISYSDB = "FENBENEX.dbo"
            End If

            '********************************************************************************************
            '* Create SQL statements
            '********************************************************************************************
            CreateQueries()

            ' Read the requested layout or view id settings
            If sLayoutName.Trim = "" Then
                ' A blank name fails before any query runs; a Nothing name throws on Trim and
                ' reaches the Catch, which also returns -1.
                sRtnErrMsg = "UserCustomize:RestoreChanges:Must enter LayoutName"
                If bDebug Then MsgBox("RestoreLayout-1:" + sRtnErrMsg)
                Return -1
            End If

            '*** Assign parameter values
            With c_cmdHeaderRead.Parameters
                ' The name is matched trimmed and upper-cased, the form SaveLayout stores. The
                ' language code is only normalized, e.g. "en-US" becomes "en_US"; the query text
                ' filters on Name and ProcessID alone.
                .Item("@Name").Value = sLayoutName.ToUpper.Trim
                .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
                ' A blank process ID sends DBNull; since "ProcessID = NULL" is never true in SQL,
                ' only shared rows with a NULL ProcessID can match then. With an ID, both that
                ' process's row and a shared row of the same name qualify.
                If sProcessID.Trim = "" Then
                    .Item("@ProcessID").Value = DBNull.Value
                Else
                    ' New Guid throws FormatException on malformed text, which lands in the Catch
                    ' and returns -1. SQL Server systems receive the Guid itself; others receive
                    ' its 36-character hyphenated text upper-cased, matching the NVarChar(36)
                    ' parameter.
                    Dim oUID As New Guid(sProcessID)
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                        .Item("@ProcessID").Value = oUID
                    Else
                        .Item("@ProcessID").Value = oUID.ToString.ToUpper
                    End If
                End If
            End With

            ' A non-zero result means the query itself failed, which is reported separately from
            ' "no row", signalled by bRtnRecordFound staying False.
            If c_oSqlProcessor.ReturnSingleRow(c_cmdHeaderRead, False, dtRow, bRtnRecordFound, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "RestoreLayout:cmdHeaderRead:" + sRtnErrMsg
                If bDebug Then MsgBox(sRtnErrMsg)
                Return -1
            End If

            If bRtnRecordFound = True Then
                ' The LayoutID is handed back trimmed and upper-cased regardless of how the
                ' database returns it.
                sRtnLayoutID = dtRow.Item("LayoutID").ToString.Trim.ToUpper
                ' Stream5 holds a DataTable serialized as XML by SaveMiscData; for a NULL column
                ' DBNull.ToString gives "", so the XML load below is skipped.
                Dim sXmlData As String = dtRow.Item("Stream5").ToString
                Dim readerXmlData As StringReader = New StringReader(sXmlData)
                If sXmlData.Trim <> "" Then
                    ' Create the TextReader, called xmlFile 
                    Dim xmlFile As XmlTextReader = New XmlTextReader(readerXmlData)
                    ' Clearing XmlResolver stops the reader from fetching any external DTD or
                    ' entity referenced by the stored XML.
                    xmlFile.XmlResolver = Nothing

                    ' Read the TextReader/XML file and load the results into a table.
                    xmlFile.Read()
                    ' ReadXml adds rows to the caller's own table, because the DataTable reference
                    ' is shared even though it is passed ByVal; a Nothing table throws here and
                    ' the method returns -1.
                    dtMiscData.ReadXml(xmlFile)
                End If

                ' Only String values are converted: a NULL column arrives as DBNull, fails the
                ' TypeOf test and leaves oRtnLayoutStream untouched. The same pattern repeats for
                ' every stream column below.
                Dim stmStream As Object = dtRow.Item("Stream")
                If TypeOf stmStream Is System.String Then
                    If stmStream Is Nothing = False AndAlso Not stmStream.Length = 0 Then
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        ' The text goes through a StreamWriter, UTF-8 by default, with AutoFlush
                        ' on so every byte is in ms before it is rewound. The writer is left open
                        ' because disposing it would also close ms.
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmStream)
                        ' Rewinding is required: RestoreLayoutFromStream reads from the current
                        ' position, which is the end of the stream right after writing.
                        ms.Seek(0, System.IO.SeekOrigin.Begin)
                        oRtnLayoutStream = ms
                    End If
                End If

                ' Stream2 holds the linked view's layout: the SaveChanges overloads pass their
                ' third local stream, where the linked control was saved, as SaveLayout's second
                ' stream argument.
                Dim stmStream2 As Object = dtRow.Item("Stream2")
                If TypeOf stmStream2 Is System.String Then
                    If stmStream2 Is Nothing = False AndAlso Not stmStream2.Length = 0 Then
                        bRtnRecordFound = True
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmStream2)
                        ms.Position = 0
                        oRtnLayoutStream2 = ms
                    End If
                End If

                ' Stream3 holds the embedded parent or detail view's layout, which the SaveChanges
                ' overloads save into their second local stream and pass as SaveLayout's third
                ' stream argument.
                Dim stmStream3 As Object = dtRow.Item("Stream3")
                If TypeOf stmStream3 Is System.String Then
                    If stmStream3 Is Nothing = False AndAlso Not stmStream3.Length = 0 Then
                        bRtnRecordFound = True
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmStream3)
                        ms.Position = 0
                        oRtnLayoutStream3 = ms
                    End If
                End If

                ' SaveLayout writes this column only with the Stream4 value it reads back from the
                ' row it replaces by ID, never from a control.
                Dim stmStream4 As Object = dtRow.Item("Stream4")
                If TypeOf stmStream4 Is System.String Then
                    If stmStream4 Is Nothing = False AndAlso Not stmStream4.Length = 0 Then
                        bRtnRecordFound = True
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmStream4)
                        ms.Position = 0
                        oRtnLayoutStream4 = ms
                    End If
                End If

                ' AprStream is the main control's appearance, written by the LayoutControl and
                ' LayoutView save overloads.
                Dim stmAprStream As Object = dtRow.Item("AprStream")
                If TypeOf stmAprStream Is System.String Then
                    If stmAprStream Is Nothing = False AndAlso Not stmAprStream.Length = 0 Then
                        bRtnRecordFound = True
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmAprStream)
                        ms.Position = 0
                        oRtnAppearenceStream = ms
                    End If
                End If

                ' AprStream2 is the linked control's appearance, written by the same two
                ' overloads.
                Dim stmAprStream2 As Object = dtRow.Item("AprStream2")
                If TypeOf stmAprStream2 Is System.String Then
                    If stmAprStream2 Is Nothing = False AndAlso Not stmAprStream2.Length = 0 Then
                        bRtnRecordFound = True
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmAprStream2)
                        ms.Position = 0
                        oRtnAppearenceStream2 = ms
                    End If
                End If

                ' DockPanelStream holds a dock manager's layout; the RestoreChanges overloads hand
                ' it back as an Object for the caller to apply.
                Dim stmDockPanelStream As Object = dtRow.Item("DockPanelStream")
                If TypeOf stmDockPanelStream Is System.String Then
                    If stmDockPanelStream Is Nothing = False AndAlso Not stmDockPanelStream.Length = 0 Then
                        bRtnRecordFound = True
                        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(ms)
                        sw.AutoFlush = True
                        sw.Write(stmDockPanelStream)
                        ms.Position = 0
                        oRtnDockPanelStream = ms
                    End If
                End If

            Else
                ' No matching row is treated as a failure: -1 is returned, so no RestoreChanges
                ' overload applies anything, and the message names both keys that were searched.
                sRtnErrMsg = "UserCustomize:RestoreLayout:Requested Layout Name/ProcessID not found.  Process ID =" + sProcessID + " / Layout Name=" + sLayoutName.ToUpper.Trim

                If ModGlbVars.c_bDebugMode = True Then
                    MsgBox(sRtnErrMsg)
                End If
                If bDebug Then MsgBox(sRtnErrMsg)
                Return -1
            End If
            If bDebug Then MsgBox("Restore layout executed without error")
        Catch ex As Exception
            ' Any exception, such as a malformed GUID, invalid XML or a missing column, ends here
            ' with -1 and its message.
            sRtnErrMsg = "UserCustomize:RestoreLayout:" + ex.Message
            If ModGlbVars.c_bDebugMode = True Then MsgBox(sRtnErrMsg)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Restores a LayoutControl and its linked view from one stored row. The main layout must load,
    ''' or the error is rethrown as "Wrong data format" and returned as -1; appearance, linked-view
    ''' and dock failures are swallowed so the rest of the layout still applies. When RestoreLayout
    ''' fails or finds no row nothing is applied, and the method still ends with its default 0,
    ''' leaving the reason in sRtnErrMsg.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oDataLayout As DevExpress.XtraLayout.LayoutControl, ByVal oLinkedViewControl As Object, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByRef dtMiscSettings As DataTable, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try


            ' The language code is forced to en_US whatever the caller passed; the read does not
            ' filter on it anyway.
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False

            ' `And` evaluates both operands, so RestoreLayout always runs; the streams are applied
            ' only when it returned 0 and a row was found.
            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    ' A row whose Stream column is NULL leaves this stream empty; -100 then tells
                    ' the caller a row exists without a main layout, before the LayoutControl is
                    ' given nothing to parse.
                    If oRtnLayoutStream.Length = 0 Then
                        bRtnRecordFound = False
                        Return -100
                    End If
                    ' RestoreLayout left the stream positioned at 0, which RestoreLayoutFromStream
                    ' needs in order to read the whole text.
                    oDataLayout.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    ' Rethrowing sends this failure to the outer Catch, so sRtnErrMsg becomes
                    ' "UserCustomize:RestoreChanges:Wrong data format:" plus the cause, the method
                    ' returns -1, and the appearance, linked view and dock steps are skipped.
                    Throw New Exception("Wrong data format:" + ex.Message, ex)
                End Try
                Try
                    ' An empty appearance stream or unreadable data throws here and is ignored, so
                    ' the control keeps its current appearance.
                    oDataLayout.Appearance.RestoreLayoutFromStream(oRtnAppearenceStream)
                Catch exError As Exception

                End Try


                Try
                    ' oLinkedViewControl is typed Object, so RestoreLayoutFromStream is bound at
                    ' run time; a Nothing control, or one without that method, throws and is
                    ' ignored.
                    oLinkedViewControl.RestoreLayoutFromStream(oRtnLayoutStream2)
                Catch exError As Exception

                End Try

                Try
                    ' After the stored appearance loads, the listed GridView styles (header panel
                    ' options, odd, even, focused and empty rows, focused cell, rows) are reset to
                    ' defaults, so only the other appearance entries keep stored values.
                    ' BeginUpdate and EndUpdate batch the resets into one update.
                    oLinkedViewControl.Appearance.RestoreLayoutFromStream(oRtnAppearenceStream2)
                    If TypeOf oLinkedViewControl Is GridView Then
                        oLinkedViewControl.Appearance.BeginUpdate()
                        oLinkedViewControl.Appearance.HeaderPanel.Options.Reset()
                        oLinkedViewControl.Appearance.OddRow.Reset()
                        oLinkedViewControl.Appearance.EvenRow.Reset()
                        oLinkedViewControl.Appearance.FocusedCell.Reset()
                        oLinkedViewControl.Appearance.FocusedRow.Reset()
                        oLinkedViewControl.Appearance.Empty.Reset()
                        oLinkedViewControl.Appearance.Row.Reset()
                        oLinkedViewControl.Appearance.EndUpdate()

                    End If
                Catch exError As Exception

                End Try

                Try
                    ' The dock stream is handed over even when empty; callers must check its
                    ' Length before applying it to a dock manager.
                    oDockPanelLayoutStream = oRtnDockPanelStream
                Catch exError As Exception

                End Try
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the LayoutControl overload but without the -100 check: an empty main stream
    ''' goes straight to RestoreLayoutFromStream, and any failure there returns -1 as "Wrong data
    ''' format". Appearance, linked-view and dock steps are best-effort, and a failed read still
    ''' ends with the default 0.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oLayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView, ByVal oLinkedViewControl As Object, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByRef dtMiscSettings As DataTable, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try


            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    ' The stream is at position 0 from RestoreLayout; a second restore from it
                    ' would first need a rewind.
                    oLayoutView.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try
                Try
                    oLayoutView.Appearance.RestoreLayoutFromStream(oRtnAppearenceStream)
                Catch exError As Exception

                End Try


                Try
                    oLinkedViewControl.RestoreLayoutFromStream(oRtnLayoutStream2)
                Catch exError As Exception

                End Try

                Try
                    ' Unlike the LayoutControl overload, the linked view's GridView appearance
                    ' styles are not reset here, so all stored entries stay in effect.
                    oLinkedViewControl.Appearance.RestoreLayoutFromStream(oRtnAppearenceStream2)
                Catch exError As Exception

                End Try

                Try
                    oDockPanelLayoutStream = oRtnDockPanelStream
                Catch exError As Exception

                End Try
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Restores a TreeList and an optional linked view. No misc settings reach the caller: Stream5
    ''' is loaded into a local DataTable that is discarded when the method ends.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oTreeList As DevExpress.XtraTreeList.TreeList, ByVal oLinkedViewControl As Object, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try


            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False
            ' RestoreLayout needs an existing table to load Stream5 into; this one lives only for
            ' the call.
            Dim dtMiscData As New DataTable

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscData, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    ' A failure restoring the tree list is rethrown and ends the method with -1
                    ' through the outer Catch.
                    oTreeList.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try


                Try
                    ' The linked control is checked for Nothing before the late-bound call, and
                    ' any other failure is still swallowed.
                    If oLinkedViewControl Is Nothing = False Then
                        oLinkedViewControl.RestoreLayoutFromStream(oRtnLayoutStream2)
                    End If
                Catch exError As Exception

                End Try

                Try
                    oDockPanelLayoutStream = oRtnDockPanelStream
                Catch exError As Exception

                End Try
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Restores a vertical grid from Stream and a linked view from Stream2, and fills
    ''' dtMiscSettings from Stream5; the same failure rules apply as in the other overloads.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oVertGrid As DevExpress.XtraVerticalGrid.VGridControl, ByVal oLinkedViewControl As Object, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByRef dtMiscSettings As DataTable, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try

            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    oVertGrid.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try

                Try
                    ' A Nothing linked control throws on this late-bound call and is ignored.
                    oLinkedViewControl.RestoreLayoutFromStream(oRtnLayoutStream2)
                Catch exError As Exception

                End Try

                Try
                    oDockPanelLayoutStream = oRtnDockPanelStream
                Catch exError As Exception

                End Try
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw Stream and Stream4 text of a layout instead of applying it to a control. It
    ''' builds its own command instead of using the shared ones, so it needs no CreateQueries call
    ''' and leaves their parameters alone. A missing row is not an error here: the outputs stay
    ''' empty and 0 is returned.
    ''' </summary>
    Public Function RestoreChangesFormBuilder(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal sLangCode As String, ByRef sRtnLayoutID As String,
                                ByRef sStream As String, ByRef sStream4 As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Dim dtRtnData As DataRow = Nothing
        Dim bRtnRecordFound As Boolean = False
        ' Outputs are cleared first so every early return, including a thrown exception, leaves
        ' them empty rather than holding the caller's old values.
        sRtnLayoutID = ""
        sStream = ""
        sStream4 = ""

        Try

            ' layout name is required
            If sLayoutName.Trim = "" Then
                ' A Nothing name throws on Trim and returns -1 through the Catch instead.
                sRtnErrMsg = "RestoreChangesFormBuilder: Layoutname is required"
                Return -1
            End If

            ' The Using block disposes this command when it ends, including on the early Return
            ' after a failed read.
            Using cmdLocal As New SqlCommand
                '*** Create SQL statement
                cmdLocal.CommandText = "select LayoutID, SecurityLvl, Stream, Stream4 from wsLayout where Name = @Name and (ProcessID = @ProcessID or ProcessID is null) "

                '*** Add parameters to command object, assign constant values
                Dim pmProcessID As SqlParameter = Nothing
                cmdLocal.Parameters.Add("@Name", SqlDbType.VarChar, 60).Value = sLayoutName.ToUpper.Trim
                ' The language parameter is sent, but the query text filters only on Name and
                ' ProcessID.
                cmdLocal.Parameters.Add("@LanguageCode", SqlDbType.NVarChar, 10).Value = sLangCode.Replace("-", "_")
                ' Parameter type follows the database, as in CreateQueries: UniqueIdentifier on
                ' SQL Server systems, NVarChar(36) elsewhere.
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                    pmProcessID = cmdLocal.Parameters.Add("@ProcessID", SqlDbType.UniqueIdentifier)
                Else
                    pmProcessID = cmdLocal.Parameters.Add("@ProcessID", SqlDbType.NVarChar, 36)
                End If

                '*** Load process ID parameter
                If sProcessID.Trim = "" Then
                    ' A blank process ID matches only shared rows whose ProcessID is NULL, for the
                    ' same reason as in RestoreLayout.
                    pmProcessID.Value = DBNull.Value
                Else
                    Dim oUID As New Guid(sProcessID)
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                        pmProcessID.Value = oUID
                    Else
                        pmProcessID.Value = oUID.ToString.ToUpper
                    End If
                End If

                ' Read the requested layout or view id settings

                iRtnCode = c_oSqlProcessor.ReturnSingleRow(cmdLocal, False, dtRtnData, bRtnRecordFound, sRtnErrMsg)
                If iRtnCode <> 0 Then
                    sRtnErrMsg = "RestoreChangesFormBuilder: " + sRtnErrMsg
                    ' The processor's own code is returned rather than -1, so callers may see
                    ' other non-zero values on failure.
                    Return iRtnCode
                End If
            End Using

            ' A read that matched nothing leaves the row Nothing; that means nothing is stored yet
            ' and counts as success.
            If dtRtnData Is Nothing Then
                sRtnLayoutID = ""
                sStream = ""
                sStream4 = ""
                Return 0
            End If
            ' Unlike RestoreLayout, the ID is returned exactly as the database gives it, without
            ' trimming or upper-casing.
            sRtnLayoutID = dtRtnData.Item("LayoutID").ToString

            ' NULL columns become "", so callers can test for empty text without DBNull checks.
            sStream = If(IsDBNull(dtRtnData.Item("Stream")), "", dtRtnData.Item("Stream").ToString)
            sStream4 = If(IsDBNull(dtRtnData.Item("Stream4")), "", dtRtnData.Item("Stream4").ToString)

        Catch ex As Exception
            sRtnErrMsg = "RestoreChangesFormBuilder: " + ex.Message
            iRtnCode = -1
        End Try

        Return iRtnCode

    End Function

    ''' <summary>
    ''' Applies the stored main layout to a GridView and then relabels every column for the
    ''' customization form. Here sLangCode is passed through unchanged, unlike the RestoreChanges
    ''' overloads, and misc data goes to a local table that is discarded.
    ''' </summary>
    Public Function RestoreChangesFormBuilder(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal sLangCode As String, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try


            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False
            Dim dtMiscData As New DataTable

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscData, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    ' A failed grid restore is rethrown, so the column relabelling below is
                    ' skipped and -1 is returned.
                    oGridView.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try

                Dim oColumn As GridColumn
                For Each oColumn In oGridView.Columns
                    ' The customization caption shows the field name, plus the visible caption in
                    ' parentheses when the two differ after trimming and ignoring case: FieldName
                    ' "CustNo" with Caption "Customer" gives "CustNo (Customer)", while Caption
                    ' "custno " gives just "CustNo".
                    oColumn.CustomizationCaption = oColumn.FieldName
                    If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                        oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                    End If
                    ' Every column's auto-filter row then matches values that contain the typed
                    ' text rather than using the grid's default condition.
                    oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                Next

            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Restores three views from one row: Stream to the layout view, Stream2 to the grid view and
    ''' Stream3 to the detail view, matching where the SaveChanges overloads put the linked and
    ''' embedded layouts. Unlike the other overloads, a failure on any of the three is rethrown and
    ''' returns -1, and the views restored before it keep their new layout.
    ''' </summary>
    Public Function RestoreChangesNewVersion(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oLayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oGridViewDetailLink As DevExpress.XtraGrid.Views.Grid.GridView, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByRef dtMiscSettings As DataTable, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try

            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    oLayoutView.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try
                Try
                    ' Only the layout view's appearance is restored; the grid and detail views get
                    ' layouts but not AprStream2.
                    oLayoutView.Appearance.RestoreLayoutFromStream(oRtnAppearenceStream)
                Catch exError As Exception

                End Try

                Try
                    oGridView.RestoreLayoutFromStream(oRtnLayoutStream2)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try

                Try
                    oGridViewDetailLink.RestoreLayoutFromStream(oRtnLayoutStream3)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try

                Try
                    ' The dock stream is returned only after all three views loaded without error.
                    oDockPanelLayoutStream = oRtnDockPanelStream
                Catch exError As Exception

                End Try
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Restores one GridView from Stream, returns the dock stream and relabels the grid's columns.
    ''' dtMiscSettings is ByVal here, but the table it refers to is still the one filled from
    ''' Stream5.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByVal dtMiscSettings As DataTable, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try

            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream
            Dim bRtnRecordFound As Boolean = False

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                Try
                    oGridView.RestoreLayoutFromStream(oRtnLayoutStream)
                Catch ex As Exception
                    Throw New Exception("Wrong data format", ex)
                End Try
                Try
                    ' The dock stream is handed back even when empty, before the columns are
                    ' relabelled.
                    oDockPanelLayoutStream = oRtnDockPanelStream
                Catch ex As Exception
                End Try

                Dim oColumn As GridColumn
                ' Relabelling runs only after a successful restore, with the same caption and
                ' filter rule as RestoreChangesFormBuilder.
                For Each oColumn In oGridView.Columns
                    oColumn.CustomizationCaption = oColumn.FieldName
                    If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                        oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                    End If
                    oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                Next

            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' With bLinkedOnly False, applies the full pivot layout, keeps the loaded MemoryStream in the
    ''' grid's Tag and returns the dock stream when it has content. With bLinkedOnly True the row is
    ''' still read and dtMiscSettings filled, but nothing is applied to the grid. bRtnRecordFound is
    ''' ByRef here, so the caller learns whether a row existed.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oPivotGrid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object,
                                   ByRef bRtnRecordFound As Boolean,
                        ByRef dtMiscSettings As DataTable, ByVal bLinkedOnly As Boolean, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try

            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then

                If bLinkedOnly = False Then
                    Try
                        ' OptionsLayoutBase.FullLayout restores every layout option group, not
                        ' only the default subset.
                        oPivotGrid.RestoreLayoutFromStream(oRtnLayoutStream, DevExpress.Utils.OptionsLayoutBase.FullLayout)
                    Catch ex As Exception
                        Throw New Exception("Wrong data format", ex)
                    End Try
                    Try
                        If oRtnLayoutStream Is Nothing = False Then
                            ' The Tag keeps a reference to the stream just loaded; several
                            ' SaveChanges overloads set Tag to Nothing on their controls before
                            ' saving.
                            oPivotGrid.Tag = oRtnLayoutStream
                        End If
                    Catch ex As Exception

                    End Try
                End If


                Try
                    Dim lSize As Long = oRtnLayoutStream2.Length

                Catch exError As Exception

                End Try
                If bLinkedOnly = False Then
                    Try
                        ' An empty dock stream is not passed back, so oDockPanelLayoutStream keeps
                        ' whatever the caller supplied; resetting Position makes a non-empty one
                        ' ready to read.
                        If oRtnDockPanelStream.Length <> 0 Then
                            oRtnDockPanelStream.Position = 0
                            oDockPanelLayoutStream = oRtnDockPanelStream
                        End If
                    Catch exError As Exception

                    End Try
                End If
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Applies Stream to the layout view unless bLinkedOnly is True, applies Stream2 to the linked
    ''' grid only when it has content, and relabels the columns of both views with the caption and
    ''' Contains-filter rule used by RestoreChangesFormBuilder.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String,
                                   ByVal sProcessID As String,
                                   ByVal sUserName As String,
                                   ByVal oGridLayout As DevExpress.XtraGrid.Views.Layout.LayoutView,
                                   ByVal oLinkedViewControl As Object,
                                   ByRef oDockPanelLayoutStream As Object,
                                   ByVal sLangCode As String,
                                   ByRef bRtnRecordFound As Boolean,
                                   ByRef dtMiscSettings As DataTable,
                                   ByVal bLinkedOnly As Boolean,
                                   ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try

            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then
                If bLinkedOnly = False Then
                    Try
                        ' A failure here is rethrown as "Wrong data format" and ends the method
                        ' with -1 before the linked view is touched.
                        oGridLayout.RestoreLayoutFromStream(oRtnLayoutStream)
                    Catch ex As Exception
                        Throw New Exception("Wrong data format", ex)
                    End Try
                    Try
                        If oRtnLayoutStream Is Nothing = False Then
                            oGridLayout.Tag = oRtnLayoutStream
                        End If
                    Catch ex As Exception

                    End Try
                End If


                Try
                    ' An empty Stream2 is skipped, so the linked view keeps its current layout
                    ' instead of being reset by an empty read.
                    If oRtnLayoutStream2.Length <> 0 Then
                        oLinkedViewControl.RestoreLayoutFromStream(oRtnLayoutStream2)
                        Dim oColumn As GridColumn
                        For Each oColumn In oLinkedViewControl.Columns
                            oColumn.CustomizationCaption = oColumn.FieldName
                            If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                                oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                            End If
                            oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                        Next
                    End If
                Catch exError As Exception

                End Try

                Try
                    Dim oColumn As GridColumn
                    ' This relabelling runs even when Stream2 was empty, so the linked view's
                    ' current columns get field-name captions and Contains filters either way; a
                    ' linked control without a Columns collection throws here and is ignored.
                    For Each oColumn In oLinkedViewControl.Columns
                        oColumn.CustomizationCaption = oColumn.FieldName
                        If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                            oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                        End If
                        oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                    Next
                Catch exError As Exception

                End Try

                If bLinkedOnly = False Then
                    Try
                        ' Only a non-empty dock stream is handed back, rewound to position 0.
                        If oRtnDockPanelStream.Length <> 0 Then
                            oRtnDockPanelStream.Position = 0
                            oDockPanelLayoutStream = oRtnDockPanelStream
                        End If
                    Catch exError As Exception

                    End Try

                    Dim oColumn As GridColumn
                    ' This loop has no Try of its own, so an error relabelling the layout view's
                    ' columns reaches the outer Catch and returns -1.
                    For Each oColumn In oGridLayout.Columns
                        oColumn.CustomizationCaption = oColumn.FieldName
                        If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                            oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                        End If
                        oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                    Next

                End If
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the LayoutView overload, for a GridView main view: Stream goes to the grid
    ''' unless bLinkedOnly, Stream2 to the linked view when non-empty, and both views are
    ''' relabelled. After the grid layout loads, several GridView appearance styles are reset to
    ''' defaults, and the loaded stream is kept in Tag. DebugFlags can turn on size logging.
    ''' </summary>
    Public Function RestoreChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oLinkedViewControl As Object, ByVal sLangCode As String, ByRef oDockPanelLayoutStream As Object, ByRef bRtnRecordFound As Boolean,
                                   ByRef dtMiscSettings As DataTable, ByVal bLinkedOnly As Boolean, ByRef sRtnLayoutID As String, ByRef sRtnErrMsg As String) As Integer

        '******************************************************************************
        ' This will restore a layout from the tables where prosses id and 
        ' layout name match
        '******************************************************************************

        Try

            sLangCode = "en_US"
            ' DebugFlags supplies two switches: LayoutSizeMonitor turns on the size log below, and
            ' DebugLayoutSizeBypass feeds the size test.
            Dim debug As New DebugFlags
            Dim bSuppressSizeMsg As Boolean = debug.DebugLayoutSizeBypass
            Dim bLayoutSizeMonitor As Boolean = debug.LayoutSizeMonitor

            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            If Me.RestoreLayout(sLayoutName, sProcessID, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, dtMiscSettings, bRtnRecordFound, sRtnLayoutID, sRtnErrMsg) = 0 And bRtnRecordFound = True Then

                If bLinkedOnly = False Then
                    Try
                        If bLayoutSizeMonitor Then
                            Dim oLogFile As New TRXSYS.LogFile
                            ' Each restore appends a line of the form "ProID:<process> -
                            ' Layout:<name> Size:<bytes>" to LayoutSize.txt through
                            ' TRXSYS.LogFile.
                            oLogFile.WriteToLogFile("LayoutSize.txt", "ProID:" + sProcessID + " - Layout:" + sLayoutName.Trim + " Size:" + oRtnLayoutStream.Length.ToString)

                        End If
                        If (oRtnLayoutStream.Length > c_iLAYOUT_SIZE_LIMIT) And bSuppressSizeMsg = False And 0 = 1 Then
                            XtraMessageBox.Show(("The layout appears to be corrupt, it will not be assigned 1"), "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf Not (oRtnLayoutStream.Length = 0) Then
                            oGridView.RestoreLayoutFromStream(oRtnLayoutStream)
                            ' The resets follow the restore so that these GridView styles always
                            ' fall back to defaults whatever the stored layout contained;
                            ' BeginUpdate and EndUpdate batch them.
                            oGridView.Appearance.BeginUpdate()
                            oGridView.Appearance.HeaderPanel.Options.Reset()
                            oGridView.Appearance.OddRow.Reset()
                            oGridView.Appearance.EvenRow.Reset()
                            oGridView.Appearance.FocusedCell.Reset()
                            oGridView.Appearance.FocusedRow.Reset()
                            oGridView.Appearance.Empty.Reset()
                            oGridView.Appearance.Row.Reset()
                            oGridView.Appearance.EndUpdate()
                        End If
                    Catch ex As Exception
                        ' Failures in the grid restore or in the appearance resets are rethrown as
                        ' "Corrupted Layout" and end the method with -1.
                        Throw New Exception("Corrupted Layout", ex)

                    End Try
                    Try
                        If oRtnLayoutStream Is Nothing = False Then
                            oGridView.Tag = oRtnLayoutStream
                        End If
                    Catch ex As Exception

                    End Try
                End If


                Try
                    If bLayoutSizeMonitor Then
                        Dim oLogFile As New TRXSYS.LogFile
                        oLogFile.WriteToLogFile("LayoutSize.txt", "ProID:" + sProcessID + " - Layout:" + sLayoutName.Trim + " Size:" + oRtnLayoutStream.Length.ToString)

                    End If

                    If (oRtnLayoutStream2.Length > c_iLAYOUT_SIZE_LIMIT) And bSuppressSizeMsg = False And 0 = 1 Then
                        XtraMessageBox.Show(("The layout appears to be corrupt, it will not be assigned 2"), "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf oRtnLayoutStream2.Length <> 0 Then
                        ' The linked view is late-bound, so a control without
                        ' RestoreLayoutFromStream or Columns throws and the failure is swallowed
                        ' by this Try.
                        oLinkedViewControl.RestoreLayoutFromStream(oRtnLayoutStream2)
                        Dim oColumn As GridColumn
                        For Each oColumn In oLinkedViewControl.Columns
                            oColumn.CustomizationCaption = oColumn.FieldName
                            If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                                oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                            End If
                            oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                        Next
                    End If
                Catch exError As Exception

                End Try

                Try
                    Dim oColumn As GridColumn
                    ' This relabelling runs whether or not Stream2 had content, exactly as in the
                    ' LayoutView overload.
                    For Each oColumn In oLinkedViewControl.Columns
                        oColumn.CustomizationCaption = oColumn.FieldName
                        If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                            oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                        End If
                        oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                    Next
                Catch exError As Exception

                End Try

                If bLinkedOnly = False Then
                    Try
                        ' Only a non-empty dock stream is handed back, rewound to position 0.
                        If oRtnDockPanelStream.Length <> 0 Then
                            oRtnDockPanelStream.Position = 0
                            oDockPanelLayoutStream = oRtnDockPanelStream
                        End If
                    Catch exError As Exception

                    End Try

                    Dim oColumn As GridColumn
                    ' Outside any inner Try, so an error here returns -1 through the outer Catch.
                    For Each oColumn In oGridView.Columns
                        oColumn.CustomizationCaption = oColumn.FieldName
                        If oColumn.Caption.Trim.ToUpper <> oColumn.FieldName.Trim.ToUpper Then
                            oColumn.CustomizationCaption += " (" + oColumn.Caption + ")"
                        End If
                        oColumn.OptionsFilter.AutoFilterCondition = Columns.AutoFilterCondition.Contains
                    Next
                End If
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreChanges:" + ex.Message
            Return -1
        End Try
    End Function

#End Region

    Public WriteOnly Property ConnectionString() As String
        Set(ByVal value As String)
            c_sLocalConnStr = value
        End Set
    End Property


#Region " DeleteDetailOnlyAllLayouts "

    ''' <exclude /> 
    Public Function DeleteDetailOnlyAllLayouts(ByVal sParentProcessID As String, ByRef sRtnErrMsg As String) As Integer
        'NOTE: this may not function in all non sql server databases since the blob field is being set null.

        Try
            '*** Init variables
            CreateQueries()

            '*** Assign parameter values
            With c_cmdDeleteDetailOnlyAll.Parameters
                ' Sets Stream2 to NULL on every wsLayout row of the process, clearing the
                ' linked-view layouts while keeping the rows. A blank or malformed ID throws in
                ' New Guid and returns -1; success falls through to the default return of 0.
                Dim oParentUID As New Guid(sParentProcessID)
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                    .Item("@ProcessID").Value = oParentUID
                Else
                    .Item("@ProcessID").Value = oParentUID.ToString.ToUpper
                End If
            End With
            Dim iAffectedCount As Integer = 0
            ' The affected-row count is not checked, so a process with no rows still succeeds.
            If c_oSqlProcessor.ProcessSQL(c_cmdDeleteDetailOnlyAll, False, iAffectedCount, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "DeleteDetailOnlyAllLayouts:cmdDeleteDetailOnlyAll:" + sRtnErrMsg
                Return -1
            End If


        Catch ex As Exception
            sRtnErrMsg = "DeleteDetailOnlyAllLayouts:cmdDeleteDetailOnlyAll:" + ex.Message
            Return -1

        End Try
    End Function
#End Region


#Region " DeleteAllLayouts "

    ''' <exclude /> 
    Public Function DeleteAllLayouts(ByVal sProcessID As String, ByRef sRtnErrMsg As String) As Integer

        ' Deletes every wsLayout row of the process, including misc-data rows written by
        ' SaveMiscData; shared rows with a NULL ProcessID are untouched. The ID is required, since
        ' a blank one fails to parse and returns -1.
        Try
            '*** Init variables
            CreateQueries()

            '*** Assign parameter values
            With c_cmdDeleteAll.Parameters
                Dim oUID As New Guid(sProcessID)
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                    .Item("@ProcessID").Value = oUID
                Else
                    .Item("@ProcessID").Value = oUID.ToString.ToUpper
                End If
            End With
            Dim iAffectedCount As Integer = 0
            If c_oSqlProcessor.ProcessSQL(c_cmdDeleteAll, False, iAffectedCount, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "DeleteAllLayouts:cmdDeleteAll:" + sRtnErrMsg
                Return -1
            End If


        Catch ex As Exception
            sRtnErrMsg = "DeleteAllLayouts:cmdDeleteAll:" + ex.Message
            Return -1

        End Try
    End Function
#End Region

#Region " DeleteLayout "

    ''' <exclude /> 
    Public Function DeleteLayout(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sLangCode As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByRef sRtnErrMsg As String) As Integer

        ' Deletes layouts by name for one process. The delete also matches ProcessID IS NULL, so
        ' it removes the shared layout of the same name as well; with a blank process ID only
        ' shared layouts match. Success falls through to the default 0.
        Try
            '********************************************************************************************
            '* Create SQL statements
            '********************************************************************************************
            CreateQueries()

            '*** Check required fields
            If sLayoutName.Trim = "" Then
                sRtnErrMsg = "UserCustomize:DeleteCustomization:Must enter sLayoutName "
                Return -1
            End If

            Select Case eLayoutType
                Case LayoutTypes.Grid
                Case LayoutTypes.VertGrid
                Case LayoutTypes.Search
                Case LayoutTypes.Dialog
                Case LayoutTypes.PivotGrid
                Case LayoutTypes.Graph
                Case LayoutTypes.Panel
                Case LayoutTypes.Calendar
                Case LayoutTypes.FormBuilder
            End Select


            '*** Assign parameter values
            With c_cmdHeaderDelete.Parameters
                ' The name is matched trimmed and upper-cased, the form SaveLayout stores.
                .Item("@Name").Value = sLayoutName.ToUpper.Trim
                If sProcessID.Trim = "" Then
                    .Item("@ProcessID").Value = DBNull.Value
                Else
                    Dim oUID As New Guid(sProcessID)
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                        .Item("@ProcessID").Value = oUID
                    Else
                        .Item("@ProcessID").Value = oUID.ToString.ToUpper
                    End If
                End If
                .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
            End With
            Dim iAffectedCount As Integer = 0
            ' No row deleted is still success; only a processor error returns -1.
            If c_oSqlProcessor.ProcessSQL(c_cmdHeaderDelete, False, iAffectedCount, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "DeleteLayout:cmdHeaderDelete:" + sRtnErrMsg
                Return -1
            End If


        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:DeleteCustomization:" + ex.Message
            Return -1
        End Try

    End Function
#End Region


#Region " Save Changes - Private File System Only "
    ''' <summary>
    ''' Writes one layout row: resolves the LayoutID to reuse, opens a transaction when none is
    ''' active, deletes the row being replaced, then inserts the streams' text under that ID and
    ''' commits. Stream4 is never taken from oRtnLayoutStream4; it is copied forward from the
    ''' replaced row when c_sOriginalLayoutID is set and left empty otherwise. An iSecurityLevel of
    ''' -1000 means keep the existing row's level. iDebug records progress and is appended to the
    ''' error text as the Error Point.
    ''' </summary>
    Private Function SaveLayout(ByVal sLayoutName As String, ByVal sViewGuid As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal sLangCode As String, ByRef oRtnLayoutStream As System.IO.MemoryStream, ByRef oRtnLayoutStream2 As System.IO.MemoryStream, ByRef oRtnLayoutStream3 As System.IO.MemoryStream, ByRef oRtnLayoutStream4 As System.IO.MemoryStream, ByRef oRtnAppearanceStream As System.IO.MemoryStream, ByRef oRtnAppearanceStream2 As System.IO.MemoryStream, ByVal oRtnDockPanelStream As System.IO.MemoryStream, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal sPrivateOwner As String, ByVal iSecurityLevel As Short, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Dim iDebug As Double = 0
        ' True only when this call began the transaction; only then does it commit or roll back,
        ' so an outer transaction is left to its owner.
        Dim bOwnTransaction As Boolean = False
        If c_oSqlProcessor.SystemType = TrxEnums.SystemType.HANA Then
            c_sWISYSDB = "FENBENEX"
        Else
            c_sWISYSDB = "FENBENEX.dbo"
        End If

        Dim oDebugFlags As New DebugFlags
        ' DebugLayoutSizeBypass feeds the size tests on the layout streams below.
        Dim bSuppressSizeMsg As Boolean = oDebugFlags.DebugLayoutSizeBypass

        Try
            '*** Create SQL statements
            CreateQueries()

            '*** Check required fields
            If sLayoutName.Trim = "" Then
                sRtnErrMsg = "UserCustomize:SaveChanges:Must enter sLayoutName"
                Return -1

            End If
            iDebug = 1

            Dim sUserName As String = ""
            Dim bAutoGenerateID As Boolean = False
            Dim sAutoGenerateID As String = ""

            c_sOriginalLayoutID = c_sOriginalLayoutID.Trim.ToUpper

            ' Without an original ID, GetLayoutID looks up an existing row by process and name:
            ' its LayoutID lands in sUserName so the insert reuses it, the found flag in
            ' bAutoGenerateID, and any error text in sAutoGenerateID, which is why that variable
            ' supplies the message below. With an original ID, that ID goes into sUserName
            ' directly.
            If c_sOriginalLayoutID.Trim = "" Then
                ' GetLayoutID runs CreateQueries again, which clears every shared parameter; this
                ' works only because all parameters used below are assigned after this call.
                iRtnCode = Me.GetLayoutID(sViewGuid, sLayoutName, sLangCode, sUserName, bAutoGenerateID, sAutoGenerateID)
            Else
                sUserName = c_sOriginalLayoutID
            End If

            If iRtnCode <> 0 Then
                sRtnErrMsg = "UserCustomize:SaveChanges:" + sAutoGenerateID
                Return -1
            End If

            iDebug = 2
            ' SQL Server systems use the SqlTransaction calls and others the SAP ones; when a
            ' transaction is already active the save joins it and bOwnTransaction stays False.
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                If c_oSqlProcessor.SqlTransactionInUse(sRtnErrMsg) = False Then
                    iRtnCode = c_oSqlProcessor.BeginSqlTransaction(sRtnErrMsg)
                    bOwnTransaction = True
                End If
            Else
                If c_oSqlProcessor.SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                    iRtnCode = c_oSqlProcessor.BeginSAPSqlTransaction(sRtnErrMsg)
                    bOwnTransaction = True
                End If
            End If

            If iRtnCode <> 0 Then
                sRtnErrMsg = "SaveLayout:" + sRtnErrMsg
                Return -1
            End If
            iDebug = 3
            ' Rewinds the main stream, because SaveLayoutToStream leaves it at its end and a
            ' reader would otherwise see no text.
            oRtnLayoutStream.Seek(0, IO.SeekOrigin.Begin)
            '***************************************************
            ' New Session Check for Large File
            '***************************************************
            If (oRtnLayoutStream.Length > c_iLAYOUT_SIZE_LIMIT) And bSuppressSizeMsg = False And 0 = 1 Then
                XtraMessageBox.Show(("The layout appears to be corrupt, it will not be assigned 1"), "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            Else
                ' Each StreamReader is read only at the insert through ReadToEnd; the Position
                ' resets make each one start at byte 0. The readers are never disposed, which
                ' would also close the caller's MemoryStreams.
                Dim oStreamReader As System.IO.StreamReader = New System.IO.StreamReader(oRtnLayoutStream)

                ' Move pointer to beginning of the stream
                Try
                    oRtnLayoutStream.Seek(0, IO.SeekOrigin.Begin)
                Catch ex As Exception

                End Try

                iDebug = 4
                ' The linked-view stream is rewound the same way before its reader is built.
                oRtnLayoutStream2.Seek(0, IO.SeekOrigin.Begin)
                '***************************************************
                ' New Session Check for Large File
                '***************************************************
                If (oRtnLayoutStream2.Length > c_iLAYOUT_SIZE_LIMIT) And bSuppressSizeMsg = False And 0 = 1 Then
                    XtraMessageBox.Show(("The layout appears to be corrupt, it will not be assigned 2"), "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    Dim oStreamReader2 As System.IO.StreamReader = New System.IO.StreamReader(oRtnLayoutStream2)
                    Try
                        oStreamReader2.BaseStream.Position = 0
                    Catch ex As Exception

                    End Try

                    iDebug = 5
                    Dim oStreamReader3 As System.IO.StreamReader = New System.IO.StreamReader(oRtnLayoutStream3)
                    Try
                        oStreamReader3.BaseStream.Position = 0
                    Catch ex As Exception

                    End Try

                    iDebug = 6
                    Dim oStreamReader4 As System.IO.StreamReader = New System.IO.StreamReader(oRtnLayoutStream4)
                    Try
                        oStreamReader4.BaseStream.Position = 0
                    Catch ex As Exception

                    End Try

                    iDebug = 7
                    Dim oStreamReader5 As System.IO.StreamReader = New System.IO.StreamReader(oRtnAppearanceStream)
                    Try
                        oStreamReader5.BaseStream.Position = 0
                    Catch ex As Exception

                    End Try

                    iDebug = 8
                    Dim oStreamReader6 As System.IO.StreamReader = New System.IO.StreamReader(oRtnAppearanceStream2)
                    Try
                        oStreamReader6.BaseStream.Position = 0
                    Catch ex As Exception

                    End Try

                    iDebug = 9
                    Dim oStreamReader7 As System.IO.StreamReader = New System.IO.StreamReader(oRtnDockPanelStream)
                    Try
                        oStreamReader7.BaseStream.Position = 0
                    Catch ex As Exception

                    End Try

                    Dim sStream4 As String = ""
                    iDebug = 10
                    ' -1000 requests keeping the current level: the existing row's SecurityLvl is
                    ' read and used, with NULL becoming 0, and if no row is found -1000 itself is
                    ' written. In this branch Stream4 is not read, so the new row's Stream4 is
                    ' empty.
                    If iSecurityLevel = -1000 Then
                        With c_cmdHeaderRead.Parameters
                            .Item("@Name").Value = sLayoutName.ToUpper.Trim
                            If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                                ' Here a blank sViewGuid is not turned into DBNull: on SQL Server
                                ' systems New Guid throws, the Catch rolls back and -1 is
                                ' returned; other systems receive the text upper-cased as given.
                                Dim oUID As New Guid(sViewGuid)
                                .Item("@ProcessID").Value = oUID
                            Else
                                .Item("@ProcessID").Value = sViewGuid.ToUpper
                            End If
                            .Item("@Name").Value = sLayoutName.ToUpper.Trim
                            .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
                        End With

                        Dim dtRow As DataRow = Nothing
                        iDebug = 12
                        Dim bRecordFound As Boolean = False
                        ' True is passed in the argument that GetLayoutID and SaveMiscData fill
                        ' from their transaction check, since a transaction is now open.
                        iRtnCode = c_oSqlProcessor.ReturnSingleRow(c_cmdHeaderRead, True, dtRow, bRecordFound, sRtnErrMsg)
                        If iRtnCode = 0 And bRecordFound = True Then
                            iSecurityLevel = IIf(IsDBNull(dtRow.Item("SecurityLvl")), 0, dtRow.Item("SecurityLvl"))
                        End If
                        iDebug = 12.1
                        If iRtnCode <> 0 Then
                            iDebug = 12.2
                            Dim sIgnore As String = ""
                            ' The rollback result overwrites iRtnCode, but -1 is returned
                            ' regardless.
                            If bOwnTransaction Then iRtnCode = c_oSqlProcessor.RollbackSqlTransaction(sIgnore)
                            sRtnErrMsg = "SaveLayout:cmdHeaderRead:" + sRtnErrMsg
                            iDebug = 12.3
                            Return -1
                        End If
                        iDebug = 13
                    Else
                        ' When replacing a known LayoutID, the old row's Stream4 is read before
                        ' the delete so it can be written into the new row; without an original
                        ' ID, sStream4 stays "".
                        If c_sOriginalLayoutID.Trim <> "" Then
                            With c_cmdHeaderStream4Read.Parameters
                                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                                    Dim oUID As New Guid(c_sOriginalLayoutID)
                                    .Item("@LayoutID").Value = oUID
                                Else
                                    .Item("@LayoutID").Value = c_sOriginalLayoutID.ToUpper
                                End If

                            End With

                            Dim dtRow As DataRow = Nothing
                            iDebug = 12
                            Dim bRecordFound As Boolean = False
                            iRtnCode = c_oSqlProcessor.ReturnSingleRow(c_cmdHeaderStream4Read, True, dtRow, bRecordFound, sRtnErrMsg)
                            If iRtnCode <> 0 Then
                                sRtnErrMsg = "SaveLayout:cmdHeaderStream4Read:" + sRtnErrMsg
                                Dim sIgnore As String = ""
                                If bOwnTransaction Then c_oSqlProcessor.RollbackSqlTransaction(sIgnore)
                                Return -1
                            End If
                            If iRtnCode = 0 And bRecordFound = True Then
                                ' A NULL Stream4 becomes "" through DBNull.ToString.
                                sStream4 = dtRow.Item("Stream4").ToString
                            Else
                                sStream4 = ""
                            End If

                        End If
                    End If

                    ' "UNK" remains for Dashboard, TreeList and any value outside the enum; e.g.
                    ' LayoutTypes.TreeList (10) is stored with Type "UNK".
                    Dim sLayoutType As String = "UNK"

                    iDebug = 14
                    Select Case eLayoutType
                        Case LayoutTypes.FormBuilder
                            sLayoutType = "FBL"
                        Case LayoutTypes.Dialog
                            sLayoutType = "DLG"
                        Case LayoutTypes.Graph
                            sLayoutType = "GRP"
                        Case LayoutTypes.Grid
                            sLayoutType = "GRD"
                        Case LayoutTypes.PivotGrid
                            sLayoutType = "PVT"
                        Case LayoutTypes.Search
                            sLayoutType = "SRC"
                        Case LayoutTypes.VertGrid
                            sLayoutType = "VGR"
                        Case LayoutTypes.Panel
                            sLayoutType = "PNL"
                        Case LayoutTypes.Calendar
                            sLayoutType = "CAL"
                        Case LayoutTypes.AgilityTrxScreen
                            sLayoutType = "SCR"
                    End Select

                    ' Replacing by ID removes exactly that row. Otherwise the delete matches the
                    ' name with this process or a NULL process, so a process-specific save also
                    ' removes the shared layout of the same name.
                    If Not c_sOriginalLayoutID.Trim = "" Then
                        '*** Load parameters
                        With c_cmdDeleteByLayoutID.Parameters
                            If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                                Dim oUID As New Guid(c_sOriginalLayoutID)
                                .Item("@LayoutID").Value = oUID
                            Else
                                .Item("@LayoutID").Value = c_sOriginalLayoutID.ToUpper
                            End If
                        End With
                        ' This three-argument ProcessSQL overload returns no row count; deleting
                        ' nothing is not an error.
                        iRtnCode = c_oSqlProcessor.ProcessSQL(c_cmdDeleteByLayoutID, True, sRtnErrMsg)
                    Else
                        '*** Load parameters
                        With c_cmdHeaderDelete.Parameters
                            .Item("@Name").Value = sLayoutName.ToUpper.Trim

                            ' A blank sViewGuid sends DBNull, so only shared NULL-process rows are
                            ' deleted, and the insert below also writes a NULL ProcessID.
                            If sViewGuid.Trim = "" Then
                                .Item("@ProcessID").Value = DBNull.Value
                            Else

                                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                                    Dim oUID As New Guid(sViewGuid)
                                    .Item("@ProcessID").Value = oUID
                                Else
                                    .Item("@ProcessID").Value = sViewGuid.ToUpper
                                End If
                            End If
                            .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
                        End With
                        Dim iAffectedCount As Integer = 0
                        iRtnCode = c_oSqlProcessor.ProcessSQL(c_cmdHeaderDelete, True, iAffectedCount, sRtnErrMsg)
                    End If


                    iDebug = 15
                    ' A failed delete rolls back a transaction begun here before returning, so the
                    ' old row is not removed without a new one.
                    If iRtnCode <> 0 Then
                        sRtnErrMsg = "SaveLayout:cmdHeaderDelete:" + sRtnErrMsg
                        Dim sIgnore As String = ""
                        If bOwnTransaction Then iRtnCode = c_oSqlProcessor.RollbackSqlTransaction(sIgnore)
                        Return -1
                    End If
                    iDebug = 16

                    '*** Load parameters
                    With c_cmdHeaderInsert.Parameters
                        ' Name is stored trimmed and upper-cased, which is the form RestoreLayout
                        ' and DeleteLayout match against.
                        .Item("@Name").Value = sLayoutName.ToUpper.Trim
                        iDebug = 17
                        .Item("@Type").Value = sLayoutType.Trim.ToUpper
                        iDebug = 18
                        If sViewGuid.Trim = "" Then
                            .Item("@ProcessID").Value = DBNull.Value
                        Else
                            If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                                Dim oUID As New Guid(sViewGuid)
                                .Item("@ProcessID").Value = oUID
                            Else
                                .Item("@ProcessID").Value = sViewGuid.ToString.ToUpper
                            End If
                        End If
                        iDebug = 19
                        ' An ID found by GetLayoutID or given as the original ID is reused, so a
                        ' re-saved layout keeps its LayoutID across the delete and insert; only a
                        ' first save gets Guid.NewGuid. New Guid throws if sUserName is not GUID
                        ' text, which reaches the Catch and rolls back.
                        Dim oLayoutID As New Guid
                        If String.IsNullOrEmpty(sUserName) Then
                            oLayoutID = Guid.NewGuid
                        Else
                            oLayoutID = New Guid(sUserName)
                        End If

                        If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                            .Item("@LayoutID").Value = oLayoutID
                        Else
                            .Item("@LayoutID").Value = oLayoutID.ToString.ToUpper
                        End If
                        c_sLastLayoutIDSaved = oLayoutID.ToString

                        ' The level is either the caller's value or, for -1000, the one read from
                        ' the row being replaced.
                        .Item("@SecurityLvl").Value = iSecurityLevel
                        .Item("@Private").Value = bIsPrivate
                        .Item("@UserPrivate").Value = bIsUserPrivate
                        ' PrivateOwner is "" for anything not user-private, so sPrivateOwner
                        ' matters only when bIsUserPrivate is True.
                        If bIsUserPrivate = False Then
                            .Item("@PrivateOwner").Value = ""
                        Else
                            .Item("@PrivateOwner").Value = sPrivateOwner
                        End If
                        iDebug = 20
                        ' ReadToEnd turns each stream into text for the Text columns; the readers
                        ' decode UTF-8 by default, matching how RestoreLayout writes the text
                        ' back.
                        .Item("@Stream").Value = oStreamReader.ReadToEnd
                        .Item("@Stream2").Value = oStreamReader2.ReadToEnd
                        .Item("@Stream3").Value = oStreamReader3.ReadToEnd
                        ' Stream4 comes from sStream4, never from oStreamReader4.
                        .Item("@Stream4").Value = sStream4
                        .Item("@AprStream").Value = oStreamReader5.ReadToEnd
                        .Item("@AprStream2").Value = oStreamReader6.ReadToEnd
                        .Item("@DockPanelStream").Value = oStreamReader7.ReadToEnd
                        iDebug = 21
                        ' Because the row is deleted and reinserted, CreatedDate is reset to the
                        ' current time on every save and equals LastModifiedDate; both user
                        ' columns are blank.
                        .Item("@CreatedBy").Value = ""
                        .Item("@CreatedDate").Value = Date.Now
                        .Item("@LastModifiedBy").Value = ""
                        .Item("@LastModifiedDate").Value = Date.Now
                        .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
                    End With
                    iDebug = 22
                    Dim iCount As Integer = 0
                    iRtnCode = c_oSqlProcessor.ProcessSQL(c_cmdHeaderInsert, True, iCount, sRtnErrMsg)

                    ' A failed insert rolls back a transaction begun here, which also undoes the
                    ' delete. Commit runs only after the insert succeeds, and only for a
                    ' transaction begun here.
                    If iRtnCode <> 0 Then
                        iDebug = 23
                        sRtnErrMsg = "SaveLayout:" + sRtnErrMsg
                        Dim sIgnore As String = ""
                        If bOwnTransaction Then c_oSqlProcessor.RollbackSqlTransaction(sIgnore)
                        Return -1
                    ElseIf bOwnTransaction Then
                        iDebug = 24
                        ' A commit failure returns -1 with no rollback attempt after it.
                        iRtnCode = c_oSqlProcessor.CommitSqlTransaction(sRtnErrMsg)
                        If iRtnCode <> 0 Then
                            sRtnErrMsg = "SaveLayout:" + sRtnErrMsg
                            Return -1
                        End If
                    End If
                End If
            End If

            iDebug = 25

            ' Return successful indicator

        Catch ex As Exception
            ' The Error Point is the last iDebug value reached: e.g. 19 means the failure came
            ' after the ProcessID parameter and before the stream text, such as parsing the reused
            ' LayoutID. 12 is set in both the -1000 and the Stream4 branches.
            sRtnErrMsg = "UserCustomize:SaveLayout:" + ex.Message + vbCrLf + "Error Point:" + iDebug.ToString
            ' Rollback runs only for a transaction this call began and that is still active.
            If bOwnTransaction AndAlso c_oSqlProcessor.SqlTransactionInUse(sRtnErrMsg) = True Then
                Dim sIgnore As String = ""
                c_oSqlProcessor.RollbackSqlTransaction(sIgnore)
            End If
            Return -1
        End Try
        ' Reached with 0 after a commit, or after a successful insert inside an outer transaction
        ' that the caller still has to commit.
        Return iRtnCode
    End Function
#End Region

#Region " Restore Misc Data "

    ''' <summary>
    ''' Reads only the Stream5 DataTable of a row matched exactly by name, process and Type, e.g.
    ''' "TRX" as SaveMiscData writes for forms; unlike RestoreLayout there is no fallback to shared
    ''' NULL-process rows. A missing row sets the message and leaves bRtnRecordFound False but
    ''' returns the default 0.
    ''' </summary>
    Public Function RestoreMiscData(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sLangCode As String, ByVal sLayoutType As String, ByRef sRtnLayoutID As String, ByRef bRtnRecordFound As Boolean, ByRef dtRtnMiscData As DataTable, ByRef sRtnErrMsg As String) As Integer
        Dim dtRow As DataRow

        Try
            '*** Init data and column definitions
            bRtnRecordFound = False


            CreateQueries()

            ' Read the requested layout or view id settings
            If sLayoutName.Trim = "" Then
                sRtnErrMsg = "UserCustomize:RestoreMiscData:Must enter LayoutName"
                Return -1
            End If

            '*** Assign parameter values
            With c_cmdReadMisc.Parameters
                ' Name is matched trimmed and upper-cased, the form the layout saves use.
                .Item("@Name").Value = sLayoutName.ToUpper.Trim
                If sProcessID.Trim = "" Then
                    .Item("@ProcessID").Value = DBNull.Value
                Else
                    Dim oUID As New Guid(sProcessID)
                    If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                        .Item("@ProcessID").Value = oUID
                    Else
                        .Item("@ProcessID").Value = oUID.ToString.ToUpper
                    End If
                End If
                .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
                ' sLayoutType is compared with the Type column as given, without trimming or
                ' upper-casing.
                .Item("@LayoutType").Value = sLayoutType
            End With

            ' Read the requested layout or view id settings


            If c_oSqlProcessor.ReturnSingleRow(c_cmdReadMisc, False, dtRow, bRtnRecordFound, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "RestoreMiscData:cmdHeaderRead:" + sRtnErrMsg
                Return -1
            End If

            If bRtnRecordFound = True Then
                sRtnLayoutID = dtRow.Item("LayoutID").ToString.ToUpper
                Dim sXmlData As String = dtRow.Item("Stream5").ToString
                ' Removes every occurrence of the literal text "& vbCrLf &" from the stored XML
                ' before parsing.
                sXmlData = sXmlData.Replace("& vbCrLf &", "")
                ' InStr and InStrRev return 1-based positions of the first and last
                ' "</NewDataSet>"; they differ only when the closing tag occurs more than once, as
                ' when two documents were stored back to back. With no tag both are 0 and nothing
                ' is cut.
                Dim iPos As Integer = InStr(sXmlData.Substring(0, sXmlData.Length), "</NewDataSet>")
                Dim iPosRev As Integer = InStrRev(sXmlData.Substring(0, sXmlData.Length), "</NewDataSet>")
                If Not (iPos = iPosRev) And sXmlData.Length > 11 Then
                    Dim iConcatPos As Integer = 0
                    ' The search starts at index 11. A 1-based result p in that substring means
                    ' the tag starts at index p + 10 of the whole text, so p + 23 (10 plus the
                    ' tag's 13 characters) keeps everything through the first closing tag.
                    ' Example: a tag at index 100 gives p = 90 and a kept length of 113.
                    iConcatPos = InStr(sXmlData.Substring(11, sXmlData.Length - 11), "</NewDataSet>")
                    sXmlData = sXmlData.Substring(0, iConcatPos + 23)
                End If
                Dim readerXmlData As StringReader = New StringReader(sXmlData)

                If sXmlData.Trim <> "" Then
                    ' Create the TextReader, called xmlFile 
                    Dim xmlFile As XmlTextReader = New XmlTextReader(readerXmlData)
                    xmlFile.XmlResolver = Nothing

                    ' Read the TextReader/XML file and load the results into a table.
                    xmlFile.Read()
                    ' ReadXml adds to the table the caller passed, which must already exist;
                    ' WriteSchema in SaveMiscData lets it rebuild the columns.
                    dtRtnMiscData.ReadXml(xmlFile)
                End If
            Else
                ' No row is reported only through the message and bRtnRecordFound; the return
                ' value stays 0.
                sRtnErrMsg = "UserCustomize:RestoreMiscData:Requested Layout Name/ProcessID not found.  Process ID =" + sProcessID + " / Layout Name=" + sLayoutName.ToUpper.Trim
                If ModGlbVars.c_bDebugMode = True Then
                    MsgBox(sRtnErrMsg)
                End If
            End If
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:RestoreMiscData:" + ex.Message
            If ModGlbVars.c_bDebugMode = True Then
                MsgBox(sRtnErrMsg)
            End If
            Return -1
        End Try

    End Function
#End Region

#Region " Save Changes - Private File System only "
    ''' <summary>
    ''' Stores dtMiscData as XML with schema in the Stream5 column. Forms (bIsForm True) update by
    ''' LayoutID when one is given, else by name, process and Type 'TRX', and insert a new 'TRX' row
    ''' when nothing was updated; other calls update by name and process only and never insert. The
    ''' caller's transaction is used when one is active.
    ''' </summary>
    Public Function SaveMiscData(ByVal sLayoutName As String, ByVal sProcessID As String, sLayoutID As String, ByVal dtMiscData As DataTable, ByVal sUserName As String, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByVal bIsForm As Boolean, ByRef sRtnErrMsg As String) As Integer

        Try
            '*** Create SQL statements
            CreateQueries()
            ' The process ID is parsed first, even on the LayoutID path, so a blank or malformed
            ' one fails with -1 before any update.
            Dim oProcessID As New Guid(sProcessID)
            Dim sSQLStmt As String = ""
            If sLayoutID.Trim <> "" Then
                ' HANA gets upper-case quoted identifiers; other systems use the plain names.
                If c_oSqlProcessor.SystemType <> TrxEnums.SystemType.HANA Then
                    sSQLStmt = "Update wslayout set Stream5 = @Stream5 where LayoutID = @LayoutID "
                Else
                    sSQLStmt = "Update ""WSLAYOUT"" set ""STREAM5"" = @Stream5 where ""LAYOUTID"" = @LayoutID"
                End If

            Else
                If c_oSqlProcessor.SystemType <> TrxEnums.SystemType.HANA Then
                    sSQLStmt = "Update wslayout set Stream5 = @Stream5 where  Name = @Name and ProcessID = @ProcessID And Type = 'TRX'"
                Else
                    sSQLStmt = "Update ""WSLAYOUT"" set ""STREAM5"" = @Stream5 where  ""NAME"" = @Name and ""PROCESSID"" = @ProcessID And ""TYPE"" = 'TRX'"
                End If

            End If
            ' Only form saves use the statement built above, and they clear and rebuild the
            ' parameters to match it. Other saves keep the text and parameters CreateQueries set
            ' (Name and ProcessID, no Type filter), so sSQLStmt is ignored for them.
            If bIsForm Then
                c_cmdHeaderMiscUpdate.CommandText = sSQLStmt
                With c_cmdHeaderMiscUpdate.Parameters
                    .Clear()
                    If sLayoutID.Trim <> "" Then
                        If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                            .Add("@LayoutID", SqlDbType.UniqueIdentifier)
                            Dim oLayoutUID As New Guid(sLayoutID)
                            .Item("@LayoutID").Value = oLayoutUID
                        Else
                            .Add("@LayoutID", SqlDbType.NVarChar, 36)
                            ' On non-SQL-Server systems sLayoutID is sent as given, not
                            ' upper-cased like the process IDs.
                            .Item("@LayoutID").Value = sLayoutID
                        End If
                        .Add("@Stream5", SqlDbType.Text)
                    Else
                        .Add("@Name", SqlDbType.VarChar, 60)
                        If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                            .Add("@ProcessID", SqlDbType.UniqueIdentifier)
                            .Item("@ProcessID").Value = oProcessID
                        Else
                            .Add("@ProcessID", SqlDbType.NVarChar, 36)
                            .Item("@ProcessID").Value = sProcessID.ToUpper
                        End If
                        .Add("@Stream5", SqlDbType.Text)
                    End If
                End With
            Else
                With c_cmdHeaderMiscUpdate.Parameters
                    If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                        .Item("@ProcessID").Value = oProcessID
                    Else
                        .Item("@ProcessID").Value = oProcessID.ToString.ToUpper
                    End If
                    .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
                End With
            End If


            Dim sRtnStringWriter As New StringWriter
            ' WriteSchema stores the column definitions along with the rows, so RestoreMiscData
            ' and RestoreLayout can rebuild the table's columns.
            dtMiscData.WriteXml(sRtnStringWriter, System.Data.XmlWriteMode.WriteSchema)

            With c_cmdHeaderMiscUpdate.Parameters
                If c_oSqlProcessor.SystemType <> TrxEnums.SystemType.HANA Then
                    .Item("@Stream5").Value = sRtnStringWriter.ToString
                    ' @Name exists only when the statement is the name-based one, or when
                    ' CreateQueries' parameters were kept; on the form-by-LayoutID path there is
                    ' no @Name, and assigning it would throw.
                    If sLayoutID.Trim = "" OrElse bIsForm = False Then
                        .Item("@Name").Value = sLayoutName
                    End If
                Else
                    .Item("@Stream5").Value = sRtnStringWriter.ToString
                    If sLayoutID.Trim = "" OrElse bIsForm = False Then
                        ' On HANA the name is stored and matched upper-cased.
                        .Item("@Name").Value = sLayoutName.ToUpper
                    End If
                End If

            End With

            ' Starts True and becomes False when the check finds no active transaction; ProcessSQL
            ' receives it so the update runs inside any transaction the caller holds.
            Dim bSqlTransactionInUse As Boolean = True
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                If c_oSqlProcessor.SqlTransactionInUse(sRtnErrMsg) = False Then
                    bSqlTransactionInUse = False
                End If
            Else
                If c_oSqlProcessor.SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                    bSqlTransactionInUse = False
                End If
            End If
            Dim iCount As Integer = 0
            ' updating data
            '******************************************************************************
            If c_oSqlProcessor.ProcessSQL(c_cmdHeaderMiscUpdate, bSqlTransactionInUse, iCount, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "UserCustomize:SaveMiscData:cmdHeaderUpdate:" + sRtnErrMsg
                Return -1
            End If

            ' Insert when nothing was updated
            If iCount = 0 And bIsForm = True Then
                With c_cmdHeaderMiscInsert.Parameters
                    Dim oLayoutID As Guid = Guid.NewGuid
                    If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                        .Item("@ProcessID").Value = oProcessID
                        .Item("@LayoutID").Value = oLayoutID
                        .Item("@Name").Value = sLayoutName
                    Else
                        .Item("@ProcessID").Value = oProcessID.ToString.ToUpper
                        .Item("@LayoutID").Value = oLayoutID.ToString.ToUpper
                        .Item("@Name").Value = sLayoutName.ToUpper
                    End If

                    .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")

                    Dim sRtnWriter As New StringWriter
                    ' The table is serialized again into a new writer; the text is the same as for
                    ' the update.
                    dtMiscData.WriteXml(sRtnWriter, System.Data.XmlWriteMode.WriteSchema)

                    .Item("@Stream5").Value = sRtnWriter.ToString
                    If bIsForm Then
                        Dim sLayoutType As String = "TRX"
                        .Item("@Type").Value = sLayoutType.Trim.ToUpper
                    End If

                    .Item("@SecurityLvl").Value = iSecurityLevel
                    .Item("@Private").Value = False
                    .Item("@CreatedBy").Value = ""
                    .Item("@CreatedDate").Value = Date.Now
                    .Item("@LastModifiedBy").Value = ""
                    .Item("@LastModifiedDate").Value = Date.Now
                    ' Misc rows are never private: PrivateOwner is NULL and Private and
                    ' UserPrivate are False.
                    .Item("@PrivateOwner").Value = DBNull.Value
                    .Item("@UserPrivate").Value = False
                End With
                ' The insert uses the same transaction flag as the update.
                If c_oSqlProcessor.ProcessSQL(c_cmdHeaderMiscInsert, bSqlTransactionInUse, iCount, sRtnErrMsg) <> 0 Then
                    sRtnErrMsg = "UserCustomize:SaveMiscData:c_cmdHeaderMiscInsert:" + sRtnErrMsg
                    Return -1
                End If
            End If


            ' Return successful indicator

        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveMiscData:" + ex.Message
            Return -1
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Saves a LayoutControl and its appearance under type SCR for a transaction GUID: not private,
    ''' no owner, and no dock or linked layouts. sLangCode is passed through unchanged and sUserName
    ''' does not reach the row.
    ''' </summary>
    Public Function SaveChangesAgilityTrxScreen(ByVal sLayoutName As String, ByVal sTransactionGuid As String, ByVal oDataLayout As DevExpress.XtraLayout.LayoutControl, ByVal sUserName As String, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer

        Dim iRtnCode As Integer = 0
        Try


            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oDataLayout.Tag = Nothing
            oDataLayout.SaveLayoutToStream(oRtnLayoutStream)

            ' The appearance goes to AprStream, which the LayoutControl RestoreChanges overload
            ' applies after the layout.
            oDataLayout.Appearance.SaveLayoutToStream(oRtnAppearenceStream)

            ' The second and third stream arguments are swapped relative to their local names, as
            ' in every SaveChanges overload: SaveLayout's second stream becomes Stream2 and its
            ' third Stream3. Both are empty here.
            iRtnCode = Me.SaveLayout(sLayoutName, sTransactionGuid, UserCustomize.LayoutTypes.AgilityTrxScreen, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, False, False, "", iSecurityLevel, sRtnErrMsg)

            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChangesAgilityTrxScreen:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function

    ''' <summary>
    ''' Saves only the GridView's main layout into Stream, under the caller's layout type, not
    ''' private and with no owner; every other stream column is stored empty.
    ''' </summary>
    Public Function SaveChangesFormBuilder(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer


        Dim iRtnCode As Integer = 0
        Try
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oGridView.Tag = Nothing
            ' Only the main layout is saved; the linked, appearance and dock streams stay empty.
            oGridView.SaveLayoutToStream(oRtnLayoutStream)

            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, False, False, "", iSecurityLevel, sRtnErrMsg)

            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChangesFormBuilder:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function


#Region " Save Changes - Private File System only "
    ''' <summary>
    ''' Saves the full TreeList layout and, when given, the dock manager's layout; Stream2, Stream3
    ''' and both appearance columns are stored empty.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oTreeList As DevExpress.XtraTreeList.TreeList, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            ' FullLayout includes every layout option group rather than the default subset.
            oTreeList.SaveLayoutToStream(oRtnLayoutStream, DevExpress.Utils.OptionsLayoutBase.FullLayout)
            If oDockManagerControl Is Nothing = False Then
                Try
                    ' A late-bound call on an Object; a dock manager that fails to save leaves the
                    ' dock stream empty and the save goes on.
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If

            ' sUserName is passed as the private owner, which SaveLayout stores only when
            ' bIsUserPrivate is True.
            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function

    ''' <summary>
    ''' Same shape as the TreeList overload: the full pivot layout into Stream, the optional dock
    ''' layout into DockPanelStream, and the other columns empty.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oPivotGrid As DevExpress.XtraPivotGrid.PivotGridControl, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oPivotGrid.SaveLayoutToStream(oRtnLayoutStream, DevExpress.Utils.OptionsLayoutBase.FullLayout)
            If oDockManagerControl Is Nothing = False Then
                Try
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If

            ' The row is written under the name, process and type given, replacing any row matched
            ' by name or by OriginalLayoutID.
            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream2, oRtnLayoutStream3, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function
    ''' <summary>
    ''' The grid goes to Stream and the embedded parent view to oRtnLayoutStream2, which the swapped
    ''' arguments below store in Stream3; Stream2 and the appearance columns stay empty.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oGridViewParentEmbedded As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            ' Tag is cleared before serialization; the restore overloads with a bLinkedOnly flag
            ' leave the loaded stream there.
            oGridView.Tag = Nothing
            oGridView.SaveLayoutToStream(oRtnLayoutStream)
            If oGridViewParentEmbedded Is Nothing = False Then
                Try
                    oGridViewParentEmbedded.SaveLayoutToStream(oRtnLayoutStream2)
                Catch ex As Exception

                End Try
            End If
            If oDockManagerControl Is Nothing = False Then
                Try
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If

            ' oRtnLayoutStream3 fills SaveLayout's second stream slot (Stream2 column) and
            ' oRtnLayoutStream2 its third (Stream3 column).
            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function
    ''' <summary>
    ''' After the argument swap the columns are: layout view → Stream, linked view → Stream2,
    ''' embedded parent → Stream3, dock → DockPanelStream. Failures saving the optional views are
    ''' swallowed, leaving their columns empty.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oGridLayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView, ByVal oGridViewParentEmbedded As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oLinkedViewControl As Object, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oGridLayoutView.Tag = Nothing
            oGridLayoutView.SaveLayoutToStream(oRtnLayoutStream)
            If oGridViewParentEmbedded Is Nothing = False Then
                Try
                    oGridViewParentEmbedded.Tag = Nothing
                    oGridViewParentEmbedded.SaveLayoutToStream(oRtnLayoutStream2)
                Catch ex As Exception

                End Try
            End If
            If oDockManagerControl Is Nothing = False Then
                Try
                    oDockManagerControl.tag = Nothing
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If
            If oLinkedViewControl Is Nothing = False Then
                Try
                    oLinkedViewControl.tag = Nothing
                    ' The linked control is late-bound, so any object with SaveLayoutToStream
                    ' works here.
                    oLinkedViewControl.SaveLayoutToStream(oRtnLayoutStream3)
                Catch ex As Exception

                End Try
            End If

            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function
    ''' <summary>
    ''' Same column mapping as the LayoutView overload: grid → Stream, linked view → Stream2,
    ''' embedded parent → Stream3; RestoreChangesNewVersion reads Stream2 and Stream3 back in that
    ''' order.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oGridView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oGridViewParentEmbedded As DevExpress.XtraGrid.Views.Grid.GridView, ByVal oLinkedViewControl As Object, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oGridView.Tag = Nothing
            oGridView.SaveLayoutToStream(oRtnLayoutStream)
            ' SaveLayout rewinds every stream again before reading, so this Seek only prepares the
            ' stream earlier.
            oRtnLayoutStream.Seek(0, IO.SeekOrigin.Begin)
            If oGridViewParentEmbedded Is Nothing = False Then
                Try
                    oGridViewParentEmbedded.Tag = Nothing
                    oGridViewParentEmbedded.SaveLayoutToStream(oRtnLayoutStream2)
                Catch ex As Exception

                End Try
            End If
            If oDockManagerControl Is Nothing = False Then
                Try
                    oDockManagerControl.tag = Nothing
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If
            If oLinkedViewControl Is Nothing = False Then
                Try
                    oLinkedViewControl.tag = Nothing
                    oLinkedViewControl.SaveLayoutToStream(oRtnLayoutStream3)
                Catch ex As Exception

                End Try
            End If

            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        ' Return successful indicator
        Return iRtnCode
    End Function
    ''' <summary>
    ''' Saves the layout control and its appearance into Stream and AprStream, the linked view and
    ''' its appearance into Stream2 and AprStream2 through the swapped arguments, and the optional
    ''' dock layout. These are the columns the LayoutControl RestoreChanges overload reads back.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oDataLayout As DevExpress.XtraLayout.LayoutControl, ByVal oLinkedViewControl As Object, ByVal oDockManagerControl As Object,
 ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oDataLayout.Tag = Nothing
            oDataLayout.SaveLayoutToStream(oRtnLayoutStream)

            oDataLayout.Appearance.SaveLayoutToStream(oRtnAppearenceStream)

            If oDockManagerControl Is Nothing = False Then
                Try

                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If
            If oLinkedViewControl Is Nothing = False Then
                Try
                    oLinkedViewControl.tag = Nothing
                    oLinkedViewControl.SaveLayoutToStream(oRtnLayoutStream3)
                    ' If the linked layout saves but its appearance throws, the layout stream is
                    ' kept and AprStream2 holds whatever had been written.
                    oLinkedViewControl.Appearance.SaveLayoutToStream(oRtnAppearenceStream2)
                Catch ex As Exception

                End Try
            End If

            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        Return iRtnCode
    End Function
    ''' <summary>
    ''' Same mapping as the LayoutControl overload: layout view and appearance into Stream and
    ''' AprStream, linked view and appearance into Stream2 and AprStream2, dock into
    ''' DockPanelStream. This overload does not clear any Tag before saving.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oLayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView, ByVal oLinkedViewControl As Object, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oLayoutView.SaveLayoutToStream(oRtnLayoutStream)

            oLayoutView.Appearance.SaveLayoutToStream(oRtnAppearenceStream)

            If oDockManagerControl Is Nothing = False Then
                Try
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If
            If oLinkedViewControl Is Nothing = False Then
                Try
                    oLinkedViewControl.SaveLayoutToStream(oRtnLayoutStream3)
                    oLinkedViewControl.Appearance.SaveLayoutToStream(oRtnAppearenceStream2)
                Catch ex As Exception

                End Try
            End If

            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        Return iRtnCode
    End Function


    ''' <summary>
    ''' Saves a vertical grid into Stream, an optional linked view into Stream2 and an optional dock
    ''' layout; the appearance columns and Stream3 stay empty.
    ''' </summary>
    Public Function SaveChanges(ByVal sLayoutName As String, ByVal sProcessID As String, ByVal sUserName As String, ByVal eLayoutType As UserCustomize.LayoutTypes, ByVal oVertGrid As DevExpress.XtraVerticalGrid.VGridControl, ByVal oLinkedViewControl As Object, ByVal oDockManagerControl As Object, ByVal bIsPrivate As Boolean, ByVal bIsUserPrivate As Boolean, ByVal iSecurityLevel As Short, ByVal sLangCode As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtnCode As Integer = 0
        Try
            sLangCode = "en_US"
            '*** Init data and column definitions
            Dim oRtnLayoutStream As New System.IO.MemoryStream
            Dim oRtnLayoutStream2 As New System.IO.MemoryStream
            Dim oRtnLayoutStream3 As New System.IO.MemoryStream
            Dim oRtnLayoutStream4 As New System.IO.MemoryStream
            Dim oRtnAppearenceStream As New System.IO.MemoryStream
            Dim oRtnAppearenceStream2 As New System.IO.MemoryStream
            Dim oRtnDockPanelStream As New System.IO.MemoryStream

            oVertGrid.SaveLayoutToStream(oRtnLayoutStream)

            If oDockManagerControl Is Nothing = False Then
                Try
                    oDockManagerControl.SaveLayoutToStream(oRtnDockPanelStream)
                Catch ex As Exception
                End Try
            End If
            If oLinkedViewControl Is Nothing = False Then
                Try
                    oLinkedViewControl.SaveLayoutToStream(oRtnLayoutStream3)
                Catch ex As Exception

                End Try
            End If

            iRtnCode = Me.SaveLayout(sLayoutName, sProcessID, eLayoutType, sLangCode, oRtnLayoutStream, oRtnLayoutStream3, oRtnLayoutStream2, oRtnLayoutStream4, oRtnAppearenceStream, oRtnAppearenceStream2, oRtnDockPanelStream, bIsPrivate, bIsUserPrivate, sUserName, iSecurityLevel, sRtnErrMsg)


            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:SaveChanges:" + ex.Message
            Return -1
        End Try

        Return iRtnCode
    End Function
#End Region

    ''' <summary>
    ''' Looks up the LayoutID of a layout by name, matching this process's row or a shared row whose
    ''' ProcessID is NULL. When nothing matches, sRtnLayoutID keeps its incoming value and
    ''' bRtnRecordsFound is False; the function returns its default 0. The read joins any
    ''' transaction already active.
    ''' </summary>
    Public Function GetLayoutID(sProcessID As String, sLayoutName As String, ByVal sLangCode As String, ByRef sRtnLayoutID As String, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim dtRow As DataRow

        Try
            '*** Init data and column definitions

            CreateQueries()

            ' A blank process ID sends DBNull, so only shared NULL-process rows can match.
            If sProcessID.Trim = "" Then
                c_cmdReadByProIdLayoutName.Parameters("@ProcessID").Value = DBNull.Value
            ElseIf c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                Dim oProcessID = New Guid(sProcessID)
                c_cmdReadByProIdLayoutName.Parameters("@ProcessID").Value = oProcessID
            Else
                c_cmdReadByProIdLayoutName.Parameters("@ProcessID").Value = sProcessID.ToUpper
            End If

            ' The name is used as given, not upper-cased the way SaveLayout stores it, so a match
            ' depends on the caller's casing or on the database collation.
            c_cmdReadByProIdLayoutName.Parameters("@Name").Value = sLayoutName
            c_cmdReadByProIdLayoutName.Parameters("@LanguageCode").Value = sLangCode.Replace("-", "_")

            Dim bSqlTransactionInUse As Boolean = True
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                If c_oSqlProcessor.SqlTransactionInUse(sRtnErrMsg) = False Then
                    bSqlTransactionInUse = False
                End If
            Else
                If c_oSqlProcessor.SAPSqlTransactionInUse(sRtnErrMsg) = False Then
                    bSqlTransactionInUse = False
                End If
            End If
            ' ReturnSingleRow receives whether a transaction is active, so the lookup runs inside
            ' it when one exists.
            If c_oSqlProcessor.ReturnSingleRow(c_cmdReadByProIdLayoutName, bSqlTransactionInUse, dtRow, bRtnRecordsFound, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "UserCustomize:GetLayoutID:" + sRtnErrMsg
                Return -1
            End If
            If bRtnRecordsFound = True Then
                sRtnLayoutID = dtRow.Item("LayoutID").ToString
            End If

        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:GetLayoutID:" + sRtnErrMsg
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Returns the layouts of a process that the named user may see. The query tags each layout up
    ''' to three times: 1 if assigned to any role or user, 2 if assigned to this user directly or
    ''' through one of their roles, 3 for every layout of the process. Only the 3 rows are copied
    ''' out, and then any layout with a 1 but no 2, that is, assigned to others but not to this
    ''' user, is removed.
    ''' </summary>
    Public Function ReadCustomizationsWithRoleLogic(sProcessID As String, sUserName As String, ByVal sLangCode As String, ByRef dtRtnRecords As DataTable, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim iRtnCode As Integer = 0
        Dim dtTmpRtn As DataTable = Nothing


        Try
            '********************************************************************************************
            '* Create SQL statements
            '********************************************************************************************
            CreateQueries()

            '*** Assign parameter values
            With c_cmdReadWithRoleLogic.Parameters
                ' The process ID is required; a blank or malformed one throws and returns -1.
                Dim oUID As New Guid(sProcessID)
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                    .Item("@ProcessID").Value = oUID
                Else
                    .Item("@ProcessID").Value = oUID.ToString.ToUpper
                End If

                ' The user name feeds only the second part of the query; the first part checks
                ' assignments to anyone.
                .Item("@UserName").Value = sUserName
                .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
            End With


            ' Read the requested layout records

            iRtnCode = c_oSqlProcessor.ReturnValues(c_cmdReadWithRoleLogic, False, dtTmpRtn, bRtnRecordsFound, sRtnErrMsg)
            If iRtnCode <> 0 Then
                sRtnErrMsg = "UserCustomize:ReadCustomizationsWithRoleLogic:" + sRtnErrMsg
                Return -1
            End If


            '*** Create instance of Datatable to package results
            dtRtnRecords = dtTmpRtn.Clone

            ' dtRtnRecords is a Clone of the query result, so it has the same columns but no rows;
            ' rows are copied value by value below.
            Dim drDataRow As DataRow = Nothing
            Dim drCopyDataRow As DataRow = Nothing
            Dim dcColumn As DataColumn

            For Each drDataRow In dtTmpRtn.Rows
                ' Only tag 3 rows are copied. UNION removes identical rows within that part, so
                ' each layout of the process appears once in dtRtnRecords.
                Select Case CInt(drDataRow.Item("DisplaySeqNo"))
                    Case 3
                        drCopyDataRow = dtRtnRecords.NewRow
                        For Each dcColumn In dtRtnRecords.Columns
                            drCopyDataRow.Item(dcColumn.ColumnName) = drDataRow.Item(dcColumn.ColumnName)
                        Next


                        dtRtnRecords.Rows.Add(drCopyDataRow)
                End Select
            Next

            '*****************************************
            '* Delete duplicate reports
            '***************************************
            Dim bDataFoundInDTRows As Boolean = False
            Dim bDataFoundInDTTemp As Boolean = False
            Dim sLayoutID As String = ""
            Dim iLayOutIndex As Short = 0
            ' Walks the copied rows from last to first: Delete on a row added since the last
            ' AcceptChanges detaches it at once, and going backwards keeps the remaining indexes
            ' valid. The index is a Short, so a result of more than 32,768 rows overflows.
            iLayOutIndex = dtRtnRecords.Rows.Count - 1
            While iLayOutIndex >= 0
                drCopyDataRow = dtRtnRecords.Rows(iLayOutIndex)
                sLayoutID = drCopyDataRow.Item("LayoutID").ToString.Trim.ToUpper
                bDataFoundInDTRows = False
                bDataFoundInDTTemp = False

                For Each drDataRow In dtTmpRtn.Rows
                    ' Every raw row is scanned for each copied row, so the work grows with the
                    ' product of the two counts; IDs are compared trimmed and upper-cased so GUID
                    ' text in either case matches.
                    If sLayoutID = drDataRow.Item("layoutid").ToString.Trim.ToUpper Then
                        Select Case CInt(drDataRow.Item("DisplaySeqNo"))
                            Case 1
                                bDataFoundInDTRows = True
                            Case 2
                                bDataFoundInDTTemp = True
                        End Select

                    End If

                Next
                ' Example: layout A assigned to role R has tags 1 and 2 for a member of R and is
                ' kept, but only tag 1 for anyone else and is removed; an unassigned layout B has
                ' neither tag and is kept for everyone.
                If bDataFoundInDTRows And Not bDataFoundInDTTemp Then
                    drCopyDataRow.Delete()
                End If
                iLayOutIndex -= 1
            End While

            ' AcceptChanges settles any remaining delete marks and leaves every row Unchanged for
            ' the caller.
            dtRtnRecords.AcceptChanges()
            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:ReadCustomizationsWithRoleLogic:" + ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Lists Name, SeqNo, security level, Private flag and LayoutID of every layout stored for one
    ''' process, ordered by name, with no role filtering; the language code is sent but the query
    ''' does not use it.
    ''' </summary>
    Public Function ReadCustomizations(ByVal sProcessID As String, ByVal sLangCode As String, ByRef dtRtnRecords As DataTable, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer


        Try
            '********************************************************************************************
            '* Create SQL statements
            '********************************************************************************************
            CreateQueries()

            '*** Assign parameter values
            With c_cmdRead.Parameters
                Dim oUID As New Guid(sProcessID)
                If c_oSqlProcessor.SystemType = TrxEnums.SystemType.DataBase Then
                    .Item("@ProcessID").Value = oUID
                Else
                    .Item("@ProcessID").Value = oUID.ToString.ToUpper
                End If

                .Item("@LanguageCode").Value = sLangCode.Replace("-", "_")
            End With
            ' The processor fills dtRtnRecords and reports in bRtnRecordsFound whether any row
            ' came back.
            If c_oSqlProcessor.ReturnValues(c_cmdRead, False, dtRtnRecords, bRtnRecordsFound, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "UserCustomize:ReadCustomizations:" + sRtnErrMsg
                Return -1
            End If

            ' Return successful indicator
        Catch ex As Exception
            sRtnErrMsg = "UserCustomize:ReadCustomizations:" + ex.Message
            Return -1
        End Try
    End Function

#Region " CreateQueries "

    ''' <exclude /> 
    Private Function CreateQueries() As Integer
        ' Rebuilds the text and parameter list of every shared command from scratch on each call,
        ' sizing ID parameters by SystemType. Because each parameter list is cleared, callers
        ' assign values only after this runs, and the names and types added here must match what
        ' the calling methods assign, since reading a parameter name not added here throws. The
        ' return value is never set, so it is always 0.
        Dim sSelect As String

        '*** Delete a layout by its ID
        sSelect = "Delete from wslayout where LayoutID = @LayoutID"
        c_cmdDeleteByLayoutID.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdDeleteByLayoutID.Parameters
            .Clear()
            ' UniqueIdentifier on SQL Server systems; other systems keep GUIDs as 36-character
            ' text.
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@LayoutID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@LayoutID", SqlDbType.NVarChar, 36)
            End If
        End With

        '*** Delete all layouts of a process
        sSelect = "Delete from wslayout where ProcessID = @ProcessID"
        ' Deletes by process only, so shared rows with a NULL ProcessID are never removed by
        ' DeleteAllLayouts.
        c_cmdDeleteAll.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdDeleteAll.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
        End With

        '*** Clear the detail layouts of a process
        sSelect = "Update wslayout set stream2 = null where ProcessID = @ProcessID"
        ' Clears only the Stream2 column; the rows and all their other columns stay.
        c_cmdDeleteDetailOnlyAll.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdDeleteDetailOnlyAll.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
        End With

        '********************************************************************************************
        '* Create c_cmdReadWithRoleLogic
        '********************************************************************************************
        sSelect = "select wslayout.Name, wslayout.SeqNo, wslayout.securityLvl, wslayout.Private, wslayout.LayoutID, wslayout.UserPrivate, wslayout.PrivateOwner,  1 AS DisplaySeqNo from wslayout "
        ' Part 1 (DisplaySeqNo 1): layouts of the process assigned to any role that has users, or
        ' to any user directly; USER1 and USER2 are unfiltered, so this part means "assigned to
        ' someone".
        sSelect += "where wslayout.LayoutID in "
        sSelect += "("
        sSelect += "select wsLayoutAssignment.LayoutID from wsLayoutAssignment where "
        sSelect += "wsLayoutAssignment.RoleUserID in ("


        sSelect += "select wsrole.RoleID as RoleUserID from wsrole "
        sSelect += "inner join wsUserRoles on wsUserRoles.RoleID = wsrole.RoleID "
        sSelect += "WHERE wsUserRoles.UserID IN ("

        ' c_sWISYSDB is spliced into the text, so it must already name the right schema before
        ' CreateQueries runs: "FENBENEX.dbo" on SQL Server, "FENBENEX" on HANA.
        sSelect += "SELECT USER1.USERID FROM " + c_sWISYSDB + ".wsUsers as USER1 "
        sSelect += ")"
        sSelect += "UNION "
        ' The UNION adds every user ID as a possible RoleUserID, so direct assignments to users
        ' count alongside role assignments.
        sSelect += "select USER2.UserID as RoleUserID from " + c_sWISYSDB + ".wsUsers as USER2 "
        sSelect += ")"
        sSelect += ")"
        sSelect += "and wslayout.ProcessID = @ProcessID "

        sSelect += "UNION "
        ' Part 2 (DisplaySeqNo 2): the same test limited to @userName, covering the roles that
        ' user belongs to and the user's own ID.
        sSelect += "select wslayout.Name, wslayout.SeqNo, wslayout.securityLvl, wslayout.Private, wslayout.LayoutID, wslayout.UserPrivate, wslayout.PrivateOwner, 2 AS DisplaySeqNo from wslayout "
        sSelect += "where wslayout.LayoutID in"
        sSelect += "("
        sSelect += "select wsLayoutAssignment.LayoutID from wsLayoutAssignment where "
        sSelect += "wsLayoutAssignment.RoleUserID in ("

        sSelect += "select wsrole.RoleID as RoleUserID from wsrole "
        sSelect += "inner join wsUserRoles on wsUserRoles.RoleID = wsrole.RoleID "
        sSelect += "WHERE wsUserRoles.UserID IN ("
        sSelect += "SELECT USER3.USERID FROM " + c_sWISYSDB + ".wsUsers as USER3 WHERE USER3.UserName  = @userName "
        sSelect += ")"
        sSelect += "UNION "
        sSelect += "select USER4.UserID as RoleUserID from " + c_sWISYSDB + ".wsUsers as USER4 "

        sSelect += "WHERE USER4.userName = @userName "

        sSelect += ")"
        sSelect += ")"
        sSelect += "and wslayout.ProcessID = @ProcessID "

        sSelect += "UNION "
        ' Part 3 (DisplaySeqNo 3): every layout of the process. DisplaySeqNo differs between
        ' parts, so UNION keeps a layout once per part it appears in.
        sSelect += "select wslayout.Name, wslayout.SeqNo, wslayout.securityLvl, wslayout.Private, wslayout.LayoutID, wslayout.UserPrivate,wslayout.PrivateOwner, 3 AS DisplaySeqNo from wslayout "
        sSelect += "where ProcessID = @ProcessID "


        ' Rows come back grouped by tag and then by name.
        sSelect += "order by DisplaySeqNo, wslayout.name"

        c_cmdReadWithRoleLogic.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdReadWithRoleLogic.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
            ' @UserName is the only value the second part filters on; VarChar(50) matches the
            ' PrivateOwner width.
            .Add("@UserName", SqlDbType.VarChar, 50)
        End With

        '********************************************************************************************
        '* Create select statement (layouts of a process)
        '********************************************************************************************
        sSelect = "Select Name, SeqNo, securityLvl, Private, LayoutID from wsLayout where ProcessID = @ProcessID order by Name"


        ' Plain listing used by ReadCustomizations, with no role logic.
        c_cmdRead.CommandText = sSelect

        With c_cmdRead.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
        End With

        '********************************************************************************************
        '* Create select statement
        '********************************************************************************************

        sSelect = "Select LayoutID from wsLayout where Name = @Name and (ProcessID = @ProcessID or ProcessID is null) "
        ' Used by GetLayoutID: the name with either this process or a NULL process.
        c_cmdReadByProIdLayoutName.CommandText = sSelect
        With c_cmdReadByProIdLayoutName.Parameters
            .Clear()
            .Add("@Name", SqlDbType.VarChar, 60)
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
        End With


        '********************************************************************************************
        '* Create c_cmdHeaderDelete
        '********************************************************************************************
        sSelect = "Delete from wsLayout where Name = @Name and (ProcessID = @ProcessID or ProcessID is null) "
        ' Same name and process-or-NULL match as the reads, so a delete for one process also
        ' removes a shared layout of that name.
        c_cmdHeaderDelete.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdHeaderDelete.Parameters
            .Clear()
            .Add("@Name", SqlDbType.VarChar, 60)
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
        End With


        '********************************************************************************************
        '* Create select statement
        '********************************************************************************************
        sSelect = "select LayoutID, SecurityLvl, Stream, stream2, Stream3, Stream4, Stream5, AprStream, AprStream2, DockPanelStream from wsLayout where Name = @Name and (ProcessID = @ProcessID or ProcessID is null) "


        ' RestoreLayout reads these columns by name, so a column renamed here must also be renamed
        ' there.
        c_cmdHeaderRead.CommandText = sSelect

        With c_cmdHeaderRead.Parameters
            .Clear()
            .Add("@Name", SqlDbType.VarChar, 60)
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
        End With

        '********************************************************************************************
        '* Create select statement
        '********************************************************************************************
        sSelect = "select Stream4 from wsLayout where LayoutID = @LayoutID "


        ' Used by SaveLayout to carry Stream4 forward from the row it is about to replace by ID.
        c_cmdHeaderStream4Read.CommandText = sSelect

        With c_cmdHeaderStream4Read.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@LayoutID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@LayoutID", SqlDbType.NVarChar, 36)
            End If
        End With

        '********************************************************************************************
        '* Create c_cmdHeaderFullUpdate
        '********************************************************************************************
        sSelect = "Update wsLayout ("
        sSelect += "LayoutID, Name, Type, Stream, Stream2, Stream3, Stream4, AprStream, AprStream2, DockPanelStream, ProcessID, SecurityLvl, Private, CreatedBy, CreatedDate, LastModifiedBy, LastModifiedDate) "
        sSelect += "Values("
        sSelect += "@LayoutID, @Name, @Type, @Stream, @Stream2, @Stream3, @Stream4, @AprStream, @AprStream2, @DockPanelStream, @ProcessID, @SecurityLvl, @Private, @CreatedBy, @CreatedDate, @LastModifiedBy, @LastModifiedDate) "
        c_cmdHeaderFullUpdate.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdHeaderFullUpdate.Parameters
        End With


        '********************************************************************************************
        '* Create c_cmdHeaderInsert
        '********************************************************************************************
        sSelect = "Insert into wsLayout ("
        sSelect += "LayoutID, Name, Type, Stream, Stream2, Stream3, Stream4, AprStream, AprStream2, DockPanelStream, ProcessID, SecurityLvl, Private, CreatedBy, CreatedDate, LastModifiedBy, LastModifiedDate, UserPrivate, PrivateOwner, LanguageCode) "
        sSelect += "Values("
        sSelect += "@LayoutID, @Name, @Type, @Stream, @Stream2, @Stream3, @Stream4, @AprStream, @AprStream2, @DockPanelStream, @ProcessID, @SecurityLvl, @Private, @CreatedBy, @CreatedDate, @LastModifiedBy, @LastModifiedDate, @UserPrivate, @PrivateOwner, @LanguageCode) "
        ' The insert used by SaveLayout: each of its 20 columns has a parameter of the same name
        ' added below, and SaveLayout assigns all 20.
        c_cmdHeaderInsert.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdHeaderInsert.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@LayoutID", SqlDbType.UniqueIdentifier)
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@LayoutID", SqlDbType.NVarChar, 36)
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@Name", SqlDbType.VarChar, 60)
            ' VarChar(3) fits the three-letter Type codes that SaveLayout derives from
            ' LayoutTypes.
            .Add("@Type", SqlDbType.VarChar, 3)
            ' Text parameters carry the serialized layout text with no length limit set.
            .Add("@Stream", SqlDbType.Text)
            .Add("@Stream2", SqlDbType.Text)
            .Add("@Stream3", SqlDbType.Text)
            .Add("@Stream4", SqlDbType.Text)
            .Add("@AprStream", SqlDbType.Text)
            .Add("@AprStream2", SqlDbType.Text)
            .Add("@DockPanelStream", SqlDbType.Text)
            ' SmallInt matches the Short iSecurityLevel, including the -1000 value SaveLayout may
            ' write when no row exists.
            .Add("@SecurityLvl", SqlDbType.SmallInt, 2)
            .Add("@Private", SqlDbType.Bit, 1)
            .Add("@UserPrivate", SqlDbType.Bit, 1)
            .Add("@PrivateOwner", SqlDbType.VarChar, 50)
            .Add("@CreatedBy", SqlDbType.VarChar, 50)
            .Add("@CreatedDate", SqlDbType.DateTime, 8)
            .Add("@LastModifiedBy", SqlDbType.VarChar, 50)
            .Add("@LastModifiedDate", SqlDbType.DateTime, 8)
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)

        End With


        '********************************************************************************************
        '* Create c_cmdHeaderMiscInsert
        '********************************************************************************************
        sSelect = "Insert into wsLayout ("
        sSelect += "LayoutID, Name, Type, ProcessID, Stream5, SecurityLvl, Private, CreatedBy, CreatedDate, LastModifiedBy, LastModifiedDate, UserPrivate, PrivateOwner, LanguageCode) "
        sSelect += "Values("
        sSelect += "@LayoutID, @Name, @Type, @ProcessID, @Stream5, @SecurityLvl, @Private, @CreatedBy, @CreatedDate, @LastModifiedBy, @LastModifiedDate, @UserPrivate, @PrivateOwner, @LanguageCode) "
        ' Used only by SaveMiscData for form rows: 14 columns, each with a matching parameter; the
        ' layout stream columns are left NULL.
        c_cmdHeaderMiscInsert.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdHeaderMiscInsert.Parameters
            .Clear()
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@LayoutID", SqlDbType.UniqueIdentifier)
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@LayoutID", SqlDbType.NVarChar, 36)
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@Name", SqlDbType.VarChar, 60)
            .Add("@Type", SqlDbType.VarChar, 3)
            .Add("@Stream5", SqlDbType.Text)
            .Add("@SecurityLvl", SqlDbType.SmallInt, 2)
            .Add("@Private", SqlDbType.Bit, 1)
            .Add("@CreatedBy", SqlDbType.VarChar, 50)
            .Add("@CreatedDate", SqlDbType.DateTime, 8)
            .Add("@LastModifiedBy", SqlDbType.VarChar, 50)
            .Add("@LastModifiedDate", SqlDbType.DateTime, 8)
            .Add("@UserPrivate", SqlDbType.Bit, 1)
            .Add("@PrivateOwner", SqlDbType.VarChar, 50)
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
        End With

        '********************************************************************************************
        '* Create c_cmdHeaderMiscUpdate
        '********************************************************************************************
        If c_oSqlProcessor.SystemType() <> TrxEnums.SystemType.HANA Then
            sSelect = "Update wslayout set Stream5 = @Stream5 where  Name = @Name and ProcessID = @ProcessID"
        Else
            sSelect = "Update ""WSLAYOUT"" set ""STREAM5"" = @Stream5 where  ""NAME"" = @Name and ""PROCESSID"" = @ProcessID"
        End If
        c_cmdHeaderMiscUpdate.CommandText = sSelect
        '*** Add parameters to command object, assign constant values
        With c_cmdHeaderMiscUpdate.Parameters
            .Clear()
            .Add("@Name", SqlDbType.VarChar, 60)
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
            End If
            .Add("@Stream5", SqlDbType.Text)
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
        End With

        '********************************************************************************************
        '* Create select statement by Process ID, Name and type
        '********************************************************************************************
        sSelect = "select LayoutID, SecurityLvl, Stream5 from wsLayout where Name = @Name and ProcessID = @ProcessID and Type = @LayoutType "


        ' An exact match on name, process and Type, used by RestoreMiscData; shared NULL-process
        ' rows never match.
        c_cmdReadMisc.CommandText = sSelect

        With c_cmdReadMisc.Parameters
            .Clear()
            .Add("@Name", SqlDbType.VarChar, 60)
            If c_oSqlProcessor.SystemType() = TrxEnums.SystemType.DataBase Then
                .Add("@ProcessID", SqlDbType.UniqueIdentifier)
                ' The Type parameter is VarChar on SQL Server systems and NVarChar elsewhere, like
                ' the ID parameters.
                .Add("@LayoutType", SqlDbType.VarChar, 30)
            Else
                .Add("@ProcessID", SqlDbType.NVarChar, 36)
                .Add("@LayoutType", SqlDbType.NVarChar, 30)
            End If
            .Add("@LanguageCode", SqlDbType.NVarChar, 10)
        End With

    End Function

#End Region



#Region " IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose so later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <exclude /> 
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The commands are disposed only when disposing is True, i.e. from the public Dispose; the
        ' flag is set either way.
        If Not Me.disposedValue Then
            If disposing Then
                '********************************************************************************************
                '* Dispose SQL Command Objects
                '********************************************************************************************
                Me.c_cmdHeaderInsert.Dispose()
                Me.c_cmdHeaderDelete.Dispose()
                Me.c_cmdHeaderRead.Dispose()
                Me.c_cmdRead.Dispose()
                Me.c_cmdDeleteAll.Dispose()
                Me.c_cmdDeleteDetailOnlyAll.Dispose()
                Me.c_cmdHeaderMiscInsert.Dispose()
                Me.c_cmdReadByProIdLayoutName.Dispose()
                Me.c_cmdHeaderStream4Read.Dispose()

            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <exclude /> 
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this instance after the explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
