Imports System.Data.SqlClient

''' <summary>
''' The kind of project a ClsProject applies: the updater's projects (Project) or the Progression
''' Flex screens (Flex).
''' </summary>
Public Enum enumProjectType
    Project = 0
    Flex = 1
End Enum

''' <summary>
''' Applies a project file to one company database through cQueryProcessor, inside the transaction
''' the caller opened with OpenFenbenexConnection(True). A project file is a DataSet written as XML,
''' like the form and image exports: one table per database table of the company schema, the first
''' column of each being its key. The user's favorites (WSFAVORITES) are read before a project is
''' applied and put back afterwards.
''' </summary>
Public Class ClsProject

    Private Const c_sFAVORITES As String = "WSFAVORITES"

    Public Property Type As enumProjectType = enumProjectType.Project

    ''' <summary>
    ''' The project ids (ProjectID column) of the rows applied since the last ProjectCollectionClear.
    ''' </summary>
    Private m_colProjects As New List(Of String)

    Public Sub ProjectCollectionClear()
        m_colProjects.Clear()
    End Sub

    ''' <summary>
    ''' Returns False at the first failing statement, with its message in sRtnErr. For FENBENEX
    ''' (bFenbenex) each row of the file replaces the stored row of the same key; for a company only
    ''' the rows not stored yet are added, so its own changes stay.
    ''' </summary>
    Public Function ProcessProjectXML(ByVal oQP As cQueryProcessor, ByVal sFileName As String, ByVal bFenbenex As Boolean, ByRef sRtnErr As String) As Boolean
        Dim dsProject As New DataSet
        Dim iRows As Integer
        Try
            dsProject.ReadXml(sFileName)
            For Each dtTable As DataTable In dsProject.Tables
                If dtTable.Columns.Count = 0 Then Continue For
                Dim sKey As String = dtTable.Columns(0).ColumnName
                For Each drRow As DataRow In dtTable.Rows
                    Dim dsFound As DataSet = Nothing
                    Dim oCmd As New SqlCommand("select count(1) from " & QuoteName(dtTable.TableName) & " where " & QuoteName(sKey) & " = @Key")
                    oCmd.Parameters.AddWithValue("@Key", drRow(0))
                    If oQP.ProcessSqlHANA(oCmd, True, dsFound, sRtnErr) <> 0 Then Return False
                    Dim bStored As Boolean = CInt(dsFound.Tables(0).Rows(0)(0)) > 0
                    If bStored And Not bFenbenex Then Continue For
                    If bStored Then
                        oCmd = New SqlCommand("delete from " & QuoteName(dtTable.TableName) & " where " & QuoteName(sKey) & " = @Key")
                        oCmd.Parameters.AddWithValue("@Key", drRow(0))
                        If oQP.ProcessSqlHANA(oCmd, True, iRows, sRtnErr) <> 0 Then Return False
                    End If
                    If InsertRow(oQP, dtTable.TableName, drRow, sRtnErr) <> 0 Then Return False
                    If dtTable.Columns.Contains("ProjectID") AndAlso Not m_colProjects.Contains(drRow("ProjectID").ToString) Then
                        m_colProjects.Add(drRow("ProjectID").ToString)
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            sRtnErr = "ProcessProjectXML: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored favorites into dsFavorites. Returns True when there are any.
    ''' </summary>
    Public Function GetFavorites(ByVal oQP As cQueryProcessor, ByRef dsFavorites As DataSet, ByRef sRtnErr As String) As Boolean
        Try
            If oQP.ProcessSqlHANA(New SqlCommand("select * from " & QuoteName(c_sFAVORITES)), True, dsFavorites, sRtnErr) <> 0 Then Return False
            Return dsFavorites.Tables.Count > 0 AndAlso dsFavorites.Tables(0).Rows.Count > 0
        Catch ex As Exception
            sRtnErr = "GetFavorites: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds back every favorite of dsFavorites that is no longer stored (its first column is the
    ''' key). Returns False at the first failing statement.
    ''' </summary>
    Public Function RestoreFavorites(ByVal oQP As cQueryProcessor, ByVal dsFavorites As DataSet, ByRef sRtnErr As String) As Boolean
        Try
            If dsFavorites Is Nothing OrElse dsFavorites.Tables.Count = 0 Then Return True
            Dim dtFavorites As DataTable = dsFavorites.Tables(0)
            For Each drRow As DataRow In dtFavorites.Rows
                Dim dsFound As DataSet = Nothing
                Dim oCmd As New SqlCommand("select count(1) from " & QuoteName(c_sFAVORITES) & " where " & QuoteName(dtFavorites.Columns(0).ColumnName) & " = @Key")
                oCmd.Parameters.AddWithValue("@Key", drRow(0))
                If oQP.ProcessSqlHANA(oCmd, True, dsFound, sRtnErr) <> 0 Then Return False
                If CInt(dsFound.Tables(0).Rows(0)(0)) = 0 Then
                    If InsertRow(oQP, c_sFAVORITES, drRow, sRtnErr) <> 0 Then Return False
                End If
            Next
            Return True
        Catch ex As Exception
            sRtnErr = "RestoreFavorites: " & ex.Message
            Return False
        End Try
    End Function

    Private Function InsertRow(ByVal oQP As cQueryProcessor, ByVal sTable As String, ByVal drRow As DataRow, ByRef sRtnErr As String) As Long
        Dim iRows As Integer
        Dim oCmd As New SqlCommand
        Dim sColumns As String = ""
        Dim sValues As String = ""
        For i As Integer = 0 To drRow.Table.Columns.Count - 1
            sColumns &= IIf(i = 0, "", ",") & QuoteName(drRow.Table.Columns(i).ColumnName)
            sValues &= IIf(i = 0, "", ",") & "@P" & i
            oCmd.Parameters.AddWithValue("@P" & i, drRow(i))
        Next
        oCmd.CommandText = "insert into " & QuoteName(sTable) & " (" & sColumns & ") values (" & sValues & ")"
        Return oQP.ProcessSqlHANA(oCmd, True, iRows, sRtnErr)
    End Function

    ''' <summary>
    ''' A HANA identifier in upper case, quoted; embedded quotes are doubled.
    ''' </summary>
    Private Function QuoteName(ByVal sName As String) As String
        Return """" & sName.ToUpper.Replace("""", """""") & """"
    End Function

End Class
