''' <summary>
''' Records a yes or no answer to a client update survey about a production server. The constructor
''' keeps company, contract and release values, which both button handlers pass to
''' DLLRegister.ReportToWorkflowSurvey with a fixed answer text and a 1 or 0 flag. Any exception
''' from the report is caught and ignored. The form closes after either answer.
''' </summary>
Public Class frmFeedback

#Region "Declarations"
    Private m_sCompany As String = String.Empty
    Private m_sContract As String = String.Empty
    Private m_sRelease As String = String.Empty
#End Region

    Sub New(p_sCompany As String, p_sContract As String, p_sRelease As String)

        ' This call is required by the designer.
        InitializeComponent()
        Me.m_sCompany = p_sCompany
        Me.m_sContract = p_sContract
        Me.m_sRelease = p_sRelease
    End Sub

    Private Sub btnFeedbackYes_Click(sender As Object, e As EventArgs) Handles btnFeedbackYes.Click
        Dim sMsg As String = String.Empty

        Try
            ' Yes sends flag 1, and No sends flag 0 with its own answer text.
            DLLRegister.ReportToWorkflowSurvey(Me.m_sCompany, Me.m_sContract, Me.m_sRelease, "Production Server: Yes.", sMsg, Me.ProductVersion, "Client update survey", "", "", 1)
        Catch ex As Exception
            'issue reporting the survey
        End Try
        ' Close sits outside the Try block, so the form shuts even when the report throws.
        Me.Close()
    End Sub

    Private Sub btnFeedbackNo_Click(sender As Object, e As EventArgs) Handles btnFeedbackNo.Click
        Dim sMsg As String = String.Empty

        Try
            DLLRegister.ReportToWorkflowSurvey(Me.m_sCompany, Me.m_sContract, Me.m_sRelease, "Production Server: No.", sMsg, Me.ProductVersion, "Client update survey", "", "", 0)
        Catch ex As Exception
            'issue reporting the survey
        End Try
        Me.Close()
    End Sub
End Class
