' Exports one process form to an XML file. ExportForm copies the form's fields into a single-row
' table and stores the form definition as UTF-8 XML text. GetImageForExport supplies the image by
' reading a hex string from the database, which HexStringToBytes turns into bytes. The image query
' uses the null-handling function that the constructor chooses.
Imports System.IO
Imports System.Text

Public Class FSExportFormHANA
    Private c_sDatabase As String = ""           'DataBaseName
    ''' <summary>
    ''' This is the null-replacement SQL function used in queries. The constructor switches it to
    ''' ifnull for SAP HANA, and every other system type keeps isnull.
    ''' </summary>
    Private p_sISNULL As String = "isnull"
    Private c_eERPSystemType As FSConversionHANA.ERPSystemType
    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As FSConversionHANA.ERPSystemType)
        c_sDatabase = sDatabase
        c_eERPSystemType = eERPSystemType
        If c_eERPSystemType = FSConversionHANA.ERPSystemType.SAPHANA Then
            p_sISNULL = "ifnull"
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 on success, and also when the file name is blank, in which case nothing is
    ''' written. Returns -1 on any exception, with the exception message placed in sRtnErrMsg.
    ''' </summary>
    Public Function ExportForm(ByVal sFilename As String, ByVal oWsProcessForm As WsProcessForm, ByRef sRtnErrMsg As String) As Integer
        'Purpose:   This function will export the Form Data as Xml
        Dim iRtnValue As Integer = 0
        Try
            If String.IsNullOrWhiteSpace(sFilename) Then
                Return 0
            End If
            Using oDataSet As New DataSet(oWsProcessForm.FormName)
                oDataSet.Tables.Add("Export")
                oDataSet.Tables(0).Columns.Add("projectid")
                oDataSet.Tables(0).Columns.Add("formid")
                oDataSet.Tables(0).Columns.Add("FormName")
                oDataSet.Tables(0).Columns.Add("formdescription")
                oDataSet.Tables(0).Columns.Add("FormType")
                oDataSet.Tables(0).Columns.Add("categoryid")
                oDataSet.Tables(0).Columns.Add("categoryname")
                oDataSet.Tables(0).Columns.Add("Xml")
                oDataSet.Tables(0).Columns.Add("Image", System.Type.GetType("System.Byte[]"))
                oDataSet.Tables(0).Columns.Add("enabled")
                oDataSet.Tables(0).Columns.Add("visible")

                Dim dr As DataRow = oDataSet.Tables(0).NewRow
                dr("projectid") = oWsProcessForm.ProjectId
                dr("formid") = oWsProcessForm.FormId
                dr("FormName") = oWsProcessForm.FormName
                dr("formdescription") = oWsProcessForm.FormDescription
                dr("FormType") = oWsProcessForm.AMFormType
                dr("categoryid") = oWsProcessForm.CategoryId
                dr("categoryname") = oWsProcessForm.CategoryName
                Dim ms As MemoryStream = New System.IO.MemoryStream()
                oWsProcessForm.FormDefinitionDataset.WriteXml(ms)
                ' The form definition's own XML is stored as text inside the Xml column, so the
                ' exported file carries one dataset's XML nested as a string inside another.
                dr("Xml") = Encoding.UTF8.GetString(ms.ToArray())
                dr("Image") = GetImageForExport(oWsProcessForm.FormId)
                dr("enabled") = 1
                If oWsProcessForm.Visible Then
                    dr("visible") = 1
                Else
                    dr("visible") = 0
                End If
                oDataSet.Tables(0).Rows.Add(dr)
                Dim oFileInfo As New FileInfo(sFilename)
                ' The folder is created first so that WriteXml can create the file in a folder
                ' that does not exist yet.
                If Not Directory.Exists(oFileInfo.Directory.ToString()) Then
                    Directory.CreateDirectory(oFileInfo.Directory.ToString())
                End If
                oDataSet.WriteXml(sFilename)

            End Using
        Catch ex As Exception
            iRtnValue = -1
            sRtnErrMsg = ex.Message
        End Try
        Return iRtnValue
    End Function

    Public Function GetImageForExport(ByVal sFormId As String) As Byte()
        Dim sTemp As String = ""
        ' Single quotes in the form id are doubled before the id is placed inside the SQL string
        ' literal.
        sTemp = SQLControl.GetOneValuewDBODBC("select " & p_sISNULL & "(image, '') from wsprocess where processid = '" & Replace(sFormId, "'", "''") & "'", c_sDatabase)
        Return HexStringToBytes(sTemp)
    End Function


    ''' <summary>
    ''' An odd-length input gets a leading zero, so "ABC" becomes "0ABC" and gives the bytes 0x0A
    ''' and 0xBC. A zero-length input gives an empty array because the upper bound becomes -1. A
    ''' pair that is not hex makes Convert.ToByte throw.
    ''' </summary>
    Private Function HexStringToBytes(ByVal sHexString As String) As Byte()
        Dim iNewLength As Integer = sHexString.Length
        Dim iByteLength As Integer = iNewLength \ 2
        If iNewLength Mod 2 = 0 Then
            iByteLength -= 1
        Else
            sHexString = "0" & sHexString
        End If
        ' VB array bounds are inclusive, which is why an even length reduces iByteLength by one: a
        ' length of 4 gives bounds 0 To 1, which is two bytes.
        Dim data(iByteLength) As Byte
        For i As Integer = 0 To iByteLength
            data(i) = Convert.ToByte(sHexString.Substring(i * 2, 2), 16)
        Next
        Return data
    End Function

End Class
