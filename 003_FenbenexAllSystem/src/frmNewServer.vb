' Collects a server name from the user and checks it before accepting it. The caller passes in the
' current user and a view of already-listed servers through the write-only properties, and reads
' the result back through EnteredServerName. Both the text box button and the Validating event run
' TestServerConnection. That method rejects duplicates, opens a connection, and queries wsUsers
' and wsUserCompany for the user. Every failure is reported through the text box's ErrorText and
' not through a message box.
Imports Fenbenex.Common
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class frmNewServer
    ''' <summary>
    ''' While this stays Nothing, the duplicate-name check is skipped entirely.
    ''' </summary>
    Dim f_dvExistingServers As DataView = Nothing
    ''' <summary>
    ''' Matched against UserName in both queries. It must be set through CurrentUser before the name
    ''' is validated.
    ''' </summary>
    Dim f_sCurrentUser As String = ""

    Private Sub txtServerName_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtServerName.ButtonClick
        Call TestServerConnection()
    End Sub

    Private Sub txtServerName_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServerName.EditValueChanged
        ' Clears any earlier error so that a stale message does not stay visible while the user
        ' edits the name.
        txtServerName.ErrorText = ""
        ' A name of only spaces counts as empty. This matches the trimming used in the check and
        ' in EnteredServerName.
        If txtServerName.Text.Trim <> "" Then
            txtServerName.Properties.Buttons.Item(0).Enabled = True
            cmdOK.Enabled = True
        Else
            txtServerName.Properties.Buttons.Item(0).Enabled = False
            cmdOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the name is not already listed, the server connects, and the user
    ''' exists with at least one company; any exception returns False and shows its message.
    ''' </summary>
    Private Function TestServerConnection() As Boolean
        Try
            txtServerName.ErrorText = ""
            If Not f_dvExistingServers Is Nothing Then
                For Each drv As DataRowView In f_dvExistingServers
                    ' The comparison ignores padding and case, so " srv1" matches "SRV1".
                    If drv("Server").ToString.Trim.ToUpper = txtServerName.Text.Trim.ToUpper Then
                        txtServerName.ErrorText = "This server name is already in your StartUp.XML, can not be added again."
                        Return False
                    End If
                Next
            End If

            Dim sServerName = txtServerName.Text.Trim
            Dim oConnection As New ConnectionInfo
            Dim sErrMsg As String = ""

            ' Any nonzero return counts as failure. A fixed message is shown here in place of
            ' whatever sErrMsg holds.
            If oConnection.OpenConnectionForFenbenexDb(sServerName, False, sErrMsg) <> 0 Then
                txtServerName.ErrorText = "Unable to connect to this server"
                Return False
            End If

            Dim bExists As Boolean = False
            ' The user name is passed as a parameter and is never concatenated into the SQL text.
            Using oComm = New SqlCommand("Select UserName from wsUsers where UserName = @UserName")
                oComm.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = f_sCurrentUser
                ' A nonzero result is an error whose text comes back in sErrMsg. Otherwise bExists
                ' tells whether the query matched a row.
                If oConnection.SqlProcessor.Validate(oComm, False, bExists, sErrMsg) <> 0 Then
                    txtServerName.ErrorText = sErrMsg
                    Return False
                End If
                If Not bExists Then
                    txtServerName.ErrorText = "User " & f_sCurrentUser.Trim & " is not a valid user on server (" & sServerName & ")"
                    Return False
                End If

                oComm.CommandText = "Select * from wsUserCompany where UserName = @UserName"
                ' The parameter list is cleared before reuse, because adding @UserName again to
                ' the same command would duplicate it.
                oComm.Parameters.Clear()
                oComm.Parameters.Add("@UserName", SqlDbType.VarChar, 50).Value = f_sCurrentUser
                If oConnection.SqlProcessor.Validate(oComm, False, bExists, sErrMsg) <> 0 Then
                    txtServerName.ErrorText = sErrMsg
                    Return False
                End If
                If Not bExists Then
                    txtServerName.ErrorText = "User " & f_sCurrentUser.Trim & " is a user on the (" & sServerName & ") server " & vbCrLf & "but does not have rights to any company."
                    Return False
                End If
            End Using

            Return True
        Catch ex As Exception
            txtServerName.ErrorText = ex.Message
            Return False
        End Try
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub txtServerName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtServerName.Validating
        ' Cancelling keeps focus in the box, so the user cannot leave the field while the name
        ' fails any check.
        If TestServerConnection() = False Then
            e.Cancel = True
            Exit Sub
        End If
        txtServerName.ErrorText = ""
    End Sub

    Private Sub frmNewServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public WriteOnly Property CurrentUser() As String
        Set(ByVal value As String)
            f_sCurrentUser = value
        End Set
    End Property

    Public WriteOnly Property ExistingServers() As DataView
        Set(ByVal value As DataView)
            f_dvExistingServers = value
        End Set
    End Property

    Public ReadOnly Property EnteredServerName() As String
        Get
            ' Returns the trimmed name, which is the same form that TestServerConnection checked.
            Return txtServerName.Text.Trim
        End Get
    End Property
End Class
