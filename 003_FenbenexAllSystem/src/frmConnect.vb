Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Controls

''' <summary>
''' Sign-in dialog with two steps. Step one picks a server and database, and the version is
''' detected. If the version is 7, step two asks for a Progression user and password on the same
''' form. The results are read from SelectedServer, SelectedDatabase, MacolaVersion and CompanyName
''' after the dialog closes.
''' </summary>
Public Class frmConnect
    Private f_sDefaultServer As String = ""
    Private f_bProgressionMode As Boolean = False
    ''' <summary>
    ''' Stays Undetermined until CheckDatabaseVersion runs or StartInProgressionMode presets it at
    ''' load.
    ''' </summary>
    Private f_eMacolaVersion As TrxEnums.MacolaVersion = TrxEnums.MacolaVersion.Undetermined
    Private f_bStartInProgressionMode As Boolean = False
    Private f_bAllowConnectionChange As Boolean = False
    Private f_bKeepInLockMode As Boolean = True
    Private f_bAgilityMode As Boolean = False
    Private f_sSelectedDatabase As String = ""
    Private f_sSelectedServer As String = ""
    Private f_sRtnCompanyName As String = ""
    ''' <summary>
    ''' The form heights that Load, cmdOK, cmdCancel and cmdChange set.
    ''' </summary>
    Private Const f_iSHOW_USER_PASSWORD As Short = 345
    Private Const f_iSHOW_SERVER_DATABASE As Short = 247

    Public ReadOnly Property CompanyName() As String
        Get
            ' Empty unless CheckDatabaseVersion ran, so it is always empty after a sign-in that
            ' started in Progression mode.
            CompanyName = f_sRtnCompanyName
        End Get
    End Property

    Public ReadOnly Property SelectedServer() As String
        Get
            SelectedServer = f_sSelectedServer
        End Get
    End Property
    Public ReadOnly Property SelectedDatabase() As String
        Get
            SelectedDatabase = f_sSelectedDatabase
        End Get
    End Property

    'Determines that a popup version of the form will be used; temporaritly overriding normal rules.
    Public WriteOnly Property AgilityMode() As Boolean
        Set(ByVal bFlag As Boolean)
            f_bAgilityMode = bFlag
            If f_bAgilityMode Then cmdChange.Visible = False
        End Set
    End Property

    'Default server to come up in drop-down on load.
    Public WriteOnly Property DefaultServer() As String
        Set(ByVal sServer As String)
            f_sDefaultServer = sServer
        End Set
    End Property

    'Return value from screeen:
    Public ReadOnly Property MacolaVersion() As TrxEnums.MacolaVersion
        Get
            MacolaVersion = f_eMacolaVersion
        End Get
    End Property

    'If TRUE, display the form at load, with the option to change the server or database.
    'If FALSE, and in agility mode, display the form at load, and make only servers and databases available.
    'If FALSE, and not in agility mode, do not display the form at load.
    Public WriteOnly Property AllowConnectionChange() As Boolean
        Set(ByVal bFlag As Boolean)
            f_bAllowConnectionChange = bFlag
            cmdChange.Visible = f_bAllowConnectionChange
        End Set
    End Property

    'If user elects to change servers and database, keep in the \Edit mode
    Public WriteOnly Property KeepInLockMode() As Boolean
        Set(ByVal bFlag As Boolean)
            f_bKeepInLockMode = bFlag
        End Set
    End Property

    'If true, will bring up form in Progression user mode.
    Public WriteOnly Property StartInProgressionMode() As Boolean
        Set(ByVal bFlag As Boolean)
            f_bStartInProgressionMode = bFlag
        End Set
    End Property

    'Text at topo of form
    Public WriteOnly Property Title() As String
        Set(ByVal sEntered As String)
            ' Blank or all-space input puts back the default caption.
            If sEntered.Trim = "" Then
                sEntered = "Fenbenex"
            End If
            lblMainLabel.Text = sEntered
        End Set
    End Property

    Private Sub frmConnect_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' cmdCancel sets Abort to step back from the user step to the server step. Cancelling the
        ' close here keeps the dialog open instead of returning Abort to the caller.
        If DialogResult = Windows.Forms.DialogResult.Abort Then   'Value is returned by userto bypass connection connection
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub frmConnect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Color1 As Color = Color.FromArgb(107, 146, 206)
        lblMainLabel.BackColor = Color1
        pnlLabel.BackColor = Color1
        If f_sDefaultServer.Trim = "" Then
            ' The list always gets one item, so setting SelectedIndex to 0 below cannot fail.
            cmbServers.Properties.Items.Add("localhost")
        Else
            cmbServers.Properties.Items.Add(f_sDefaultServer)
        End If
        cmbServers.SelectedIndex = 0

        If f_bStartInProgressionMode Then
            ' The version is preset without reading the database; cmdOK then goes straight to the
            ' user check.
            f_eMacolaVersion = TrxEnums.MacolaVersion.Version7x                            'sets return value in ServerConnect variables
            pnlFenbenexUserInfo.Visible = True                                             'show Progression user info
            f_bProgressionMode = True

            'If server or database is blank, allow operator to change them.
            If cmbServers.Text.Trim = "" Or cmbDataBases.Text.Trim = "" Then
                cmbServers.Enabled = True
                cmbDataBases.Enabled = True
            Else
                cmbServers.Enabled = False
                cmbDataBases.Enabled = False
            End If

            ' 345 shows the user panel; 247 hides it.
            Me.Height = f_iSHOW_USER_PASSWORD
        Else
            f_bProgressionMode = False   'sets screen flag: not in progression user mode
            pnlFenbenexUserInfo.Visible = False

            Me.Height = f_iSHOW_SERVER_DATABASE
            If f_bAllowConnectionChange = False And f_bAgilityMode = False Then
                cmbServers.Enabled = False   'if not allowed to change and not in agility mode, return database selected at login
                cmbDataBases.Enabled = False
            End If
        End If

        'If not in agility mode, set Change button visibility according to the passed value.
        If f_bAgilityMode = False Then
            ' Load recomputes this, so the order in which AgilityMode and AllowConnectionChange
            ' were set does not matter once the form is shown.
            cmdChange.Visible = f_bAllowConnectionChange
        Else
            cmdChange.Visible = False
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim iResponse As Integer
        Dim sMessage As String = ""
        Dim sDatabaseName As String = ""

        'First and foremost, use the version and database name to determine the product in use.
        Dim UserCheck As New cUserCheck

        'If in agility mode
        If f_bAgilityMode Then
            ' In agility mode the dialog returns OK whatever CheckDatabaseVersion reports.
            ' MacolaVersion and CompanyName carry whatever it set.
            UserCheck.CheckDatabaseVersion(cmbServers.Text, cmbDataBases.Text, f_eMacolaVersion, f_sRtnCompanyName, sMessage)
            f_sSelectedDatabase = cmbDataBases.Text
            f_sSelectedServer = cmbServers.Text
            DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If

        If f_bProgressionMode Then    'If operator is signing in with a Progression user
            ' Only the user name must be non-blank; an empty password is passed on to the check.
            If txtFenbenexUser.Text.Trim = "" Then
                MessageBox.Show("Must enter a user name", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtFenbenexUser.Focus()
                Exit Sub
            End If
            Dim sUsersDbName As String = ""
            iResponse = UserCheck.ReadVtoolsAndUserFile(sUsersDbName, sMessage)
            If iResponse <> 0 Then
                MessageBox.Show(sMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The user is looked up in the database named by GetScreensDatabaseName, not in the
            ' database chosen in the drop-down.
            iResponse = UserCheck.GetScreensDatabaseName(sUsersDbName, sDatabaseName, sMessage)
            If iResponse <> 0 Then
                MessageBox.Show(sMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The chosen database must still accept a Windows-authenticated connection before the
            ' user check runs.
            iResponse = UserCheck.CheckDatebaseForWinAuthConnection(cmbServers.Text, cmbDataBases.Text, sMessage)
            If iResponse <> 0 Then
                MessageBox.Show(sMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim bUserFound As Boolean = False
            Dim bPasswordOK As Boolean = False
            'Returns if Progression user found and password is correct.   Cannot proceed to next screen if not.
            UserCheck.CheckIfProgressionUser(cmbServers.Text, sDatabaseName, txtFenbenexUser.Text, txtFenbenexPassword.Text, bUserFound, bPasswordOK, sMessage)
            ' The user is tested before the password so the message says which one failed. Either
            ' failure clears the password and keeps the user name.
            If bUserFound = False Then
                MessageBox.Show("Invalid Progression user.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtFenbenexPassword.Text = ""
                txtFenbenexUser.Focus()
                Exit Sub
            End If
            If bPasswordOK = False Then
                MessageBox.Show("Invalid password for this user.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtFenbenexPassword.Text = ""
                txtFenbenexUser.Focus()
                Exit Sub
            End If

            'Progression user found and password is correct
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        Else
            iResponse = UserCheck.CheckDatebaseForWinAuthConnection(cmbServers.Text, cmbDataBases.Text, sMessage)
            If iResponse <> 0 Then
                MessageBox.Show(sMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'If the ERP version was not found, then something went wrong
            iResponse = UserCheck.CheckDatabaseVersion(cmbServers.Text, cmbDataBases.Text, f_eMacolaVersion, f_sRtnCompanyName, sMessage)
            If iResponse <> 0 Then
                MessageBox.Show("Can not connect to the entered Server and Database:" & sMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'If Version 7
            If f_eMacolaVersion = TrxEnums.MacolaVersion.Version7x Then
                ' Version 7 does not return yet. It switches this form to the user step, and the
                ' next OK click takes the Progression branch above.
                f_bProgressionMode = True
                pnlFenbenexUserInfo.Visible = True
                Me.Height = f_iSHOW_USER_PASSWORD
                Me.Refresh()

                ' Server and database are locked so the user is checked against the connection
                ' whose version was just detected.
                cmbServers.Enabled = False
                cmbDataBases.Enabled = False
                txtFenbenexUser.Enabled = True
                txtFenbenexUser.Text = ""
                txtFenbenexPassword.Text = ""
                txtFenbenexPassword.Enabled = True
                txtFenbenexUser.Focus()
                Exit Sub
            End If

            'Any version of Macola
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Stepping back to the server step only happens on the user step when connection changes
        ' are allowed. Otherwise Cancel ends the dialog.
        If f_eMacolaVersion = TrxEnums.MacolaVersion.Version7x And f_bProgressionMode And f_bAllowConnectionChange Then    'Then return to Login screen, but not exit database
            ' Abort is caught in FormClosing, which cancels the close.
            DialogResult = Windows.Forms.DialogResult.Abort
            f_bProgressionMode = False
            Me.Height = f_iSHOW_SERVER_DATABASE
            pnlFenbenexUserInfo.Visible = False
            ' KeepInLockMode starts True and only cmdChange clears it. After Edit was used,
            ' stepping back leaves the drop-downs editable.
            If f_bKeepInLockMode Then       'If mode is locked, then keep the fields locked so that Progression can get in -- normal
                cmbServers.Enabled = False
                cmbDataBases.Enabled = False
            Else                                  'If mode is unlocked, then the "Edit" button was used and should navigate back the but with changes possible
                cmbServers.Enabled = True
                cmbDataBases.Enabled = True
            End If
            txtFenbenexUser.Enabled = False
            txtFenbenexUser.Text = ""
            txtFenbenexPassword.Text = ""
            txtFenbenexPassword.Enabled = False
            cmbServers.Focus()
            Me.Refresh()
        Else
            'Exit with value of "CANCEL"
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Function GetListOfServers() ' Fills combo of Servers visible to Macola.
        Dim oNetCMD As New clsNetAPI32
        Dim iIndex As Integer = 0
        Dim iCount As Integer = 0
        Dim oServersCollection As Collection

        'Gets a collection of the servers visible on the network.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        oNetCMD.GetListOfServers(oServersCollection)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Try
            cmbServers.Properties.Items.Clear()
            'Place the servers from the local domain and network into drop-down list
            cmbServers.Properties.Items.Add("localhost")
            iCount = oServersCollection.Count
            ' Collection is 1-based, so items run from 1 to Count.
            For iIndex = 1 To iCount
                cmbServers.Properties.Items.Add(oServersCollection.Item(iIndex))
            Next iIndex

            Try
                cmbServers.SelectedIndex = 0
            Catch error_Renamed As Exception
            End Try

            If Not cmbServers.Text.Trim = "" Then
                GetListOfDataBases(cmbServers.Text)
            End If

        Catch error_Renamed As Exception
            MessageBox.Show("Error getting list of servers:" & error_Renamed.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    'Reads database names from Primary server selected and fills Company dropdown.: cmbReqCompany
    'Of steps, this occurs first; provided a Server was successfully selected.
    Private Function GetListOfDataBases(ByVal sServerName As String) As Integer
        Dim dbsConnCheck As New SqlConnection
        Dim sConnString As String = ""
        Dim sSQL As String = ""
        Dim dapListDataBases As New SqlDataAdapter

        'Purpose of this procedure: read databases into drop-down.

        'Error checking:  Fail gracefully if databases not present:  No databases mean failure of login.
        Try
            'Creates list of databases available on the server selected: cmbServer.

            'Succes reading databases allows following user interaction.
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            cmbDataBases.Properties.Items.Clear()

            Dim cmdListDataBases As New SqlCommand
            sSQL = "sp_helpdb"
            sConnString = String.Concat("data source=", cmbServers.Text, ";initial catalog=Master;user id=<SQL_USER>;password=<SQL_PASSWORD>;pooling=false")
            dbsConnCheck.ConnectionString = sConnString
            dbsConnCheck.Open()
            cmdListDataBases.Connection = dbsConnCheck
            cmdListDataBases.CommandText = sSQL

            Dim dtblDatabases As DataTable = New DataTable
            ' The schema rows come back unfiltered, and each name is read from the database_name
            ' column.
            dtblDatabases = dbsConnCheck.GetSchema("Databases")
            Dim strTheDatabaseName As String = ""
            If dtblDatabases.Rows.Count > 0 Then
                For Each dr As DataRow In dtblDatabases.Rows
                    strTheDatabaseName = dr.Item("database_name").ToString
                    cmbDataBases.Properties.Items.Add(strTheDatabaseName)
                Next dr
            End If

            If cmbDataBases.Properties.Items.Count > 0 Then
                ' The first database is preselected so OK can be enabled without another click. An
                ' empty list leaves no selection.
                cmbDataBases.SelectedIndex = 0
            End If

        Catch error_Renamed As Exception
            MessageBox.Show("Error getting list of databases:" & error_Renamed.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs on failure too, so the OK button always reflects what the drop-downs hold
            ' afterwards.
            dbsConnCheck.Close()
            CheckIfOkCanBeTurnedOn()
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        End Try

    End Function

    Private Function IsMacolaDb(ByVal sServer As String,
                                ByVal sDatabase As String) As Boolean
        Dim dbsCheckVersion As SqlConnection = New SqlConnection    'to test for particular version
        Dim sConn As String = ""
        Dim sSQL As String = ""
        Try
            Dim cmdValidateDB As SqlCommand
            sConn = BuildConnectionString(sServer, sDatabase, "", "", False)
            dbsCheckVersion.ConnectionString = sConn
            dbsCheckVersion.Open()
            If dbsCheckVersion.State = ConnectionState.Open Then
                sSQL = "select table_name from INFORMATION_SCHEMA.tables where table_name = 'humres' or table_name = 'compfile_sql'"
                cmdValidateDB = New SqlCommand

                cmdValidateDB.Connection = dbsCheckVersion
                cmdValidateDB.CommandText = sSQL
                ' ExecuteScalar returns Nothing when no row matches, and appending "" turns that
                ' into a blank. Finding either table counts as a Macola database.
                If CStr(cmdValidateDB.ExecuteScalar & "").Trim = "" Then
                    Return False           'Not Macola version
                Else
                    Return True            'A Macola database
                End If

            Else
                'If database not openable
                Return False
            End If

        Catch Err As Exception

            Return False
        Finally
            Try
                ' Runs after every Return above. A failure while closing is ignored so it cannot
                ' replace the result.
                dbsCheckVersion.Close()
            Catch error_Renamed As Exception
            End Try
        End Try

    End Function
    ''' <summary>
    ''' OK needs only a non-blank server and database. The user name is checked when OK is clicked,
    ''' not here.
    ''' </summary>
    Private Sub CheckIfOkCanBeTurnedOn()
        Dim bEnableOk As Boolean = True

        If cmbServers.Text.Trim = "" Then
            bEnableOk = False
        End If
        If cmbDataBases.Text.Trim = "" Then
            bEnableOk = False
        End If
        cmdOK.Enabled = bEnableOk

    End Sub
    Private Sub cmbServers_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmbServers.ButtonClick
        ' Index 1 is the glyph button added after the Combo button (index 0) in the designer.
        ' Reordering those buttons changes which one loads servers.
        Dim iButtonClicked As Integer = e.Button.Index
        Select Case iButtonClicked
            Case 1 'Find servers
                GetListOfServers()
        End Select
    End Sub
    Private Sub cmbServers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbServers.Click
        CheckIfOkCanBeTurnedOn()
    End Sub
    Private Sub cmbServers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbServers.SelectedIndexChanged

    End Sub

    Private Sub cmbDataBases_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDataBases.Click
        CheckIfOkCanBeTurnedOn()
    End Sub
    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
        f_bProgressionMode = False
        Me.Height = f_iSHOW_SERVER_DATABASE
        pnlFenbenexUserInfo.Visible = False
        ' Clearing the lock lets a later Cancel from the user step return with the drop-downs
        ' editable.
        f_bKeepInLockMode = False       'Turns off permanent lock
        cmbServers.Enabled = True
        cmbDataBases.Enabled = True
        txtFenbenexUser.Enabled = False
        txtFenbenexUser.Text = ""
        txtFenbenexPassword.Text = ""
        txtFenbenexPassword.Enabled = False
        cmbServers.Focus()
        Me.Refresh()
    End Sub
    Private Sub cmbDataBases_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDataBases.SelectedIndexChanged
        CheckIfOkCanBeTurnedOn()
    End Sub
    Private Sub txtFenbenexUser_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFenbenexUser.EditValueChanged
        CheckIfOkCanBeTurnedOn()
    End Sub
    Private Sub pnlFenbenexUserInfo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFenbenexUserInfo.Paint

    End Sub

    Private Sub cmbServers_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbServers.Validating
        'Entry not in drop-down list: if typed in at end by operator
        If Not cmbServers.Text.Trim = "" Then
            ' Runs each time focus leaves the server box. It reconnects and replaces the database
            ' list and selection, so a typed server name gets its own databases.
            GetListOfDataBases(cmbServers.Text)
        End If

    End Sub

End Class
