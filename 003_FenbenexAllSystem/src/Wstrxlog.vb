' Maps one row of the wstrxlog table onto a COM-visible object with nullable fields, and offers
' parameterized Insert, Read, Update and Delete through the SqlProcessor of the ConnectionInfo
' handed to Connection, which has to be called before any of them. Callers set properties and then
' call Insert or Update, or call Read to load a row by ID into the fields. Update first reads the
' existing row with c_bIsUpdate set, so ResetVariables is skipped: any property the caller already
' set is kept, only unset fields are filled from the row, and then every field is written back.
' Each public database method returns 0 on success or a nonzero code on failure, with the reason
' in sRtnErrMsg prefixed by the class and method names.
Option Strict Off
Option Explicit On

''' <summary>
''' The three GUIDs fix the COM class, interface and events identities, so COM clients keep binding
''' to the same identity across builds.
''' </summary>
<Microsoft.VisualBasic.ComClass("4b351106-8865-4fa6-87a8-71a638bd6aaa", "8e10623b-2014-4631-a152-342c93ed2a16", "4a29ea38-352e-41a7-aa3f-19a3f696db8a")> Public Class Wstrxlog
    Implements IDisposable
#Region "WSTxnLog -- Constant Declarations"
    ''' <summary>
    ''' These constants repeat the GUIDs in the ComClass attribute, so both must be changed
    ''' together.
    ''' </summary>
    Public Const ClassId As String = "4b351106-8865-4fa6-87a8-71a638bd6aaa"
    Public Const InterfaceId As String = "8e10623b-2014-4631-a152-342c93ed2a16"
    Public Const EventsId As String = "4a29ea38-352e-41a7-aa3f-19a3f696db8a"
    ''' <summary>
    ''' Set only by Connection. Every database method dereferences it, so a call made before
    ''' Connection raises a null reference that the method's Try turns into -1. Dispose does not
    ''' release it, so ownership stays with the caller.
    ''' </summary>
    Private c_oDataConnection As ConnectionInfo
#End Region
#Region "Class Member Variable Declarations"
    ''' <summary>
    ''' Nothing in a nullable field means "not set". AssignClassProperties fills only fields that
    ''' are Nothing, and AssignFieldProperties turns Nothing into a default or a NULL parameter.
    ''' </summary>
    Private c_dtTrxDate As DateTime?
    Private c_bIsError As Boolean?
    ''' <summary>
    ''' vbNullString is Nothing, so the string fields start out unset, the same state ResetVariables
    ''' leaves them in.
    ''' </summary>
    Private c_sOrderType As String = vbNullString
    Private c_sOrderNo As String = vbNullString
    Private c_iLine_No As Short?
    Private c_iSeqNo As Short?
    Private c_sItemNo As String = vbNullString
    Private c_sLoc As String = vbNullString
    Private c_sBinNo As String = vbNullString
    Private c_sSerLot As String = vbNullString
    Private c_dTrxQty As Decimal?
    Private c_sUserName As String = vbNullString
    Private c_sApplication As String = vbNullString
    Private c_sProcess As String = vbNullString
    Private c_sObjectName As String = vbNullString
    Private c_sClassName As String = vbNullString
    Private c_sMethodName As String = vbNullString
    Private c_sSqlStatement As String = vbNullString
    Private c_sMessage As String = vbNullString
    Private c_sExtraInfo As String = vbNullString
    Private c_iTrx_id As Integer?
    ''' <summary>
    ''' Filled only from the record_id column during Read. Insert and Update never bind it; Update
    ''' targets the row through its iId argument instead.
    ''' </summary>
    Private c_iID As Integer?
    Private c_oDateTimeFunc As DateTimeFunctions = New DateTimeFunctions
    ''' <summary>
    ''' True only while Update is running, so the nested Read keeps the values the caller set
    ''' instead of clearing them.
    ''' </summary>
    Private c_bIsUpdate As Boolean = False
#End Region
#Region "Class Property Declarations"
    ''' <summary>
    ''' When this is left as Nothing or set to 1753-01-01, Insert and Update write the current time
    ''' instead.
    ''' </summary>
    Public Property TrxDate() As DateTime?
        Get
            Return c_dtTrxDate
        End Get
        Set(ByVal Value As DateTime?)
            c_dtTrxDate = Value
        End Set
    End Property

    ''' <summary>
    ''' When this is Nothing, Insert and Update write 0 (false).
    ''' </summary>
    Public Property IsError() As Boolean?
        Get
            Return c_bIsError
        End Get
        Set(ByVal Value As Boolean?)
            c_bIsError = Value
        End Set
    End Property

    Public Property OrderType() As String
        Get
            Return c_sOrderType
        End Get
        Set(ByVal Value As String)
            c_sOrderType = Value
        End Set
    End Property

    Public Property OrderNo() As String
        Get
            Return c_sOrderNo
        End Get
        Set(ByVal Value As String)
            c_sOrderNo = Value
        End Set
    End Property

    Public Property Line_No() As Short?
        Get
            Return c_iLine_No
        End Get
        Set(ByVal Value As Short?)
            c_iLine_No = Value
        End Set
    End Property

    Public Property SeqNo() As Short?
        Get
            Return c_iSeqNo
        End Get
        Set(ByVal Value As Short?)
            c_iSeqNo = Value
        End Set
    End Property

    Public Property ItemNo() As String
        Get
            Return c_sItemNo
        End Get
        Set(ByVal Value As String)
            c_sItemNo = Value
        End Set
    End Property

    Public Property Loc() As String
        Get
            Return c_sLoc
        End Get
        Set(ByVal Value As String)
            c_sLoc = Value
        End Set
    End Property

    Public Property BinNo() As String
        Get
            Return c_sBinNo
        End Get
        Set(ByVal Value As String)
            c_sBinNo = Value
        End Set
    End Property

    Public Property SerLot() As String
        Get
            Return c_sSerLot
        End Get
        Set(ByVal Value As String)
            c_sSerLot = Value
        End Set
    End Property

    ''' <summary>
    ''' When this is Nothing, it is written as NULL, whereas Line_No and SeqNo are written as 0.
    ''' </summary>
    Public Property TrxQty() As Decimal?
        Get
            Return c_dTrxQty
        End Get
        Set(ByVal Value As Decimal?)
            c_dTrxQty = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return c_sUserName
        End Get
        Set(ByVal Value As String)
            c_sUserName = Value
        End Set
    End Property

    Public Property Application() As String
        Get
            Return c_sApplication
        End Get
        Set(ByVal Value As String)
            c_sApplication = Value
        End Set
    End Property

    Public Property Process() As String
        Get
            Return c_sProcess
        End Get
        Set(ByVal Value As String)
            c_sProcess = Value
        End Set
    End Property

    Public Property ObjectName() As String
        Get
            Return c_sObjectName
        End Get
        Set(ByVal Value As String)
            c_sObjectName = Value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            Return c_sClassName
        End Get
        Set(ByVal Value As String)
            c_sClassName = Value
        End Set
    End Property

    Public Property MethodName() As String
        Get
            Return c_sMethodName
        End Get
        Set(ByVal Value As String)
            c_sMethodName = Value
        End Set
    End Property

    Public Property SqlStatement() As String
        Get
            Return c_sSqlStatement
        End Get
        Set(ByVal Value As String)
            c_sSqlStatement = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return c_sMessage
        End Get
        Set(ByVal Value As String)
            c_sMessage = Value
        End Set
    End Property

    Public Property ExtraInfo() As String
        Get
            Return c_sExtraInfo
        End Get
        Set(ByVal Value As String)
            c_sExtraInfo = Value
        End Set
    End Property

    Public Property Trx_id() As Integer?
        Get
            Return c_iTrx_id
        End Get
        Set(ByVal Value As Integer?)
            c_iTrx_id = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by Read from the row's ID. Assigning it has no effect on which row Update or Delete
    ''' touches.
    ''' </summary>
    Public Property ID() As Integer?
        Get
            Return c_iID
        End Get
        Set(ByVal Value As Integer?)
            c_iID = Value
        End Set
    End Property
#End Region
#Region "Private Functions"
    ''' <summary>
    ''' Binds all 21 named parameters used by GetInsertSQL and GetUpdateSQL from the current fields
    ''' and returns 0, or -1 with a message if building a parameter throws.
    ''' </summary>
    Private Function AssignFieldProperties(ByRef oParamColl As SqlClient.SqlParameterCollection, _
                                           ByRef sRtnErrMsg As String) As Integer

        AssignFieldProperties = 0

        Try

            ' Clearing first means anything the caller needs beyond these parameters, such as
            ' Update's @Id, has to be added after this call.
            oParamColl.Clear()

            ' Nothing coalesces to 1753-01-01, which fails the inequality, so the current time is
            ' used. Example: a row read with a NULL TrxDate is held as 1753-01-01 and is written
            ' back by Update as DateTime.Now; a set date such as 2 March stays as given.
            oParamColl.Add("@TrxDate", SqlDbType.DateTime, 8).Value = If(If(c_dtTrxDate, New DateTime(1753, 1, 1)) <> New DateTime(1753, 1, 1), c_dtTrxDate, DateTime.Now)

            ' A Nothing flag becomes 0, which the Bit parameter stores as false.
            oParamColl.Add("@IsError", SqlDbType.Bit).Value = If(c_bIsError.HasValue, c_bIsError, 0)

            ' VB string comparison treats Nothing and "" as equal, so both an unset field and an
            ' empty string are sent as DBNull. A NULL column that Read turned into "" is therefore
            ' written back as NULL.
            oParamColl.Add("@OrderType", SqlDbType.VarChar, 1).Value = If(c_sOrderType <> vbNullString, _
                                                            c_sOrderType, _
                                                            System.DBNull.Value)

            oParamColl.Add("@OrderNo", SqlDbType.VarChar, 8).Value = If(c_sOrderNo <> vbNullString, _
                                                            c_sOrderNo, _
                                                            System.DBNull.Value)

            ' Line_No and SeqNo default to 0 rather than NULL when unset.
            oParamColl.Add("@Line_No", SqlDbType.SmallInt, 2).Value = If(c_iLine_No.HasValue, c_iLine_No, 0)

            oParamColl.Add("@SeqNo", SqlDbType.SmallInt, 2).Value = If(c_iSeqNo.HasValue, c_iSeqNo, 0)

            oParamColl.Add("@ItemNo", SqlDbType.VarChar, 30).Value = If(c_sItemNo <> vbNullString, _
                                                            c_sItemNo, _
                                                            System.DBNull.Value)

            oParamColl.Add("@Loc", SqlDbType.VarChar, 3).Value = If(c_sLoc <> vbNullString, _
                                                      c_sLoc, _
                                                      System.DBNull.Value)

            oParamColl.Add("@BinNo", SqlDbType.VarChar, 8).Value = If(c_sBinNo <> vbNullString, _
                                                         c_sBinNo, _
                                                         System.DBNull.Value)

            oParamColl.Add("@SerLot", SqlDbType.VarChar, 15).Value = If(c_sSerLot <> vbNullString, _
                                                           c_sSerLot, _
                                                           System.DBNull.Value)

            ' Unlike the other numeric fields, an unset quantity is sent as NULL.
            oParamColl.Add("@TrxQty", SqlDbType.Decimal, 9).Value = If(c_dTrxQty.HasValue, c_dTrxQty, System.DBNull.Value)

            oParamColl.Add("@UserName", SqlDbType.VarChar, 50).Value = If(c_sUserName <> vbNullString, _
                                                         c_sUserName, _
                                                         System.DBNull.Value)

            oParamColl.Add("@Application", SqlDbType.VarChar, 50).Value = If(c_sApplication <> vbNullString, _
                                                            c_sApplication, _
                                                            System.DBNull.Value)

            oParamColl.Add("@Process", SqlDbType.VarChar, 60).Value = If(c_sProcess <> vbNullString, _
                                                        c_sProcess, _
                                                            System.DBNull.Value)

            oParamColl.Add("@ObjectName", SqlDbType.VarChar, 254).Value = If(c_sObjectName <> vbNullString, _
                                                            c_sObjectName, _
                                                            System.DBNull.Value)

            oParamColl.Add("@ClassName", SqlDbType.VarChar, 60).Value = If(c_sClassName <> vbNullString, _
                                                           c_sClassName, _
                                                            System.DBNull.Value)

            oParamColl.Add("@MethodName", SqlDbType.VarChar, 60).Value = If(c_sMethodName <> vbNullString, _
                                                            c_sMethodName, _
                                                            System.DBNull.Value)

            oParamColl.Add("@SqlStatement", SqlDbType.VarChar, 8000).Value = If(c_sSqlStatement <> vbNullString, _
                                                            c_sSqlStatement, _
                                                            System.DBNull.Value)

            oParamColl.Add("@Message", SqlDbType.VarChar, 8000).Value = If(c_sMessage <> vbNullString, _
                                                           c_sMessage, _
                                                            System.DBNull.Value)

            oParamColl.Add("@ExtraInfo", SqlDbType.VarChar, 8000).Value = If(c_sExtraInfo <> vbNullString, _
                                                            c_sExtraInfo, _
                                                            System.DBNull.Value)

            ' The nullable coalesce sends 0 when Trx_id is Nothing.
            oParamColl.Add("@Trx_id", SqlDbType.Int, 4).Value = If(c_iTrx_id, New Integer?(0))


        Catch ex As Exception

            ' Parameters bound before the failure stay in the collection; each caller returns at
            ' once, so the command is never executed.
            sRtnErrMsg = "AssignFieldProperties: " & ex.Message
            AssignFieldProperties = -1

        End Try

    End Function

    ''' <summary>
    ''' Copies a fetched row into only those fields that are still Nothing. After ResetVariables
    ''' that means every field, but during Update the caller's values win over the stored ones.
    ''' </summary>
    Private Function AssignClassProperties(ByVal drDataRow As DataRow, _
                                           ByRef sRtnErrMsg As String) As Integer

        AssignClassProperties = 0

        Try

            ' The double negative means "if still Nothing". The same pattern guards each nullable
            ' field below.
            If Not c_dtTrxDate IsNot Nothing Then
                ' A NULL date is stored as 1753-01-01, which AssignFieldProperties later treats as
                ' unset.
                c_dtTrxDate = If(IsDBNull(drDataRow("TrxDate")), _
                                                         New DateTime(1753, 1, 1), _
                                                           CDate(drDataRow("TrxDate")))
            End If

            If Not c_bIsError IsNot Nothing Then
                c_bIsError = If(IsDBNull(drDataRow("IsError")), _
                                                         New Boolean?(False), _
                                                           CBool(drDataRow("IsError")))
            End If

            ' DBNull.ToString yields "", so a NULL string column becomes an empty string here
            ' rather than staying Nothing.
            If c_sOrderType Is Nothing Then
                c_sOrderType = drDataRow("OrderType").ToString
            End If

            If c_sOrderNo Is Nothing Then
                c_sOrderNo = drDataRow("OrderNo").ToString
            End If

            If Not c_iLine_No IsNot Nothing Then
                ' The value passes through Integer before Short. A stored value outside the Short
                ' range throws, and the Catch returns -1.
                c_iLine_No = If(IsDBNull(drDataRow("Line_No")), _
                                                         0S, _
                                                           CShort(CInt(drDataRow("Line_No"))))
            End If

            If Not c_iSeqNo IsNot Nothing Then
                c_iSeqNo = If(IsDBNull(drDataRow("SeqNo")), _
                                                         0S, _
                                                           CShort(CInt(drDataRow("SeqNo"))))
            End If

            If c_sItemNo Is Nothing Then
                c_sItemNo = drDataRow("ItemNo").ToString
            End If

            If c_sLoc Is Nothing Then
                c_sLoc = drDataRow("Loc").ToString
            End If

            If c_sBinNo Is Nothing Then
                c_sBinNo = drDataRow("BinNo").ToString
            End If

            If c_sSerLot Is Nothing Then
                c_sSerLot = drDataRow("SerLot").ToString
            End If

            If Not c_dTrxQty IsNot Nothing Then
                c_dTrxQty = If(IsDBNull(drDataRow("TrxQty")), _
                                                         Convert.ToDecimal(0), _
                                                           CDec(drDataRow("TrxQty")))
            End If

            If c_sUserName Is Nothing Then
                c_sUserName = drDataRow("UserName").ToString
            End If

            If c_sApplication Is Nothing Then
                c_sApplication = drDataRow("Application").ToString
            End If

            If c_sProcess Is Nothing Then
                c_sProcess = drDataRow("Process").ToString
            End If

            If c_sObjectName Is Nothing Then
                c_sObjectName = drDataRow("ObjectName").ToString
            End If

            If c_sClassName Is Nothing Then
                c_sClassName = drDataRow("ClassName").ToString
            End If

            If c_sMethodName Is Nothing Then
                c_sMethodName = drDataRow("MethodName").ToString
            End If

            If c_sSqlStatement Is Nothing Then
                c_sSqlStatement = drDataRow("SqlStatement").ToString
            End If

            If c_sMessage Is Nothing Then
                c_sMessage = drDataRow("Message").ToString
            End If

            If c_sExtraInfo Is Nothing Then
                c_sExtraInfo = drDataRow("ExtraInfo").ToString
            End If

            ' The 0S literal is a Short zero that widens to the Integer field.
            If Not c_iTrx_id IsNot Nothing Then
                c_iTrx_id = If(IsDBNull(drDataRow("Trx_id")), _
                                                         0S, _
                                                           CInt(drDataRow("Trx_id")))
            End If

            If Not c_iID IsNot Nothing Then
                ' record_id is the alias GetReadSQL gives the table's ID column.
                c_iID = If(IsDBNull(drDataRow("record_id")), _
                                                    0S, _
                                                    CInt(drDataRow("record_id")))
            End If

        Catch ex As Exception

            ' Fields already assigned before the failing column keep their new values.
            sRtnErrMsg = "AssignClassProperties: " & ex.Message
            AssignClassProperties = -1

        End Try

    End Function

    ''' <summary>
    ''' Insert and Update call this before binding parameters and stop on any nonzero result. As
    ''' written it returns 0 without looking at its arguments.
    ''' </summary>
    Private Function CheckRules(ByVal bInTransaction As Boolean, _
                                ByRef sRtnErrMsg As String) _
                                As Integer

        CheckRules = 0

        'Rule Verification Section
        'Make sure that any Business rules that must be obeyed have been verified
        'before allowing the changes to be processed
        'Set iReturnValue = -1 if a BR has been violated

        Return CheckRules

    End Function

#End Region

    ''' <summary>
    ''' Only the reference is stored, and the method always returns 0, so nothing here checks that
    ''' the connection is usable.
    ''' </summary>
    Public Function Connection(ByRef oDataConnection As ConnectionInfo) As Integer

        c_oDataConnection = oDataConnection

        Return 0

    End Function
#Region "Database I/O Functions"
    ''' <summary>
    ''' Writes the current fields as a new row. The ID column is not in the insert list, and c_iID
    ''' is left as it was. Fields are not cleared afterwards, so a second Insert repeats the same
    ''' values unless the caller resets or changes them.
    ''' </summary>
    Public Function Insert(ByVal bInTransaction As Boolean, _
                            ByRef sRtnErrMsg As String) _
                            As Integer

        Dim iReturn As Integer = 0
        Dim sSql As String = String.Empty

        Try

            Using oCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

                ' The command text is set before binding, so AssignFieldProperties can add its
                ' parameters to the same command.
                oCommand.CommandText = GetInsertSQL()

                Dim oParamColl As SqlClient.SqlParameterCollection = oCommand.Parameters

                iReturn = CheckRules(bInTransaction, sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Insert: " & sRtnErrMsg
                    Return iReturn
                End If

                iReturn = AssignFieldProperties(oParamColl, sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Insert: " & sRtnErrMsg
                    Return iReturn
                End If

                ' ProcessSQL returns a result code that is passed back unchanged when nonzero;
                ' bInTransaction is forwarded so the processor can run the statement inside an
                ' open transaction.
                iReturn = c_oDataConnection.SqlProcessor.ProcessSQL(oCommand, _
                                                                    bInTransaction, _
                                                                    sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Insert: " & sRtnErrMsg
                    Return iReturn
                End If

            End Using

        Catch ex As Exception

            ' Exceptions, including a missing connection, are reported as -1 with the exception
            ' message.
            sRtnErrMsg = "Wstrxlog: Insert: " & ex.Message
            iReturn = -1

        End Try

        Insert = iReturn

    End Function

    ''' <summary>
    ''' Loads the row whose ID equals iId, returns it in oRtnDataRow, and sets bRtnRecordFound. When
    ''' the row is found, the fields are filled from it.
    ''' </summary>
    Public Function Read(ByVal iId As Integer, _
                         ByVal bInTransaction As Boolean, _
                         ByRef bRtnRecordFound As Boolean, _
                         ByRef oRtnDataRow As DataRow, _
                         ByRef sRtnErrMsg As String) _
                         As Integer

        Dim iReturn As Integer = 0

        Try

            ' Under Option Strict Off, the Integer is converted to text for this check.
            If String.IsNullOrWhiteSpace(iId) Then

                sRtnErrMsg = "Id cannot be blank"
                Return -1

            End If

            ' Clearing first makes a plain Read replace every field. During Update the flag skips
            ' this, so the caller's values survive.
            If Not c_bIsUpdate Then ResetVariables()

            Using oCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

                oCommand.CommandText = GetReadSQL()

                ' The parameter is typed Int to match the ID column compared in GetReadSQL.
                oCommand.Parameters.Add("@Id", SqlDbType.Int, 4).Value = iId

                ' ReturnSingleRow fills oRtnDataRow and bRtnRecordFound and returns a result code;
                ' nonzero is passed back with this method's prefix.
                iReturn = c_oDataConnection.SqlProcessor.ReturnSingleRow(oCommand, _
                                                                         bInTransaction, _
                                                                         oRtnDataRow, _
                                                                         bRtnRecordFound, _
                                                                         sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Read: " & sRtnErrMsg
                    Return iReturn
                End If

                ' When no row matches, the fields stay as cleared (or as set, inside Update) and
                ' the method still returns 0, so callers must test bRtnRecordFound.
                If bRtnRecordFound Then

                    ' Copies the row into the fields that are still Nothing.
                    iReturn = AssignClassProperties(oRtnDataRow, sRtnErrMsg)
                    If iReturn <> 0 Then
                        sRtnErrMsg = "Wstrxlog: Read: " & sRtnErrMsg
                        Return iReturn
                    End If

                End If

            End Using

        Catch ex As Exception

            sRtnErrMsg = "Wstrxlog: Read: " & ex.Message
            iReturn = -1

        End Try

        Read = iReturn

    End Function

    ''' <summary>
    ''' Overwrites every column of row iId by merging: fields the caller set keep their values, and
    ''' unset ones take the stored values from the nested Read. If no row has that ID, it returns 0
    ''' without writing anything.
    ''' </summary>
    Public Function Update(ByVal iId As Integer, _
                           ByVal bInTransaction As Boolean, _
                           ByRef sRtnErrMsg As String) _
                           As Integer
        Dim iReturn As Integer = 0
        Dim oParamColl As SqlClient.SqlParameterCollection
        Dim bRecordFound As Boolean = False
        Dim oRowReturn As DataRow = Nothing

        Try

            If String.IsNullOrWhiteSpace(iId) Then

                sRtnErrMsg = "Id cannot be blank"
                Return -1

            End If

            'Set Flag to indicate variables are not to be initialized 
            c_bIsUpdate = True

            'Get existing record
            iReturn = Read(iId, bInTransaction, bRecordFound, oRowReturn, sRtnErrMsg)
            ' A failed Read already carries the "Wstrxlog: Read: " prefix, so the message reads
            ' "Wstrxlog: Update: Wstrxlog: Read: ...".
            If iReturn <> 0 Then
                sRtnErrMsg = "Wstrxlog: Update: " & sRtnErrMsg
                Return iReturn
            End If

            'If Record Found is false Then Exit function
            If Not bRecordFound Then Return iReturn

            ' The row exists at this point, and the fields now hold the merged values.
            Using oCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

                oCommand.CommandText = GetUpdateSQL()

                oParamColl = oCommand.Parameters

                ' Rules are checked only after the merge, so they see the values that will be
                ' written.
                iReturn = CheckRules(bInTransaction, sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Update: " & sRtnErrMsg
                    Return iReturn
                End If

                ' Binding clears the parameter collection, so @Id is added after this call.
                iReturn = AssignFieldProperties(oParamColl, sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Update: " & sRtnErrMsg
                    Return iReturn
                End If

                'Get record primary key from collection object
                oParamColl.Add("@Id", SqlDbType.Int, 4).Value = iId

                ' The UPDATE is sent through the same SqlProcessor and transaction setting as the
                ' Read that preceded it.
                iReturn = c_oDataConnection.SqlProcessor.ProcessSQL(oCommand, _
                                                                    bInTransaction, _
                                                                    sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Update: " & sRtnErrMsg
                    Return iReturn
                End If

            End Using

        Catch ex As Exception

            ' The Finally that follows clears c_bIsUpdate on every path, including the early
            ' returns, so a later stand-alone Read resets fields again.
            sRtnErrMsg = "Wstrxlog: Update: " & ex.Message
            iReturn = -1

        Finally

            'Reset flag 
            c_bIsUpdate = False

        End Try

        ' Reached with 0 after a successful write, or with the error code from the Catch.
        Update = iReturn

    End Function

    ''' <summary>
    ''' Issues the DELETE without checking that the row exists first, and leaves the fields
    ''' untouched.
    ''' </summary>
    Public Function Delete(ByVal iId As Integer, _
                           ByVal bInTransaction As Boolean, _
                           ByRef sRtnErrMsg As String) _
                           As Integer

        Dim iReturn As Integer = 0

        Try

            If String.IsNullOrWhiteSpace(iId) Then

                sRtnErrMsg = "Id cannot be blank"

                Return -1

            End If

            Using oCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand

                oCommand.CommandText = GetDeleteSQL()

                oCommand.Parameters.Add("@Id", SqlDbType.Int, 4).Value = iId

                ' Whatever result code ProcessSQL reports for the delete is passed back as the
                ' return value.
                iReturn = c_oDataConnection.SqlProcessor.ProcessSQL(oCommand, _
                                                                    bInTransaction, _
                                                                    sRtnErrMsg)
                If iReturn <> 0 Then
                    sRtnErrMsg = "Wstrxlog: Delete: " & sRtnErrMsg
                    Return iReturn
                End If

            End Using

        Catch ex As Exception

            sRtnErrMsg = "Wstrxlog: Delete: " & ex.Message
            iReturn = -1

        End Try

        Delete = iReturn

    End Function
#End Region
#Region "Reset Property Variables"
    ''' <summary>
    ''' Sets every field to Nothing, so the next Read fills all of them. Callers who want a fresh
    ''' Insert after a Read or an earlier Insert call this first; otherwise the old values carry
    ''' over.
    ''' </summary>
    Public Sub ResetVariables()

        c_dtTrxDate = Nothing
        c_bIsError = Nothing
        c_sOrderType = Nothing
        c_sOrderNo = Nothing
        c_iLine_No = Nothing
        c_iSeqNo = Nothing
        c_sItemNo = Nothing
        c_sLoc = Nothing
        c_sBinNo = Nothing
        c_sSerLot = Nothing
        c_dTrxQty = Nothing
        c_sUserName = Nothing
        c_sApplication = Nothing
        c_sProcess = Nothing
        c_sObjectName = Nothing
        c_sClassName = Nothing
        c_sMethodName = Nothing
        c_sSqlStatement = Nothing
        c_sMessage = Nothing
        c_sExtraInfo = Nothing
        c_iTrx_id = Nothing
        c_iID = Nothing

    End Sub

#End Region
#Region "SQL Builder Functions"

    ''' <summary>
    ''' Columns and parameter names follow the same order as AssignFieldProperties, though binding
    ''' is by name. ID is left out of the list.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim sSql As String = String.Empty

        sSql = "INSERT INTO wstrxlog " & vbCrLf & _
"         (" & vbCrLf & _
"             TrxDate" & vbCrLf & _
"            ,IsError " & vbCrLf & _
"            ,OrderType " & vbCrLf & _
"            ,OrderNo " & vbCrLf & _
"            ,Line_No " & vbCrLf & _
"            ,SeqNo " & vbCrLf & _
"            ,ItemNo " & vbCrLf & _
"            ,Loc " & vbCrLf & _
"            ,BinNo " & vbCrLf & _
"            ,SerLot " & vbCrLf & _
"            ,TrxQty " & vbCrLf & _
"            ,UserName " & vbCrLf & _
"            ,Application " & vbCrLf & _
"            ,Process " & vbCrLf & _
"            ,ObjectName " & vbCrLf & _
"            ,ClassName " & vbCrLf & _
"            ,MethodName " & vbCrLf & _
"            ,SqlStatement " & vbCrLf & _
"            ,Message " & vbCrLf & _
"            ,ExtraInfo " & vbCrLf & _
"            ,Trx_id " & vbCrLf & _
"         ) " & vbCrLf & _
"         VALUES" & vbCrLf & _
"         (" & vbCrLf & _
"             @TrxDate " & vbCrLf & _
"            ,@IsError " & vbCrLf & _
"            ,@OrderType " & vbCrLf & _
"            ,@OrderNo " & vbCrLf & _
"            ,@Line_No " & vbCrLf & _
"            ,@SeqNo " & vbCrLf & _
"            ,@ItemNo " & vbCrLf & _
"            ,@Loc " & vbCrLf & _
"            ,@BinNo " & vbCrLf & _
"            ,@SerLot " & vbCrLf & _
"            ,@TrxQty " & vbCrLf & _
"            ,@UserName " & vbCrLf & _
"            ,@Application " & vbCrLf & _
"            ,@Process " & vbCrLf & _
"            ,@ObjectName " & vbCrLf & _
"            ,@ClassName " & vbCrLf & _
"            ,@MethodName " & vbCrLf & _
"            ,@SqlStatement " & vbCrLf & _
"            ,@Message " & vbCrLf & _
"            ,@ExtraInfo " & vbCrLf & _
"            ,@Trx_id " & vbCrLf & _
"            ) "

        Return sSql

    End Function

    ''' <summary>
    ''' Aliasing ID as record_id is what AssignClassProperties reads to fill c_iID.
    ''' </summary>
    Private Function GetReadSQL() As String

        Dim sSql As String = String.Empty

        sSql = "SELECT  TrxDate " & vbCrLf & _
"           ,IsError " & vbCrLf & _
"           ,OrderType " & vbCrLf & _
"           ,OrderNo " & vbCrLf & _
"           ,Line_No " & vbCrLf & _
"           ,SeqNo " & vbCrLf & _
"           ,ItemNo " & vbCrLf & _
"           ,Loc " & vbCrLf & _
"           ,BinNo " & vbCrLf & _
"           ,SerLot " & vbCrLf & _
"           ,TrxQty " & vbCrLf & _
"           ,UserName " & vbCrLf & _
"           ,Application " & vbCrLf & _
"           ,Process " & vbCrLf & _
"           ,ObjectName " & vbCrLf & _
"           ,ClassName " & vbCrLf & _
"           ,MethodName " & vbCrLf & _
"           ,SqlStatement " & vbCrLf & _
"           ,Message " & vbCrLf & _
"           ,ExtraInfo " & vbCrLf & _
"           ,Trx_id " & vbCrLf & _
"           ,ID as record_id " & vbCrLf & _
"        FROM    wstrxlog " & vbCrLf & _
"        WHERE ID = @id "

        Return sSql

    End Function

    ''' <summary>
    ''' Every column is assigned, so fields left unset by the caller and absent from the stored row
    ''' are written as defaults or NULL.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim sSql As String = String.Empty

        sSql = "UPDATE wstrxlog " & vbCrLf & _
"        SET    TrxDate = @TrxDate " & vbCrLf & _
"              ,IsError = @IsError " & vbCrLf & _
"              ,OrderType = @OrderType " & vbCrLf & _
"              ,OrderNo = @OrderNo " & vbCrLf & _
"              ,Line_No = @Line_No " & vbCrLf & _
"              ,SeqNo = @SeqNo " & vbCrLf & _
"              ,ItemNo = @ItemNo " & vbCrLf & _
"              ,Loc = @Loc " & vbCrLf & _
"              ,BinNo = @BinNo " & vbCrLf & _
"              ,SerLot = @SerLot " & vbCrLf & _
"              ,TrxQty = @TrxQty " & vbCrLf & _
"              ,UserName = @UserName " & vbCrLf & _
"              ,Application = @Application " & vbCrLf & _
"              ,Process = @Process " & vbCrLf & _
"              ,ObjectName = @ObjectName " & vbCrLf & _
"              ,ClassName = @ClassName " & vbCrLf & _
"              ,MethodName = @MethodName " & vbCrLf & _
"              ,SqlStatement = @SqlStatement " & vbCrLf & _
"              ,Message = @Message " & vbCrLf & _
"              ,ExtraInfo = @ExtraInfo " & vbCrLf & _
"              ,Trx_id = @Trx_id " & vbCrLf & _
"        WHERE ID = @Id "

        Return sSql

    End Function

    Private Function GetDeleteSQL() As String

        Dim sSql As String = String.Empty

        sSql = "Delete FROM wstrxlog WHERE ID = @id "

        Return sSql

    End Function

#End Region
#Region " IDisposable Support "
    ' IDisposable
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Nothing managed is released here, since the connection is owned by the caller; the flag
        ' only records that Dispose ran.
        If Not Me.disposedValue Then

            If disposing Then

            End If

        End If

        Me.disposedValue = True

    End Sub

#Region " IDisposable Support "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Dispose has already run, so the garbage collector is told to skip finalization for this
        ' object.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
