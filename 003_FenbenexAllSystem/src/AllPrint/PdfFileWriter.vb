Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging

Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' Writes page pictures as a PDF file, one page per picture, each stored as a JPEG image.
    ''' </summary>
    Friend Module PdfFileWriter

        ''' <summary>
        ''' iDpi gives the page size: a 1275 x 1650 picture at 150 DPI makes an 8.5 x 11 inch page.
        ''' </summary>
        Friend Sub WritePages(ByVal sFile As String, ByVal oPages As List(Of Bitmap), ByVal iDpi As Integer)
            Dim oLatin As Encoding = Encoding.GetEncoding(28591)
            Dim oOffsets As New List(Of Long)
            Using oOut As New FileStream(sFile, FileMode.Create, FileAccess.Write)
                Dim WriteText = Sub(sText As String)
                                    Dim b() As Byte = oLatin.GetBytes(sText)
                                    oOut.Write(b, 0, b.Length)
                                End Sub
                Dim StartObject = Sub()
                                      oOffsets.Add(oOut.Position)
                                      WriteText(oOffsets.Count & " 0 obj" & vbLf)
                                  End Sub
                WriteText("%PDF-1.4" & vbLf)
                ' Objects: 1 catalog, 2 page tree, then page, image and content for each page.
                Dim sKids As New StringBuilder
                For i As Integer = 0 To oPages.Count - 1
                    sKids.Append((3 + i * 3) & " 0 R ")
                Next
                StartObject()
                WriteText("<< /Type /Catalog /Pages 2 0 R >>" & vbLf & "endobj" & vbLf)
                StartObject()
                WriteText("<< /Type /Pages /Kids [" & sKids.ToString & "] /Count " & oPages.Count & " >>" & vbLf & "endobj" & vbLf)
                For i As Integer = 0 To oPages.Count - 1
                    Dim oPage As Bitmap = oPages(i)
                    Dim iObj As Integer = 3 + i * 3
                    Dim sWidth As String = (oPage.Width * 72.0 / iDpi).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
                    Dim sHeight As String = (oPage.Height * 72.0 / iDpi).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
                    Dim bJpeg() As Byte
                    Using oMs As New MemoryStream
                        oPage.Save(oMs, ImageFormat.Jpeg)
                        bJpeg = oMs.ToArray
                    End Using
                    Dim sContent As String = "q " & sWidth & " 0 0 " & sHeight & " 0 0 cm /Im0 Do Q"
                    StartObject()
                    WriteText("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & sWidth & " " & sHeight & "] /Resources << /XObject << /Im0 " & _
                              (iObj + 1) & " 0 R >> >> /Contents " & (iObj + 2) & " 0 R >>" & vbLf & "endobj" & vbLf)
                    StartObject()
                    WriteText("<< /Type /XObject /Subtype /Image /Width " & oPage.Width & " /Height " & oPage.Height & _
                              " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & bJpeg.Length & " >>" & vbLf & "stream" & vbLf)
                    oOut.Write(bJpeg, 0, bJpeg.Length)
                    WriteText(vbLf & "endstream" & vbLf & "endobj" & vbLf)
                    StartObject()
                    WriteText("<< /Length " & sContent.Length & " >>" & vbLf & "stream" & vbLf & sContent & vbLf & "endstream" & vbLf & "endobj" & vbLf)
                Next
                Dim lXref As Long = oOut.Position
                WriteText("xref" & vbLf & "0 " & (oOffsets.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each lOffset As Long In oOffsets
                    WriteText(lOffset.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                WriteText("trailer" & vbLf & "<< /Size " & (oOffsets.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lXref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub

    End Module

End Namespace
