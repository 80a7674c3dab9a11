' Gathers details of a failed transaction through write-only properties and inserts them as one
' row into the WiErrLog table. For SQL Server it opens a SqlClient connection for each insert; for
' HANA it fills a SqlCommand's parameters and hands that command, together with a HANA command
' object, to ConvertHANACommandObject before executing. Callers should set SystemType and
' SAPDBType first, then call CurrentConnection, and only then call Insert, because the database
' branch is read from these fields at call time. Insert writes nothing when g_bWriteErrorLog is
' false. Text setters trim each value and cut it to the width its SQL parameter declares.
Imports Fenbenex.Common
Imports System.Text
Imports System.Data.SqlClient
Imports Fenbenex.Common.HANAProvider
<ComClass(cWiErrLog.ClassId, cWiErrLog.InterfaceId, cWiErrLog.EventsId)>
Public Class cWiErrLog
    Implements IDisposable

#Region "COM If and Event Sinks"
    Friend Sub New()

    End Sub

    Public Const ClassId As String = "8010f548-d740-4cbe-924a-6921f35e6f77"
    Public Const InterfaceId As String = "8961afb5-6996-4094-bf06-da3a4410eb7a"
    Public Const EventsId As String = "eeddaf63-8b93-4e99-b766-cfa50e0a1f05"
