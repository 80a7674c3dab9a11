Imports System.IO

Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' What PrintZplHelper.PrintZPLToFile renders: the ZPL text, the label size in inches at DPI, and the
    ''' file it writes (OutputPath + FileNameWithoutExt + the extension of OutputFormat).
    ''' </summary>
    Public Class ZPLLabelParameters
        Public Enum ZPLOutputFormat
            PDF
        End Enum
        Public Property ZPLCommands As String = ""
        Public Property OutputPath As String = ""
        Public Property FileNameWithoutExt As String = ""
        Public Property OutputFormat As ZPLOutputFormat = ZPLOutputFormat.PDF
        Public Property AntiAlias As Boolean = True
        Public Property DPI As Integer = 203
        Public Property LabelHeight As Double = 6
        Public Property LabelWidth As Double = 4
        ''' <summary>
        ''' Clockwise turn of the label in degrees: 0, 90, 180 or 270.
        ''' </summary>
        Public Property OutputRotation As Integer = 0
    End Class

    ''' <summary>
    ''' Prints ZPL label text: raw to a label printer, or rendered to a file for the screen.
    ''' </summary>
    Public Class PrintZplHelper

        ''' <summary>
        ''' The reason the last SendStringToPrinter returned False.
        ''' </summary>
        Public Property LastError As String = ""

        ''' <summary>
        ''' Renders every ^XA...^XZ label of the parameters' ZPL as one page of the output file. The
        ''' output folder is created when missing. Returns 0 or -1.
        ''' </summary>
        Public Shared Function PrintZPLToFile(ByVal oParameters As ZPLLabelParameters, ByRef sRtnErrMsg As String) As Integer
            Try
                If oParameters Is Nothing OrElse String.IsNullOrWhiteSpace(oParameters.ZPLCommands) Then
                    sRtnErrMsg = "PrintZPLToFile:No ZPL commands"
                    Return -1
                End If
                With oParameters
                    Dim oPages As List(Of Bitmap) = Global.ReportEngine.ZplRenderer.Render(.ZPLCommands, .DPI, .LabelWidth, .LabelHeight, .AntiAlias)
                    If oPages.Count = 0 Then
                        sRtnErrMsg = "PrintZPLToFile:No label (^XA...^XZ) found"
                        Return -1
                    End If
                    Dim eRotate As RotateFlipType = RotateFlipType.RotateNoneFlipNone
                    Select Case ((.OutputRotation Mod 360) + 360) Mod 360
                        Case 90 : eRotate = RotateFlipType.Rotate90FlipNone
                        Case 180 : eRotate = RotateFlipType.Rotate180FlipNone
                        Case 270 : eRotate = RotateFlipType.Rotate270FlipNone
                    End Select
                    For Each oPage As Bitmap In oPages
                        oPage.RotateFlip(eRotate)
                    Next
                    Directory.CreateDirectory(.OutputPath)
                    PdfFileWriter.WritePages(Path.Combine(.OutputPath, .FileNameWithoutExt & ".pdf"), oPages, .DPI)
                End With
                Return 0
            Catch ex As Exception
                sRtnErrMsg = "PrintZPLToFile:" & ex.Message
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Sends the text unchanged (ASCII) to the printer as a raw job. Returns False with LastError
        ''' set when the printer name is blank or the job fails.
        ''' </summary>
        Public Function SendStringToPrinter(ByVal sPrinterName As String, ByVal sText As String) As Boolean
            LastError = ""
            Try
                If String.IsNullOrWhiteSpace(sPrinterName) Then
                    LastError = "SendStringToPrinter:No printer name"
                    Return False
                End If
                Global.ReportEngine.RawPrinterPort.Send(sPrinterName.Trim, System.Text.Encoding.ASCII.GetBytes(sText), "ZPL Label")
                Return True
            Catch ex As Exception
                LastError = "SendStringToPrinter:" & ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
