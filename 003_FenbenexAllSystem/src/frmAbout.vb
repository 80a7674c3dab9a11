''' <summary>
''' Shows an About dialog that can also serve as a license-limit notice, filled in by the caller
''' before it is displayed. The caller constructs it, which creates an empty file-version table. It
''' then sets the connection, the write-only version and build properties, and the seat and mode
''' values. It pushes license, user and file-version rows into the grids and finally calls
''' SetFormValues, which reads the stored fields at that moment to fill the labels. On Load the skin
''' is applied and the violation message is built from the mode and seat count, so those values must
''' be set before the form is shown.
''' </summary>
Public Class frmAbout

#Region "Local variables "
    ''' <summary>
    ''' Defaults to SeatLimit, so Load writes the seat-limit message unless OverSeatCountMode is
    ''' set; the label is only made visible through that property's setter.
    ''' </summary>
    Dim c_eOverSeatContMode As TrxEnums.LicenseTypeEnum = TrxEnums.LicenseTypeEnum.SeatLimit
    ''' <summary>
    ''' Read only in Load, so a caller that never sets CurrentSeatLicense gets a message ending in
    ''' 0.
    ''' </summary>
    Dim c_iCurrentSeatLicense As Short = 0
    ''' <summary>
    ''' Backing table for the file-version grid; AddFileVersionInfo appends to it one row at a time.
    ''' </summary>
    Private c_dtFileVersion As New DataTable
    Private f_sSkinName As String = ""
    Dim f_oTrxComm As New TrxCommon
    ''' <summary>
    ''' Set only through Connection; while it is Nothing, the server and database lookup throws
    ''' internally and the captions stay empty.
    ''' </summary>
    Dim f_oDataConnection As ConnectionInfo
    ''' <summary>
    ''' These four values are copied into labels only when SetFormValuesInternal runs, so setting
    ''' them after SetFormValues does not change the display.
    ''' </summary>
    Dim f_sServerVersion As String = ""
    Dim f_sServerBuild As String = ""
    Dim f_sDatabaseVersion As String = ""
    Dim f_sDatabaseBuild As String = ""
