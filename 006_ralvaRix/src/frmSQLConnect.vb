Imports DevExpress.Utils
Imports System.IO
Imports DevExpress.XtraEditors
Imports ralvaRix.DLLRegister
Imports System.Security.AccessControl
Public Class frmSQLConnect
    ''' <summary>
    ''' Fills the form from row 0 of the MainSettings table in the shared settings DataSet. Any
    ''' failure, such as a missing table, row or column, stops filling at that field, leaves the
    ''' rest of the controls as they were, and is then shown and reported.
    ''' </summary>
    Private Sub frmSQLConnect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            txtHANAHostName.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("HANAHostName").ToString().Trim()
            txtPort.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("HANAPort").ToString().Trim()
            txtTenantName.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("TenantName").ToString().Trim()
            txtTenantPort.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("TenantPort").ToString().Trim()
            chkLoginSSO.Text = "Single Sign On" & Environment.NewLine & "(Login Using Windows Domain Account)"
            chkLoginSSO.Checked = IIf(DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("LoginSSO").ToString() = "True", True, False)
            txtHANAUser.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("HANAUser").ToString().Trim()
            txtHANAPassword.Text = Encryption.Decrypt(DLLRegister.dsSettings.Tables("MainSettings").Rows(0)("HANAPass").ToString().Trim())
        Catch Error1 As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & Error1.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim err As String = ""
            ' The report carries the class name, the method signature, the message and the stack
            ' trace. err starts empty and is handed to ReportError with the product version.
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & Error1.Message & vbNewLine & "Stack Trace: " & Error1.StackTrace.ToString, err, Me.ProductVersion)
        End Try
    End Sub

    Private Sub FillCboServers()

    End Sub

    Private Sub cmbServers_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Try
            ' Only button index 1 of the editor refills the list; a press on any other button does
            ' nothing.
            If e.Button.Index = 1 Then
                FillCboServers()
            End If
        Catch Error1 As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & Error1.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim err As String = ""
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & Error1.Message & vbNewLine & "Stack Trace: " & Error1.StackTrace.ToString, err, Me.ProductVersion)
        End Try
    End Sub

    Private Sub cmbServers_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Builds the server and connection strings into SQLControl and tests them by opening an ODBC
    ''' connection. Only when that open succeeds are the settings and the startup file saved and the
    ''' form closed. Any exception shows a message, reports it and leaves the form open for another
    ''' try.
    ''' </summary>
    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Dim oConn As SqlClient.SqlConnection

        Try
            ' The host is trimmed but the port is not: host "hana01" and port "30015" give
            ' "hana01:30015".
            SQLControl.sHANAServer = txtHANAHostName.Text.Trim() & ":" & txtPort.Text
            ' A blank tenant makes the company server the same as the system server. Tenant "T1"
            ' with tenant port "30041" gives "T1@hana01:30041".
            If String.IsNullOrEmpty(txtTenantName.Text.Trim()) Then
                SQLControl.sHANACompanyServer = SQLControl.sHANAServer
            Else
                SQLControl.sHANACompanyServer = String.Format("{0}@{1}:{2}", txtTenantName.Text.Trim(), txtHANAHostName.Text.Trim(), txtTenantPort.Text.Trim())
            End If

            SQLControl.sHANAServerPort = txtPort.Text
            SQLControl.sHANATenantName = txtTenantName.Text
            SQLControl.sHANATenantPort = txtTenantPort.Text
            SQLControl.bLoginSso = chkLoginSSO.Checked
            ' Choosing single sign-on also sets the database-login-disabled flag, so the two
            ' always match after OK.
            SQLControl.bDisableDbLogin = SQLControl.bLoginSso

            ' The driver name must match the process bitness. A 64-bit process uses HDBODBC and a
            ' 32-bit one uses HDBODBC32, with the same servernode, uid and pwd parts.
            If Environment.Is64BitProcess Then
                SQLControl.sHANAODBCConnectionString = "DRIVER={HDBODBC};servernode=" & SQLControl.sHANAServer & ";uid=" & txtHANAUser.Text & ";pwd=" & txtHANAPassword.Text & ";"
            Else
                SQLControl.sHANAODBCConnectionString = "DRIVER={HDBODBC32};servernode=" & SQLControl.sHANAServer & ";uid=" & txtHANAUser.Text & ";pwd=" & txtHANAPassword.Text & ";"
            End If
            ' The ADO string is built from the same server and credentials but is not opened here,
            ' so only the ODBC form is tested.
            SQLControl.sHANAADOConnectionString = "Server=" & SQLControl.sHANAServer & ";UserID=" & txtHANAUser.Text & ";Password=" & txtHANAPassword.Text & ";"

            Using newConnection As New Odbc.OdbcConnection(SQLControl.sHANAODBCConnectionString)
                newConnection.Open()
            End Using

            SQLControl.sDB = ""
            SQLControl.sHANAUser = txtHANAUser.Text
            SQLControl.sHANAPass = txtHANAPassword.Text
            ' UpdaterUser and UpdaterPass come from whatever SQLControl.sUser and sPass hold, not
            ' from fields on this form.
            DLLRegister.SetMainSetting("UpdaterUser", SQLControl.sUser)
            DLLRegister.SetMainSetting("UpdaterPass", Encryption.Encrypt(SQLControl.sPass))
            DLLRegister.SetMainSetting("UpdaterServer", SQLControl.sDB)
            DLLRegister.SetMainSetting("HANAHostName", txtHANAHostName.Text)
            DLLRegister.SetMainSetting("HANAPort", txtPort.Text)
            ' The SLD port is saved with the same value as the HANA port.
            DLLRegister.SetMainSetting("HANASLDPort", txtPort.Text)
            DLLRegister.SetMainSetting("TenantName", txtTenantName.Text)
            DLLRegister.SetMainSetting("TenantPort", txtTenantPort.Text)
            DLLRegister.SetMainSetting("HANAUser", txtHANAUser.Text)
            DLLRegister.SetMainSetting("HANAPass", Encryption.Encrypt(txtHANAPassword.Text))
            DLLRegister.SetMainSetting("LoginSSO", CStr(chkLoginSSO.Checked))
            SaveStartupServer(txtHANAHostName.Text, txtPort.Text)
            Me.Close()
        Catch Error1 As SqlClient.SqlException
            XtraMessageBox.Show(Me, "Error connecting to SQL Server" & vbNewLine & vbNewLine & Error1.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim err As String = ""
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & Error1.Message & vbNewLine & "Stack Trace: " & Error1.StackTrace.ToString, err, Me.ProductVersion)
            Exit Sub
        Catch Error1 As Odbc.OdbcException
            XtraMessageBox.Show(Me, "Error connecting to HANA" & vbNewLine & vbNewLine & Error1.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim err As String = ""
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & Error1.Message & vbNewLine & "Stack Trace: " & Error1.StackTrace.ToString, err, Me.ProductVersion)
            Exit Sub
        Catch Error1 As Exception
            XtraMessageBox.Show(Me, Error1.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim err As String = ""
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & Error1.Message & vbNewLine & "Stack Trace: " & Error1.StackTrace.ToString, err, Me.ProductVersion)
            Exit Sub
        Finally
            If oConn IsNot Nothing Then
                If oConn.State = ConnectionState.Open Then oConn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Records a server in the CompanyServers table of Startup.xml under the common application
    ''' data folder, writing the schema with the data. An existing entry is not updated: at most it
    ''' gains a SystemType column, and LastUsed, port and tenant stay as they were. A new entry is
    ''' appended, or a new file is created.
    ''' </summary>
    Public Sub SaveStartupServer(ByVal sServer As String, sPort As String)
        Dim sPath As String, dRow As DataRow
        sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Fenbenex\Agility\Startup.xml"
        Dim dsComp As New DataSet
        If System.IO.File.Exists(sPath) Then
            dsComp.ReadXml(sPath)
            For Each dRow In dsComp.Tables("CompanyServers").Rows
                ' Matching ignores case and the port, so "HANA01" matches a saved "hana01" even
                ' when the port differs.
                If dRow("Server").ToString.ToUpper = sServer.ToUpper Then
                    ' When the column is first added, only the matched row gets "HANA" and other
                    ' rows stay blank. The file is rewritten only in that case.
                    If IsNothing(dsComp.Tables("CompanyServers").Columns("SystemType")) Then
                        dsComp.Tables("CompanyServers").Columns.Add("SystemType")
                        dRow("SystemType") = "HANA"
                        dsComp.WriteXml(sPath, XmlWriteMode.WriteSchema)
                    End If
                    ' Permissions are reapplied even when the file was not rewritten.
                    AddDirectorySecurity(sPath)
                    Exit Sub
                End If
            Next
            ' Older files may lack some of these columns. Adding them first lets the assignments
            ' below succeed and keeps every column in the saved schema.
            For Each sCol As String In {"Server", "Port", "SLDPort", "TenantName", "TenantPort", "LoginSSO", "LastUsed", "SystemType"}
                If Not dsComp.Tables("CompanyServers").Columns.Contains(sCol) Then dsComp.Tables("CompanyServers").Columns.Add(sCol)
            Next
            dRow = dsComp.Tables("CompanyServers").NewRow
            dRow("Server") = sServer
            dRow("Port") = sPort
            dRow("SLDPort") = sPort
            dRow("LastUsed") = Date.Now
            dRow("SystemType") = "HANA"
            dRow("TenantName") = SQLControl.sHANATenantName
            dRow("TenantPort") = SQLControl.sHANATenantPort
            ' Tenant and SSO values come from SQLControl rather than from parameters, so a call
            ' from elsewhere records whatever SQLControl currently holds.
            dRow("LoginSSO") = SQLControl.bLoginSso
            dsComp.Tables("CompanyServers").Rows.Add(dRow)
        Else
            ' Columns added without a type hold strings, so LastUsed is stored as date text and
            ' LoginSSO as "True" or "False".
            dsComp.Tables.Add("CompanyServers")
            dsComp.Tables("CompanyServers").Columns.Add("Server")
            dsComp.Tables("CompanyServers").Columns.Add("Port")
            dsComp.Tables("CompanyServers").Columns.Add("SLDPort")
            dsComp.Tables("CompanyServers").Columns.Add("TenantName")
            dsComp.Tables("CompanyServers").Columns.Add("TenantPort")
            dsComp.Tables("CompanyServers").Columns.Add("LoginSSO")
            dsComp.Tables("CompanyServers").Columns.Add("LastUsed")
            dsComp.Tables("CompanyServers").Columns.Add("SystemType")
            dRow = dsComp.Tables("CompanyServers").NewRow
            dRow("Server") = sServer
            dRow("Port") = sPort
            dRow("SLDPort") = sPort
            dRow("TenantName") = SQLControl.sHANATenantName
            dRow("TenantPort") = SQLControl.sHANATenantPort
            dRow("LoginSSO") = SQLControl.bLoginSso
            dRow("LastUsed") = Date.Now
            dRow("SystemType") = "HANA"
            dsComp.Tables("CompanyServers").Rows.Add(dRow)
        End If
        Dim dFile As New System.IO.FileInfo(sPath)
        ' The folder may not exist yet when the file is new, and WriteXml needs it.
        If dFile.Directory.Exists = False Then dFile.Directory.Create()
        dsComp.WriteXml(sPath, XmlWriteMode.WriteSchema)
        AddDirectorySecurity(sPath)
    End Sub

    ''' <summary>
    ''' Adds an Allow FullControl rule for "everyone" to the file's parent folder, not to the file.
    ''' ObjectInherit with InheritOnly makes the rule apply to files inside the folder but not to
    ''' the folder itself. The rule is added to the folder's existing rules and replaces none of
    ''' them.
    ''' </summary>
    Public Sub AddDirectorySecurity(ByVal sFile As String)
        Dim dFile As New System.IO.FileInfo(sFile)
        Dim dDir As New System.IO.DirectoryInfo(dFile.Directory.FullName)
        Try
            Dim dirSec As DirectorySecurity = dDir.GetAccessControl()
            dirSec.AddAccessRule(New FileSystemAccessRule("everyone", FileSystemRights.FullControl, InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, AccessControlType.Allow))
            dDir.SetAccessControl(dirSec)
        Catch ex As PlatformNotSupportedException
            ' Mono has no Windows ACLs: the folder keeps the file system's own permissions.
        End Try
    End Sub

    Private Sub GetRealServerName(ByRef sServer As String)
        Dim SQLStmt As String = ""
        Try
            SQLStmt = "select @@SERVERNAME"
            sServer = SQLControl.GetOneValuewDB(SQLStmt, "Master")
        Catch Error1 As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & Error1.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim err As String = ""
            DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbNewLine & "Error: " & Error1.Message & vbNewLine & "Stack Trace: " & Error1.StackTrace.ToString, err, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching SQLControl or the saved settings, so values typed here are
    ''' discarded.
    ''' </summary>
    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click
    End Sub


    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click
    End Sub

    Private Sub Panel3_Paint(sender As Object, e As PaintEventArgs) Handles Panel3.Paint

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click

    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
    End Sub
End Class
