' Creates an IIS virtual directory under the first web site on the local machine, using the ADSI
' metabase path, and prepares the physical folder behind it. Callers set the name, path, owner and
' flag properties, then call Create. Create first checks whether the virtual directory already
' exists. If not, it builds any missing folders along the physical path, creates and configures
' the virtual directory as an application, and grants the owner change rights with CACLS. On
' failure, Create returns False and leaves a readable message in LastError.
Imports System.IO
Imports System.Runtime.InteropServices
Public Class clsIIS
    ''' <summary>
    ''' Win32 layouts kept next to the kernel32 declarations below; only SECURITY_ATTRIBUTES is
    ''' filled in, by CreateNestedFoldersByPath.
    ''' </summary>
    Private Structure FILETIME
        Dim dwLowDateTime As Long
        Dim dwHighDateTime As Long
    End Structure

    Private Structure SECURITY_ATTRIBUTES
        Dim nLength As Long
        Dim lpSecurityDescriptor As Long
        Dim bInheritHandle As Long
    End Structure

    Private Structure WIN32_FIND_DATA
        Dim dwFileAttributes As Long
        Dim ftCreationTime As FILETIME
        Dim ftLastAccessTime As FILETIME
        Dim ftLastWriteTime As FILETIME
        Dim nFileSizeHigh As Long
        Dim nFileSizeLow As Long
        Dim dwReserved0 As Long
        Dim dwReserved1 As Long
        Dim cFileName As String
        Dim cAlternate As String
    End Structure

    Private Const MAX_COMPUTERNAME As Long = 15

    ''' <summary>
    ''' The three strings and two flags below are read only by Create, so they must be set before it
    ''' is called.
    ''' </summary>
    Private mstrVirtualDirectoryName As String
    Private mstrPhysicalDirectoryName As String
    Private mstrApplicationOwner As String

    'In case there's an error
    Private mstrLastError As String

    Private mboolAllowScriptsToRun As Boolean
    Private mboolRunApplicationInProcess As Boolean

    Private Const FILE_ATTRIBUTE_DIRECTORY As Long = &H10
    Private Const INVALID_HANDLE_VALUE As Integer = &HFFFFFFFF
    Private Const MAX_PATH As Integer = 260

    Private Declare Function CreateDirectory Lib "kernel32" Alias "CreateDirectoryA" (ByVal lpPathName As String, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES) As Long
    Private Declare Function CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Long) As Long
    Private Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (ByVal lpFileName As String, ByVal lpFindFileData As WIN32_FIND_DATA) As Long
    Private Declare Function FindNextFile Lib "kernel32" Alias "FindNextFileA" (ByVal hFindFile As Long, ByVal lpFindFileData As WIN32_FIND_DATA) As Long
    Private Declare Function FindClose Lib "kernel32" (ByVal hFindFile As Long) As Long
    Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByVal nSize As Long) As Long
    Private Declare Function lstrlenW Lib "kernel32" (ByVal lpString As Long) As Long

    Public Property AllowScriptsToRun As Boolean
        Get
            AllowScriptsToRun = mboolAllowScriptsToRun
        End Get
        Set(value As Boolean)
            mboolAllowScriptsToRun = value
        End Set
    End Property

    Public Property LastError As String
        Get
            LastError = mstrLastError
        End Get
        Set(value As String)
            mstrLastError = value
        End Set
    End Property

    Public Property ApplicationOwner As String
        Get
            ApplicationOwner = mstrApplicationOwner
        End Get
        Set(value As String)
            mstrApplicationOwner = value
        End Set
    End Property

    Public Property PhysicalDirectoryName As String
        Get
            PhysicalDirectoryName = mstrPhysicalDirectoryName
        End Get
        Set(value As String)
            mstrPhysicalDirectoryName = value
        End Set
    End Property

    Public Property VirtualDirectoryName As String
        Get
            VirtualDirectoryName = mstrVirtualDirectoryName
        End Get
        Set(value As String)
            mstrVirtualDirectoryName = value
        End Set
    End Property

    Public Property RunApplicationInProcess As Boolean
        Get
            RunApplicationInProcess = mboolRunApplicationInProcess
        End Get
        Set(value As Boolean)
            mboolRunApplicationInProcess = value
        End Set
    End Property

    ''' <summary>
    ''' Creates each level of a folder path in turn and returns how many levels it attempted. For
    ''' example, "C:\a\b" becomes "C:\a\b\", the drive part is "C:\", and the list is "C:\a\" then
    ''' "b\". CreateDirectory is then called on "C:\a\" and "C:\a\b\", and the function returns 2.
    ''' </summary>
    Private Function CreateNestedFoldersByPath(completeDirectory As String) As Integer
        Dim securityAttributes As SECURITY_ATTRIBUTES
        Dim iCnt As Integer
        Dim drive As String
        Dim completeDir As String
        Dim dorpath As String
        Dim returnVal As Integer

        drive = ""
        completeDir = ""
        dorpath = ""

        Dim al As New ArrayList

        ' GetPart needs a trailing delimiter to find the last segment, so one is always added.
        If Right(completeDirectory, 1) <> "\" Then
            completeDirectory = completeDirectory & "\"
        End If

        ' For a path with a drive colon, the drive part up to the first backslash is cut off here
        ' and later joined to the first segment.
        If InStr(completeDirectory, ":") Then
            drive = GetPart(completeDirectory, "\")
        Else
            drive = ""
        End If

        ' GetPart consumes completeDirectory by reference, so this loop ends once every
        ' backslash-terminated segment has been moved into al.
        Do While completeDirectory <> ""
            dorpath = GetPart(completeDirectory, "\")
            If iCnt = 0 Then
                dorpath = drive & dorpath
            End If
            al.Add(dorpath)
            iCnt = iCnt + 1
        Loop
        iCnt = -1
        ' Each pass joins one more segment onto the running prefix, so parents are created before
        ' children. The CreateDirectory result is not checked, so a level that already exists does
        ' not stop the loop.
        Do
            iCnt = iCnt + 1
            completeDir = completeDir & al(iCnt)
            ' The API expects the structure size in nLength; the zero descriptor gives each new
            ' folder the default security.
            securityAttributes.nLength = Len(securityAttributes)
            CreateDirectory(completeDir, securityAttributes)
        Loop While iCnt <> al.Count - 1


        returnVal = iCnt + 1

        Return returnVal

    End Function

    ''' <summary>
    ''' Returns the text up to and including the first delimiter and shortens the caller's string to
    ''' what follows it. The delimiter must be present in startStrg.
    ''' </summary>
    Private Function GetPart(ByRef startStrg As String, ByVal delimiter As String) As String
        Dim i As Integer

        i = 1
        Do
            If Mid(startStrg, i, 1) = delimiter Then
                GetPart = Mid(startStrg, 1, i)
                startStrg = Mid(startStrg, i + 1, Len(startStrg))
                Exit Function
            End If
            i = i + 1
        Loop
    End Function

    ''' <summary>
    ''' Returns True both when it creates the directory and when one with that name already exists.
    ''' In the second case, LastError explains that the name was taken.
    ''' </summary>
    Public Function Create() As Boolean
        Dim oWebApplication As Object
        Dim oWebDir As Object

        Create = True

        ' Any runtime error from the metabase calls below jumps to the handler, which turns it
        ' into a message.
        On Error GoTo CreateVirtualDirectoryError

        'First check for an existing virtual dir with the same name
        If CheckExist(mstrVirtualDirectoryName) = True Then
            'Yes, so exit
            Exit Function
        End If

        ' Site 1's root is the parent under which the new virtual directory node is created.
        oWebApplication = GetObject("IIS://localhost/W3SVC/1/Root")
        If FolderExists((mstrPhysicalDirectoryName)) = False Then
            CreateNestedFoldersByPath(mstrPhysicalDirectoryName)
        End If

        'Create a new virtual dir and apply some default settings
        oWebDir = oWebApplication.Create("IISWebVirtualDir", mstrVirtualDirectoryName)
        ' The script flag is passed as the text "True" or "False", not as a Boolean.
        oWebDir.AccessScript = IIf(mboolAllowScriptsToRun, "True", "False")   'Allow Scripts to run in folder
        oWebDir.Path = mstrPhysicalDirectoryName
        ' Basic authentication is enabled and anonymous access is turned off, so requests must
        ' carry credentials.
        oWebDir.AuthBasic = True
        oWebDir.AuthAnonymous = False

        ' The settings are written to the metabase before AppCreate turns the node into an
        ' application whose in-process mode comes from RunApplicationInProcess.
        oWebDir.SetInfo()

        oWebDir.AppCreate((mboolRunApplicationInProcess))

        'Set Permission to application owner
        Shell("cmd /c " & "echo y| CACLS """ & Replace(mstrPhysicalDirectoryName, """", "") & """ /E " & "/G """ & Replace(mstrApplicationOwner, """", "") & ":C""", AppWinStyle.Hide)

        Exit Function

CreateVirtualDirectoryError:

        ' Error 429 is the VB error for a failed object creation through GetObject; here it is
        ' reported as IIS not being installed.
        If Err.Number = 429 Then
            mstrLastError = "CreateVirtualDirectory:IIS Problem:" & Chr(13) & Chr(10) & "IIS needs to be installed" & Chr(13) & Chr(10) & " Control Panel -> Programs and Features -> Turn Windows Features on/off -> Internet Information Services"
        Else
            mstrLastError = "Unexpected error occured in CreateVirtualDirectory" & Chr(13) & Chr(10) & GetVBError()
        End If
        Create = False


        Exit Function
    End Function

    ' This function checks to see if a virtual directory already exists
    Private Function CheckExist(ByVal vVirtualDirectoryName As String) As Boolean
        CheckExist = False

        'Make a call to the Metabase and try to get the virtual directory
        Try
            GetObject("IIS://localhost/W3SVC/1/Root/" & vVirtualDirectoryName)
            If Err.Number = 0 Then
                CheckExist = True
                mstrLastError = "An application with this name already exists"
            End If
        Catch ex As Exception
            mstrLastError = "Error in CheckExist : " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Builds a tab-separated summary of the current Err object. The DLL error is appended only
    ''' when it is non-zero.
    ''' </summary>
    Private Function GetVBError() As String
        Dim errString As String
        errString = "Error #  : " & Err.Number
        errString = errString & vbTab & "Description : " & Err.Description
        errString = errString & vbTab & "Source      : " & Err.Source
        If Err.LastDllError <> 0 Then
            errString = errString & vbTab & "DLL Error   : " & Err.LastDllError
        End If
        GetVBError = errString
    End Function

    Private Function FolderExists(ByVal sFolder As String) As Boolean
        Return Directory.Exists(sFolder)
    End Function

    ''' <summary>
    ''' Trims spaces and removes one trailing backslash, if there is one.
    ''' </summary>
    Private Function UnQualifyPath(ByVal sFolder As String) As String
        sFolder = Trim(sFolder)

        If Right(sFolder, 1) = "\" Then
            UnQualifyPath = Left(sFolder, Len(sFolder) - 1)
        Else
            UnQualifyPath = sFolder
        End If

    End Function

    ''' <summary>
    ''' Both flags default to True. The owner defaults to "IUSR_" followed by the machine name, and
    ''' Create passes it to CACLS.
    ''' </summary>
    Public Sub New()
        mboolRunApplicationInProcess = True
        mboolAllowScriptsToRun = True
        mstrApplicationOwner = "IUSR_" & GetLocalComputerName()
    End Sub

    Private Function GetLocalComputerName() As String
        Return System.Environment.MachineName
    End Function

    Private Function TrimNull(ByVal startstr As String) As String
        TrimNull = Left(startstr, lstrlenW(startstr))
    End Function

End Class
