''' <summary>
''' The wait form that frmPassword's SplashScreenManager shows while it connects. The manager sets its
''' texts through SetCaption and SetDescription.
''' </summary>
Public Class WaitForm1

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetCaption(ByVal sCaption As String)
        lblCaption.Text = sCaption
    End Sub

    Public Sub SetDescription(ByVal sDescription As String)
        lblDescription.Text = sDescription
    End Sub

End Class
