' Keeps a set of on/off debug switches in an INI-style text file called DebugOptions.ini under the
' application root folder, which comes from TrxCommon.GetFenbenexAppFolder. The constructor reads
' the file once, and every property getter answers from that cached copy of the lines. Property
' setters only record pending values. BuildDebugOptionFile merges those pending values with the
' lines on disk and rewrites the whole file, grouped under fixed section headings.
' ReturnFileDataTable and the table-based SaveSettings overload form a separate round trip: the
' file becomes a DataTable of GROUP and VALUE rows, and the edited table is written back in SeqNo
' order.
Imports System.Data
Imports System.IO


Public Class DebugFlags
    ''' <summary>
    ''' Holds the four section headings in the order they are written. IsHeading uses this list to
    ''' tell group lines from value lines, and BuildDebugOptionFile writes the sections in this
    ''' order.
    ''' </summary>
    Private c_colSections As New Collection
    ''' <summary>
    ''' The name starts with a backslash, so it is appended straight onto the root folder path
    ''' without adding a separator.
    ''' </summary>
    Private c_sFILE_NAME As String = "\DebugOptions.ini"
    ''' <summary>
    ''' A snapshot of the file's lines taken in the constructor. It stays Nothing when the file is
    ''' missing or could not be read, and then every getter returns False.
    ''' </summary>
    Private c_sAllDebugValues() As String
    ''' <summary>
    ''' Each key ends with "=". Lookups do a case-insensitive substring match on it, and
    ''' CheckIfTurnedOn uses it as the prefix of the line it builds.
    ''' </summary>
    Private Const c_sCOMPANY_LOAD As String = "CompanyLoad="
    Private Const c_sCONNECTION As String = "Connection="
    Private Const c_sPRINTING As String = "Printing="
    Private Const c_sPP4_CONFIRM_SHIP As String = "PP4ConfirmShip="
    Private Const c_sAGILITY_TRX_DESIGN As String = "TrxDesigner="
    Private Const c_sAGILITY_TRX_FORM As String = "TrxForm="
    Private Const c_sDISTR_CENTER_CHECK As String = "DistrCenter="
    Private Const c_sLAYOUT_BYPASS_SIZE_CHECK As String = "LayoutSizeBypass="
    Private Const c_sLAYOUT_MONITOR_SIZE As String = "LayoutSizeMonitor="
    Private Const c_sCONCURRENCY As String = "Concurrency="
    ''' <summary>
    ''' These are pending values for BuildDebugOptionFile. Nothing means "keep whatever the file
    ''' already says", while True or False overrides the file's value on the next rebuild.
    ''' </summary>
    Private c_bNewValueCompanyLoad As Boolean? = Nothing
    Private c_bNewValueConnection As Boolean? = Nothing
    Private c_bNewValuePrinting As Boolean? = Nothing
    Private c_bNewValuePP4ConfirmShip As Boolean? = Nothing
    Private c_bNewValueTrxDesign As Boolean? = Nothing
    Private c_bNewValueTrxForm As Boolean? = Nothing
    Private c_bNewValueDcCheck As Boolean? = Nothing
    Private c_bNewValueLayoutSize As Boolean? = Nothing
    Private c_bLayoutSizeMonitor As Boolean? = Nothing
    Private c_bNewConcurrency As Boolean? = Nothing

    ''' <summary>
    ''' The headings must be added before the file is read, because IsHeading and
    ''' BuildDebugOptionFile depend on them. The read's error flag and message are discarded, so a
    ''' failed read just leaves c_sAllDebugValues as Nothing.
    ''' </summary>
    Public Sub New()
        c_colSections.Add("[SYSTEM]")
        c_colSections.Add("[PP4]")
        c_colSections.Add("[AGILITY EXPLORER]")
        c_colSections.Add("[AGILITY DESIGNER]")
        Dim bCheck As Boolean = False
        Dim sCheck As String = ""
        ReadEntireDebugFile(c_sAllDebugValues, bCheck, sCheck)
    End Sub
    ''' <summary>
    ''' The getter reads the constructor-time snapshot and never returns Nothing. The setter only
    ''' stores a pending value, so reading the property right after setting it still gives the old
    ''' file value. The same pattern applies to every property below.
    ''' </summary>
    Public Property DebugCompanyLoad As Boolean?
        Get
            Return IsTurnedOn(c_sCOMPANY_LOAD)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValueCompanyLoad = bEnabled
        End Set
    End Property
    Public Property DebugLayoutSizeBypass As Boolean?
        Get
            Return IsTurnedOn(c_sLAYOUT_BYPASS_SIZE_CHECK)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValueLayoutSize = bEnabled
        End Set
    End Property
    Public Property LayoutSizeMonitor As Boolean?
        Get
            Return IsTurnedOn(c_sLAYOUT_MONITOR_SIZE)
        End Get
        Set(bEnabled As Boolean?)
            c_bLayoutSizeMonitor = bEnabled
        End Set
    End Property
    Public Property DebugConcurrency As Boolean?
        Get
            Return IsTurnedOn(c_sCONCURRENCY)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewConcurrency = bEnabled
        End Set
    End Property

    Public Property DebugConnection As Boolean?
        Get
            Return IsTurnedOn(c_sCONNECTION)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValueConnection = bEnabled
        End Set
    End Property
    Public Property DebugPrinting As Boolean?
        Get
            Return IsTurnedOn(c_sPRINTING)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValuePrinting = bEnabled
        End Set
    End Property
    Public Property DebugPP4ConfirmShip As Boolean?
        Get
            Return IsTurnedOn(c_sPP4_CONFIRM_SHIP)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValuePP4ConfirmShip = bEnabled
        End Set
    End Property
    Public Property DebugAgilityTrxDesign As Boolean?
        Get
            Return IsTurnedOn(c_sAGILITY_TRX_DESIGN)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValueTrxDesign = bEnabled
        End Set
    End Property
    Public Property DebugAgilityTrxForm As Boolean?
        Get
            Return IsTurnedOn(c_sAGILITY_TRX_FORM)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValueTrxForm = bEnabled
        End Set
    End Property
    Public Property DebugDistributionCenterCheck As Boolean?
        Get
            Return IsTurnedOn(c_sDISTR_CENTER_CHECK)
        End Get
        Set(bEnabled As Boolean?)
            c_bNewValueDcCheck = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 on success, and also when the file is simply absent. In that case bRtnFileFound is
    ''' False and dtRtnDataTable is left untouched. It returns -1 with a message when the root
    ''' folder is unknown or reading fails.
    ''' </summary>
    Public Function ReturnFileDataTable(ByRef bRtnFileFound As Boolean, ByRef dtRtnDataTable As DataTable, ByRef sRtnErrMsg As String) As Integer
        Try
            bRtnFileFound = False
            Dim clsTrxCommon As New TrxCommon()
            Dim sFenbenexRootPath As String = ""

            clsTrxCommon.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRootPath, sRtnErrMsg)
            ' GetFenbenexAppFolder's own result code is ignored, and only an empty path is treated
            ' as failure.
            If sFenbenexRootPath.Trim = "" Then
                sRtnErrMsg = "ReturnFileDataTable:Fenbenex Root folder not found"
                Return -1
            End If
            If File.Exists(sFenbenexRootPath & c_sFILE_NAME) Then
                bRtnFileFound = True
            Else
                ' Exit Function returns the default value 0, so callers must check bRtnFileFound
                ' rather than the return code to detect a missing file.
                Exit Function
            End If
            dtRtnDataTable = New DataTable
            dtRtnDataTable.Columns.Add("RecordID")
            dtRtnDataTable.Columns.Add("Name")
            dtRtnDataTable.Columns.Add("Type")
            ' Name and Type are left as untyped (string) columns. SettingValue is typed Boolean so
            ' it can bind to a check box, and SeqNo is typed Int16 so the DataView sort in
            ' SaveSettings is numeric rather than textual.
            Dim oColumn As New DataColumn
            oColumn = dtRtnDataTable.Columns.Add("SettingValue")
            oColumn.DataType = Type.GetType("System.Boolean")
            dtRtnDataTable.Columns.Add("Parent")
            oColumn = dtRtnDataTable.Columns.Add("SeqNo")
            oColumn.DataType = Type.GetType("System.Int16")

            Dim sFileContents() As String = File.ReadAllLines(sFenbenexRootPath & c_sFILE_NAME)
            Dim sLine As String = ""
            Dim drNewRow As DataRow = Nothing
            Dim sSeqNo As Int16 = 0
            Dim sParentRecordId As String = ""
            For Each sLine In sFileContents
                ' This skips blank or one-character lines; they consume no sequence number.
                If sLine.Length < 2 Then Continue For
                ' Numbers go up in steps of 10. For example, "[SYSTEM]", "Connection=0" and
                ' "Printing=1" get 10, 20 and 30, which leaves gaps for rows inserted between
                ' them.
                sSeqNo += 10
                drNewRow = dtRtnDataTable.NewRow
                ' Only the four headings in c_colSections become GROUP rows. Any other line is
                ' parsed as a VALUE line.
                If IsHeading(sLine) Then
                    drNewRow("Name") = sLine
                    drNewRow("Type") = "GROUP"
                    drNewRow("SettingValue") = False
                    drNewRow("Parent") = ""
                    drNewRow("SeqNo") = sSeqNo
                    drNewRow("RecordID") = Guid.NewGuid.ToString
                    ' The new GUID becomes the parent of every following value row until the next
                    ' heading. Value lines that appear before any heading get an empty Parent.
                    sParentRecordId = drNewRow("RecordID").ToString
                Else
                    ' The last two characters are assumed to be "=0" or "=1". For example,
                    ' "Printing=1" gives the name "Printing" and, from the final "1", the value
                    ' True.
                    drNewRow("Name") = sLine.Substring(0, sLine.Length - 2)
                    drNewRow("Type") = "VALUE"
                    If sLine.Substring(sLine.Length - 1, 1) = "1" Then
                        drNewRow("SettingValue") = True
                    Else
                        drNewRow("SettingValue") = False
                    End If
                    drNewRow("Parent") = sParentRecordId
                    drNewRow("SeqNo") = sSeqNo
                    drNewRow("RecordID") = Guid.NewGuid.ToString
                End If

                dtRtnDataTable.Rows.Add(drNewRow)
            Next
        Catch ex As Exception
            sRtnErrMsg = "ReturnFileDataTable:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the file from a table shaped like the one ReturnFileDataTable produces. A VALUE row
    ''' named "Printing" with True is written as "Printing=1", which that method reads back to the
    ''' same name and value. Returns 0 on success or when the table is Nothing, and -1 on error.
    ''' </summary>
    Public Function SaveSettings(dtDataTable As DataTable, ByRef sRtnErrMsg As String) As Integer
        sRtnErrMsg = ""
        Try
            ' A Nothing table returns 0 without touching the existing file.
            If dtDataTable Is Nothing Then Exit Function
            Dim clsTrxCommon As New TrxCommon()
            Dim sFenbenexRootPath As String = ""
            clsTrxCommon.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRootPath, sRtnErrMsg)
            If sFenbenexRootPath.Trim = "" Then
                sRtnErrMsg = "BuildDebugOptionFile:Fenbenex Root folder not found"
                Return -1
            End If
            ' The old file is removed first, so the append-mode writer below starts from an empty
            ' file.
            If File.Exists(sFenbenexRootPath & c_sFILE_NAME) Then
                File.Delete(sFenbenexRootPath & c_sFILE_NAME)
            End If
            Dim sRecName As String = ""
            Dim bRecValue As Boolean = False
            ' Sorting by SeqNo restores the original line order. CurrentRows leaves out rows that
            ' were deleted in the table, so those lines disappear from the file.
            Dim dataView As New DataView(dtDataTable, "", "SeqNo", DataViewRowState.CurrentRows)
            Dim drCurrent As DataRowView

            Dim oWriter As New StreamWriter(sFenbenexRootPath & c_sFILE_NAME, True)
            Dim sValue As Int16 = 0
            For Each drCurrent In dataView
                Dim sRecType As String = drCurrent.Item("Type")
                sRecName = drCurrent.Item("Name")
                ' An unset check box (DBNull) is saved as 0.
                If IsDBNull(drCurrent.Item("SettingValue")) Then
                    bRecValue = False
                Else
                    bRecValue = drCurrent.Item("SettingValue")
                End If
                sValue = IIf(bRecValue, 1, 0)
                ' The Type value is trimmed and upper-cased before the comparison. Rows whose Type
                ' is neither GROUP nor VALUE are not written.
                Select Case sRecType.Trim.ToUpper
                    Case "GROUP"
                        oWriter.WriteLine(sRecName)

                    Case "VALUE"
                        oWriter.WriteLine(sRecName & "=" & sValue.ToString.Trim)

                    Case Else
                End Select
            Next
            oWriter.Close()

        Catch ex As Exception
            sRtnErrMsg = "SaveSettings:" & ex.Message
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Delegates to BuildDebugOptionFile, which applies the pending property values. It returns -1
    ''' on failure, and otherwise the default 0. An exception is swallowed and also yields 0.
    ''' </summary>
    Public Function SaveSettings(ByRef sRtnErrMsg As String) As Integer
        Try
            If BuildDebugOptionFile(sRtnErrMsg) <> 0 Then Return -1
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Compares after trimming and upper-casing both sides, so "[pp4]" counts as a heading.
    ''' </summary>
    Private Function IsHeading(sSettingName As String) As Boolean
        Dim bIsHeading As Boolean = False
        Dim sSection As String = ""
        For Each sSection In c_colSections
            If sSection.Trim.ToUpper = sSettingName.Trim.ToUpper Then
                bIsHeading = True
                Exit For
            End If

        Next

        Return bIsHeading
    End Function

    ''' <summary>
    ''' A line counts as on when it contains the key anywhere (ignoring case) and its last character
    ''' is "1". A matching line that ends in "0" does not stop the search. So if "Printing=0" is
    ''' followed by "Printing=1", the result is still True.
    ''' </summary>
    Private Function IsTurnedOn(sSettingName As String) As Boolean
        Dim bFound As Boolean = False
        If c_sAllDebugValues Is Nothing Then Return False
        Dim sLine As String = ""
        For Each sLine In c_sAllDebugValues
            sLine = sLine.Trim.ToUpper
            If sLine.Contains(sSettingName.Trim.ToUpper) Then
                ' Any line that contains the key is at least as long as the key, so taking its
                ' last character cannot go out of range here.
                If sLine.Substring(sLine.Length - 1, 1) = "1" Then
                    bFound = True
                    Exit For
                End If
            End If
        Next
        IsTurnedOn = bFound
    End Function

    ''' <summary>
    ''' Builds the line to write for one key from the old file contents, using the key's own casing:
    ''' for example "Connection=" becomes "Connection=1" or "Connection=0". The Integer result is
    ''' never set, so it is always 0.
    ''' </summary>
    Private Function CheckIfTurnedOn(strFileContents() As String, sSettingName As String, ByRef sNewSettingValue As String) As Integer
        Dim sLine As String = ""
        ' The default is off. A key missing from the file, or a file that was never read, is
        ' written back as "=0".
        sNewSettingValue = sSettingName & "0"
        If strFileContents Is Nothing Then Exit Function
        For Each sLine In strFileContents
            sLine = sLine.Trim.ToUpper
            If sLine.Contains(sSettingName.Trim.ToUpper) Then
                If sLine.Substring(sLine.Length - 1, 1) = "1" Then
                    sNewSettingValue = sSettingName & "1"
                    Exit For
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns 0 with bRtnExists False and strFileContents unchanged when the file is absent. It
    ''' returns -1 only when the root folder is unknown or the read throws.
    ''' </summary>
    Private Function ReadEntireDebugFile(ByRef strFileContents() As String, ByRef bRtnExists As Boolean, ByRef sRtnErrMsg As String) As Integer
        Try
            bRtnExists = False
            Dim clsTrxCommon As New TrxCommon()
            Dim sFenbenexRootPath As String = ""
            clsTrxCommon.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRootPath, sRtnErrMsg)
            If sFenbenexRootPath.Trim = "" Then
                sRtnErrMsg = "BuildDebugFlagFile:Fenbenex Root folder not found"
                Return -1
            End If
            If File.Exists(sFenbenexRootPath & c_sFILE_NAME) Then
                bRtnExists = True
            Else
                Exit Function
            End If
            strFileContents = File.ReadAllLines(sFenbenexRootPath & c_sFILE_NAME)
        Catch ex As Exception
            sRtnErrMsg = "DebugFlags:BuildDebugFlagFile:" & ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the file as each heading in c_colSections followed by that section's fixed keys.
    ''' For each key, a pending property value wins; otherwise the old file's value is kept.
    ''' Example: the file has "Printing=1", DebugPrinting was set to False, and DebugConnection was
    ''' never set. The result is "Connection=" plus its old value, then "Printing=0". Keys not
    ''' listed here are not written back.
    ''' </summary>
    Public Function BuildDebugOptionFile(ByRef sRtnErrMsg As String) As Integer
        Try
            Dim clsTrxCommon As New TrxCommon()
            Dim sFenbenexRootPath As String = ""
            clsTrxCommon.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFenbenexRootPath, sRtnErrMsg)
            If sFenbenexRootPath.Trim = "" Then
                sRtnErrMsg = "BuildDebugOptionFile:Fenbenex Root folder not found"
                Return -1
            End If

            Dim strFileContents() As String = Nothing
            Dim bFileExists As Boolean = False
            ' The file must be read before it is deleted below, because its lines are the source
            ' of every value that has no pending override.
            If ReadEntireDebugFile(strFileContents, bFileExists, sRtnErrMsg) <> 0 Then
                sRtnErrMsg = "BuildDebugOptionFile:Fenbenex Root folder not found"
                Return -1
            End If
            If bFileExists = True Then
                File.Delete(sFenbenexRootPath & c_sFILE_NAME)
            End If
            ' Append mode still yields a fresh file, because any existing file was deleted just
            ' above.
            Dim oWriter As New StreamWriter(sFenbenexRootPath & c_sFILE_NAME, True)

            Dim sSection As String = ""
            Dim strOutputLine As String = ""
            ' The heading is written first, and the Select then emits that section's keys in a
            ' fixed order. For [SYSTEM] the order is Connection, CompanyLoad, Printing,
            ' Concurrency.
            For Each sSection In c_colSections
                oWriter.WriteLine(sSection)
                Select Case sSection.Trim.ToUpper
                    Case "[SYSTEM]"
                        ' strOutputLine is always refreshed here before it is used, so a value
                        ' from the previous key is never written by mistake.
                        CheckIfTurnedOn(strFileContents, c_sCONNECTION, strOutputLine)
                        If c_bNewValueConnection.HasValue Then
                            If c_bNewValueConnection Then
                                oWriter.WriteLine("Connection=" & "1")
                            Else
                                oWriter.WriteLine("Connection=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sCOMPANY_LOAD, strOutputLine)
                        If c_bNewValueCompanyLoad.HasValue Then
                            If c_bNewValueCompanyLoad Then
                                oWriter.WriteLine("CompanyLoad=" & "1")
                            Else
                                oWriter.WriteLine("CompanyLoad=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sPRINTING, strOutputLine)
                        If c_bNewValuePrinting.HasValue Then
                            If c_bNewValuePrinting Then
                                oWriter.WriteLine("Printing=" & "1")
                            Else
                                oWriter.WriteLine("Printing=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sCONCURRENCY, strOutputLine)
                        If c_bNewConcurrency.HasValue Then
                            If c_bNewConcurrency Then
                                oWriter.WriteLine("Concurrency=" & "1")
                            Else
                                oWriter.WriteLine("Concurrency=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If

                    ' [PP4] holds PP4ConfirmShip and then DistrCenter, each following the same
                    ' override-or-keep rule.
                    Case "[PP4]"
                        CheckIfTurnedOn(strFileContents, c_sPP4_CONFIRM_SHIP, strOutputLine)
                        If c_bNewValuePP4ConfirmShip.HasValue Then
                            If c_bNewValuePP4ConfirmShip Then
                                oWriter.WriteLine("PP4ConfirmShip=" & "1")
                            Else
                                oWriter.WriteLine("PP4ConfirmShip=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sDISTR_CENTER_CHECK, strOutputLine)
                        If c_bNewValueDcCheck.HasValue Then
                            If c_bNewValueDcCheck Then
                                oWriter.WriteLine("DistrCenter=" & "1")
                            Else
                                oWriter.WriteLine("DistrCenter=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If

                    ' [AGILITY EXPLORER] holds TrxForm, LayoutSizeBypass and LayoutSizeMonitor, in
                    ' that order.
                    Case "[AGILITY EXPLORER]"
                        CheckIfTurnedOn(strFileContents, c_sAGILITY_TRX_FORM, strOutputLine)
                        If c_bNewValueTrxForm.HasValue Then
                            If c_bNewValueTrxForm Then
                                oWriter.WriteLine("TrxForm=" & "1")
                            Else
                                oWriter.WriteLine("TrxForm=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sLAYOUT_BYPASS_SIZE_CHECK, strOutputLine)
                        If c_bNewValueLayoutSize.HasValue Then
                            If c_bNewValueLayoutSize Then
                                oWriter.WriteLine("LayoutSizeBypass=" & "1")
                            Else
                                oWriter.WriteLine("LayoutSizeBypass=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                        CheckIfTurnedOn(strFileContents, c_sLAYOUT_MONITOR_SIZE, strOutputLine)
                        If c_bLayoutSizeMonitor.HasValue Then
                            If c_bLayoutSizeMonitor Then
                                oWriter.WriteLine("LayoutSizeMonitor=" & "1")
                            Else
                                oWriter.WriteLine("LayoutSizeMonitor=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If

                    ' [AGILITY DESIGNER] holds only TrxDesigner.
                    Case "[AGILITY DESIGNER]"
                        CheckIfTurnedOn(strFileContents, c_sAGILITY_TRX_DESIGN, strOutputLine)
                        If c_bNewValueTrxDesign.HasValue Then
                            If c_bNewValueTrxDesign Then
                                oWriter.WriteLine("TrxDesigner=" & "1")
                            Else
                                oWriter.WriteLine("TrxDesigner=" & "0")
                            End If
                        Else
                            oWriter.WriteLine(strOutputLine)
                        End If
                End Select
            Next
            ' The writer is closed only on the success path. The method then returns the default
            ' 0.
            oWriter.Close()


        Catch ex As Exception
            sRtnErrMsg = "DebugFlags:BuildDebugOptionFile:" & ex.Message
            Return -1
        End Try
    End Function
End Class
