''' <summary>
''' A user control that serves as both an about box and a seat-limit warning. It shows client,
''' server and database version lines, a file-version grid, license and user grids. Callers feed it
''' data through Connection, the write-only properties and the AssignDataTable methods.
''' SetFormValues then builds the labels from whatever fields are set at that moment, so later
''' property changes do not refresh them. OverSeatCountMode and CurrentSeatLicense should be set
''' before the control loads, because Load reads them once to word the violation message. Errors
''' while binding grids are caught and ignored.
''' </summary>
Public Class ucHelpAbout

    'VARIABLE
    Private c_bOverSeatContMode As Boolean = False
    ''' <summary>
    ''' Read only by the Load handler, so a value set after loading never appears in the message.
    ''' </summary>
    Private c_iCurrentSeatLicense As Short = 0
    ''' <summary>
    ''' Starts with no columns. AddFileVersionInfo treats a zero column count as "not built yet".
    ''' </summary>
    Private c_dtFileVersion As New DataTable
    Private f_oTrxComm As New TrxCommon
    ''' <summary>
    ''' Held by reference. If Connection was never called, GetCurrentServerAndDatabase fails inside
    ''' its Try and leaves its outputs unchanged.
    ''' </summary>
    Private f_oDataConnection As ConnectionInfo

    ''' <summary>
    ''' These four default to empty, so an unset pair renders as just "  build: " in its label.
    ''' </summary>
    Private f_sServerVersion As String = ""
    Private f_sServerBuild As String = ""
    Private f_sDatabaseVersion As String = ""
    Private f_sDatabaseBuild As String = ""

    Public Function Connection(ByRef oDataConnection As ConnectionInfo) As Integer
        f_oDataConnection = oDataConnection

    End Function

    ''' <summary>
    ''' Replaces the whole table, so any rows already added are discarded.
    ''' </summary>
    Private Sub BuildFileVersionDataTable()
        c_dtFileVersion = New DataTable

        With c_dtFileVersion
            .Columns.Add("FileName")
            .Columns.Add("FileVersion")
        End With

    End Sub

    Public Function AddFileVersionInfo(ByVal sFileName As String, ByVal sVersionNo As String) As Integer
        ' The file-versions tab stays hidden until the first entry arrives.
        If tpFileVersions.PageVisible = False Then tpFileVersions.PageVisible = True
        Try
            If c_dtFileVersion.Columns.Count = 0 Then BuildFileVersionDataTable()
            Dim row As DataRow = c_dtFileVersion.NewRow
            row.Item("FileName") = sFileName.Trim
            row.Item("FileVersion") = sVersionNo.Trim
            c_dtFileVersion.Rows.Add(row)

            ' Rebinds the same table on each call, so the grid shows every row added so far.
            gcFileVersions.DataSource = c_dtFileVersion
        Catch ex As Exception

        End Try

    End Function

    Public WriteOnly Property ServerVersion As String
        Set(value As String)
            f_sServerVersion = value
        End Set
    End Property

    Public WriteOnly Property ServerBuild As String
        Set(value As String)
            f_sServerBuild = value
        End Set
    End Property

    Public WriteOnly Property DatabaseVersion As String
        Set(value As String)
            f_sDatabaseVersion = value
        End Set
    End Property

    Public WriteOnly Property DatabaseBuild As String
        Set(value As String)
            f_sDatabaseBuild = value
        End Set
    End Property

    Public WriteOnly Property CurrentSeatLicense As Short
        Set(value As Short)
            c_iCurrentSeatLicense = value
        End Set
    End Property

    Public Property OverSeatCountMode As Boolean
        Get
            Return c_bOverSeatContMode
        End Get
        Set(value As Boolean)
            c_bOverSeatContMode = value
            ' True hides the picture and meeting ID and shows the violation label. False only
            ' resets the title and does not re-show those controls.
            If c_bOverSeatContMode = True Then
                Me.Text = "Seat count check"
                lblSeatViolation.Visible = True
                PictureBox1.Visible = False
                txtMeetingID.Visible = False
            Else
                Me.Text = "About"
            End If

        End Set
    End Property

    Public Sub AssignDataTableForLicense(dtDataTable As DataTable)

        Try
            gcLicense.DataSource = dtDataTable
        Catch ex As Exception

        End Try

    End Sub

    Public Sub AssignDataTableForDeviceUsers(dtDataTable As DataTable)

        Try
            gcUsersDevice.DataSource = dtDataTable
            ' Groups by whatever the first column of the bound table is. With the group panel
            ' hidden, users cannot change the grouping.
            gvDeviceUsers.Columns(0).Group()
            gvDeviceUsers.OptionsView.ShowGroupPanel = False
            gvDeviceUsers.ExpandAllGroups()

            ' Counts distinct user names, ignoring case and surrounding spaces, by using them as
            ' Collection keys. For "Ann", " ann " and "Bob" the caption reads "(2)". A table
            ' without a "user name" column throws here, and the caption keeps its old text.
            Dim xReferenceCollection As New Collection
            For Each row As DataRow In dtDataTable.Rows
                If xReferenceCollection.Contains(row("user name").ToString.Trim.ToUpper) = False Then
                    xReferenceCollection.Add(row("user name").ToString.Trim.ToUpper, row("user name").ToString.Trim.ToUpper)
                End If
            Next

            tpDeviceUsers.Text = "Device Users" + " (" + xReferenceCollection.Count.ToString.Trim + ")"
        Catch ex As Exception

        End Try

    End Sub

    Public Sub AssignDataTableForUsers(dtDataTable As DataTable)

        Try
            ' Works the same way as AssignDataTableForDeviceUsers but targets the current-users
            ' grid and tab.
            gcUsers.DataSource = dtDataTable
            gvUsers.Columns(0).Group()
            gvUsers.OptionsView.ShowGroupPanel = False
            gvUsers.ExpandAllGroups()

            Dim xReferenceCollection As New Collection
            For Each row As DataRow In dtDataTable.Rows
                If xReferenceCollection.Contains(row("user name").ToString.Trim.ToUpper) = False Then
                    xReferenceCollection.Add(row("user name").ToString.Trim.ToUpper, row("user name").ToString.Trim.ToUpper)
                End If
            Next

            tpUsers.Text = "Current Users" + " (" + xReferenceCollection.Count.ToString.Trim + ")"
        Catch ex As Exception

        End Try

    End Sub

    Public Sub SetFormValues(ByVal sAppName As String, ByVal sApplicationPath As String)
        Dim xFileVersionInfo As System.Diagnostics.FileVersionInfo
        ' Reads the version resource of the file at the path. This call is not inside a Try, so a
        ' failure reaches the caller.
        xFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(sApplicationPath)

        ' FileBuildPart is an integer and is converted implicitly to the String parameter.
        SetFormValuesInternal(sAppName, xFileVersionInfo.FileMajorPart.ToString, xFileVersionInfo.FileMinorPart.ToString, xFileVersionInfo.FileBuildPart, xFileVersionInfo.FilePrivatePart.ToString)

        lblExecutingPath.Text = sApplicationPath
        ' Hides the caption when the path is blank, so no empty label pair is shown.
        If lblExecutingPath.Text.Trim = "" Then
            lblExecutingPathLabel.Visible = False
        End If
        txtMeetingID.Focus()

    End Sub


    ''' <summary>
    ''' Used when the caller already has the version parts. The executing-path label is left
    ''' untouched.
    ''' </summary>
    Public Sub SetFormValues(ByVal sAppName As String, ByVal sFileMajorPart As String, ByVal sFileMinorPart As String,
                             ByVal sFileBuidPart As String, ByVal sFilePrivatePart As String)

        SetFormValuesInternal(sAppName, sFileMajorPart, sFileMinorPart, sFileBuidPart, sFilePrivatePart)
        Return

    End Sub

    ''' <summary>
    ''' Both outputs are ByRef, so on failure the caller's initial values stay as they are.
    ''' </summary>
    Private Sub GetCurrentServerAndDatabase(ByRef sRtnServer As String, ByRef sRtnDatabase As String)
        Try
            sRtnServer = f_oDataConnection.ServerRealName
            sRtnDatabase = f_oDataConnection.Database
        Catch ex As Exception

        End Try

    End Sub

    Private Sub SetFormValuesInternal(ByVal sAppName As String, ByVal sFileMajorPart As String, ByVal sFileMinorPart As String,
                                      ByVal sFileBuidPart As String, ByVal sFilePrivatePart As String)
        Dim sServerConnected As String = ""
        Dim sDatabaseName As String = ""

        GetCurrentServerAndDatabase(sServerConnected, sDatabaseName)

        'Server version
        lblServerVersionText.Text = f_sServerVersion + "  build: " + f_sServerBuild
        ' For parts "4", "2", "17" and " 3 " this gives "4.2  build: 17.3". Only the private part
        ' is trimmed.
        lblClientVersionText.Text = sFileMajorPart + "." + sFileMinorPart + "  build: " + sFileBuidPart + "." + sFilePrivatePart.Trim
        lblDatabaseVersionText.Text = f_sDatabaseVersion + "  build: " + f_sDatabaseBuild

        Dim dCurrentDate As DateTime = DateTime.Today
        Dim sYear As String = dCurrentDate.Year.ToString

        lblAppName.Text = sAppName
        lblCopyright.Text = "Copyright " + Chr(169) + " 2003-" + sYear + " FenbeNex, LLC"

    End Sub

    ''' <summary>
    ''' Asks for one non-blank fsize from wsHistUpdater rows whose FDate is 'Update'. vBatch is
    ''' written only when ReturnSingleRow returns 0 and reports success. The other ByRef outputs are
    ''' never assigned. The result is -3 after an exception and otherwise the default 0.
    ''' </summary>
    Private Function GetCurrBatch(ByVal vAssortment As String, ByRef vCombine As String, ByRef vVer As String,
                                  ByRef vBatch As String, ByRef vDate As String, ByRef vInstall As String, ByRef vErrMsg As String) As Long
        Try
            Dim sSQL = ""

            sSQL = "select top 1 fsize from dbo.wsHistUpdater  "
            sSQL += "where FDate = 'Update' and ltrim(ISNULL(fsize,''))<> '' "
            Dim cmd As New SqlClient.SqlCommand(sSQL)
            Dim bRtnStatus As Boolean = False
            Dim sRtnMessage As String = ""

            Dim oRow As DataRow
            If f_oDataConnection.SqlProcessor.ReturnSingleRow(cmd, False, oRow, bRtnStatus, sRtnMessage) = 0 Then
                If bRtnStatus = True Then
                    vBatch = oRow("fsize").ToString.Trim
                End If
            End If

        Catch ex As Exception
            vErrMsg = ex.Message
            GetCurrBatch = -3
        End Try

    End Function

    Private Sub ucHelpAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If c_bOverSeatContMode Then
            ' Uses the license count that was set before loading, and only in over-seat mode.
            lblSeatViolation.Text = " You have reached your concurrent seat license limit of " + c_iCurrentSeatLicense.ToString
        End If

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Opens the join page for the typed meeting ID. The ID is escaped so spaces or slashes
        ' stay within one path segment.
        System.Diagnostics.Process.Start("iexplore", "http://www.gotomeeting.com/join/" + Uri.EscapeDataString(txtMeetingID.Text))

    End Sub

    Private Sub btSQL_OpenLink(sender As Object, e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs)

    End Sub

End Class
