' Lets the user choose between the ES and Progression versions in a modal dialog and saves that
' choice. LoadVersions sets up the radio group and checkbox from the caller's value and a global
' flag, then shows the form. btOK_Click stores the chosen value in sVersion, updates the globals,
' and writes the settings dataset to XML. btCancel_Click stores "Can" instead. Once the dialog
' closes, LoadVersions reads sVersion to set the caller's number.
Imports DevExpress.XtraEditors
Imports System.Reflection
Imports System.Web.Mail
Imports System.Web
Imports System.Drawing.Printing
Imports Fenbenex.AgilitySkins
Imports System.IO

Public Class frmMacolaVersion
    Dim sVersion As String

    ''' <summary>
    ''' viVer works both ways: 1 preselects index 1 and 0 preselects index 0, and on return it holds
    ''' the number for the chosen version.
    ''' </summary>
    Public Function LoadVersions(ByRef viVer As Integer)
        Try
            If viVer = 1 Then
                rgVersion.SelectedIndex = 1
            ElseIf viVer = 0 Then
                rgVersion.SelectedIndex = 0
            End If

            If g_sVersionDontAsk = "True" Then
                chkDontAsk.Checked = True
            ElseIf g_sVersionDontAsk = "False" Then
            End If
            ' Waits here until a button closes the form. If the form is closed any other way,
            ' sVersion keeps its earlier value.
            Me.ShowDialog()




            If sVersion = "Progression" Then
                viVer = 1
            ElseIf sVersion = "ES" Then
                viVer = 0
            End If


            Return sVersion

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErrorTitle As String = ""
            Call ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErrorTitle, ProductVersion)
        End Try
    End Function

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Dim iPoint As Integer
        Dim sVerSelected As String
        Try
            ' iPoint records the last step reached so error reports show where it failed; for
            ' example, a failed XML write reports 70.
            iPoint = 10
            If rgVersion.SelectedIndex < 0 Then
                iPoint = 1
                XtraMessageBox.Show(Me, "Please Select a Version.", "Select Version", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            iPoint = 20
            ' The item's Value is used rather than its caption, so the item values must be exactly
            ' "ES" or "Progression" for the mappings here and in LoadVersions to work.
            sVerSelected = rgVersion.Properties.Items.Item(rgVersion.SelectedIndex).Value.ToString
            sVersion = sVerSelected
            iPoint = 30
            If sVersion = "ES" Then
                iPoint = 31
                g_iVerNum = 0

            ElseIf sVersion = "Progression" Then
                iPoint = 32
                g_iVerNum = 1
            End If

            iPoint = 40
            ' Requires that MainSettings already has a row 0.
            dsSettings.Tables("MainSettings").Rows(0).Item("Version") = g_iVerNum


            iPoint = 50
            g_sVersionDontAsk = chkDontAsk.Checked.ToString
            iPoint = 60
            dsSettings.Tables("MainSettings").Rows(0).Item("DontAskForVersion") = g_sVersionDontAsk
            iPoint = 70
            ' The folder is created first so that WriteXml has a folder to write into.
            If Not Directory.Exists(g_sAppDataDir) Then
                Directory.CreateDirectory(g_sAppDataDir)
            End If
            dsSettings.WriteXml(g_sAppDataXML)
            iPoint = 80
            Me.Close()
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message & vbCrLf & "Error Point: " & iPoint.ToString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErrorTitle As String = ""
            Call ReportError(g_sCompany, g_sContract, g_sRelease, vbCrLf & "Class: " & Me.GetType.Name & " Method: btOK_click()" & vbCrLf & "Error Point: " & iPoint.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErrorTitle, ProductVersion)

        End Try

    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        ' "Can" matches neither branch in LoadVersions, so the caller's viVer stays unchanged.
        sVersion = "Can"
        Me.Close()

    End Sub

End Class
