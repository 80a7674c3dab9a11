' Keeps a small XML file that maps file names to an AttachmentDateTime text value, and writes raw
' bytes to disk. Rows live in a DataSet table named "Files" with the columns File and
' AttachmentDateTime. StoreValueToFilesXml is the entry point: it updates an existing XML file or
' creates a new one. Both paths build rows through FilesXmlInitializeSchema and
' FilesXmlInsertEntry. FilesXmlFindValue reads a column back by file name. Most methods report
' failure by returning False or an empty string rather than throwing.
Imports System.IO
Imports System.IO.FileStream
Imports System.Data
Public Class cUpdaterCommons

#Region "UTILITIES"
    Public Function StoreValueToFilesXml(ByRef sFilePath As String, _
                                  ByRef sFileName As String, _
                                  ByRef sValue As String) As Boolean
        Dim bResult As Boolean = False

        Try
            ' The choice depends only on whether the file exists; any exception from either path
            ' becomes False.
            If File.Exists(sFilePath) Then
                bResult = UpdateFilesXml(sFilePath, sFileName, sValue)
            Else
                bResult = CreateFilesXml(sFilePath, sFileName, sValue)
            End If
        Catch ex As Exception
            bResult = False
        End Try


        Return bResult

    End Function 'StoreValueToFilesXml

    Public Function UpdateFilesXml(ByVal sFilePath As String, _
                                ByVal sFileName As String, _
                                ByVal sValue As String) As Boolean
        Dim rows() As DataRow = Nothing
        Dim ds As DataSet = Nothing
        Dim bReturn As Boolean = False

        Try
            ds = New DataSet
            ds.ReadXml(sFilePath, XmlReadMode.Auto)
            ' An XML file that yields no table is rebuilt from scratch with this single entry.
            If ds.Tables.Count = 0 Then
                Return CreateFilesXml(sFilePath, sFileName, sValue)
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Call CreateFilesXml(sFilePath, sFileName, sValue)
            End If

            ' Single quotes are doubled for the Select filter, so O'Neil becomes File='O''Neil'.
            rows = ds.Tables(0).Select("File='" & Replace(sFileName, "'", "''") & "'")

            'if rows.Length is 0 - new value; else - old value - update
            If rows.Length > 0 Then
                ' Only the first matching row is updated, even if duplicates exist.
                rows(0).Item("AttachmentDateTime") = sValue
            Else
                ' The insert looks up the table by the name "Files", so a file whose first table
                ' has another name throws here and the method returns False.
                Call FilesXmlInsertEntry(ds, sFileName, sValue)
            End If

            ds.Tables(0).AcceptChanges()
            ' The whole XML file is rewritten from the DataSet.
            ds.WriteXml(sFilePath)
            bReturn = True
        Catch ex As Exception
            bReturn = False
        End Try


        Return bReturn
    End Function 'UpdateFilesXml

    Public Function CreateFilesXml(ByVal sFilePath As String, _
                                ByVal sFileName As String, _
                                ByVal sValue As String) As Boolean

        Dim bReturn As Boolean = False
        Dim ds As DataSet = Nothing

        Try
            'prepare
            ds = New DataSet
            ' This call replaces ds through ByRef with a fresh DataSet that holds the schema.
            Call Me.FilesXmlInitializeSchema(ds)
            Call FilesXmlInsertEntry(ds, sFileName, sValue)
            ' Any existing file at this path is overwritten with the single entry.
            ds.WriteXml(sFilePath)
            bReturn = True
        Catch ex As Exception
            bReturn = False
        End Try


        Return bReturn
    End Function 'CreateFilesXml



    Public Sub CreateFile(ByVal sTargetFile As String, _
                             ByVal arbytAttachment() As Byte)

        Dim iFilePosition As Integer = 0
        ' FileMode.Create truncates an existing file or creates a new one.
        Dim oFileStream As New FileStream(sTargetFile, FileMode.Create, FileAccess.Write)

        Try
            oFileStream.Write(arbytAttachment, iFilePosition, arbytAttachment.Length)
        Finally
            ' Finally closes the stream even when Write throws, and the exception still reaches
            ' the caller.
            oFileStream.Close()
        End Try

    End Sub 'CreateFile


    ''' <summary>
    ''' Because the parameter is ByRef, the caller's variable ends up pointing at the new DataSet.
    ''' Null input makes Tables.Clear throw, which is rethrown with the method name prefixed.
    ''' </summary>
    Public Sub FilesXmlInitializeSchema(ByRef dsFiles As DataSet)
        Dim ex As Exception

        Try
            dsFiles.Tables.Clear()
            dsFiles = Nothing
            dsFiles = New DataSet

            dsFiles.Tables.Add("Files")
            With dsFiles.Tables("Files")
                ' Columns added without a type default to String.
                .Columns.Add("File")
                .Columns.Add("AttachmentDateTime")
            End With

        Catch ex
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message)
        End Try

    End Sub 'FilesXmlInitializeSchema

    Public Sub FilesXmlInsertEntry(ByRef dsFiles As DataSet, _
                                ByVal sFileName As String, _
                                ByVal sValue As String)

        Dim rowFiles As DataRow = Nothing

        Try
            rowFiles = dsFiles.Tables("Files").NewRow()
            rowFiles("File") = sFileName
            rowFiles("AttachmentDateTime") = sValue
            dsFiles.Tables("Files").Rows.Add(rowFiles)

        Catch ex As Exception
            ' The error message is prefixed with the name of this method.
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message)
        End Try

    End Sub 'FilesXmlInsertEntry

    Public Function FilesXmlFindValue(ByVal sFilePath As String, _
                                 ByVal sCriteria As String, ByVal sNodeName As String) As String
        Dim rows() As DataRow = Nothing
        Dim ds As DataSet = Nothing
        Dim sValue As String = String.Empty

        Try
            ds = New DataSet

            'Load
            If File.Exists(sFilePath) Then
                ' Each early return covers a case with nothing to search: a missing file, no table
                ' or no rows.
                ds.ReadXml(sFilePath, XmlReadMode.Auto)
                If ds.Tables.Count = 0 Then
                    Return String.Empty
                End If
                If ds.Tables(0).Rows.Count = 0 Then
                    Return String.Empty
                End If


                rows = ds.Tables(0).Select("File='" & Replace(sCriteria, "'", "''") & "'")


                If rows.Length > 0 Then
                    ' Any exception here, for example an unknown sNodeName column, is caught and
                    ' produces an empty string.
                    sValue = CType(rows(0).Item(sNodeName), String)
                    If Not IsNothing(sValue) Then
                        Return sValue
                    End If 'If Not IsNothing(sValue) Then
                End If 'If rows.Length > 0 Then
            End If
        Catch ex As Exception
            sValue = String.Empty
        End Try

        Return sValue
    End Function 'FilesXmlFindValue
#End Region

End Class
