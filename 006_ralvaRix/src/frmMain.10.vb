' Holds two maintenance routines of the main form that work on company databases.
' ConvertProjectsToVer5 walks a list of company databases and runs the Agility Designer conversion
' and then the Form Studio conversion on each one not yet flagged in wssettings_sql. It reports
' progress through the bwUpdate background worker and writes the flag once both conversions
' succeed. ImportTermsXML loads terms from an XML file into the FENBENEX schema's wsterms table
' over one HANA connection, replacing the existing terms for the file's language and system type.
' Both report errors through a ByRef string and return 0 on success or -1 on failure.
Imports System.ComponentModel
Imports Fenbenex.Common.TranslationHelper
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports Fenbenex.ImageCommon.WsFileServiceHelper
Imports System.Data.SqlClient
Imports Fenbenex.Common
Imports DevExpress.XtraVerticalGrid
Imports ralvaRix.SQLControl

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' A failed conversion does not stop the loop or change the return value; it only leaves that
    ''' company unflagged, so the next run tries it again. rtnErr is set and -1 returned only when
    ''' an exception escapes, for example from a failing query on one company, which also skips the
    ''' remaining companies.
    ''' </summary>
    Private Function ConvertProjectsToVer5(ByVal aCompany() As String, ByRef rtnErr As String) As Integer
        Dim sTemp As String = ""
        Dim bCanConvert As Boolean
        Dim alConvertResults As List(Of ConversionResult)

        Try
            If aCompany Is Nothing Then Return 0

            alConvertResults = New List(Of ConversionResult)
            For i = 0 To UBound(aCompany)
                If Not String.IsNullOrEmpty(aCompany(i)) Then
                    ' A company is converted only while its OBJECTCONVERTEDTO5 setting reads 0.
                    ' After the insert below it reads 1, so later runs skip companies that are
                    ' already done.
                    If CInt(SQLControl.GetOneValuewDBODBC("select ""INTVALUE"" from wssettings_sql where SettingGroup = 'SYSTEM' and SettingName = 'OBJECTCONVERTEDTO5'", aCompany(i))) = 0 Then
                        bCanConvert = True
                        Dim adConvert As ADConversionHANA = New ADConversionHANA(aCompany(i), ADConversionHANA.ERPSystemType.SAPHANA)
                        ' Both converters share one result list, and it is cleared before each so
                        ' it holds only the current conversion's results.
                        alConvertResults.Clear()
                        bwUpdate.ReportProgress(0, "Updating Agility Designer Projects")
                        If adConvert.ConvertAgilityObjectTransactions(alConvertResults, sTemp) <> 0 Then
                            bCanConvert = False
                        End If

                        Dim fsConvert As FSConversionHANA = New FSConversionHANA(aCompany(i), FSConversionHANA.ERPSystemType.SAPHANA)
                        alConvertResults.Clear()
                        bwUpdate.ReportProgress(0, "Updating Agility Form Studio Projects")
                        If fsConvert.ConvertAgilityObjectTransactions(alConvertResults, sTemp) <> 0 Then
                            bCanConvert = False
                        End If
                        ' The flag is written only when both converters returned 0. If either
                        ' fails, the company stays at 0.
                        If bCanConvert Then
                            sTemp = SQLControl.ExecuteSQLwDBODBC("insert into wssettings_sql (""SETTINGGROUP"",""SETTINGNAME"",""VALUETYPE"",""STRINGVALUE"",""INTVALUE"",""DECIMALVALUE"",""DATEVALUE"",""LONGVALUE"",""DBLVALUE"") Values ('SYSTEM','OBJECTCONVERTEDTO5',1,null,1,null,null,null,null) ", aCompany(i), "Fenbenex Product Updater")
                        End If
                    End If
                End If
            Next
            Return 0
        Catch ex As Exception
            rtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 with the message in sRtnErr on any failure, otherwise 0 by reaching the end of
    ''' the function.
    ''' </summary>
    Public Function ImportTermsXML(ByVal sImportFileName As String, ByRef sRtnErr As String) As Integer
        Dim sSql As String = ""
        Dim dtNew As DataTable = New DataTable
        ' These are declared as Object, so members such as HanaDbType and Parameters are bound at
        ' run time.
        Dim oCmd, oParam, oCon As Object
        Dim bFirst As Boolean = False
        Dim oRow As DataRow
        Dim ErpHANAID As Integer

        Try

            oCmd = HANAProvider.GetNewHANACommand(ErpHANAID, sRtnErr)
            oCon = HANAProvider.GetNewHANAConnection(ErpHANAID, sRtnErr)
            oCon.ConnectionString = sHANAADOConnectionString
            oCon.Open()
            oCmd.Connection = oCon
            ' Setting the default schema on this connection lets the unqualified wsterms name
            ' below resolve inside FENBENEX.
            oCmd.CommandText = "Set Schema FENBENEX"
            oCmd.ExecuteNonQuery()

            dtNew.ReadXml(sImportFileName)
            For Each oRow In dtNew.Rows
                ' Skips rows that repeat the header text or carry a non-numeric TermsID. And does
                ' not short-circuit, so both conditions are evaluated for each row.
                If oRow("TermsID").ToString.ToUpper <> "TERMSID" And IsNumeric(oRow("TermsID")) Then
                    ' The delete runs once, keyed on the first valid row's LanguageCode and
                    ' SystemType. Later rows with a different language or system type are inserted
                    ' without clearing their old terms.
                    If Not bFirst Then
                        sSql = "Delete from wsterms where LanguageCode =  ? And SystemType = ?"
                        oCmd.CommandText = sSql
                        oCmd.Parameters.Clear()

                        oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                        oParam.HanaDbType = HANAProvider.GetHANADbType("VarChar", ErpHANAID, sRtnErr)
                        oParam.Value = oRow("LanguageCode").ToString()
                        oCmd.Parameters.Add(oParam)

                        oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                        oParam.HanaDbType = HANAProvider.GetHANADbType("VarChar", ErpHANAID, sRtnErr)
                        oParam.Value = oRow("SystemType").ToString()
                        oCmd.Parameters.Add(oParam)
                        Try
                            oCmd.ExecuteNonQuery()

                        Catch ex As Exception
                            sRtnErr = ex.Message
                            Return -1
                        End Try
                        bFirst = True

                    End If
                    ' Placeholders are positional, so parameters must be added in the same order
                    ' as the column list: TermsID, TermsType, LanguageCode, Description,
                    ' SystemType.
                    sSql = "insert into wsterms (TermsID, TermsType, LanguageCode, Description, SystemType) values (?,?,?,?,?)"
                    oCmd.CommandText = sSql

                    oCmd.Parameters.Clear()

                    oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                    oParam.HanaDbType = HANAProvider.GetHANADbType("Integer", ErpHANAID, sRtnErr)
                    oParam.Value = oRow("TermsID").ToString()
                    oCmd.Parameters.Add(oParam)

                    oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                    oParam.HanaDbType = HANAProvider.GetHANADbType("VarChar", ErpHANAID, sRtnErr)
                    oParam.Value = oRow("TermsType").ToString()
                    oCmd.Parameters.Add(oParam)

                    oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                    oParam.HanaDbType = HANAProvider.GetHANADbType("VarChar", ErpHANAID, sRtnErr)
                    oParam.Value = oRow("LanguageCode").ToString()
                    oCmd.Parameters.Add(oParam)

                    oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                    oParam.HanaDbType = HANAProvider.GetHANADbType("VarChar", ErpHANAID, sRtnErr)
                    ' Literal [CR] markers in the XML become line breaks after trimming. For
                    ' example, "Net 30[CR]Due on receipt" is stored as two lines.
                    oParam.Value = oRow("Description").ToString.Trim.Replace("[CR]", vbNewLine)
                    oCmd.Parameters.Add(oParam)

                    oParam = HANAProvider.GetNewHANAParameter(ErpHANAID, sRtnErr)
                    oParam.HanaDbType = HANAProvider.GetHANADbType("VarChar", ErpHANAID, sRtnErr)
                    oParam.Value = oRow("SystemType").ToString()
                    oCmd.Parameters.Add(oParam)

                    ' A failing insert returns at once. No transaction is opened here, so the
                    ' delete and earlier inserts are not rolled back.
                    Try
                        oCmd.ExecuteNonQuery()

                    Catch ex As Exception
                        sRtnErr = ex.Message
                        Return -1
                    End Try

                End If
            Next

        Catch ex As Exception
            sRtnErr = ex.Message
            Return -1
        Finally
            ' Finally runs on every exit, including the Returns inside the inner Catch blocks, so
            ' the command and connection are disposed whenever they were created.
            If oCmd IsNot Nothing Then
                oCmd.Dispose()
            End If
            If oCon IsNot Nothing Then
                oCon.Dispose()
            End If
        End Try

    End Function

End Class
