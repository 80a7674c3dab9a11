' Launches an external command-line tool on a given file and reports whether it succeeded.
' ProcessFile checks that the file exists, maps the numeric type to a program and its arguments,
' and passes them to RunProg, which starts the process with a hidden window. When RunProg is given
' an output path, it redirects the process's standard output and error, copies every output line
' to that file and adds any error text to the result message. Otherwise it starts the program
' without capturing anything. Both methods report failure text through the ByRef vResult argument
' instead of throwing.
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Imports System.Diagnostics

Class Cls_Shell

    Dim pInt_Found As Integer = 0
    Dim pInt_GacFnd As Integer = 0
    Dim pStr_Dir As String = ""
    Dim pStr_Ret As String = ""
    Dim pStr_GacDir As String = ""
    Dim pReg_FileKey As RegistryKey
    Private Const CCSCRIPT As String = "cscript.exe"
    Private Const CREGASM As String = "\REGASM.exe"
    Private Const CINSTALLUTIL As String = "\INSTALLUTIL.exe"
    Private Const CWISYSSCRIPTFOLDER As String = "Program Files\Fenbenex\MSScript"
    Private Const CREGSRV32 As String = "Regsvr32.exe"

    ''' <summary>
    ''' Type 8 runs cscript.exe on the file, and type 21 runs Regsvr32.exe with /s; any other type,
    ''' or a missing file, returns False. Example: type 21 with C:\x\a.ocx builds the argument
    ''' string "C:\x\a.ocx" /s, where the quotes keep a path that contains spaces together as one
    ''' argument.
    ''' </summary>
    Public Function ProcessFile(ByVal vType As Integer, ByVal vFileName As String, ByRef vResult As String) As Boolean
        Dim vExeName As String = ""
        Dim vArg As String = ""
        Dim vRetCode As Boolean = False
        Dim vProcessed As Boolean = False
        vResult = ""
        'vtype = 8 MSScripting
        'vtype = 21 .NET ActiveX Control
        Dim vOutFileName As String
        If File.Exists(vFileName) Then
            vOutFileName = Left(vFileName, vFileName.Length - 3)
            Select Case vType
                Case 8, 21
                    Try
                        vProcessed = True
                        If (vType = 8) Then
                            vExeName = CCSCRIPT
                        Else
                            vExeName = CREGSRV32
                            vArg = " /s"
                        End If
                        ' An empty output path is passed, so RunProg takes the branch that
                        ' captures no output, and vResult stays empty unless an exception is
                        ' caught.
                        vRetCode = RunProg(vExeName, """" + vFileName + """" & vArg, "", vType, vResult)
                    Catch ex As Exception
                        vRetCode = False
                        vResult = ex.ToString
                    End Try
            End Select
        Else
            vResult = "ProcessFile:File Not Found :" + vFileName
        End If
        ' Makes the unknown-type and missing-file paths report False.
        If Not vProcessed Then vRetCode = False
        Return vRetCode
    End Function

    ''' <summary>
    ''' vSuccess is an Integer used as a flag: -1 converts to True and 0 to False when it is
    ''' returned as Boolean. A non-empty vOut turns on output capture into the file at that path.
    ''' </summary>
    Private Function RunProg(ByVal vExeName As String, ByVal vArg As String, ByVal vOut As String, ByVal vtype As Integer, ByRef vResult As String) As Boolean
        Dim aProcess As New Process()
        Dim reader As System.IO.StreamReader
        Dim writer As System.IO.StreamWriter
        Dim myValue As String
        Dim vCount As Integer = 0
        Dim vSuccess As Integer = 0
        Try
            With aProcess
                .StartInfo.FileName = vExeName
                .StartInfo.Arguments = vArg                                    'if reading out, use arg not redirectstandardinput
                .StartInfo.UseShellExecute = True
                ' Redirecting the standard streams requires UseShellExecute to be False, so it is
                ' switched off only when output is captured.
                If vOut.Length > 0 Then
                    .StartInfo.UseShellExecute = False
                    .StartInfo.RedirectStandardOutput = True                'When reading output,MUST redirect, or programcloses immediately
                    .StartInfo.RedirectStandardError = True
                End If
                .StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                Dim errTask As System.Threading.Tasks.Task(Of String) = Nothing
                .Start()
                If vOut.Length > 0 Then
                    ' Standard error is read asynchronously before standard output is read line by
                    ' line, so both pipes are drained together; reading one to the end while the
                    ' other's buffer fills could leave the child process blocked.
                    errTask = .StandardError.ReadToEndAsync()
                Else
                    ' With a zero timeout this call returns at once and does not wait for the
                    ' program to finish.
                    .WaitForExit(0)
                End If
                ' Without capture, the result is success as soon as the process has started; only
                ' an exception sets it to 0.
                vSuccess = -1
                If vOut.Length > 0 Then
                    vSuccess = 0
                    reader = .StandardOutput                                                    '  Get the file stream to ReadLine the entire output of 3rd parly 
                    If Not reader Is Nothing Then
                        If System.IO.File.Exists(vOut) Then
                            System.IO.File.Delete(vOut)
                        End If
                        writer = System.IO.File.CreateText(vOut)
                        Do
                            myValue = reader.ReadLine()
                            If myValue Is Nothing = False Then
                                vCount += 1
                                writer.WriteLine(myValue)
                                ' For type 8, any line on standard output marks the run as
                                ' successful.
                                If vtype = 8 Then vSuccess = -1
                            End If
                        Loop Until myValue Is Nothing
                        ' Not on an Integer is bitwise: Not 0 is -1 (true) and Not -1 is 0, so the
                        ' message is set only when no output line arrived for a type 8 run.
                        If Not vSuccess Then
                            If vtype = 8 Then vResult = "MSScripting error encountered, see file for details :" & vbCr & vOut
                        End If
                        ' Blocks until the error stream closes, then waits for the process to
                        ' exit. Any non-blank error text forces failure and is appended to both
                        ' vResult and the output file.
                        myValue = errTask.Result
                        .WaitForExit(-1)
                        If myValue Is Nothing = False Then
                            If myValue.Trim.Length > 0 Then
                                vSuccess = 0
                                vResult = vResult + vbCr + myValue
                                writer.WriteLine(myValue)
                            End If
                        End If
                        reader.Close()
                        writer.Close()
                    End If

                End If
                .Close()
                .Dispose()
            End With
        Catch ex As Exception
            ' Any exception, such as the program failing to start, yields False with the exception
            ' text as the result.
            vSuccess = 0
            vResult = ex.ToString
        End Try

        Return vSuccess
    End Function

    Public Sub New()
        pInt_Found = 0
        pInt_GacFnd = 0
    End Sub

End Class
