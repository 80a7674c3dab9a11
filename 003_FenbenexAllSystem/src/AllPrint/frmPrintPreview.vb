Imports System.IO

Namespace Global.Fenbenex.AllPrint

    ''' <summary>
    ''' How the print preview window opens.
    ''' </summary>
    Public Class PrintPreviewDisplaySettngs
        Public Property WindowState As FormWindowState = FormWindowState.Normal
        Public Property Size As New Size(800, 600)
    End Class

    ''' <summary>
    ''' Shows the PDF and image files of a folder page by page, and prints them on request.
    ''' </summary>
    Public Class frmPrintPreview

        Private Const c_iPREVIEW_DPI As Integer = 100
        Private c_oPages As New List(Of Bitmap)

        Public Property DisplaySettings As PrintPreviewDisplaySettngs
        Public Property PreviewPath As String = ""
        ''' <summary>
        ''' When True the whole PreviewPath folder is deleted when the window closes.
        ''' </summary>
        Public Property DeletePreviewPathOnExit As Boolean = False

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Lists every page of the PDF, PNG and JPG files in PreviewPath, in file name order, and shows
        ''' the first. A file that cannot be read is listed with the reason.
        ''' </summary>
        Public Sub LoadAllPreviewDocumentsFromPath()
            ClearPages()
            If PreviewPath.Trim = "" OrElse Not Directory.Exists(PreviewPath) Then Exit Sub
            Dim sFiles() As String = Directory.GetFiles(PreviewPath)
            Array.Sort(sFiles, StringComparer.OrdinalIgnoreCase)
            For Each sFile As String In sFiles
                Dim sExt As String = Path.GetExtension(sFile).ToUpper
                Try
                    Dim oFilePages As New List(Of Bitmap)
                    If sExt = ".PDF" Then
                        oFilePages = Global.ReportEngine.PdfRasterizer.Render(sFile, c_iPREVIEW_DPI)
                    ElseIf sExt = ".PNG" OrElse sExt = ".JPG" OrElse sExt = ".JPEG" Then
                        Using oImage As Image = Image.FromFile(sFile)
                            oFilePages.Add(New Bitmap(oImage))
                        End Using
                    Else
                        Continue For
                    End If
                    For i As Integer = 0 To oFilePages.Count - 1
                        c_oPages.Add(oFilePages(i))
                        lstPages.Items.Add(Path.GetFileName(sFile) & " - page " & (i + 1).ToString)
                    Next
                Catch ex As Exception
                    c_oPages.Add(Nothing)
                    lstPages.Items.Add(Path.GetFileName(sFile) & " - " & ex.Message)
                End Try
            Next
            If lstPages.Items.Count > 0 Then lstPages.SelectedIndex = 0
        End Sub

        Private Sub ClearPages()
            picPage.Image = Nothing
            For Each oPage As Bitmap In c_oPages
                If oPage IsNot Nothing Then oPage.Dispose()
            Next
            c_oPages.Clear()
            lstPages.Items.Clear()
        End Sub

        Private Sub frmPrintPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            If DisplaySettings IsNot Nothing Then
                Me.Size = DisplaySettings.Size
                Me.WindowState = DisplaySettings.WindowState
            End If
        End Sub

        Private Sub lstPages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPages.SelectedIndexChanged
            Dim iIndex As Integer = lstPages.SelectedIndex
            If iIndex < 0 OrElse c_oPages(iIndex) Is Nothing Then
                picPage.Image = Nothing
                Exit Sub
            End If
            Dim oPage As Bitmap = c_oPages(iIndex)
            ' Fit the page to the width of the window; taller pages scroll.
            Dim iWidth As Integer = Math.Max(pnlPage.ClientSize.Width - 16 - SystemInformation.VerticalScrollBarWidth, 50)
            picPage.Size = New Size(iWidth, CInt(iWidth * oPage.Height / oPage.Width))
            picPage.Image = oPage
        End Sub

        Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
            Dim oPages As List(Of Bitmap) = c_oPages.Where(Function(p) p IsNot Nothing).ToList
            If oPages.Count = 0 Then Exit Sub
            Using oDialog As New PrintDialog
                oDialog.UseEXDialog = True
                If oDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                Dim sErr As String = ""
                If PagePrinter.PrintPages(oPages, Me.Text, oDialog.PrinterSettings.PrinterName, oDialog.PrinterSettings.Copies, _
                                          oDialog.PrinterSettings.Collate, "", oPages(0).Width > oPages(0).Height, sErr) <> 0 Then
                    MessageBox.Show(Me, sErr, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End Using
        End Sub

        Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
            Me.Close()
        End Sub

        Private Sub frmPrintPreview_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
            ClearPages()
            If DeletePreviewPathOnExit AndAlso PreviewPath.Trim <> "" AndAlso Directory.Exists(PreviewPath) Then
                Try
                    Directory.Delete(PreviewPath, True)
                Catch ex As Exception
                    ' A file still open elsewhere leaves the folder; the next preview uses a new one.
                End Try
            End If
        End Sub

    End Class

End Namespace
