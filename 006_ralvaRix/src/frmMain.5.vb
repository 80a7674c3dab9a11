' Helper routines on the main form that work out where each file row belongs and queue it for
' display. GetFileType turns a row's target text, file type code and location flag into a concrete
' directory. It marks desktop shortcuts and Start Menu links, and on 64-bit systems redirects
' Program Files and System32 paths to their 32-bit counterparts. CheckItem looks for a matching
' entry already in a data set, and AddRuntimeToList and AddCleanupToList copy a source row into
' the dsRuntimes or dsCleanup table with a readable size and date. The two Add routines share the
' form-level bSQL flag and pBol_DeskTopNoPrompt setting, and most routines report failures through
' a message box and DLLRegister.ReportError.
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SAPbobsCOM
Imports System.Xml.XPath
Imports DevExpress.XtraGrid.Columns
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.ComponentModel
Imports System.Net.Mail
Imports Fenbenex.ImageCore
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Common_Routines "

    ''' <summary>
    ''' Sets the shared root folder from the Windows drive value and returns True. The drive value
    ''' is joined with no separator, so it must already end in a backslash for the path to be well
    ''' formed. If the assignment throws, the error is shown and reported and the default False is
    ''' returned.
    ''' </summary>
    Private Function GetExactRoot() As Boolean
        Dim bRtn As Boolean
        Try
            DLLRegister.sExactRoot = DLLRegister.pStr_WinDrive & "Program Files\FenbeNex"
            bRtn = True
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & MyBase.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", MyBase.ProductVersion)
        End Try
        Return bRtn
    End Function

    ''' <summary>
    ''' Returns 0 with vTargetDir filled in, or -1 with the exception text in sRtnErr; it shows no
    ''' message itself, so the caller must check the result. Both flags are reset first, so only the
    ''' Desktop and Start Menu branches leave either one True.
    ''' </summary>
    Public Function GetFileType(ByVal vFileType As String, ByVal vOriginalTarget As String, ByVal vLocation As String, ByVal vVer As String, ByVal vRoot As String, ByVal vUserName As String, ByVal vDrive As String, ByRef vTargetDir As String, ByRef vIsShortCut As Boolean, ByRef vIsMainLnk As Boolean, ByRef sRtnErr As String) As Short
        Dim iRtn As Short
        Dim iPos As Integer = 0
        Try
            iRtn = 0
            vIsShortCut = False
            vIsMainLnk = False
            ' DBNull.Value.ToString is an empty string, so this branch handles a row with no
            ' target at all and picks a folder from the type code alone.
            If vOriginalTarget = DBNull.Value.ToString Then
                If vFileType = "11" Then
                    vTargetDir = Application.StartupPath
                ElseIf vFileType = "S" Then
                    vTargetDir = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                    vIsShortCut = True
                ElseIf vFileType = "M" Then
                    vTargetDir = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\Programs"
                    vIsMainLnk = True
                Else
                    vTargetDir = vRoot
                End If
            ElseIf Strings.Left(vOriginalTarget, 2) = "\\" Then
                If Mid(vOriginalTarget.ToString.Trim, 1, 9) <> "\\inetpub" Then
                    If vFileType = "3" Then
                        ' Type 3 inserts the version as a folder before Flex, so version "9.2"
                        ' gives "...\9.2\Flex".
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\" & vVer & "\Flex"
                    ElseIf vFileType = "1" Then
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
                    ElseIf vFileType = "10" Then
                        ' Type 10 ignores the target text and uses the fixed Projects folder on
                        ' the drive.
                        vTargetDir = vDrive & "Program Files\FenbeNex\Projects"
                    ElseIf vLocation = "w" Or vLocation = "p" Then
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
                    ElseIf vFileType = "2" Or vFileType = "5" Then
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\B1_SQL"
                    ElseIf vFileType = "17" Then
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\UDT"
                    ElseIf vFileType = "20" Then
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\UDF"
                    ElseIf vFileType = "21" Then
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\Images"
                    Else
                        vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
                    End If
                Else
                    vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
                End If
            ElseIf vOriginalTarget <> "" And Mid(vOriginalTarget, 1, 1) <> "\" Then
                If vFileType = "M" Then
                    vTargetDir = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\Programs\" & vOriginalTarget
                    vIsMainLnk = True
                Else
                    vTargetDir = vRoot & "\" & vOriginalTarget
                End If
            Else
                ' Only a target starting with a single backslash reaches here, and it is used
                ' unchanged.
                vTargetDir = vOriginalTarget
            End If
            ' Redirection runs after every branch, including the Desktop and startup paths, but
            ' only rewrites a path that contains the searched text.
            If DLLRegister.g_b64BitDetected Then
                iPos = InStr(vTargetDir.ToUpper, "PROGRAM FILES", CompareMethod.Text)
                If iPos <> 0 AndAlso InStr(vTargetDir.ToUpper, "PROGRAM FILES (X86)", CompareMethod.Text) = 0 Then
                    ' "PROGRAM FILES" is 13 characters, so the text after it is kept and only that
                    ' segment is swapped, e.g. "C:\Program Files\FenbeNex" becomes "C:\Program
                    ' Files (x86)\FenbeNex". The (x86) check above stops a path that is already
                    ' redirected from being rewritten twice.
                    vTargetDir = Mid(vTargetDir, 1, iPos - 1) & "Program Files (x86)" & Mid(vTargetDir, iPos + 13, Len(vTargetDir))
                End If
                ' Same substitution for the 8-character "SYSTEM32" segment, so
                ' "C:\Windows\System32\x.dll" becomes "C:\Windows\SysWOW64\x.dll"; a path that
                ' already contains SysWOW64 is left alone.
                iPos = InStr(vTargetDir.ToUpper, "SYSTEM32", CompareMethod.Text)
                If iPos <> 0 AndAlso InStr(vTargetDir.ToUpper, "SYSWOW64", CompareMethod.Text) = 0 Then
                    vTargetDir = Mid(vTargetDir, 1, iPos - 1) & "SysWOW64" & Mid(vTargetDir, iPos + 8, Len(vTargetDir))
                End If
            End If
        Catch ex As Exception
            iRtn = -1
            sRtnErr = ex.Message
        End Try
        Return iRtn
    End Function

    ''' <summary>
    ''' Returns True when any row of the first table has the same item, target directory and file
    ''' location; the target progression and version arguments take no part in the match. Row values
    ''' are trimmed but the arguments are not, so callers must pass trimmed text or a match is
    ''' missed. An empty table gives False.
    ''' </summary>
    Public Function CheckItem(ByVal dsCheck As DataSet, ByVal sItem As String, ByVal sTargetDir As String, ByVal sTargetDirProg As String, ByVal sFileLocation As String, ByVal sVersion As String) As Boolean
        Dim bRtn As Boolean
        Try
            bRtn = False
            Dim iCount As Integer = dsCheck.Tables(0).Rows.Count
            For Each row As DataRow In dsCheck.Tables(0).Rows
                If row("item").ToString.Trim = sItem And row("targetdir").ToString.Trim = sTargetDir And row("filelocation").ToString.Trim = sFileLocation Then
                    bRtn = True
                    ' Exit Try jumps past the reset to False below, so True can only come from
                    ' here.
                    Exit Try
                End If
            Next
            bRtn = False
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & MyBase.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", MyBase.ProductVersion)
        End Try
        Return bRtn
    End Function

    ''' <summary>
    ''' Adds one display row to the first table of dsRuntimes built from the source row. A desktop
    ''' shortcut is skipped when desktop prompting is off, and vCount is then decremented so the
    ''' caller's total drops by one. pInt_LineCnt is set to step markers as it goes, so after a
    ''' failure the caller can see how far it got.
    ''' </summary>
    Public Sub AddRuntimeToList(ByRef vrow As DataRow, ByVal vItemVer As String, ByVal vIsShortCut As Boolean, ByRef pInt_LineCnt As Integer, ByRef vCount As Integer, ByRef vdsCreateFiles As DataSet)
        Dim dSize As Double
        Dim sSize As String
        Dim newRow As DataRow
        Dim iPos As Integer = 0
        Try
            If vIsShortCut AndAlso pBol_DeskTopNoPrompt Then
                vCount = vCount - 1
                Exit Sub
            End If
            newRow = dsRuntimes.Tables(0).NewRow
            dSize = CDbl(vrow("attachment"))
            ' Sizes use powers of 1000 rounded to two places, so 999 gives "999 B", 2500 gives
            ' "2.5 KB" and 1234567 gives "1.23 MB".
            If dSize < 1000 Then
                sSize = CStr(dSize) & " B"
            ElseIf dSize >= 1000 And dSize < 1000000 Then
                sSize = Math.Round(dSize / 1000, 2).ToString & " KB"
            Else
                sSize = Math.Round(dSize / 1000000, 2).ToString & " MB"
            End If
            newRow("icon") = ImageList1.Images(2)
            newRow("itemcode") = vrow("itemcode").ToString
            newRow("size") = sSize
            newRow("ver") = vItemVer
            pInt_LineCnt = 7
            iPos = 0
            ' The date column keeps only the text before the first space of the attachment
            ' timestamp. If there is no space, iPos is 0, Mid gets a length of -1 and throws, so
            ' the row is not added and the error is reported.
            iPos = InStr(CStr(vrow("attachmentdatetime")), " ", CompareMethod.Text)
            newRow("date") = Mid(CStr(vrow("attachmentdatetime")), 1, iPos - 1)
            pInt_LineCnt = 8
            pInt_LineCnt = 9
            newRow("description") = vrow("description")
            newRow("status") = 0
            newRow("vers") = vrow("version")
            newRow("bytesize") = dSize.ToString
            newRow("isSet") = "FALSE"
            ' Each remaining column is copied from the source column of the same name. The source
            ' row must carry all of them or the lookup throws before the row is added.
            newRow("item") = IIf(Trim(vrow("item").ToString) = "", "", Trim(CStr(vrow("item"))))
            newRow("register") = IIf(vrow("register") = "", "", vrow("register"))
            newRow("targetdir") = IIf(vrow("targetdir") = "", "", vrow("targetdir"))
            newRow("filetype") = IIf(vrow("filetype") = "", "", vrow("filetype"))
            newRow("filelocation") = IIf(vrow("filelocation") = "", "", vrow("filelocation"))
            newRow("productrelease") = IIf(vrow("productrelease") = "", "", vrow("productrelease"))
            newRow("contract") = IIf(vrow("contract") = "", "", vrow("contract"))
            newRow("attachmentdatetime") = IIf(vrow("attachmentdatetime") = "", "", vrow("attachmentdatetime"))
            newRow("version") = IIf(vrow("version") = "", "", vrow("version"))
            newRow("itemver") = vrow("itemver")
            newRow("targetdirprogression") = IIf(vrow("targetdirprogression") = "", "", vrow("targetdirprogression"))
            dsRuntimes.Tables(0).Rows.Add(newRow)
            ' Sets the form-level bSQL flag for file types 2, 10 and 21; other types leave it as
            ' it was.
            If vrow("filetype") = "2" OrElse vrow("filetype") = "10" OrElse vrow("filetype") = "21" Then
                bSQL = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & MyBase.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", MyBase.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Same as AddRuntimeToList but fills the first table of dsCleanup. It has the same shortcut
    ''' skip, size and date rules and the same failure when the timestamp has no space.
    ''' </summary>
    Public Sub AddCleanupToList(ByRef vrow As DataRow, ByVal vItemVer As String, ByVal vIsShortCut As Boolean, ByRef pInt_LineCnt As Integer, ByRef vCount As Integer, ByRef vdsCreateFiles As DataSet)
        Dim dSize As Double
        Dim sSize As String
        Dim newRow As DataRow
        Dim iPos As Integer = 0
        Try
            If vIsShortCut AndAlso pBol_DeskTopNoPrompt Then
                vCount = vCount - 1
                Exit Sub
            End If
            newRow = dsCleanup.Tables(0).NewRow
            dSize = CDbl(vrow("attachment"))
            If dSize < 1000 Then
                sSize = CStr(dSize) & " B"
            ElseIf dSize >= 1000 And dSize < 1000000 Then
                sSize = Math.Round(dSize / 1000, 2).ToString & " KB"
            Else
                sSize = Math.Round(dSize / 1000000, 2).ToString & " MB"
            End If
            newRow("icon") = ImageList1.Images(2)
            newRow("itemcode") = vrow("itemcode").ToString
            newRow("size") = sSize
            newRow("ver") = vItemVer
            pInt_LineCnt = 7
            iPos = 0
            iPos = InStr(CStr(vrow("attachmentdatetime")), " ", CompareMethod.Text)
            newRow("date") = Mid(CStr(vrow("attachmentdatetime")), 1, iPos - 1)
            pInt_LineCnt = 8
            pInt_LineCnt = 9
            newRow("description") = vrow("description")
            newRow("status") = 0
            newRow("vers") = vrow("version")
            newRow("bytesize") = dSize.ToString
            newRow("isSet") = "FALSE"
            newRow("item") = IIf(Trim(vrow("item").ToString) = "", "", Trim(CStr(vrow("item"))))
            newRow("register") = IIf(vrow("register") = "", "", vrow("register"))
            newRow("targetdir") = IIf(vrow("targetdir") = "", "", vrow("targetdir"))
            newRow("filetype") = IIf(vrow("filetype") = "", "", vrow("filetype"))
            newRow("filelocation") = IIf(vrow("filelocation") = "", "", vrow("filelocation"))
            newRow("productrelease") = IIf(vrow("productrelease") = "", "", vrow("productrelease"))
            newRow("contract") = IIf(vrow("contract") = "", "", vrow("contract"))
            newRow("attachmentdatetime") = IIf(vrow("attachmentdatetime") = "", "", vrow("attachmentdatetime"))
            newRow("version") = IIf(vrow("version") = "", "", vrow("version"))
            newRow("itemver") = vrow("itemver")
            newRow("targetdirprogression") = IIf(vrow("targetdirprogression") = "", "", vrow("targetdirprogression"))
            dsCleanup.Tables(0).Rows.Add(newRow)
            ' Unlike the runtime list, type 21 does not set bSQL here; only types 2 and 10 do.
            If vrow("filetype") = "2" Or vrow("filetype") = "10" Then
                bSQL = True
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & MyBase.GetType.Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, "", MyBase.ProductVersion)
        End Try
    End Sub

#End Region

End Class
