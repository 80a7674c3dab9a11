''' <summary>
''' Holds a data reader, the command that produced it, and a flag for whether that command belongs
''' to a transaction. Close first closes the reader, then closes the command's connection only when
''' the flag is False, so a connection shared by a transaction stays open. Each step catches its own
''' exceptions, so the second step still runs if the first fails.
''' </summary>
Public Class cReader
	Private c_bIsInTransaction As Boolean = False

	Private c_oDataReader As SqlClient.SqlDataReader
	Private c_oCmdObject As New SqlClient.SqlCommand


	Public Property DataReader() As SqlClient.SqlDataReader
		Get
			Return c_oDataReader
		End Get
		Set(ByVal value As SqlClient.SqlDataReader)
			c_oDataReader = value
		End Set
	End Property


	Public Property IsInTransaction() As Boolean
		Get
			Return c_bIsInTransaction
		End Get
		Set(ByVal value As Boolean)
			c_bIsInTransaction = value
		End Set
	End Property

	Public Property CurrentCmdObject() As SqlClient.SqlCommand
		Get
			Return c_oCmdObject
		End Get
		Set(ByVal value As SqlClient.SqlCommand)
			c_oCmdObject = value
		End Set
	End Property

	Public Sub Close()
		Try
			c_oDataReader.Close()
		Catch ex As Exception
			'Do nothing
		End Try
		Try
			If c_bIsInTransaction = False Then
				c_oCmdObject.Connection.Close()
			End If
		Catch ex As Exception
			'Do nothing
		End Try
	End Sub

End Class
