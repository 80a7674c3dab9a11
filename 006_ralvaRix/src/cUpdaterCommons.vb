' Keeps an XML file of entries, each holding a File name and an AttachmentDateTime value, in a
' DataSet with a Files table. StoreValueToFilesXml routes a value to UpdateFilesXml when the file
' exists and to CreateFilesXml when it does not. Both add rows through FilesXmlInsertEntry, and a
' new file gets its table from FilesXmlInitializeSchema. FilesXmlFindValue reads one column back
' for a given name, and CreateFile writes raw bytes to a path.
Imports System.IO

Public Class cUpdaterCommons
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns True only when the chosen routine wrote the file, and False on any error. The ByRef
    ''' arguments are left unchanged.
    ''' </summary>
    Public Function StoreValueToFilesXml(ByRef sFilePath As String,
                                         ByRef sNodeName As String,
                                         ByRef sValue As String) As Boolean

        Dim bRtnValue As Boolean = False
        Try
            If File.Exists(sFilePath) Then 'append new attachment entry in the existing file

                bRtnValue = UpdateFilesXml(sFilePath, sNodeName, sValue)
            Else
                bRtnValue = CreateFilesXml(sFilePath, sNodeName, sValue)
            End If

        Catch ex As Exception
            bRtnValue = False

        End Try

        Return bRtnValue
    End Function


    Public Function UpdateFilesXml(ByVal sFilePath As String,
                                   ByVal sNodeName As String,
                                   ByVal sValue As String) As Boolean
        'Purpose:   This function will update the file.xml file

        'Requires:  file.xml under root folder, nodename - filename, value - attachment datetime

        Dim dsFilesXml As DataSet = Nothing
        Dim drFilesXml As DataRow() = Nothing
        Dim bRtnValue As Boolean = False
        Try
            dsFilesXml = New DataSet
            dsFilesXml.ReadXml(sFilePath, XmlReadMode.Auto)
            'if the file.xml is missing some required entries then create it
            If dsFilesXml.Tables.Count = 0 Then
                Return CreateFilesXml(sFilePath, sNodeName, sValue)
            End If
            If dsFilesXml.Tables(0).Rows.Count = 0 Then
                CreateFilesXml(sFilePath, sNodeName, sValue)
            End If

            'if the entry is already there - update the setting
            'else add new entry

            drFilesXml = dsFilesXml.Tables(0).Select("File='" & Replace(sNodeName, "'", "''") & "'")
            If drFilesXml.Length > 0 Then
                drFilesXml(0)("AttachmentDateTime") = sValue
            Else
                ' FilesXmlInsertEntry looks up the table by the name Files, so the table read from
                ' the file must carry that name.
                FilesXmlInsertEntry(dsFilesXml, sNodeName, sValue)

            End If

            dsFilesXml.Tables(0).AcceptChanges()
            dsFilesXml.WriteXml(sFilePath)
            bRtnValue = True

        Catch ex As Exception
            bRtnValue = False

        End Try

        Return bRtnValue
    End Function

    Public Function CreateFilesXml(ByVal sFilePath As String,
                                   ByVal sNodeName As String,
                                   ByVal sValue As String) As Boolean
        'Purpose:   This function will create the file.xml file

        Dim bRtnValue As Boolean = False
        Dim dsFilesXml As DataSet = Nothing

        Try
            dsFilesXml = New DataSet
            ' The DataSet is passed ByRef because FilesXmlInitializeSchema replaces it. With
            ' ByVal, dsFilesXml would keep the emptied set, the insert below would find no Files
            ' table, and it would throw.
            FilesXmlInitializeSchema(dsFilesXml)
            FilesXmlInsertEntry(dsFilesXml, sNodeName, sValue)
            ' WriteXml replaces any existing file, so calling this method on an existing path
            ' discards the entries already there.
            dsFilesXml.WriteXml(sFilePath)
            bRtnValue = True

        Catch ex As Exception
            bRtnValue = False

        End Try

        Return bRtnValue
    End Function



    Public Sub CreateFile(ByVal sTargetDir As String,
                          ByVal sAttachment As Byte())

        ' FileMode.Create truncates an existing file or creates a new one. The Finally closes the
        ' stream even when the write throws, and the exception still reaches the caller.
        Dim sr As New System.IO.FileStream(sTargetDir, FileMode.Create, FileAccess.Write)                'Create a stream

        Try
            sr.Write(sAttachment, 0, sAttachment.Length)                            'Write the contents into the new file
        Finally
            sr.Close()                                                              'Close the stream
        End Try

    End Sub

    Public Sub FilesXmlInitializeSchema(ByRef dsFiles As DataSet)
        'Purpose:   This will add the schema to the newly created Dataset (dsFilesXml)

        Try

            dsFiles.Tables.Clear()
            dsFiles = Nothing

            dsFiles = New DataSet
            dsFiles.Tables.Add("Files")

            Dim dtData As DataTable = dsFiles.Tables("Files")
            dtData.Columns.Add("File")
            dtData.Columns.Add("AttachmentDateTime")

        Catch ex As Exception
            ' The error is rethrown with the method name as a prefix, so callers such as
            ' CreateFilesXml catch it and return False.
            Throw New Exception(Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a row without checking for an existing File value. UpdateFilesXml makes that check
    ''' before it calls this method.
    ''' </summary>
    Public Sub FilesXmlInsertEntry(ByRef dsFiles As DataSet, _
                                   ByVal sFileName As String,
                                   ByVal sValue As String)
        'Purpose:   This will add data to the Dataset (dsFilesXml)

        Dim drFilesXml As DataRow = Nothing

        Try

            drFilesXml = dsFiles.Tables("Files").NewRow()
            drFilesXml("File") = sFileName
            drFilesXml("AttachmentDateTime") = sValue
            dsFiles.Tables("Files").Rows.Add(drFilesXml)

        Catch ex As Exception
            Throw New Exception(Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message)
        End Try

    End Sub



    ''' <summary>
    ''' Returns the sNodeName column of the first row whose File equals sCriteria. It returns an
    ''' empty string when the file is missing, holds no table or rows, or has no match. It also
    ''' returns an empty string on any error, such as an unknown column or a DBNull value that CStr
    ''' cannot convert.
    ''' </summary>
    Public Function FilesXmlFindValue(ByVal sFilePath As String, _
                                       ByVal sCriteria As String, _
                                       ByVal sNodeName As String) As String
        'Purpose:   This will look for the filename and return datetime value from file.xml
        Dim dsFilesXml As DataSet = Nothing
        Dim drFilesXml As DataRow() = Nothing
        Dim sNodeContent As String = String.Empty
        Try

            dsFilesXml = New DataSet
            If File.Exists(sFilePath) Then
                dsFilesXml.ReadXml(sFilePath, XmlReadMode.Auto)
                If dsFilesXml.Tables.Count = 0 Then Return String.Empty
                If dsFilesXml.Tables(0).Rows.Count = 0 Then Return String.Empty

                drFilesXml = dsFilesXml.Tables(0).Select("File='" & Replace(sCriteria, "'", "''") & "'")

                If drFilesXml.Length > 0 Then
                    sNodeContent = CStr(drFilesXml(0)(sNodeName))

                    If Not IsNothing(sNodeContent) Then
                        Return sNodeContent
                    End If
                End If

            End If

        Catch ex As Exception
            sNodeContent = String.Empty

        End Try

        Return sNodeContent
    End Function

End Class
