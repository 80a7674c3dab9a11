' Exposes column-level schema maintenance for SQL Server tables to COM callers: check whether a
' column exists, add one of a few supported types, or drop one. Each public method first queries
' INFORMATION_SCHEMA.Columns by table and column name, then decides from the row count whether to
' run an ALTER TABLE. All methods share one connection that CurrentConnection must supply before
' any other call. They report results through ByRef arguments and return 0 on success or -1 with a
' prefixed error message on failure.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

''' <summary>
''' The fixed class, interface and events GUIDs are what COM clients register against, so changing
''' them breaks existing callers.
''' </summary>
<ComClass(TableMaint.ClassId, TableMaint.InterfaceId, TableMaint.EventsId)> _
Public Class TableMaint

    Public Const ClassId As String = "73fb23c0-224d-4747-ba91-a25e1caa5c63"
    Public Const InterfaceId As String = "f2d0f4b0-e62e-4d33-85cd-4d744fdc96ac"
    Public Const EventsId As String = "bade7377-c3ca-4fa0-a698-4a066d5963f9"
    ''' <summary>
    ''' Shared by every method; it stays Nothing until CurrentConnection runs, and any call made
    ''' before that fails into its Catch and returns -1.
    ''' </summary>
    Dim c_oADOConnection As SqlConnection

    ''' <summary>
    ''' Stores the caller's connection for later calls; the object is held by reference and is not
    ''' opened or closed here.
    ''' </summary>
    Public Function CurrentConnection(ByRef oConn As SqlConnection) As Integer

        c_oADOConnection = oConn

    End Function
    '*************************************************************************************************
    '*************************************************************************************************
    Public Function RemoveColumnFromTable(ByVal sTableName As String, ByVal sColumnName As String, ByVal iSize As Int16, ByRef bRtnUpdated As Boolean, ByRef sRtnErrMsg As String) As Integer
        ' Drops a column only when the schema lookup finds it, so asking to drop a missing column
        ' still returns 0, with bRtnUpdated left False.
        Try


            ' Cleared first so a failed lookup or ALTER reports no change; sRtnErrMsg is written
            ' only on failure.
            bRtnUpdated = False

            'Check first to see if the column already exists
            Dim adapter As SqlDataAdapter = New SqlDataAdapter()

            Dim sqlSel As SqlCommand = New SqlCommand()
            Dim sqlUpd As SqlCommand = New SqlCommand()
            Dim dSet As DataSet

            Dim sSQL As String = ""
            ' One row comes back for each matching column, so an empty result means the column is
            ' absent.
            sSQL = "select * from INFORMATION_SCHEMA.Columns where TABLE_NAME = @TableName and COLUMN_NAME = @ColumnName"
            sqlSel.CommandText = sSQL

            With sqlSel.Parameters
                .Clear()
                .Add("@TableName", SqlDbType.Char).Value = sTableName
                .Add("@ColumnName", SqlDbType.Char).Value = sColumnName
            End With
            sqlSel.Connection = c_oADOConnection

            ' Opens the shared connection only when needed and leaves it open afterwards for the
            ' next call.
            If sqlSel.Connection.State <> ConnectionState.Open Then
                sqlSel.Connection.Open()
            End If
            adapter.SelectCommand = sqlSel
            dSet = New DataSet("Records")
            adapter.Fill(dSet)


            Dim bTableAvail As Boolean = False
            ' Fill yields a table even when nothing matches, so existence is decided by the row
            ' count.
            If dSet.Tables.Count > 0 Then
                If dSet.Tables(0).Rows.Count > 0 Then
                    bTableAvail = True
                End If
            End If

            If bTableAvail = True Then

                sqlUpd.Connection = c_oADOConnection


                If sqlUpd.Connection.State <> ConnectionState.Open Then
                    sqlUpd.Connection.Open()
                End If

                ' Names are placed inside brackets with each ] doubled, so a table named a]b
                ' becomes [a]]b] and stays one identifier.
                sSQL = "alter table [" & sTableName.Replace("]", "]]") & "] drop column [" & sColumnName.Replace("]", "]]") & "]"

                sqlUpd.CommandText = sSQL

                With sqlUpd.Parameters
                    .Clear()
                    .Add("@TableName", SqlDbType.Char).Value = sTableName
                    .Add("@ColumnName", SqlDbType.Char).Value = sColumnName
                End With

                ' Any SQL error here goes to the Catch, and bRtnUpdated then stays False.
                sqlUpd.ExecuteNonQuery()
                bRtnUpdated = True
            End If
            Return 0
        Catch ex As Exception
            ' The exception text is prefixed with the class and method name so callers can tell
            ' which operation failed.
            sRtnErrMsg = "cTableMaint:RemoveColumnFromTable:" & ex.Message
            Return -1
        End Try

    End Function
    '*************************************************************************************************
    '*************************************************************************************************
    Public Function CheckIfColumnExists(ByVal sTableName As String, ByVal sColumnName As String, ByRef bColumnExists As Boolean, ByRef sRtnErrMsg As String) As Integer
        ' Sets bColumnExists from the same schema lookup the other methods use, without changing
        ' anything; the return value only signals whether the lookup itself succeeded.
        Try
            bColumnExists = False

            'start out by checking to see if the column already exists, if the column exists exit
            Dim adapter As SqlDataAdapter = New SqlDataAdapter()


            Dim sqlSel As SqlCommand = New SqlCommand()
            Dim sqlUpd As SqlCommand = New SqlCommand()

            Dim dSet As DataSet


            Dim sSQL As String = ""

            sSQL = "select * from INFORMATION_SCHEMA.Columns where TABLE_NAME = @TableName and COLUMN_NAME = @ColumnName"
            sqlSel.CommandText = sSQL
            With sqlSel.Parameters
                .Clear()
                .Add("@TableName", SqlDbType.Char).Value = sTableName
                .Add("@ColumnName", SqlDbType.Char).Value = sColumnName
            End With
            sqlSel.Connection = c_oADOConnection
            If sqlSel.Connection.State <> ConnectionState.Open Then
                sqlSel.Connection.Open()
            End If
            adapter.SelectCommand = sqlSel
            dSet = New DataSet("Records")
            adapter.Fill(dSet)

            ' bColumnExists stays False unless at least one matching row is found.
            If dSet.Tables.Count > 0 Then
                If dSet.Tables(0).Rows.Count > 0 Then
                    bColumnExists = True
                End If
            End If

            Return 0
        Catch ex As Exception
            sRtnErrMsg = "cTableMaint:CheckIfColumnExists:" & ex.Message
            Return -1
        End Try

    End Function

    '*************************************************************************************************
    '*************************************************************************************************
    Public Function AddFieldToTable(ByVal sTableName As String, ByVal sColumnName As String, ByVal sFieldType As Long, ByVal iSize As Int16, ByRef bRtnUpdated As Boolean, ByRef sRtnErrMsg As String) As Integer
        ' Adds a nullable column of the requested type, but only when the lookup finds no column
        ' of that name, so a repeat call returns 0 with bRtnUpdated False.
        Try


            bRtnUpdated = False

            'Check first to see if the column already exists
            Dim adapter As SqlDataAdapter = New SqlDataAdapter()

            Dim sqlSel As SqlCommand = New SqlCommand()
            Dim sqlUpd As SqlCommand = New SqlCommand()
            Dim dSet As DataSet

            Dim sSQL As String = ""
            sSQL = "select * from INFORMATION_SCHEMA.Columns where TABLE_NAME = @TableName and COLUMN_NAME = @ColumnName"
            sqlSel.CommandText = sSQL

            With sqlSel.Parameters
                .Clear()
                .Add("@TableName", SqlDbType.Char).Value = sTableName
                .Add("@ColumnName", SqlDbType.Char).Value = sColumnName
            End With
            sqlSel.Connection = c_oADOConnection

            If sqlSel.Connection.State <> ConnectionState.Open Then
                sqlSel.Connection.Open()
            End If
            adapter.SelectCommand = sqlSel
            dSet = New DataSet("Records")
            adapter.Fill(dSet)

            Dim bTableAvail As Boolean = False
            If dSet.Tables.Count > 0 Then
                If dSet.Tables(0).Rows.Count > 0 Then
                    bTableAvail = True
                End If
            End If

            If Not bTableAvail Then

                Dim sTarget As String = "alter table [" & sTableName.Replace("]", "]]") & "] add [" & sColumnName.Replace("]", "]]") & "]"

                ' sFieldType holds a SqlDbType value. For example, SqlDbType.Char with iSize 10 on
                ' table T and column C builds "alter table [T] add [C] char(10) null". iSize is
                ' used only for Char.
                Select Case sFieldType
                    Case SqlDbType.Char
                        sSQL = sTarget & " char(" & iSize & ") null"
                    Case SqlDbType.DateTime
                        sSQL = sTarget & " DateTime null"
                    Case SqlDbType.Float
                        sSQL = sTarget & " Float null"
                    Case SqlDbType.Int
                        sSQL = sTarget & " Int null"
                    Case SqlDbType.SmallInt
                        sSQL = sTarget & " SmallInt null"
                    ' An unsupported type returns -1 before any ALTER is sent, so the table is
                    ' left unchanged.
                    Case Else
                        sRtnErrMsg = "cTableMaint:AddFieldToTable:This datatype is not supported"
                        Return -1
                End Select

                sqlUpd.Connection = c_oADOConnection


                If sqlUpd.Connection.State <> ConnectionState.Open Then
                    sqlUpd.Connection.Open()
                End If

                sqlUpd.CommandText = sSQL

                With sqlUpd.Parameters
                    .Clear()
                    .Add("@TableName", SqlDbType.Char).Value = sTableName
                    .Add("@ColumnName", SqlDbType.Char).Value = sColumnName
                End With

                sqlUpd.ExecuteNonQuery()
                ' Set only after ExecuteNonQuery returns without throwing.
                bRtnUpdated = True
            End If
            Return 0
        Catch ex As Exception
            sRtnErrMsg = "cTableMaint:AddFieldToTable:" & ex.Message
            Return -1
        End Try

    End Function

End Class
