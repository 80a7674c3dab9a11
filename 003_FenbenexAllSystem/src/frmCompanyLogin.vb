' Lets the user pick a server and database from a list kept in CompanyList.XML, in the folder
' returned by GetFenbenexAppFolder. On load, RefreshCompanyList reads that file into
' f_dsCompanyList, binds the grid to it and focuses the row with the latest LastUsed value. Adding
' a row through the connect dialog, or deleting one, changes the same dataset and rewrites the
' file with its schema. Choosing a row with OK or a double-click stores its server and database,
' stamps its LastUsed time and sets DialogResult to OK. SelectedServer and SelectedDatabase expose
' that choice, and FormClosing refuses an OK close while either value is blank.
#Region "Imports"
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.LookAndFeel
Imports Fenbenex.AllSystem.TrxEnums
#End Region

Public Class frmCompanyLogin

    ''' <summary>
    ''' Title given to the connect dialog in ShowAddCompanyScreen; PackageName replaces it.
    ''' </summary>
    Private f_sPackageName As String = "Agility"
    ''' <summary>
    ''' Holds the list the grid shows. RefreshCompanyList replaces it with a new DataSet on every
    ''' read, so rows taken from an earlier instance no longer belong to it.
    ''' </summary>
    Private f_dsCompanyList As New DataSet
    ''' <summary>
    ''' Scratch table that UpdateSavedCompanyList fills and then moves into f_dsCompanyList. Its
    ''' columns come from BuildDataSetForCompanyList, which adds only the ones that are missing.
    ''' </summary>
    Private f_dtNewCompanyList As New DataTable
    Private f_oTrxComm As New TrxCommon
    ''' <summary>
    ''' Set only by ProcessSelectedCompany and cleared by Cancel. An empty value means no choice,
    ''' which FormClosing checks.
    ''' </summary>
    Private f_sSelectedServer As String = ""
    Private f_sSelectedDatabase As String = ""
    Private f_sSkinName As String = ""
    ''' <summary>
    ''' Picks the splash image in RefreshDisplay. It has to be set before Load to take effect; Other
    ''' falls to the Agility image.
    ''' </summary>
    Private f_ePackage As TrxEnums.FenbenexApplication = TrxEnums.FenbenexApplication.Other

    Public WriteOnly Property Package() As TrxEnums.FenbenexApplication
        Set(ByVal Value As TrxEnums.FenbenexApplication)
            f_ePackage = Value
        End Set
    End Property

    ReadOnly Property SelectedServer() As String
        Get
            Return f_sSelectedServer
        End Get
    End Property

    ReadOnly Property SelectedDatabase() As String
        Get
            Return f_sSelectedDatabase
        End Get
    End Property

    WriteOnly Property PackageName() As String
        Set(ByVal Value As String)
            f_sPackageName = Value
        End Set
    End Property

    ''' <summary>
    ''' Asks TrxCommon for the skin name and caches it in f_sSkinName. Load ignores the returned
    ''' value.
    ''' </summary>
    Private Function SetColorStyle() As String
        Dim sSkinName As String = ""

        sSkinName = f_oTrxComm.ReturnApplicationSkinStyle()
        f_sSkinName = sSkinName
        Return sSkinName
    End Function

    ''' <summary>
    ''' ByRef, so a Nothing argument is replaced by a new DataSet the caller sees. All tables are
    ''' dropped, then an empty CompanyList table is created with four columns. The same columns are
    ''' added to f_dtNewCompanyList only where missing, so repeated calls do not throw on
    ''' duplicates.
    ''' </summary>
    Public Sub BuildDataSetForCompanyList(ByRef dsCompanyList As System.Data.DataSet)
        Dim oDt As New System.Data.DataTable

        If dsCompanyList Is Nothing Then
            dsCompanyList = New DataSet
        End If
        dsCompanyList.Tables.Clear()
        Dim oDc As New System.Data.DataColumn
        Try
            With dsCompanyList.Tables.Add("CompanyList")
                If .Columns.Contains("Server") = False Then .Columns.Add("Server")
                If .Columns.Contains("Database") = False Then .Columns.Add("Database")
                If .Columns.Contains("Name") = False Then .Columns.Add("Name")
                If .Columns.Contains("LastUsed") = False Then
                    With .Columns.Add("LastUsed")
                        .DataType = System.Type.GetType("System.DateTime")
                        ' A row added without a date gets this floor value. RefreshCompanyList
                        ' starts its search from the same value, so such a row is never picked
                        ' over a row with a real date.
                        .DefaultValue = #1/1/1753#
                    End With
                End If
            End With

            With f_dtNewCompanyList
                If .Columns.Contains("Server") = False Then .Columns.Add("Server")
                If .Columns.Contains("Database") = False Then .Columns.Add("Database")
                If .Columns.Contains("Name") = False Then .Columns.Add("Name")
                If .Columns.Contains("LastUsed") = False Then
                    With .Columns.Add("LastUsed")
                        .DataType = System.Type.GetType("System.DateTime")
                        .DefaultValue = #1/1/1753#
                    End With
                End If
            End With
        Catch ex As Exception
            XtraMessageBox.Show("Error in BuildDataSetForCompanyList:" & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmCompanyLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'If the user tries to close out the form and doesn't have a database selectedserver and database switch to DialogessResult.NOne and allow them to close out app
        If (f_sSelectedServer.Trim() = "" Or f_sSelectedDatabase.Trim = "") And Me.DialogResult = DialogResult.OK Then
            XtraMessageBox.Show(Me.LookAndFeel, "No server/database selected", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            e.Cancel = True
        End If
    End Sub

    Private Sub RefreshDisplay()
        Dim oImage As Global.System.Drawing.Image
        ' Any value without its own image, including the default Other, falls through to the
        ' Agility image.
        Select Case f_ePackage
            Case FenbenexApplication.Agility : oImage = My.Resources.Resources.Agility_Login
            Case FenbenexApplication.AgilityDesigner : oImage = My.Resources.Resources.AgilityDS_Login
            Case FenbenexApplication.FormStudio : oImage = My.Resources.Resources.FS_Login
            Case Else : oImage = My.Resources.Resources.Agility_Login
        End Select
        Me.picAgilitySplash.Image = oImage
    End Sub
    Private Sub frmCompanyLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Building an empty dataset before the refresh matters mainly for f_dtNewCompanyList's
        ' columns. RefreshCompanyList replaces f_dsCompanyList right after.
        SetColorStyle()
        Me.RefreshDisplay()
        BuildDataSetForCompanyList(f_dsCompanyList)
        RefreshCompanyList()

    End Sub
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        ShowAddCompanyScreen()
        ' Reloading the file shows the new row and moves focus to the most recently used row.
        RefreshCompanyList()

    End Sub

    Private Sub ReadCompanyListXml()

    End Sub

    ''' <summary>
    ''' Copies the grid's table row by row into the scratch table, stamps the chosen row's LastUsed,
    ''' swaps the copy in as CompanyList and writes the file. Any exception is discarded, so a
    ''' failed save does not stop ProcessSelectedCompany from setting the OK result.
    ''' </summary>
    Private Sub UpdateSavedCompanyList(ByVal sDataBase As String)

        Try

            Dim sErrMsg As String = ""
            Dim sTargetFolder As String = ""

            If f_oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sTargetFolder, sErrMsg) <> 0 Then
                XtraMessageBox.Show(Me.LookAndFeel, "Error getting user Agility path:" & sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Nothing is saved while the grid shows no rows.
            If gvCompanyList.RowCount = 0 Then Exit Sub

            If f_dsCompanyList.Tables.Contains("CompanyList") = False Then Exit Sub

            ' Clear drops the rows from an earlier call but keeps the columns.
            f_dtNewCompanyList.Clear()

            Dim drRow As DataRow
            Dim drSavedRow As DataRow
            Dim nCtr As Integer = 0

            ' Rows are copied from the grid's underlying table in table order, so rows hidden by a
            ' grid filter are kept.
            Dim dtShown As DataTable = CType(gcCompanyList.DataSource, DataView).Table
            For nCtr = 0 To dtShown.Rows.Count - 1
                drSavedRow = dtShown.Rows(nCtr)
                drRow = f_dtNewCompanyList.NewRow
                ' The source is read as "server". DataTable column lookup ignores case, so this
                ' finds the "Server" column.
                drRow.Item("Server") = drSavedRow.Item("server").ToString
                drRow.Item("Database") = drSavedRow.Item("Database").ToString
                drRow.Item("Name") = drSavedRow.Item("Name").ToString
                ' Files written without a LastUsed column give each row the floor date instead.
                If drSavedRow.Table.Columns.Contains("LastUsed") = True Then
                    drRow.Item("LastUsed") = drSavedRow.Item("LastUsed")
                Else
                    drRow.Item("LastUsed") = #1/1/1753#
                End If

                ' The caller passes the database upper-cased and trimmed. Matching is on both the
                ' database name and the selected server, so only the row actually used is stamped.
                If sDataBase = drSavedRow.Item("Database").ToString.ToUpper.Trim AndAlso f_sSelectedServer.Trim.ToUpper = drSavedRow.Item("server").ToString.ToUpper.Trim Then
                    ' Example: choosing "srv1"/"Sales" passes "SALES". A row with Server "SRV1 "
                    ' and Database "sales" matches after trimming and upper-casing and gets the
                    ' current time. The same database on another server keeps its old date.
                    drRow.Item("LastUsed") = Date.Now
                End If

                f_dtNewCompanyList.Rows.Add(drRow)
            Next

            ' The old table must be removed before the copy is added, because a DataSet cannot
            ' hold two tables named CompanyList.
            If f_dtNewCompanyList.Rows.Count > 0 Then
                f_dsCompanyList.Tables.Remove("CompanyList")
                f_dtNewCompanyList.TableName = "CompanyList"
                f_dsCompanyList.Tables.Add(f_dtNewCompanyList)
            End If

            ' Writing the schema keeps LastUsed typed as DateTime when ReadXml loads the file
            ' again.
            f_dsCompanyList.WriteXml(sTargetFolder & "\CompanyList.XML", XmlWriteMode.WriteSchema)

        Catch ex As Exception
        End Try
    End Sub
    Private Sub RefreshCompanyList()

        'Load the company list based on what is ini Agility XML
        'first load the company list
        Try

            Dim sErrMsg As String = ""
            Dim sTargetFolder As String = ""

            If f_oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sTargetFolder, sErrMsg) <> 0 Then
                XtraMessageBox.Show(Me.LookAndFeel, "Error getting user Agility path:" & sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' A fresh DataSet is used on each call, so rows or tables from the previous read do
            ' not remain.
            f_dsCompanyList = New DataSet

            If File.Exists(sTargetFolder & "\CompanyList.XML") Then
                f_dsCompanyList.ReadXml(sTargetFolder & "\CompanyList.XML")
                ' If the file has no CompanyList table, this line throws and the catch reports
                ' the error, leaving the grid as it was.
                Me.gcCompanyList.DataSource = f_dsCompanyList.Tables("CompanyList").DefaultView
                'Find the last used company and select it for the user
                If f_dsCompanyList.Tables("CompanyList").Columns.Contains("LastUsed") = True Then
                    Dim dLastUsedDate As Date = #1/1/1753#
                    Dim ctr As Integer = 0
                    Dim dRowLastUsedDate As Date
                    Dim nRowCnt As Integer = 0

                    ' Walks the rows in grid order and keeps the first one holding the maximum,
                    ' because the test is strict. Example: dates A, B, B with A < B focus row 1.
                    ' If every row has the floor date, row 0 is focused.
                    For ctr = 0 To gvCompanyList.RowCount - 1
                        ' CDate on an empty LastUsed cell throws. The catch below then reports the
                        ' error.
                        dRowLastUsedDate = CDate(gvCompanyList.GetDataRow(ctr)("LastUsed"))
                        If dRowLastUsedDate > dLastUsedDate Then
                            dLastUsedDate = dRowLastUsedDate
                            nRowCnt = ctr
                        End If
                    Next
                    ' Setting the focused row raises FocusedRowChanged, which enables Delete and
                    ' OK.
                    gvCompanyList.FocusedRowHandle = nRowCnt
                End If

            Else
                ' With no file the grid is unbound, and Add later rebuilds the table.
                Me.gcCompanyList.DataSource = Nothing
            End If

        Catch ex As Exception
            XtraMessageBox.Show(Me.LookAndFeel, "Error loading company list:" & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the connect dialog. On OK it makes sure the table exists, rejects a server/database
    ''' pair already in the list and appends the new row with the floor LastUsed date. It then
    ''' writes the file; the caller reloads the grid.
    ''' </summary>
    Private Sub ShowAddCompanyScreen()
        Dim frm As New Fenbenex.AllSystem.frmConnect
        frm.AgilityMode = True
        frm.Title = f_sPackageName
        frm.AllowConnectionChange = True
        Dim sDatabase As String = ""
        Dim sSQLServer As String = ""
        Dim sCompanyName As String = ""

        If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            sDatabase = frm.SelectedDatabase
            sSQLServer = frm.SelectedServer
            sCompanyName = frm.CompanyName
            Dim sErrMsg As String = ""
            Dim sTargetFolder As String = ""

            If f_oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sTargetFolder, sErrMsg) <> 0 Then
                XtraMessageBox.Show(Me.LookAndFeel, "Error getting user Agility path:" & sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The table is missing when RefreshCompanyList found no file.
            If f_dsCompanyList.Tables.Contains("CompanyList") = False Then
                BuildDataSetForCompanyList(f_dsCompanyList)
            End If

            'Make sure company doesn't already exist in our list
            Dim sServer As String = ""
            Dim sDB As String = ""

            For Each row As DataRow In f_dsCompanyList.Tables("CompanyList").Rows
                sServer = row.Item("server").ToString.Trim
                sDB = row.Item("Database").ToString.Trim
                ' The comparison ignores case and trims the stored values. Example: "SRV1"/"Sales"
                ' against a saved "srv1 "/"SALES" is rejected.
                If sServer.ToUpper = sSQLServer.ToUpper And sDB.ToUpper = sDatabase.ToUpper Then
                    XtraMessageBox.Show(Me.LookAndFeel, "This server/database already exists in your company list. Add not allowed.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Next

            'Save this in our file
            Dim dr As DataRow

            dr = f_dsCompanyList.Tables("CompanyList").NewRow
            dr.Item("Server") = sSQLServer.Trim
            dr.Item("Database") = sDatabase.Trim
            dr.Item("Name") = sCompanyName.Trim

            f_dsCompanyList.Tables("CompanyList").NewRow()
            f_dsCompanyList.Tables("CompanyList").Rows.Add(dr)

            f_dsCompanyList.WriteXml(sTargetFolder & "\CompanyList.XML", XmlWriteMode.WriteSchema)

        End If

    End Sub

    Private Sub gcCompanyList_Click(sender As System.Object, e As System.EventArgs) Handles gcCompanyList.Click
    End Sub

    Private Sub gvCompanyList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvCompanyList.DoubleClick
        ProcessSelectedCompany()
    End Sub

    Private Sub gvCompanyList_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvCompanyList.FocusedRowChanged
        ' A negative handle means no data row is focused, so a company can be neither deleted nor
        ' confirmed.
        If gvCompanyList.FocusedRowHandle < 0 Then
            Me.cmdDelete.Enabled = False
            Me.cmdOk.Enabled = False
        Else
            Me.cmdDelete.Enabled = True
            Me.cmdOk.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Finds the focused row's server and database, deletes the matching row in the dataset and
    ''' rewrites the file. The grid is bound to the table's DefaultView, so the row disappears
    ''' without a refresh.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Try
            If gvCompanyList.FocusedRowHandle < 0 Then Exit Sub
            Dim dr As DataRow
            dr = gvCompanyList.GetDataRow(gvCompanyList.FocusedRowHandle)
            Dim sServer As String = dr.Item("server").ToString.Trim.ToUpper
            Dim sDB As String = dr.Item("Database").ToString.Trim.ToUpper

            'We need to delete this line so follow this convention:
            Dim nCtr As Int16 = 0
            ' The scan runs backward and stops at the first match, so only one row is removed even
            ' if duplicates exist.
            For nCtr = f_dsCompanyList.Tables("CompanyList").Rows.Count - 1 To 0 Step -1
                dr = f_dsCompanyList.Tables("CompanyList").Rows(nCtr)
                If dr("server").ToString.Trim.ToUpper = sServer And dr("Database").ToString.Trim.ToUpper = sDB Then
                    dr.Delete()
                    Exit For
                End If
            Next
            ' AcceptChanges removes the deleted row from the Rows collection, so the file is
            ' written without it.
            dr.Table.AcceptChanges()

            Dim sErrMsg As String = ""
            Dim sTargetFolder As String = ""

            If f_oTrxComm.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.AgilityRoot, sTargetFolder, sErrMsg) <> 0 Then
                XtraMessageBox.Show(Me.LookAndFeel, "Error getting user Agility path:" & sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            f_dsCompanyList.WriteXml(sTargetFolder & "\CompanyList.XML", XmlWriteMode.WriteSchema)
        Catch ex As Exception
            XtraMessageBox.Show(Me.LookAndFeel, "Error removing company:" + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The selection is cleared first, so a call with no focused row leaves both values empty and
    ''' sets no result.
    ''' </summary>
    Private Sub ProcessSelectedCompany()
        f_sSelectedServer = ""
        f_sSelectedDatabase = ""

        If gvCompanyList.FocusedRowHandle >= 0 Then
            Dim dr As DataRow
            dr = gvCompanyList.GetDataRow(gvCompanyList.FocusedRowHandle)
            f_sSelectedServer = dr.Item("server").ToString.Trim
            f_sSelectedDatabase = dr.Item("Database").ToString.Trim

            ' Saved before DialogResult is set, because setting the result closes the modal form.
            UpdateSavedCompanyList(f_sSelectedDatabase.Trim.ToUpper)

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ProcessSelectedCompany()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Clearing both values makes SelectedServer and SelectedDatabase read back empty after a
        ' cancel.
        f_sSelectedServer = ""
        f_sSelectedDatabase = ""

    End Sub

End Class
