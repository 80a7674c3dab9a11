''' <summary>
''' Wraps one frmStatus window as a progress dialog. Set Owner first if the window should be owned,
''' then call ShowStatusForm once for caption and range and IncrementStatus per step. Close also
''' disposes the window, so this instance cannot show it again.
''' </summary>
Public Class StatusForm
    Private c_fStatus As New frmStatus
    Private c_oOwner As IWin32Window

    WriteOnly Property Owner() As IWin32Window
        Set(ByVal Value As IWin32Window)
            c_oOwner = Value
        End Set
    End Property

    Sub ShowStatusForm(ByVal sCaptionText As String, ByVal iMinValue As Short, ByVal iMaxValue As Short)
        If Not c_oOwner Is Nothing Then
            c_fStatus.Show(c_oOwner)
        Else
            c_fStatus.Show()
        End If
        c_fStatus.lblMessage.Text = sCaptionText
        c_fStatus.pbMain.Properties.Minimum = iMinValue
        c_fStatus.pbMain.Properties.Maximum = iMaxValue
        c_fStatus.Refresh()
    End Sub

    Sub IncrementStatus()
        c_fStatus.pbMain.PerformStep()
        c_fStatus.lblMessage.Refresh()
        c_fStatus.pbMain.Refresh()
        c_fStatus.Refresh()
    End Sub

    Public Sub Close()
        c_fStatus.Close()
        c_fStatus.Dispose()
    End Sub
End Class
