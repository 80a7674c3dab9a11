Imports System.Globalization
Imports System.Windows.Forms
Imports ralvaRix

''' <summary>The main window of the Product Updater, started as Start.Main starts it.</summary>
Public Class MainWindowTests

    ''' <summary>bin, where the test assembly and the program's files are.</summary>
    Friend Shared ReadOnly sBin As String = IO.Path.GetDirectoryName(GetType(MainWindowTests).Assembly.Location)

    ''' <summary>
    ''' Records the updater files in Files.xml with the dates the update service reports, so that the start finds
    ''' no newer updater; the program runs from bin, where the files are.
    ''' </summary>
    Friend Shared Sub RecordServedUpdater()
        Environment.CurrentDirectory = sBin
        Dim sFilesXml As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fenbenex\Updater\Files.xml"
        If Not IO.File.Exists(IO.Path.GetDirectoryName(sFilesXml) & "\Updater.xml") Then
            ' A first start writes the settings and an empty Files.xml; its update offer is declined.
            Using oDialogs As New Dialogs(Function(f, s) DialogResult.No)
                Dim bFirst As Boolean = False
                DLLRegister.dsSettings = New DataSet("UpdaterSettings")
                Call New frmMain(bFirst).Dispose()
            End Using
        End If
        ' Each start reads the settings into the program's one settings DataSet, as a new process would.
        DLLRegister.dsSettings = New DataSet("UpdaterSettings")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFilesXml))
        Dim oCommons As New cUpdaterCommons
        For Each oRow As DataRow In New com.fenbenex.updater.ProductUpdater().CheckSAPHANAUpdater().Tables(0).Rows
            oCommons.StoreValueToFilesXml(sFilesXml, oRow("attachmentfilename").ToString, CDate(oRow("attachmentdatetime")).ToString(New CultureInfo("en-US")))
        Next
    End Sub

    ''' <summary>Types the HANA stand-in's login into File > Connect, as a user does before pressing OK.</summary>
    Friend Shared Sub TypeStandInLogin(oConnect As frmSQLConnect, Optional sPassword As String = "Manager1")
        oConnect.txtHANAHostName.Text = "localhost"
        oConnect.txtPort.Text = "30015"
        oConnect.txtTenantName.Text = ""
        oConnect.txtHANAUser.Text = "SYSTEM"
        oConnect.txtHANAPassword.Text = sPassword
    End Sub

    Private Shared Function MenuCaptions(oControl As Control) As IEnumerable(Of String)
        Dim lCaptions As New List(Of String)
        For Each oChild As Control In oControl.Controls
            If TypeOf oChild Is MenuStrip Then
                lCaptions.AddRange(CType(oChild, MenuStrip).Items.Cast(Of ToolStripItem).Select(Function(i) i.Text.Replace("&", "")))
            End If
            lCaptions.AddRange(MenuCaptions(oChild))
        Next
        Return lCaptions
    End Function

    <Fact>
    Public Sub MainWindowShowsItsMenusBoxesAndGrid()
        RecordServedUpdater()
        Using oDialogs As New Dialogs()
            Dim bReRegisterDLLs As Boolean = False
            Dim oForm As New frmMain(bReRegisterDLLs)
            Assert.False(bReRegisterDLLs, oDialogs.SeenText())
            oForm.Show()
            Application.DoEvents()
            Assert.Equal({"File", "Update", "View", "Tools", "Help"}, MenuCaptions(oForm).Take(5).ToArray())
            Assert.True(oForm.txtCompany.Visible AndAlso oForm.txtContract.Visible AndAlso oForm.txtRelease.Visible)
            Assert.True(oForm.gcFiles.Visible)
            Assert.False(oForm.menuUpdate.Enabled)
            oForm.Close()
            Assert.Empty(oDialogs.Seen)
        End Using
    End Sub

End Class
