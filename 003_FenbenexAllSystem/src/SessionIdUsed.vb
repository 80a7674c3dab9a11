' Holds one lock's key (server, database, table and row) together with the session id that owns
' it.
Option Strict Off
Option Explicit On

Public Structure SessionIdUsed

    Public ServerName As String
    Public DBName As String
    Public TableName As String
    Public RowID As String
    Public SessionID As Integer

    Public Sub New(ByVal sServerName As String, ByVal sDBName As String, ByVal sTableName As String, ByVal sRowID As String, ByVal iSessionID As Integer)

        ServerName = sServerName
        DBName = sDBName
        TableName = sTableName
        RowID = sRowID
        SessionID = iSessionID

    End Sub

    ''' <summary>
    ''' Shows only the owning session id, not the lock key.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return SessionID.ToString()

    End Function

End Structure