#End Region
    ''' <summary>
    ''' 1/1/1753 is the earliest value SQL Server's datetime type accepts, so a row whose date was
    ''' never set still inserts.
    ''' </summary>
    Private c_dtTrxDate As Date = #1/1/1753#
    Private c_sOrderNo As String = ""
    Private c_sItemNo As String = ""
    Private c_dTrxQty As Double = 0
    Private c_sObject As String = ""
    Private c_sClass As String = ""
    Private c_sProcName As String = ""
    Private c_sSqlStatement As String = ""
    Private c_sErrorMsg As String = ""
    Private c_sExtraInfo As String = ""
    Private c_iLine_no As Short = 0
    Private c_iTrx_id As Integer = 0
    Private c_sConnectionString As String = ""
    ''' <summary>
    ''' Declared without a type, so every member access on it is late-bound; it is only assigned
    ''' when CurrentConnection runs with SAPDBType set to HANA.
    ''' </summary>
    Private c_oHANAConnection
    Private c_SAPDBType As TrxEnums.SAPDBType = TrxEnums.SAPDBType.MSSQL
    Private c_oSystemType As TrxEnums.SystemType = TrxEnums.SystemType.Macola

    Public WriteOnly Property SAPDBType() As TrxEnums.SAPDBType
        Set(ByVal value As TrxEnums.SAPDBType)
            c_SAPDBType = value
        End Set
    End Property
    Public WriteOnly Property SystemType() As TrxEnums.SystemType
        Set(value As TrxEnums.SystemType)
            c_oSystemType = value
        End Set
    End Property
    ''' <summary>
    ''' For HANA it creates one connection object and keeps it for reuse by SAPInsert; for any other
    ''' SAPDBType it only stores the string, and each insert opens its own SqlConnection from it.
    ''' The function assigns no result, so it returns 0.
    ''' </summary>
    Friend Function CurrentConnection(ByVal sConnectionString As String) As Integer
        If c_SAPDBType = TrxEnums.SAPDBType.HANA Then
            Dim i As Integer = 0
            Dim sRtnErrMsg As String = ""
            c_oHANAConnection = GetNewHANAConnection(i, sRtnErrMsg)
            c_oHANAConnection.ConnectionString = sConnectionString

        Else
            c_sConnectionString = sConnectionString
        End If

    End Function
    Public WriteOnly Property Line_no() As Short
        Set(ByVal value As Short)
            c_iLine_no = value
        End Set
    End Property
    Public WriteOnly Property Trx_id() As Integer
        Set(ByVal value As Integer)
            c_iTrx_id = value
        End Set
    End Property
    Public WriteOnly Property TrxDate() As Date
        Set(ByVal value As Date)
            c_dtTrxDate = value
        End Set
    End Property
    Public WriteOnly Property OrderNo() As String
        Set(ByVal value As String)
            c_sOrderNo = value
        End Set
    End Property
    Public WriteOnly Property ItemNo() As String
        Set(ByVal value As String)
            c_sItemNo = value
        End Set
    End Property
    Public WriteOnly Property TrxQty() As Double
        Set(ByVal value As Double)
            c_dTrxQty = value
        End Set
    End Property
    Public WriteOnly Property ObjectName() As String
        Set(ByVal value As String)
            c_sObject = value.Trim
            If c_sObject.Length > 20 Then
                c_sObject = c_sObject.Substring(0, 20)
            End If
        End Set
    End Property
    Public WriteOnly Property ClassName() As String
        Set(ByVal value As String)
            c_sClass = value.Trim
            If c_sClass.Length > 20 Then
                c_sClass = c_sClass.Substring(0, 20)
            End If
        End Set
    End Property
    Public WriteOnly Property ProcedureName() As String
        Set(ByVal value As String)
            c_sProcName = value.Trim
            If c_sProcName.Length > 20 Then
                c_sProcName = c_sProcName.Substring(0, 20)
            End If
        End Set
    End Property
    Public WriteOnly Property SqlStatement() As String
        Set(ByVal value As String)
            c_sSqlStatement = value.Trim
            If c_sSqlStatement.Length > 8000 Then
                c_sSqlStatement = c_sSqlStatement.Substring(0, 8000)
            End If
        End Set
    End Property
    Public WriteOnly Property ErrorMessage() As String
        Set(ByVal value As String)
            c_sErrorMsg = value.Trim
            If c_sErrorMsg.Length > 8000 Then
                c_sErrorMsg = c_sErrorMsg.Substring(0, 8000)
            End If
        End Set
    End Property
    Public WriteOnly Property ExtraInfo() As String
        Set(ByVal value As String)
            c_sExtraInfo = value.Trim
            If c_sExtraInfo.Length > 8000 Then
                c_sExtraInfo = c_sExtraInfo.Substring(0, 8000)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 without writing when logging is off. The SAP and HANA system types are delegated
    ''' to SAPInsert. Any other system type goes to SQL Server through c_sConnectionString. The
    ''' result is -1 with the message in sRntErrMsg when building the parameters or running the
    ''' command throws.
    ''' </summary>
    Public Function Insert(Optional ByRef sRntErrMsg As String = "") As Integer
        Dim iRet As Integer = 0
        If Not g_bWriteErrorLog Then Return iRet
        If c_oSystemType = TrxEnums.SystemType.SAP Or c_oSystemType = TrxEnums.SystemType.HANA Then
            Return SAPInsert(sRntErrMsg)
        End If
        Try
            Using oConn As New SqlConnection
                oConn.ConnectionString = c_sConnectionString
                Using oCmd As New SqlCommand

                    oConn.Open()
                    oCmd.Connection = oConn
                    oCmd.CommandText = GetInsertSQL()
                    iRet = AssignFieldProperties(oCmd.Parameters, sRntErrMsg)
                    ' Returning from inside the Using blocks still disposes the command and the
                    ' connection.
                    If iRet <> 0 Then Return iRet
                    Dim iRows As Short = oCmd.ExecuteNonQuery

                End Using
            End Using
        Catch ex As Exception
            iRet = -1
            sRntErrMsg = ex.Message
        End Try
        Return iRet
    End Function
    ''' <summary>
    ''' The HANA branch uses a SqlCommand only to hold the insert text and its parameters, then
    ''' executes the HANA command against the shared connection. The other branch mirrors Insert's
    ''' SQL Server path.
    ''' </summary>
    Public Function SAPInsert(ByRef sRtnErrMsg As String) As Integer


        Dim iRet As Integer = 0
        If Not g_bWriteErrorLog Then Return iRet

        Try
            If c_SAPDBType = TrxEnums.SAPDBType.HANA Then
                Dim oSqlCmd As New System.Data.SqlClient.SqlCommand
                Dim oHANACmd

                'get the Hana command object 
                oHANACmd = GetNewHANACommand(iRet, sRtnErrMsg)
                If iRet <> 0 Then Return iRet
                oHANACmd.Connection = c_oHANAConnection

                oSqlCmd.CommandText = GetInsertSQL()

                ' The HANA connection object is reused across calls, so it is opened only when it
                ' is not already open.
                If oHANACmd.Connection.State <> ConnectionState.Open Then
                    oHANACmd.Connection.Open()
                End If
                iRet = AssignFieldProperties(oSqlCmd.Parameters, sRtnErrMsg)
                If iRet <> 0 Then Return iRet
                ConvertHANACommandObject(oSqlCmd, oHANACmd)
                Dim iRows As Short = oHANACmd.ExecuteNonQuery
                'need to release the connection after each command 
                c_oHANAConnection.Close()
            Else
                Using oConn As New SqlConnection
                    oConn.ConnectionString = c_sConnectionString
                    oConn.Open()
                    Using oCmd As New SqlCommand

                        oCmd.Connection = oConn
                        oCmd.CommandText = GetInsertSQL()
                        iRet = AssignFieldProperties(oCmd.Parameters, sRtnErrMsg)
                        If iRet <> 0 Then Return iRet
                        Dim iRows As Short = oCmd.ExecuteNonQuery

                    End Using
                End Using
            End If
        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRet = -1
        Finally
            ' This runs on success and on failure, so every HANA call ends with the shared
            ' connection closed, including when parameter setup returned early.
            If c_SAPDBType = TrxEnums.SAPDBType.HANA Then
                'need to release the connection after each command 
                c_oHANAConnection.Close()


            End If
        End Try
        Return iRet
    End Function
    ''' <summary>
    ''' File.AppendText creates the file if it does not exist; the data is written between two lines
    ''' that each hold a single space. The result is True only when every write and the close
    ''' succeed.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objWriter As System.IO.StreamWriter
        Try
            Dim fi As New System.IO.FileInfo(FullPath)
            objWriter = System.IO.File.AppendText(FullPath)

            objWriter.WriteLine(" ")
            objWriter.Write(strData)
            objWriter.WriteLine(" ")
            objWriter.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
        Return bAns
    End Function
    ''' <summary>
    ''' The collection is cleared first so the parameter names are never added twice to the same
    ''' command. The names must match the placeholders in GetInsertSQL. The result is 0 unless
    ''' adding a parameter throws.
    ''' </summary>
    Private Function AssignFieldProperties(ByRef oParamColl As System.Data.SqlClient.SqlParameterCollection, ByRef sRtnErrMsg As String) As Integer
        Try
            oParamColl.Clear()

            oParamColl.Add("@TrxDate", SqlDbType.DateTime, 8).Value = c_dtTrxDate
            oParamColl.Add("@OrderNo", SqlDbType.Char, 8).Value = c_sOrderNo
            oParamColl.Add("@ItemNo", SqlDbType.Char, 30).Value = c_sItemNo
            oParamColl.Add("@TrxQty", SqlDbType.Decimal, 9).Value = c_dTrxQty
            oParamColl.Add("@Object", SqlDbType.Char, 20).Value = c_sObject
            oParamColl.Add("@Class", SqlDbType.Char, 20).Value = c_sClass
            oParamColl.Add("@ProcName", SqlDbType.Char, 20).Value = c_sProcName
            oParamColl.Add("@SqlStatement", SqlDbType.VarChar, 8000).Value = c_sSqlStatement
            oParamColl.Add("@ErrorMsg", SqlDbType.VarChar, 8000).Value = c_sErrorMsg
            oParamColl.Add("@ExtraInfo", SqlDbType.VarChar, 8000).Value = c_sExtraInfo
            oParamColl.Add("@Line_No", SqlDbType.SmallInt, 2).Value = c_iLine_no
            oParamColl.Add("@Trx_id", SqlDbType.Int, 4).Value = c_iTrx_id

        Catch ex As Exception
            AssignFieldProperties = -1
            sRtnErrMsg = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' The same text serves both the SqlClient path and the HANA path, so any column added here
    ''' also needs a matching parameter in AssignFieldProperties.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim sSQL As New StringBuilder
        sSQL.AppendLine("INSERT INTO WiErrLog(TrxDate, OrderNo, ItemNo, TrxQty, Object, ")
        sSQL.AppendLine("Class, ProcName, SqlStatement, ErrorMsg, ExtraInfo,")
        sSQL.AppendLine("Line_No, Trx_id)")
        sSQL.AppendLine("VALUES(@TrxDate, @OrderNo, @ItemNo, @TrxQty, @Object, ")
        sSQL.AppendLine("@Class, @ProcName, @SqlStatement, @ErrorMsg, @ExtraInfo,")
        sSQL.AppendLine("@Line_No, @Trx_id)")
        Return sSQL.ToString
    End Function

    Friend Sub CreateQueries()

    End Sub
    Private Function CreateTable(ByRef sRtnErrMsg As String) As Integer

    End Function


#Region "Disposing"
    Private trxCommon As New TrxCommon
    ''' <summary>
    ''' No resources are released here; the method only records that disposal has happened.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
            End If
        End If
        disposedValue = True
    End Sub

    Private disposedValue As Boolean = False ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
