' Keeps application settings as rows of the wssettings_sql table, each keyed by a setting group
' and a setting name and holding typed value columns. Connection must be called first, after
' SystemType is set, because that property decides whether a SqlConnection or a HANAProvider
' connection object is built. Methods report results through ByRef arguments plus an error string,
' and return 0 for success or -1 when an exception is caught. Validate and most Read overloads
' reload the shared c_oDataSet, which the ReturnValue methods then search, so a load must come
' before any lookup. ReadForPopSettings copies six fixed "ws Setup" rows into the cPopSettings
' object exposed by PopSettings. Insert, Update, Delete and Validate switch to HANAProvider
' commands under the HANA system type, while the Update* and Read methods use only the SQL Server
' connection.
Imports System.Data.SqlClient
Imports Fenbenex.Common

''' <summary>
''' Registers the class for COM using the three GUID constants below as its class, interface and
''' events identifiers.
''' </summary>
<ComClass(WsSettings.ClassId, WsSettings.InterfaceId, WsSettings.EventsId)>
Public Class WsSettings
    Implements IDisposable
    ''' <summary>
    ''' Column names of wssettings_sql, used as DataRow keys in ReadForPopSettings and as the column
    ''' argument callers pass to UpdateInteger; SettingsTypeLong also names the longvalue parameter
    ''' in Insert.
    ''' </summary>
    Public Const SettingsTypeString As String = "stringvalue"
    Public Const SettingsTypeLong As String = "longvalue"
    Public Const SettingsTypeInt As String = "intvalue"

#Region "COM GUIDs"
    ''' <summary>
    ''' COM registration depends on these fixed identifiers, so changing one gives the class a
    ''' different COM identity to existing clients.
    ''' </summary>
    Public Const ClassId As String = "fd0ab321-fe0b-4792-a94b-0df92ea35072"
    Public Const InterfaceId As String = "9d663bda-4850-4715-a329-e8d5be902aa7"
    Public Const EventsId As String = "a80db53c-7508-4ea6-b059-bf6f4c24c485"
#End Region

    ''' <summary>
    ''' Shared SQL Server connection created by Connection; each method opens it on demand, and most
    ''' close it again before returning, while the object itself is kept for reuse.
    ''' </summary>
    Private c_oADOConnection As SqlConnection
    ''' <summary>
    ''' Result of the most recent load by ReadForPopSettings, Validate or the Read overloads that
    ''' fill it; each load replaces it, ReturnValue searches it, and Dispose releases it.
    ''' </summary>
    Private c_oDataSet As DataSet

    ''' <summary>
    ''' Written into the valuetype column by Insert; the Update* helpers write their own literal
    ''' codes instead: 2 for string and double, 1 for combo and flag, and 0 or 3 for UpdateInteger.
    ''' </summary>
    Public Enum SettingDataType
        StringData = 2
        IntegerData = 1
    End Enum

    Private c_oPopSettings As cPopSettings
    ''' <summary>
    ''' Decides which connection Connection builds and which branch Insert, Update, Delete and
    ''' Validate take.
    ''' </summary>
    Private c_eSystemType As TrxEnums.SystemType
    Private c_eSAPDBType As TrxEnums.SAPDBType
    ''' <summary>
    ''' Declared without a type, so it is an Object, and every call on it is late bound; Connection
    ''' fills it from HANAProvider.
    ''' </summary>
    Private c_oHANAConnection
    Private c_oTrxCommon As New TrxCommon
    ''' <summary>
    ''' Schema name that Validate sends as "SET SCHEMA" on the HANA connection before its query.
    ''' </summary>
    Private c_sHanaCatalog As String = ""
    ''' <summary>
    ''' Friend, so only code in this assembly can construct the class; the settings holder starts
    ''' with its own defaults and no connection exists yet.
    ''' </summary>
    Friend Sub New()
        c_oPopSettings = New cPopSettings()
    End Sub
    Public WriteOnly Property SAPDBType As TrxEnums.SAPDBType
        Set(value As TrxEnums.SAPDBType)
            c_eSAPDBType = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before Connection is called, because Connection reads it to pick the connection
    ''' kind.
    ''' </summary>
    Public WriteOnly Property SystemType As TrxEnums.SystemType
        Set(value As TrxEnums.SystemType)
            c_eSystemType = value
        End Set
    End Property
    Public WriteOnly Property HanaCatalog As String
        Set(value As String)
            c_sHanaCatalog = value
        End Set
    End Property

    ''' <summary>
    ''' Upsert of a text setting: a count over group and name picks insert or update. Null group,
    ''' name or value arguments are sent as empty strings. Because count(stringvalue) skips NULLs, a
    ''' matching row whose stringvalue is NULL counts as 0 and the insert branch runs for it.
    ''' </summary>
    Public Function UpdateString(ByVal vGroup As String, ByVal sStringValue As String, ByVal sSettingName As String, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        Dim lRtn As Long
        Dim sSql As String = ""

        ' Cleared first, so callers see an empty string when the call succeeds.
        sRtnErr = ""
        sSql = "select count(stringvalue) from wssettings_sql where settinggroup = @settinggroup and settingname = @settingname"
        Dim sscmd As New SqlCommand(sSql)
        sscmd.Parameters.AddWithValue("@settinggroup", If(vGroup, ""))
        sscmd.Parameters.AddWithValue("@settingname", If(sSettingName, ""))
        ' One command and one parameter set serve both the count and the write, so every parameter
        ' the write needs is added before the first query runs.
        sscmd.Parameters.AddWithValue("@stringvalue", If(sStringValue, ""))

        Try
            ' Opens the shared connection only if it is not already open; the Finally block closes
            ' it again.
            If c_oADOConnection.State <> ConnectionState.Open Then c_oADOConnection.Open()
            sscmd.Connection = c_oADOConnection
            ' ExecuteScalar returns the count as an object; it is turned into text and then into
            ' an Integer to choose the branch.
            If CType(sscmd.ExecuteScalar.ToString, Integer) = 0 Then
                'doesn't exist, insert
                sSql = "insert into wssettings_sql (settinggroup,settingname,valuetype,stringvalue,intvalue) values (@settinggroup,@settingname,2,@stringvalue,0)"
                sscmd.CommandText = sSql
            Else
                'update
                sSql = "update wssettings_sql set stringvalue = @stringvalue where settinggroup = @settinggroup and settingname = @settingname"
                sscmd.CommandText = sSql
            End If
            ' Receives the row count from whichever statement was chosen: 1 after an insert, or
            ' the number of matching rows after an update.
            iNoRecordsAffected = sscmd.ExecuteNonQuery
        Catch ex As Exception
            sRtnErr = "UpdateString:" & ex.Message
            lRtn = -1
        Finally
            ' Closes the shared connection after every call, so the next method reopens it; the
            ' SqlConnection object itself is not disposed.
            If sscmd.Connection IsNot Nothing Then sscmd.Connection.Close()
            sscmd.Dispose()
        End Try

        ' lRtn stays 0 unless the Catch block sets it to -1.
        Return lRtn
    End Function
    ''' <summary>
    ''' Same count-then-write pattern as UpdateString, but for the intvalue column with valuetype 1
    ''' on insert. sRtnErr is not cleared here, so on success it keeps whatever text the caller
    ''' passed in.
    ''' </summary>
    Public Function UpdateCombo(ByVal vGroup As String, ByVal flagvalue As Integer, ByVal sSettingName As String, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        Dim lRtn As Long
        Dim sSql As String = ""

        sSql = "select count(intvalue) from wssettings_sql where settinggroup = @settinggroup and settingname = @settingname"
        Dim sscmd As New SqlCommand(sSql)
        sscmd.Parameters.AddWithValue("@settinggroup", If(vGroup, ""))
        sscmd.Parameters.AddWithValue("@settingname", If(sSettingName, ""))
        sscmd.Parameters.AddWithValue("@intvalue", flagvalue)

        Try
            If c_oADOConnection.State <> ConnectionState.Open Then c_oADOConnection.Open()
            sscmd.Connection = c_oADOConnection

            ' count(intvalue) skips NULLs, so an existing row whose intvalue is NULL takes the
            ' insert branch.
            If CInt(sscmd.ExecuteScalar.ToString) = 0 Then
                'doesn't exist, insert
                sSql = "insert into wssettings_sql (settinggroup,settingname,valuetype,intvalue) values (@settinggroup,@settingname,1,@intvalue)"
                sscmd.CommandText = sSql
            Else
                'update
                sSql = "update wssettings_sql set intvalue = @intvalue where settinggroup = @settinggroup and settingname = @settingname"
                sscmd.CommandText = sSql
            End If
            iNoRecordsAffected = sscmd.ExecuteNonQuery

        Catch ex As Exception
            sRtnErr = "UpdateCombo:" & ex.Message
            lRtn = -1
        Finally
            If sscmd.Connection IsNot Nothing Then sscmd.Connection.Close()
            sscmd.Dispose()
        End Try

        Return lRtn
    End Function
    ''' <summary>
    ''' Stores a Boolean in intvalue as 1 or 0 through the same count-then-write pattern; for
    ''' example, True is written as 1.
    ''' </summary>
    Public Function UpdateFlag(ByVal vGroup As String, flagvalue As Boolean, ByVal sSettingName As String, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        Dim lRtn As Long
        Dim sSql As String = ""

        sSql = "select count(intvalue) from wssettings_sql where settinggroup = @settinggroup and settingname = @settingname"
        Dim sscmd As New SqlCommand(sSql)
        sscmd.Parameters.AddWithValue("@settinggroup", If(vGroup, ""))
        sscmd.Parameters.AddWithValue("@settingname", If(sSettingName, ""))
        ' IIf returns an Object, so CInt converts the result to the Integer the column expects.
        sscmd.Parameters.AddWithValue("@intvalue", CInt(IIf(flagvalue, 1, 0)))

        Try
            If c_oADOConnection.State <> ConnectionState.Open Then c_oADOConnection.Open()
            sscmd.Connection = c_oADOConnection

            If CInt(sscmd.ExecuteScalar.ToString) = 0 Then
                'doesn't exist, insert
                sSql = "insert into wssettings_sql (settinggroup,settingname,valuetype,intvalue) values (@settinggroup,@settingname,1,@intvalue)"
                sscmd.CommandText = sSql
            Else
                'update
                sSql = "update wssettings_sql set intvalue = @intvalue where settinggroup = @settinggroup and settingname = @settingname"
                sscmd.CommandText = sSql
            End If
            iNoRecordsAffected = sscmd.ExecuteNonQuery

        Catch ex As Exception
            sRtnErr = "UpdateFlag:" & ex.Message
            lRtn = -1
        Finally
            If sscmd.Connection IsNot Nothing Then sscmd.Connection.Close()
            sscmd.Dispose()
        End Try

        Return lRtn
    End Function
    Public Function UpdateInteger(ByVal vGroup As String, ByVal iIntValue As Long, vIntType As String, ByVal sSettingName As String, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        Dim lRtn As Long
        Dim sSql As String = ""
        Dim sWhere As String = "where settinggroup = @settinggroup and settingname = @settingname"
        ' Default valuetype written on insert; only the longvalue column changes it to 3.
        Dim sValueType As String = "0"
        Dim sscmd As New SqlCommand()
        sscmd.Parameters.AddWithValue("@settinggroup", If(vGroup, ""))
        sscmd.Parameters.AddWithValue("@settingname", If(sSettingName, ""))
        sscmd.Parameters.AddWithValue("@value", iIntValue)

        Try
            ' The command was built without text, so the connection and the count query are
            ' attached inside the Try block.
            If c_oADOConnection.State <> ConnectionState.Open Then
                c_oADOConnection.Open()
            End If

            sscmd.Connection = c_oADOConnection
            ' Puts the caller's column name in brackets and doubles any "]" so it cannot end the
            ' identifier; for example, "longvalue" becomes "[longvalue]" in all three statements
            ' below.
            Dim sColumn As String = "[" & vIntType.Replace("]", "]]") & "]"
            sSql = "select count(" & sColumn & ") from wssettings_sql " & sWhere
            sscmd.CommandText = sSql

            If CInt(sscmd.ExecuteScalar.ToString) = 0 Then
                'doesn't exist, insert
                If vIntType = SettingsTypeLong Then
                    sValueType = "3"
                End If
                sSql = "insert into wssettings_sql (settinggroup,settingname,valuetype," & sColumn & ") values (@settinggroup,@settingname," & sValueType & ",@value)"
                sscmd.CommandText = sSql
            Else
                'update
                sSql = "update wssettings_sql set " & sColumn & " = @value where settinggroup = @settinggroup and settingname = @settingname"
                sscmd.CommandText = sSql
            End If
            iNoRecordsAffected = sscmd.ExecuteNonQuery

        Catch ex As Exception
            sRtnErr = "UpdateInteger:" & ex.Message
            lRtn = -1
        Finally
            If sscmd.Connection IsNot Nothing Then sscmd.Connection.Close()
            sscmd.Dispose()
        End Try

        Return lRtn
    End Function

    ''' <summary>
    ''' Upsert of dblvalue using the same count-then-write pattern; a new row gets valuetype 2 and
    ''' intvalue 0.
    ''' </summary>
    Public Function UpdateDouble(ByVal vGroup As String, ByVal dDoubleValue As Double, ByVal sSettingName As String, ByRef iNoRecordsAffected As Integer, ByRef sRtnErr As String) As Long
        Dim lRtn As Long
        Dim sSql As String = ""

        sSql = "select count(dblvalue) from wssettings_sql where settinggroup = @settinggroup and settingname = @settingname"
        Dim sscmd As New SqlCommand(sSql)
        sscmd.Parameters.AddWithValue("@settinggroup", If(vGroup, ""))
        sscmd.Parameters.AddWithValue("@settingname", If(sSettingName, ""))
        sscmd.Parameters.AddWithValue("@dblvalue", dDoubleValue)

        Try
            If c_oADOConnection.State <> ConnectionState.Open Then c_oADOConnection.Open()
            sscmd.Connection = c_oADOConnection

            If CType(sscmd.ExecuteScalar.ToString, Integer) = 0 Then
                'doesn't exist, insert
                sSql = "insert into wssettings_sql (settinggroup,settingname,valuetype,dblvalue,intvalue) values (@settinggroup,@settingname,2,@dblvalue,0)"
                sscmd.CommandText = sSql
            Else
                'update
                sSql = "update wssettings_sql set dblvalue = @dblvalue where settinggroup = @settinggroup and settingname = @settingname"
                sscmd.CommandText = sSql
            End If
            iNoRecordsAffected = sscmd.ExecuteNonQuery
        Catch ex As Exception
            sRtnErr = "UpdateDouble:" & ex.Message
            lRtn = -1
        Finally
            If sscmd.Connection IsNot Nothing Then sscmd.Connection.Close()
            sscmd.Dispose()
        End Try

        Return lRtn
    End Function

    ''' <summary>
    ''' Inserts one row with every value column filled from the arguments. A blank group or name
    ''' leaves the method with 0 and nothing written, and Nothing for the group, name or string
    ''' value throws inside the Try, so the call returns -1.
    ''' </summary>
    Public Function Insert(ByVal sSettingGroup As String, sSettingName As String, eDataType As SettingDataType,
                           sStringValue As String, iIntValue As Integer, dDecimalValue As Double, dtDateValue As Date,
                           iLongValue As Integer, dDblValue As Double, ByRef iRecordsInserted As Integer, ByRef sRtnErrMsg As String) As Integer

        Dim iRtn As Integer
        Dim oSSCmd As New SqlCommand
        Dim sSql As String

        Dim ohanacmd As Object

        Try
            ' Exit Try jumps to Finally, so iRtn stays 0 and iRecordsInserted is left unchanged.
            If sSettingGroup.Trim = "" Then Exit Try
            If sSettingName.Trim = "" Then Exit Try

            sSql = ""
            sSql = "insert into wssettings_sql "
            sSql = sSql & "(settinggroup, settingname, valuetype, StringValue, IntValue, DecimalValue, DateValue, longvalue,DblValue) "
            sSql = sSql & "Values "
            sSql = sSql & "(@settinggroup, @settingname, @valuetype,@StringValue, @IntValue, @DecimalValue, @DateValue, @longvalue, @DblValue)"

            oSSCmd.CommandText = sSql

            Dim ssParams As SqlParameterCollection = oSSCmd.Parameters
            ssParams.Clear()
            ' Char(30) parameters pad the trimmed group and name out to 30 characters.
            ssParams.Add("settinggroup", SqlDbType.Char, 30).Value = sSettingGroup.Trim
            ssParams.Add("settingname", SqlDbType.Char, 30).Value = sSettingName.Trim
            ssParams.Add("valuetype", SqlDbType.Int, 4).Value = CInt(eDataType)
            ssParams.Add("StringValue", SqlDbType.VarChar, 255).Value = sStringValue.Trim
            ssParams.Add("IntValue", SqlDbType.Int, 4).Value = iIntValue
            ssParams.Add("DecimalValue", SqlDbType.Decimal, 9).Value = dDecimalValue
            ' 1/1/1753 is the smallest SQL Server datetime and serves as a "no date" marker;
            ' passing #1/1/1753# stores NULL in DateValue, and any other date is stored as given.
            ssParams.Add("DateValue", SqlDbType.DateTime, 8).Value = IIf(dtDateValue = #1/1/1753#, DBNull.Value, dtDateValue)
            ssParams.Add(SettingsTypeLong, SqlDbType.Int, 4).Value = iLongValue
            ssParams.Add("DblValue", SqlDbType.Float, 8).Value = dDblValue

            ' The SqlCommand built above is the single description of the statement; on HANA it is
            ' handed to ConvertHANACommandObject to prepare the provider command.
            If c_eSystemType = TrxEnums.SystemType.HANA Then

                ohanacmd = HANAProvider.GetNewHANACommand(iRtn, sRtnErrMsg)
                ' A nonzero status from the provider ends the call with that status and the
                ' provider's error text.
                If iRtn <> 0 Then Exit Try
                ohanacmd.Connection = c_oHANAConnection

                HANAProvider.ConvertHANACommandObject(oSSCmd, ohanacmd)
                If ohanacmd.Connection.State <> ConnectionState.Open Then ohanacmd.Connection.Open()
                iRecordsInserted = ohanacmd.ExecuteNonQuery()

            Else
                oSSCmd.Connection = c_oADOConnection
                If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()
                iRecordsInserted = oSSCmd.ExecuteNonQuery()
            End If

        Catch ex As Exception
            sRtnErrMsg = "Insert:" & ex.Message
            iRtn = -1
        Finally
            ' Cleans up whichever command matches the system type; on HANA, closing goes through
            ' the command's connection.
            If c_eSystemType = TrxEnums.SystemType.HANA Then
                If ohanacmd IsNot Nothing Then
                    ohanacmd.Connection.Close()
                    ohanacmd.Dispose()
                End If
            Else
                If oSSCmd.Connection IsNot Nothing Then oSSCmd.Connection.Close()
                oSSCmd.Dispose()
            End If

        End Try

        Return iRtn
    End Function

    ''' <summary>
    ''' Deletes the row or rows matching group and name. The return value is 0 whether or not
    ''' anything matched, since the affected row count is not captured. Group and name are not
    ''' trimmed here, unlike in Insert.
    ''' </summary>
    Public Function Delete(ByVal sSettingGroup As String, sSettingName As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer
        Dim oSSCmd As New SqlCommand
        Dim sSql As String

        Dim ohanacmd As Object

        Try
            ' A blank group or name returns 0 without deleting anything.
            If sSettingGroup.Trim = "" Then Exit Try
            If sSettingName.Trim = "" Then Exit Try

            sSql = ""
            sSql = "delete from wssettings_sql "
            sSql = sSql & "where settinggroup = @settinggroup and settingname = @settingname"

            oSSCmd.CommandText = sSql
            Dim ssParams As SqlParameterCollection = oSSCmd.Parameters
            ssParams.Clear()
            ssParams.Add("@settinggroup", SqlDbType.Char, 30).Value = sSettingGroup
            ssParams.Add("@settingname", SqlDbType.Char, 30).Value = sSettingName

            If c_eSystemType = TrxEnums.SystemType.HANA Then

                ohanacmd = HANAProvider.GetNewHANACommand(iRtn, sRtnErrMsg)
                If iRtn <> 0 Then Exit Try
                ohanacmd.Connection = c_oHANAConnection

                HANAProvider.ConvertHANACommandObject(oSSCmd, ohanacmd)
                If ohanacmd.Connection.State <> ConnectionState.Open Then ohanacmd.Connection.Open()
                ohanacmd.ExecuteNonQuery()

            Else
                oSSCmd.Connection = c_oADOConnection
                If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()
                oSSCmd.ExecuteNonQuery()
            End If

        Catch ex As Exception
            sRtnErrMsg = "Delete:" & ex.Message
            iRtn = -1
        Finally
            If c_eSystemType = TrxEnums.SystemType.HANA Then
                If ohanacmd IsNot Nothing Then
                    ohanacmd.Connection.Close()
                    ohanacmd.Dispose()
                End If
            Else
                If oSSCmd.Connection IsNot Nothing Then oSSCmd.Connection.Close()
                oSSCmd.Dispose()
            End If
        End Try

        Return iRtn
    End Function


    ''' <summary>
    ''' Overwrites all six value columns of every row matching group and name. valuetype is not
    ''' changed, and a blank group or name returns 0 without writing.
    ''' </summary>
    Public Function Update(ByVal sSettingGroup As String, sSettingName As String,
                           sStringValue As String, iIntValue As Integer,
                           dDecimalValue As Double, dtDateValue As Date, iLongValue As Integer, dDblValue As Double,
                           ByRef iRecordsUpdated As Integer, ByRef sRtnErrMsg As String) As Integer

        Dim iRtn As Integer
        Dim oSSCmd As New SqlCommand
        Dim sSql As String

        Dim ohanacmd As Object

        Try
            If sSettingGroup.Trim = "" Then Exit Try
            If sSettingName.Trim = "" Then Exit Try

            sSql = ""
            sSql = "Update wssettings_sql set StringValue = @StringValue, IntValue = @IntValue, "
            sSql = sSql & "DecimalValue = @DecimalValue, DateValue = @DateValue, longvalue = @longvalue, DblValue = @DblValue "
            sSql = sSql & "where settinggroup = @settinggroup and settingname = @settingname"

            oSSCmd.CommandText = sSql

            Dim ssParams As SqlParameterCollection = oSSCmd.Parameters
            ssParams.Clear()
            ssParams.Add("@settinggroup", SqlDbType.Char, 30).Value = sSettingGroup
            ssParams.Add("@settingname", SqlDbType.Char, 30).Value = sSettingName
            ssParams.Add("@StringValue", SqlDbType.VarChar, 255).Value = sStringValue.Trim
            ssParams.Add("@IntValue", SqlDbType.Int, 4).Value = iIntValue
            ssParams.Add("@DecimalValue", SqlDbType.Decimal, 9).Value = dDecimalValue
            ' Uses the same 1/1/1753 marker as Insert to store NULL.
            ssParams.Add("@DateValue", SqlDbType.DateTime, 8).Value = IIf(dtDateValue = #1/1/1753#, DBNull.Value, dtDateValue)
            ssParams.Add("@longvalue", SqlDbType.Int, 4).Value = iLongValue
            ssParams.Add("@DblValue", SqlDbType.Float, 8).Value = dDblValue

            If c_eSystemType = TrxEnums.SystemType.HANA Then

                ohanacmd = HANAProvider.GetNewHANACommand(iRtn, sRtnErrMsg)
                If iRtn <> 0 Then Exit Try
                ohanacmd.Connection = c_oHANAConnection

                HANAProvider.ConvertHANACommandObject(oSSCmd, ohanacmd)
                If ohanacmd.Connection.State <> ConnectionState.Open Then ohanacmd.Connection.Open()
                iRecordsUpdated = ohanacmd.ExecuteNonQuery()

            Else
                oSSCmd.Connection = c_oADOConnection
                If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()
                iRecordsUpdated = oSSCmd.ExecuteNonQuery()
            End If

        Catch ex As Exception
            sRtnErrMsg = "Update:" & ex.Message
            iRtn = -1
        Finally
            If c_eSystemType = TrxEnums.SystemType.HANA Then
                If ohanacmd IsNot Nothing Then
                    ohanacmd.Connection.Close()
                    ohanacmd.Dispose()
                End If
            Else
                If oSSCmd.Connection IsNot Nothing Then oSSCmd.Connection.Close()
                oSSCmd.Dispose()
            End If

        End Try

        Return iRtn
    End Function
    ''' <summary>
    ''' Returns the same cPopSettings instance for the life of the object; its contents reflect the
    ''' last ReadForPopSettings call, or its constructor defaults before that.
    ''' </summary>
    Public ReadOnly Property PopSettings() As cPopSettings
        Get
            Return c_oPopSettings
        End Get
    End Property

    ''' <summary>
    ''' Builds, but does not open, the connection for the current system type; methods open it later
    ''' on demand. The result goes back by assigning the function name.
    ''' </summary>
    Friend Function Connection(ByVal sConnString As String, ByRef sRtnErrMsg As String) As Integer
        Dim iRtn As Integer = 0


        Try

            If c_eSystemType = TrxEnums.SystemType.HANA Then

                ' On HANA only the provider connection is created; c_oADOConnection keeps whatever
                ' it held before, so the SQL-only methods do not use this connection.
                c_oHANAConnection = HANAProvider.GetNewHANAConnection(iRtn, sRtnErrMsg)
                If iRtn <> 0 Then Exit Try
                c_oHANAConnection.ConnectionString = sConnString

            Else
                ' Disposes any earlier SqlConnection before replacing it, ignoring errors, so
                ' calling Connection again swaps connections instead of leaving the old one open.
                If c_oADOConnection IsNot Nothing Then
                    Try
                        c_oADOConnection.Dispose()
                    Catch ex As Exception

                    End Try
                End If
                c_oADOConnection = New SqlConnection(sConnString)
            End If

        Catch ex As Exception
            sRtnErrMsg = "SetConnection:" & ex.Message
            iRtn = -1
        End Try

        Connection = iRtn

    End Function
    ''' <summary>
    ''' Loads six "ws Setup" rows and copies them into c_oPopSettings. It returns 0 or -1 by
    ''' assigning the function name, and reports 0 without loading anything when no SQL connection
    ''' exists.
    ''' </summary>
    Public Function ReadForPopSettings(ByRef sRtnErrMsg As String) As Integer

        Dim sSql As String = "Select * from wssettings_sql"
        ' Replaces the select-all text assigned just above; only the UNION query built from here
        ' runs.
        sSql = "select intvalue, stringvalue, settingname from wssettings_sql where settingGroup = 'ws Setup' " &
               "and settingname = 'POPQtyReportOpt'"

        ' UNION also removes exact duplicate rows across the six selects.
        sSql = sSql & "Union "
        sSql = sSql & "select intvalue, stringvalue, settingname from wssettings_sql where settingGroup = 'ws Setup' " &
                      "and settingname = 'POPCompIssueProdWarn'"

        sSql = sSql & "Union "
        sSql = sSql & "select intvalue, stringvalue, settingname from wssettings_sql where settingGroup = 'ws Setup' " &
               "and settingname = 'POPCompOverIssueWarn'"

        sSql = sSql & "Union "
        sSql = sSql & "select intvalue, stringvalue, settingname from wssettings_sql where settingGroup = 'ws Setup' " &
               "and settingname = 'POPOverProdWarn'"

        sSql = sSql & "Union "
        sSql = sSql & "select intvalue, stringvalue, settingname from wssettings_sql where settingGroup = 'ws Setup' " &
               "and settingname = 'POPNoAllowExistLot'"

        sSql = sSql & "Union "
        sSql = sSql & "select intvalue, stringvalue, settingname from wssettings_sql where settingGroup = 'ws Setup' " &
           "and settingname = 'POPIssueBackflush'"

        Dim oSSCmd As New SqlCommand(sSql)
        Dim ssDA As New SqlDataAdapter
        Dim iStringValue, iIntValue As Short
        Dim sSettingName As String

        Try

            ' Defaults are applied before any check, so they remain when the connection is missing
            ' or a row is absent. Issue-backflush is not reset here and keeps its previous value
            ' when its row is missing.
            c_oPopSettings.SetCompIssueProdWarningValue(TrxEnums.PopComponentIssueWarning.None)
            c_oPopSettings.SetCompOverIssueProdWarningValue(TrxEnums.PopComponentIssueCloseWarning.None)
            c_oPopSettings.SetDefaultQtyOptionValue(TrxEnums.PopDefaultQuantity.None)
            c_oPopSettings.SetOverProductionWarningValue(TrxEnums.PopOverProductionWarning.None)
            c_oPopSettings.SetAllowReceiptIntoExistingLotValue(True)
            If c_oADOConnection Is Nothing Then Exit Try
            oSSCmd.Connection = c_oADOConnection
            If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()
            ssDA.SelectCommand = oSSCmd
            c_oDataSet = New DataSet("Records")
            ssDA.Fill(c_oDataSet)

            Dim dr As DataRow
            ' The value columns are read into Short variables, so a value above 32767 fails the
            ' conversion and ends the loop in the Catch block.
            iStringValue = -1
            iIntValue = -1

            For Each dr In c_oDataSet.Tables(0).Rows

                If IsDBNull(dr.Item(SettingsTypeString)) Then
                    iStringValue = 0
                Else
                    ' stringvalue holds a number as text: blank or NULL becomes 0, text such as
                    ' "2" becomes 2, and non-numeric text throws, so -1 is returned and later rows
                    ' are not applied.
                    iStringValue = If(dr(SettingsTypeString).ToString.Trim = "", 0, CInt(dr(SettingsTypeString).ToString()))
                End If
                ' Negative values are raised to 0, which matches the None options set as defaults
                ' above.
                If iStringValue < 0 Then iStringValue = 0
                If IsDBNull(dr(SettingsTypeInt)) Then
                    iIntValue = 0
                Else
                    iIntValue = dr(SettingsTypeInt)
                    If iIntValue < 0 Then iIntValue = 0
                End If

                ' Names are trimmed and upper-cased so stored names match regardless of padding or
                ' case.
                sSettingName = dr("Settingname").ToString.Trim.ToUpper

                ' The four warning and quantity options come from stringvalue; the lot and
                ' backflush flags below come from intvalue.
                If sSettingName = "POPQtyReportOpt".ToUpper Then
                    c_oPopSettings.SetDefaultQtyOptionValue(iStringValue)
                ElseIf sSettingName = "POPCompIssueProdWarn".ToUpper Then
                    c_oPopSettings.SetCompIssueProdWarningValue(iStringValue)
                ElseIf sSettingName = "POPCompOverIssueWarn".ToUpper Then
                    c_oPopSettings.SetCompOverIssueProdWarningValue(iStringValue)
                ElseIf sSettingName = "POPOverProdWarn".ToUpper Then
                    c_oPopSettings.SetOverProductionWarningValue(iStringValue)
                ElseIf sSettingName = "POPNoAllowExistLot".ToUpper Then
                    ' A stored 1 means receipts into an existing lot are not allowed, so the
                    ' setter gets False; any other value allows them.
                    If iIntValue = 1 Then
                        c_oPopSettings.SetAllowReceiptIntoExistingLotValue(False)
                    Else
                        c_oPopSettings.SetAllowReceiptIntoExistingLotValue(True)
                    End If
                ElseIf sSettingName = "POPIssueBackflush".ToUpper Then
                    If iIntValue = 1 Then
                        c_oPopSettings.SetIssueBackflushAtProductionValue(True)
                    Else
                        c_oPopSettings.SetIssueBackflushAtProductionValue(False)
                    End If
                End If

            Next
            ' Close and Dispose are repeated in Finally; closing a closed SqlConnection and
            ' disposing a command twice both succeed.
            oSSCmd.Connection.Close()
            oSSCmd.Dispose()

        Catch ex As Exception
            sRtnErrMsg = "ReadForPopSettings:" & ex.Message
            ReadForPopSettings = -1
        Finally
            If oSSCmd.Connection IsNot Nothing Then oSSCmd.Connection.Close()
            oSSCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the whole table into c_oDataSet and copies its first table into dtRtnAllRecords only
    ''' when rows exist; otherwise dtRtnAllRecords keeps its incoming value. It returns 0 without
    ''' setting the flag when no connection exists.
    ''' </summary>
    Public Function Read(ByRef dtRtnAllRecords As DataTable, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim sSql As String = "Select * from wssettings_sql"
        Dim oSSCmd As New SqlCommand(sSql)
        Dim oSSDA As New SqlDataAdapter
        Dim iReturnValue As Integer

        Try
            If c_oADOConnection Is Nothing Then Exit Try

            oSSCmd.Connection = c_oADOConnection
            If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()

            oSSDA.SelectCommand = oSSCmd
            c_oDataSet = New DataSet("Records")

            oSSDA.Fill(c_oDataSet)


            If c_oDataSet.Tables.Count > 0 Then
                If c_oDataSet.Tables(0).Rows.Count > 0 Then
                    bRtnRecordsFound = True
                    ' Copy detaches the caller's table from c_oDataSet, so later loads do not
                    ' change it.
                    dtRtnAllRecords = c_oDataSet.Tables(0).Copy
                Else
                    bRtnRecordsFound = False
                End If
            Else
                bRtnRecordsFound = False
            End If

            oSSCmd.Connection.Close()

        Catch ex As Exception
            sRtnErrMsg = "Read:" & ex.Message
            iReturnValue = -1
        End Try

        Read = iReturnValue

    End Function

    ''' <summary>
    ''' Fills c_oDataSet with every row for later ReturnValue lookups; the flag argument keeps the
    ''' value the caller passed in.
    ''' </summary>
    Public Function Read(ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim sSql As String = "Select * from wssettings_sql"
        Dim oSSCmd As New SqlCommand(sSql)
        Dim oSSDA As New SqlDataAdapter
        Dim iReturnValue As Integer

        Try
            If c_oADOConnection Is Nothing Then Exit Try

            oSSCmd.Connection = c_oADOConnection
            If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()

            oSSDA.SelectCommand = oSSCmd
            c_oDataSet = New DataSet("Records")
            oSSDA.Fill(c_oDataSet)
            oSSCmd.Connection.Close()

        Catch ex As Exception
            sRtnErrMsg = "Read:" & ex.Message
            iReturnValue = -1
        End Try

        Read = iReturnValue

    End Function


    ''' <summary>
    ''' Returns the rows of one group in a new table, optionally limited to a list of names, with
    ''' text columns trimmed by the query. The result goes only to oRtnDataTable, so c_oDataSet and
    ''' ReturnValue are unaffected.
    ''' </summary>
    Public Function Read(ByVal sSettingGroup As String, settingNames As List(Of String),
                         ByRef bRtnRecordsFound As Boolean, ByRef oRtnDataTable As DataTable, ByRef sRtnErrMsg As String) As Integer
        Dim iFuncRtn As Integer = 0

        Dim sSql As String = String.Empty

        Dim sSqlWhere As String = String.Empty
        Dim sSettingName As String = String.Empty
        Dim sSettingNameParam As String = String.Empty
        Dim iParam As Integer = 0

        Dim sscmd As New SqlCommand
        Dim ssda As New SqlDataAdapter

        Try

            If c_oADOConnection Is Nothing Then Exit Try

            sSql = "SELECT" & vbTab &
                    " LTRIM(RTRIM(SettingGroup)) AS SETTINGROUP  " &
                    "               ,LTRIM(RTRIM(SettingName))  AS SETTINGNAME  " &
                    "               ,ValueType                                                 " &
                    "               ,LTRIM(RTRIM(StringValue))  AS STRINGVALUE  " &
                    "               ,IntValue                                                  " &
                    "               ,DecimalValue                                              " &
                    "               ,DateValue                                                 " &
                    "               ,LongValue                                                 " &
                    "               ,DBLValue                                       " &
                    "FROM      WSSETTINGS_SQL                               "

            oRtnDataTable = New DataTable

            Dim ssParams As SqlParameterCollection = sscmd.Parameters
            ssParams.Add("@pSETTINGGROUP", SqlDbType.Char, 30).Value = sSettingGroup

            ' The stored group is trimmed before it is compared, so padding in the column does not
            ' block a match.
            sSqlWhere = " WHERE     LTRIM(RTRIM(SETTINGGROUP)) = @pSETTINGGROUP"

            ' With a Nothing or empty list, no name condition is added and every row of the group
            ' is returned.
            If settingNames IsNot Nothing AndAlso settingNames.Count > 0 Then
                sSqlWhere &= " AND ("
                For Each sSettingName In settingNames
                    iParam += 1
                    ' Each name gets its own numbered parameter and is upper-cased to match the
                    ' upper-cased column, so name matching ignores case.
                    sSettingNameParam = "@pSETTINGNAME" & iParam.ToString
                    sSqlWhere &= " UPPER(LTRIM(RTRIM(SETTINGNAME))) = " & sSettingNameParam
                    ssParams.Add(sSettingNameParam, SqlDbType.Char).Value = sSettingName.ToUpper
                    sSqlWhere &= " OR"
                Next
                ' Removes the " OR" left by the last pass; for the names {"a","b"} the clause
                ' becomes " AND ( UPPER(LTRIM(RTRIM(SETTINGNAME))) = @pSETTINGNAME1 OR
                ' UPPER(LTRIM(RTRIM(SETTINGNAME))) = @pSETTINGNAME2)".
                If String.Compare(sSqlWhere.Substring(sSqlWhere.Length - 3, 3), " OR") = 0 Then
                    sSqlWhere = sSqlWhere.Substring(0, sSqlWhere.Length - 3)
                End If
                sSqlWhere &= ")"
            End If
            sSql &= sSqlWhere

            sscmd.CommandText = sSql
            sscmd.Connection = c_oADOConnection
            If sscmd.Connection.State <> ConnectionState.Open Then sscmd.Connection.Open()

            ssda.SelectCommand = sscmd
            ssda.Fill(oRtnDataTable)

            If oRtnDataTable Is Nothing Then
                bRtnRecordsFound = False
            Else
                If oRtnDataTable.Rows.Count > 0 Then
                    bRtnRecordsFound = True
                Else
                    bRtnRecordsFound = False
                End If
            End If

            sscmd.Connection.Close()

        Catch ex As Exception
            sRtnErrMsg = "Read:" & ex.Message
            iFuncRtn = -1
        End Try

        Read = iFuncRtn
    End Function

    ''' <summary>
    ''' Passes Nothing as the name list, so all rows of the group are returned.
    ''' </summary>
    Public Function Read(ByVal sSettingGroup As String, ByRef bRtnRecordsFound As Boolean, ByRef oRtnDataTable As DataTable, ByRef sRtnErrMsg As String) As Integer
        Return Read(sSettingGroup, Nothing, bRtnRecordsFound, oRtnDataTable, sRtnErrMsg)
    End Function
    ''' <summary>
    ''' Fills c_oDataSet with one group's rows so ReturnValue can search them; the flag argument is
    ''' not assigned here.
    ''' </summary>
    Public Function Read(ByVal sSettingGroup As String, ByRef bRtnRecordsFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim sSql As String = "Select * from wssettings_sql where SettingGroup = @SettingGroup"
        Dim oSSCmd As New SqlCommand(sSql)
        Dim oSSDA As New SqlDataAdapter
        Dim iReturnValue As Integer

        Try
            If c_oADOConnection Is Nothing Then Exit Try

            oSSCmd.Parameters.Add("@SettingGroup", SqlDbType.Char, 30).Value = sSettingGroup
            oSSCmd.Connection = c_oADOConnection
            If oSSCmd.Connection.State <> ConnectionState.Open Then oSSCmd.Connection.Open()

            oSSDA.SelectCommand = oSSCmd
            c_oDataSet = New DataSet("Records")
            oSSDA.Fill(c_oDataSet)
            oSSCmd.Connection.Close()

        Catch ex As Exception
            sRtnErrMsg = "Read:" & ex.Message
            iReturnValue = -1
        End Try

        Read = iReturnValue

    End Function
    ''' <summary>
    ''' Checks whether a group and name pair exists and leaves the matching rows in c_oDataSet, so a
    ''' ReturnValue call can follow. bRtnRecFound starts False and becomes True only when a row is
    ''' loaded.
    ''' </summary>
    Public Function Validate(ByVal sSettingGroup As String, ByVal sSettingName As String, ByRef bRtnRecFound As Boolean, ByRef sRtnErrMsg As String) As Integer
        Dim sSql As String = ""
        Dim ssComm As New SqlCommand(sSql)
        Dim ssDA As New SqlDataAdapter
        Dim iStatus As Integer


        bRtnRecFound = False

        Try

            If c_eSystemType = TrxEnums.SystemType.HANA Then

                ' The HANA query quotes upper-case identifiers and uses positional "?" markers, so
                ' the parameters below must be added in the order group, then name.
                sSql = "Select * from ""WSSETTINGS_SQL"" where ""SETTINGGROUP"" = ? and ""SETTINGNAME"" = ? "

                ' A missing connection for the current system type exits with status 0 and
                ' bRtnRecFound False.
                If c_oHANAConnection Is Nothing Then Exit Try

                Dim ohanaCmd As Object = HANAProvider.GetNewHANACommand(iStatus, sRtnErrMsg)
                If iStatus <> 0 Then Exit Try
                ohanaCmd.Connection = c_oHANAConnection

                If c_oHANAConnection.State <> ConnectionState.Open Then c_oHANAConnection.Open()
                ' Selects the schema named by HanaCatalog before the lookup, on the same command
                ' and connection.
                ohanaCmd.CommandText = "SET SCHEMA " & c_sHanaCatalog
                ohanaCmd.ExecuteNonQuery()

                ' iStatus holds the most recent provider status and becomes the return value; 0
                ' means success.
                Dim ohanaDA = HANAProvider.GetNewHANADataAdapter(iStatus, sRtnErrMsg)
                If iStatus <> 0 Then Exit Try

                ohanaCmd.CommandText = sSql
                ohanaCmd.Parameters.Clear()

                Dim ohanaParam As Object = HANAProvider.GetNewHANAParameter(iStatus, sRtnErrMsg)
                ohanaParam.Value = sSettingGroup
                ohanaCmd.Parameters.Add(ohanaParam)

                ohanaParam = HANAProvider.GetNewHANAParameter(iStatus, sRtnErrMsg)
                ohanaParam.Value = sSettingName
                ohanaCmd.Parameters.Add(ohanaParam)

                ohanaDA.SelectCommand = ohanaCmd
                c_oDataSet = New DataSet("Records")
                ohanaDA.Fill(c_oDataSet)

                ohanaCmd.Connection.Close()

            Else
                sSql = "Select * from wssettings_sql where SettingGroup = @SettingGroup and SettingName = @SettingName"


                If c_oADOConnection Is Nothing Then Exit Try
                ssComm.CommandText = sSql

                Dim ssParams As SqlParameterCollection = ssComm.Parameters
                ssParams.Add("@SettingGroup", SqlDbType.Char, 30).Value = sSettingGroup
                ssParams.Add("@SettingName", SqlDbType.Char, 30).Value = sSettingName


                ssComm.Connection = c_oADOConnection
                If ssComm.Connection.State <> ConnectionState.Open Then ssComm.Connection.Open()

                ssDA.SelectCommand = ssComm
                c_oDataSet = New DataSet("Records")

                ssDA.Fill(c_oDataSet)

                ssComm.Connection.Close()

            End If

            ' Both branches fill c_oDataSet, so this one check serves both.
            If c_oDataSet.Tables.Count > 0 Then
                If c_oDataSet.Tables(0).Rows.Count > 0 Then bRtnRecFound = True
            End If

        Catch ex As Exception
            sRtnErrMsg = "Validate:" & ex.Message
            iStatus = -1
        End Try

        Validate = iStatus
    End Function

    ''' <summary>
    ''' Returns the first row matching group and name. It first checks sysobjects for the table, so
    ''' a database without wssettings_sql gives 0 and bRtnRecFound False instead of an error.
    ''' </summary>
    Public Function Read(ByVal sSettingGroup As String, ByVal sSettingName As String, ByRef bRtnRecFound As Boolean, ByRef drRtnDataRow As DataRow, ByRef sRtnErrMsg As String) As Integer

        Dim sSql As String = ""
        sSql = "SELECT name FROM sysobjects WHERE name = 'wssettings_sql'"
        Dim ssComm As New SqlCommand(sSql)

        sSql = "Select * from wssettings_sql where SettingGroup = @SettingGroup and SettingName = @SettingName"
        Dim sCheckComm As New SqlCommand(sSql)

        Dim ssDA As New SqlDataAdapter
        Dim iReturnValue As Integer

        bRtnRecFound = False

        Try
            If c_oADOConnection Is Nothing Then Exit Try

            Dim ssParams As SqlParameterCollection = sCheckComm.Parameters
            ssParams.Add("@SettingGroup", SqlDbType.Char, 30).Value = sSettingGroup
            ssParams.Add("@SettingName", SqlDbType.Char, 30).Value = sSettingName

            sCheckComm.Connection = c_oADOConnection
            ' Both commands share the connection, so opening it once here serves the existence
            ' check and the lookup.
            If sCheckComm.Connection.State <> ConnectionState.Open Then sCheckComm.Connection.Open()

            ssComm.Connection = c_oADOConnection
            ssDA.SelectCommand = ssComm
            c_oDataSet = New DataSet("Records")
            ssDA.Fill(c_oDataSet)

            ' No table entry in sysobjects means the table does not exist; the method exits before
            ' running the lookup.
            If c_oDataSet.Tables.Count = 0 Then Exit Try
            If c_oDataSet.Tables(0).Rows.Count = 0 Then Exit Try


            ssDA.SelectCommand = sCheckComm
            c_oDataSet = New DataSet("Records")
            ssDA.Fill(c_oDataSet)

            If c_oDataSet.Tables.Count > 0 Then
                If c_oDataSet.Tables(0).Rows.Count > 0 Then
                    bRtnRecFound = True
                    ' The row stays tied to this call's table; a later load replaces c_oDataSet
                    ' but does not change the row already handed back.
                    drRtnDataRow = c_oDataSet.Tables(0).Rows(0)
                End If
            End If

            sCheckComm.Connection.Close()

        Catch ex As Exception
            sRtnErrMsg = "Read:" & ex.Message
            iReturnValue = -1
        End Try

        Read = iReturnValue

    End Function
    ''' <summary>
    ''' Searches c_oDataSet by name only, across all loaded groups. The first matching row in table
    ''' order that has a non-null value column supplies the result, checked in column order. For
    ''' example, if stringvalue comes before intvalue and is NULL while intvalue is 5, the result is
    ''' 5. An empty string counts as a value. Any exception, such as no data being loaded yet, gives
    ''' Nothing.
    ''' </summary>
    Public Function ReturnValue(ByVal sSettingName As String) As Object
        Try
            For Each dr As DataRow In c_oDataSet.Tables(0).Rows
                If dr("settingName").ToString.Trim.ToUpper = sSettingName.Trim.ToUpper Then
                    For Each col As DataColumn In c_oDataSet.Tables(0).Columns
                        ' Key and type columns are skipped by trimmed, upper-cased name, so this
                        ' also works with the upper-case column names of the HANA query.
                        If col.ColumnName.ToUpper.Trim <> "SETTINGGROUP" And col.ColumnName.ToUpper.Trim <> "SETTINGNAME" And col.ColumnName.ToUpper.Trim <> "VALUETYPE" Then
                            If IsDBNull(dr.Item(col)) = False Then
                                Return dr.Item(col)
                            End If
                        End If
                    Next
                End If

            Next
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Searches the last loaded rows by both group and name. It returns the first non-null value
    ''' column of the match in table order (group, name and value type are skipped), or Nothing
    ''' when nothing matches or no data is loaded.
    ''' </summary>
    Public Function ReturnValue(ByVal sSettingGroup As String, ByVal sSettingName As String) As Object
        Try
            For Each dr As DataRow In c_oDataSet.Tables(0).Rows
                ' Group and name are each compared trimmed and upper-cased, so " ws setup" matches
                ' a stored "WS SETUP".
                If dr("settingGroup").ToString.Trim.ToUpper = sSettingGroup.Trim.ToUpper Then
                    If dr("settingName").ToString.Trim.ToUpper = sSettingName.Trim.ToUpper Then
                        For Each col As DataColumn In c_oDataSet.Tables(0).Columns
                            If IsDBNull(dr.Item(col)) = False And col.ColumnName.ToUpper.Trim <> "SETTINGGROUP" And col.ColumnName.ToUpper.Trim <> "SETTINGNAME" And col.ColumnName.ToUpper.Trim <> "VALUETYPE" Then
                                Return dr.Item(col)
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return Nothing
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Releases only the cached data set; the connection objects are left as they are. Later
        ' calls are no-ops because of the flag.
        If Not disposedValue Then
            If disposing Then
                If c_oDataSet IsNot Nothing Then c_oDataSet.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
