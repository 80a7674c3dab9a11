' Carries server, port, database, user and password values as plain strings through read-write
' properties with no checks or conversions, so Port stays text.
Imports Fenbenex.Common

Public Class BackdoorSapCreditials
    ''' <summary>
    ''' Every field starts as an empty string, so a getter returns "" rather than Nothing until a
    ''' caller assigns Nothing.
    ''' </summary>
    Private c_sServer As String = ""
    Private c_sPort As String = ""
    Private c_sDatabase As String = ""
    Private c_sUser As String = ""
    Private c_sPassword As String = ""

    Public Sub New()
    End Sub

    Public Property Password() As String
        Get
            Password = c_sPassword
        End Get
        Set(ByVal Value As String)
            c_sPassword = Value
        End Set
    End Property
    Public Property User() As String
        Get
            User = c_sUser
        End Get
        Set(ByVal Value As String)
            c_sUser = Value
        End Set

    End Property
    Public Property Database() As String
        Get
            Database = c_sDatabase
        End Get
        Set(ByVal Value As String)
            c_sDatabase = Value
        End Set
    End Property
    Public Property Server() As String
        Get
            Server = c_sServer
        End Get
        Set(ByVal Value As String)
            c_sServer = Value
        End Set
    End Property
    Public Property Port() As String
        Get
            Port = c_sPort
        End Get
        Set(ByVal Value As String)
            c_sPort = Value
        End Set
    End Property
End Class
