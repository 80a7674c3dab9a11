Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' Selects the WSDOCREPOSITORY documents that cDocuments.PrintDocumentFromRepository prints, and
    ''' where they go.
    ''' </summary>
    Public Class WsRepositoryPrintParameters
        ''' <summary>
        ''' The member name is the stored FILETYPE text; NONE selects every file type.
        ''' </summary>
        Public Enum FileTypeSelection
            NONE
            ZPL
        End Enum
        Public Property PrinterName As String = ""
        Public Property PrintJobId As String = ""
        Public Property ShipmentNo As Integer = 0
        Public Property PackageNo As Integer = 0
        Public Property FileType As FileTypeSelection = FileTypeSelection.NONE
        Public Property PrintToScreen As Boolean = False
        ''' <summary>
        ''' Clockwise turn in degrees of labels rendered for the screen.
        ''' </summary>
        Public Property OutputRotation As Integer = 0
    End Class

End Namespace
