' Stores named application settings as rows of an "AgilitySettings" DataTable, kept in
' AgilitySettings.xml under the folder that TrxCommon.GetFenbenexAppFolder returns for
' AgilityRoot. Every SaveValue overload first loads the whole file through GetSettingsTable. It
' then updates the matching row or appends a new typed row, and rewrites the entire DataSet to the
' same path, so each save is a full read-modify-write of the file. Read hands back the loaded
' table, and BuildAppSettingsDataTable supplies the empty table shape when nothing usable was
' read. SettingsAudit only declares fields.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports Fenbenex.Common
Public Class AgilitySettings

    ''' <summary>
    ''' ValueType codes written into new rows by the SaveValue overloads: 1 marks a string, 2 an
    ''' integer and 5 a boolean setting; an existing row keeps whatever code it already had.
    ''' </summary>
    Private Const c_iVALUE_TYPE_STRING As Short = 1
    Private Const c_iVALUE_TYPE_INT As Short = 2
    Private Const c_iVALUE_TYPE_BOOLEAN As Short = 5

    Public Sub New()

    End Sub
    ''' <summary>
    ''' GetSettingsTable returns -1 on failure and 0 otherwise, and the nonzero -1 tests as True, so
    ''' a failed load returns -1 at once; on success nothing is assigned to the result, so the
    ''' function returns 0.
    ''' </summary>
    Public Function SaveValue(ByVal p_sSettingName As String, ByVal iInteger As Integer, ByRef sRtnErrMsg As String) As Integer

        Dim bRtnFound As Boolean = False
        Dim dsRtnSettingsTable As DataSet = Nothing

        If GetSettingsTable(bRtnFound, dsRtnSettingsTable, sRtnErrMsg) Then
            Return -1
        End If

        Dim rowSetting As DataRow
        Dim bSettingFound As Boolean = False

        For Each rowSetting In dsRtnSettingsTable.Tables("AgilitySettings").Rows
            ' Names match after trimming and upper-casing both sides, so " retrycount" finds a row
            ' stored as "RetryCount"; only the first match is updated and any later duplicate is
            ' left alone.
            If rowSetting("SettingName").ToString.Trim.ToUpper = p_sSettingName.Trim.ToUpper Then
                bSettingFound = True
                rowSetting("IntValue") = iInteger
                Exit For
            End If
        Next

        ' A new row keeps the name exactly as passed, untrimmed, and gets ValueType 2; its other
        ' value columns take the defaults from BuildAppSettingsDataTable when the table was built
        ' there.
        If bSettingFound = False Then

            rowSetting = dsRtnSettingsTable.Tables("AgilitySettings").NewRow
            rowSetting("SettingName") = p_sSettingName
            rowSetting("ValueType") = c_iVALUE_TYPE_INT
            rowSetting("IntValue") = iInteger
            dsRtnSettingsTable.Tables("AgilitySettings").Rows.Add(rowSetting)
        End If

        Dim xUtils As New TrxCommon
        Dim sSettingsFolderPath As String = ""
        Dim sSettingsFileName As String = "AgilitySettings.xml"

        xUtils.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolderPath, sRtnErrMsg)

        ' WriteXml replaces the file with every table in the DataSet and by default writes no
        ' schema, so the next ReadXml infers the columns from the data.
        dsRtnSettingsTable.WriteXml(sSettingsFolderPath & "\" & sSettingsFileName)

    End Function
    ''' <summary>
    ''' Same flow as the integer overload, but writes BooleanValue and gives a new row ValueType 5.
    ''' </summary>
    Public Function SaveValue(ByVal p_sSettingName As String, ByVal bBooleanValue As Boolean, ByRef sRtnErrMsg As String) As Integer

        Dim bRtnFound As Boolean = False
        Dim dsRtnSettingsTable As DataSet = Nothing

        If GetSettingsTable(bRtnFound, dsRtnSettingsTable, sRtnErrMsg) Then
            Return -1
        End If

        Dim rowSetting As DataRow
        Dim bSettingFound As Boolean = False

        For Each rowSetting In dsRtnSettingsTable.Tables("AgilitySettings").Rows
            If rowSetting("SettingName").ToString.Trim.ToUpper = p_sSettingName.Trim.ToUpper Then
                bSettingFound = True
                rowSetting("BooleanValue") = bBooleanValue
                Exit For
            End If
        Next

        If bSettingFound = False Then

            rowSetting = dsRtnSettingsTable.Tables("AgilitySettings").NewRow
            rowSetting("SettingName") = p_sSettingName
            rowSetting("ValueType") = c_iVALUE_TYPE_BOOLEAN
            rowSetting("BooleanValue") = bBooleanValue
            dsRtnSettingsTable.Tables("AgilitySettings").Rows.Add(rowSetting)
        End If
        Dim xUtils As New TrxCommon
        Dim sSettingsFolderPath As String = ""
        Dim sSettingsFileName As String = "AgilitySettings.xml"

        xUtils.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolderPath, sRtnErrMsg)

        dsRtnSettingsTable.WriteXml(sSettingsFolderPath & "\" & sSettingsFileName)

    End Function
    ''' <summary>
    ''' Unlike the other two overloads this one wraps the work in Try, so an exception yields -1
    ''' with a message naming the last step reached; success returns 0.
    ''' </summary>
    Public Function SaveValue(ByVal p_sSettingName As String, ByVal sStringValue As String, ByRef sRtnErrMsg As String) As Integer

        Dim bRtnFound As Boolean = False
        Dim dsRtnSettingsTable As DataSet = Nothing
        ' Progress marker reported in the error text; as a Double it can hold sub-steps, so a
        ' failure while adding a new row reports "Error point:3.5".
        Dim iErrPoint As Double = 0

        Try

            If GetSettingsTable(bRtnFound, dsRtnSettingsTable, sRtnErrMsg) Then
                Return -1
            End If
            iErrPoint = 1

            Dim rowSetting As DataRow
            Dim bSettingFound As Boolean = False

            iErrPoint = 2
            For Each rowSetting In dsRtnSettingsTable.Tables("AgilitySettings").Rows
                iErrPoint = 2.1
                If rowSetting("SettingName").ToString.Trim.ToUpper = p_sSettingName.Trim.ToUpper Then
                    iErrPoint = 2.2
                    bSettingFound = True
                    rowSetting("StringValue") = sStringValue
                    Exit For
                End If
            Next
            iErrPoint = 3
            If bSettingFound = False Then
                iErrPoint = 3.1
                rowSetting = dsRtnSettingsTable.Tables("AgilitySettings").NewRow
                iErrPoint = 3.2
                rowSetting("SettingName") = p_sSettingName
                iErrPoint = 3.3
                rowSetting("ValueType") = c_iVALUE_TYPE_STRING
                iErrPoint = 3.4
                rowSetting("StringValue") = sStringValue
                iErrPoint = 3.5
                dsRtnSettingsTable.Tables("AgilitySettings").Rows.Add(rowSetting)
                iErrPoint = 3.6
            End If
            Dim xUtils As New TrxCommon
            Dim sSettingsFolderPath As String = ""
            Dim sSettingsFileName As String = "AgilitySettings.xml"
            iErrPoint = 4
            xUtils.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolderPath, sRtnErrMsg)

            dsRtnSettingsTable.WriteXml(sSettingsFolderPath & "\" & sSettingsFileName)
            iErrPoint = 5
        Catch ex As Exception
            sRtnErrMsg = "SaveValue:" & ex.Message & " Error point:" & iErrPoint.ToString
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Passes GetSettingsTable's code and found flag through unchanged. When loading fails the
    ''' DataSet has no tables, and indexing a DataTableCollection by a missing name gives Nothing,
    ''' so dtRtnValues comes back Nothing alongside -1.
    ''' </summary>
    Public Function Read(ByRef bRtnFound As Boolean, ByRef dtRtnValues As DataTable, ByRef sRtnErrMsg As String) As Integer

        Dim dsRtnSettingsTable As DataSet = Nothing

        Dim iRtn As Integer = GetSettingsTable(bRtnFound, dsRtnSettingsTable, sRtnErrMsg)

        dtRtnValues = dsRtnSettingsTable.Tables("AgilitySettings")
        Read = iRtn

    End Function

    ''' <summary>
    ''' Replaces the caller's DataSet with a new one and clears bRtnFound before any work, so a
    ''' failed folder lookup leaves them empty and False; returns -1 on any failure and 0 otherwise,
    ''' since success never assigns a result.
    ''' </summary>
    Private Function GetSettingsTable(ByRef bRtnFound As Boolean, ByRef dsRtnSettingsTable As DataSet, ByRef sRtnErrMsg As String) As Integer

        Dim sSettingsFolderPath As String = ""
        Dim xUtils As New TrxCommon
        Dim dtSettings As DataTable = Nothing

        dsRtnSettingsTable = New DataSet
        bRtnFound = False

        Try

            If xUtils.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sSettingsFolderPath, sRtnErrMsg) = -1 Then
                Return -1
            End If


            Dim sSettingsFileName As String = "AgilitySettings.xml"

            ' A blank folder returns -1 with an empty DataSet and bRtnFound False.
            If sSettingsFolderPath.Trim = "" Then    'Invalid path? No application directory
                sRtnErrMsg = "GetSettingsTable: settings folder not found"
                Return -1
            End If

            ' A missing file yields the built table; because that table is named
            ' "AgilitySettings", the check below then sets bRtnFound True, so the flag does not
            ' mean the file existed.
            If System.IO.File.Exists(sSettingsFolderPath & "\" & sSettingsFileName) = False Then
                'Create the table in a dataset
                dtSettings = BuildAppSettingsDataTable()
                dsRtnSettingsTable.Tables.Add(dtSettings)
            Else
                ' ReadXml infers tables and columns from the file, so a table read here may differ
                ' in column types from the one BuildAppSettingsDataTable makes.
                dsRtnSettingsTable.ReadXml(sSettingsFolderPath & "\" & sSettingsFileName)
            End If

            ' Reached only when the file exists but holds no "AgilitySettings" element; the empty
            ' table is added and bRtnFound stays False.
            If dsRtnSettingsTable.Tables.Contains("AgilitySettings") = False Then
                dtSettings = BuildAppSettingsDataTable()
                dsRtnSettingsTable.Tables.Add(dtSettings)
            Else

                bRtnFound = True
            End If

        Catch ex As Exception
            sRtnErrMsg = "GetSettingsTable:" & ex.Message
            Return -1
        Finally
            xUtils = Nothing

        End Try

    End Function


    ''' <summary>
    ''' Builds an empty "AgilitySettings" table with one column per value type; ValueType,
    ''' StringValue, IntValue and DecimalValue default to 0, "" and 0, while DateValue has no
    ''' default and starts as DBNull.
    ''' </summary>
    Public Function BuildAppSettingsDataTable() As DataTable

        Dim column As DataColumn
        Dim dtRtnTable As DataTable
        dtRtnTable = New DataTable("AgilitySettings")

        'Column order below for sort;
        column = dtRtnTable.Columns.Add("SettingName")
        column.DataType = System.Type.GetType("System.String")

        With dtRtnTable
            column = .Columns.Add("ValueType")
            column.DataType = System.Type.GetType("System.Int16")
            column.DefaultValue = 0

            column = .Columns.Add("StringValue")
            column.DataType = System.Type.GetType("System.String")
            column.DefaultValue = ""

            column = .Columns.Add("IntValue")
            column.DataType = System.Type.GetType("System.Int32")
            column.DefaultValue = 0

            column = .Columns.Add("DecimalValue")
            column.DataType = System.Type.GetType("System.Double")
            column.DefaultValue = 0

            column = .Columns.Add("DateValue")
            column.DataType = System.Type.GetType("System.DateTime")

            column = .Columns.Add("BooleanValue")
            column.DataType = System.Type.GetType("System.Boolean")
            column.DefaultValue = -1 'True

        End With

        BuildAppSettingsDataTable = dtRtnTable

    End Function

End Class

''' <summary>
''' Declares only private fields; initialising with Nothing gives the Integer and Double fields 0
''' and the Date field its minimum value, while the String fields stay Nothing.
''' </summary>
Public Class SettingsAudit
    Private c_sOptionGroupName As String = Nothing
    Private c_sOptionPageName As String = Nothing
    Private c_sOptionScreenText As String = Nothing
    Private c_sSettingGroup As String = Nothing
    Private c_sSettingName As String = Nothing
    Private c_iValueType As Integer = Nothing
    Private c_sStringValue As String = Nothing
    Private c_iIntValue As Integer = Nothing
    Private c_dDecimalValue As Double = Nothing
    Private c_dtDateValue As Date = Nothing
    Private c_iLongValue As Integer = Nothing
    Private c_dDblValue As Double = Nothing
    Private c_sUserName As String = Nothing

End Class
