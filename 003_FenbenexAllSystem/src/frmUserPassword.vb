' Shows a login dialog that either checks SQL Server credentials or, in an alternate password-only
' mode, compares one typed password against a fixed string. The caller sets the mode and title,
' shows the dialog, and reads the typed values back through the read-only properties. The OK
' handler sets DialogResult to OK, then to Abort if the check fails. FormClosing cancels any close
' while the result is Abort, so the dialog stays open for another try. The edit handlers keep OK
' enabled only while the required fields are filled in.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors

Public Class frmUserPassword
    Private c_bBackdoorMode As Boolean = False

    ''' <summary>
    ''' Only setting True changes anything. It hides the server and user rows, moves the password
    ''' row up to the server row's position, shrinks the panel and the form, and puts the password
    ''' box first in the tab order.
    ''' </summary>
    Public WriteOnly Property BackdoorMode() As Boolean
        Set(ByVal value As Boolean)
            c_bBackdoorMode = value
            If c_bBackdoorMode Then
                lblServer.Visible = False
                txtServer.Visible = False
                lblUser.Visible = False
                txtUser.Visible = False

                lblPassword.Text = "Password"
                lblPassword.Top = lblServer.Top
                txtPassword.Top = txtServer.Top

                pnlFenbenexUserInfo.Height = 58
                Me.Height = 220
                txtPassword.TabIndex = 0
            End If
        End Set
    End Property

    Public WriteOnly Property Title() As String
        Set(ByVal value As String)
            ' Blank or all-space titles fall back to "Fenbenex". The value must not be Nothing,
            ' because it is trimmed.
            If (value.Trim = "") Then
                value = "Fenbenex"
            End If


            lblMainLabel.Text = value
        End Set
    End Property

    Public ReadOnly Property Server() As String
        Get
            Return txtServer.Text
        End Get
    End Property
    Public ReadOnly Property User() As String
        Get
            Return txtUser.Text
        End Get
    End Property
    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    ''' <summary>
    ''' OK is set first so a passing check closes the dialog, while Abort makes FormClosing keep it
    ''' open. In password-only mode the input is trimmed and both sides are upper-cased, so the
    ''' match ignores case and outer spaces.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        If c_bBackdoorMode Then
            If txtPassword.Text.Trim.ToUpper <> "<BACKDOOR_PASSWORD>".ToUpper Then
                XtraMessageBox.Show("Invalid password", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        Else
            If TestConnectionInfo() <> 0 Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns 0 if a connection to the Master database opens with the typed server, user ID and
    ''' password. If opening throws, it shows the exception message and returns -1. Finally closes
    ''' the connection only if it actually opened.
    ''' </summary>
    Private Function TestConnectionInfo() As Integer
        Dim sConnect As String
        Dim oConnect As SqlClient.SqlConnection
        Dim oCommand As SqlClient.SqlCommand

        Dim oBuilder As New SqlConnectionStringBuilder()
        oBuilder.DataSource = Me.txtServer.Text
        oBuilder.InitialCatalog = "Master"
        oBuilder.UserID = Me.txtUser.Text
        oBuilder.Password = Me.txtPassword.Text
        sConnect = oBuilder.ConnectionString

        oConnect = New SqlConnection(sConnect)
        oCommand = New SqlCommand
        Try
            oConnect.Open()
            Return 0
        Catch exc As Exception
            XtraMessageBox.Show(exc.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        Finally
            If oConnect.State = ConnectionState.Open Then
                oConnect.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Normal mode's OK rule does not depend on the password, so it is rechecked only in
    ''' password-only mode.
    ''' </summary>
    Private Sub txtPassword_EditValueChanged(sender As Object, e As EventArgs) Handles txtPassword.EditValueChanged
        If c_bBackdoorMode Then

            CheckIfOkCanBeTurnedOn()
        End If
    End Sub
    ''' <summary>
    ''' In normal mode a blank password is allowed, but the server and user must not be blank. For
    ''' example, a server of "SQL1" with a user of "  " leaves OK disabled.
    ''' </summary>
    Private Sub CheckIfOkCanBeTurnedOn()
        Dim bOkTurnedOn As Boolean
        bOkTurnedOn = True

        If c_bBackdoorMode Then
            If txtPassword.Text.Trim = "" Then
                bOkTurnedOn = False
            End If
        Else
            If Me.txtServer.Text.Trim = "" Then bOkTurnedOn = False
            If Me.txtUser.Text.Trim = "" Then bOkTurnedOn = False
        End If

        cmdOK.Enabled = bOkTurnedOn
    End Sub

    Private Sub txtServer_EditValueChanged(sender As Object, e As EventArgs) Handles txtServer.EditValueChanged, txtUser.EditValueChanged
        CheckIfOkCanBeTurnedOn()
    End Sub

    ''' <summary>
    ''' Changing fires before the new value is applied, so this check may see the previous text. The
    ''' EditValueChanged handler runs the check again afterwards.
    ''' </summary>
    Private Sub txtServer_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtServer.EditValueChanging
        CheckIfOkCanBeTurnedOn()
    End Sub

    Private Sub txtUser_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles txtUser.EditValueChanging
        CheckIfOkCanBeTurnedOn()
    End Sub


    ''' <summary>
    ''' Cancel leaves DialogResult at Cancel, so only a failed OK check blocks closing.
    ''' </summary>
    Private Sub frmUserPassword_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = DialogResult.Abort Then
            e.Cancel = True
        End If
    End Sub

    Private Sub pnlBottom_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlBottom.Paint

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub txtServer_GotFocus(sender As Object, e As EventArgs) Handles txtServer.GotFocus

    End Sub
End Class
