' Keeps a Startup.XML list of servers in a CompanyServers table and moves it between a common copy
' and a roaming user copy. Add, update and remove edit the file in the folder GetCommonAppFolder
' returns. The read path uses GetSpecialAppFolder for the roaming (ApplicationData) and common
' (CommonApplicationData) copies. Each method loads the file into a fresh DataSet, edits rows
' matched on trimmed, upper-cased Server names, and writes the whole file back, so no data is held
' between calls. ReadStartupXMLForServers loads copies through GetStartUpXML, migrates a missing
' roaming file or missing columns from the common copy, and returns a view sorted by last use. The
' public methods report failures as -1 with text in sRtnErrMsg.
Imports System.IO

Public Class StartupXml
    'settings file folder
    'default Windows 7: C:\Users\{username}\AppData\Roaming
    'default Windows 10: C:\Users\{username}\AppData\Roaming
    'Options to use: 'ProgramData   'AppData    '(this is the path for the application whole package)
    Private c_bDebugMode As Boolean = False

    ''' <summary>
    ''' Shows a message box only when c_bDebugMode is set. The same flag gates the other diagnostic
    ''' message boxes, which show the folder being written and which copy of Startup.XML was found.
    ''' </summary>
    Sub New()
        If c_bDebugMode = True Then
            MsgBox("In debug mode")
        End If
    End Sub

    ''' <summary>
    ''' Appends one server row and rewrites the file. Returns 0 by falling off the end of the
    ''' function, or -1 with sRtnErrMsg set. An existing entry for the same server is not checked
    ''' for, so calling twice adds two rows.
    ''' </summary>
    Public Function AddNewServerToStartupXML(ByVal sNewServer As String, ByVal sServerType As String, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSettingsFolder As String = ""
            Dim oTrxCommon As New TrxCommon()

            'Add the record to the startup.xml file
            If oTrxCommon.GetCommonAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg) <> 0 Then
                ' GetCommonAppFolder has already put its own error text in sRtnErrMsg.
                Return -1
            End If
            Dim dsStartupXML As New DataSet
            Dim oServerRowsCollection As New Collection
            ' An existing file is read first. When no file exists, the row goes into a new
            ' CompanyServers table, which is written out at the end.
            If File.Exists(sSettingsFolder & "\Startup.XML") Then
                dsStartupXML.ReadXml(sSettingsFolder & "\Startup.XML")
            Else
                ' A fresh table starts with only Server; the checks below add LastUsed and
                ' SystemType, so the new row always has all three columns.
                dsStartupXML.Tables.Add("CompanyServers").Columns.Add("Server")
            End If
            'Add column if it doesn't exist
            If dsStartupXML.Tables("CompanyServers").Columns.Contains("LastUsed") = False Then
                ' LastUsed is kept as text; an older file may not have the column yet.
                Dim tempColumn As DataColumn = dsStartupXML.Tables("CompanyServers").Columns.Add("LastUsed", Type.GetType("System.String"))
            End If
            If dsStartupXML.Tables("CompanyServers").Columns.Contains("LastUsed") = False Then
                dsStartupXML.Tables("CompanyServers").Columns.Add("LastUsed")
            End If
            If dsStartupXML.Tables("CompanyServers").Columns.Contains("SystemType") = False Then
                dsStartupXML.Tables("CompanyServers").Columns.Add("SystemType")
            End If
            Dim drNewCompanyRow As DataRow = Nothing
            drNewCompanyRow = dsStartupXML.Tables("CompanyServers").NewRow
            ' The name is trimmed on the way in, matching the trimmed, case-insensitive
            ' comparisons the other methods use to find it again.
            drNewCompanyRow("Server") = sNewServer.Trim()
            ' A fixed early date marks the server as never used, so it sorts below every server
            ' stamped with Date.Now when ReadStartupXMLForServers orders by LastUsedDate
            ' descending.
            drNewCompanyRow("LastUsed") = New Date(1753, 1, 1)
            drNewCompanyRow("SystemType") = sServerType
            dsStartupXML.Tables("CompanyServers").Rows.Add(drNewCompanyRow)
            dsStartupXML.Tables("CompanyServers").AcceptChanges()
            ' Written with no inline schema, so the next plain ReadXml infers each column as text.
            dsStartupXML.WriteXml(sSettingsFolder & "\Startup.XML")
        Catch ex As Exception
            sRtnErrMsg = "Failed updating Startup.XML:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Sets Color on every row whose Server matches sServer, trimmed and in any case. When the file
    ''' is missing nothing is written and the result is 0. A file without a CompanyServers table
    ''' makes the Tables lookup return Nothing, which throws and is reported as -1.
    ''' </summary>
    Public Function UpdateStartupXMLColor(sServer As String, ByVal iColorValue As Integer, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSettingsFolder As String = ""
            Dim oTrxCommon As New TrxCommon()

            If oTrxCommon.GetCommonAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg) <> 0 Then
                Return -1
            End If
            Dim dsStartupXML As New DataSet
            Dim oServerRowsCollection As New Collection
            If File.Exists(sSettingsFolder & "\Startup.XML") Then
                dsStartupXML.ReadXml(sSettingsFolder & "\Startup.XML")
                'Add column if it doesn't exist
                If dsStartupXML.Tables("CompanyServers").Columns.Contains("Color") = False Then
                    Dim tempColumn As DataColumn = New DataColumn()
                    ' Color is typed Int32 here, and because the write below embeds the schema,
                    ' that type is kept in the file and comes back on the next read.
                    dsStartupXML.Tables("CompanyServers").Columns.Add("Color", Type.GetType("System.Int32"))
                End If
                If dsStartupXML.Tables("CompanyServers").Columns.Contains("Color") = True Then
                    'Update the color for this server
                    Dim drRowCompanyServer As DataRow = Nothing
                    For Each drRowCompanyServer In dsStartupXML.Tables("CompanyServers").Rows
                        If drRowCompanyServer("Server").ToString.Trim.ToUpper() = sServer.Trim.ToUpper() Then
                            drRowCompanyServer("Color") = iColorValue
                            dsStartupXML.Tables("CompanyServers").AcceptChanges()
                            ' The file is rewritten inside the loop, once per matching row, with
                            ' the schema embedded so column types survive.
                            dsStartupXML.WriteXml(sSettingsFolder & "\Startup.XML", XmlWriteMode.WriteSchema)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "Failed updating company date last used:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Stamps LastUsed with the current time on every matching row, under the same missing-file and
    ''' missing-table rules as UpdateStartupXMLColor. This stamp moves a server to the top of the
    ''' view ReadStartupXMLForServers returns.
    ''' </summary>
    Public Function UpdateStartupXMLDateLastUsed(ByVal sServer As String, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSettingsFolder As String = ""
            Dim oTrxCommon As New TrxCommon()

            If oTrxCommon.GetCommonAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg) <> 0 Then
                Return -1
            End If
            Dim dsStartupXML As New DataSet
            Dim oServerRowsCollection As New Collection
            If File.Exists(sSettingsFolder & "\Startup.XML") Then
                dsStartupXML.ReadXml(sSettingsFolder & "\Startup.XML")
                'Add column if it doesn't exist
                If dsStartupXML.Tables("CompanyServers").Columns.Contains("LastUsed") = False Then
                    Dim tempColumn As DataColumn = dsStartupXML.Tables("CompanyServers").Columns.Add("LastUsed", Type.GetType("System.String"))
                End If
                If dsStartupXML.Tables("CompanyServers").Columns.Contains("LastUsed") = True Then
                    'Update the date for this server
                    Dim drRowCompanyServer As DataRow = Nothing
                    For Each drRowCompanyServer In dsStartupXML.Tables("CompanyServers").Rows
                        If drRowCompanyServer("Server").ToString.Trim.ToUpper() = sServer.Trim.ToUpper() Then
                            ' Date.Now goes into a text column as its string form;
                            ' ReadStartupXMLForServers converts it back to a date for sorting.
                            drRowCompanyServer("LastUsed") = Date.Now
                            dsStartupXML.Tables("CompanyServers").AcceptChanges()
                            dsStartupXML.WriteXml(sSettingsFolder & "\Startup.XML", XmlWriteMode.WriteSchema)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "Failed updating company date last used:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Deletes the first row whose Server matches, ignoring case and surrounding spaces; later
    ''' duplicates stay. A missing file or no match leaves everything untouched and returns 0.
    ''' </summary>
    Public Function RemoveServerFromStartupXML(ByVal sServerName As String, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSettingsFolder As String = ""
            Dim oTrxCommon As New TrxCommon()

            If oTrxCommon.GetCommonAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg) <> 0 Then
                Return -1
            End If
            Dim dsStartupXML As New DataSet
            Dim oServerRowsCollection As New Collection
            If File.Exists(sSettingsFolder & "\Startup.XML") Then
                dsStartupXML.ReadXml(sSettingsFolder & "\Startup.XML")
                'Find server in file and delete
                Dim drRowCompanyServer As DataRow = Nothing
                For Each drRowCompanyServer In dsStartupXML.Tables("CompanyServers").Rows
                    If drRowCompanyServer("Server").ToString.Trim.ToUpper() = sServerName.Trim.ToUpper() Then
                        drRowCompanyServer.Delete()
                        ' AcceptChanges removes the deleted row from Rows, changing the collection
                        ' being enumerated; the Exit For right after keeps the loop from going on
                        ' over it.
                        dsStartupXML.Tables("CompanyServers").AcceptChanges()
                        dsStartupXML.WriteXml(sSettingsFolder & "\Startup.XML", XmlWriteMode.WriteSchema)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            sRtnErrMsg = "Failed removing server from startup.xml:" + ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the roaming copy in the ApplicationData folder with the given data set, without
    ''' an inline schema. Returns 0 by default on success, or -1 when the write throws.
    ''' </summary>
    Private Function WriteStartupToRoaming(ByVal dsDataSet As DataSet, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim sSettingsFolder As String = ""
            Dim oTrxCommon As New TrxCommon()
            oTrxCommon.GetSpecialAppFolder(Environment.SpecialFolder.ApplicationData, TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg)
            If c_bDebugMode = True Then
                MsgBox("Write startup.xml to " & sSettingsFolder & "\Startup.XML")
            End If
            dsDataSet.WriteXml(sSettingsFolder & "\Startup.XML")
        Catch ex As Exception
            sRtnErrMsg = "WriteStartupToRoaming:" + ex.Message
            If c_bDebugMode = True Then
                MsgBox(sRtnErrMsg)
            End If
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Loads Startup.XML into a new StartupXMLValidate from the roaming folder when bGetFromRoaming
    ''' is True, else from the CommonApplicationData folder. The object is created before the Try,
    ''' so the caller gets one even when this fails. The result is the folder lookup's return code,
    ''' or -1 on an exception. A file with no CompanyServers table is deleted and reported as not
    ''' found, so when StartupXMLFound is True and the result is 0, the table exists.
    ''' </summary>
    Private Function GetStartUpXML(ByVal bGetFromRoaming As Boolean, ByRef oStartupXMLValidate As Fenbenex.AllSystem.StartupXMLValidate, ByRef sRtnErrMsg As String) As Integer
        Dim iRetVal As Integer = 0
        oStartupXMLValidate = New StartupXMLValidate()
        Try
            Dim sSettingsFolder As String = ""
            Dim oTrxCommon As New TrxCommon()

            If bGetFromRoaming = True Then
                iRetVal = oTrxCommon.GetSpecialAppFolder(Environment.SpecialFolder.ApplicationData, TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg)
            Else
                iRetVal = oTrxCommon.GetSpecialAppFolder(Environment.SpecialFolder.CommonApplicationData, TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolder, sRtnErrMsg)
            End If
            If File.Exists(sSettingsFolder & "\Startup.XML") = False Then
                'File Doesn't exist at this location
                oStartupXMLValidate.StartupXMLFound = False
            Else
                oStartupXMLValidate.StartupXMLFound = True
                ' ReadXml loads into the empty data set made by the StartupXMLValidate
                ' constructor.
                oStartupXMLValidate.StartupXMLDataSet.ReadXml(sSettingsFolder & "\Startup.XML")
                ' These flags record which later-added columns the file already has;
                ' ReadStartupXMLForServers fills in the ones left False.
                If oStartupXMLValidate.StartupXMLDataSet.Tables.Contains("CompanyServers") = True Then
                    If oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Columns.Contains("SystemType") = True Then
                        oStartupXMLValidate.SystemTypeColumnExists = True
                    End If
                    If oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Columns.Contains("TenantName") = True Then
                        oStartupXMLValidate.TenantNameColumnExists = True
                    End If
                    If oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Columns.Contains("TenantPort") = True Then
                        oStartupXMLValidate.TenantPortColumnExists = True
                    End If
                Else
                    'Entire table doesn't exist. Delete and get ut again.
                    File.Delete(sSettingsFolder & "\Startup.XML")
                    oStartupXMLValidate.StartupXMLFound = False
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetStartUpXML:" + ex.Message
            iRetVal = -1
        End Try
        Return iRetVal
    End Function

    ''' <summary>
    ''' Returns the roaming server list as a DataView, first bringing the roaming copy up to date.
    ''' If the roaming file exists, any missing SystemType, TenantName or TenantPort column is
    ''' added, with values copied from the common copy. If it does not exist, the common copy is
    ''' written to roaming. The roaming file is then read again, blank SystemType values become
    ''' MACOLA, and rows are sorted newest LastUsed first.
    ''' </summary>
    Public Function ReadStartupXMLForServers(ByRef dvRtnServers As DataView, ByRef sRtnErrMsg As String) As Integer
        Dim iRetVal As Integer = 0
        ' Appended to the error messages below that concern the list itself.
        Dim sFileMsg As String = vbCrLf & "The company list can not be presented." & vbCrLf & "Make sure your Fenbenex Client Updater is up to date."

        Try
            Dim oStartupXMLValidateRoaming As StartupXMLValidate = Nothing
            Dim oStartupXMLValidateProgramData As StartupXMLValidate = Nothing
            'Get the roaming version
            iRetVal = GetStartUpXML(True, oStartupXMLValidateRoaming, sRtnErrMsg)
            If iRetVal <> 0 OrElse oStartupXMLValidateRoaming Is Nothing Then
                sRtnErrMsg = "Failed trying to read the Startup.xml from roaming folder:" & sRtnErrMsg
                Return -1
            End If
            If oStartupXMLValidateRoaming.StartupXMLFound = True Then
                'Startup.XML was found where it should be.
                If c_bDebugMode = True Then
                    MsgBox("Startup.xml was found in Roaming folder")
                End If
                'Before reading the file, check for columns which might not exist
                'New columns should be added here as well as checking entries with blank and providing default values
                'These columns should be added from the file in the ProgramData folder to be able to keep track fo what is updated with the latest
                'client updater.
                If oStartupXMLValidateRoaming.SystemTypeColumnExists = False Then
                    ' Each call adds one column to the same in-memory data set and rewrites the
                    ' roaming file, so after the three checks the file holds every column that was
                    ' missing.
                    iRetVal = AddColumnFromProgramDataStartupXML(oStartupXMLValidateRoaming, "SystemType", "MACOLA", sRtnErrMsg)
                    If iRetVal <> 0 Then
                        Return iRetVal
                    End If
                End If

                If oStartupXMLValidateRoaming.TenantNameColumnExists = False Then
                    iRetVal = AddColumnFromProgramDataStartupXML(oStartupXMLValidateRoaming, "TenantName", "", sRtnErrMsg)
                    If iRetVal <> 0 Then
                        Return iRetVal
                    End If
                End If

                If oStartupXMLValidateRoaming.TenantPortColumnExists = False Then
                    iRetVal = AddColumnFromProgramDataStartupXML(oStartupXMLValidateRoaming, "TenantPort", "", sRtnErrMsg)
                    If iRetVal <> 0 Then
                        Return iRetVal
                    End If
                End If
            Else
                If c_bDebugMode = True Then
                    MsgBox("Startup.xml was NOT found in Roaming folder")
                End If
                'Need to see if it is in the older location
                iRetVal = GetStartUpXML(False, oStartupXMLValidateProgramData, sRtnErrMsg)
                If iRetVal <> 0 OrElse oStartupXMLValidateProgramData Is Nothing Then
                    sRtnErrMsg = "Failed trying to read the Startup.xml from ProgramData folder:" & sRtnErrMsg
                    Return -1
                End If
                If c_bDebugMode = True Then
                    If oStartupXMLValidateProgramData.StartupXMLFound = True Then
                        MsgBox("Startup.xml was found in ProgramData folder")
                    Else
                        MsgBox("Startup.xml was NOT found in ProgramData folder")
                    End If
                End If
                'If found in the ProgramData version then write the newly formatted file out to the ApplicationData\User Name.
                iRetVal = WriteStartupToRoaming(oStartupXMLValidateProgramData.StartupXMLDataSet, sRtnErrMsg)
                If iRetVal <> 0 Then
                    sRtnErrMsg = "Failed trying to write the updated the Startup.xml to Roaming folder:" & sRtnErrMsg
                    Return -1
                End If
            End If
            'Read from the roaming version
            Dim oStartupXMLValidate As StartupXMLValidate = Nothing
            ' Read afresh so the view below comes from what is now on disk, including any columns
            ' just added.
            iRetVal = GetStartUpXML(True, oStartupXMLValidate, sRtnErrMsg)
            If iRetVal <> 0 OrElse oStartupXMLValidate Is Nothing Then
                sRtnErrMsg = "Failed trying to read the Startup.xml from roaming folder:" & sRtnErrMsg
                Return -1
            End If

            Dim dtCompaniesTable As DataTable = Nothing
            Dim drCompanyRow As DataRow = Nothing
            If oStartupXMLValidate.StartupXMLDataSet.Tables.Contains("CompanyServers") Then
                dtCompaniesTable = oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers")
                Dim bSystemUpdated As Boolean = False

                'If SystemType doesn't have anything set then SystemType = Macola
                For Each drCompanyRow In dtCompaniesTable.Rows
                    ' Blank means DBNull or only spaces; either becomes MACOLA.
                    If IsDBNull(drCompanyRow("SystemType")) = True OrElse drCompanyRow("SystemType").ToString.Trim() = "" Then
                        drCompanyRow("SystemType") = "MACOLA"
                        bSystemUpdated = True
                    End If
                Next

                If bSystemUpdated = True Then
                    dtCompaniesTable.AcceptChanges()
                    ' The default is saved so the next call finds no blanks. The file is then
                    ' re-read, and the view is built on the reloaded table.
                    iRetVal = WriteStartupToRoaming(oStartupXMLValidate.StartupXMLDataSet, sRtnErrMsg)
                    If iRetVal <> 0 Then
                        sRtnErrMsg = "Failed trying to write the updated the Startup.xml to Roaming folder:" & sRtnErrMsg
                        Return -1
                    End If
                    'Remove variable 
                    oStartupXMLValidate = Nothing
                    'Re-read from roaming perspective
                    iRetVal = GetStartUpXML(True, oStartupXMLValidate, sRtnErrMsg)
                    If iRetVal <> 0 OrElse oStartupXMLValidate Is Nothing Then
                        sRtnErrMsg = "Failed trying to read the Startup.xml from roaming folder:" & sRtnErrMsg
                        Return -1
                    End If
                    dtCompaniesTable = oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers")
                End If

                If dtCompaniesTable IsNot Nothing AndAlso dtCompaniesTable.Columns.Contains("Server") Then
                    If dtCompaniesTable.Rows.Count > 0 Then
                        If dtCompaniesTable.Columns.Contains("LastUsed") Then
                            dvRtnServers = dtCompaniesTable.DefaultView
                            ' Most recently used servers come first. An empty table, or one
                            ' without LastUsed, gets the unsorted default view. LastUsed is read
                            ' back as text, so the sort is on its value as a date.
                            If Not dtCompaniesTable.Columns.Contains("LastUsedDate") Then dtCompaniesTable.Columns.Add("LastUsedDate", GetType(Date), "Convert(LastUsed, 'System.DateTime')")
                            ' Example: a server stamped by UpdateStartupXMLDateLastUsed sorts
                            ' above one still holding the early default from
                            ' AddNewServerToStartupXML.
                            dvRtnServers = New DataView(dtCompaniesTable, "", "LastUsedDate DESC", DataViewRowState.CurrentRows)
                        Else
                            dvRtnServers = dtCompaniesTable.DefaultView
                        End If
                    Else
                        dvRtnServers = dtCompaniesTable.DefaultView
                    End If
                Else
                    ' Without a Server column there is nothing to list, so this is a failure even
                    ' if rows exist.
                    sRtnErrMsg = "No entry for Server found in Roaming\Startup.XML" & sFileMsg
                    Return -1
                End If
            Else
                sRtnErrMsg = "Table CompanyServers was not found in Roaming\Startup.XML" & sFileMsg
                Return -1
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetDefaultServerNames:" & ex.Message & sFileMsg
            iRetVal = -1
        End Try
        Return iRetVal
    End Function

    ''' <summary>
    ''' Finds the Port value for one server through ReadStartupXMLForServers, so the same migration
    ''' and rewriting of the roaming file happen as a side effect. A name with no matching row
    ''' leaves sServerPort empty and still returns 0, and an empty list returns -1. A matching row
    ''' in a table without a Port column throws on the read, which is returned as -1.
    ''' </summary>
    Public Function GetHANAServerPortFromStartupXML(ByVal sServer As String, ByRef sServerPort As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRetVal As Integer = 0
        Try
            sServerPort = ""
            Dim dvServers As DataView = Nothing
            iRetVal = ReadStartupXMLForServers(dvServers, sRtnErrMsg)
            If iRetVal <> 0 Then
                Return iRetVal
            End If
            If dvServers IsNot Nothing AndAlso dvServers.Count > 0 Then
                'Find the row with the port
                Dim drvServers As DataRowView
                For Each drvServers In dvServers
                    ' Trimmed, case-insensitive match as in the editing methods; the first match
                    ' in newest-first order wins.
                    If drvServers.Row("Server").ToString.Trim.ToUpper = sServer.Trim.ToUpper Then
                        sServerPort = drvServers.Row("Port").ToString
                        Exit For
                    End If
                Next
            Else
                sRtnErrMsg = "Server was not found in startup XML "
                Return -1
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetHANAServerPortFromStartupXML: " & ex.Message
            iRetVal = -1
        End Try
        Return iRetVal
    End Function

    ''' <summary>
    ''' Adds sColumnName to the roaming table in oStartupXMLValidate and writes the roaming file.
    ''' Each row takes the value from the common copy's row with the same server name, or
    ''' sDefaultValue when there is no match or the value is blank. The data set passed in is
    ''' changed in place, so later calls on the same object build on these columns.
    ''' </summary>
    Private Function AddColumnFromProgramDataStartupXML(ByVal oStartupXMLValidate As StartupXMLValidate, ByVal sColumnName As String, ByVal sDefaultValue As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRetVal As Integer = 0
        Dim oStartupXMLValidateProgramData As StartupXMLValidate = Nothing
        Try
            iRetVal = GetStartUpXML(False, oStartupXMLValidateProgramData, sRtnErrMsg)
            If iRetVal <> 0 OrElse oStartupXMLValidateProgramData Is Nothing Then
                sRtnErrMsg = "Failed trying to read the Startup.xml from ProgramData folder:" & sRtnErrMsg
                Return -1
            End If
            ' Found implies the common copy has a CompanyServers table, since GetStartUpXML
            ' deletes a file without one and reports it missing.
            If oStartupXMLValidateProgramData.StartupXMLFound = True Then
                If oStartupXMLValidateProgramData.StartupXMLDataSet IsNot Nothing Then
                    'Found the StartupXML in the ProgramData folder. Need to update it from there.
                    'A ProgramData file without the column gives blank values, so rows get the default.
                    If oStartupXMLValidateProgramData.StartupXMLDataSet.Tables("CompanyServers").Columns.Contains(sColumnName) = False Then
                        oStartupXMLValidateProgramData.StartupXMLDataSet.Tables("CompanyServers").Columns.Add(sColumnName)
                    End If
                    If oStartupXMLValidateProgramData.StartupXMLDataSet.Tables("CompanyServers").Columns.Contains(sColumnName) = True Then
                        Dim oNewColumn As DataColumn = New DataColumn()
                        ' Added without a type, so the column holds strings like the rest of an
                        ' inferred table.
                        oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Columns.Add(sColumnName)
                        'Now need to loop thru the rows and update the roaming table with values from the Programdata StartupXML
                        Dim drUpdateRow As DataRow = Nothing
                        Dim drFromPDRow As DataRow = Nothing
                        Dim sServerName As String = ""

                        ' Example: roaming rows SRV1 and srv2, and the common copy has " srv1 "
                        ' with SystemType X. SRV1 matches after trimming and upper-casing, so it
                        ' gets X. srv2 finds nothing, stays blank, and gets MACOLA.
                        For Each drUpdateRow In oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Rows
                            sServerName = drUpdateRow("Server").ToString.Trim.ToUpper
                            For Each drFromPDRow In oStartupXMLValidateProgramData.StartupXMLDataSet.Tables("CompanyServers").Rows
                                If drFromPDRow("Server").ToString.Trim.ToUpper = sServerName Then
                                    drUpdateRow(sColumnName) = drFromPDRow(sColumnName).ToString.Trim
                                    Exit For
                                End If
                            Next
                            ' Also covers a match whose common value is blank or DBNull, since
                            ' DBNull converts to an empty string.
                            If drUpdateRow(sColumnName).ToString.Trim = "" Then
                                drUpdateRow(sColumnName) = sDefaultValue
                            End If
                        Next
                        oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").AcceptChanges()
                        iRetVal = WriteStartupToRoaming(oStartupXMLValidate.StartupXMLDataSet, sRtnErrMsg)
                        If iRetVal <> 0 Then
                            sRtnErrMsg = "Failed trying to write the updated the Startup.xml to Roaming folder:" & sRtnErrMsg
                            Return -1
                        End If
                    End If
                End If
            Else
                ' Didn't find the StartupXML in the ProgramData folder so adding the column with default values
                Dim oNewColumn As DataColumn = New DataColumn()
                ' Common copy absent: every row simply gets sDefaultValue.
                oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Columns.Add(sColumnName)
                'Now add the default value to all rows
                Dim drUpdateRow As DataRow = Nothing
                For Each drUpdateRow In oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").Rows
                    drUpdateRow(sColumnName) = sDefaultValue
                Next
                oStartupXMLValidate.StartupXMLDataSet.Tables("CompanyServers").AcceptChanges()
                iRetVal = WriteStartupToRoaming(oStartupXMLValidate.StartupXMLDataSet, sRtnErrMsg)
                If iRetVal <> 0 Then
                    sRtnErrMsg = "Failed trying to write the updated the Startup.xml to Roaming folder:" & sRtnErrMsg
                    Return -1
                End If
            End If
        Catch ex As Exception
            sRtnErrMsg = String.Format("An issue occured adding the {0} column to the StartUp.xml: {1}", sColumnName, ex.Message)
            iRetVal = -1
        End Try

        Return iRetVal
    End Function

    ''' <summary>
    ''' Returns the roaming server list like ReadStartupXMLForServers, but without adding columns or
    ''' filling SystemType. A missing roaming file is copied from the GetCommonAppFolder location
    ''' when a file is there. If neither exists, the result is -1 with a file-not-found message.
    ''' Success returns 0 by falling off the end.
    ''' </summary>
    Public Function ReadStartupXMLForServersHana(ByRef dvRtnServers As DataView, ByRef sRtnErrMsg As String) As Integer
        Dim sStartupFolder As String = ""
        Dim sUserName As String = ""
        Dim sFileMsg As String = vbCrLf & "The company list can not be presented." & vbCrLf & "Make sure your Fenbenex Client Updater is up to date."
        Try
            Dim oTrxCommon As New TrxCommon()
            'See if there is a startup.xml in the roaming directory. If not then copy the existing one there or write a new one
            Dim dsStartupXML As New DataSet
            ' Passing sUserName in the slot the other calls fill with sRtnErrMsg keeps any lookup
            ' message out of sRtnErrMsg.
            oTrxCommon.GetSpecialAppFolder(Environment.SpecialFolder.ApplicationData, TrxCommon.SettingsFolderType.AgilityRoot, sStartupFolder, sUserName)
            If File.Exists(sStartupFolder & "\Startup.XML") = False Then
                'Now check for one in the AllUsers location. If there copy it.
                'Well now you have to check the old locations. For each of the folders used in the past to see if you can find this file. If so then copy it and write it to the roaming profile
                If oTrxCommon.GetCommonAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sStartupFolder, sRtnErrMsg) <> 0 Then
                    Return -1
                End If
                If File.Exists(sStartupFolder & "\Startup.XML") = True Then
                    'If found in this spot then copy it down and put it in the roaming.
                    dsStartupXML.ReadXml(sStartupFolder & "\Startup.XML")
                    oTrxCommon.GetSpecialAppFolder(Environment.SpecialFolder.ApplicationData, TrxCommon.SettingsFolderType.AgilityRoot, sStartupFolder, sUserName)
                    ' Copied through a DataSet read and write, so the roaming file gets the plain
                    ' form without an inline schema.
                    dsStartupXML.WriteXml(sStartupFolder & "\Startup.XML")
                End If
            End If

            'Get the directory for where the program data is kept
            If oTrxCommon.GetSpecialAppFolder(Environment.SpecialFolder.ApplicationData, TrxCommon.SettingsFolderType.AgilityRoot, sStartupFolder, sUserName) <> 0 Then
                Return -1
            End If
            dsStartupXML = New DataSet
            Dim dtCompaniesTable As DataTable = Nothing
            If File.Exists(sStartupFolder & "\Startup.XML") = True Then
                dsStartupXML.ReadXml(sStartupFolder & "\Startup.XML")
                If dsStartupXML.Tables.Contains("CompanyServers") Then
                    dtCompaniesTable = dsStartupXML.Tables("CompanyServers")
                    If dtCompaniesTable.Columns.Contains("Server") Then
                        If dtCompaniesTable.Rows.Count > 0 Then
                            If dtCompaniesTable.Columns.Contains("LastUsed") Then
                                dvRtnServers = dtCompaniesTable.DefaultView
                                ' Sorts on LastUsed as stored, without the date expression column
                                ' ReadStartupXMLForServers adds.
                                dvRtnServers = New DataView(dtCompaniesTable, "", "LastUsed DESC", DataViewRowState.CurrentRows)
                            Else
                                dvRtnServers = dtCompaniesTable.DefaultView
                            End If
                        Else
                            dvRtnServers = dtCompaniesTable.DefaultView
                        End If
                    Else
                        sRtnErrMsg = "No entry for Server found in " & sStartupFolder & "\Startup.XML" & sFileMsg
                        Return -1
                    End If
                Else
                    sRtnErrMsg = "Table CompanyServers was not found in " & sStartupFolder & "\Startup.XML" & sFileMsg
                    Return -1
                End If
            Else
                sRtnErrMsg = "File " & sStartupFolder & "\Startup.XML was not found." & sFileMsg
                Return -1
            End If
        Catch ex As Exception
            sRtnErrMsg = "GetDefaultServerNames:" & ex.Message & sFileMsg
            Return -1
        End Try
    End Function

End Class

''' <summary>
''' Carries the result of one GetStartUpXML load: whether the file was found, the loaded data set,
''' and which later-added CompanyServers columns the file has.
''' </summary>
Public Class StartupXMLValidate
    Public Property StartupXMLDataSet As System.Data.DataSet
    Public Property StartupXMLFound As Boolean
    Public Property SystemTypeColumnExists As Boolean
    Public Property TenantNameColumnExists As Boolean
    Public Property TenantPortColumnExists As Boolean

    ''' <summary>
    ''' Every flag starts False and the data set starts empty, so StartupXMLDataSet is never Nothing
    ''' after construction and ReadXml can load straight into it.
    ''' </summary>
    Public Sub New()
        'THESE ARE SAFE DEFAULTS
        StartupXMLFound = False
        SystemTypeColumnExists = False
        TenantNameColumnExists = False
        TenantPortColumnExists = False
        StartupXMLDataSet = New DataSet()
    End Sub

End Class
