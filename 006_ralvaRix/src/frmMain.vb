Imports DevExpress.XtraEditors
Imports SAPbobsCOM
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports System.Threading

Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Win32

Imports wsdProcUpdates.FenbenexAccessSoap
Imports wsdProcUpdates.WSProductUpdate

Imports Fenbenex.Encryption
Imports Fenbenex.DataLayer
Imports Fenbenex.Common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when called from the finalizer, and other managed objects must not be
        ' touched then. components stays Nothing when the designer added no components that need
        ' disposal.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether disposing is True or False, so the form's window handle is
        ' released in both paths.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Start.Main shows the form only when bReRegisterDLLs comes back False. It comes back True when
    ''' the program has to end instead: the service has a newer updater and RalvaRixRenew was
    ''' started to install it, or missing required files were restored and the updater has to be
    ''' started again. When the service cannot be reached or has no newer updater, the start goes on.
    ''' </summary>
    Public Sub New(ByRef bReRegisterDLLs As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        dsFilesToUpdate = New DataSet
        dsCreateFiles = New DataSet
        dsRuntimes = New DataSet
        dsShortcuts = New DataSet
        dsCleanup = New DataSet
        dsRegisterDLL = New DataSet
        dsFonts = New DataSet
        dsSQL = New DataSet
        dsEXE = New DataSet
        dsProjects = New DataSet
        dsSAPTableImport = New DataSet
        dsTerms = New DataSet
        dsViewFields = New DataSet
        dsSAPUDFImport = New DataSet
        dsImageImport = New DataSet
        m_oUpdaterCommons = New cUpdaterCommons
        pObj_Project = New ClsProject

        ' The settings and the list of installed files live in %APPDATA%\Fenbenex\Updater, where
        ' RalvaRixRenew reads them too. A first start writes an empty settings row.
        g_sAppDataDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Fenbenex\Updater"
        g_sAppDataXML = g_sAppDataDir & "\Updater.xml"
        g_sFileDataXML = g_sAppDataDir & "\Files.xml"
        InitializeMainSettings()
        If IO.File.Exists(g_sAppDataXML) Then
            dsSettings.ReadXml(g_sAppDataXML)
        Else
            MoveRegistry()
        End If
        ' The contract, company and release saved by the last file check.
        With dsSettings.Tables("MainSettings").Rows(0)
            txtContract.Text = .Item("contract").ToString
            txtCompany.Text = .Item("company").ToString
            txtRelease.Text = .Item("release").ToString
            ' The Tools toggles as saved; each one's CheckedChanged sets the flag that the updates read.
            MnuNoPrompt.Checked = .Item("DeskTopNoPrompt").ToString = "True"
            chkNoAcceleration.Checked = .Item("NoAcceleration").ToString = "True"
            chkValidateGAC.Checked = .Item("UpdValidateGac").ToString = "True"
        End With
        GetProxy()

        Start.Proxy = New com.fenbenex.updater.ProductUpdater
        Start.ApplyProxySettings()

        ' Self-update: RalvaRixRenew is brought up to date, then started to replace this program.
        If CheckUpdater() Then
            CheckUpdaterRenew()
            Process.Start(IO.Path.Combine(Environment.CurrentDirectory, "RalvaRixRenew.exe"))
            bReRegisterDLLs = True
            Exit Sub
        End If
        If SelfHealForMissingPURequiredFiles("") = 1 Then
            bReRegisterDLLs = True
            Exit Sub
        End If

        CompareDrives()
        GetUpdatingImage()
    End Sub

    Private Sub mnuConnect_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuConnect.ItemClick
        connectDB()
    End Sub

    Friend WithEvents PopupMenu2 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents PopupMenu3 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarSubItem3 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents btPostUpgrade As DevExpress.XtraBars.BarButtonItem

#Region " Class Level Declarations "

    Private m_oUpdaterCommons As cUpdaterCommons


    ''' <summary>
    ''' While this is Nothing, formatting and parsing calls that take a provider fall back to the
    ''' current thread culture. Dates then follow the machine's regional settings.
    ''' </summary>
    Private DateFormat As IFormatProvider

    Private bTaxUpdate As Boolean

    'used to track whether or not the batch is being run from a CD
    Private pBol_FromCD As Boolean 'tells whther updates coming from CD or not
    Private pBol_CompanyDB As Boolean 'tells whther updates are Being applied to Company DB
    Private pBol_UsersDB As Boolean 'tells whther updates are Being applied to Users DB
    Private pBol_Force As Boolean
    Private pBol_AddApptoMaclocks As Boolean 'tells whether to install macros to users db or not
    Private pInt_CreateCD As Integer 'Type of CD's to make 1 Or 2 Or 3
    'used to track which drive to get updates from or write updates to
    Private pStr_CDDrive As String 'drive letter containing the CD Drive
    Private pStr_CDOUT As String 'Output Path to create the CD's
    Private pStr_Drive As String 'Drive letter where all updated projects/files will be copied to

    Private pBol_ValidateGac As Boolean 'Update Gac with latest dll's
    Private pBol_DeskTopNoPrompt As Boolean 'Don't show popups and make choices for the user

    'objects to hold references to file information
    Private pObj_Project As ClsProject 'project being worked on

    ''' <summary>
    ''' Declared As Object, so any value assigned is boxed, and tests against it are resolved at run
    ''' time rather than compile time.
    ''' </summary>
    Private pBol_SqlFirst As Object 'Don't Run SQL Files on first pass/ run them at the end of processing
    'datasets used for processing
    Dim dsFilesToUpdate As DataSet 'Array of files that require updating
    Dim dsCreateFiles As DataSet 'Array of files that will require creating
    Dim dsRuntimes As DataSet 'list of runtimes
    Dim dsShortcuts As DataSet
    Dim dsCleanup As DataSet

    Dim bRegisterDLLS As Boolean

    Dim dsRegisterDLL As DataSet
    Dim dsFonts As DataSet
    Dim dsSQL As DataSet 'array of SQL files that and are to be run during processing
    Dim dsEXE As DataSet 'array of Files to be run after processing is completed and before application launching.
    Dim dsProjects As DataSet 'array of projects and descriptions
    Dim dsSAPTableImport As DataSet

    Dim dsTerms As DataSet

    Dim dsViewFields As DataSet
    Dim dsSAPUDFImport As DataSet
    Dim dsImageImport As DataSet
    Dim bInstallFonts As Boolean
    Dim bInstallEXE As Boolean

    Dim frmStatusWait As frmStatusWait

    'processing
    Private m_dsAttachments As DataSet

    'batch processing
    Private pBol_BatchSet As Boolean 'tells if the batch is set or not
    Dim bForce As Boolean
    Dim iCDType As Integer
    ''' <summary>
    ''' A Bitmap built from a stream needs that stream kept open for as long as the bitmap is used.
    ''' Closing imgStream while bmp is still drawn can make GDI+ throw.
    ''' </summary>
    Dim bmp As Bitmap
    Dim imgStream As IO.Stream
    Dim bSQL As Boolean

    Dim m_aCompany() As String
    ''' <summary>
    ''' In VB.NET both names take the trailing As String, so sTargetDir is a String as well. The
    ''' same holds for iComplete and iTotalComplete, which are both Integer.
    ''' </summary>
    Dim sTargetDir, pStr_LocVer As String
    Dim bValidateGAC As Boolean
    Dim iComplete, iTotalComplete As Integer
    Dim OffSet As Integer
    Dim iRunningLoop As Integer
    ''' <summary>
    ''' This single field can reference only one open file. Opening a second download stream before
    ''' the first is closed replaces the reference and leaves the first file open and locked.
    ''' </summary>
    Dim fs As FileStream
    ''' <summary>
    ''' This is an Integer, so it holds sizes up to 2,147,483,647 bytes. A larger download size
    ''' overflows when assigned.
    ''' </summary>
    Dim iCurrentDownloadSize As Integer
    Dim sAsyncState As String 'ref the name of the file for fetching async
    Dim sAsyncStateCreateFiles As String 'ref the name of the file for fetching async
    Dim FileBuffer() As Byte
    ''' <summary>
    ''' WithEvents here takes part in the same Handles wiring as the designer fields. Assigning a
    ''' new Thread moves any Handles-bound handlers to that instance.
    ''' </summary>
    Friend WithEvents UpdateThread As System.Threading.Thread
    Dim pStr_TestLoc As String 'temp location for testing files
    Dim t As Threading.Thread

    Dim bIgnore As Boolean
    Dim sCurrentBatch As String 'current json batch
    Dim sUpdateBatch As String 'Update code for updating and the processing of batches  
    ''' <summary>
    ''' Stored as Double; whole batch numbers are exact up to 2^53, so 41 followed by +1 gives
    ''' exactly 42.
    ''' </summary>
    Dim dUpdateBatch As Double 'next batch number to be processed

    ''' <summary>
    ''' A RegistryKey holds an open registry handle until Close or Dispose is called on it. Reusing
    ''' this field without closing the previous key leaves that handle open.
    ''' </summary>
    Dim pReg_FileKey As RegistryKey
    ''' <summary>
    ''' This is a relative subkey path and names no hive. The hive is chosen where the key is
    ''' opened, normally LocalMachine, under which the .NET Framework 4 full install records its
    ''' data.
    ''' </summary>
    Const CNET4RELKEY As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"

#End Region

End Class
