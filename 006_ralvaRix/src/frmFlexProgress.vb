' The form runs one of three jobs, chosen by a mode string that LoadBackup, LoadFlex or LoadFlexES
' stores along with its other arguments before showing the form modally. The first Activated event
' reads that mode and dispatches. "Backup" backs up the SCREENS database to a disk dump device.
' "Flex" rewrites one user's screen rows in SCREENS from sdscrfil.xml, then copies the target
' directory's non-XML files into per-user folders under sProgressionRoot\vbaprj. "FlexES" loads
' flexdata.xml and sdscrfil.xml into a company database and adds per-user rows to usermods_sql. A
' progress bar and label are stepped between stages, and each job closes the form when it
' succeeds.
Imports System.IO
Imports ADODB
Imports DevExpress.XtraEditors
Public Class frmFlexProgress

    ''' <summary>
    ''' sMode selects the branch in Activated, sTargetDir holds the XML and flex files, sFlexUser is
    ''' used by the Flex branch, and Company becomes the Initial Catalog for FlexES.
    ''' </summary>
    Private sMode, sTargetDir, sFlexUser, Company As String
    ''' <summary>
    ''' Only FlexES uses this: every flagged screen row adds one usermods_sql row per entry.
    ''' </summary>
    Private aUsers As String()
    ''' <summary>
    ''' Set to False when a copied file cannot be found afterwards. Nothing here sets it back to
    ''' True, so it stays False for the rest of this form instance.
    ''' </summary>
    Private bFlexCheck As Boolean = True
    ''' <summary>
    ''' Guards Activated so the job runs once, because Activated fires again whenever the form
    ''' regains focus, for example after a message box closes.
    ''' </summary>
    Private bDone As Boolean = False

    ''' <summary>
    ''' Four stages, each followed by one PerformStep, against a Maximum of 4. All statements run
    ''' against master.
    ''' </summary>
    Public Sub BackupScreens()
        Try

            pbUpdate.Properties.Maximum = 4
            pbUpdate.Properties.Minimum = 0
            lblUpdate.Text = "Backing Up Screens Database"
            pbUpdate.PerformStep()
            pbUpdate.Update()
            Refresh()

            ' Counts dump devices in master's sysdevices with this name. A result of 0 means the
            ' device still has to be registered.
            Dim i As Integer = SQLControl.ExecuteSQLwDB("select count(name) from sysdevices where name = 'SCREENSBACKUP'", "Master", "Fenbenex Product Updater")

            pbUpdate.PerformStep()
            pbUpdate.Update()
            Refresh()

            ' The device is registered only when the count is 0, so sp_addumpdevice is not run for
            ' a name that already exists.
            If i = 0 Then
                SQLControl.ExecuteSQLwDB("EXEC sp_addumpdevice 'disk', 'SCREENSBackup', 'c:\Program Files\Microsoft SQL Server\MSSQL\BACKUP\SCREENSBACKUP.dat'", "Master", "Fenbenex Product Updater")
            End If

            pbUpdate.PerformStep()
            pbUpdate.Update()
            Refresh()

            ' Backs up to the logical device name, so the target file is the path registered with
            ' the device.
            SQLControl.ExecuteSQLwDB("BACKUP DATABASE SCREENS TO SCREENSBackup", "Master", "Fenbenex Product Updater")

            pbUpdate.PerformStep()
            pbUpdate.Update()
            Refresh()

            ' The form closes only on success. The catch shows and reports the error but leaves
            ' the form open.
            Me.Close()
        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & _
                        "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

        End Try
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the form closes, and the work starts in Activated, so the caller
    ''' resumes only after the job has finished.
    ''' </summary>
    Public Sub LoadBackup(ByVal Mode As String)
        sMode = Mode
        Me.ShowDialog()
    End Sub

    Public Sub LoadFlex(ByVal Mode As String, ByVal TargetDir As String, ByVal User As String)

        sMode = Mode
        sFlexUser = User
        sTargetDir = TargetDir
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' The user array is kept as passed; ESFlexLoad trims each entry when it uses it.
    ''' </summary>
    Public Sub LoadFlexES(ByVal Mode As String, ByVal TargetDir As String, ByVal sCompany As String, ByVal aUser As String())
        sMode = Mode
        sTargetDir = TargetDir
        Company = sCompany
        aUsers = aUser
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each sdscrfil.xml row gives the table name in field 0, the screen id in field 1, a flag in
    ''' field 3 and a value in field 4. For every row the method opens a fresh connection to SCREENS
    ''' and opens that table. It deletes the user's old row when the flag is "1", then adds the new
    ''' row.
    ''' </summary>
    Private Sub ProgressionScreenLoad(ByVal sFlexUser As String)
        Dim ConRel As ADODB.Connection = New ADODB.Connection()
        Dim rsFlexData As ADODB.Recordset = New ADODB.Recordset()
        Dim rsCheck As ADODB.Recordset = New ADODB.Recordset()
        Dim rsSCRFIL As ADODB.Recordset = New ADODB.Recordset()
        Dim sConString As Object, sSQL As String
        sSQL = ""

        Try

            ' Calling Open with only a file path loads a recordset persisted to that file, with no
            ' database connection.
            rsSCRFIL.Open(sTargetDir & "\" & "sdscrfil.xml")

            Do While Not rsSCRFIL.EOF

                ' Uses Windows authentication when bWinAuth is set, otherwise the SQL login in
                ' sUser and sPass.
                If bWinAuth Then
                    sConString = "Provider=SQLOLEDB.1;Initial Catalog=SCREENS;Data Source=" & Trim(sDB) & ";Extended Properties=""TRUSTED_CONNECTION=YES"""
                Else
                    sConString = "Provider=SQLOLEDB.1;Initial Catalog=SCREENS;Data Source=" & Trim(sDB) & ";User Id=" & Trim(sUser) & ";Password=" & Trim(sPass)
                End If

                ' ConRel is opened here and closed at the end of each iteration. rsFlexData is
                ' opened with the connection string rather than with ConRel, so it gets its own
                ' connection.
                ConRel.Open(sConString)
                rsFlexData.Open("select * from " & QuoteTableName(rsSCRFIL.Fields(0).Value), sConString, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

                Dim sTableName As String = rsSCRFIL.Fields(1).Value
                Dim sFullUserUpdates = " "

                Me.Refresh()

                ' The existing row for this screen and user is removed only when the flag is "1".
                ' Otherwise the new row is added beside any row already there.
                If rsSCRFIL.Fields(3).Value = "1" Then
                    sSQL = "delete from " & QuoteTableName(rsSCRFIL.Fields(0).Value) & " where "
                    ' Single quotes are doubled so the values stay inside the SQL string literals.
                    sSQL = sSQL & "screen_id = '" & Replace(LTrim(RTrim(rsSCRFIL.Fields(1).Value)), "'", "''") & "'"
                    sSQL = sSQL & " and screen_name = '" & Replace(sFlexUser, "'", "''") & "'"
                    ConRel.Execute(sSQL)
                End If

                'Loop through each user and update the recordset
                sSQL = "select '" & Replace(sFlexUser, "'", "''") & "' as screen_name"

                ' This select returns exactly one row, whose screen_name is the user, so the loop
                ' below adds one row per XML row.
                rsCheck = ConRel.Execute(sSQL)

                Do While Not rsCheck.EOF

                    rsFlexData.AddNew()

                    ' Columns are mapped by position: target 0 gets the screen id, 1 the user, 2
                    ' the flag (XML field 3), and 3 XML field 4.
                    rsFlexData.Fields(0).Value = rsSCRFIL.Fields(1).Value
                    rsFlexData.Fields(2).Value = rsSCRFIL.Fields(3).Value
                    rsFlexData.Fields(3).Value = rsSCRFIL.Fields(4).Value

                    rsFlexData.Fields(1).Value = rsCheck.Fields("screen_name").Value

                    rsFlexData.Update()
                    rsCheck.MoveNext()

                Loop

                ' Closed for every row because the next row may name a different table.
                rsFlexData.Close()

                rsSCRFIL.MoveNext()
                ConRel.Close()

            Loop

        Catch ex As SqlClient.SqlException
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & _
                        "Inner Error: " & ex.InnerException.ToString, sErr, Me.ProductVersion)
            Exit Sub

        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & _
                        "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

            Exit Sub

        Finally
            ' Runs after an exception as well, closing whatever was left open mid-row. The State
            ' check avoids calling Close on an object that is already closed.
            If (rsFlexData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsFlexData.Close()
            If (ConRel.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then ConRel.Close()

        End Try

        ' Reached only after normal completion, because both catches exit the sub once Finally has
        ' run.
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Trims the name, splits it on dots, wraps each part in brackets and doubles any closing
    ''' bracket. For example, dbo.scr]x becomes [dbo].[scr]]x].
    ''' </summary>
    Private Shared Function QuoteTableName(ByVal sName As Object) As String
        Dim aParts As String() = Trim(CStr(sName)).Split("."c)
        For k As Integer = 0 To aParts.Length - 1
            aParts(k) = "[" & aParts(k).Replace("]", "]]") & "]"
        Next
        Return String.Join(".", aParts)
    End Function

    Public Sub UpdateProgressionFlex(ByVal sFlexUser As String)
        Dim Flex As String
        Try
            If Not Directory.Exists(sProgressionRoot & "\vbaprj") Then
                Directory.CreateDirectory(sProgressionRoot & "\vbaprj")
            End If

            ' GetFiles returns full paths, so Flex is a full path, and ParseFile is used to reduce
            ' it to the file name.
            For Each Flex In Directory.GetFiles(sTargetDir)

                ' Compares the last three characters case-insensitively, so both a.xml and a.XML
                ' are skipped.
                If UCase(Mid(Flex, Len(Flex) - 2, 3)) = "XML" Then
                    'Pass
                Else
                    If Not Directory.Exists(sProgressionRoot & "\vbaprj\" & Flex & "\" & sFlexUser) Then
                        ' This test and the paths below use only the file name returned by
                        ' ParseFile.
                        If Not Directory.Exists(sProgressionRoot & "\vbaprj\" & ParseFile(Flex) & "\" & sFlexUser) Then
                            Directory.CreateDirectory(sProgressionRoot & "\vbaprj\" & ParseFile(Flex) & "\" & sFlexUser)
                        End If

                        System.IO.File.Copy(Flex, sProgressionRoot & "\vbaprj\" & ParseFile(Flex) & "\" & sFlexUser & "\" & ParseFile(Flex), True)

                        ' Any copy that is missing afterwards clears bFlexCheck. One warning then
                        ' covers all files.
                        If Not File.Exists(sProgressionRoot & "\vbaprj\" & ParseFile(Flex) & "\" & sFlexUser & "\" & ParseFile(Flex)) Then
                            bFlexCheck = False
                        End If

                    End If

                End If

            Next

            If bFlexCheck = False Then
                MsgBox("One or more flex files was not correctly copied to the vbaprj directory.", 48, "FenbeNex Product Updater")
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                        "Error: " & ex.Message & vbCrLf & _
                        "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

        End Try
    End Sub

    ''' <summary>
    ''' Scans with InStr until no backslash remains, leaving j one past the last backslash, and
    ''' returns the text from there. For "C:\a\b.dll", the backslashes at 3 and 5 give j = 6 and the
    ''' result "b.dll". With no backslash, j stays 1 and the whole string is returned. A trailing
    ''' backslash gives "". After an exception the function returns Nothing.
    ''' </summary>
    Public Function ParseFile(ByVal sFile As String) As String
        Try
            Dim j, i As Integer

            i = InStr(sFile, "\")
            j = 1
            Do While i <> 0
                i = InStr(j, sFile, "\")
                If i = 0 Then Exit Do
                j = i + 1
            Loop

            Return Mid(sFile, j, Len(sFile) - (j - 1))

        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                        "Error: " & ex.Message & vbCrLf & _
                        "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

        End Try

    End Function

    Private Sub frmProgress_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Determine if we need to backup anything first
        Try
            If bDone = False Then
                bDone = True

                ' An unrecognised mode closes the form straight away.
                Select Case sMode

                    Case "Backup"
                        BackupScreens()


                    Case "Flex"
                        'Update the progress bars.
                        pbUpdate.Properties.Maximum = 3
                        pbUpdate.Properties.Minimum = 0
                        pbUpdate.Decrement(100)
                        pbUpdate.Properties.Step = 1
                        pbUpdate.PerformStep()
                        pbUpdate.Update()
                        lblUpdate.Text = "Updating Flex for user " & sFlexUser
                        Refresh()

                        ProgressionScreenLoad(sFlexUser)

                        pbUpdate.PerformStep()
                        pbUpdate.Update()
                        Refresh()

                        UpdateProgressionFlex(sFlexUser)

                        'Update the progress bar.
                        pbUpdate.PerformStep()
                        pbUpdate.Update()
                        Refresh()

                        'kill the form
                        bDone = False
                        ' Resetting bDone lets a later showing of this same form instance run Flex
                        ' again. The Backup and FlexES branches leave it True.
                        Me.Close()

                    Case "FlexES"
                        ESFlexLoad()

                    Case Else
                        Me.Close()

                End Select

            End If

        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                        "Error: " & ex.Message & vbCrLf & _
                        "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

        End Try
    End Sub

    ''' <summary>
    ''' Connects to the Company database. It replaces flexdata_sql rows for the group in
    ''' flexdata.xml, then inserts each sdscrfil.xml row into the table named in its field 0. For
    ''' flagged rows it also adds one usermods_sql row per user in aUsers.
    ''' </summary>
    Private Sub ESFlexLoad()
        Dim ds As DataSet
        ds = New DataSet
        Dim i As Integer, sCurrentTable As String
        sCurrentTable = ""

        Dim rsFlexData As ADODB.Recordset = New ADODB.Recordset()
        Dim rsSQLData As ADODB.Recordset = New ADODB.Recordset()
        Dim rsFlexUsers As ADODB.Recordset = New ADODB.Recordset()
        Dim rsPara As ADODB.Recordset = New ADODB.Recordset()
        Dim rsSCRFIL As ADODB.Recordset = New ADODB.Recordset()
        Dim sSQL As String
        sSQL = ""
        Dim sTableName As String = ""
        Dim sFullUserUpdates As String = ""
        Dim cn As ADODB.Connection = New ADODB.Connection()


        Try

            pbUpdate.Properties.Minimum = 0

            lblUpdate.Text = "Preparing Connection"
            Refresh()

            If bWinAuth Then
                cn.ConnectionString = "Provider=SQLOLEDB;Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=" & Company & ";Data Source=" & sDB
            Else
                ' Persist Security Info=True keeps the password in ConnectionString, which is
                ' reused below to open recordsets.
                cn.ConnectionString = "Provider=SQLOLEDB;Persist Security Info=True;User ID=" & sUser & ";Password=" & sPass & ";Initial Catalog=" & Company & ";Data Source=" & sDB
            End If

            cn.Open()

            lblUpdate.Text = "Loading Flex Data"
            Refresh()

            rsFlexData.Open(sTargetDir & "\" & "flexdata.xml")
            Refresh()

            'Open the ADO table that will hold the new data

            rsSQLData.Open("flexdata_sql", cn.ConnectionString, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            ' The group name comes from field 2 of the recordset's first row, so only that group's
            ' rows are cleared in usermods_sql and flexdata_sql.
            sSQL = "delete from usermods_sql where group_name = '" & Replace(LTrim(RTrim(rsFlexData.Fields(2).Value)), "'", "''") & "'"
            cn.Execute(sSQL)

            sSQL = "select 1 from flexdata_sql where group_name = '" & Replace(LTrim(RTrim(rsFlexData.Fields(2).Value)), "'", "''") & "'"
            ' The delete runs only when the select finds at least one row for the group.
            If Not cn.Execute(sSQL).EOF Then

                sSQL = "delete from flexdata_sql where group_name = '" & Replace(LTrim(RTrim(rsFlexData.Fields(2).Value)), "'", "''") & "'"
                cn.Execute(sSQL)

            End If

            Do While Not rsFlexData.EOF

                rsSQLData.AddNew()

                sCurrentTable = rsFlexData.Fields(1).Value

                ' Copies the first six fields by position, so flexdata_sql's columns must follow
                ' the XML field order.
                For i = 0 To 5
                    rsSQLData.Fields(i).Value = rsFlexData.Fields(i).Value
                Next

                rsSQLData.Update()
                rsFlexData.MoveNext()

            Loop

            ' Closing here frees rsSQLData so it can be reopened on each screen table below.
            rsSQLData.Close()
            rsFlexData.Close()

            'Do the screens here.
            sCurrentTable = " "

            rsSCRFIL.Open(sTargetDir & "\" & "sdscrfil.xml")

            ' The bar steps once per row and once more after the loop.
            pbUpdate.Properties.Maximum = rsSCRFIL.RecordCount - 1

            Do While Not rsSCRFIL.EOF

                ' A table is reopened whenever the name differs from the previous row, and " "
                ' means nothing is open yet. So the order of rows matters: for tables A, B, A, the
                ' return to A runs its delete again.
                If rsSCRFIL.Fields(0).Value <> sCurrentTable Then

                    If Not sCurrentTable = " " Then
                        rsSQLData.Close()
                    End If

                    rsSQLData.Open("select * from " & QuoteTableName(rsSCRFIL.Fields(0).Value), cn.ConnectionString, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

                    sCurrentTable = rsSCRFIL.Fields(0).Value

                    Refresh()

                    ' Removes rows in this table whose screen_user_id matches field 2 of the first
                    ' row seen for the table.
                    sSQL = "select 1 from " & QuoteTableName(sCurrentTable) & " where screen_user_id = '" & Replace(LTrim(RTrim(rsSCRFIL.Fields(2).Value)), "'", "''") & "'"
                    If Not cn.Execute(sSQL).EOF Then

                        sSQL = "delete from " & QuoteTableName(sCurrentTable) & " where screen_user_id = '" & Replace(LTrim(RTrim(rsSCRFIL.Fields(2).Value)), "'", "''") & "'"
                        cn.Execute(sSQL)

                    End If

                End If

                If rsSCRFIL.Fields(3).Value = 1 Then

                    ' usermods_sql is opened for each flagged row and closed once all users are
                    ' added.
                    rsFlexUsers.Open("usermods_sql", cn.ConnectionString, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    'Loop through each user and update the recordset
                    For i = 0 To UBound(aUsers)

                        sFullUserUpdates = "User ID = " & Trim(aUsers(i)) & vbCrLf & sCurrentTable & " > Screen Name = " & rsSCRFIL.Fields(1).Value & " > Group = " & rsSCRFIL.Fields(2).Value

                        lblUpdate.Text = "Updating: " & UCase(rsSCRFIL.Fields(1).Value)
                        Refresh()

                        rsFlexUsers.AddNew()
                        rsFlexUsers.Fields(0).Value = Trim(aUsers(i))
                        ' Stores the first two characters of the table name, for example "SD" for
                        ' SDSCR01.
                        rsFlexUsers.Fields(1).Value = Mid(sCurrentTable, 1, 2)
                        rsFlexUsers.Fields(2).Value = rsSCRFIL.Fields(1).Value
                        rsFlexUsers.Fields(3).Value = rsSCRFIL.Fields(2).Value

                        rsFlexUsers.Update()

                    Next

                    rsFlexUsers.Close()

                End If

                ' Target fields 0 to 3 take XML fields 1 to 4. Field 0 is skipped because it only
                ' names the table.
                rsSQLData.AddNew()

                sTableName = "Insert Screen " & rsSCRFIL.Fields(0).Value & " Screen Name " & rsSCRFIL.Fields(1).Value

                For i = 0 To 3
                    rsSQLData.Fields(i).Value = rsSCRFIL.Fields(i + 1).Value
                Next

                rsSQLData.Update()
                rsSCRFIL.MoveNext()

                pbUpdate.PerformStep()
                pbUpdate.Update()

            Loop

            pbUpdate.PerformStep()
            pbUpdate.Update()

            rsSQLData.Close()
            rsSCRFIL.Close()

            cn.Close()

            ' The success message and Close are reached only when no exception occurred. On
            ' failure the form stays open after the error is shown.
            XtraMessageBox.Show(Me, "Successfully updated Flex for Company " & Company, "FenbeNex Product Updater", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)

            Me.Close()

        Catch ex As SqlClient.SqlException
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                        "Error: " & ex.Message & vbCrLf & _
                        "Inner Error: " & ex.InnerException.ToString, sErr, Me.ProductVersion)

        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & _
                        "Error: " & ex.Message & vbCrLf & _
                        "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

        Finally
            ' Closes each ADO object still open after an exception, checking State first so
            ' nothing already closed is closed again.
            If (rsFlexUsers.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsFlexUsers.Close()
            If (rsSQLData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsSQLData.Close()
            If (rsFlexData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsFlexData.Close()
            If (rsSCRFIL.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsSCRFIL.Close()
            If (cn.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then cn.Close()

        End Try
    End Sub

End Class
