' Reads, appends to and deletes text log files in the folder that TrxCommon.GetFenbenexAppFolder
' reports for FenbenexRoot. Each public method creates its own TrxCommon, resolves that folder,
' and joins it to the bare file name with a backslash. It then disposes the TrxCommon in Finally,
' so calls share no state. If the folder lookup fails, an error box is shown before -1 is
' returned; other exceptions return -1 without any message.
Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Log files are addressed by a bare file name inside the Fenbenex root settings folder. The
''' methods return -1 on failure and 0 otherwise.
''' </summary>
Public Class LogFile
    Implements IDisposable
    ''' <summary>
    ''' Success returns 0 because the function ends with no Return. File.Delete raises nothing for
    ''' an absent file, so deleting a missing log also gives 0.
    ''' </summary>
    Public Function DeleteLogFile(ByVal sFileName As String) As Integer
        Dim cTrx As New TrxCommon
        Try
            Dim sRtnMsg As String = ""
            Dim sFolderName As String = ""
            If cTrx.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFolderName, sRtnMsg) <> 0 Then
                XtraMessageBox.Show("Error getting Fenbenex Root path under Documents and Settings:" & sRtnMsg, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End If

            System.IO.File.Delete(sFolderName & "\" & sFileName)

        Catch ex As Exception
            Return -1
        Finally
            cTrx.Dispose()
        End Try
    End Function
    Private Function ShowLogFileInternal(ByVal sFileName As String, ByVal sScreenCaption As String) As Integer
        Dim cTrx As New TrxCommon
        Try
            Dim sRtnMsg As String = ""
            Dim sFolderName As String = ""
            If cTrx.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFolderName, sRtnMsg) <> 0 Then
                XtraMessageBox.Show("Error getting Fenbenex Root path under Documents and Settings:" & sRtnMsg, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End If
            Dim objReader As New System.IO.StreamReader(sFolderName & "\" & sFileName)
            Dim sMessageLine As String = ""
            Dim arrMessageLines As ArrayList = New ArrayList
            ' ReadLine gives Nothing at end of file. Blank lines arrive as "" and are kept, so
            ' only a zero-length file shows "No data found!".
            Do
                sMessageLine = objReader.ReadLine()
                If (sMessageLine IsNot Nothing) Then
                    arrMessageLines.Add(sMessageLine)
                End If
            Loop Until sMessageLine Is Nothing

            Dim fLogFile As New frmLogFile
            If arrMessageLines.Count = 0 Then
                fLogFile.txtMainSql.AppendText("No data found!")
            Else
                ' ReadLine strips line endings, so each line gets vbNewLine back.
                For Each sMessageLine In arrMessageLines
                    fLogFile.txtMainSql.AppendText(sMessageLine)
                    fLogFile.txtMainSql.AppendText(vbNewLine)
                Next
            End If
            objReader.Close()
            ' Puts the caret at the start so the dialog opens on the first line.
            If fLogFile.txtMainSql.TextLength > 0 Then
                fLogFile.txtMainSql.SelectionStart = 0
            End If

            ' An all-blank caption keeps the form's own title; the one-argument overload passes ""
            ' to get that.
            If sScreenCaption.Trim <> "" Then
                fLogFile.Text = sScreenCaption
            End If
            ' ShowDialog blocks until the viewer closes. A modal form is not disposed when it
            ' closes, hence the explicit Dispose.
            fLogFile.ShowDialog()
            fLogFile.Dispose()
        Catch ex As Exception
            Return -1
        Finally
            cTrx.Dispose()

        End Try
    End Function
    Public Function ShowLogFile(ByVal sFileName As String, ByVal sScreenCaption As String) As Integer
        Return ShowLogFileInternal(sFileName, sScreenCaption)
    End Function
    Public Function ShowLogFile(ByVal sFileName As String) As Integer
        Return ShowLogFileInternal(sFileName, "")
    End Function
    Public Function WriteToLogFile(ByVal sFileName As String, ByVal sText As String) As Integer
        Dim cTrx As New TrxCommon
        Try
            Dim sRtnMsg As String = ""
            Dim sFolderName As String = ""
            If cTrx.GetFenbenexAppFolder(TrxCommon.SettingsFolderType.FenbenexRoot, sFolderName, sRtnMsg) <> 0 Then
                XtraMessageBox.Show("Error getting Fenbenex Root path under Documents and Settings:" & sRtnMsg, "Fenbenex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End If
            ' True means append: the file is created if it is absent, otherwise sText and a line
            ' break go after its existing content.
            Dim objWriter As New System.IO.StreamWriter(sFolderName & "\" & sFileName, True)
            objWriter.WriteLine(sText)
            objWriter.Close()
        Catch ex As Exception
            Return -1
        Finally
            cTrx.Dispose()
        End Try
    End Function
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Only records that Dispose ran; there are no resources to release, so repeated calls do
    ''' nothing more.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
