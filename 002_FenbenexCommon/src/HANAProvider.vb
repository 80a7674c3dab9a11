' Bridges SQL Server style data access code to the SAP HANA ADO.NET provider, which is loaded at
' run time by reflection instead of being referenced at compile time. SetSAPDataHanaVersion
' resolves the provider assembly name once and caches it. The factory functions use that cached
' name to create connection, adapter, command, parameter and reader objects as late-bound Object
' values, and they report failure through ByRef iRtn and sRtnErr instead of throwing.
' ConvertHANACommandObject rewrites a SqlCommand's named parameters into HANA's positional ?
' markers and copies each value with a mapped type. HANASQLRuntimeCleanup rewrites SQL text
' between the two dialects.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public NotInheritable Class HANAProvider
    ''' <summary>
    ''' Shared cache of the resolved provider assembly name; it stays Nothing until
    ''' GetSAPDataHanaAssembly first runs, and every factory call then reuses it.
    ''' </summary>
    Private Shared c_oHANAConnAsmName As System.Reflection.AssemblyName = Nothing
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Builds a run of Z characters of the given length, used to blank out a parameter name in a
    ''' scratch copy of the SQL without shifting any later character positions; a length of zero or
    ''' less gives an empty string.
    ''' </summary>
    Private Shared Function GetParameterPlaceHolder(iLength As Integer) As String

        Dim sParameter As String = ""
        For iCount = 0 To iLength - 1
            sParameter &= "Z"
        Next
        Return sParameter

    End Function

    Private Shared Function GetSAPDataHanaAssembly() As System.Reflection.AssemblyName

        ' The assembly is resolved only on first use; any exception from SetSAPDataHanaVersion
        ' propagates to the caller and leaves the cache empty, so the next call tries again.
        If c_oHANAConnAsmName Is Nothing Then
            SetSAPDataHanaVersion()
        End If

        Return c_oHANAConnAsmName

    End Function

    Private Shared Sub SetSAPDataHanaVersion()

        Dim oSapDataHana As System.Reflection.Assembly = Nothing

        Try
            ' LoadWithPartialName returns Nothing instead of throwing when no matching assembly is
            ' found, so the check below turns that case into an exception.
            oSapDataHana = System.Reflection.Assembly.LoadWithPartialName("Sap.Data.Hana.v4.5")
            If oSapDataHana Is Nothing Then Throw New System.Exception("Sap.Data.Hana.v4.5 could not be found")
            ' Only the full name is cached; each factory call passes it back to Assembly.Load.
            c_oHANAConnAsmName = New System.Reflection.AssemblyName(oSapDataHana.FullName)
        Catch exArgs As System.ArgumentNullException
            Throw New System.Exception("Sap.Data.Hana.v4.5 could not be found: " & exArgs.Message)
        Catch exImg As System.BadImageFormatException
            ' BadImageFormatException is raised when the assembly image cannot be loaded into this
            ' process, for example on a platform mismatch, which is why the message mentions x86.
            Throw New System.Exception("Sap.Data.Hana.v4.5 x86 could not be loaded: " & exImg.Message)
        End Try

    End Sub
    Public Shared Function GetNewHANAConnection(ByRef iRtn As Short, ByRef sRtnErr As String) As Object

        Dim oReturn As Object = Nothing

        Try
            ' Creates the provider object by type name with case-insensitive lookup. On any
            ' failure, including a missing assembly, iRtn becomes -1, sRtnErr gets the message and
            ' Nothing is returned. Both ByRef values are left untouched on success, so callers
            ' must reset them before the call.
            oReturn = System.Reflection.Assembly.Load(GetSAPDataHanaAssembly()).CreateInstance("Sap.Data.Hana.HanaConnection", True)
        Catch ex As Exception
            iRtn = -1
            sRtnErr = ex.Message
        End Try


        Return oReturn

    End Function

    Public Shared Function GetNewHANADataAdapter(ByRef iRtn As Short, ByRef sRtnErr As String) As Object

        Dim oReturn As Object = Nothing

        Try
            ' Same pattern as GetNewHANAConnection, for the data adapter type.
            oReturn = System.Reflection.Assembly.Load(GetSAPDataHanaAssembly()).CreateInstance("Sap.Data.Hana.HanaDataAdapter", True)
        Catch ex As Exception
            iRtn = -1
            sRtnErr = ex.Message
        End Try


        Return oReturn

    End Function

    Public Shared Function GetNewHANACommand(ByRef iRtn As Short, ByRef sRtnErr As String) As Object

        Dim oReturn As Object = Nothing

        Try
            ' Same pattern as GetNewHANAConnection, for the command type.
            oReturn = System.Reflection.Assembly.Load(GetSAPDataHanaAssembly()).CreateInstance("Sap.Data.Hana.HanaCommand", True)
        Catch ex As Exception
            iRtn = -1
            sRtnErr = ex.Message
        End Try


        Return oReturn

    End Function

    Public Shared Function GetNewHANAParameter(ByRef iRtn As Short, ByRef sRtnErr As String) As Object

        Dim oReturn As Object = Nothing

        Try
            ' Same pattern as GetNewHANAConnection, for the parameter type used by
            ' ConvertHANACommandObject.
            oReturn = System.Reflection.Assembly.Load(GetSAPDataHanaAssembly()).CreateInstance("Sap.Data.Hana.HanaParameter", True)
        Catch ex As Exception
            iRtn = -1
            sRtnErr = ex.Message
        End Try


        Return oReturn

    End Function

    Public Shared Function GetNewHANADataReader(ByRef iRtn As Short, ByRef sRtnErr As String) As Object

        Dim oReturn As Object = Nothing

        Try
            ' Same pattern as GetNewHANAConnection, for the data reader type.
            oReturn = System.Reflection.Assembly.Load(GetSAPDataHanaAssembly()).CreateInstance("Sap.Data.Hana.HanaDataReader", True)
        Catch ex As Exception
            iRtn = -1
            sRtnErr = ex.Message
        End Try


        Return oReturn

    End Function

    ''' <summary>
    ''' Copies a SqlCommand into a late-bound HANA command. Every occurrence of each SQL parameter
    ''' name is found and recorded, then sorted by position and replaced with ?, each with a new
    ''' HANA parameter added in the same order, because the markers are positional. A name used
    ''' twice in the text therefore yields two HANA parameters with the same value. Parameters
    ''' already on the HANA command are cleared.
    ''' </summary>
    Public Shared Sub ConvertHANACommandObject(ByVal oSQLCommand As SqlCommand, ByRef oHANACommand As Object)

        Dim oSQLParameter As SqlParameter
        Dim dtParameters As New DataTable
        Dim oRow As DataRow
        Dim iParameterIndex As Integer = 0
        Dim oSQLType As SqlDbType
        Dim iStart As Integer = 0
        Dim sStorage As String = ""
        Dim iRtn As Integer = 0
        Dim sRtnErr As String = ""

        ' Scratch table with one row per occurrence: the SQL name, its value, its character
        ' position in the original text, and its SqlDbType stored as a number.
        dtParameters.Columns.Add("Name")
        dtParameters.Columns.Add("Value")
        dtParameters.Columns.Add("Index", Type.GetType("System.Int32"))
        dtParameters.Columns.Add("Type", Type.GetType("System.Int16"))

        'Subtitute HANA parameter placeholder "?" for the SQL parameter marker "@Name"
        oHANACommand.CommandText = oSQLCommand.CommandText
        ' sStorage is a working copy in which found names are blanked out; the HANA command text
        ' itself is not changed until the second pass.
        sStorage = oSQLCommand.CommandText

        For Each oSQLParameter In oSQLCommand.Parameters
            iParameterIndex = 1
            Do Until iParameterIndex = 0
                ' Case-insensitive search for the name followed by a word boundary, so @Co does
                ' not match inside @Company. A failed Match reports Index 0, which ends the loop.
                iParameterIndex = Regex.Match(sStorage.ToUpper, Regex.Escape(oSQLParameter.ParameterName.ToUpper) & "\b").Index
                If iParameterIndex <> 0 Then
                    oRow = dtParameters.NewRow
                    oRow("Name") = oSQLParameter.ParameterName
                    oRow("Value") = oSQLParameter.Value
                    oRow("Index") = iParameterIndex
                    oRow("Type") = oSQLParameter.SqlDbType
                    dtParameters.Rows.Add(oRow)

                    'Replace the parameter name with placeholder characters.  This is necessary so we're not re-processing the same
                    'parameter over and over again since the match returns the first occurence of the parameter
                    sStorage = sStorage.Remove(iParameterIndex, Len(oSQLParameter.ParameterName))
                    ' After Remove, the name is put back as the same number of Z characters, so
                    ' the text length and every recorded index stay fixed. Example: in WHERE A =
                    ' @Co the name is found at 10 and the copy becomes WHERE A = ZZZ, so the next
                    ' search moves on to any later occurrence.
                    sStorage = Mid(sStorage, 1, iParameterIndex) & GetParameterPlaceHolder(Len(oSQLParameter.ParameterName)) & Mid(sStorage, iParameterIndex + 1, Len(sStorage))
                End If
            Loop
        Next

        ' Sorting by position gives the order in which the ? markers will appear, which must also
        ' be the order the HANA parameters are added.
        Dim aryParameters() As DataRow = dtParameters.Select("", "Index asc")

        'Now we have a correctly sorted list of SQL parameters by index
        oHANACommand.Parameters.Clear()
        For Each oRow In aryParameters
            'What is the array index of this parameter
            iStart = oHANACommand.CommandText.ToString.ToUpper.IndexOf(oRow("Name").ToString.ToUpper)

            'Replace sql parameter name with hana placeholder
            sStorage = Mid(oHANACommand.CommandText, 1, iStart)
            ' Splices the text around the name. With a = @P, iStart is 4 and the name length is 2,
            ' so Mid(...,1,4) keeps "a = " and Mid from position 7 keeps the rest, giving a = ?.
            oHANACommand.CommandText = sStorage & "?" & Mid(oHANACommand.CommandText, iStart + Len(oRow("Name").ToString) + 1, Len(oHANACommand.CommandText))

            Dim oHANAParameter As Object = HANAProvider.GetNewHANAParameter(iRtn, sRtnErr)
            ' The type was stored as a number, and converting its string form back gives the
            ' SqlDbType used by the mapping below.
            oSQLType = CType(oRow("Type").ToString, SqlDbType)

            ' Maps SQL Server types onto HANA type codes as noted beside each case. Several types
            ' collapse onto one code: Float and Decimal both become the Double code, the date-time
            ' variants become SecondDate, and any unlisted type falls back to the NVarChar code.
            Select Case oSQLType
                Case SqlDbType.Char
                    oHANAParameter.HanaDbType = 11 'Sap.Data.Hana.HanaDbType.NVarChar
                Case SqlDbType.VarChar
                    oHANAParameter.HanaDbType = 11 'Sap.Data.Hana.HanaDbType.NVarChar
                Case SqlDbType.Int
                    oHANAParameter.HanaDbType = 9 'Sap.Data.Hana.HanaDbType.Integer
                Case SqlDbType.Float
                    oHANAParameter.HanaDbType = 7 'Sap.Data.Hana.HanaDbType.Double
                Case SqlDbType.Bit
                    oHANAParameter.HanaDbType = 4 'Sap.Data.Hana.HanaDbType.Boolean
                Case SqlDbType.Date
                    oHANAParameter.HanaDbType = 6 'Sap.Data.Hana.HanaDbType.Date
                Case SqlDbType.DateTime
                    oHANAParameter.HanaDbType = 13 'Sap.Data.Hana.HanaDbType.SecondDate
                Case SqlDbType.DateTime2
                    oHANAParameter.HanaDbType = 13 'Sap.Data.Hana.HanaDbType.SecondDate
                Case SqlDbType.BigInt
                    oHANAParameter.HanaDbType = 2 'Sap.Data.Hana.HanaDbType.BigInt
                Case SqlDbType.Decimal
                    oHANAParameter.HanaDbType = 7 'Sap.Data.Hana.HanaDbType.Double
                Case SqlDbType.NChar
                    oHANAParameter.HanaDbType = 11 'Sap.Data.Hana.HanaDbType.NVarChar
                Case SqlDbType.NText
                    oHANAParameter.HanaDbType = 17 'Sap.Data.Hana.HanaDbType.Text
                Case SqlDbType.Text
                    oHANAParameter.HanaDbType = 17 'Sap.Data.Hana.HanaDbType.Text
                Case SqlDbType.NVarChar
                    oHANAParameter.HanaDbType = 11 'Sap.Data.Hana.HanaDbType.NVarChar
                Case SqlDbType.SmallDateTime
                    oHANAParameter.HanaDbType = 13 'Sap.Data.Hana.HanaDbType.SecondDate
                Case SqlDbType.SmallInt
                    oHANAParameter.HanaDbType = 16 'Sap.Data.Hana.HanaDbType.SmallInt
                Case SqlDbType.Time
                    oHANAParameter.HanaDbType = 18 'Sap.Data.Hana.HanaDbType.Time
                Case SqlDbType.Timestamp
                    oHANAParameter.HanaDbType = 19 'Sap.Data.Hana.HanaDbType.Timestamp
                Case SqlDbType.TinyInt
                    oHANAParameter.HanaDbType = 20 'Sap.Data.Hana.HanaDbType.TinyInt
                Case Else
                    oHANAParameter.HanaDbType = 11 'Sap.Data.Hana.HanaDbType.NVarChar
            End Select

            ' The Value column was created without a type, so it holds the string form of the SQL
            ' parameter's value, and that string is what the HANA parameter receives.
            oHANAParameter.Value = oRow("Value")
            oHANACommand.Parameters.Add(oHANAParameter)

        Next

    End Sub
    ''' <summary>
    ''' Looks up a HANA type code by its enum member name, ignoring case and surrounding spaces, by
    ''' reflecting over Sap.Data.Hana.HanaDbType in the loaded provider. Returns -1 when the name is
    ''' not a member; iRtn and sRtnErr are set only when an exception occurs.
    ''' </summary>
    Public Shared Function GetHANADbType(ByVal sHANADbType As String, ByRef iRtn As Short, ByRef sRtnErr As String) As Integer

        Dim iReturn As Integer = -1

        Try

            Dim oHanaType As System.Type
            oHanaType = System.Reflection.Assembly.Load(GetSAPDataHanaAssembly).GetType("Sap.Data.Hana.HanaDbType")

            If oHanaType Is Nothing Then
                sRtnErr = "Sap.Data.Hana.HanaDbType was not found"
                iRtn = -1
            End If

            Dim dHanaTypes As New Dictionary(Of String, Integer)

            Dim oFields As System.Reflection.FieldInfo() = oHanaType.GetFields

            For Each oInfo As System.Reflection.FieldInfo In oFields
                ' Enum members are static fields whose type is the enum itself, while the instance
                ' field holding the underlying value has an integer type, so this test keeps only
                ' the members.
                If oInfo.FieldType.IsEnum Then
                    ' GetRawConstantValue yields the member's underlying number; for example, the
                    ' NVarChar member is stored under the key NVARCHAR.
                    dHanaTypes.Add(oInfo.Name.ToUpper, Convert.ToInt32(oInfo.GetRawConstantValue))
                End If
            Next


            ' The input is trimmed and upper-cased to match the keys, so " nvarchar " finds
            ' NVARCHAR.
            If dHanaTypes.ContainsKey(sHANADbType.Trim.ToUpper) Then
                iReturn = dHanaTypes.Where(Function(s) s.Key.ToUpper = sHANADbType.Trim.ToUpper).First.Value
            End If

        Catch ex As Exception
            sRtnErr = ex.Message
            iRtn = -1
        End Try

        Return iReturn

    End Function

    'Example of how this works
    'Suppose you have this HANA SQL:
    'SELECT CURRENT_IDENTITY_VALUE() FROM DUMMY = OK, no cleanup needed
    'SELECT COUNT(*)[MyIntCount] FROM TEST WHERE COMPANY = ? =Indentifer needs quotes, 1 parameter
    'SELECT Company, Name, Other FROM Test WHERE Company = ? AND Name = ? AND name='Joe Blow' = Need quotes on indentifiers

    Public Shared Sub HANASQLRuntimeCleanup(bHANA As Boolean, ByRef sSQL As String)

        ' Rewrites sSQL in place: it collapses whitespace outside quotes, turns AS 'alias' into AS
        ' "alias", then swaps a few function names toward HANA when bHANA is True or back toward
        ' SQL Server when it is False. This pattern matches AS in any case followed by a
        ' single-quoted alias.
        Dim sCleanupMatchPattern As String = "[Aa][Ss] '[ A-z0-9]+'"
        Dim oMatch As Match
        Dim sNewSQL As String = ""

        'Convert alias single quotes 'Company' to double quotes for HANA indentifier
        'Single quotes without alias are not allowed and you will get a syntax error!

        Dim sRegexPattern As String = "\s+(?=(?:[^\'\""]*[\'\""][^\'\""]*[\'\""])*[^\'\""]*$)"
        ' The lookahead requires an even number of quote characters, single or double, between the
        ' whitespace and the end of the string, so only whitespace outside quoted text is
        ' collapsed. Example: SELECT  a FROM t WHERE n = 'Joe  Blow' keeps the double space inside
        ' the literal.
        Dim rxWhitespace As New Regex(sRegexPattern)
        sSQL = rxWhitespace.Replace(sSQL, " ")

        'Regular expressione find
        For Each oMatch In Regex.Matches(sSQL, sCleanupMatchPattern)
            sNewSQL = Mid(sSQL, 1, oMatch.Index)
            ' Each quote is swapped for one double quote, so the length is unchanged and the match
            ' positions found before the loop still line up for later matches. Example: SELECT
            ' COUNT(*) AS 'Cnt' becomes SELECT COUNT(*) AS "Cnt".
            sSQL = sNewSQL & oMatch.Value.Replace("'", Chr(34)) & Mid(sSQL, oMatch.Index + oMatch.Length + 1, Len(sSQL)) 'Re-assign cleaned up SQL string
        Next

        'If we are processing HANA
        If bHANA Then

            'MS SQL-Sever to HANA
            sSQL = Regex.Replace(sSQL, "([Ii][Ss][Nn][Uu][Ll][Ll][(])", "ifnull(")

            'Convert to generic correct SQL function for HANA
            'Some of these can be done, but verify you get the correct results for nulls
            sSQL = Regex.Replace(sSQL, "([Gg][Ee][Tt][Dd][Aa][Tt][Ee][(][)])", "current_date")
            ' Character classes make each pattern case-insensitive, so ISNULL(a,0) becomes
            ' ifnull(a,0) and GetDate() becomes current_date.
            sSQL = Regex.Replace(sSQL, "([Ll][Ee][Nn][(])", "length(")

        Else

            'HANA to MS-SQL
            sSQL = Regex.Replace(sSQL, "([Ii][Ff][Nn][Uu][Ll][Ll][(])", "isnull(")

            'Some of these can be done, but verify you get the correct results for nulls
            sSQL = Regex.Replace(sSQL, "([Cc][Uu][Rr][Rr][Ee][Nn][Tt][_][Dd][Aa][Tt][Ee])", "getdate()")
            ' Reverse mapping: IFNULL( becomes isnull(, CURRENT_DATE becomes getdate() and LENGTH(
            ' becomes len(.
            sSQL = Regex.Replace(sSQL, "([Ll][Ee][Nn][Gg][Tt][Hh][(])", "len(")

        End If


    End Sub

End Class
