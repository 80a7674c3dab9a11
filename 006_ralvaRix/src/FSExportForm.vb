Imports System.IO
Imports Fenbenex.AllSystem

Public Class FSExportForm
    Private c_sDatabase As String = ""
    Private p_sISNULL As String = "isnull"
    Private c_eERPSystemType As FSConversion.ERPSystemType


    Public Sub New(ByVal sDatabase As String, ByVal eERPSystemType As FSConversion.ERPSystemType)
        c_sDatabase = sDatabase
        c_eERPSystemType = eERPSystemType

        ' SAP HANA uses ifnull where SQL Server uses isnull, and the image query is built with
        ' this name.
        If c_eERPSystemType = FSConversion.ERPSystemType.SAPHANA Then
            p_sISNULL = "ifnull"
        End If
    End Sub

    ' Generates an XML file for the wsProcessform which can be imported into a different database. 
    ' Images are stored as binary data and the xml file only contains one table with data for the key fields in the wsprocessform table.

    Public Function ExportForm(ByVal sFilename As String, ByVal oWsProcessForm As WsProcessForm, ByRef sRtnErrMsg As String) As Integer
        Dim Dt As DataTable
        Dim row As DataRow
        Dim ms As MemoryStream
        Dim fi As FileInfo
        Dim iRtn As Integer = 0

        Try
            ' A blank filename writes nothing and still returns 0.
            If String.IsNullOrWhiteSpace(sFilename) = True Then Exit Try
            Using Ds As New DataSet(oWsProcessForm.FormName)

                'Create a table structure in the dataset to hold the export data
                Ds.Tables.Add("Export")
                Dt = Ds.Tables(0)
                Dt.Columns.Add("projectid")
                Dt.Columns.Add("formid")
                Dt.Columns.Add("FormName")
                Dt.Columns.Add("formdescription")
                Dt.Columns.Add("FormType")
                Dt.Columns.Add("categoryid")
                Dt.Columns.Add("categoryname")
                Dt.Columns.Add("Xml")
                ' The byte array type makes DataSet.WriteXml write the image as base64 text.
                Dt.Columns.Add("Image", Type.GetType("System.Byte[]"))
                Dt.Columns.Add("enabled")
                Dt.Columns.Add("visible")

                ' Create a row for the wsprocessform and fill in the key fields and the xml
                row = Dt.NewRow()
                row.Item("projectid") = oWsProcessForm.ProjectId
                row.Item("formid") = oWsProcessForm.FormId
                row.Item("FormName") = oWsProcessForm.FormName
                row.Item("formdescription") = oWsProcessForm.FormDescription
                row.Item("FormType") = oWsProcessForm.AMFormType
                row.Item("categoryid") = oWsProcessForm.CategoryId
                row.Item("categoryname") = oWsProcessForm.CategoryName

                ms = New MemoryStream

                ' Write the definition dataset to a memory stream then convert the result to string and 
                ' place in the 'Xml' column of the datatable
                oWsProcessForm.FormDefinitionDataset.WriteXml(ms)
                ' The definition XML is kept as text in one column, so it is written escaped
                ' inside the export file.
                row.Item("Xml") = System.Text.Encoding.UTF8.GetString(ms.ToArray())

                'Get the image associated with the wsprocessform and store it in the 'image' column of the datatable.
                row.Item("Image") = GetImageForExport(oWsProcessForm.FormId)

                ' Set the enabled column
                row.Item("enabled") = 1

                ' Set the visible column
                If oWsProcessForm.Visible Then
                    row.Item("visible") = 1
                Else
                    row.Item("visible") = 0
                End If
                ' Add the row to the datatable
                Ds.Tables(0).Rows.Add(row)

                ' Write the xml stored in the dataset variable to a file
                fi = New FileInfo(sFilename)
                ' The folder is created first so that WriteXml does not fail on a missing path.
                If System.IO.Directory.Exists(fi.Directory.ToString) = False Then
                    Directory.CreateDirectory(fi.Directory.ToString)
                End If

                Ds.WriteXml(sFilename)
            End Using

        Catch ex As Exception
            sRtnErrMsg = ex.Message
            iRtn = -1
        End Try

        ' Returns 0 on success, or -1 with the exception message in sRtnErrMsg.
        Return iRtn
    End Function

    Public Function GetImageForExport(sFormId As String) As Byte()

        Dim bImage() As Byte = Nothing
        Dim sSignImage As String = ""

        ' Single quotes in the form id are doubled so the id stays inside the string literal. A
        ' Nothing id is queried as an empty string.
        Dim sSQL As String = "select " + p_sISNULL + "(image, '') from wsprocess where processid = '" + If(sFormId, "").Replace("'", "''") + "'"

        ' Macola returns the image as raw binary. The other back ends return it as a hex string,
        ' which is turned into bytes here.
        If c_eERPSystemType = FSConversion.ERPSystemType.Macola Then
            bImage = CType(GetOneValuewDBObject(sSQL, c_sDatabase), Byte())

        Else  ' sapHana server do not support storage of varbinary in table field.
            sSignImage = SQLControl.GetOneValuewDB(sSQL, c_sDatabase)
            bImage = HexStringToBytes(sSignImage)
        End If

        Return (bImage)

    End Function

    Private Function HexStringToBytes(ByVal sHexString As String) As Byte()
        Dim i As Integer
        Dim iLength As Integer
        Dim iHalfLength As Integer
        Dim iBytes() As Byte

        iLength = sHexString.Length
        iHalfLength = iLength \ 2

        ' An even length loses one from the half to get the last array index, and an odd length
        ' gets a leading "0" so every byte has two digits. For example, "ABC" becomes "0ABC" and
        ' yields 0A BC, while "ABCD" yields AB CD.
        If iLength Mod 2 = 0 Then iHalfLength -= 1 Else sHexString = "0" + sHexString

        ' An empty string gives an upper bound of -1, so the result is an empty array and the loop
        ' does not run.
        ReDim iBytes(iHalfLength)

        For i = 0 To iHalfLength
            iBytes(i) = Convert.ToByte(sHexString.Substring(i * 2, 2), 16)
        Next

        Return iBytes
    End Function

    '     This function is used to get field with varbinary data from an Sql Server table (i,e. wsprocess).
    '     Use a Try Catch in case a value is not returned.

    Private Function GetOneValuewDBObject(ByVal sSQL As String, ByVal sCatalog As String) As Object
        Dim connection As SqlClient.SqlConnection = Nothing
        Dim command As SqlClient.SqlCommand
        Dim ssConnection As String
        Dim oValue As Object = Nothing

        Try
            ssConnection = "data source=" & SQLControl.sDB _
                & ";initial catalog=" & sCatalog _
                & ";user=" & SQLControl.sUser _
                & ";password=" & SQLControl.sPass

            connection = New SqlClient.SqlConnection(ssConnection)
            command = New SqlClient.SqlCommand(sSQL, connection)
            connection.Open()
            ' Returns Nothing when there is no row; exceptions are passed on to the caller.
            oValue = command.ExecuteScalar()
            connection.Close()

        Catch sqlex As SqlClient.SqlException
            If connection.State Then connection.Close()
            Throw

        Catch ex As Exception
            Throw

        End Try

        Return (oValue)

    End Function
    
End Class
