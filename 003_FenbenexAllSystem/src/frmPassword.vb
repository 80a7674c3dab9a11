' Collects a new password, optionally checks the old one, and for SAP or HANA systems proves the
' new password by a real test login before closing with OK. The OK handler first checks that the
' two entries match, then calls TestConnection; both set c_bCancelSave to True on failure so that
' FormClosing keeps the form open. The Closing handler disposes the connection only when a close
' goes ahead. Callers read NewPassword after an OK result, and must set Title before the form
' loads.
Imports DevExpress.XtraSplashScreen

Public Class frmPassword


    Private c_bChangeMode As Boolean = True
    Private c_bCancelSave As Boolean = False
    Private c_sOldPassword As String = ""
    Private c_sUserName As String = ""
    Private c_oDataConnection As ConnectionInfo
    Private c_sServer As String = ""
    Private c_sDatabase As String = ""
    Private c_sTitle As String = "Password"

    Public Sub New(ByVal sServer As String, sDatabase As String, sUserName As String, sOldPassword As String, oDataConnection As ConnectionInfo)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        c_oDataConnection = oDataConnection
        ' Add any initialization after the InitializeComponent() call.
        c_sOldPassword = sOldPassword
        c_sUserName = sUserName
        c_sServer = sServer
        c_sDatabase = sDatabase
    End Sub

    ''' <summary>
    ''' Overwrites the constructor's user name; the value is used by the next test login.
    ''' </summary>
    Public WriteOnly Property UserName As String
        Set(value As String)
            c_sUserName = value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed, matching the text that was compared and tried at login.
    ''' </summary>
    Public ReadOnly Property NewPassword As String
        Get
            Return txtPassword.Text.Trim

        End Get
    End Property
    ''' <summary>
    ''' Applied to the caption only in Load, so changes after loading are not shown.
    ''' </summary>
    Public Property Title As String
        Get
            Return c_sTitle
        End Get
        Set(value As String)
            c_sTitle = value
        End Set
    End Property

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        'Added 04/03/2017 v2.5.001 to verify info on form is correctly entered
        If txtPassword.Text.Trim <> txtRetypePassword.Text.Trim Then
            DevExpress.XtraEditors.XtraMessageBox.Show(LookAndFeel, "Password and retyped password do not match", "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Makes FormClosing cancel any close attempt that follows this click, so the user can
            ' correct the entries.
            c_bCancelSave = True
            Exit Sub
        End If
        c_bCancelSave = False
        'SAP server connection test
        If TestConnection() = 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Function TestConnection() As Integer

        Try
            Dim bHanaDatabase As Boolean = False
            If c_oDataConnection.SystemType = TrxEnums.SystemType.HANA Then bHanaDatabase = True

            ' Cleared so a flag left by an earlier failed attempt does not block a close after
            ' this one.
            c_bCancelSave = False
            If c_oDataConnection.SystemType = TrxEnums.SystemType.SAP Or c_oDataConnection.SystemType = TrxEnums.SystemType.HANA Then
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormDescription("Trying to connect")
                Dim sError As String = ""

                ' The test login is set up on a fresh ConnectionInfo rather than the one passed
                ' in; the Closing handler later disposes this fresh object.
                c_oDataConnection = New ConnectionInfo()
                If bHanaDatabase = True Then
                    ' The login is tried with the trimmed text, as NewPassword and the match
                    ' check in cmdOK_Click also use trimmed text.
                    c_oDataConnection.SAPHanaParameters(c_sServer, c_sDatabase, c_sUserName, txtPassword.Text.Trim, "Fenbenex", sError)
                Else
                    c_oDataConnection.SAPParameters(c_sServer, c_sDatabase, c_sUserName, txtPassword.Text.Trim, "Fenbenex", sError)

                End If
                Dim iReturn As Integer = c_oDataConnection.OpenFenbenexConnection(False, sError)
                ' The wait form is closed before any result message is shown, on success and on
                ' failure alike.
                If SplashScreenManager1.IsSplashFormVisible = True Then SplashScreenManager1.CloseWaitForm()

                ' A nonzero return means the login failed; sError carries the details, which are
                ' appended to the message.
                If iReturn <> 0 Then
                    Dim sString As String = "Failed SAP test login." & vbNewLine
                    sString &= "The user name and password entered on this screen did not allow successful login to SAP Business One." & vbNewLine
                    sString &= "Please review the entered password." + vbNewLine + vbNewLine
                    sString &= sError
                    DevExpress.XtraEditors.XtraMessageBox.Show(LookAndFeel, sString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    c_bCancelSave = True
                    Return (-1)
                End If
                DevExpress.XtraEditors.XtraMessageBox.Show(LookAndFeel, "Log in attempt with new password was successful!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                c_bCancelSave = False

                Return (0)

            End If

        Catch ex As Exception
            ' An exception returns -1, so the OK handler leaves the form open, but the flag stays
            ' False and a later close is not blocked.
            DevExpress.XtraEditors.XtraMessageBox.Show(LookAndFeel, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return -1

        End Try
    End Function

    Private Sub wait(ByVal seconds As Int32)

        ' Loops seconds*100 + 1 times at 10 ms each while pumping messages, so wait(2) runs 201
        ' passes, about 2.01 s, and the UI stays responsive.
        For i As Int32 = 0 To seconds * 100
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next

    End Sub

    Private Sub frmPassword_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels only this attempt, and the flag is reset right after, so the next close, such as
        ' the window's close box, succeeds.
        If c_bCancelSave = True Then

            e.Cancel = True
        End If
        'Assume that we are done cancel closing
        c_bCancelSave = False

    End Sub

    Private Sub txtOldPassword_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtOldPassword.Validating
        Try
            ' The comparison ignores case and surrounding spaces, so "Secret " matches a stored
            ' "secret". Cancelling keeps focus in the box until the old password matches.
            If txtOldPassword.Text.Trim.ToUpper <> c_sOldPassword.Trim.ToUpper Then
                DevExpress.XtraEditors.XtraMessageBox.Show(LookAndFeel, "Old password is not correct", "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
            End If
            ' Blank input also cancels; when a non-blank old password was given, the check above
            ' has already rejected it.
            If txtOldPassword.Text.Trim = "" Then
                e.Cancel = True
            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = c_sTitle
        ' Change mode is chosen from the old password passed to the constructor. It shows the
        ' old-password panel only when that value is non-blank.
        c_bChangeMode = Not String.IsNullOrWhiteSpace(c_sOldPassword)
        If c_bChangeMode = True Then
            pnlOldPassword.Visible = True
            txtOldPassword.Focus()
        Else
            pnlOldPassword.Visible = False
            txtPassword.Focus()
        End If

    End Sub

    ''' <summary>
    ''' This runs on every close attempt, before FormClosing. An attempt that FormClosing will
    ''' cancel leaves the connection in place, so it is disposed only when the form closes.
    ''' </summary>
    Private Sub frmPassword_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If c_bCancelSave = True OrElse e.Cancel = True Then Exit Sub
        c_oDataConnection.Dispose()
        c_oDataConnection = Nothing
    End Sub

    Private Sub PanelControl1_Paint(sender As Object, e As PaintEventArgs) Handles PanelControl1.Paint

    End Sub
End Class
