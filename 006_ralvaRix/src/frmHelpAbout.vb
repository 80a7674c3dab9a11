''' <summary>
''' Help > About: the updater's about form FrmAbout, under the name and field names that frmMain's
''' menu uses.
''' </summary>
Public Class frmHelpAbout
    Inherits FrmAbout

    Public WriteOnly Property m_sContract As String
        Set(value As String)
            pStr_Contract = value
        End Set
    End Property

    Public WriteOnly Property m_sCompanyName As String
        Set(value As String)
            pStr_CompanyName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept for the caller; FrmAbout shows no release.
    ''' </summary>
    Public m_sRelease As String = ""

End Class
