' Wraps a SAPbobsCOM Company connection. SetupSAPCompanyObject takes a SAPCompanyParameters bag
' and, for HANA, first looks up the company's tenant name and port over a separate HANA
' connection. It then builds the server string, fills the Company object's login fields and calls
' Connect. Errors come back as an integer code plus a ByRef message rather than as exceptions.
' Every setup attempt and the dispose step force a garbage collection and trim the working set.
' SAPMenuAddOn opens a menu form with a ConnectionInfo that must be assigned first.
Imports System.Runtime.InteropServices
Imports SAPbobsCOM
Imports Fenbenex.Common

Public Class SAPCompany
    Implements IDisposable

    ''' <summary>
    ''' The single Company object per wrapper: created in New, re-created by setup if it has been
    ''' cleared, and released and set to Nothing by Dispose.
    ''' </summary>
    Private c_oSAPCompany As SAPbobsCOM.Company
    ''' <summary>
    ''' Holds the raw Server parameter as given, even when the Company actually connects through a
    ''' tenant-qualified string.
    ''' </summary>
    Private c_sServerName As String
    ''' <summary>
    ''' Set only on the HANA tenant path, e.g. "TEN1@hanahost:30041"; stays Nothing otherwise.
    ''' </summary>
    Private c_sTenantServerName As String
    Private disposedValue As Boolean

    ''' <summary>
    ''' Win32 call used by FlushMemory; passing -1 for both sizes asks Windows to trim the process
    ''' working set.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="SetProcessWorkingSetSize", CharSet:=CharSet.Auto, SetLastError:=True)>
    Protected Shared Function SetProcessWorkingSetSize(ByVal handle As IntPtr, ByVal min As IntPtr, ByVal max As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Settable so callers can substitute the Company object; setup reuses whatever is here and
    ''' skips connecting if it already reports connected.
    ''' </summary>
    Public Property SAPCompanyObject() As SAPbobsCOM.Company
        Get
            Return c_oSAPCompany
        End Get
        Set(ByVal value As SAPbobsCOM.Company)
            c_oSAPCompany = value
        End Set
    End Property

    ReadOnly Property ServerName() As String
        Get
            Return c_sServerName
        End Get
    End Property

    ReadOnly Property TenantServerName() As String
        Get
            Return c_sTenantServerName
        End Get
    End Property

    Public Sub New()
        c_oSAPCompany = New SAPbobsCOM.Company
    End Sub

    ''' <summary>
    ''' Returns 0 on success or when already connected. It returns -1 for a blank Database or an
    ''' exception, and otherwise the tenant lookup or Connect error code, with sRtnErrMsg explaining
    ''' it. The Finally runs FlushMemory on every return path, the early Returns included.
    ''' </summary>
    Public Function SetupSAPCompanyObject(ByVal oSAPCompanyParameters As SAPCompanyParameters, ByRef sRtnErrMsg As String) As Integer
        Dim iErr As Integer = 0
        Dim sTenantName As String
        Dim sTenantPort As String
        Dim sTmp() As String

        Try

            ' Re-creates the object if it was cleared through the property, so the settings below
            ' always have a target.
            If c_oSAPCompany Is Nothing Then
                c_oSAPCompany = New SAPbobsCOM.Company
            End If

            ' Checked first so neither the tenant lookup nor Connect runs with an empty company
            ' name.
            If String.IsNullOrWhiteSpace(oSAPCompanyParameters.Database) Then
                sRtnErrMsg = "SetupSAPCompanyObject: Database is blank"
                Return -1
            End If

            ' An already connected object is left untouched; the parameters are ignored and 0 is
            ' returned.
            If c_oSAPCompany.Connected = False Then

                ' Get tenant information if not server type is SQL (HANA only)
                If oSAPCompanyParameters.DatabaseType = TrxEnums.SAPDBType.dst_HANADB Then

                    sTenantName = ""
                    sTenantPort = ""
                    ' Lookup failures abort setup before any Company field is set; the prefix
                    ' shows which step failed.
                    iErr = GetTenantInformation(oSAPCompanyParameters, sTenantName, sTenantPort, sRtnErrMsg)
                    If iErr <> 0 Then
                        sRtnErrMsg = "SetupSAPCompanyObject: " & sRtnErrMsg
                        Return iErr
                    End If

                    ' Written back into the caller's parameter object, so the caller can see which
                    ' tenant was used.
                    oSAPCompanyParameters.TenantName = sTenantName
                    oSAPCompanyParameters.TenantPort = sTenantPort

                    ' Only when both values are blank is the plain server used; one non-blank
                    ' value is enough to take the tenant path.
                    If String.IsNullOrWhiteSpace(sTenantName) AndAlso String.IsNullOrWhiteSpace(sTenantPort) Then
                        c_oSAPCompany.Server = oSAPCompanyParameters.Server
                    Else
                        ' Only the host before the first colon is kept, and the tenant port
                        ' replaces the configured one. Example: Server "hanahost:30015", tenant
                        ' "TEN1", port "30041" gives "TEN1@hanahost:30041". A server with no colon
                        ' is used whole.
                        sTmp = oSAPCompanyParameters.Server.Split(":"c)
                        c_sTenantServerName = $"{oSAPCompanyParameters.TenantName}@{sTmp(0)}:{oSAPCompanyParameters.TenantPort}"
                        c_oSAPCompany.Server = c_sTenantServerName
                    End If
                Else
                    c_oSAPCompany.Server = oSAPCompanyParameters.Server
                End If

                c_sServerName = oSAPCompanyParameters.Server
                ' Maps the program's own database type enum to the SDK server type through
                ' ConnectionInfo.
                c_oSAPCompany.DbServerType = ConnectionInfo.GetBoDataServerType(oSAPCompanyParameters.DatabaseType)
                ' Database credentials are always sent explicitly; integrated login is switched
                ' off.
                c_oSAPCompany.UseTrusted = False
                c_oSAPCompany.DbUserName = oSAPCompanyParameters.DBUserName
                c_oSAPCompany.DbPassword = oSAPCompanyParameters.DBPassword


                c_oSAPCompany.CompanyDB = oSAPCompanyParameters.Database
                c_oSAPCompany.UserName = oSAPCompanyParameters.SAPUserName
                c_oSAPCompany.Password = oSAPCompanyParameters.SAPUserPassword

                ' Session language is fixed to English whatever the parameters hold.
                c_oSAPCompany.language = SAPbobsCOM.BoSuppLangs.ln_English

                ' Connect returns 0 on success; any other value is passed back unchanged as this
                ' method's result.
                iErr = c_oSAPCompany.Connect

                If iErr <> 0 Then
                    ' Message has the form "code: description", read from the Company object's
                    ' last error right after the failed Connect.
                    sRtnErrMsg = c_oSAPCompany.GetLastErrorCode.ToString() & ": " & c_oSAPCompany.GetLastErrorDescription
                    Return iErr
                End If
            End If

        Catch ex As Exception
            ' Exceptions become -1 plus a message, so callers get a code instead of a thrown
            ' error.
            sRtnErrMsg = "SetupSAPCompanyObject: " & ex.Message
            iErr = -1
        Finally
            FlushMemory()
        End Try

        Return iErr
    End Function

    ''' <summary>
    ''' Reads the tenant name and port for the given Database using the same server and database
    ''' credentials. It returns 0 with both outputs set, or -1 with "Company not found" when no row
    ''' matches, or -1 on an exception. If creating a connection, command, adapter or parameter
    ''' fails, it returns the provider's code. Outputs are blanked first so a failure leaves no
    ''' stale values.
    ''' </summary>
    Private Function GetTenantInformation(ByVal oSAPCompanyParameters As SAPCompanyParameters, ByRef sTenantName As String, ByRef sTenantPort As String, ByRef sRtnErrMsg As String) As Integer
        Dim dt As DataTable = New DataTable()
        ' Late bound as Object, so the HANA client types come only from HANAProvider at run time.
        Dim oHANAConn As Object = Nothing
        Dim oHANACmd, oHANAAdapter, objParam As Object
        Dim iErr As Integer = 0

        Dim sTmp As String = ""

        ' The ? placeholder is filled positionally by the single parameter added below, keeping
        ' the database name out of the SQL text.
        Dim sSQL = "select TenantName, TenantPort from Fenbenex.wscompany where CompanyDB = ? "

        Try
            sTenantName = ""
            sTenantPort = ""

            oHANAConn = HANAProvider.GetNewHANAConnection(iErr, sTmp)
            If iErr <> 0 Then
                sRtnErrMsg = "GetNewHANAConnection: " & sTmp
                Return iErr
            End If

            ' Uses the Server string as given (host and port), not the tenant-qualified form built
            ' later.
            oHANAConn.ConnectionString = "Server=" & oSAPCompanyParameters.Server & ";UserID=" & oSAPCompanyParameters.DBUserName & ";Password=" & oSAPCompanyParameters.DBPassword
            oHANAConn.Open()

            oHANACmd = HANAProvider.GetNewHANACommand(iErr, sTmp)
            If iErr <> 0 Then
                sRtnErrMsg = "GetNewHANACommand: " & sTmp
                Return iErr
            End If

            ' Sets the session schema before the lookup query runs.
            oHANACmd.CommandText = "SET SCHEMA FENBENEX"
            oHANACmd.ExecuteNonQuery()

            oHANAAdapter = HANAProvider.GetNewHANADataAdapter(iErr, sTmp)
            If iErr <> 0 Then
                sRtnErrMsg = "GetNewHANADataAdapter: " & sTmp
                Return iErr
            End If

            oHANACmd.CommandText = sSQL

            objParam = HANAProvider.GetNewHANAParameter(iErr, sTmp)
            If iErr <> 0 Then
                sRtnErrMsg = "GetNewHANAParameter: " & sTmp
                Return iErr
            End If

            ' The same command, now holding the lookup SQL, becomes the adapter's select command.
            oHANAAdapter.SelectCommand = oHANACmd

            objParam.Value = oSAPCompanyParameters.Database

            oHANACmd.Parameters.Add(objParam)

            oHANAAdapter.Fill(dt)

            ' Only the first row is read; further rows with the same database name are ignored.
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                sRtnErrMsg = "Company not found "
                Return -1
            End If

            ' ToString turns a DBNull column into an empty string, which the caller treats as no
            ' tenant when both values are empty.
            sTenantName = dt.Rows(0).Item("TenantName").ToString
            sTenantPort = dt.Rows(0).Item("TenantPort").ToString

        Catch ex As Exception
            sRtnErrMsg = "GetTenantInformation: " & ex.Message
            iErr = -1
        Finally

            ' Errors while closing are swallowed so they cannot replace the result already decided
            ' above.
            Try
                If Not (oHANAConn Is Nothing) Then
                    oHANAConn.Close()
                    oHANAConn.Dispose()
                End If
            Catch ex As Exception
            End Try

        End Try

        Return iErr
    End Function

    ''' <summary>
    ''' Forces a full collection and waits for pending finalizers, then on Windows NT platforms
    ''' trims the working set. Runs at the end of every setup attempt and on dispose.
    ''' </summary>
    Private Sub FlushMemory()
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        If (Environment.OSVersion.Platform = PlatformID.Win32NT) Then
            SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess().Handle, CType(-1, IntPtr), CType(-1, IntPtr))
        End If
    End Sub

    ''' <summary>
    ''' Runs once, because disposedValue turns later calls into no-ops. It disconnects a connected
    ''' Company and releases the COM object through ComHelper. It then clears the field so the
    ''' object cannot be reused, and flushes memory.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If Not c_oSAPCompany Is Nothing AndAlso c_oSAPCompany.Connected Then
                'sdk bug with internal counter
                c_oSAPCompany.Disconnect()
            End If
            ' This second Connected check follows the first Disconnect, so a Company still
            ' reporting connected is disconnected again before release.
            If Not c_oSAPCompany Is Nothing Then
                If c_oSAPCompany.Connected Then
                    c_oSAPCompany.Disconnect()
                End If
                Fenbenex.Common.ComHelper.ReleaseObject(c_oSAPCompany)
                c_oSAPCompany = Nothing
            End If

            FlushMemory()

            disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Property bag of connection settings read by SetupSAPCompanyObject; for HANA, TenantName and