#End Region

    ''' <summary>
    ''' Building the table here lets AddFileVersionInfo be called before the form is loaded or
    ''' shown.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BuildFileVersionDataTable()


    End Sub
    ''' <summary>
    ''' Keeps the reference for GetCurrentServerAndDatabase and GetCurrBatch; it must be called
    ''' before SetFormValues for the server and database captions to be filled.
    ''' </summary>
    Public Function Connection(ByRef oDataConnection As ConnectionInfo) As Integer
        Me.f_oDataConnection = oDataConnection

    End Function

    ''' <summary>
    ''' Applies the skin name from TrxCommon to this form and to the DefaultLookAndFeel component;
    ''' UseDefaultLookAndFeel is turned off so the form's own skin setting takes effect.
    ''' </summary>
    Private Function SetColorStyle() As String
        Dim sSkinName As String = f_oTrxComm.ReturnApplicationSkinStyle

        f_sSkinName = sSkinName
        Me.LookAndFeel.SkinName = f_sSkinName
        Me.LookAndFeel.UseDefaultLookAndFeel = False

        DefaultLookAndFeel1.LookAndFeel.SkinName = f_sSkinName

        Return sSkinName
    End Function

    Private Sub BuildFileVersionDataTable()

        c_dtFileVersion = New DataTable
        With c_dtFileVersion
            .Columns.Add("FileName")
            .Columns.Add("FileVersion")
        End With

    End Sub

    ''' <summary>
    ''' Trims both values, appends a row and rebinds the grid, so (" a.dll ", "1.2 ") becomes the
    ''' row "a.dll" / "1.2". A Nothing argument throws inside the Try and no row is added. The
    ''' returned value is always 0.
    ''' </summary>
    Public Function AddFileVersionInfo(ByVal sFileName As String, ByVal sVersionNo As String) As Integer

        Dim iRtn As Integer
        ' The file-version tab stays hidden until the first row is added.
        If tpFileVersions.PageVisible = False Then tpFileVersions.PageVisible = True

        Try

            Dim drNewRow As DataRow

            drNewRow = Me.c_dtFileVersion.NewRow
            drNewRow("FileName") = sFileName.Trim
            drNewRow("FileVersion") = sVersionNo.Trim

            c_dtFileVersion.Rows.Add(drNewRow)

            Me.gcFileVersions.DataSource = c_dtFileVersion

        Catch oEx As Exception
        End Try

        Return iRtn
    End Function

    Public WriteOnly Property ServerVersion() As String
        Set(ByVal value As String)
            f_sServerVersion = value
        End Set
    End Property
    Public WriteOnly Property ServerBuild() As String
        Set(ByVal value As String)
            f_sServerBuild = value
        End Set
    End Property
    Public WriteOnly Property DatabaseVersion() As String
        Set(ByVal value As String)
            f_sDatabaseVersion = value
        End Set
    End Property

    Public WriteOnly Property DatabaseBuild() As String
        Set(ByVal value As String)
            f_sDatabaseBuild = value
        End Set
    End Property

    ''' <summary>
    ''' Only the number shown in the violation message; the mode text comes from OverSeatCountMode.
    ''' </summary>
    Public WriteOnly Property CurrentSeatLicense() As Short
        Set(ByVal Value As Short)
            c_iCurrentSeatLicense = Value
        End Set
    End Property

    ''' <summary>
    ''' For NamedUser, SeatLimit and ConcurrentUser the setter changes the caption, shows the
    ''' violation label and hides the picture and meeting-ID box. Any other value only sets the
    ''' caption and leaves the controls as they were. For example, SeatLimit gives the caption
    ''' "Failed Seat Count Check".
    ''' </summary>
    Public Property OverSeatCountMode() As TrxEnums.LicenseTypeEnum
        Get
            Return c_eOverSeatContMode
        End Get
        Set(ByVal NewVal As TrxEnums.LicenseTypeEnum)
            c_eOverSeatContMode = NewVal
            Select Case c_eOverSeatContMode
                Case TrxEnums.LicenseTypeEnum.NamedUser
                    Me.Text = "Failed Named User Check"
                    Me.lblSeatViolation.Visible = True
                    Me.PictureBox1.Visible = False
                    Me.txtMeetingID.Visible = False
                Case TrxEnums.LicenseTypeEnum.SeatLimit
                    Me.Text = "Failed Seat Count Check"
                    Me.lblSeatViolation.Visible = True
                    Me.PictureBox1.Visible = False
                    Me.txtMeetingID.Visible = False
                Case TrxEnums.LicenseTypeEnum.ConcurrentUser
                    Me.Text = "Failed Concurrent User Check"
                    Me.lblSeatViolation.Visible = True
                    Me.PictureBox1.Visible = False
                    Me.txtMeetingID.Visible = False
                Case Else
                    Me.Text = "About - Failed unknown count check"
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Binds the table as given, with no grouping or counting, unlike the two user methods below.
    ''' </summary>
    Public Sub AssignDataTableForLicense(ByVal dtDataTable As DataTable)
        Try
            Me.gcLicense.DataSource = dtDataTable
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Groups the grid by its first column and expands every group. It then counts distinct "user
    ''' name" values, ignoring case and surrounding spaces, by using each value as its own
    ''' Collection key. For example, rows "bob", " BOB" and "Ann" give "Device Users (2)". A table
    ''' without a "user name" column throws after binding, and the tab caption keeps its old text.
    ''' </summary>
    Public Sub AssignDataTableForDeviceUsers(ByVal dtDataTable As DataTable)
        Try

            Me.gcUsersDevice.DataSource = dtDataTable
            Me.gvDeviceUsers.Columns.Item(0).Group()
            Me.gvDeviceUsers.OptionsView.ShowGroupPanel = False
            Me.gvDeviceUsers.ExpandAllGroups()

            Dim drRow As DataRow
            Dim oUserNameCol = New Collection
            For Each drRow In dtDataTable.Rows
                If oUserNameCol.Contains(drRow("user name").ToString.Trim.ToUpper) = False Then
                    oUserNameCol.Add((drRow("user name").ToString.Trim.ToUpper), _
                                     drRow("user name").ToString.Trim.ToUpper)
                End If
            Next
            Me.tpDeviceUsers.Text = "Device Users (" & oUserNameCol.Count.ToString.Trim & ")"

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same binding and distinct-name count as the device-users method, applied to the
    ''' current-users grid and tab.
    ''' </summary>
    Public Sub AssignDataTableForUsers(ByVal dtDataTable As DataTable)
        Try

            Me.gcUsers.DataSource = dtDataTable
            Me.gvUsers.Columns.Item(0).Group()
            Me.gvUsers.OptionsView.ShowGroupPanel = False
            Me.gvUsers.ExpandAllGroups()

            Dim drRow As DataRow
            Dim oUserNameCol = New Collection
            For Each drRow In dtDataTable.Rows
                If oUserNameCol.Contains(drRow("user name").ToString.Trim.ToUpper) = False Then
                    oUserNameCol.Add((drRow("user name").ToString.Trim.ToUpper), _
                                     drRow("user name").ToString.Trim.ToUpper)
                End If
            Next
            Me.tpUsers.Text = "Current Users (" & oUserNameCol.Count.ToString.Trim & ")"

        Catch ex As Exception

        End Try
    End Sub

    Public Sub SetFormValues(ByVal sAppName As String, _
                                    ByVal sApplicationPath As String)

        Dim oVersInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(sApplicationPath)
        SetFormValuesInternal(sAppName, oVersInfo.FileMajorPart.ToString, oVersInfo.FileMinorPart.ToString, oVersInfo.FilePrivatePart.ToString)

        lblExecutingPath.Text = sApplicationPath
    End Sub
    ''' <summary>
    ''' Takes caller-supplied parts as strings unchanged and leaves the executing-path label
    ''' untouched, so Activated hides its caption label.
    ''' </summary>
    Public Sub SetFormValues(ByVal sAppName As String, _
                             ByVal sFileMajorPart As String, _
                             ByVal sFileMinorPart As String, _
                             ByVal sFileBuidPart As String)

        SetFormValuesInternal(sAppName, sFileMajorPart, sFileMinorPart, sFileBuidPart)
    End Sub

    ''' <summary>
    ''' Writes into the caller's variables only if both reads succeed in order; on an exception they
    ''' keep whatever the caller passed, which is empty strings from SetFormValuesInternal.
    ''' </summary>
    Private Sub GetCurrentServerAndDatabase(ByRef sRtnServer As String, _
                                        ByRef sRtnDatabase As String)
        Try

            sRtnServer = f_oDataConnection.ServerRealName
            sRtnDatabase = f_oDataConnection.Database

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds each label as version plus two spaces and "build:", for example server "5.1" with
    ''' build "22" shows "5.1  build: 22"; unset fields give just "  build: ".
    ''' </summary>
    Private Sub SetFormValuesInternal(ByVal sAppName As String, _
                                        ByVal sFileMajorPart As String, _
                                        ByVal sFileMinorPart As String, _
                                        ByVal sFileBuidPart As String)
        Dim sServerName As String = ""
        Dim sDatabaseName As String = ""

        GetCurrentServerAndDatabase(sServerName, sDatabaseName)

        bsiServerName.Caption = sServerName
        bsiDatabase.Caption = sDatabaseName
        Me.lblServerVersionText.Text = f_sServerVersion & "  build: " & f_sServerBuild
        Me.lblClientVersionText.Text = sFileMajorPart & "." & sFileMinorPart & "  build: " & sFileBuidPart
        Me.lblDatabaseVersionText.Text = f_sDatabaseVersion & "  build: " & f_sDatabaseBuild
        Me.lblAppName.Text = sAppName
        Me.lblCopyright.Text = "Copyright " & Chr(169) & " 2003-2013 FenbeNex, LLC"
    End Sub

    ''' <summary>
    ''' Fetches one non-blank fsize from dbo.wsHistUpdater rows whose FDate is 'Update'. vBatch is
    ''' set only when ReturnSingleRow returns 0 and reports a row found. Any exception puts its
    ''' message in vErrMsg and returns -3.
    ''' </summary>
    Private Function GetCurrBatch(vAssortment As String, ByRef vCombine As String, ByRef vVer As String, ByRef vBatch As String, _
                                  ByRef vDate As String, ByRef vInstall As String, ByRef vErrMsg As String) As Long
        Try

            Dim sSQL As String
            Dim oCommand As SqlClient.SqlCommand
            Dim oDataRow As DataRow
            sSQL = ""
            sSQL = "select top 1 fsize from dbo.wsHistUpdater  "
            sSQL &= "where FDate = 'Update' and ltrim(ISNULL(fsize,''))<> '' "
            oCommand = New SqlClient.SqlCommand(sSQL)

            Dim bFound As Boolean = False
            Dim sMsg As String = ""
            If f_oDataConnection.SqlProcessor.ReturnSingleRow(oCommand, False, oDataRow, bFound, sMsg) = 0 Then
                If bFound Then
                    vBatch = oDataRow("fsize").ToString.Trim
                End If
            End If

        Catch ex As Exception
            vErrMsg = ex.Message
            Return -3
        End Try
    End Function

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Me.Close()
    End Sub

    Private Sub HyperLinkEdit2_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles HyperLinkEdit2.OpenLink

    End Sub

    Private Sub HyperLinkEdit3_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs)

    End Sub

    Private Sub HyperLinkEdit1_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles HyperLinkEdit1.OpenLink

    End Sub

    ''' <summary>
    ''' Runs on every activation; it hides the path caption when no path was set and puts focus in
    ''' the meeting-ID box.
    ''' </summary>
    Private Sub frmAbout_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Me.lblExecutingPath.Text.Trim = "" Then
            Me.lblExecutingPathLabel.Visible = False
        End If
        Me.txtMeetingID.Focus()
    End Sub

    ''' <summary>
    ''' The skin is applied before the message is chosen; modes outside the three cases leave the
    ''' label's designed text.
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call SetColorStyle()

        Select Case c_eOverSeatContMode

            Case TrxEnums.LicenseTypeEnum.NamedUser
                lblSeatViolation.Text = " You have reached your Named User license limit of " & c_iCurrentSeatLicense.ToString
            Case TrxEnums.LicenseTypeEnum.SeatLimit
                lblSeatViolation.Text = " You have reached your Seat Limit of " & c_iCurrentSeatLicense.ToString
            Case TrxEnums.LicenseTypeEnum.ConcurrentUser
                lblSeatViolation.Text = " You have reached your Concurrent User license limit of " & c_iCurrentSeatLicense.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Escapes the typed meeting ID before appending it to the join address, so spaces or slashes
    ''' cannot change the URL path, and opens it in iexplore.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start("iexplore", "http://www.gotomeeting.com/join/" & Uri.EscapeDataString(Me.txtMeetingID.Text))
    End Sub


    Private Sub btSQL_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs)

    End Sub

    ''' <summary>
    ''' Escape in the meeting-ID box closes the dialog.
    ''' </summary>
    Private Sub txtMeetingID_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub


    Private Sub txtMeetingID_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub gvLicense_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvLicense.CustomDrawCell
    End Sub

    Private Sub HyperLinkEdit3_OpenLink_1(sender As Object, e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles HyperLinkEdit3.OpenLink

    End Sub

    Private Sub tpBuildInfo_Paint(sender As Object, e As PaintEventArgs) Handles tpBuildInfo.Paint

    End Sub
End Class
