Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Xml.XPath
Imports System.Web
Imports System.Web.Services.Protocols
''' <summary>
''' Form that refreshes the updater executable. Its load handler reads proxy settings, and the first
''' activation downloads each newer file into the current directory, records its timestamp, starts
''' the program and closes.
''' </summary>
Public Class frmRenew
#Region "Properties"
    Private m_sPath As String
    ''' <summary>
    ''' One-shot guard: Activated fires again whenever the form regains focus, for example after a
    ''' message box closes, so only the first activation may start the update.
    ''' </summary>
    Private m_pBol_Run As Boolean = True
    Private m_sProxyAddress, m_sProxyPort, m_sProxyUser, m_sProxyPassword As String
    Private m_bBypassLocal, m_bUserPassRequired As Boolean
    Private m_oThreadLocal As Threading.Thread
    ''' <summary>
    ''' Server and recorded timestamps are both parsed with US culture, so the comparison does not
    ''' depend on the machine's regional settings.
    ''' </summary>
    Private m_oDateFormat As IFormatProvider = New System.Globalization.CultureInfo("en-US", True)
    Private m_oCommons As cUpdaterCommons = Nothing
    Private m_sFilesXmlPath As String = String.Empty
    Private m_sFenbenexAppDataDir As String = String.Empty
    Private dsSettings As DataSet = Nothing
#End Region
#Region "Init"
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        m_oCommons = New cUpdaterCommons
        ' Per-user application data folder holding Updater.xml (proxy settings) and Files.xml
        ' (timestamps of installed files).
        m_sFenbenexAppDataDir = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fenbenex\Updater\"
        m_sFilesXmlPath = m_sFenbenexAppDataDir & "Files.xml"
        dsSettings = New DataSet("UpdaterSettings")
    End Sub
#End Region

    ''' <summary>
    ''' Copies proxy settings from the first MainSettings row into the fields UpdaterRenew uses.
    ''' Returns True only when Updater.xml exists and was read. A missing file, a missing table or
    ''' an empty table returns False, and the last two also show a message.
    ''' </summary>
    Public Function GetProxy() As Boolean
        Dim bReturn As Boolean = Nothing
        Dim bFirst As Boolean = False
        Try
            If IO.File.Exists(m_sFenbenexAppDataDir & "\Updater.xml") Then
                Dim oReaderSettings As New XmlReaderSettings
                ' The reader neither processes a DTD nor resolves external resources while loading
                ' the settings file.
                oReaderSettings.DtdProcessing = DtdProcessing.Ignore
                oReaderSettings.XmlResolver = Nothing
                Using oReader As XmlReader = XmlReader.Create(m_sFenbenexAppDataDir & "\Updater.xml", oReaderSettings)
                    dsSettings.ReadXml(oReader)
                End Using
                ' Each optional column that is absent falls back to an empty string or False, so
                ' older settings files still load.
                If IsNothing(dsSettings.Tables("MainSettings").Columns("ProxyAddress")) Then
                    m_sProxyAddress = String.Empty
                Else
                    m_sProxyAddress = dsSettings.Tables("MainSettings").Rows.Item(0)("ProxyAddress").ToString
                End If
                If IsNothing(dsSettings.Tables("MainSettings").Columns("ProxyPort")) Then
                    m_sProxyPort = String.Empty
                Else
                    m_sProxyPort = dsSettings.Tables("MainSettings").Rows.Item(0)("ProxyPort").ToString
                End If
                If IsNothing(dsSettings.Tables("MainSettings").Columns("ProxyPassword")) Then
                    m_sProxyPassword = String.Empty
                Else
                    m_sProxyPassword = dsSettings.Tables("MainSettings").Rows.Item(0)("ProxyPassword").ToString
                End If
                If IsNothing(dsSettings.Tables("MainSettings").Columns("ProxyUser")) Then
                    m_sProxyUser = String.Empty
                Else
                    m_sProxyUser = dsSettings.Tables("MainSettings").Rows.Item(0)("ProxyUser").ToString
                End If
                If IsNothing(dsSettings.Tables("MainSettings").Columns("ProxyByPassLocal")) Then
                    m_bBypassLocal = False
                Else
                    m_bBypassLocal = CType(dsSettings.Tables("MainSettings").Rows.Item(0)("ProxyByPassLocal"), Boolean)
                End If
                If IsNothing(dsSettings.Tables("MainSettings").Columns("ProxyUserPassRequired")) Then
                    m_bUserPassRequired = False
                Else
                    m_bUserPassRequired = CType(dsSettings.Tables("MainSettings").Rows.Item(0)("ProxyUserPassRequired"), Boolean)
                End If
                bReturn = True
            End If
        Catch Ex As Exception
            MsgBox(System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ex.Message, MsgBoxStyle.Critical, "Fenbenex Updater Renew")
        Finally
            GetProxy = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Runs synchronously on the UI thread, so each label change is followed by Refresh calls to
    ''' repaint while the message loop is blocked.
    ''' </summary>
    Public Function UpdaterRenew() As Boolean
        Dim bReturn As Boolean = False
        Dim oWSPU As com.fenbenex.updater.ProductUpdater = Nothing
        Dim dr As DataRow
        Dim oTempDs As DataSet
        Dim FilesDr As DataRow
        Dim dtDate As Date
        Dim arbytContents() As Byte
        Dim intres As Integer
        Dim strSaveFile As String
        Dim strRecordedDateTime As String = String.Empty
        Dim intpid As Integer
        ' Downloads go to the current working directory as it is when the update starts, and the
        ' program is restarted from the same place.
        Dim RenewReturn As String = System.Environment.CurrentDirectory
        Dim ProductUpdaterReturned As DataSet = Nothing
        Dim filename As String = ""
        Dim FilesArray(0) As String
        Dim FilesCounter As Integer = Nothing
        Try
            lblUpdate.Text = "Checking Updater..."
            lblUpdate.Refresh()
            Me.Refresh()
            oWSPU = New com.fenbenex.updater.ProductUpdater
            oWSPU.Url = My.Settings.RalvaRixRenew_com_fenbenex_updater_ProductUpdater
            oTempDs = New DataSet

            Dim sProxyAddress As String
            ' With an address of "host" and a port of "8080" the proxy becomes "host:8080". With
            ' no port only the address is used, and with no address no proxy is set. Credentials
            ' are attached only when the settings require them.
            If m_sProxyAddress <> "" Then
                If m_sProxyPort = "" Then
                    sProxyAddress = m_sProxyAddress
                Else
                    sProxyAddress = m_sProxyAddress & ":" & m_sProxyPort
                End If
                Dim oProxy As Net.WebProxy = New Net.WebProxy(sProxyAddress, m_bBypassLocal)
                If m_bUserPassRequired Then
                    Dim oNetworkCredential As Net.NetworkCredential = New Net.NetworkCredential(m_sProxyUser, m_sProxyPassword)
                    oProxy.Credentials = oNetworkCredential
                End If
                oWSPU.Proxy = oProxy
            End If

            ProductUpdaterReturned = oWSPU.CheckUpdater()
            Dim ProductUpdaterReturnedCounting As Integer = 0
            Dim ProductUpdaterReturnedCount As Integer = ProductUpdaterReturned.Tables(0).Rows.Count
            oTempDs.Tables.Add("CreateFiles")
            oTempDs.Tables(0).Columns.Add("item")
            oTempDs.Tables(0).Columns.Add("attachmentdatetime")
            Dim FilesSystemDateTime As Integer = 0
            Dim filenamefound As String = ""
            ' First pass: builds CreateFiles, the list of server rows that need downloading.
            For Each dr In ProductUpdaterReturned.Tables(0).Rows

                'Obtaining datetime from the local Files.xml
                strRecordedDateTime = m_oCommons.FilesXmlFindValue(m_sFilesXmlPath, "RalvaRix.exe", "AttachmentDateTime")
                ' An empty recorded value leaves dtDate unchanged, and an unparsable one sets it
                ' to the sentinel, which queues every row.
                If strRecordedDateTime <> "" Then
                    Try
                        dtDate = Convert.ToDateTime(strRecordedDateTime, m_oDateFormat)
                    Catch ex As Exception
                        dtDate = CType("#12:00:00 AM#", Date)
                    End Try
                End If

                Try
                    If dtDate <> CType("#12:00:00 AM#", Date) Then
                        ' A row is skipped only when both timestamps agree to the second and its
                        ' file is already present. A one-second difference gives 1, so the row is
                        ' queued.
                        If DateDiff(DateInterval.Second, Convert.ToDateTime(dr("attachmentdatetime"), m_oDateFormat), dtDate) = 0 And IO.File.Exists(RenewReturn & "\" & dr("attachmentfilename").ToString) Then
                            ProductUpdaterReturnedCount -= 1
                        Else
                            FilesDr = oTempDs.Tables(0).NewRow
                            ' The file name is stored trimmed, and an empty timestamp is kept as
                            ' an empty string.
                            FilesDr("item") = IIf(Trim(dr("attachmentfilename").ToString) = "", "", Trim(dr("attachmentfilename")))
                            FilesDr("attachmentdatetime") = IIf(dr("attachmentdatetime").ToString = "", "", dr("attachmentdatetime"))
                            oTempDs.Tables(0).Rows.Add(FilesDr)
                        End If
                    Else
                        FilesDr = oTempDs.Tables(0).NewRow
                        FilesDr("item") = IIf(Trim(dr("attachmentfilename").ToString) = "", "", Trim(dr("attachmentfilename")))
                        FilesDr("attachmentdatetime") = IIf(dr("attachmentdatetime").ToString = "", "", dr("attachmentdatetime"))
                        oTempDs.Tables(0).Rows.Add(FilesDr)
                    End If

                    ProductUpdaterReturnedCounting = ProductUpdaterReturnedCounting + 1
                Catch exUpdaterRenew As Exception
                    ' Any failure while comparing a row, such as an unparsable server date, aborts
                    ' the whole renewal before anything is downloaded.
                    MsgBox("Error in UpdaterRenew " & exUpdaterRenew.Message)
                    Me.Close()
                    Exit Function
                End Try
            Next

            ProductUpdaterReturnedCounting = 0
            ' Second pass: a queued name that would resolve outside the target folder, such as one
            ' starting with "..\", is skipped rather than written.
            For Each dr In oTempDs.Tables(0).Rows
                If dr.RowState <> DataRowState.Deleted AndAlso IsPathInsideFolder(RenewReturn, dr("item").ToString) Then

                    lblUpdate.Text = "Updating..."
                    lblUpdate.Refresh()
                    Me.Refresh()
                    If IO.Directory.Exists(RenewReturn) Then
                    Else
                        IO.Directory.CreateDirectory(RenewReturn)
                    End If

                    ' The same parameterless GetUpdater call is made for each queued row, and its
                    ' bytes are written under that row's file name.
                    arbytContents = oWSPU.GetUpdater()
                    m_oCommons.CreateFile(RenewReturn & "\" & dr("item"), arbytContents)

                    Try
                        ' Recording the server timestamp lets the next run skip this file. A
                        ' failure here is reported, but the loop carries on with the remaining
                        ' files.
                        bReturn = m_oCommons.StoreValueToFilesXml(m_sFilesXmlPath, dr("item").ToString, dr("attachmentdatetime").ToString)
                    Catch exUpdaterRenewFileSystem As Exception
                        MsgBox("Error in UpdaterRenew while working with the FileSystem (XML)." & vbNewLine & exUpdaterRenewFileSystem.Message, MsgBoxStyle.Critical)
                    End Try

                End If
            Next
            MsgBox("FenbeNex Product Updater is now up to date.", MsgBoxStyle.Information, "Product Updater Renewal")
            ' Path.Combine: under Mono a "\" in the started path makes the program look for its DLLs in the wrong folder.
            Shell(IO.Path.Combine(RenewReturn, "ralvaRix.exe"), AppWinStyle.NormalFocus)
            Me.Close()

        Catch ex As Exception
            ' Any failure outside the per-row checks, including the web service call, ends the
            ' renewal and closes the form without starting the program.
            MsgBox("Error while trying to update the Product Updater. Please close all instances left in memory and try again." & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Product Updater Renewal")
            Me.Close()
        End Try
    End Function

    Private Function IsPathInsideFolder(ByVal sFolder As String, ByVal sName As String) As Boolean
        ' The folder is normalised to end in exactly one separator, so a folder "C:\App" does not
        ' match a sibling such as "C:\AppOld\x".
        Dim sBase As String = IO.Path.GetFullPath(sFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        ' GetFullPath collapses ".." segments. With folder "C:\App", the name "sub\a.dll" gives
        ' "C:\App\sub\a.dll" (True), while "..\x.exe" gives "C:\x.exe" (False).
        Dim sFull As String = IO.Path.GetFullPath(sBase & sName)
        ' The prefix test ignores case, as Windows paths do.
        Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub frmRenew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Proxy settings must be loaded before Activated calls UpdaterRenew, which reads the
            ' proxy fields. Errors here are swallowed so the form still opens.
            GetProxy()
            ' Showing and painting the form first keeps it visible while the blocking update runs
            ' from Activated.
            Me.Show()
            Me.Refresh()
            Me.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmRenew_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Refresh()
        Me.Focus()
        If m_pBol_Run = True Then
            ' The flag is cleared before the update starts, because message boxes inside
            ' UpdaterRenew re-activate the form while it is still running.
            m_pBol_Run = False
            UpdaterRenew()
        End If
    End Sub
End Class
