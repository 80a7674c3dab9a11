' Shows and edits a single on/off flag stored in the wsCompaniesUpdater row whose Contract is AUTO
' and whose Version is NULL. Loading the form reads that row's Selected value into the checkbox,
' and creates the row with 0 if the lookup returns nothing. Changing the checkbox reveals the Save
' button. Saving writes 1 or 0 back to that row, reports the outcome and then closes the form
' whether or not the save worked.
Imports System.Data.SqlClient
Public Class frmAutoUpdateWorkstations

    Private m_dtReturnData As DataTable = Nothing

    '====================
    ' Checkers
    '====================
    Private Sub LoadFlag()
        Dim vValue As String = String.Empty
        Dim vTimeOut As String = String.Empty

        Dim vNewValue As String = String.Empty

        Try
            ' A null or empty result is treated as a missing row: the row is inserted with
            ' Selected 0 and the checkbox is shown unchecked, so a later UPDATE has a row to
            ' change.
            vValue = SQLControl.GetOneValuewDBODBC("SELECT selected FROM wsCompaniesUpdater WHERE Contract LIKE 'AUTO' AND Version IS NULL", "FENBENEX")
            If String.IsNullOrEmpty(vValue) Then
                SQLControl.ExecuteSQLwDBODBC("INSERT INTO wsCompaniesUpdater (Contract, Version, CompanyDB, Selected) VALUES ('AUTO', NULL, NULL, 0)", "FENBENEX", "Fenbenex Product Updater")
                vValue = "FALSE"
            End If

            ' Only the text TRUE, in any case, or HANA's SMALLINT 1 checks the box; any other value
            ' leaves it unchecked.
            If vValue.ToUpper.Equals("TRUE") Or vValue = "1" Then
                chkKillSwitch.Checked = True
            Else
                chkKillSwitch.Checked = False
            End If
            ' Setting Checked above can fire CheckStateChanged, which shows Save; hiding the
            ' button afterwards means it appears only after the user changes the checkbox.
            btnSave.Visible = False
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name + " - " + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SaveFlags()
        Dim vReturnStatus As Integer = 0
        Dim vReturnMessage As String = String.Empty

        Dim vValue As Integer = 0
        Dim vTimeOut As String = String.Empty


        Try

            If chkKillSwitch.Checked = True Then
                vValue = 1
            Else
                vValue = 0
            End If

            ' A checked box maps to 1 and an unchecked one to 0; for example, a checked box
            ' produces SET Selected = 1 on the AUTO row.
            vReturnMessage = SQLControl.ExecuteSQLwDBODBC(String.Format("UPDATE wsCompaniesUpdater SET Selected = {0} WHERE Contract LIKE 'AUTO' AND Version IS NULL", vValue), "FENBENEX", "Fenbenex Product Updater")

            ' An empty returned string counts as success. Any other text is shown as a warning,
            ' with vReturnStatus still 0 because nothing assigns it.
            If String.IsNullOrEmpty(vReturnMessage) Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Success" + vbCrLf + vReturnMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Result (" + CStr(vReturnStatus) + ")" + vbCrLf + vReturnMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btClose_Click(sender As Object, e As EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub frmAutoUpdateWorkstations_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            LoadFlag()
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Any change in check state, including one made by LoadFlag, makes the Save button visible.
    ''' </summary>
    Private Sub chkKillSwitch_CheckStateChanged(sender As Object, e As EventArgs) Handles chkKillSwitch.CheckStateChanged
        Try
            btnSave.Visible = True
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            SaveFlags()
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, "Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This call runs in Finally, so the form closes after every save attempt, even when
            ' SaveFlags reported an error.
            btClose_Click(sender, e)
        End Try
    End Sub
End Class
