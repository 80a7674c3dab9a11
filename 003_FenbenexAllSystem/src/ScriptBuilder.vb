' Generates a SQL script for one database table and writes it to a text file, optionally copying
' the finished file into TableScript. A caller sets the option properties, hands over a
' ConnectionInfo through Connection, then calls GenerateScript. GenerateScript writes the pre-text
' and the rows of an optional pre-select. If the table is found, it writes five table sections in
' fixed order: delete data, drop, create, indexes and inserts, each switched on by its own Include
' flag. It then writes the post-select rows and the post-text. Table metadata is read from SQL
' Server catalog views through the connection's SqlProcessor. Helper failures are raised as
' ApplicationException and turned by GenerateScript into a -1 result with a message.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Fenbenex.Common

''' <summary>
''' Holds all options as instance fields, so one instance can be reconfigured and run again; the
''' output path, append flag and connection persist between GenerateScript calls.
''' </summary>
Public Class ScriptBuilder
   Implements IDisposable

#Region "Class Variable"
   ''' <summary>
   ''' Set only through Connection; every metadata and data query dereferences it, so Connection
   ''' must be called before GenerateScript whenever a table name, pre-select or post-select is
   ''' given.
   ''' </summary>
   Private c_oConnection As ConnectionInfo
   ''' <summary>
   ''' Indent unit for generated lines; statements are indented by multiples of it (1x for
   ''' statements, 2x to 4x inside index blocks, 6x for create-table columns).
   ''' </summary>
   Private c_iTabSpaces As Integer = 4
   ''' <summary>
   ''' Padding base: PadRight on this empty string yields N spaces, e.g. PadRight(4 * 2) gives eight
   ''' spaces of indentation.
   ''' </summary>
   Private c_sEmptySpace As String = String.Empty
   ''' <summary>
   ''' Recomputed at the start of each GenerateScript run and gates all five table sections.
   ''' </summary>
   Private c_bTableExists As Boolean = False
   Private c_sTableName As String = String.Empty
   Private c_sTableWhereClause As String = String.Empty
   Private c_bIncludeDeleteByWhere As Boolean = False
   Private c_bIncludeDropTable As Boolean = False
   Private c_bIncludeCreateTable As Boolean = False
   Private c_bIncludeIndexes As Boolean = False
   Private c_bIncludeInserts As Boolean = False
   Private c_bIncludeDeleteTableData As Boolean = False
   Private c_sInsertIfNotExistsSQL As String = String.Empty
   Private c_sScriptOutputPath As String = String.Empty
   Private c_bAppendScript As Boolean = False
   ''' <summary>
   ''' Name of a selected column; when its value changes between rows a "--value" comment line is
   ''' written before the next insert.
   ''' </summary>
   Private c_sCommentBreakByColumnValue As String = String.Empty
   Private c_sCommentBreakBySQLValue As String = String.Empty
   Private c_sTableOrderByClause As String = String.Empty
   ''' <summary>
   ''' Filled from the output file only when WriteScriptToProperty is set; otherwise keeps whatever
   ''' was last assigned.
   ''' </summary>
   Private c_sTableScript As String = String.Empty
   Private c_bAddSpaceBetweenInsert As Boolean = False
   Private c_bWriteScriptToProperty As Boolean = False
   Private c_sScriptPreText As String = String.Empty
   Private c_sScriptPostText As String = String.Empty
   Private c_sPreScriptSPExecuteSelectStatement As String = String.Empty
   Private c_sPostScriptSPExecuteSelectStatement As String = String.Empty
   ''' <summary>
   ''' No initializer, so it starts False like the other flags.
   ''' </summary>
   Private c_bAddSpaceBetweenStatements As Boolean
   ''' <summary>
   ''' Switches the delete, drop and insert sections to plain semicolon-terminated statements
   ''' instead of IF OBJECT_ID blocks and sp_executesql wrappers.
   ''' </summary>
   Private c_bHanaCompatible As Boolean = False
#End Region

#Region "Class Properties"
   Public Property TableScript() As String
      Get
         Return c_sTableScript
      End Get
      Set(ByVal value As String)
         c_sTableScript = value
      End Set
   End Property

   ''' <summary>
   ''' The getter trims, so every use of TableName or Me.TableName sees "Orders" for " Orders ";
   ''' code that reads c_sTableName directly sees the raw value.
   ''' </summary>
   Public Property TableName() As String
      Get
         Return c_sTableName.Trim
      End Get
      Set(ByVal value As String)
         c_sTableName = value
      End Set
   End Property

   ''' <summary>
   ''' Appended verbatim after the data select and after the DELETE FROM statement, so the text must
   ''' carry its own WHERE keyword, e.g. "where Active = 1".
   ''' </summary>
   Public Property TableWhereClause() As String
      Get
         Return c_sTableWhereClause
      End Get
      Set(ByVal value As String)
         c_sTableWhereClause = value
      End Set
   End Property

   ''' <summary>
   ''' Only takes effect when IncludeInserts is also set and TableWhereClause is not blank, because
   ''' the delete is written inside the insert section.
   ''' </summary>
   Public Property IncludeDeleteByWhere() As Boolean
      Get
         Return c_bIncludeDeleteByWhere
      End Get
      Set(ByVal value As Boolean)
         c_bIncludeDeleteByWhere = value
      End Set
   End Property

   Public Property IncludeDropTable() As Boolean
      Get
         Return c_bIncludeDropTable
      End Get
      Set(ByVal value As Boolean)
         c_bIncludeDropTable = value
      End Set
   End Property

   Public Property IncludeCreateTable() As Boolean
      Get
         Return c_bIncludeCreateTable
      End Get
      Set(ByVal value As Boolean)
         c_bIncludeCreateTable = value
      End Set
   End Property

   Public Property IncludeIndexes() As Boolean
      Get
         Return c_bIncludeIndexes
      End Get
      Set(ByVal value As Boolean)
         c_bIncludeIndexes = value
      End Set
   End Property

   Public Property IncludeInserts() As Boolean
      Get
         Return c_bIncludeInserts
      End Get
      Set(ByVal value As Boolean)
         c_bIncludeInserts = value
      End Set
   End Property

   Public Property IncludeDeleteTableData() As Boolean
      Get
         Return c_bIncludeDeleteTableData
      End Get
      Set(ByVal value As Boolean)
         c_bIncludeDeleteTableData = value
      End Set
   End Property

   Public Property InsertIfNotExistsSQL() As String
      Get
         Return c_sInsertIfNotExistsSQL
      End Get
      Set(ByVal value As String)
         c_sInsertIfNotExistsSQL = value
      End Set
   End Property

   ''' <summary>
   ''' When left empty, GenerateScript assigns a temp file path here, so later runs reuse that same
   ''' file.
   ''' </summary>
   Public Property ScriptOutputPath() As String
      Get
         Return c_sScriptOutputPath
      End Get
      Set(ByVal value As String)
         c_sScriptOutputPath = value
      End Set
   End Property

   ''' <summary>
   ''' Only honoured when the output file already exists; a missing file is always created fresh.
   ''' </summary>
   Public Property AppendScript() As Boolean
      Get
         Return c_bAppendScript
      End Get
      Set(ByVal value As Boolean)
         c_bAppendScript = value
      End Set
   End Property

   Public Property CommentBreakByColumnValue() As String
      Get
         Return c_sCommentBreakByColumnValue
      End Get
      Set(ByVal value As String)
         c_sCommentBreakByColumnValue = value
      End Set
   End Property

   Public Property CommentBreakBySQLValue() As String
      Get
         Return c_sCommentBreakBySQLValue
      End Get
      Set(ByVal value As String)
         c_sCommentBreakBySQLValue = value
      End Set
   End Property

   Public Property AddSpaceBetweenInsert() As Boolean
      Get
         Return c_bAddSpaceBetweenInsert
      End Get
      Set(ByVal value As Boolean)
         c_bAddSpaceBetweenInsert = value
      End Set
   End Property


   Public Property AddSpaceBetweenStatements() As Boolean
      Get
         Return c_bAddSpaceBetweenStatements
      End Get
      Set(ByVal value As Boolean)
         c_bAddSpaceBetweenStatements = value
      End Set
   End Property

   Public Property WriteScriptToProperty() As Boolean
      Get
         Return c_bWriteScriptToProperty
      End Get
      Set(ByVal value As Boolean)
         c_bWriteScriptToProperty = value
      End Set
   End Property

   ''' <summary>
   ''' Reports False when no connection has been assigned; otherwise asks the connection, passing an
   ''' empty string as its argument, and the answer is forwarded to every query call.
   ''' </summary>
   Public ReadOnly Property IsSQLTransactionInUse() As Boolean
      Get
         If c_oConnection Is Nothing = False Then
            Return c_oConnection.SqlTransactionInUse(String.Empty)
         End If
         Return False
      End Get
   End Property

   ''' <summary>
   ''' Appended after the where clause, so it must include its own ORDER BY keyword; it also fixes
   ''' the row order that comment breaks depend on.
   ''' </summary>
   Public Property TableOrderByClause() As String
      Get
         Return c_sTableOrderByClause
      End Get
      Set(ByVal value As String)
         c_sTableOrderByClause = value
      End Set
   End Property

   Public Property ScriptPreText() As String
      Get
         Return c_sScriptPreText
      End Get
      Set(ByVal value As String)
         c_sScriptPreText = value
      End Set
   End Property

   Public Property ScripPostText() As String
      Get
         Return c_sScriptPostText
      End Get
      Set(ByVal value As String)
         c_sScriptPostText = value
      End Set
   End Property

   ''' <summary>
   ''' Executed as-is before the table sections; only the first column of each returned row is
   ''' written, one row per line.
   ''' </summary>
   Public Property PreScriptSPExecuteSelectStatement() As String
      Get
         Return c_sPreScriptSPExecuteSelectStatement
      End Get
      Set(ByVal value As String)
         c_sPreScriptSPExecuteSelectStatement = value
      End Set
   End Property

   Public Property PostScriptSPExecuteSelectStatement() As String
      Get
         Return c_sPostScriptSPExecuteSelectStatement
      End Get
      Set(ByVal value As String)
         c_sPostScriptSPExecuteSelectStatement = value
      End Set
   End Property

   Public Property HanaCompatible() As Boolean
      Get
         Return c_bHanaCompatible
      End Get
      Set(ByVal value As Boolean)
         c_bHanaCompatible = value
      End Set
   End Property

