Imports System.IO
Imports System.Drawing.Printing

Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' Prints one document (a Crystal report, a PDF file, a NiceLabel label or a ZPL label file) to the
    ''' destination chosen: a printer, the screen, or a PDF file for the web, mail or archive. The Crystal,
    ''' NiceLabel, ZPL and PDF rendering itself is done by the engines in ReportEngine.
    ''' </summary>
    Public Class Report
        Inherits ReportBase
        Implements IDisposable

        ''' <summary>
        ''' The numbers are fixed: callers test them as 1 to 4. Printer and Screen are other names for
        ''' crDTDefault and crDTScreen.
        ''' </summary>
        Public Enum DestinationEnum
            crDTDefault = 1
            crDTScreen = 2
            crDTWebRequestStream = 3
            crDTMail = 4
            crDTPdf = 5
            Printer = crDTDefault
            Screen = crDTScreen
        End Enum
        Public Enum DocumentTypeEnum
            PDFReport
            NiceLabelReport
            ZPLReport
        End Enum

        Private Const c_iRENDER_DPI As Integer = 150
        Private c_oParameters As New List(Of KeyValuePair(Of String, String))
        Private c_oReportProperties As New ReportBase.ReportProperties
        Private c_oEmailParameters As New EmailParameters
        Private disposedValue As Boolean = False

        Public Property NiceLabelVerToUse As String = ""
        ''' <summary>
        ''' Blank prints to the workstation's default printer.
        ''' </summary>
        Public Property PrinterName As String = ""
        Public Property ScreenTitle As String = ""
        Public Property Destination As DestinationEnum = DestinationEnum.crDTScreen
        ''' <summary>
        ''' A paper name of the printer, e.g. "Letter" or "A4"; blank keeps the printer's default.
        ''' </summary>
        Public Property PaperSizeDefinedValue As String = ""
        Public Property Collated As Boolean = False
        Public Property NumberOfCopies As Short = 1
        Public Property FromBrowser As Boolean = False
        Public Property PrintJobID As String = ""
        Public Property ApplicationName As String = ""
        Public Property UserName As String = ""
        ''' <summary>
        ''' The folder the PDF output of ShowReport goes to for every destination but a printer. A new
        ''' folder under the temp path is used when it is blank.
        ''' </summary>
        Public Property PrintToScreenOutputPath As String = ""

        Public Shadows ReadOnly Property ReportProperties As ReportBase.ReportProperties
            Get
                Return c_oReportProperties
            End Get
        End Property
        Public ReadOnly Property EmailParameters As EmailParameters
            Get
                Return c_oEmailParameters
            End Get
        End Property

        ''' <summary>
        ''' Sets a report parameter; a name given again replaces the earlier value.
        ''' </summary>
        Public Function AssignParameter(ByVal sParameterName As String, ByVal oValue As Object, ByRef sRtnErrMsg As String) As Integer
            Try
                If sParameterName Is Nothing OrElse sParameterName.Trim = "" Then
                    sRtnErrMsg = "AssignParameter:No parameter name"
                    Return -1
                End If
                c_oParameters.RemoveAll(Function(p) p.Key.Equals(sParameterName.Trim, StringComparison.OrdinalIgnoreCase))
                c_oParameters.Add(New KeyValuePair(Of String, String)(sParameterName.Trim, If(oValue Is Nothing OrElse IsDBNull(oValue), "", oValue.ToString)))
                Return 0
            Catch ex As Exception
                sRtnErrMsg = "AssignParameter:" & ex.Message
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Prints ReportProperties.ReportFullName from the folder sPath. The document type comes from the
        ''' file extension: PDF, LBL (NiceLabel), WLB or ZPL (ZPL label), anything else a Crystal report.
        ''' A printer gets the pages (ZPL as raw text); every other destination gets a PDF file in
        ''' PrintToScreenOutputPath, which the screen destination also shows. Returns 0 or -1.
        ''' </summary>
        Public Function ShowReport(ByVal sPath As String, ByVal sSystemType As String, ByRef sRtnErrMsg As String) As Integer
            Try
                Dim sFile As String = c_oReportProperties.ReportFullName.Trim
                If Not Path.IsPathRooted(sFile) Then sFile = Path.Combine(sPath.Trim, sFile)
                If Not File.Exists(sFile) Then
                    sRtnErrMsg = "ShowReport:" & sFile & " does not exist."
                    Return -1
                End If
                Dim sExt As String = Path.GetExtension(sFile).TrimStart("."c).ToUpper
                Dim eDocType As DocumentTypeEnum = DocumentTypeEnum.PDFReport
                If sExt = "LBL" Then eDocType = DocumentTypeEnum.NiceLabelReport
                If sExt = "WLB" OrElse sExt = "ZPL" Then eDocType = DocumentTypeEnum.ZPLReport
                Dim iCopies As Integer = Math.Max(NumberOfCopies, 1)

                If Destination = DestinationEnum.crDTDefault Then
                    If eDocType = DocumentTypeEnum.ZPLReport Then
                        Dim oZpl As New PrintZplHelper
                        For i As Integer = 1 To iCopies
                            If Not oZpl.SendStringToPrinter(PrinterName, File.ReadAllText(sFile)) Then
                                sRtnErrMsg = "ShowReport:" & oZpl.LastError
                                Return -1
                            End If
                        Next
                        Return 0
                    End If
                    Return PagePrinter.PrintPages(RenderPages(sFile, eDocType, sSystemType), Path.GetFileName(sFile), PrinterName, _
                                                  iCopies, Collated, PaperSizeDefinedValue, IsLandscape(), sRtnErrMsg)
                End If

                ' Every other destination gets a PDF file.
                If PrintToScreenOutputPath.Trim = "" Then
                    PrintToScreenOutputPath = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString) & "\"
                End If
                Directory.CreateDirectory(PrintToScreenOutputPath)
                Dim sOutName As String = Path.GetFileNameWithoutExtension(sFile) & ".pdf"
                If PrintJobID.Trim <> "" Then sOutName = PrintJobID.Trim & "_" & sOutName
                Dim sOutFile As String = Path.Combine(PrintToScreenOutputPath, sOutName)
                If eDocType = DocumentTypeEnum.PDFReport AndAlso sExt = "PDF" Then
                    File.Copy(sFile, sOutFile, True)
                Else
                    PdfFileWriter.WritePages(sOutFile, RenderPages(sFile, eDocType, sSystemType), c_iRENDER_DPI)
                End If

                Select Case Destination
                    Case DestinationEnum.crDTMail
                        If c_oEmailParameters.SendReport(sOutFile, ScreenTitle, sRtnErrMsg) <> 0 Then Return -1
                    Case DestinationEnum.crDTScreen
                        ' ZPL labels are previewed by the caller; a browser gets the file instead of a window.
                        If eDocType <> DocumentTypeEnum.ZPLReport AndAlso FromBrowser = False Then
                            Using oPreview As New frmPrintPreview
                                If ScreenTitle.Trim <> "" Then oPreview.Text = ScreenTitle
                                oPreview.PreviewPath = PrintToScreenOutputPath
                                oPreview.LoadAllPreviewDocumentsFromPath()
                                oPreview.ShowDialog()
                            End Using
                        End If
                End Select
                Return 0
            Catch ex As Exception
                sRtnErrMsg = "ShowReport:" & ex.Message
                Return -1
            End Try
        End Function

        Private Function IsLandscape() As Boolean
            Return c_oReportProperties.PaperOrientation = ReportProperties.PaperOrientationEnum.crLandscape
        End Function

        ''' <summary>
        ''' The pages of the document as pictures, from the engine that renders its type.
        ''' </summary>
        Private Function RenderPages(ByVal sFile As String, ByVal eDocType As DocumentTypeEnum, ByVal sSystemType As String) As List(Of Bitmap)
            Select Case eDocType
                Case DocumentTypeEnum.ZPLReport
                    Return Global.ReportEngine.ZplRenderer.Render(File.ReadAllText(sFile), 203, 4, 6, True)
                Case DocumentTypeEnum.NiceLabelReport
                    Return Global.ReportEngine.DocumentRenderer.Render(sFile, "NiceLabel " & NiceLabelVerToUse, "", c_oParameters, c_iRENDER_DPI, IsLandscape())
                Case Else
                    If Path.GetExtension(sFile).ToUpper = ".PDF" Then
                        Return Global.ReportEngine.PdfRasterizer.Render(sFile, c_iRENDER_DPI)
                    End If
                    With c_oReportProperties.ConnectionValues
                        Return Global.ReportEngine.DocumentRenderer.Render(sFile, "Crystal Reports (" & sSystemType & ")", _
                                                                          .Server & "/" & .Database, c_oParameters, c_iRENDER_DPI, IsLandscape())
                    End With
            End Select
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    c_oParameters.Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Holds ReportProperties, the type of Report's property of the same name; as a nested type of the
    ''' base class it stands beside that property, so callers reach both as Report.ReportProperties.
    ''' </summary>
    Public MustInherit Class ReportBase
        ''' <summary>
        ''' The document to print, its orientation and the database login the report reads with.
        ''' </summary>
        Public Class ReportProperties
            ''' <summary>
            ''' Same numbers as TrxEnums.PaperOrientationEnum.
            ''' </summary>
            Public Enum PaperOrientationEnum
                crDefaultPaperOrientation = Fenbenex.AllSystem.TrxEnums.PaperOrientationEnum.DefaultPaperOrientation
                crPortrait = Fenbenex.AllSystem.TrxEnums.PaperOrientationEnum.Portrait
                crLandscape = Fenbenex.AllSystem.TrxEnums.PaperOrientationEnum.Landscape
            End Enum
            Private c_oConnectionValues As New cConnectionValues

            ''' <summary>
            ''' The file name, found in the folder passed to ShowReport, or a full path.
            ''' </summary>
            Public Property ReportFullName As String = ""
            Public Property PaperOrientation As PaperOrientationEnum = PaperOrientationEnum.crDefaultPaperOrientation
            Public ReadOnly Property ConnectionValues As cConnectionValues
                Get
                    Return c_oConnectionValues
                End Get
            End Property
        End Class
    End Class

    Public Class cConnectionValues
        Public Property Server As String = ""
        Public Property Database As String = ""
        Public Property UserName As String = ""
        Public Property Password As String = ""
    End Class

    ''' <summary>
    ''' Who a report sent to the mail destination goes to. The mail server comes from the
    ''' application's system.net/mailSettings configuration.
    ''' </summary>
    Public Class EmailParameters
        Public ReadOnly Property Recipients As New List(Of String)

        Public Sub ClearAllRecipients()
            Recipients.Clear()
        End Sub

        ''' <summary>
        ''' Sends the file as an attachment; with no recipients the file is only written.
        ''' </summary>
        Friend Function SendReport(ByVal sFile As String, ByVal sTitle As String, ByRef sRtnErrMsg As String) As Integer
            If Recipients.Count = 0 Then Return 0
            Try
                Using oMail As New System.Net.Mail.MailMessage()
                    For Each sTo As String In Recipients
                        oMail.To.Add(sTo)
                    Next
                    oMail.Subject = sTitle
                    oMail.Attachments.Add(New System.Net.Mail.Attachment(sFile))
                    Using oClient As New System.Net.Mail.SmtpClient()
                        oClient.Send(oMail)
                    End Using
                End Using
                Return 0
            Catch ex As Exception
                sRtnErrMsg = "SendReport:" & ex.Message
                Return -1
            End Try
        End Function
    End Class

End Namespace
