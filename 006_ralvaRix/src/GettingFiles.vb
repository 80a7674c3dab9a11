''' <summary>
''' The wait panel frmMain and frmChooseCompany show while a worker runs: a caption, a line of text
''' that SetDescription changes, and a moving bar. Used through its default instance
''' (My.Forms.GettingFiles) and by SplashScreenManager1.
''' </summary>
Public Class GettingFiles

    Public Sub SetDescription(ByVal sDescription As String)
        lblDescription.Text = sDescription
        lblDescription.Refresh()
    End Sub

End Class
