' Runs SQL Server commands against the database named by the MacLock connection string, giving
' each call its own new connection. Every public method attaches the caller's command, or one it
' builds from SQL text, to that connection and opens it. It then runs a fill, reader, non-query or
' scalar call, and closes and disposes the connection in Finally. Results come back through ByRef
' parameters. The Integer result is 0 on success, because those paths end without Return, and -1
' on failure, with the method name and exception message in sRtnErrMsg. MacLockConnString must be
' set before any call.
Imports Fenbenex.AllSystem.TrxEnums


Public Class cSqlProcessorMacLock
	Implements IDisposable

	''' <summary>
	''' The constructor stores Maclock or CompanyData here, and both fall to Case Else in every
	''' method below, so commands are always bound to a new connection.
	''' </summary>
	Private c_eDatabaseType As DatabaseType = DatabaseType.CompanyData
	Private c_sMacLockConnString As String = ""

	Private disposedValue As Boolean = False        ' To detect redundant calls


	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then

		End If
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub


	''' <summary>
	''' Write-only; each method reads it into a new SqlConnection at the start of the call, so a
	''' change takes effect on the next call.
	''' </summary>
	Public WriteOnly Property MacLockConnString() As String
		Set(ByVal value As String)
			c_sMacLockConnString = value
		End Set
	End Property

	''' <summary>
	''' Fills a DataSet and hands back the first row of the first table. bRtnRecordsFound is reset
	''' first, and oRntDataRow is written only when a row exists, so on an empty result the caller's
	''' variable keeps its old value. Example: a query returning three rows sets bRtnRecordsFound
	''' True and returns row 0.
	''' </summary>
	Public Function ReturnSingleRow(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef oRntDataRow As DataRow, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
		Dim oDataAdapter As New SqlClient.SqlDataAdapter
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		bRtnRecordsFound = False

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			' Because the connection is opened here, Fill finds it open and leaves it open; the
			' Finally block closes it on both the success path and the error path.
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			oDataAdapter.SelectCommand = oCmdObject
			Dim oDataSet As New DataSet("Records")
			oDataAdapter.Fill(oDataSet)
			If oDataSet.Tables.Count > 0 Then
				If oDataSet.Tables(0).Rows.Count > 0 Then
					bRtnRecordsFound = True
					' The row stays attached to its table in the local DataSet, so its Table and
					' column schema remain reachable after the method returns.
					oRntDataRow = oDataSet.Tables(0).Rows(0)
				End If
			End If

		Catch ex As Exception
			sRtnErrMsg = "ReturnSingleRow:" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
			oDataAdapter.Dispose()
		End Try
	End Function

	''' <summary>
	''' Hands back the whole DataSet, with one table per result set. bRtnRecordsFound checks only
	''' Tables(0), so rows in a later result set do not set it.
	''' </summary>
	Public Function ReturnValues(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef oRntDataset As DataSet, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
		Dim oDataAdapter As New SqlClient.SqlDataAdapter
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		bRtnRecordsFound = False

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			oDataAdapter.SelectCommand = oCmdObject
			oRntDataset = New DataSet("Records")
			oDataAdapter.Fill(oRntDataset)
			If oRntDataset.Tables.Count > 0 Then
				If oRntDataset.Tables(0).Rows.Count > 0 Then
					bRtnRecordsFound = True
				End If
			End If

		Catch ex As Exception
			sRtnErrMsg = "ReturnValues :" & ex.Message
			Return -1
		Finally
			oConnection.Close()

			oConnection.Dispose()
			oDataAdapter.Dispose()
		End Try
	End Function

	''' <summary>
	''' Same flow as the DataSet overload, but fills one DataTable from the first result set. The
	''' caller gets the table even when it has no rows, with bRtnRecordsFound False.
	''' </summary>
	Public Function ReturnValues(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef oRtnDataTable As DataTable, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer
		Dim oDataAdapter As New SqlClient.SqlDataAdapter
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		bRtnRecordsFound = False

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			oDataAdapter.SelectCommand = oCmdObject
			Dim oDataTable As New DataTable()
			oDataAdapter.Fill(oDataTable)
			oRtnDataTable = New DataTable()
			If oDataTable IsNot Nothing Then
				oRtnDataTable = oDataTable
				If oRtnDataTable.Rows.Count > 0 Then
					bRtnRecordsFound = True
				End If
			End If

		Catch ex As Exception
			sRtnErrMsg = "ReturnValues :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
			oDataAdapter.Dispose()
		End Try
	End Function

	''' <summary>
	''' Reports whether the command returns any row without reading values. bRtnValid stays False on
	''' failure, so check for the -1 result to tell an error from an empty result.
	''' </summary>
	Public Function Validate(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef bRtnValid As Boolean, ByRef sRtnErrMsg As String) As Integer
		bRtnValid = False
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			Dim oDataReader As SqlClient.SqlDataReader
			oDataReader = oCmdObject.ExecuteReader()
			bRtnValid = oDataReader.HasRows
			' The reader is closed before Finally closes the connection.
			oDataReader.Close()
		Catch ex As Exception
			sRtnErrMsg = "Validate :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
	End Function

	''' <summary>
	''' Executes a command that returns no rows and discards the affected-row count.
	''' </summary>
	Public Function ProcessSQL(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef sRtnErrMsg As String) As Integer
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			oCmdObject.ExecuteNonQuery()

		Catch ex As Exception
			sRtnErrMsg = "ProcessSQL :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
	End Function

	Public Function ProcessSQL(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef iRtnRecordAffected As Integer, ByRef sRtnErrMsg As String) As Integer
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			' ExecuteNonQuery returns the affected-row count for INSERT, UPDATE and DELETE and -1
			' for other statements; on failure iRtnRecordAffected keeps the value it was given.
			iRtnRecordAffected = oCmdObject.ExecuteNonQuery()

		Catch ex As Exception
			sRtnErrMsg = "ProcessSQL :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
	End Function


	''' <summary>
	''' Builds and disposes its own command from plain SQL text, so no parameters can be supplied.
	''' </summary>
	Public Function ProcessSQL(ByVal sSqlStatement As String, ByVal bInTransaction As Boolean, ByRef iRtnRecordAffected As Integer, ByRef sRtnErrMsg As String) As Integer
		Dim oCmdObject As New SqlClient.SqlCommand
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			oCmdObject.CommandText = sSqlStatement
			iRtnRecordAffected = oCmdObject.ExecuteNonQuery()

		Catch ex As Exception
			sRtnErrMsg = "ProcessSQL :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
			oCmdObject.Dispose()
		End Try
	End Function

	''' <summary>
	''' Returns the first column of the first row as text. ExecuteScalar yields Nothing when there
	''' are no rows, and that is mapped to an empty string. A database NULL arrives as DBNull, whose
	''' ToString also gives an empty string, so the two cases look alike. Example: a COUNT(*) of 12
	''' comes back as "12".
	''' </summary>
	Public Function ReturnSingleValue(ByVal oCmdObject As SqlClient.SqlCommand, ByVal bInTransaction As Boolean, ByRef sRntValue As String, ByRef sRtnErrMsg As String) As Integer
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)

		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			Dim oRtnObject As Object = oCmdObject.ExecuteScalar()
			If oRtnObject IsNot Nothing Then
				sRntValue = oRtnObject.ToString
			Else
				sRntValue = ""
			End If
		Catch ex As Exception
			sRtnErrMsg = "ReturnSingleValue :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
	End Function

	''' <summary>
	''' Text variant of the method above, using a local command that is disposed in Finally.
	''' </summary>
	Public Function ReturnSingleValue(ByVal sSqlStatement As String, ByVal bInTransaction As Boolean, ByRef sRntValue As String, ByRef sRtnErrMsg As String) As Integer
		Dim oConnection As New SqlClient.SqlConnection(c_sMacLockConnString)
		Dim oCmdObject As New SqlClient.SqlCommand
		Try
			Select Case c_eDatabaseType
				Case DatabaseType.Trx
					If bInTransaction = True Then
					Else
					End If
				Case Else
					oCmdObject.Connection = oConnection
			End Select
			If oCmdObject.Connection.State <> ConnectionState.Open Then
				oCmdObject.Connection.Open()
			End If
			oCmdObject.CommandText = sSqlStatement
			Dim oRtnObject As Object = oCmdObject.ExecuteScalar()
			If oRtnObject IsNot Nothing Then
				sRntValue = oRtnObject.ToString
			Else
				sRntValue = ""
			End If
		Catch ex As Exception
			sRtnErrMsg = "ReturnSingleValue :" & ex.Message
			Return -1
		Finally
			oConnection.Close()
			oConnection.Dispose()
			oCmdObject.Dispose()
		End Try
	End Function


	''' <summary>
	''' Friend, so only code in this assembly can create the processor. Any value other than
	''' Maclock, including Trx, is stored as CompanyData.
	''' </summary>
	Friend Sub New(ByVal eDatabase As DatabaseType)
		Select Case eDatabase
			Case DatabaseType.Maclock
				c_eDatabaseType = DatabaseType.Maclock
			Case Else
				c_eDatabaseType = DatabaseType.CompanyData
		End Select
	End Sub
End Class
