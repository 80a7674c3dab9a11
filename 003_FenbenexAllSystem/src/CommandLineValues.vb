' Holds a database name, user name and password set by callers, and checks the user name against
' the wsusers table. Connection must run first: it stores the ConnectionInfo whose SqlProcessor
' runs the queries and picks the table prefix for the system type. ValidateUserName then records
' the matched UserName, DomainUserName and a validity flag, which the read-only properties expose.
Imports System.Data.SqlClient
Imports Fenbenex.Common

Public Class CommandLineValues
    Private c_sDatabase As String = ""
    Private c_sUserName As String = ""
    Private c_sPassword As String = ""
    Private c_bPassedUserIsValid As Boolean = False
    Private c_sWsUserUserName As String = ""
    Private c_sWsUserDomainName As String = ""
    ''' <summary>
    ''' Captured once when the object is created; later changes to the process environment are not
    ''' reflected.
    ''' </summary>
    Private c_sEnvironmentUserName As String = System.Environment.UserName

    Private c_oDataConnection As ConnectionInfo
    Private c_eSystemType As TrxEnums.SystemType = TrxEnums.SystemType.Macola
    ''' <summary>
    ''' Prefix placed before "wsusers" in every query; it starts in the bracketed form that
    ''' Connection also uses for Macola.
    ''' </summary>
    Private c_sDatabaseSQL As String = "[fenbenex].[dbo]"

    ''' <summary>
    ''' Nothing is assigned to the result, so it returns 0. Macola and SAP give
    ''' "[fenbenex].[dbo].wsusers", HANA gives "FENBENEX.wsusers", and any other system type keeps
    ''' the prefix already held.
    ''' </summary>
    Public Function Connection(ByRef oDataConnection As ConnectionInfo) As Integer

        c_oDataConnection = oDataConnection
        c_eSystemType = oDataConnection.SystemType

        If c_eSystemType = TrxEnums.SystemType.Macola Then
            c_sDatabaseSQL = "[fenbenex].[dbo]"
        ElseIf c_eSystemType = TrxEnums.SystemType.SAP Then
            c_sDatabaseSQL = "[fenbenex].[dbo]"
        ElseIf c_eSystemType = TrxEnums.SystemType.HANA Then
            c_sDatabaseSQL = "FENBENEX"
        End If

    End Function

    Public ReadOnly Property EnvironmentUserName() As String
        Get
            EnvironmentUserName = c_sEnvironmentUserName
        End Get
    End Property

    Public ReadOnly Property PassedUserIsValid() As Boolean
        Get
            PassedUserIsValid = c_bPassedUserIsValid
        End Get
    End Property
    Public ReadOnly Property WsUserUserName() As String
        Get
            WsUserUserName = c_sWsUserUserName
        End Get

    End Property
    Public ReadOnly Property WsUserDomainName() As String
        Get
            WsUserDomainName = c_sWsUserDomainName
        End Get
    End Property
    Public Property DatabaseName() As String
        Get
            DatabaseName = c_sDatabase
        End Get
        Set(ByVal Value As String)
            c_sDatabase = Value
        End Set
    End Property
    Public Property UserName() As String
        Get
            UserName = c_sUserName
        End Get
        Set(ByVal Value As String)
            c_sUserName = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Password = c_sPassword
        End Get
        Set(ByVal Value As String)
            c_sPassword = Value
        End Set
    End Property

    Public Function ValidateUserName(ByRef bRtnFound As Boolean, ByRef sRtnErrMsg As String) As Integer

        Try
            ' A blank or whitespace name returns 0 without querying, leaving bRtnFound and the
            ' validity flag as they were.
            If c_sUserName.Trim = "" Then
                Exit Function
            End If
            ' The prefix is concatenated into the statement text, while the user name always
            ' travels as a parameter; the first query upper-cases both sides so domain names match
            ' regardless of case.
            Dim sSQLStmt As String = "select * from " & c_sDatabaseSQL & ".wsusers where UPPER(DomainUserName) = @UserName "
            Dim sSQLStmtUserName As String = "select * from " & c_sDatabaseSQL & ".wsusers where UserName = @UserName "
            Dim tRow As DataRow = Nothing

            Using command As New SqlCommand(sSQLStmt)
                With command.Parameters
                    .Clear()
                    .Add("@UserName", SqlDbType.VarChar, 50).Value = c_sUserName.ToUpper

                End With

                ' A nonzero code from ReturnSingleRow returns -1 at once, so the UserName lookup
                ' is not attempted; if Connection was never called this line throws and the Catch
                ' turns it into -1.
                If c_oDataConnection.SqlProcessor.ReturnSingleRow(command, False, tRow, bRtnFound, sRtnErrMsg) <> 0 Then
                    Return -1
                End If

                If bRtnFound = True Then
                    c_sWsUserUserName = tRow("UserName").ToString.Trim
                    c_sWsUserDomainName = tRow("DomainUserName").ToString.Trim
                    c_bPassedUserIsValid = True

                Else
                    c_bPassedUserIsValid = False
                End If
            End Using
            'if it was not found, try to read the data with username instead of domainusername
            If bRtnFound = False Then
                Using command As New SqlCommand(sSQLStmtUserName)
                    With command.Parameters
                        .Clear()
                        .Add("@UserName", SqlDbType.VarChar, 50).Value = c_sUserName

                    End With

                    If c_oDataConnection.SqlProcessor.ReturnSingleRow(command, False, tRow, bRtnFound, sRtnErrMsg) <> 0 Then
                        Return -1
                    End If

                    If bRtnFound = True Then
                        c_sWsUserUserName = tRow("UserName").ToString.Trim
                        c_sWsUserDomainName = tRow("DomainUserName").ToString.Trim
                        c_bPassedUserIsValid = True

                    Else
                        c_bPassedUserIsValid = False
                    End If
                End Using
            End If


        Catch ex As Exception
            sRtnErrMsg = "ValidateUserName:" & ex.Message
            Return -1
        End Try

    End Function

End Class
