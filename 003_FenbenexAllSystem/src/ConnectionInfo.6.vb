' Manages the connection side of a ConnectionInfo object: switching the active database or schema,
' reading the SQL Server's own name, and tearing down every connection and helper the object
' holds. ChangeDatabase and GetServerRealName follow the same convention: they return 0 on success
' or -1 on failure and pass the error text back through sRtnErrMsg, prefixed with the method name.
' Dispose releases the SQL connections and helper objects first. It then disconnects and releases
' the SAP company COM object when the system type is SAP or HANA. The nested cCompanyFile class
' holds read-only flags about the company file.
Imports System.Data.SqlClient
Imports Fenbenex.Common
Imports System.Runtime.InteropServices

Partial Public Class ConnectionInfo
	Implements IDisposable



	''' <summary>
	''' Returns 0 on success. On HANA it changes the session schema on g_oHANAConnection2. On any
	''' other system it records the new database on c_oSqlProcessor, and it switches the live
	''' g_oSQLConnection only when bChangeTransactionConnection is True.
	''' </summary>
	Public Function ChangeDatabase(ByVal sNewDatabase As String, ByVal bChangeTransactionConnection As Boolean, ByRef sRtnErrMsg As String) As Integer
		Dim iReturn As Integer
		Dim oCommand As Object
		Dim sSqlStmt As String
		Try
			If SystemType = TrxEnums.SystemType.HANA Then
				oCommand = HANAProvider.GetNewHANACommand(iReturn, sRtnErrMsg)
				' A non-zero code from the provider skips straight to the return, so the caller
				' gets the provider's own code and message.
				If iReturn <> 0 Then GoTo Err_Renamed

				'Make sure that connection is set to main database as the prodatabase has no schema
				If g_oHANAConnection2.State <> ConnectionState.Open Then
					' The connection string is set only while the connection is closed, so an
					' already open session keeps the connection it has.
					g_oHANAConnection2.ConnectionString = c_sCurrentConnString
				End If

				oCommand.Connection = g_oHANAConnection2

				If oCommand.Connection.State <> ConnectionState.Open Then
					oCommand.Connection.Open()
				End If

				' The name is concatenated into the SET SCHEMA text, so it must start with a
				' letter or underscore and then contain only letters, digits, _, # or $. For
				' example, SBO_DEMO passes, but "A; X" fails on the space and the semicolon. The
				' check runs after the connection is opened, so a rejected name still leaves it
				' open.
				If sNewDatabase Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(sNewDatabase, "^[A-Za-z_][A-Za-z0-9_#$]*$") Then
					sRtnErrMsg = "ChangeDatabase:Invalid schema name"
					iReturn = -1
					GoTo Err_Renamed
				End If

				oCommand.CommandText = "SET SCHEMA " & sNewDatabase

				oCommand.ExecuteNonQuery()

			Else
				' Only the processor's target changes here; the transaction connection keeps its
				' database unless the flag below is True.
				c_oSqlProcessor.NewDatabase = sNewDatabase
				If bChangeTransactionConnection = True Then
					g_oSQLConnection.ChangeDatabase(sNewDatabase)
				End If
			End If

		Catch ex As System.Exception
			' Any exception from either branch becomes -1 with the message prefixed by
			' ChangeDatabase.
			sRtnErrMsg = "ChangeDatabase:" & ex.Message
			iReturn = -1
		End Try
Err_Renamed:
		Return iReturn
	End Function

	Private Function GetServerRealName(ByRef sRtnErrMsg As String) As Integer
		Dim iReturn As Integer
		Dim oCommand As SqlCommand
		Dim oDbAdapter As SqlDataAdapter
		Dim oDataSet As DataSet
		Dim oDataRow As DataRow
		Dim sSqlStmt As String
		Dim oTmpConnection As SqlConnection
		oTmpConnection = New SqlConnection

		sSqlStmt = "select @@SERVERNAME as SERVERNAME"

		oCommand = New SqlCommand(sSqlStmt)

		Try
			oTmpConnection.ConnectionString = g_oSQLConnection.ConnectionString
			oTmpConnection.Open()

			'Set the connection to what the current connection is
			oCommand.Connection = oTmpConnection

			oDataSet = New DataSet

			oDbAdapter = New SqlDataAdapter
			oDbAdapter.SelectCommand = oCommand
			oDataSet = New DataSet("SERVERNAME")
			oDbAdapter.Fill(oDataSet)

			' An empty result leaves the name as an empty string instead of failing.
			If oDataSet.Tables(0).Rows.Count > 0 Then
				oDataRow = oDataSet.Tables(0).Rows(0)
				c_sServerRealName = oDataRow.Item(0)
			Else
				c_sServerRealName = ""
			End If
		Catch ex As Exception
			' On failure the cached name is cleared, so callers never see a value left over from
			' an earlier call.
			c_sServerRealName = ""
			sRtnErrMsg = "GetServerRealName:" & ex.Message
			iReturn = -1
		Finally
			' The temporary connection is closed and disposed on both success and failure.
			oTmpConnection.Close()
			oTmpConnection.Dispose()
		End Try
Err_Renamed:
		Return iReturn
	End Function


	''' <summary>
	''' Standard dispose pattern; disposedValue makes repeated calls do nothing.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				'Close and dispose all of the open SQLConnections
				Try
					' Each close and dispose call has its own Try, so a failure on one connection
					' does not stop the others from being released.
					g_oSQLConnection.Close()
				Catch ex As System.Exception
				End Try

				Try
					g_oSQLConnection.Dispose()
				Catch ex As System.Exception
				End Try

				Try
					g_oSQLConnection2.Close()
				Catch ex As System.Exception
				End Try

				Try
					g_oSQLConnection2.Dispose()
				Catch ex As System.Exception
				End Try

				Try
					g_oSQLMacLockConnection.Close()
				Catch ex As System.Exception
				End Try

				Try
					g_oSQLMacLockConnection.Dispose()
				Catch ex As System.Exception
				End Try

				' The helper objects are released after the connections they may use.
				c_oSqlProcessor.Dispose()
				c_oCompanyFile.Dispose()
				c_oDocuments.Dispose()
				g_oSQLMacLockProcessor.Dispose()
				c_oUserCustomize.Dispose()
			End If

			Try
				' This block sits outside the disposing check, so the SAP company is released on
				' both dispose paths.
				If SystemType = TrxEnums.SystemType.SAP OrElse SystemType = TrxEnums.SystemType.HANA Then
					If g_oSAPCompany Is Nothing = False Then
						If g_oSAPCompany.Connected = True Then
							g_oSAPCompany.Disconnect()
						End If

						'We need to release the COM object reference when we 
						'get done with the g_SAPCompany so sap can shut down
						Fenbenex.Common.ComHelper.ReleaseObject(g_oSAPCompany)
						' Clearing the field means a later Dispose call cannot release the same
						' COM reference again.
						g_oSAPCompany = Nothing

						' DIAPIGarbageCollection picks FlushMemory instead of a plain GC.Collect,
						' which runs after the COM reference has been released.
						If DIAPIGarbageCollection = True Then
							FlushMemory()
						Else
							GC.Collect()
						End If
					End If
				End If
			Catch ex As System.Exception

			End Try
		End If

		' Set even when the cleanup above failed partway, so cleanup is attempted only once.
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me) 'This line prevents a finalize from happening
	End Sub

	Partial Public Class cCompanyFile
		Implements IDisposable

		''' <summary>
		''' The 25 c_bUses_*_fg flags each start False. Outside code reads them only through the
		''' matching read-only Uses_*_fg properties below.
		''' </summary>
		Private c_bUses_sy_fg As Boolean = False
		Private c_bUses_rm_fg As Boolean = False
		Private c_bUses_mv_fg As Boolean = False
		Private c_bUses_bc_fg As Boolean = False
		Private c_bUses_ed_fg As Boolean = False
		Private c_bUses_je_fg As Boolean = False
		Private c_bUses_pp_fg As Boolean = False
		Private c_bUses_crp_fg As Boolean = False
		Private c_bUses_ms_fg As Boolean = False
		Private c_bUses_mrp_fg As Boolean = False
		Private c_bUses_spr_fg As Boolean = False
		Private c_bUses_spc_fg As Boolean = False
		Private c_bUses_lp_fg As Boolean = False
		Private c_bUses_po_fg As Boolean = False
		Private c_bUses_jc_fg As Boolean = False
		Private c_bUses_sfc_fg As Boolean = False
		Private c_bUses_bomp_fg As Boolean = False
		Private c_bUses_oe_fg As Boolean = False
		Private c_bUses_im_fg As Boolean = False
		Private c_bUses_cm_fg As Boolean = False
		Private c_bUses_gl_fg As Boolean = False
		Private c_bUses_ad_fg As Boolean = False
		Private c_bUses_pr_fg As Boolean = False
		Private c_bUses_ap_fg As Boolean = False
		Private c_bUses_ar_fg As Boolean = False

		''' <summary>
		''' Separate dispose flag for cCompanyFile, independent of the outer ConnectionInfo's flag.
		''' </summary>
		Private disposedValue As Boolean = False

		''' <summary>
		''' Each property returns its backing flag unchanged and has no setter.
		''' </summary>
		Public ReadOnly Property Uses_ar_fg As Boolean
			Get
				Return c_bUses_ar_fg
			End Get
		End Property
		Public ReadOnly Property Uses_ap_fg As Boolean
			Get
				Return c_bUses_ap_fg
			End Get
		End Property
		Public ReadOnly Property Uses_pr_fg As Boolean
			Get
				Return c_bUses_pr_fg
			End Get
		End Property
		Public ReadOnly Property Uses_ad_fg As Boolean
			Get
				Return c_bUses_ad_fg
			End Get
		End Property
		Public ReadOnly Property Uses_gl_fg As Boolean
			Get
				Return c_bUses_gl_fg
			End Get
		End Property
		Public ReadOnly Property Uses_cm_fg As Boolean
			Get
				Return c_bUses_cm_fg
			End Get
		End Property
		Public ReadOnly Property Uses_im_fg As Boolean
			Get
				Return c_bUses_im_fg
			End Get
		End Property
		Public ReadOnly Property Uses_oe_fg As Boolean
			Get
				Return c_bUses_oe_fg
			End Get
		End Property
		Public ReadOnly Property Uses_bomp_fg As Boolean
			Get
				Return c_bUses_bomp_fg
			End Get
		End Property
		Public ReadOnly Property Uses_sfc_fg As Boolean
			Get
				Return c_bUses_sfc_fg
			End Get
		End Property
		Public ReadOnly Property Uses_jc_fg As Boolean
			Get
				Return c_bUses_jc_fg
			End Get
		End Property
		Public ReadOnly Property Uses_po_fg As Boolean
			Get
				Return c_bUses_po_fg
			End Get
		End Property
		Public ReadOnly Property Uses_lp_fg As Boolean
			Get
				Return c_bUses_lp_fg
			End Get
		End Property
		Public ReadOnly Property Uses_spc_fg As Boolean
			Get
				Return c_bUses_spc_fg
			End Get
		End Property
		Public ReadOnly Property Uses_spr_fg As Boolean
			Get
				Return c_bUses_spr_fg
			End Get
		End Property
		Public ReadOnly Property Uses_mrp_fg As Boolean
			Get
				Return c_bUses_mrp_fg
			End Get
		End Property
		Public ReadOnly Property Uses_ms_fg As Boolean
			Get
				Return c_bUses_ms_fg
			End Get
		End Property
		Public ReadOnly Property Uses_crp_fg As Boolean
			Get
				Return c_bUses_crp_fg
			End Get
		End Property
		Public ReadOnly Property Uses_pp_fg As Boolean
			Get
				Return c_bUses_pp_fg
			End Get
		End Property
		Public ReadOnly Property Uses_je_fg As Boolean
			Get
				Return c_bUses_je_fg
			End Get
		End Property
		Public ReadOnly Property Uses_ed_fg As Boolean
			Get
				Return c_bUses_ed_fg
			End Get
		End Property
		Public ReadOnly Property Uses_bc_fg As Boolean
			Get
				Return c_bUses_bc_fg
			End Get
		End Property
		Public ReadOnly Property Uses_mv_fg As Boolean
			Get
				Return c_bUses_mv_fg
			End Get
		End Property
		Public ReadOnly Property Uses_rm_fg As Boolean
			Get
				Return c_bUses_rm_fg
			End Get
		End Property
		Public ReadOnly Property Uses_sy_fg As Boolean
			Get
				Return c_bUses_sy_fg
			End Get
		End Property
	End Class


End Class