#End Region


#Region "Object Constructors"
   Public Sub New()

   End Sub
#End Region

   ''' <summary>
   ''' Only stores the reference and always returns 0; no connection is opened or checked here.
   ''' </summary>
   Public Function Connection(ByRef oConnectionInfo As ConnectionInfo) As Integer
      Dim iRtnValue As Integer = 0

      c_oConnection = oConnectionInfo

      Return iRtnValue
   End Function

   ''' <summary>
   ''' Returns 0 on success or -1 with sRtnErrMsg set; helper exceptions are caught here, so callers
   ''' get a status code rather than an exception.
   ''' </summary>
   Public Function GenerateScript(ByRef sRtnErrMsg As String) As Integer
      Dim oStreamWriter As StreamWriter
      Dim iRtnValue As Integer = 0

      Try
         'if no output path is given build one
         If String.IsNullOrEmpty(c_sScriptOutputPath) Then
            ' GetTempFileName also creates an empty file, so the existence check below finds it
            ' and AppendScript decides between append and truncate.
            c_sScriptOutputPath = Path.GetTempFileName()
         End If
         'Open file for writing text to
         If File.Exists(c_sScriptOutputPath) = False OrElse c_bAppendScript = False Then
            oStreamWriter = File.CreateText(c_sScriptOutputPath)
         Else
            oStreamWriter = File.AppendText(c_sScriptOutputPath)
         End If

         'Use the using statment to ensure the stream writer is disposed
         Using oStreamWriter
            'Write any custom text before the script.
            BuildCustomScript(c_sScriptPreText, oStreamWriter)

            'Execut select statment prior to the script
            BuildScriptFromSelect(c_sPreScriptSPExecuteSelectStatement, oStreamWriter)

            'Determine if the table exists, only if a table name was given
            If String.IsNullOrWhiteSpace(c_sTableName) Then
               ' With no table name only the custom text and the pre and post selects are written,
               ' which lets the class emit arbitrary scripts.
               c_bTableExists = False
            Else
               c_bTableExists = TableExists()

               'if the table is not found exit with an error
               If TableExists() = False Then
                  sRtnErrMsg = "GenerateScript: Table not found: " + Me.TableName
                  ' Returning inside the Using block still disposes the writer, so the file keeps
                  ' any pre-text already written; TableScript is not refreshed on this path.
                  Return -1
               End If
            End If

            'Build the Script
            If c_bTableExists = True Then
               'Build Script for Delete table scripts
               BuildDeleteTableData(oStreamWriter)

               'Build Script for DropTable options
               BuildDropTableScript(oStreamWriter)

               'Build Script for Create Table options
               BuildCreateTableScript(oStreamWriter)

               'Build Script for Table Indexes
               BuildIndexScript(oStreamWriter)

               'Build Script for table insert script
               BuildInsertScript(oStreamWriter)
            End If

            'Execut select statment after the script
            BuildScriptFromSelect(c_sPostScriptSPExecuteSelectStatement, oStreamWriter)

            'Write any custom text after the script.
            BuildCustomScript(c_sScriptPostText, oStreamWriter)

            'Close file
            oStreamWriter.Flush()
            ' Closing before End Using is harmless; Dispose on an already closed writer does
            ' nothing further.
            oStreamWriter.Close()
         End Using

         'Write the file to the property
         If c_bWriteScriptToProperty = True Then
            ' Must run after the writer is closed, because it reopens the file for reading; with
            ' AppendScript the property receives earlier runs' text as well.
            OutputScriptToString()
         End If


      Catch ex As Exception
         sRtnErrMsg = "GenerateScript: " & ex.Message
         iRtnValue = -1
      End Try

      GenerateScript = iRtnValue

   End Function

   ''' <summary>
   ''' Counts a match against any object in sys.objects with that name, regardless of object type or
   ''' schema.
   ''' </summary>
   Private Function TableExists() As Boolean
      Dim sSQLCmd As String = String.Empty
      Dim sRtnErrMsg As String = String.Empty
      Dim iRtnValue As Integer = 0
      Dim oResults As Object = Nothing
      Dim bTableExists As Boolean = False

      'Setup sql
      Using oSqlCmd As New SqlCommand
         sSQLCmd = TableExistsSQL()

         oSqlCmd.CommandText = sSQLCmd
         oSqlCmd.Parameters.Add("@name", SqlDbType.VarChar).Value = Me.TableName

         'Run SQL
         iRtnValue = c_oConnection.SqlProcessor.ReturnSingleValue(oSqlCmd, Me.IsSQLTransactionInUse, oResults, sRtnErrMsg)
         If iRtnValue <> 0 Then
            Throw New ApplicationException(sRtnErrMsg)
         End If

         'Get Results
         bTableExists = If(oResults Is Nothing OrElse
                           IsDBNull(oResults) OrElse
                           CInt(oResults) = 0, False, True)
      End Using

      TableExists = bTableExists

   End Function

   ''' <summary>
   ''' Blank or whitespace-only text writes nothing, not even the spacer line.
   ''' </summary>
   Private Sub BuildCustomScript(ByVal sCustomText As String, ByRef oStreamWriter As StreamWriter)
      If String.IsNullOrWhiteSpace(sCustomText) = False Then
         oStreamWriter.WriteLine(sCustomText)

         If c_bAddSpaceBetweenStatements = True Then
            oStreamWriter.WriteLine()
         End If
      End If
   End Sub

   ''' <summary>
   ''' No parameters are bound, so the statement must be complete; a row whose first column is
   ''' DBNull writes an empty line.
   ''' </summary>
   Private Sub BuildScriptFromSelect(ByVal sCustomSelect As String, ByRef oStreamWriter As StreamWriter)
      Dim sSQLCmd As String = String.Empty
      Dim sRtnErrMsg As String = String.Empty
      Dim iRtnValue As Integer = 0
      Dim oResults As DataTable
      Dim bIsOutputOnly As Boolean = False

      If String.IsNullOrWhiteSpace(sCustomSelect) = False Then
         sSQLCmd = String.Empty
         oResults = New DataTable

         'Setup sql
         bIsOutputOnly = False
         Using oSqlCmd As New SqlCommand
            oSqlCmd.CommandText = sCustomSelect

            'Run SQL
            iRtnValue = c_oConnection.SqlProcessor.ReturnValues(oSqlCmd, Me.IsSQLTransactionInUse, oResults, bIsOutputOnly, sRtnErrMsg)
            If iRtnValue <> 0 Then
               Throw New ApplicationException(sRtnErrMsg)
            End If

            'Process Results
            For Each oRow As DataRow In oResults.Rows
               oStreamWriter.WriteLine(oRow(0).ToString())
               If c_bAddSpaceBetweenStatements = True Then
                  oStreamWriter.WriteLine()
               End If
            Next
         End Using
      End If
   End Sub

   ''' <summary>
   ''' The SQL Server form checks OBJECT_ID first, so the generated delete is skipped at run time
   ''' when the table is absent on the target.
   ''' </summary>
   Private Sub BuildDeleteTableData(ByRef oStreamWriter As StreamWriter)
      If Me.IncludeDeleteTableData = True Then
         If c_bHanaCompatible = True Then
            oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "delete from " & TableName & ";")
         Else
            oStreamWriter.WriteLine("IF OBJECT_ID('[dbo].[" & TableName & "]') IS NOT NULL")
            oStreamWriter.WriteLine("BEGIN")
            ' Wrapping in sp_executesql defers name resolution to run time, so the batch compiles
            ' even where the table does not exist.
            oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "EXEC SP_EXECUTESQL N'" &
                                    "delete from [dbo].[" & TableName & "]'")
            oStreamWriter.WriteLine("END")
         End If

         If c_bAddSpaceBetweenStatements = True Then
            oStreamWriter.WriteLine()
         End If
      End If
   End Sub

   ''' <summary>
   ''' Written before the create section, so a script with both flags set drops and then recreates
   ''' the table.
   ''' </summary>
   Private Sub BuildDropTableScript(ByRef oStreamWriter As StreamWriter)
      If Me.IncludeDropTable = True Then
         If c_bHanaCompatible = True Then
            oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "drop table " & TableName & ";")
         Else
            oStreamWriter.WriteLine("IF OBJECT_ID('[dbo].[" & TableName & "]') IS NOT NULL")
            oStreamWriter.WriteLine("BEGIN")
            oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "EXEC SP_EXECUTESQL N'" &
                                    "drop table [dbo].[" & TableName & "]'")
            oStreamWriter.WriteLine("END")
         End If

         If c_bAddSpaceBetweenStatements = True Then
            oStreamWriter.WriteLine()
         End If
      End If
   End Sub

   ''' <summary>
   ''' Always emits the SQL Server sp_executesql form, even when HanaCompatible is set.
   ''' </summary>
   Private Sub BuildCreateTableScript(ByRef oStreamWriter As StreamWriter)
      Dim sSQLCmd As String = String.Empty
      Dim sRtnErrMsg As String = String.Empty
      Dim iRtnValue As Integer = 0
      Dim oColumnList As DataTable
      Dim bIsOutputOnly As Boolean = False
      Dim iColumnCtr As Integer = 0

      If Me.IncludeCreateTable = True Then
         oColumnList = New DataTable
         bIsOutputOnly = False

         'Get column List
         Using oSqlCmd As New SqlCommand
            ' Columns come back in column_id order, so the generated CREATE TABLE keeps the source
            ' column order.
            sSQLCmd = GetColumnInfoSQL()
            oSqlCmd.CommandText = sSQLCmd
            oSqlCmd.Parameters.Add("@tablename", SqlDbType.VarChar).Value = Me.TableName
            iRtnValue = c_oConnection.SqlProcessor.ReturnValues(oSqlCmd, Me.IsSQLTransactionInUse, oColumnList, bIsOutputOnly, sRtnErrMsg)
            If iRtnValue <> 0 Then
               Throw New ApplicationException(sRtnErrMsg)
            End If
         End Using

         ' Opens an N'...' literal that stays open across all column lines and is closed after the
         ' last column.
         oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "EXEC SP_EXECUTESQL N'CREATE TABLE [dbo].[" & TableName & "] (")

         'Loop thru columns to get the column creates script
         For Each oRow As DataRow In oColumnList.Rows
            iColumnCtr += 1
            ' Each column line is indented six tab units, e.g. "[Name] [nvarchar] (50) NULL".
            oStreamWriter.Write(c_sEmptySpace.PadRight(c_iTabSpaces * 6) & "[" & oRow("column_name") & "] [" & oRow("type_name") & "] ")

            'attributes
            If oRow("is_rowguidcol") = True Then
               oStreamWriter.Write("ROWGUIDCOL ")
            ElseIf oRow("is_identity") = True Then
               oStreamWriter.Write("IDENTITY(1,1) ")
            Else
               ' Types not listed, such as int or datetime, get no size suffix.
               Select Case oRow("type_name").ToString
                  Case "varchar", "char"
                     ' A max_length of -1 marks a max-length column, written as (max); otherwise
                     ' the byte length is used directly, e.g. 50 gives (50).
                     oStreamWriter.Write("(" + If(CInt(oRow("max_length")) = -1, "max", oRow("max_length").ToString()) + ") ")
                  Case "nvarchar", "nchar"
                     ' For Unicode types max_length is in bytes at two per character, so 100 is
                     ' written as (50).
                     oStreamWriter.Write("(" + If(CInt(oRow("max_length")) = -1, "max", (CInt(oRow("max_length")) \ 2).ToString()) + ") ")
                  Case "decimal", "numeric"
                     ' Example: precision 18 and scale 2 give (18,2).
                     oStreamWriter.Write("(" + oRow("precision").ToString() + "," + oRow("scale").ToString() + ") ")
               End Select
            End If

            'null/not null
            If oRow("is_nullable") = True Then
               oStreamWriter.Write("NULL")
            Else
               oStreamWriter.Write("NOT NULL")
            End If

            ' Comma and newline after every column except the last; with three rows, only columns
            ' 1 and 2 get a trailing comma.
            If iColumnCtr < oColumnList.Rows.Count Then
               oStreamWriter.Write("," & Environment.NewLine)
            End If
         Next

         ' Closes the column list and the sp_executesql literal opened above.
         oStreamWriter.WriteLine(")'")

         If c_bAddSpaceBetweenStatements = True Then
            oStreamWriter.WriteLine()
         End If
      End If
   End Sub

   ''' <summary>
   ''' For each index on the table, reads its columns and writes an IF NOT EXISTS guarded CREATE
   ''' INDEX through sp_executesql.
   ''' </summary>
   Private Sub BuildIndexScript(ByRef oStreamWriter As StreamWriter)
      Dim sSQLCmd As String = String.Empty
      Dim sRtnErrMsg As String = String.Empty
      Dim iRtnValue As Integer = 0
      Dim oIndexList As DataTable
      Dim oIndexInfo As DataTable
      Dim bIsOutputOnly As Boolean = False
      Dim bFirstColumn As Boolean = False
      Dim sUniqueType As String = String.Empty
      Dim sClusterType As String = String.Empty

      If Me.IncludeIndexes = True Then
         oIndexList = New DataTable
         oIndexInfo = New DataTable
         bIsOutputOnly = False

         '## Get list of Indexes on the table
         Using oSqlCmd As New SqlCommand
            sSQLCmd = GetTableIndexSQL()
            oSqlCmd.CommandText = sSQLCmd
            ' The index list is ordered by index_id, so generated indexes follow the source
            ' table's creation order.
            oSqlCmd.Parameters.Add("@table_name", SqlDbType.VarChar, 255).Value = Me.TableName
            iRtnValue = c_oConnection.SqlProcessor.ReturnValues(oSqlCmd, Me.IsSQLTransactionInUse, oIndexList, bIsOutputOnly, sRtnErrMsg)
            If iRtnValue <> 0 Then
               Throw New ApplicationException(sRtnErrMsg)
            End If
         End Using

         '## Loop through each index script the detail for each index
         If oIndexList Is Nothing = False AndAlso oIndexList.Rows.Count >= 1 Then
            For Each oRow As DataRow In oIndexList.Rows
               Using oSqlCmd As New SqlCommand
                  sSQLCmd = GetIndexColumnInfoSQL()
                  oSqlCmd.CommandText = sSQLCmd
                  oSqlCmd.Parameters.Add("@table_name", SqlDbType.VarChar, 255).Value = Me.TableName
                  ' Each index needs its own column query, filtered by table name and index_id.
                  oSqlCmd.Parameters.Add("@index_id", SqlDbType.Int).Value = CInt(oRow("index_id"))
                  iRtnValue = c_oConnection.SqlProcessor.ReturnValues(oSqlCmd, Me.IsSQLTransactionInUse, oIndexInfo, bIsOutputOnly, sRtnErrMsg)
                  If iRtnValue <> 0 Then
                     Throw New ApplicationException(sRtnErrMsg)
                  End If
               End Using

               'Form the SQL - get a string of all the columns
               If oIndexInfo Is Nothing = False AndAlso oIndexInfo.Rows.Count >= 1 Then
                  ' The existence check uses sysindexes by index name and table object id, so
                  ' rerunning the script does not recreate an existing index.
                  oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces * 2) & "IF NOT EXISTS (select null from sysindexes where name = '" & oRow("index_name") & "' and id = object_id ('[dbo].[" & Me.TableName & "]'))")
                  oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces * 3) & "Begin")

                  oStreamWriter.Write(c_sEmptySpace.PadRight(c_iTabSpaces * 4) & "EXEC sp_executesql N'CREATE ")

                  'Indicate if unique
                  If CBool(oRow("is_unique")) Then
                     oStreamWriter.Write("UNIQUE ")
                  End If

                  'Indicate if clustered/non-clustered
                  If oRow("type_desc").ToString.Trim.ToUpper = "CLUSTERED" Then
                     oStreamWriter.Write("CLUSTERED ")
                  ElseIf oRow("type_desc").ToString.Trim.ToUpper = "NONCLUSTERED" Then
                     oStreamWriter.Write("NONCLUSTERED ")
                  End If

                  'Write out the index and table name
                  oStreamWriter.Write("INDEX " & oRow("index_name") & " on " & Me.TableName & "(")

                  bFirstColumn = True
                  For Each oColumnRow As DataRow In oIndexInfo.Rows
                     ' Included columns belong in the INCLUDE list below, not in the key list.
                     If CBool(oColumnRow("is_included_column")) Then Continue For

                     If bFirstColumn = False Then
                        oStreamWriter.Write(",")
                     End If

                     'Column Name
                     oStreamWriter.Write(oColumnRow("column_name"))
                     ' Columns are written in index_column_id order; descending keys get DESC,
                     ' e.g. key A ascending and B descending gives (A,B DESC).
                     If CBool(oColumnRow("is_descending_key")) Then oStreamWriter.Write(" DESC")

                     bFirstColumn = False
                  Next

                  ' Closes the column list, adds any included columns, and closes the sp_executesql literal.
                  oStreamWriter.Write(")")
                  ' Second pass over the same rows: the first included column opens " INCLUDE ("
                  ' and later ones add a comma, e.g. C and D give INCLUDE (C,D).
                  bFirstColumn = True
                  For Each oColumnRow As DataRow In oIndexInfo.Rows
                     If CBool(oColumnRow("is_included_column")) Then
                        oStreamWriter.Write(If(bFirstColumn, " INCLUDE (", ",") & oColumnRow("column_name").ToString())
                        bFirstColumn = False
                     End If
                  Next
                  ' The INCLUDE parenthesis is only closed if at least one included column was
                  ' written.
                  If bFirstColumn = False Then oStreamWriter.Write(")")
                  ' Closes the sp_executesql literal opened by "N'CREATE ".
                  oStreamWriter.Write("'" + Environment.NewLine)

                  'Close begin
                  oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces * 3) & "End")
               End If
            Next

            ' One blank line after the whole index block, not after each index.
            If c_bAddSpaceBetweenStatements = True Then
               oStreamWriter.WriteLine()
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Writes one INSERT per selected row, with optional comment breaks and IF NOT EXISTS guards, in
   ''' plain form for HANA or inside sp_executesql for SQL Server.
   ''' </summary>
   Private Sub BuildInsertScript(ByRef oStreamWriter As StreamWriter)
      Dim sSQLCmd As String = String.Empty
      Dim sRtnErrMsg As String = String.Empty
      Dim iRtnValue As Integer = 0
      Dim oColumnList As DataTable
      Dim oData As DataTable
      Dim bIsOutputOnly As Boolean = False
      Dim bFirstColumn As Boolean = False
      Dim bHasData As Boolean = False
      Dim sColumnList As StringBuilder
      Dim sTableData As String = String.Empty
      Dim sCommentBreakBy As String = String.Empty
      Dim oCommentBreakByValue As String = String.Empty
      Dim lstParameters As New List(Of String)
      Dim dtColumnValue As Type
      Dim m_ColumnIdx As Integer = 0
      Dim m_RowIdx As Integer = 0

      'Build insert scripts
      If Me.IncludeInserts = True Then
         oColumnList = New DataTable
         oData = New DataTable
         bIsOutputOnly = False
         bHasData = False
         sColumnList = New StringBuilder
         sCommentBreakBy = String.Empty

         'Delete if script
         If c_bIncludeDeleteByWhere = True AndAlso
            String.IsNullOrWhiteSpace(c_sTableWhereClause) = False Then

            ' Written in plain form in both modes, ahead of all inserts, so rows matching the same
            ' where clause are removed before they are reinserted.
            oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "DELETE FROM " & TableName & " " & c_sTableWhereClause)

            If c_bAddSpaceBetweenStatements = True Then
               oStreamWriter.WriteLine()
            End If
         End If

         'Get Table Column List
         Using oSqlCmd As New SqlCommand
            sSQLCmd = GetTableColumnListSQL()
            oSqlCmd.CommandText = sSQLCmd
            ' The column list excludes identity columns and one catalog type id, so those values
            ' are never selected or inserted.
            oSqlCmd.Parameters.Add("@name", SqlDbType.Char, 255).Value = Me.TableName
            iRtnValue = c_oConnection.SqlProcessor.ReturnValues(oSqlCmd, Me.IsSQLTransactionInUse, oColumnList, bIsOutputOnly, sRtnErrMsg)
            If iRtnValue <> 0 Then
               Throw New ApplicationException(sRtnErrMsg)
            End If
         End Using

         '## Loop thru column data and create a column list sql
         bFirstColumn = True
         ' Builds "Id,Name,Email" style text that becomes the select list; the INSERT column names
         ' later come from the returned DataTable in the same order.
         For Each oRow As DataRow In oColumnList.Rows
            If bFirstColumn = False Then
               sColumnList.Append(",")
            End If

            sColumnList.Append(oRow("name").ToString())

            bFirstColumn = False
         Next

         '## Get Table Data
         sTableData = sColumnList.ToString
         bIsOutputOnly = False
         Using oSqlCmd As New SqlCommand
            sSQLCmd = GetTableDataSQL(sTableData)

            oSqlCmd.CommandText = sSQLCmd
            iRtnValue = c_oConnection.SqlProcessor.ReturnValues(oSqlCmd, Me.IsSQLTransactionInUse, oData, bIsOutputOnly, sRtnErrMsg)
            If iRtnValue <> 0 Then
               Throw New ApplicationException(sRtnErrMsg)
            End If
         End Using

         ' Parameter names are parsed once; the comment-break query itself runs once per row.
         If String.IsNullOrEmpty(c_sCommentBreakBySQLValue) = False Then lstParameters = GetSQLParameters(c_sCommentBreakBySQLValue)

         '## Loop thru data and create inserts
         For Each oRow As DataRow In oData.Rows
            ' Each row's values are bound as parameters, the scalar result is compared with the
            ' previous one, and a comment is written only when it changes.
            If String.IsNullOrEmpty(c_sCommentBreakBySQLValue) = False Then
               sSQLCmd = String.Empty
               Using oSqlCmd As New SqlCommand
                  oSqlCmd.CommandText = c_sCommentBreakBySQLValue

                  'Add parameters
                  For Each sParameter As String In lstParameters
                     ' Strips the leading @, so @CustomerId must correspond to a selected column
                     ' named CustomerId.
                     Dim sColumnName As String = sParameter.Remove(0, 1)
                     ' Each parameter's SqlDbType is looked up from the catalog by column name,
                     ' and this happens again for every row.
                     Dim sType As SqlDbType = GetSQLColumnType(sParameter)

                     oSqlCmd.Parameters.Add(sParameter, sType)
                     If sType = SqlDbType.UniqueIdentifier Then
                        ' Guid columns are rebuilt from their text form so the parameter receives
                        ' a Guid value.
                        oSqlCmd.Parameters.Item(sParameter).Value = New Guid(oRow(sColumnName).ToString)
                     Else
                        oSqlCmd.Parameters.Item(sParameter).Value = oRow(sColumnName)
                     End If
                  Next

                  'Run SQL
                  Dim sScalarRtnValue As Object = Nothing
                  Dim sValue As String = String.Empty
                  iRtnValue = c_oConnection.SqlProcessor.ReturnSingleValue(oSqlCmd, Me.IsSQLTransactionInUse, sScalarRtnValue, sRtnErrMsg)
                  If iRtnValue <> 0 Then
                     Throw New ApplicationException(sRtnErrMsg)
                  End If

                  'Extact value and print out the comment break
                  sValue = If(sScalarRtnValue Is Nothing OrElse IsDBNull(sScalarRtnValue), String.Empty, sScalarRtnValue.ToString)
                  ' Starts as an empty string, so a first row whose break value is empty writes no
                  ' header; values A, A, B give headers before the first and third rows only.
                  If String.Compare(oCommentBreakByValue, sValue) <> 0 Then
                     oStreamWriter.WriteLine("")
                     oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "--" & sValue)
                     oCommentBreakByValue = sValue
                  End If
               End Using
            ElseIf String.IsNullOrEmpty(c_sCommentBreakByColumnValue) = False AndAlso
               String.Compare(oCommentBreakByValue, oRow(c_sCommentBreakByColumnValue)) <> 0 Then
               oStreamWriter.WriteLine("")
               oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "--" & oRow(c_sCommentBreakByColumnValue).ToString)
               oCommentBreakByValue = oRow(c_sCommentBreakByColumnValue).ToString
            End If


            'Write out Insert If Not Exists
            If String.IsNullOrWhiteSpace(c_sInsertIfNotExistsSQL) = False Then
               ' Every @token in the predicate is replaced with a literal built from this row,
               ' because the generated script is not run with parameters.
               Dim sInsertNotExistsCmd As String = c_sEmptySpace.PadRight(c_iTabSpaces) & "IF NOT EXISTS ( " & c_sInsertIfNotExistsSQL & " )"
               Dim lstInsertNotExistsParameters As New List(Of String)

               lstInsertNotExistsParameters = GetSQLParameters(c_sInsertIfNotExistsSQL)

               'build columnvalue that will replace the parameter
               For Each sParameter As String In lstInsertNotExistsParameters
                  Dim sColumnName As String = sParameter.Remove(0, 1)
                  Dim sReplacementValue As String = ""

                  ' Literal formats follow the column's DataType: Guid and String are quoted,
                  ' DateTime uses an invariant ISO-style pattern, Boolean becomes 1 or 0, anything
                  ' else uses invariant text.
                  Dim dtColumn As DataColumn = oData.Columns.Item(sColumnName)
                  dtColumnValue = oData.Columns(sColumnName).DataType
                  If dtColumnValue Is GetType(Guid) Then
                     sReplacementValue = "'" & oRow(sColumnName).ToString & "'"
                  ElseIf dtColumnValue Is GetType(String) Then
                     sReplacementValue = oRow(sColumnName).ToString.TrimEnd
                     ' Strings are right-trimmed and single quotes doubled, so O'Brien becomes
                     ' 'O''Brien'.
                     sReplacementValue = sReplacementValue.Replace("'", "''")
                     sReplacementValue = "'" & sReplacementValue & "'"
                  ElseIf dtColumnValue Is GetType(DateTime) Then
                     sReplacementValue = "'" & String.Format(CultureInfo.InvariantCulture, If(c_bHanaCompatible, "{0:yyyy-MM-dd HH:mm:ss.fff}", "{0:yyyy-MM-dd'T'HH:mm:ss.fff}"), oRow(sColumnName)) & "'"
                  ElseIf dtColumnValue Is GetType(Boolean) Then
                     sReplacementValue = If(CBool(oRow(sColumnName)), "1", "0")
                  Else
                     sReplacementValue = Convert.ToString(oRow(sColumnName), CultureInfo.InvariantCulture)
                  End If

                  ' The (?!\w) lookahead stops @Id from replacing the start of @IdType; the lambda
                  ' returns the value literally, so a $ in the data is not read as a substitution
                  ' token.
                  sInsertNotExistsCmd = Regex.Replace(sInsertNotExistsCmd, Regex.Escape(sParameter) & "(?!\w)", Function(m As Match) sReplacementValue)
               Next

               oStreamWriter.WriteLine(sInsertNotExistsCmd)
               ' The SQL Server form needs BEGIN...END around the sp_executesql insert; the HANA
               ' form writes the guard line with no block.
               If c_bHanaCompatible = False Then
                  oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "BEGIN")
               End If
            End If

            'Start the insert for HANA or SQL
            If c_bHanaCompatible = True Then
               oStreamWriter.Write(c_sEmptySpace.PadRight(c_iTabSpaces) & "INSERT INTO " & TableName & "(")
            Else
               ' The whole INSERT sits inside an N'...' literal, so every quote inside the values
               ' must be doubled once more.
               oStreamWriter.Write(c_sEmptySpace.PadRight(c_iTabSpaces) & "EXEC sp_executesql N'INSERT INTO " & TableName & "(")
            End If

            'start of column list
            bFirstColumn = True
            ' Column names come from the DataTable, which follows the select list built from the
            ' catalog query.
            For m_ColumnIdx = 0 To oData.Columns.Count - 1
               If bFirstColumn = False Then
                  oStreamWriter.Write(",")
               End If

               oStreamWriter.Write(oData.Columns(m_ColumnIdx).ColumnName.ToString())

               bFirstColumn = False
            Next

            'close column list
            oStreamWriter.Write(")" & " VALUES (")

            'start of values
            bFirstColumn = True
            For m_ColumnIdx = 0 To oData.Columns.Count - 1

               If bFirstColumn = False Then
                  oStreamWriter.Write(",")
               End If

               'Determine column type, then write based on type
               If IsDBNull(oRow(m_ColumnIdx)) Then
                  oStreamWriter.Write("NULL")
               ElseIf oData.Columns(m_ColumnIdx).DataType Is GetType(Guid) Then
                  If c_bHanaCompatible = True Then
                     oStreamWriter.Write("'" & oRow(m_ColumnIdx).ToString & "'")
                  Else
                     ' Inside the sp_executesql literal the delimiters are written as '' so that
                     ' they become single quotes when the inner statement runs.
                     oStreamWriter.Write("''" & oRow(m_ColumnIdx).ToString & "''")
                  End If
               ElseIf oData.Columns(m_ColumnIdx).DataType Is GetType(String) Then
                  Dim sValue As String = String.Empty
                  sValue = oRow(m_ColumnIdx).ToString.TrimEnd
                  ' Quotes are doubled for HANA and quadrupled for SQL Server: O'Brien is written
                  ' as ''O''''Brien'', which the inner statement reads as 'O''Brien'.
                  sValue = sValue.Replace("'", If(c_bHanaCompatible, "''", "''''"))

                  If c_bHanaCompatible = True Then
                     oStreamWriter.Write("'" & sValue & "'")
                  Else
                     oStreamWriter.Write("''" & sValue & "''")
                  End If
               ElseIf oData.Columns(m_ColumnIdx).DataType Is GetType(DateTime) Then
                  If c_bHanaCompatible = True Then
                     oStreamWriter.Write("'" & DirectCast(oRow(m_ColumnIdx), DateTime).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) & "'")
                  Else
                     ' The invariant culture and the fixed pattern give output such as
                     ' 2024-01-31T13:05:09.250 regardless of the machine's locale.
                     oStreamWriter.Write("''" & DirectCast(oRow(m_ColumnIdx), DateTime).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", CultureInfo.InvariantCulture) & "''")
                  End If
               ElseIf oData.Columns(m_ColumnIdx).DataType Is GetType(Boolean) Then
                  ' Booleans are written as 1 or 0 in both modes.
                  oStreamWriter.Write(If(CBool(oRow(m_ColumnIdx)), "1", "0"))
               ElseIf TypeOf oRow(m_ColumnIdx) Is Byte() Then
                  ' Binary values are written as hex digits with the dashes removed, e.g. bytes 0A
                  ' and FF give 0x0AFF for SQL Server or X'0AFF' for HANA.
                  Dim sHex As String = BitConverter.ToString(DirectCast(oRow(m_ColumnIdx), Byte())).Replace("-", "")
                  oStreamWriter.Write(If(c_bHanaCompatible, "X'" & sHex & "'", "0x" & sHex))
               Else
                  ' The invariant culture keeps a decimal point, e.g. 1234.5, on locales that use
                  ' a comma.
                  oStreamWriter.Write(Convert.ToString(oRow(m_ColumnIdx), CultureInfo.InvariantCulture))
               End If

               bFirstColumn = False
            Next

            'close values
            If c_bHanaCompatible = True Then
               oStreamWriter.Write(");" + Environment.NewLine)
            Else
               ' Closes the values list and the sp_executesql literal; the HANA form ends the
               ' statement with a semicolon instead.
               oStreamWriter.Write(")'" + Environment.NewLine)
            End If

            ' Matches the BEGIN written by the IF NOT EXISTS guard, which only exists in SQL
            ' Server mode.
            If c_bHanaCompatible = False AndAlso
              String.IsNullOrWhiteSpace(c_sInsertIfNotExistsSQL) = False Then

               oStreamWriter.WriteLine(c_sEmptySpace.PadRight(c_iTabSpaces) & "END")
            End If

            ' Either flag adds a blank line after every insert.
            If c_bAddSpaceBetweenInsert = True Or c_bAddSpaceBetweenStatements Then
               oStreamWriter.WriteLine()
            End If
         Next
      End If
   End Sub

   Private Function GetSQLParameters(ByVal sSQL As String) As List(Of String)
      Dim lstParameters As New List(Of String)
      Dim pattern As String = "(?<Parameter>@\w*)"
      Dim reg As Regex = New Regex(pattern)

      For Each match As Match In reg.Matches(sSQL)
         If match.Success Then
            lstParameters.Add(match.Value.ToString)
         End If
      Next

      Return lstParameters
   End Function

   ''' <summary>
   ''' Maps the column's catalog type name to SqlDbType case-insensitively, e.g. "uniqueidentifier"
   ''' to UniqueIdentifier; the argument still carries its leading @.
   ''' </summary>
   Private Function GetSQLColumnType(ByVal sFieldName As String) As SqlDbType
      Dim sSQLCmd As String = String.Empty
      Dim sRtnErrMsg As String = String.Empty
      Dim oResults As Object = Nothing
      Dim iRtnValue As Integer = 0
      Dim dtType As SqlDbType

      Using oSqlCmd As New SqlCommand
         sSQLCmd = GetColumnTypeInfoSQL()

         oSqlCmd.CommandText = sSQLCmd
         oSqlCmd.Parameters.Add("@tablename", SqlDbType.VarChar).Value = Me.TableName
         oSqlCmd.Parameters.Add("@columnname", SqlDbType.VarChar).Value = sFieldName.Remove(0, 1)

         iRtnValue = c_oConnection.SqlProcessor.ReturnSingleValue(oSqlCmd, Me.IsSQLTransactionInUse, oResults, sRtnErrMsg)
         If iRtnValue <> 0 Then
            Throw New ApplicationException(sRtnErrMsg)
         End If

         ' Enum.Parse throws for a type name that has no SqlDbType member, and that exception
         ' reaches GenerateScript's catch.
         If oResults IsNot Nothing AndAlso IsDBNull(oResults) = False Then dtType = [Enum].Parse(GetType(SqlDbType), oResults.ToString, True)
      End Using

      If IsDBNull(oResults) = False AndAlso oResults IsNot Nothing Then
         Return dtType
      End If

      ' A column that is not found in the catalog falls back to VarChar.
      Return SqlDbType.VarChar
   End Function

   ''' <summary>
   ''' Reads the finished file line by line; AppendLine gives each line, including the last, an
   ''' Environment.NewLine ending.
   ''' </summary>
   Private Sub OutputScriptToString()
      Dim sb As New StringBuilder()

      Using sReader As New StreamReader(c_sScriptOutputPath)
         Dim sFileContents As String = String.Empty
         c_sTableScript = String.Empty

         Do
            sFileContents = sReader.ReadLine()
            If sFileContents IsNot Nothing Then sb.AppendLine(sFileContents)
         Loop While sFileContents IsNot Nothing

         sReader.Close()
      End Using

      c_sTableScript = sb.ToString()
   End Sub

   Private Function GetTableRowSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "select * from " & c_sTableName

      Return sSQL
   End Function

   ''' <summary>
   ''' Rows are matched by table name alone and returned in column_id order; the CASE picks
   ''' user_type_id for one system type id and system_type_id otherwise, so the systypes join
   ''' resolves one type name per column.
   ''' </summary>
   Private Function GetColumnInfoSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "SELECT  SYS.COLUMNS.name as column_name " &
             "       ,SYS.SYSTYPES.name as type_name " &
             "       ,SYS.COLUMNS.max_length " &
             "       ,SYS.COLUMNS.[precision] " &
             "       ,SYS.COLUMNS.scale " &
             "       ,SYS.COLUMNS.is_nullable " &
             "       ,SYS.COLUMNS.is_rowguidcol " &
             "       ,SYS.COLUMNS.is_identity " &
             "FROM    SYS.objects  " &
             "        INNER JOIN SYS.columns ON SYS.COLUMNS.object_id = SYS.objects.object_id " &
             "        INNER JOIN SYS.systypes ON SYS.SYSTYPES.xusertype = CASE WHEN SYS.COLUMNS.system_type_id = 240 THEN SYS.COLUMNS.user_type_id ELSE SYS.COLUMNS.system_type_id END " &
             "WHERE   SYS.objects.name = @tablename " &
             "ORDER BY  " &
             "        SYS.columns.column_id "

      Return sSQL
   End Function

   ''' <summary>
   ''' Uses the same type join as the column-info query, narrowed to a single column.
   ''' </summary>
   Private Function GetColumnTypeInfoSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "SELECT  SYS.SYSTYPES.name as type_name " &
             "FROM    SYS.objects  " &
             "        INNER JOIN SYS.columns ON SYS.COLUMNS.object_id = SYS.objects.object_id " &
             "        INNER JOIN SYS.systypes ON SYS.SYSTYPES.xusertype = CASE WHEN SYS.COLUMNS.system_type_id = 240 THEN SYS.COLUMNS.user_type_id ELSE SYS.COLUMNS.system_type_id END " &
             "WHERE   SYS.objects.name = @tablename " &
             "AND     SYS.COLUMNS.name = @columnname "

      Return sSQL
   End Function

   ''' <summary>
   ''' Ordering by column_id makes the insert column order match the table definition.
   ''' </summary>
   Private Function GetTableColumnListSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "select  sys.columns.name " &
             "from    sys.objects  " &
             "        INNER JOIN SYS.columns ON SYS.COLUMNS.object_id = SYS.objects.object_id " &
             "where   sys.objects.name = @name " &
             "and     sys.columns.is_identity = 0 " &
             "and     sys.columns.system_type_id not in (189) " &
             "order by sys.columns.column_id "

      Return sSQL
   End Function

   ''' <summary>
   ''' Example: list "Id,Name", where "where Active = 1" and order "order by Name" give "select
   ''' Id,Name from Customers where Active = 1 order by Name".
   ''' </summary>
   Private Function GetTableDataSQL(ByVal sColumnList As String) As String
      Dim sSQL As String = String.Empty

      sSQL = "select " & sColumnList & " from " & Me.TableName

      If String.IsNullOrWhiteSpace(c_sTableWhereClause) = False Then
         sSQL = sSQL & " " & c_sTableWhereClause
      End If

      If String.IsNullOrWhiteSpace(c_sTableOrderByClause) = False Then
         sSQL = sSQL & " " & c_sTableOrderByClause
      End If

      Return sSQL
   End Function

   ''' <summary>
   ''' Returns one row per sys.indexes entry of the table, in index_id order.
   ''' </summary>
   Private Function GetTableIndexSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "SELECT  sys.objects.name as table_name " &
             "       ,sys.indexes.name as index_name " &
             "       ,sys.indexes.index_id " &
             "       ,sys.indexes.is_unique " &
             "       ,sys.indexes.is_primary_key " &
             "       ,sys.indexes.type_desc " &
             "       ,sys.indexes.is_unique_constraint        " &
             "FROM    SYS.objects  " &
             "        inner join sys.indexes on sys.indexes.object_id = sys.objects.object_id " &
             "WHERE   SYS.objects.name = @TABLE_NAME " &
             "order by index_id "

      Return sSQL
   End Function

   ''' <summary>
   ''' Joins the index to its columns and returns both key and included columns, ordered by
   ''' index_column_id so the key order matches the definition.
   ''' </summary>
   Private Function GetIndexColumnInfoSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "SELECT  sys.objects.name as table_name " &
             "       ,sys.indexes.name as index_name " &
             "       ,sys.columns.name as column_name " &
             "       ,sys.indexes.is_unique " &
             "       ,sys.indexes.is_primary_key " &
             "       ,sys.indexes.type_desc " &
             "       ,sys.indexes.is_unique_constraint " &
             "       ,sys.index_columns.is_descending_key " &
             "       ,sys.index_columns.is_included_column " &
             "FROM    SYS.objects  " &
             "        inner join sys.columns on sys.columns.object_id = sys.objects.object_id " &
             "        inner join sys.indexes on sys.indexes.object_id = sys.objects.object_id " &
             "        inner join sys.index_columns on sys.index_columns.object_id = sys.indexes.object_id and " &
             "                                        sys.index_columns.index_id = sys.indexes.index_id and " &
             "                                        sys.index_columns.column_id = sys.columns.column_id " &
             "WHERE   SYS.objects.name = @table_name " &
             "AND     SYS.indexes.index_id = @index_id " &
             "order by sys.index_columns.index_id,index_column_id "

      Return sSQL
   End Function


   ''' <summary>
   ''' The CASE over EXISTS always yields a single 1 or 0, never an empty result.
   ''' </summary>
   Private Function TableExistsSQL() As String
      Dim sSQL As String = String.Empty
      sSQL = "select case when exists (select 1 from sys.objects where name = @name)      " &
             "            then 1 " &
             "            else 0 " &
             "        end as tableexists "

      Return sSQL
   End Function

#Region "IDisposable Support"
   Private disposedValue As Boolean ' To detect redundant calls

   ' IDisposable
   Protected Overridable Sub Dispose(disposing As Boolean)
      ' The class holds no unmanaged resources and does not dispose the connection it was given,
      ' so disposing only sets the flag.
      If Not Me.disposedValue Then

      End If
      Me.disposedValue = True
   End Sub

   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
      Dispose(True)
      ' Suppresses finalization for this instance.
      GC.SuppressFinalize(Me)
   End Sub
#End Region

End Class
