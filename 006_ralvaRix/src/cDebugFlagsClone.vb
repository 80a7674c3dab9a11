Imports Fenbenex.AllSystem
Imports System.IO

''' <summary>
''' Reads and rewrites DebugOptions.ini in the Fenbenex root folder. The file has section lines such
''' as "[SYSTEM]", each followed by "Key=0" or "Key=1" lines.
''' </summary>
Public Class cDebugFlagsClone

#Region "Member Variables"
    Private c_colSections As New Collection
    ''' <summary>
    ''' Starts with a backslash because it is appended directly to the root folder path.
    ''' </summary>
    Private c_sFILE_NAME As String = "\DebugOptions.ini"
    Private c_sAllDebugValues() As String
    ''' <summary>
    ''' The "=" is part of each key, so matching looks for "Connection=" and not just any line that
    ''' mentions the word.
    ''' </summary>
    Private Const c_sCONNECTION As String = "Connection="
    Private Const c_sPRINTING As String = "Printing="
    Private Const c_sPP4_CONFIRM_SHIP As String = "PP4ConfirmShip="
    Private Const c_sAGILITY_TRX_DESIGN As String = "TrxDesigner="
    Private Const c_sAGILITY_TRX_FORM As String = "TrxForm="
    Private Const c_sDISTR_CENTER_CHECK As String = "DistrCenter="
#End Region

#Region "Member Properties"
    ''' <summary>
    ''' Nothing means no pending change, and the value already in the file is kept when the file is
    ''' rebuilt.
    ''' </summary>
    Private c_bNewValueConnection As New Boolean?
    Private c_bNewValuePrinting As New Boolean?
    Private c_bNewValuePP4ConfirmShip As New Boolean?
    Private c_bNewValueTrxDesign As New Boolean?
    Private c_bNewValueTrxForm As New Boolean?
    Private c_bNewValueDcCheck As New Boolean?
#End Region

#Region "New Instance."
    Public Sub New()
        'PP-553 Creates file modifications in order to account for shortcomings of the system
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : Need a function to manage updates to the PP Cloud Version Debug Options

        'add sections
        c_colSections.Add("[SYSTEM]")
        ' The order of this collection is the order sections are written in. It is also the only
        ' list IsHeading accepts as headings.
        c_colSections.Add("[PP4]")
        c_colSections.Add("[AGILITY EXPLORER]")
        c_colSections.Add("[AGILITY DESIGNER]")

        Dim bExists As Boolean = False
        Dim sErrMsg As String = ""
        ' Takes the file contents once. Getters read this snapshot, so later writes are not seen.
        ' If reading fails the snapshot stays Nothing and every getter returns False.
        ReadEntireDebugFile(c_sAllDebugValues, bExists, sErrMsg)
    End Sub
#End Region

#Region "Get / Set Values."

    ''' <summary>
    ''' Get reports the value in the file snapshot, never a value just set. Set only queues the
    ''' value for the next BuildDebugOptionFile or parameterless SaveSettings.
    ''' </summary>
    Public Property DebugConnection As Boolean?
        Get
            Return IsTurnedOn(c_sCONNECTION)
        End Get
        Set(value As Boolean?)
            c_bNewValueConnection = value
        End Set
    End Property

    Public Property DebugPrinting As Boolean?
        Get
            Return IsTurnedOn(c_sPRINTING)
        End Get
        Set(value As Boolean?)
            c_bNewValuePrinting = value
        End Set
    End Property

    Public Property DebugPP4ConfirmShip As Boolean?
        Get
            Return IsTurnedOn(c_sPP4_CONFIRM_SHIP)
        End Get
        Set(value As Boolean?)
            c_bNewValuePP4ConfirmShip = value
        End Set
    End Property

    Public Property DebugAgilityTrxDesign As Boolean?
        Get
            Return IsTurnedOn(c_sAGILITY_TRX_DESIGN)
        End Get
        Set(value As Boolean?)
            c_bNewValueTrxDesign = value
        End Set
    End Property

    Public Property DebugAgilityTrxForm As Boolean?
        Get
            Return IsTurnedOn(c_sAGILITY_TRX_FORM)
        End Get
        Set(value As Boolean?)
            c_bNewValueTrxForm = value
        End Set
    End Property

    Public Property DebugDistributionCenterCheck As Boolean?
        Get
            Return IsTurnedOn(c_sDISTR_CENTER_CHECK)
        End Get
        Set(value As Boolean?)
            c_bNewValueDcCheck = value
        End Set
    End Property
#End Region

#Region "Processing & Functions."

    ''' <summary>
    ''' Returns True only when some line contains sFlag. Any other outcome, including a read error,
    ''' gives False.
    ''' </summary>
    Private Function isFlagPresent(ByVal sFilename As String, ByVal sFlag As String) As Boolean
        isFlagPresent = False

        Try

            Using sColLine = New StreamReader(sFilename)
                Dim sLine As String
                Do
                    sLine = sColLine.ReadLine()
                    If sLine.Contains(sFlag) Then
                        isFlagPresent = True
                        sLine = Nothing
                    End If
                Loop While sLine IsNot Nothing

                sColLine.Close()

            End Using
        Catch ex As Exception
            isFlagPresent = False
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 on error and 0 otherwise. When the file does not exist, returns 0 with
    ''' bRtnFileFound False and dtRtnDataTable untouched.
    ''' </summary>
    Public Function ReturnFileDataTable(ByRef bRtnFileFound As Boolean,
                                        ByRef dtRtnDataTable As DataTable,
                                        ByRef sRtnErrMsg As String) As Integer
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : Build a datatable that contains all important file data.
        'Parameter details:
        'bRtnFileFound          <out>   Returns True if a debug options file is found.
        'dtRtnDataTable         <out>   Datatable that contains debug options data.
        'sRtnErrMsg             <out>   Contains any error encountered.

        Try
            'default to not-found
            bRtnFileFound = False
            Dim oTrxComm As New fenbenex.AllSystem.TrxCommon
            Dim sFenbenexRt As String = ""
            oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRt, sRtnErrMsg)
            If sFenbenexRt.Trim = "" Then
                sRtnErrMsg = "ReturnFileDataTable:Fenbenex Root folder not found"
                Return -1
            End If

            'Get the last line and if 3rd last char is 1 then enabled.
            'Return as SettingName and SettingValue records
            If File.Exists(sFenbenexRt & c_sFILE_NAME) Then
                ' The key name without "=" marks a file in the current layout. A file lacking it
                ' is rebuilt first, and bRtnFileFound then stays False even though the table is
                ' filled.
                If isFlagPresent(sFenbenexRt & c_sFILE_NAME, c_sDISTR_CENTER_CHECK.Substring(0, c_sDISTR_CENTER_CHECK.Length - 1)) Then
                    bRtnFileFound = True
                Else
                    If BuildDebugOptionFile(sRtnErrMsg) = -1 Then Return -1
                End If
            Else
                Exit Try
            End If

            'if created successfully, then read
            'setup datatable
            dtRtnDataTable = New DataTable
            dtRtnDataTable.Columns.Add("RecordID")
            dtRtnDataTable.Columns.Add("Name")
            dtRtnDataTable.Columns.Add("Type")
            Dim dcTemp As New DataColumn
            dtRtnDataTable.Columns.Add("SettingValue").DataType = System.Type.GetType("System.Boolean")
            dtRtnDataTable.Columns.Add("Parent")
            dtRtnDataTable.Columns.Add("SeqNo").DataType = System.Type.GetType("System.Int16")
            'read all lines
            Dim sLines As String() = File.ReadAllLines(sFenbenexRt & c_sFILE_NAME)
            Dim sLine As String = ""
            Dim drNewRow As DataRow = Nothing
            Dim iSeqNo As Int16 = 0
            Dim sParentResId As String = ""
            ' SeqNo steps by 10 (10, 20, 30...) so SaveSettings can write lines back in file
            ' order. Beyond 3276 lines Int16 overflows and the method returns -1.
            For Each sLine In sLines
                If sLine.Length < 2 Then Continue For
                iSeqNo += 10
                drNewRow = dtRtnDataTable.NewRow
                ' Each heading gets a new GUID that becomes the Parent of the value lines after
                ' it, up to the next heading. Value lines before any heading get Parent "".
                If IsHeading(sLine) Then
                    drNewRow("Name") = sLine
                    drNewRow("Type") = "GROUP"
                    drNewRow("SettingValue") = False
                    drNewRow("Parent") = ""
                    drNewRow("SeqNo") = iSeqNo
                    drNewRow("RecordID") = System.Guid.NewGuid.ToString()
                    sParentResId = drNewRow("RecordID").ToString
                Else
                    ' Expects "Key=d": the last two characters are dropped for the name, and a
                    ' last character of "1" means on. "Printing=1" gives Name "Printing" and True.
                    drNewRow("Name") = sLine.Substring(0, sLine.Length - 2)
                    drNewRow("Type") = "VALUE"
                    If sLine.Substring(sLine.Length - 1, 1) = "1" Then
                        drNewRow("SettingValue") = True
                    Else
                        drNewRow("SettingValue") = False
                    End If
                    drNewRow("Parent") = sParentResId
                    drNewRow("SeqNo") = iSeqNo
                    drNewRow("RecordID") = System.Guid.NewGuid.ToString()
                End If
                dtRtnDataTable.Rows.Add(drNewRow)
            Next

        Catch ex As Exception
            sRtnErrMsg = "ReturnFileDataTable:" & ex.Message
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Rewrites the whole file from the table in SeqNo order. GROUP rows are written as-is and
    ''' VALUE rows as "Name=0/1", with a null value written as 0. Rows of any other Type are
    ''' skipped. A Nothing table returns 0 and leaves the file alone.
    ''' </summary>
    Public Function SaveSettings(ByVal dtDataTable As DataTable, ByRef sRtnErrMsg As String) As Integer
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : This function will store the option values in the file.
        '              Entirely written file will be replaced.
        'Parameter details:
        'dtDataTable            <in>    Datatable that contains formatted data needed to export back in file.
        'sRtnErrMsg             <out>   Contains any error encountered.

        sRtnErrMsg = ""

        Try
            If dtDataTable Is Nothing Then Exit Try

            Dim oTrxComm As New fenbenex.AllSystem.TrxCommon
            Dim sFenbenexRt As String = ""
            oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRt, sRtnErrMsg)
            If sFenbenexRt.Trim = "" Then
                sRtnErrMsg = "BuildDebugOptionFile:Fenbenex Root folder not found"
                Return -1
            End If

            'replace file contents.
            If File.Exists(sFenbenexRt & c_sFILE_NAME) Then File.Delete(sFenbenexRt & c_sFILE_NAME)

            'read from datatable and build
            Dim sSettingName As String = ""
            Dim sRecType As String
            Dim bSettingValue As Boolean = False
            ' CurrentRows leaves out deleted rows, so removed settings are not written.
            Dim oDrView As New DataView(dtDataTable, "", "SeqNo", DataViewRowState.CurrentRows)
            Dim rvDrView As DataRowView
            ' Append mode on a file that was just deleted starts a new file.
            Dim oStreamWriter As New StreamWriter(sFenbenexRt & c_sFILE_NAME, True)
            Dim iSettingValue As Int16 = 0
            For Each rvDrView In oDrView
                sRecType = rvDrView("Type")
                sSettingName = rvDrView("Name")
                If IsDBNull(rvDrView("SettingValue")) Then
                    bSettingValue = False
                Else
                    bSettingValue = rvDrView("SettingValue")
                End If
                iSettingValue = IIf(bSettingValue = True, 1, 0)
                Select Case sRecType.Trim.ToUpper
                    Case "GROUP" : oStreamWriter.WriteLine(sSettingName)
                    Case "VALUE" : oStreamWriter.WriteLine(sSettingName + "=" + iSettingValue.ToString.Trim())
                End Select
            Next

            oStreamWriter.Close()

        Catch ex As Exception
            sRtnErrMsg = "SaveSettings:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the file from the current file contents plus any queued values. Returns -1 when the
    ''' build fails. Exceptions are swallowed, leaving the default 0.
    ''' </summary>
    Public Function SaveSettings(ByRef sRtnErrMsg As String) As Integer
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : This function will store the option values in the file. Each option is alone
        '              and not part of a datatable.
        'Parameter details:
        'sRtnErrMsg             <out>   Contains any error encountered.

        'call function
        Try
            If BuildDebugOptionFile(sRtnErrMsg) <> 0 Then Return -1
        Catch ex As Exception
            'for now trap excution
        End Try
    End Function

    ''' <summary>
    ''' Compares trimmed and case-insensitively against the known sections only. An unknown
    ''' bracketed line is treated as a value line.
    ''' </summary>
    Private Function IsHeading(ByVal sSettingName As String) As Boolean
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : This function will check if the line read in file is a heading
        '              or setting value.
        'Parameter details:
        'sSettingName           <in>    String value that contains the line in file.
        Dim bRtnValue As Boolean = False

        For Each sName As String In c_colSections
            If sName.Trim.ToUpper = sSettingName.Trim.ToUpper Then
                bRtnValue = True
                Exit For
            End If
        Next

        Return bRtnValue
    End Function

    ''' <summary>
    ''' On when any line contains the key, ignoring case, and ends in "1". AndAlso skips the
    ''' Substring for lines without the key, so blank lines do not throw.
    ''' </summary>
    Private Function IsTurnedOn(ByVal sSettingName As String) As Boolean
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : This function will retrieve the option value from the debug file.
        '              Each option is alone.
        'Parameter details:
        'sStringName           <in>    String value that contains the line in file.

        IsTurnedOn = False                                              'Default return value
        Dim bSettingIsOn As Boolean = False                             'Flag to determine if the setting is on

        If c_sAllDebugValues IsNot Nothing Then
            Dim sDebugValue As String = ""                              'Local variable

            For Each sDebugValue In c_sAllDebugValues                   'Cycle thru each line in the file
                sDebugValue = sDebugValue.Trim.ToUpper
                If sDebugValue.Contains(sSettingName.Trim.ToUpper) AndAlso sDebugValue.Substring(sDebugValue.Length - 1, 1) = "1" Then
                    bSettingIsOn = True                                 'If found then, setting is ON, stop path thru
                    Exit For
                End If
            Next

            IsTurnedOn = bSettingIsOn                                   'Assign the flag to the return value
        End If
    End Function

    ''' <summary>
    ''' Sets sNewSettingValue to "Key=1" or "Key=0" in the key's own casing, whatever casing the
    ''' file uses. The Integer result is never assigned, so it is always 0.
    ''' </summary>
    Private Function CheckIfTurnedOn(ByVal strFileContents() As String,
                                     ByVal sSettingName As String, ByRef sNewSettingValue As String) As Integer
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : This function will determine if a setting was turned on from the file
        '              and assigns a return value of the current setting value.
        'Parameter details:
        'strFileContents        <in>    String value array containing the read file in memory.
        'sSettingname           <in>    String value that contains the key to set the value.
        'sNewSettingValue       <out>   String value to contain return data.

        Dim sDebugValue As String = ""                              'Local variable
        sNewSettingValue = sSettingName + "0"                           'Set the current line to off
        If strFileContents IsNot Nothing Then
            For Each sDebugValue In strFileContents                     'Cycle thru each line in the file
                sDebugValue = sDebugValue.Trim.ToUpper
                If sDebugValue.Contains(sSettingName.Trim.ToUpper) AndAlso sDebugValue.Substring(sDebugValue.Length - 1, 1) = "1" Then
                    sNewSettingValue = sSettingName + "1"               'If found then, setting is ON, stop path thru
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns -1 only when the root folder is unknown or the read fails. A missing file returns 0
    ''' with bRtnExists False and strFileContents unchanged.
    ''' </summary>
    Private Function ReadEntireDebugFile(ByRef strFileContents() As String,
                                         ByRef bRtnExists As Boolean,
                                         ByRef sRtnErrMsg As String) As Integer

        Try
            bRtnExists = False
            Dim oTrxComm As New fenbenex.AllSystem.TrxCommon       'Local variable
            Dim sFenbenexRt As String = ""                         'File root folder path
            oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRt, sRtnErrMsg)
            If sFenbenexRt.Trim = "" Then
                sRtnErrMsg = "BuildDebugFlagFile:Fenbenex Root folder not found"
                Return -1
            End If

            If File.Exists(sFenbenexRt & c_sFILE_NAME) Then        'Check if the text file exists
                bRtnExists = True
            Else
                Exit Try                                        'File not found, ignore this part
            End If
            strFileContents = File.ReadAllLines(sFenbenexRt & c_sFILE_NAME)        'Read each line
        Catch ex As Exception
            sRtnErrMsg = "DebugFlags:BuildDebugFlagFile:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Always writes the full layout: every known section, and under it only its known keys. Other
    ''' lines in the old file are dropped. A queued value wins over the file value, and a key absent
    ''' from the file is written as 0.
    ''' </summary>
    Public Function BuildDebugOptionFile(ByRef sRtnErrMsg As String) As Integer
        'PP-558 work with server upgrade API
        'PP-678 Function used to Update Debug Options in the PP Cloud Version
        'Description : This function will setup a base structure for the debug file. Instead of assuming that the 
        '              debug file is already setup, it will attempt to setup one based on the latest supported file.
        '              It will set contents everytime this is run to ensure the options are setup correctly.
        'Parameter details:
        'sRtnErrMsg             <out>   Contains any error encountered.

        Try
            Dim oTrxComm As New fenbenex.AllSystem.TrxCommon       'Local variable
            Dim sFenbenexRt As String = ""                         'File root folder path
            oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRt, sRtnErrMsg)
            If sFenbenexRt.Trim = "" Then
                sRtnErrMsg = "BuildDebugOptionFile:Fenbenex Root folder not found"
                Return -1
            End If

            'read existing file and check for previously turned on flags.
            Dim bExists As Boolean = False
            Dim strFileContents() As String = Nothing
            If ReadEntireDebugFile(strFileContents, bExists, sRtnErrMsg) <> 0 Then
                'probably file is not yet created. So exit the procedure
                'This might have to change in the future.
                sRtnErrMsg = "BuildDebugOptionFile:Fenbenex Root folder not found"
                Return -1
            End If
            ' The old contents are already in strFileContents, so deleting here loses none of the
            ' current values.
            If bExists = True Then File.Delete(sFenbenexRt & c_sFILE_NAME) 'delete file and recreate based on previous file

            'build file.
            'sections are based on collection
            'values are based on setting update flags
            Dim oStreamWriter As New StreamWriter(sFenbenexRt & c_sFILE_NAME, True)
            Dim sSectionName As String = "" 'loop name
            Dim sNewValue As String = ""    'variable to hold value returned
            For Each sSectionName In c_colSections
                oStreamWriter.WriteLine(sSectionName)
                ' Each key is tied to its section here. Moving a key to another section means
                ' changing this Select as well as the section collection.
                Select Case sSectionName.Trim.ToUpper
                    Case "[SYSTEM]"
                        'get fresh value
                        CheckIfTurnedOn(strFileContents, c_sCONNECTION, sNewValue)
                        If c_bNewValueConnection IsNot Nothing Then
                            If c_bNewValueConnection = True Then
                                oStreamWriter.WriteLine("Connection=1")
                            Else
                                oStreamWriter.WriteLine("Connection=0")
                            End If
                        Else
                            oStreamWriter.WriteLine(sNewValue)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sPRINTING, sNewValue)
                        If c_bNewValuePrinting IsNot Nothing Then
                            If c_bNewValuePrinting = True Then
                                oStreamWriter.WriteLine("Printing=1")
                            Else
                                oStreamWriter.WriteLine("Printing=0")
                            End If
                        Else
                            oStreamWriter.WriteLine(sNewValue)
                        End If
                    Case "[PP4]"
                        'get fresh value
                        CheckIfTurnedOn(strFileContents, c_sPP4_CONFIRM_SHIP, sNewValue)
                        If c_bNewValuePP4ConfirmShip IsNot Nothing Then
                            If c_bNewValuePP4ConfirmShip = True Then
                                oStreamWriter.WriteLine("PP4ConfirmShip=1")
                            Else
                                oStreamWriter.WriteLine("PP4ConfirmShip=0")
                            End If
                        Else
                            oStreamWriter.WriteLine(sNewValue)
                        End If
                        'get fresh value
                        CheckIfTurnedOn(strFileContents, c_sDISTR_CENTER_CHECK, sNewValue)
                        If c_bNewValueDcCheck IsNot Nothing Then
                            If c_bNewValueDcCheck = True Then
                                oStreamWriter.WriteLine("DistrCenter=1")
                            Else
                                oStreamWriter.WriteLine("DistrCenter=0")
                            End If
                        Else
                            oStreamWriter.WriteLine(sNewValue)
                        End If
                    Case "[AGILITY EXPLORER]"
                        'get fresh value
                        CheckIfTurnedOn(strFileContents, c_sAGILITY_TRX_FORM, sNewValue)
                        If c_bNewValueTrxForm IsNot Nothing Then
                            If c_bNewValueTrxForm = True Then
                                oStreamWriter.WriteLine("TrxForm=1")
                            Else
                                oStreamWriter.WriteLine("TrxForm=0")
                            End If
                        Else
                            oStreamWriter.WriteLine(sNewValue)
                        End If
                    Case "[AGILITY DESIGNER]"
                        'get fresh value
                        CheckIfTurnedOn(strFileContents, c_sAGILITY_TRX_DESIGN, sNewValue)
                        If c_bNewValueTrxDesign IsNot Nothing Then
                            If c_bNewValueTrxDesign = True Then
                                oStreamWriter.WriteLine("TrxDesigner=1")
                            Else
                                oStreamWriter.WriteLine("TrxDesigner=0")
                            End If
                        Else
                            oStreamWriter.WriteLine(sNewValue)
                        End If
                End Select
            Next
            oStreamWriter.Close()
        Catch ex As Exception
            sRtnErrMsg = "DebugFlags:BuildDebugOptionFile:" & ex.Message
            Return -1
        End Try
    End Function
#End Region

End Class