''' TenantPort are filled in by that method rather than by the caller.
''' </summary>
Public Class SAPCompanyParameters

    Private _Server As String
    Private _SLDServer As String
    Private _SLDPort As String
    Private _DatabaseType As TrxEnums.SAPDBType
    Private _Database As String
    Private _SAPUserName As String
    Private _SAPUserPassword As String
    Private _DBUserName As String
    Private _DBPassword As String
    Private _TenantName As String
    Private _TenantPort As String

    Public Property Server() As String
        Get
            Return _Server
        End Get
        Set(ByVal value As String)
            _Server = value
        End Set
    End Property

    Public Property SLDServer() As String
        Get
            Return _SLDServer
        End Get
        Set(ByVal value As String)
            _SLDServer = value
        End Set
    End Property

    Public Property SLDPort() As String
        Get
            Return _SLDPort
        End Get
        Set(ByVal value As String)
            _SLDPort = value
        End Set
    End Property

    Public Property DatabaseType() As TrxEnums.SAPDBType
        Get
            Return _DatabaseType
        End Get
        Set(ByVal value As TrxEnums.SAPDBType)
            _DatabaseType = value
        End Set
    End Property

    Public Property Database() As String
        Get
            Return _Database
        End Get
        Set(ByVal value As String)
            _Database = value
        End Set
    End Property

    Public Property SAPUserName() As String
        Get
            Return _SAPUserName
        End Get
        Set(ByVal value As String)
            _SAPUserName = value
        End Set
    End Property

    Public Property SAPUserPassword() As String
        Get
            Return _SAPUserPassword
        End Get
        Set(ByVal value As String)
            _SAPUserPassword = value
        End Set
    End Property

    Public Property DBUserName() As String
        Get
            Return _DBUserName
        End Get
        Set(ByVal value As String)
            _DBUserName = value
        End Set
    End Property

    Public Property DBPassword() As String
        Get
            Return _DBPassword
        End Get
        Set(ByVal value As String)
            _DBPassword = value
        End Set
    End Property

    Public Property TenantName() As String
        Get
            Return _TenantName
        End Get
        Set(ByVal value As String)
            _TenantName = value
        End Set
    End Property

    Public Property TenantPort() As String
        Get
            Return _TenantPort
        End Get
        Set(ByVal value As String)
            _TenantPort = value
        End Set
    End Property

    Public Sub New()
    End Sub


End Class

Public Class SAPMenuAddOn

    Private c_oSqlProcessor As cSqlProcessor
    Private c_oConn As ConnectionInfo

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Write-only; must be set before AddToSAPScreenMenu, which passes it straight to the form's
    ''' Load.
    ''' </summary>
    Public WriteOnly Property Connection() As ConnectionInfo
        Set(ByVal value As ConnectionInfo)
            c_oConn = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 with a message if creating or loading the form throws; otherwise the function
    ''' ends without a Return and yields Integer's default, 0.
    ''' </summary>
    Public Function AddToSAPScreenMenu(ByVal sProcessID As String, ByRef sRtnErrMsg As String) As Integer
        Try
            Dim oFrmSAPMenu As New frmSAPAddToScreenMenu
            oFrmSAPMenu.Load(c_oConn, sProcessID)

        Catch ex As Exception
            sRtnErrMsg = "AddToSAPScreenMenu:" & ex.Message
            Return -1
        End Try
    End Function

End Class
