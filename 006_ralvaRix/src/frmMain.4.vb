' Loads license modules for the contract shown on the form and spreads form and project
' definitions across several company databases. GetLicenseNew calls the updater web service,
' optionally through a proxy, and hands each module row to InsertModule. UpdateFormAll validates
' an XML form export with CheckImportSchema, then picks UpdateForm or ImportForm per database
' through CheckFormExist. UpdateProjectAll imports a project XML into each database and keeps user
' favorites across the import. Other helpers seed settings and user tables, write progression
' registry keys, summarise files awaiting update and set the current batch globals from an
' attachment row.
Imports Fenbenex.Common
Imports Fenbenex.ImageSystem
Imports System.Net
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO
Imports WSUtilities
Imports DevExpress.XtraSplashScreen
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ralvaRix.com.fenbenex.updater
Imports DevExpress.XtraGrid

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns 0 on success and also when the contract has no license rows, after an error box is
    ''' shown. Returns -1 when the license type cannot be found or any exception is raised, with the
    ''' reason in sRtnErr.
    ''' </summary>
    Public Function GetLicenseNew(ByRef sRtnErr As String) As Int16
        Dim row As DataRow
        Dim objProductUpdater As New ralvaRix.com.fenbenex.updater.ProductUpdater

        Try
            ' Sets the default result up front, so the GoTo ExitSub paths below return 0.
            GetLicenseNew = 0

            Dim proxyAdr As String
            Dim myWebProxy As WebProxy

            'Proxy for SDK calls
            If g_sProxyAddress <> "" Then

                'Add the WebProxy to the updater.

                If g_sProxyPort = "" Then
                    ' A blank port uses the address as it stands; otherwise host and port 8080
                    ' become "host:8080".
                    proxyAdr = g_sProxyAddress
                Else
                    proxyAdr = g_sProxyAddress & ":" & g_sProxyPort
                End If
                ' g_bByPassLocal is the WebProxy bypass-on-local flag, so local addresses skip the
                ' proxy.
                myWebProxy = New WebProxy(proxyAdr, g_bByPassLocal)
                ' Credentials are attached only when the settings say the proxy needs a user name
                ' and password.
                If g_bUserPassRequired Then
                    Dim newCredentials As NetworkCredential = New NetworkCredential(g_sProxyUser, g_sProxyPassword)
                    myWebProxy.Credentials = newCredentials
                End If
                objProductUpdater.Proxy = myWebProxy
            End If

            Dim dsLicense As DataSet

            dsLicense = objProductUpdater.GetLicenseNew(txtContract.Text)

            If dsLicense.Tables(0).Rows.Count = 0 Then
                XtraMessageBox.Show("Cannot locate license.", "Get License", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GoTo ExitSub
            End If

            ' Starts at -1 so a service result that never overwrites it still trips the check
            ' below.
            Dim liLicenseType As Integer = -1
            liLicenseType = objProductUpdater.GetLicenseType(txtContract.Text.Trim())
            If liLicenseType = -1 Then
                sRtnErr = "Cannot determine the License Type for the supplied contract number."
                Return -1
            End If

            Dim nDeviceQuantity As Integer = 0
            ' Only rows whose assortment is "2" become modules. DEVICE and SEAT-LICENSE rows carry
            ' their quantity in the module name, so a quantity of 25 gives "Device:25". Any other
            ' module name is stored trimmed and upper-cased.
            For Each row In dsLicense.Tables(0).Rows
                If row("assortment") = "2" Then
                    If row("module").ToString().Trim().ToUpper() = "DEVICE" Then
                        nDeviceQuantity = row("quantity")
                        InsertModule("Device:" & nDeviceQuantity, txtContract.Text.Trim(), row("itemcode").ToString(), row("itemcode").ToString(), CType(row("quantity").ToString, Integer), liLicenseType, True)
                    ElseIf row("module").ToString().Trim().ToUpper() = "SEAT-LICENSE" Then
                        nDeviceQuantity = row("quantity")
                        InsertModule("Seat-License:" & nDeviceQuantity, txtContract.Text.Trim(), row("itemcode").ToString(), row("itemcode").ToString(), CType(row("quantity").ToString, Integer), liLicenseType, True)
                    Else
                        InsertModule(row("module").ToString().Trim().ToUpper(), txtContract.Text.Trim(), row("itemcode").ToString(), row("itemcode").ToString(), CType(row("quantity").ToString, Integer), liLicenseType, True)
                    End If
                End If
            Next

            'Check for the UpdateFiles attachments and insert them if there are any needing to be updated
            Dim sRequestor As String = SQL_Str(txtCompany.Text)
            ' The second service call lists UpdateFiles attachments for this contract, identifying
            ' the caller by company, host name, server build and product version.
            Dim sVersion As String = "CONTRACTINFO"
            Dim sMachineName As String = String.Empty
            Dim sBuildNumber As String = String.Empty
            Dim nRevisionNumber As Integer = 0
            Dim sEnhancedFeedback As String
            sMachineName = Dns.GetHostName()
            sBuildNumber = GetServerBuildNumber()
            sEnhancedFeedback = EnhancedFeedback(ProductVersion)
            dsLicense = objProductUpdater.GetServerFileListwCheckEnhancedVersion3(txtContract.Text, String.Empty, sRequestor, sUpdaterGUID, sVersion, sEnhancedFeedback, String.Empty, sMachineName, sBuildNumber, nRevisionNumber)

            ' The method returns here, leaving the existing result, when sVersion begins with "Y"
            ' after the call.
            If sVersion <> "" AndAlso Mid(sVersion, 1, 1) = "Y" Then GoTo ExitSub
            If dsLicense.Tables.Count > 0 Then
                If dsLicense.Tables(0).Rows.Count > 0 Then
                    ' Each attachment row is stored as an encrypted "INFO" module using its item
                    ' and description. The final False sets these apart from the license rows
                    ' above, which pass True.
                    For Each row In dsLicense.Tables(0).Rows
                        InsertModule(Encryption.Encrypt("INFO"), txtContract.Text.Trim(), row("item").ToString(), row("description").ToString(), CType(row("quantity").ToString, Integer), liLicenseType, False)
                    Next
                End If
            End If

            dsLicense.Clear()


        Catch ex As Exception
            GetLicenseNew = -1
            sRtnErr = ex.Message
        End Try
ExitSub:

    End Function

    ''' <summary>
    ''' Reads the schema before the data so the layout can be rejected, and the image column
    ''' retyped, before any rows load. Only the first row of the first table is applied, once per
    ''' database in aCompany.
    ''' </summary>
    Public Function UpdateFormAll(ByVal aCompany() As String, ByVal sFileName As String, ByRef sRtnErr As String) As Boolean
        Dim sDB As String = ""
        Dim iCount As Integer
        Dim bRtn As Boolean = True

        Dim sSQL As String
        Dim dsImport As New DataSet

        Try

            dsImport.ReadXmlSchema(sFileName)

            If Not CheckImportSchema(dsImport) Then
                XtraMessageBox.Show(Me, "The file (type Form) you are attempting to import is not in the correct format." & vbCrLf & sFileName, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If


            ' The image column must be Byte[] before ReadXml runs, because ImportForm and
            ' UpdateForm read its Length and bind it as SqlDbType.Image.
            dsImport.Tables(0).Columns("image").DataType = Type.GetType("System.Byte[]")

            dsImport.ReadXml(sFileName)

            Dim rowForms As DataRow
            rowForms = dsImport.Tables(0).Rows(0)

            For iCount = 0 To UBound(aCompany)
                sDB = aCompany(iCount)
                ' Existence is keyed on form id plus project, so the same form under a different
                ' project counts as new and is inserted.
                If CheckFormExist(rowForms("formid").ToString.Trim, rowForms("Project").ToString.Trim, sDB) Then
                    UpdateForm(rowForms, sDB)
                Else
                    ImportForm(rowForms, sDB)
                End If
            Next

            ' bRtn is never set False, so any database that completes without an exception reports
            ' success. Failures inside UpdateForm or ImportForm are reported there instead.
            UpdateFormAll = bRtn
        Catch ex As Exception
            UpdateFormAll = False
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try

    End Function


    ''' <summary>
    ''' Records sItem as an empty-valued entry under HKLM\SOFTWARE\FenbeNex\Flex\Progression\sDesc
    ''' and needs write access to HKLM.
    ''' </summary>
    Public Sub UpdateProgressionRegistry(ByVal sDesc As String, ByVal sItem As String)
        Try
            Dim oUserRoot As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\FenbeNex\Flex\Progression\" & sDesc, True)
            ' OpenSubKey returns Nothing for a missing key, so SetValue then throws and control
            ' moves to the Catch, which builds the key path.
            oUserRoot.SetValue(sItem, "")
        Catch ex As Exception
            ' Registry key names are not case-sensitive, so "Software" here reaches the same key
            ' as "SOFTWARE" above. Flex\Progression is created under the FenbeNex key, then sDesc
            ' beneath it, then the value is written.
            Dim oUserRoot As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\FenbeNex", True)
            oUserRoot.CreateSubKey("Flex\Progression")
            oUserRoot.Close()
            Dim oUserSetup As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\FenbeNex\Flex\Progression", True)
            oUserSetup.CreateSubKey(sDesc)
            oUserSetup.Close()
            Dim oUserReg2 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\FenbeNex\Flex\Progression\" & sDesc, True)
            oUserReg2.SetValue(sItem, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same project XML against each company database, each on its own connection. Returns
    ''' False for an empty list, a missing file, a failed connection or a failed import. A failure
    ''' in one database does not stop the loop.
    ''' </summary>
    Public Function UpdateProjectAll(ByVal aCompany() As String, ByVal vFileName As String, ByRef sRtnErr As String) As Boolean
        Dim iCount As Integer
        Dim sDB As String = ""
        Dim sConn As String = ""
        Dim sRtnConn As String = ""
        Dim bRtnConn As Boolean = True
        Dim bSuccess As Boolean = True
        Dim sTrans As String = ""
        Dim objCP As New cQueryProcessor
        Dim dsProjFavorites As New DataSet
        Dim bFavorites As Boolean = False
        Dim bFavorites_Restored As Boolean = False
        Dim bIsFenbenex As Boolean = True


        Try
            If txtCompany.Text.ToUpper.Trim = "FENBENEX" Then
                bIsFenbenex = True
            End If
            ' The project object is shared across the loop, so its type is set once here and its
            ' collection is cleared for each database.
            pObj_Project.Type = enumProjectType.Flex

            ' UBound of an empty array is -1, which lands here and returns False without opening
            ' any connection.
            If UBound(aCompany) < 0 Then UpdateProjectAll = False : GoTo CleanUp

            For iCount = 0 To UBound(aCompany)
                sDB = aCompany(iCount)

                pObj_Project.ProjectCollectionClear()

                ' Windows authentication uses SSPI; otherwise the stored SQL user and password are
                ' put into the connection string. Server and credentials come from SQLControl, and
                ' only the catalog changes per company.
                If SQLControl.bWinAuth Then
                    sConn = "data source=" & SQLControl.sDB & ";initial catalog=" & sDB & ";integrated security=SSPI"
                Else
                    sConn = "data source=" & SQLControl.sDB & ";initial catalog=" & sDB & ";user=" & SQLControl.sUser & ";password=" & SQLControl.sPass
                End If

                If System.IO.File.Exists(vFileName) Then
                    If objCP.ConnectionString(sConn, sDB, sRtnConn) = 0 Then
                        If objCP.OpenFenbenexConnection(True, sRtnConn) = 0 Then
                            ' Favorites are read before ProcessProjectXML touches the project
                            ' data, so they can be written back afterwards.
                            bFavorites = pObj_Project.GetFavorites(objCP, dsProjFavorites, sRtnConn)

                            ' On failure the error text names the file, and the work on this
                            ' connection is rolled back before it is closed.
                            If Not pObj_Project.ProcessProjectXML(objCP, vFileName, bIsFenbenex, sRtnConn) Then
                                bSuccess = False
                                sRtnErr = "UpdateProjectAll Error: " & sRtnConn & vbNewLine & vFileName
                                objCP.RollbackSqlTransaction(sRtnErr)
                                objCP.CloseConnection()
                            Else
                                ' The import is committed first. Favorites are then restored in a
                                ' new transaction, so a failed restore is rolled back alone and
                                ' the committed import stays.
                                objCP.CommitSqlTransaction(sRtnErr)

                                If objCP.BeginSqlTransaction(sRtnConn) <> -1 Then
                                    If bFavorites Then bFavorites_Restored = pObj_Project.RestoreFavorites(objCP, dsProjFavorites, sRtnConn)

                                    If bFavorites_Restored Then
                                        objCP.CommitSqlTransaction(sRtnConn)
                                    Else
                                        objCP.RollbackSqlTransaction(sRtnConn)
                                    End If
                                End If
                                objCP.CloseConnection()
                            End If
                        Else
                            bSuccess = False
                            ' Reached only when the connection cannot be opened. If
                            ' ConnectionString itself returns non-zero, the database is skipped
                            ' without changing bSuccess.
                            sRtnErr = "Error in Connection String " & sRtnConn
                        End If
                    End If
                Else
                    bSuccess = False
                End If
            Next

            UpdateProjectAll = bSuccess
            Return (bSuccess)
        Catch ex As Exception
            UpdateProjectAll = False
            sRtnErr = ex.Message & vbCrLf & vbCrLf & ex.StackTrace
        End Try


CleanUp:
    End Function


    ''' <summary>
    ''' Inserts one form row into wsforms in the given database with active forced to 1. The image
    ''' goes in as a binary parameter sized to its byte length. A failed connection setup returns
    ''' False with no message.
    ''' </summary>
    Public Function ImportForm(ByVal row As DataRow, ByVal vDB As String) As Boolean
        Try
            Dim Cnn As SqlClient.SqlConnection
            If SQLControl.SetDataConn(Cnn, vDB) = False Then Return False
            Dim sSQL As String

            sSQL = "insert into wsforms (project,formid,formname,formdescription,formtype,category,XML,image,active) values (@Project,@FormID, @formname,@formdescription,@formtype,@category,@XML,@Image,"
            sSQL = sSQL & "1)"


            Dim sqCmd As New SqlClient.SqlCommand(sSQL, Cnn)
            sqCmd.Parameters.AddWithValue("@Project", row("Project").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@FormID", row("formid").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@FormName", row("formname").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@FormDescription", row("formdescription").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@formtype", row("formtype").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@Category", row("category").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@XML", row("xml").ToString.Trim)


            ' The image parameter is built in full because its size comes from the byte array,
            ' which depends on the column being retyped to Byte[] in UpdateFormAll.
            Dim image As New SqlClient.SqlParameter("@image", SqlDbType.Image, row("image").Length, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Original, row("image"))


            sqCmd.Parameters.Add(image)
            Cnn.Open()
            sqCmd.ExecuteNonQuery()
            Cnn.Close()

        Catch Ex As Exception
            ' Errors are shown to the user and sent through ReportError with the company, contract
            ' and release on the form, so a failure here does not stop the caller.
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim str As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.[GetType]().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString() + vbCrLf & "Error: " & Ex.Message & vbCrLf & "Stack Trace: " & Ex.StackTrace.ToString(), str, ProductVersion)
        End Try
CleanUp:
    End Function
    ''' <summary>
    ''' Accepts a layout only when table 0 has exactly nine columns and each name, compared in upper
    ''' case, is one of PROJECT, FORMID, FORMNAME, FORMDESCRIPTION, FORMTYPE, CATEGORY, XML, IMAGE
    ''' or ACTIVE.
    ''' </summary>
    Public Function CheckImportSchema(ByVal dsImport As DataSet) As Boolean
        Try
            Dim row As DataRow
            Dim rColumn As DataColumn
            CheckImportSchema = True

            ' The count check comes first, so an extra or missing column fails before any names
            ' are compared.
            If dsImport.Tables(0).Columns.Count <> 9 Then
                CheckImportSchema = False
                Exit Function
            End If

            For Each rColumn In dsImport.Tables(0).Columns
                If rColumn.ColumnName.ToUpper = "PROJECT" Or rColumn.ColumnName.ToUpper = "FORMID" Or rColumn.ColumnName.ToUpper = "FORMNAME" Or _
                    rColumn.ColumnName.ToUpper = "FORMDESCRIPTION" Or rColumn.ColumnName.ToUpper = "FORMTYPE" Or _
                    rColumn.ColumnName.ToUpper = "CATEGORY" Or rColumn.ColumnName.ToUpper = "XML" Or rColumn.ColumnName.ToUpper = "IMAGE" Or _
                    rColumn.ColumnName.ToUpper = "ACTIVE" Then
                Else
                    CheckImportSchema = False
                    Exit Function
                End If
            Next
            CheckImportSchema = True
        Catch Ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim str As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.[GetType]().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString() + vbCrLf & "Error: " & Ex.Message & vbCrLf & "Stack Trace: " & Ex.StackTrace.ToString(), str, ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when a wsforms row exists for this form id and project in vDb. Any error, after
    ''' being shown and reported, leaves it False.
    ''' </summary>
    Public Function CheckFormExist(ByVal sFormID As String, ByVal sProjectID As String, ByVal vDb As String) As Boolean
        Try
            CheckFormExist = False
            ' Single quotes in both keys are doubled before being placed into the SQL text, so a
            ' form id of O'Neil becomes 'O''Neil'.
            Dim Value As String = SQLControl.GetOneValuewDB("select 1 from wsforms where formid = '" & Replace(sFormID, "'", "''") & "' and project = '" & Replace(sProjectID, "'", "''") & "'", vDb)

            ' No matching row is taken to come back as an empty string, and any other returned
            ' value means the row exists.
            Select Case Value
                Case Is = ""
                    CheckFormExist = False
                Case Else
                    CheckFormExist = True
            End Select
        Catch Ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim str As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.[GetType]().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString() + vbCrLf & "Error: " & Ex.Message & vbCrLf & "Stack Trace: " & Ex.StackTrace.ToString(), str, ProductVersion)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the existing wsforms row for this form id with the exported values, including the
    ''' image bytes, and sets active to 1.
    ''' </summary>
    Public Function UpdateForm(ByVal row As DataRow, ByVal vDB As String) As Boolean


        Try
            Dim Cnn As SqlClient.SqlConnection
            If SQLControl.SetDataConn(Cnn, vDB) = False Then Return False
            Dim sSQL As String

            ' The WHERE clause matches formid alone, so the project column is also rewritten from
            ' the row.
            sSQL = "update wsforms set project = @Project, formname = @FormName,formtype = @formtype, formdescription = @FormDescription,category = @Category, xml = @XML, image = @Image,active = 1 where formid = @FormID"

            Dim sqCmd As New SqlClient.SqlCommand(sSQL, Cnn)
            sqCmd.Parameters.AddWithValue("@Project", row("Project").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@FormName", row("formname").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@FormDescription", row("formdescription").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@formtype", row("formtype").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@Category", row("category").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@XML", row("xml").ToString.Trim)
            sqCmd.Parameters.AddWithValue("@FormID", row("formid").ToString.Trim)

            Dim image As New SqlClient.SqlParameter("@Image", SqlDbType.Image, row("image").Length, ParameterDirection.Input, False, 0, 0, Nothing, DataRowVersion.Original, row("image"))
            sqCmd.Parameters.Add(image)
            Cnn.Open()
            sqCmd.ExecuteNonQuery()
            Cnn.Close()

        Catch Ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim str As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.[GetType]().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString() + vbCrLf & "Error: " & Ex.Message & vbCrLf & "Stack Trace: " & Ex.StackTrace.ToString(), str, ProductVersion)
        End Try
CleanUp:
    End Function


    ''' <summary>
    ''' Seeds the encrypted SQL user, password and server into wssettings_sql for each database that
    ''' has none of the three. If even one of them exists, the count is above zero and nothing is
    ''' inserted for that database.
    ''' </summary>
    Public Function AddUserAndPassword(ByVal aCompany() As String, ByRef sRtnErr As String) As Boolean
        Dim iCount As Integer
        Dim BRtn As Boolean = True
        Dim sSQL As String = "select count(stringvalue) from wssettings_sql where settinggroup = 'ws setup' and (settingname = 'SQLUser' or settingname = 'SQLPass' or settingname = 'SQLServer')"
        Try
            For iCount = 0 To UBound(aCompany)

                ' Val turns an empty or non-numeric result into 0, so a failed count query also
                ' leads to the inserts.
                If Val(SQLControl.GetOneValuewDB(sSQL, aCompany(iCount))) <= 0 Then
                    ' insert sql user settings
                    SQLControl.ExecuteSQLwDB("insert into wssettings_sql (settinggroup,settingname,valuetype,stringvalue,intvalue) values ('ws setup','SQLUser',2,'" & Encryption.Encrypt(SQLControl.sUser) & "',0)", aCompany(iCount), "wssettings_sql")
                    ' insert sql pass settings
                    SQLControl.ExecuteSQLwDB("insert into wssettings_sql (settinggroup,settingname,valuetype,stringvalue,intvalue) values ('ws setup','SQLPass',2,'" & Encryption.Encrypt(SQLControl.sPass) & "',0)", aCompany(iCount), "wssettings_sql")
                    ' insert sql server settings
                    SQLControl.ExecuteSQLwDB("insert into wssettings_sql (settinggroup,settingname,valuetype,stringvalue,intvalue) values ('ws setup','SQLServer',2,'" & Encryption.Encrypt(SQLControl.sDB) & "',0)", aCompany(iCount), "wssettings_sql")

                End If
            Next
        Catch Ex As Exception
            AddUserAndPassword = True
            sRtnErr = Ex.Message & vbCrLf & vbCrLf & Ex.StackTrace
            BRtn = False
            Exit Function
        End Try
        AddUserAndPassword = BRtn
    End Function

    ''' <summary>
    ''' Copies legacy wsusers_sql rows into wsusers, but only in databases where wsusers is still
    ''' empty, so running it again adds no duplicates. Exceptions are swallowed and the result stays
    ''' True.
    ''' </summary>
    Public Function MoveWSUsers(ByVal aCompany() As String) As Boolean
        Dim iCount As Integer
        Dim bRtn As Boolean = True
        Dim sSQLCount As String = "Select count(*) from wsusers"

        ' The OBJECT_ID guard makes the query return no table when wsusers_sql is absent, which
        ' the Tables.Count check below then skips.
        Dim sSQL As String = "IF OBJECT_ID('[dbo].[wsusers_sql]') IS not NULL Select userid,username,password,admin,created_dt from wsusers_sql"
        Dim upSQL As String = ""
        Dim ds As DataSet
        Try
            For iCount = 0 To UBound(aCompany)

                If Val(SQLControl.GetOneValuewDB(sSQLCount, aCompany(iCount))) <= 0 Then
                    ds = SQLControl.GetDataSetwDB(sSQL, aCompany(iCount))
                    If Not IsNothing(ds) Then
                        If ds.Tables.Count > 0 Then

                            Dim row As DataRow
                            For Each row In ds.Tables(0).Rows

                                upSQL = "Insert into wsusers(UserName,Password,FullName,Admin,CreatedBy,CreatedDate,securitylvl) values ("
                                ' userid and username are stored encrypted in the old table and
                                ' are decrypted here. userid goes to UserName and username to
                                ' FullName, while the password is copied as stored.
                                upSQL = upSQL & "'" & Replace(Encryption.Decrypt(row("userid").ToString), "'", "''") & "'"
                                upSQL = upSQL & ",'" & Replace(row("password").ToString, "'", "''") & "'"
                                upSQL = upSQL & ",'" & Replace(Encryption.Decrypt(row("username").ToString), "'", "''") & "'"
                                upSQL = upSQL & "," & row("admin").ToString
                                upSQL = upSQL & ",'" & "Fenbenex" & "'"
                                upSQL = upSQL & ",'" & Replace(row("created_dt").ToString, "'", "''") & "'"
                                ' The security level is derived from the admin flag: "0" gives 40
                                ' and any other value gives 50.
                                If row("admin").ToString = "0" Then
                                    upSQL = upSQL & ",40"
                                Else
                                    upSQL = upSQL & ",50"
                                End If
                                upSQL = upSQL & ")"
                                SQLControl.ExecuteSQLwDB(upSQL, aCompany(iCount), "wsUsers")
                            Next

                        End If
                    End If


                End If
            Next
        Catch Ex As Exception

        End Try
        MoveWSUsers = bRtn
    End Function

    ''' <summary>
    ''' Binds the pending-file list in dsFilesToUpdate to the files grid and tells the user how many
    ''' files need updating. The wording differs for one file, none, or several.
    ''' </summary>
    Public Sub FilesChecked()
        Try
            If dsFilesToUpdate.Tables(0).Rows.Count = 1 Then
                gcFiles.DataSource = dsFilesToUpdate.Tables(0)
                If XtraMessageBox.Show(Me, "There is 1 file that needs to be updated." & vbCrLf & vbCrLf & "Update Information has been placed on the clipboard," & vbCrLf & vbCrLf & "and can be pasted into excel." & vbCrLf & vbCrLf & "Would you like to update this file ?", Me.Text, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                End If
            ElseIf dsFilesToUpdate.Tables(0).Rows.Count = 0 Then
                ' With no rows the grid is unbound rather than shown as an empty table.
                gcFiles.DataSource = Nothing
                XtraMessageBox.Show(Me, "There are 0 files to be updated", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                gcFiles.DataSource = dsFilesToUpdate.Tables(0)
                ' More than 22 rows maximizes the form so more of the grid is visible.
                If dsFilesToUpdate.Tables(0).Rows.Count > 22 Then
                    WindowState = FormWindowState.Maximized
                    Me.Refresh()
                End If
                XtraMessageBox.Show(Me, "There are " & dsFilesToUpdate.Tables(0).Rows.Count & " files that need to be updated." & vbCrLf & vbCrLf & "Update Information has been placed on the clipboard, and can be pasted into excel." & vbCrLf & vbCrLf & "Would you like to update these files?", Me.Text, MessageBoxButtons.YesNo)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim str As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.[GetType]().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString() + vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), str, ProductVersion)
        End Try

    End Sub

    Public Sub UpdateCurrent()
        CheckForFiles(False, 0)
    End Sub

    ''' <summary>
    ''' Fills the current-batch globals from the first attachment row. The globals are reset to
    ''' defaults before the Try, so they keep those defaults when the data is too narrow or an error
    ''' occurs.
    ''' </summary>
    Private Function SetCurrBatch(ByVal vdsAttachments As DataSet, ByVal vVer As String) As Boolean
        Dim _bRtn As Boolean = True

        g_StrAssortCode = "PES"
        g_StrCurrVer = vVer
        g_StrCurrBatch = ""
        g_StrCurrBDate = ""
        g_StrUpdateDate = Now

        Try
            ' The first character of the version picks which Batch_0/BDate_0 column pair is read.
            Dim vuVer As String = Mid(vVer, 1, 1)

            ' Fewer than 19 columns is taken to mean the per-version batch columns are absent, so
            ' the method returns False without reading the row.
            If vdsAttachments.Tables(0).Columns.Count < 19 Then
                _bRtn = False
            Else

                ' Version 3 has variants: "3.1c" gives "3c" and so reads Batch_03c and BDate_03c,
                ' while "2.5" reads Batch_02.
                If String.Equals(vuVer, "3") Then
                    If vVer.Contains("c") Then
                        vuVer = vuVer & "c"
                    End If
                    If vVer.Contains("d") Then
                        vuVer = vuVer & "d"
                    End If
                End If

                g_StrAssortCode = vdsAttachments.Tables(0).Rows(0).Item("AssortCode").ToString.Trim
                g_StrCurrBatch = vdsAttachments.Tables(0).Rows(0).Item("Batch_0" & vuVer).ToString.Trim
                g_StrCurrBDate = vdsAttachments.Tables(0).Rows(0).Item("BDate_0" & vuVer).ToString.Trim
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim str As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.[GetType]().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod().ToString() + vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString(), str, ProductVersion)
            _bRtn = False
        End Try
        Return _bRtn
    End Function

End Class
