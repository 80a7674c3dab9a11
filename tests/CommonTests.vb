Imports System.Data.SqlClient
Imports Fenbenex.Common

Public Class CommonTests

    Private Shared Function OpenHana() As Object
        Dim iRtn As Short = 0
        Dim sErr As String = ""
        Dim oConn As Object = HANAProvider.GetNewHANAConnection(iRtn, sErr)
        Assert.True(iRtn = 0, sErr)
        oConn.ConnectionString = "Server=localhost:30015;UserID=SYSTEM;Password=Manager1"
        oConn.Open()
        Return oConn
    End Function

    <Fact>
    Public Sub SqlCommandIsConvertedAndRunsOnHana()
        Dim oConn As Object = OpenHana()
        Try
            Dim oSql As New SqlCommand("SELECT SCHEMA_NAME FROM SYS.SCHEMAS WHERE SCHEMA_NAME = @Second OR SCHEMA_NAME = @First")
            oSql.Parameters.Add("@First", SqlDbType.VarChar, 50).Value = "FENBENEX"
            oSql.Parameters.Add("@Second", SqlDbType.VarChar, 50).Value = "NOSUCHSCHEMA"
            Dim iRtn As Short = 0
            Dim sErr As String = ""
            Dim oCmd As Object = HANAProvider.GetNewHANACommand(iRtn, sErr)
            HANAProvider.ConvertHANACommandObject(oSql, oCmd)
            Assert.Equal("SELECT SCHEMA_NAME FROM SYS.SCHEMAS WHERE SCHEMA_NAME = ? OR SCHEMA_NAME = ?", oCmd.CommandText)
            Assert.Equal("NOSUCHSCHEMA", oCmd.Parameters(0).Value)
            oCmd.Connection = oConn
            Assert.Equal("FENBENEX", oCmd.ExecuteScalar())
        Finally
            oConn.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HanaDbTypeNamesResolveAndUnknownIsMinusOne()
        Dim iRtn As Short = 0
        Dim sErr As String = ""
        Assert.Equal(11, HANAProvider.GetHANADbType(" nvarchar ", iRtn, sErr))
        Assert.Equal(-1, HANAProvider.GetHANADbType("NoSuchType", iRtn, sErr))
        Assert.Equal(0S, iRtn)
    End Sub

End Class
