' Edits the proxy settings held in the first row of the MainSettings table of
' DLLRegister.dsSettings. Callers open the form through LoadProxy, which fills the controls from
' that row and then shows the form modally. On OK, the values are copied into DLLRegister's global
' proxy fields and applied through Start, then written back through SetProxy. Each handler shows a
' failure to the user and reports it through DLLRegister.ReportError instead of letting the
' exception escape.
Imports DevExpress.XtraEditors

Public Class frmProxyServer

#Region "function"
    ''' <summary>
    ''' Reads only row 0 of MainSettings and trims each value. A missing table, row or column throws
    ''' into the catch block below, so the dialog is then never shown.
    ''' </summary>
    Public Sub LoadProxy()
        Try
            txtAddress.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyAddress").ToString.Trim
            txtPort.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyPort").ToString.Trim
            txtPass.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyPassword").ToString.Trim
            txtUser.Text = DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyUser").ToString.Trim

            ' An empty flag means False. Without this check, CBool on an empty string would throw
            ' and the form would not open.
            If DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyByPassLocal").ToString.Trim = "" Then
                chkBypass.Checked = False
            Else
                ' CBool reads the text that SetProxy stores. For example, "True" gives a ticked
                ' box, while text such as "yes" throws and ends the load.
                chkBypass.Checked = CBool(DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyByPassLocal").ToString.Trim)
            End If
            If DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyUserPassRequired").ToString.Trim = "" Then
                chkUserPass.Checked = False
            Else
                chkUserPass.Checked = CBool(DLLRegister.dsSettings.Tables("MainSettings").Rows(0).Item("ProxyUserPassRequired").ToString.Trim)
            End If
            
        Catch ex As Exception
            ' Exit Sub here skips the ShowDialog call below.
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType().Name & " Method: " & Reflection.MethodBase.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Sub
        End Try

        ' Setting chkUserPass.Checked only raises CheckedChanged when the value changes. When the
        ' stored flag is False and the box is already unticked, this block is what disables the
        ' credential fields.
        If chkUserPass.Checked = True Then
            txtUser.Enabled = True
            txtPass.Enabled = True
        Else
            txtUser.Enabled = False
            txtPass.Enabled = False
        End If

        ' Blocks until the form closes, so LoadProxy returns only after the user has finished with
        ' the dialog.
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Persists each control's value under its MainSettings key. The text is stored untrimmed;
    ''' LoadProxy trims it on the next load.
    ''' </summary>
    Public Sub SetProxy()
        Try


            DLLRegister.SetMainSetting("ProxyAddress", txtAddress.Text)
            DLLRegister.SetMainSetting("ProxyPort", txtPort.Text)
            DLLRegister.SetMainSetting("ProxyPassword", txtPass.Text)
            DLLRegister.SetMainSetting("ProxyUser", txtUser.Text)
            ' CStr of a Boolean gives "True" or "False", which is what the CBool calls in
            ' LoadProxy read back.
            DLLRegister.SetMainSetting("ProxyByPassLocal", CStr(chkBypass.Checked))
            DLLRegister.SetMainSetting("ProxyUserPassRequired", CStr(chkUserPass.Checked))
        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType().Name & " Method: " & Reflection.MethodBase.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Sub
        End Try
    End Sub

#End Region

#Region "Button"
    ''' <summary>
    ''' Order matters: the globals are set first so the Start call uses the new values, and only
    ''' then are they persisted.
    ''' </summary>
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Try
            DLLRegister.g_sProxyAddress = txtAddress.Text
            DLLRegister.g_sProxyPassword = txtPass.Text
            DLLRegister.g_sProxyUser = txtUser.Text
            DLLRegister.g_bByPassLocal = chkBypass.Checked
            DLLRegister.g_bUserPassRequired = chkUserPass.Checked
            DLLRegister.g_sProxyPort = txtPort.Text
            ' Start.Proxy was built with the values of the start: its calls take the new ones too,
            ' and no proxy once the address is cleared.
            Start.ApplyProxySettings()

            ' SetProxy handles its own exceptions and returns normally, so the form still closes
            ' even if saving failed.
            SetProxy()

            Me.Close()
        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType().Name & " Method: " & Reflection.MethodBase.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Matches the enable logic in LoadProxy: the user and password fields can be edited only while
    ''' credentials are marked as required.
    ''' </summary>
    Private Sub chkUserPass_CheckedChanged(sender As Object, e As EventArgs) Handles chkUserPass.CheckedChanged
        Try
            If chkUserPass.Checked = True Then
                txtUser.Enabled = True
                txtPass.Enabled = True
            Else
                txtUser.Enabled = False
                txtPass.Enabled = False
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, Reflection.MethodBase.GetCurrentMethod().Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Call DLLRegister.ReportError(DLLRegister.g_sCompany, DLLRegister.g_sContract, DLLRegister.g_sRelease, "Class: " & Me.GetType().Name & " Method: " & Reflection.MethodBase.GetCurrentMethod().ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", Me.ProductVersion)
            Exit Sub
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Does nothing. The fields are filled by LoadProxy before ShowDialog, not on Load.
    ''' </summary>
    Private Sub frmProxyServer_Load(sender As Object, e As EventArgs) Handles Me.Load
        
    End Sub
End Class
