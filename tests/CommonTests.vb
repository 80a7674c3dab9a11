Imports Fenbenex.Common

Public Class CommonTests

    <Fact>
    Public Sub HanaDbTypeIsMissingWithoutTheProvider()
        Dim iRtn As Short = 0
        Dim sErr As String = ""
        Assert.Equal(-1, HANAProvider.GetHANADbType("NVarChar", iRtn, sErr))
    End Sub

End Class
