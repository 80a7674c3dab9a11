Imports System.Drawing.Printing

Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' Prints page pictures to a Windows printer through System.Drawing.Printing.
    ''' </summary>
    Friend Module PagePrinter

        ''' <summary>
        ''' A blank printer name uses the default printer and a blank paper name the printer's default
        ''' paper. Each page is scaled to fit the printable area. Returns 0 or -1.
        ''' </summary>
        Friend Function PrintPages(ByVal oPages As List(Of Bitmap), ByVal sDocumentName As String, ByVal sPrinterName As String, _
                                   ByVal iCopies As Integer, ByVal bCollated As Boolean, ByVal sPaperName As String, _
                                   ByVal bLandscape As Boolean, ByRef sRtnErrMsg As String) As Integer
            Try
                If oPages Is Nothing OrElse oPages.Count = 0 Then
                    sRtnErrMsg = "PrintPages:" & sDocumentName & " has no pages"
                    Return -1
                End If
                Using oDoc As New PrintDocument
                    oDoc.DocumentName = sDocumentName
                    If sPrinterName.Trim <> "" Then oDoc.PrinterSettings.PrinterName = sPrinterName.Trim
                    If Not oDoc.PrinterSettings.IsValid Then
                        sRtnErrMsg = "PrintPages:Printer " & sPrinterName & " is not valid"
                        Return -1
                    End If
                    oDoc.PrinterSettings.Copies = CShort(Math.Max(iCopies, 1))
                    oDoc.PrinterSettings.Collate = bCollated
                    oDoc.DefaultPageSettings.Landscape = bLandscape
                    If sPaperName.Trim <> "" Then
                        For Each oPaper As PaperSize In oDoc.PrinterSettings.PaperSizes
                            If oPaper.PaperName.Trim.ToUpper = sPaperName.Trim.ToUpper Then
                                oDoc.DefaultPageSettings.PaperSize = oPaper
                                Exit For
                            End If
                        Next
                    End If
                    Dim iPage As Integer = 0
                    AddHandler oDoc.BeginPrint, Sub(sender, e) iPage = 0
                    AddHandler oDoc.PrintPage, _
                        Sub(sender As Object, e As PrintPageEventArgs)
                            Dim oPage As Bitmap = oPages(iPage)
                            Dim oArea As Rectangle = e.MarginBounds
                            Dim dScale As Double = Math.Min(oArea.Width / oPage.Width, oArea.Height / oPage.Height)
                            e.Graphics.DrawImage(oPage, oArea.X, oArea.Y, CInt(oPage.Width * dScale), CInt(oPage.Height * dScale))
                            iPage += 1
                            e.HasMorePages = iPage < oPages.Count
                        End Sub
                    oDoc.Print()
                End Using
                Return 0
            Catch ex As Exception
                sRtnErrMsg = "PrintPages:" & ex.Message
                Return -1
            End Try
        End Function

    End Module

End Namespace
