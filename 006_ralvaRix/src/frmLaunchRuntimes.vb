Imports System.Data.SqlClient
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Fenbenex
Imports Fenbenex.ImageCommon
Imports Fenbenex.DatatypeUtilities

''' <summary>
''' Downloads and installs each file listed in the first table of dsEXE, showing per-row progress in
''' the gvFiles grid bound to that same table. The Shown handler starts the bwUpdate worker, whose
''' DoWork runs UpdateFiles; UpdateFiles and GetFileFromServer reach the UI only through
''' ReportProgress codes, which bwUpdate_ProgressChanged turns into grid changes, with the shared
''' iComplete field holding either -1 or the byte count of the current download. bRunning is set
''' before the worker starts and cleared when it finishes or fails, and FormClosing refuses to close
''' while it is True. The bNonAccelerated flag chooses between streaming through a temp folder with
''' byte progress and a direct download without it, and Load uses the same flag to hide grid column
''' 1.
''' </summary>
Public Class frmLaunchRuntimes

	''' <summary>
	''' Used only by LaunchFileType8, which hands type-8 files to its ProcessFile method.
	''' </summary>
	Dim pCls_Shell As Cls_Shell

	''' <summary>
	''' Must be assigned before the form loads: Load binds Tables(0) to the grid and UpdateFiles
	''' walks the same rows, reading grid values by the loop index, so table row order and grid row
	''' handles have to match.
	''' </summary>
	Public dsEXE As DataSet
	''' <summary>
	''' -1 tells ProgressChanged that a reported index starts a new row; a value of 0 or more is the
	''' number of bytes read so far for the row being downloaded.
	''' </summary>
	Dim iComplete As Integer = 0
	''' <summary>
	''' Holds the ContentLength of the current HTTP response in GetFileFromServer.
	''' </summary>
	Dim iCurrentDownloadSize As Integer = 0
	Dim pStr_EnvUserName As String = Environment.UserName
	''' <summary>
	''' Rewritten for every row by GetFileType through its ByRef argument, then read by both
	''' download paths, the file read-back and the installer launch.
	''' </summary>
	Dim sTargetDir As String = ""
	''' <summary>
	''' Passed to ReportError by the worker-side methods; sContract also prefixes the first key
	''' given to SetFileDateTime.
	''' </summary>
	Public sRelease As String = ""
	Public sContract As String = ""
	''' <summary>
	''' Guards FormClosing; True from Shown until the worker ends or an error or finish code
	''' arrives.
	''' </summary>
	Dim bRunning As Boolean = False
	''' <summary>
	''' Drive-relative path with no trailing backslash, set in New; callers prepend pStr_WinDrive
	''' and add the backslash before the file name.
	''' </summary>
	Dim m_sProgramFilesTempPath As String = String.Empty

	''' <summary>
	''' Runs on the worker thread; bRunning is cleared after UpdateFiles returns by any route,
	''' including its early Exit Sub paths, so the user can close the form afterwards.
	''' </summary>
	Private Sub bwUpdate_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwUpdate.DoWork
		UpdateFiles()
		bRunning = False
	End Sub

	''' <summary>
	''' Decodes the progress codes: -1 is an error whose text is in UserState, 0 and 1 to 999 are
	''' grid row handles, 1000 finishes the last row, and 2000 closes the form. For row codes,
	''' iComplete decides the meaning: below zero the row is starting, otherwise iComplete is
	''' written to the row's status progress bar.
	''' </summary>
	Private Sub bwUpdate_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bwUpdate.ProgressChanged

		Try
			' Clearing bRunning first lets the user close the form after acknowledging the error.
			If e.ProgressPercentage = -1 Then
				XtraMessageBox.Show(Me, e.UserState.ToString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
				bRunning = False
				bwUpdate.CancelAsync()
			ElseIf e.ProgressPercentage = 0 Then
				' Row 0 has no previous row to finish, so it only gets the updating icon and
				' focus.
				If iComplete < 0 Then
					gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", ImageList1.Images(5))
					gvFiles.SetRowCellValue(e.ProgressPercentage, "ver", "Updating")
					gvFiles.FocusedRowHandle = e.ProgressPercentage
				Else
					gvFiles.SetRowCellValue(e.ProgressPercentage, "status", iComplete)
				End If
			ElseIf e.ProgressPercentage < 1000 Then
				If iComplete < 0 Then
					gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "ver", "Complete")
					gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "icon", ImageList1.Images(0))
					gvFiles.SetRowCellValue(e.ProgressPercentage - 1, "status", Int32.MaxValue)

					gvFiles.SetRowCellValue(e.ProgressPercentage, "icon", ImageList1.Images(5))
					gvFiles.SetRowCellValue(e.ProgressPercentage, "ver", "Updating")
					gvFiles.FocusedRowHandle = e.ProgressPercentage
				Else
					gvFiles.SetRowCellValue(e.ProgressPercentage, "status", iComplete)
				End If
			ElseIf e.ProgressPercentage = 1000 Then
				gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "ver", "Complete")
				gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "icon", ImageList1.Images(0))
				gvFiles.SetRowCellValue(gvFiles.RowCount - 1, "status", Int32.MaxValue)

			ElseIf e.ProgressPercentage = 2000 Then
				bRunning = False
				Me.Close()
			End If
		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End Try

	End Sub

	''' <summary>
	''' Gives each status cell its own progress bar editor, created on each call, scaled to that
	''' row's bytesize. Maximum is an Integer, so the size is clamped first: a bytesize of
	''' 3,000,000,000 gives a Maximum of 2,147,483,647.
	''' </summary>
	Private Sub gvFiles_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles gvFiles.CustomRowCellEdit
		Try
			If e.Column.FieldName = "status" Then
				Dim stdProgress As RepositoryItemProgressBar = New RepositoryItemProgressBar()

				e.RepositoryItem = stdProgress
				stdProgress.ShowTitle = True
				stdProgress.BorderStyle = BorderStyles.NoBorder
				stdProgress.Maximum = CInt(Math.Min(CLng(gvFiles.GetRowCellValue(e.RowHandle, "bytesize")), CLng(Integer.MaxValue)))
				stdProgress.Minimum = 0
				' 262144 bytes is 256 KiB per step; the cell value is set directly elsewhere, so
				' this only matters if a step is performed.
				stdProgress.Step = 262144
			End If
		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try
	End Sub

	''' <summary>
	''' Shown fires after Load, so the grid is already bound when UpdateFiles reads bytesize from
	''' it; bRunning is set before the worker starts so the close guard is active at once.
	''' </summary>
	Private Sub frmLaunchRuntimes_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		bRunning = True
		bwUpdate.RunWorkerAsync()
	End Sub

	''' <summary>
	''' Any close attempt, including the window's close button, is cancelled while the worker is
	''' running; the -1 and 2000 progress handlers clear bRunning before the user or the code closes
	''' the form.
	''' </summary>
	Private Sub frmLaunchRuntimes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		Try
			If bRunning = True Then
				XtraMessageBox.Show(Me, "Please wait to close this window until the update is finished.", Me.Text, vbOKOnly, MessageBoxIcon.Exclamation)
				e.Cancel = True
			End If
		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try
	End Sub

	''' <summary>
	''' A failure here, such as dsEXE being Nothing, is shown and reported but the form still opens.
	''' </summary>
	Private Sub frmLaunchRuntimes_Load(sender As Object, e As EventArgs) Handles Me.Load

		Try
			gcFiles.DataSource = dsEXE.Tables(0)

			' Column 1 is hidden for the direct download path, which reports no byte progress.
			If bNonAccelerated = True Then
				gvFiles.Columns(1).Visible = False
			Else
				gvFiles.Columns(1).Visible = True
			End If

		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try

	End Sub

	''' <summary>
	''' Only relabels and disables the pressed button; launching is done in btLaunchEXE_MouseUp.
	''' </summary>
	Private Sub btLaunchEXE_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
		Try
			e.Button.Caption = "Installed"
			e.Button.Enabled = False

		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try

	End Sub

	''' <summary>
	''' Maps the mouse position to a grid row and launches that row's file when its FileType is "6"
	''' or "8"; other types are ignored. A missing row or null cell throws and is reported by the
	''' Catch.
	''' </summary>
	Private Sub btLaunchEXE_MouseUp(sender As Object, e As MouseEventArgs)
		Try
			' Y is shifted down 18 pixels before hit-testing the grid.
			Dim hi As GridHitInfo = gvFiles.CalcHitInfo(e.X, e.Y + 18)

			If gvFiles.GetRowCellValue(hi.RowHandle, "FileType").ToString.Trim = "6" Then
				LaunchFileType6(gvFiles.GetRowCellValue(hi.RowHandle, "FileName").ToString.Trim)
			ElseIf gvFiles.GetRowCellValue(hi.RowHandle, "FileType").ToString.Trim = "8" Then
				LaunchFileType8(gvFiles.GetRowCellValue(hi.RowHandle, "FileName").ToString.Trim)
			End If

		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try
	End Sub

	''' <summary>
	''' InitializeComponent must run first, since the Catch uses Me.Text and the form as the message
	''' box owner.
	''' </summary>
	Public Sub New()
		Try
			InitializeComponent()

			' On a 64-bit system the temp folder sits under the x86 Program Files directory.
			If DLLRegister.g_b64BitDetected = True Then
				m_sProgramFilesTempPath = "\Program Files (x86)\FenbeNex\Updater\Temp"
			Else
				m_sProgramFilesTempPath = "\Program Files\FenbeNex\Updater\Temp"
			End If
		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, vbNewLine & "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try
	End Sub


	''' <summary>
	''' The name is run as the whole command line, and Wait = True blocks the calling thread until
	''' the started process exits.
	''' </summary>
	Public Sub LaunchFileType6(ByVal sFileName As String)

		Try
			Shell(sFileName, AppWinStyle.NormalFocus, True)
		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try

	End Sub

	''' <summary>
	''' ProcessFile gets file type 8 and fills sRtnMsg; only a False result shows that message.
	''' </summary>
	Public Sub LaunchFileType8(ByVal sFileName As String)
		Dim sRtnMsg As String = ""

		Try
			If pCls_Shell.ProcessFile(8, sFileName, sRtnMsg) = False Then
				XtraMessageBox.Show(Me, "<.Shell Run problem>: " & vbNewLine & vbNewLine & sRtnMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try
	End Sub

	''' <summary>
	''' For each row in order: report the row start, resolve and create the target folder, register
	''' the row, download the file, read it back, stamp dates, store it through
	''' UpdateProductUpdaterTable, then run it and wait. A registration or date failure ends the
	''' whole run with Exit Sub, skipping code 2000 so the form stays open; an exception is reported
	''' and sent to the UI as code -1.
	''' </summary>
	Public Sub UpdateFiles()

		Dim cn As SqlConnection
		Dim iLoop As Integer
		Dim sOutput As String = ""
		Dim iLengthOfFile As Integer, iRtn As Integer
		Dim ssError As String = ""
		Dim imgbytes As Byte()
		Dim sContractAdditional As String = ""
		Dim bAdditionalEXE As Boolean = False
		Dim bytFile As Byte()
		Dim sLocation As String = ""
		Dim iCheck As Integer = 0

		Try
			iLoop = 0
			' Starts in row-start mode so the first ReportProgress(0) marks row 0 as updating.
			iComplete = -1

			For Each drEXE As DataRow In dsEXE.Tables(0).Rows

				bwUpdate.ReportProgress(iLoop)

				sLocation = drEXE.Item("filelocation")

				sOutput = drEXE.Item("item").ToString

				' "SAP" is passed as vVer, the subfolder GetFileType appends for some target
				' types; sTargetDir is written through the ByRef argument.
				GetFileType(drEXE.Item("FileType").ToString, drEXE.Item("targetdir").ToString, drEXE.Item("filelocation").ToString, "SAP", sExactRoot, pStr_EnvUserName, pStr_WinDrive, sTargetDir)

				If Not Directory.Exists(sTargetDir) Then
					Directory.CreateDirectory(sTargetDir)
				End If

				cn = New SqlConnection

				' Read from the grid by loop index, relying on the grid rows being in table order.
				iLengthOfFile = gvFiles.GetRowCellValue(iLoop, "bytesize")

				' The row is registered before downloading and again in UpdateProductUpdaterTable
				' after a successful download; a non-zero result here stops every remaining row.
				If CreateIteminwsProductUpdater(drEXE.Item("item").ToString.Trim, drEXE.Item("attachmentdatetime").ToString.Trim, drEXE.Item("version"), drEXE.Item("register"), drEXE.Item("targetdir"), drEXE("targetdirprogression"), drEXE("contract"), drEXE("filelocation"), drEXE("filetype"), ssError) <> 0 Then
					XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ssError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ssError, ssError, Me.ProductVersion)
					Exit Sub
				End If

				' Streaming path: the file goes to the temp folder first and GetFileFromServer
				' copies it to sTargetDir.
				If bNonAccelerated = False Then

					If Not Directory.Exists(pStr_WinDrive & m_sProgramFilesTempPath) Then
						Directory.CreateDirectory(pStr_WinDrive & m_sProgramFilesTempPath)
					End If
					If File.Exists(pStr_WinDrive & m_sProgramFilesTempPath & drEXE.Item("item").ToString.Trim) Then
						File.Delete(pStr_WinDrive & m_sProgramFilesTempPath & "\" & drEXE.Item("item").ToString.Trim)
					End If

					' FileMode.Create truncates any existing temp file; GetFileFromServer closes
					' this stream when the download completes.
					Dim fs = New FileStream(pStr_WinDrive & m_sProgramFilesTempPath & "\" & drEXE.Item("item").ToString.Trim, FileMode.Create, FileAccess.Write)

					iRtn = GetFileFromServer(drEXE, iLoop, sLocation, imgbytes, iLengthOfFile, cn, fs)

				Else
					iRtn = GetFileFromServerNonAccelerated(drEXE, ssError)
				End If

				' Both download paths return 0 on success and -1 when the user cancels or the
				' download fails.
				If iRtn = 0 Then
					' Reads the installed file back into bytFile so UpdateProductUpdaterTable can
					' store its bytes.
					Dim fInfo As New IO.FileInfo(sTargetDir & "\" & sOutput)
					Dim numBytes As Long
					Using fStream As System.IO.FileStream = fInfo.OpenRead()
						numBytes = fStream.Length

						If numBytes > 0 Then
							ReDim bytFile(numBytes - 1)
							fStream.Read(bytFile, 0, numBytes)
							fStream.Flush()
							fStream.Close()
						End If
					End Using

					cn.Close()
					' Back to row-start mode so the next row's first report is treated as a new
					' row, not a byte count.
					iComplete = -1

					sContractAdditional = drEXE.Item("filelocation").ToString.Trim
					bAdditionalEXE = False

					' Example with sContract "C1" and item "a.exe": location "w" gives the key
					' "C1a.exew"; FileType "S" gives "C1a.exeS" here and then "a.exeS" in the
					' second SetFileDateTime call.
					If drEXE.Item("FileType") = "S" Or drEXE.Item("FileType") = "M" Then
						sContractAdditional = drEXE.Item("FileType").ToString.Trim
						bAdditionalEXE = True
					End If

					If SetFileDateTime(sContract & drEXE.Item("item") & sContractAdditional, drEXE.Item("attachmentdatetime"), ssError) <> 0 Then
						XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ssError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ssError, ssError, Me.ProductVersion)
						Exit Sub
					End If

					Call UpdateProductUpdaterTable(drEXE, bytFile)

					If bAdditionalEXE = True Then
						If SetFileDateTime(drEXE.Item("item").ToString.Trim & sContractAdditional, drEXE.Item("attachmentdatetime"), ssError) <> 0 Then
							XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ssError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ssError, ssError, Me.ProductVersion)
							Exit Sub
						End If
					Else
						If SetFileDateTime(drEXE.Item("item"), drEXE.Item("attachmentdatetime"), ssError) <> 0 Then
							XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ssError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ssError, ssError, Me.ProductVersion)
							Exit Sub
						End If
					End If

					' .MSI files run through msiexec with a full user interface; anything else
					' runs directly. Both quote the path and wait, so the worker blocks until the
					' installer exits and rows install one at a time.
					If drEXE.Item("item").ToString.ToUpper.Trim.EndsWith(".MSI") Then
						Dim sFullFileName As String = String.Empty
						sFullFileName = "msiexec.exe /i " & Chr(34) & sTargetDir & "\" & drEXE.Item("item").ToString.Trim & Chr(34) & " /qf "

						Shell(sFullFileName, AppWinStyle.NormalFocus, True)
					Else
						Shell(Chr(34) & sTargetDir & "\" & drEXE.Item("item").ToString.Trim & Chr(34), AppWinStyle.NormalFocus, True)
					End If
				Else
						' Shown when a download returns non-zero; the loop carries on with the
						' next row.
						XtraMessageBox.Show(Me, "Unable to download file [" & drEXE.Item("item").ToString.Trim & "]. Please check your network, Firewall/Filtering rules and try again." & vbNewLine & vbNewLine & "Rule: Allow" & vbNewLine & "Remote Address: updaterm10.fenbenex.com" & vbNewLine & "Protocol: TCP" & vbNewLine & "Port: 80", "Error: Firewall/Filtering", MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If

				' Advances on success and failure alike so iLoop stays equal to the grid row
				' handle of the next row.
				iLoop = iLoop + 1

			Next

			' Reached only when every row passed without an early exit; code 2000 clears bRunning
			' and closes the form.
			bwUpdate.ReportProgress(2000)

		Catch ex As Exception
			' Runs on the worker thread, so the message text is carried by code -1 to
			' ProgressChanged, which shows it on the UI thread.
			ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.ToString, ssError, Me.ProductVersion)
			bwUpdate.ReportProgress(-1, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Registers the row again, then stores the downloaded bytes with UpdateAttachment under type
	''' "r" and the row's contract, using "ES" or "Prog" according to sMacVersion. Failures are
	''' shown and reported here and not returned, so UpdateFiles carries on.
	''' </summary>
	Public Sub UpdateProductUpdaterTable(ByVal row As DataRow, ByVal Attachment As Byte())
		Dim strError As String = ""

		Try
			If CreateIteminwsProductUpdater(row.Item("item").ToString.Trim, row.Item("attachmentdatetime").ToString.Trim, row.Item("version"), row.Item("register"), row.Item("targetdir"), row.Item("targetdirprogression"), row.Item("contract"), row.Item("filelocation"), row.Item("filetype"), strError) <> 0 Then
				XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & strError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & strError, strError, Me.ProductVersion)
				Exit Sub
			End If

			Dim vAttachmentType As String = row("filetype")
			If sMacVersion = "ES" Then
				If UpdateAttachment(row.Item("item").ToString.Trim, "r", row("contract"), "ES", Attachment, False, strError) <> 0 Then
					XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & strError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & strError, strError, Me.ProductVersion)
					Exit Sub
				End If
			Else
				If UpdateAttachment(row.Item("item").ToString.Trim, "r", row("contract"), "Prog", Attachment, False, strError) <> 0 Then
					XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & strError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					ReportError(sCompany, sContract, sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & strError, strError, Me.ProductVersion)
					Exit Sub
				End If
			End If

		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), strError, Me.ProductVersion)
		End Try
	End Sub


	''' <summary>
	''' Streams the HTTP response for one row into fs, reporting the byte count after every chunk,
	''' then copies the temp file into sTargetDir and deletes the temp copy. Any exception asks
	''' Retry or Cancel: Cancel returns -1, Retry closes the response stream, rewinds fs and repeats
	''' the whole request. Returns 0 once a pass completes.
	''' </summary>
	Public Function GetFileFromServer(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer As Byte(), ByVal AttachmentSize As Long, ByVal cn As SqlConnection, ByVal fs As FileStream) As Short
		Dim ssError As String = ""
		Dim objStream As Stream = Nothing
		Dim sPath As String = String.Empty

		Do
			Try
				Dim request As System.Net.HttpWebRequest
				' The request path is built from g_sUpdateURL and the item name with ".zip"
				' appended; the bytes are saved under the bare item name.
				request = System.Net.WebRequest.Create("https://updaterm10.fenbenex.com/Download/" & g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip")
				request.KeepAlive = False
				request.Method = "GET"

				Dim response As System.Net.HttpWebResponse = request.GetResponse()
				objStream = response.GetResponseStream()
				iCurrentDownloadSize = response.ContentLength
				bwUpdate.ReportProgress(0)

				' The buffer holds the whole response (ContentLength + 1 elements, VB's upper
				' bound), and each read lands at offset intTotalBytesRead, the same offset written
				' to fs.
				Dim buffer(response.ContentLength) As Byte

				Dim intSize As Integer = 65500
				Dim intTotalBytesRead As Integer = 0
				Dim intBytesToRead As Integer = -1

				'TOTAL FILE BYTES - LOOP
				Do While intBytesToRead <> 0
					If (response.ContentLength - intTotalBytesRead) < intSize Then
						intBytesToRead = objStream.Read(buffer, intTotalBytesRead, response.ContentLength - intTotalBytesRead)
					Else
						intBytesToRead = objStream.Read(buffer, intTotalBytesRead, intSize)
					End If
					fs.Write(buffer, intTotalBytesRead, intBytesToRead)

					intTotalBytesRead += intBytesToRead
					' The byte count goes to iComplete before the row index is reported, so
					' ProgressChanged writes it to the row's status bar.
					iComplete = intTotalBytesRead
					bwUpdate.ReportProgress(iLoop)
				Loop

				objStream.Close()

				' fs is closed before File.Copy so the temp file is complete and free to copy and
				' delete; the copy overwrites any existing target.
				fs.Close()

				File.Copy(pStr_WinDrive & m_sProgramFilesTempPath & "\" & row.Item("item").ToString.Trim, sTargetDir & "\" & row.Item("item").ToString.Trim, True)
				File.Delete(pStr_WinDrive & m_sProgramFilesTempPath & "\" & row.Item("item").ToString.Trim)


			Catch ex As Exception
				Select Case XtraMessageBox.Show(Me, "Failed to download file [" & row.Item("item").ToString.Trim & "]" & vbNewLine & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.RetryCancel, MessageBoxIcon.Question)
					Case System.Windows.Forms.DialogResult.Cancel
						ReportError(g_sCompany, g_sContract, g_sRelease, vbNewLine & "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString() & vbNewLine & "User pressed cancel button.", ssError, Me.ProductVersion)
						Return -1
					Case System.Windows.Forms.DialogResult.Retry
						If objStream IsNot Nothing Then objStream.Close()
						' Rewinding lets the next attempt overwrite the partial download from the
						' start; Continue Do repeats the request and Exit Do leaves after success.
						fs.Position = 0
				End Select
				Continue Do
			End Try
			Exit Do
		Loop
		Return 0
	End Function

	''' <summary>
	''' Downloads straight into sTargetDir with WebClient and no progress reports. Returns 0, or -1
	''' with the message and stack trace in sRtnErr.
	''' </summary>
	Public Function GetFileFromServerNonAccelerated(ByVal row As DataRow, ByRef sRtnErr As String) As Short
		Try
			Dim iResult As Short = 0

			Dim client As New System.Net.WebClient

			client.DownloadFile("https://updaterm10.fenbenex.com/Download/" & g_sUpdateURL & "/" & row.Item("item").ToString.Trim & ".zip", sTargetDir & "\" & row.Item("item").ToString.Trim)

		Catch ex As Exception
			sRtnErr = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
			Return -1
		End Try
		Return 0

	End Function

	''' <summary>
	''' Fetches the file bytes from Start.Proxy.GetFile by contract, release and itemcode, then
	''' writes them to sTargetDir with CreateFile.
	''' </summary>
	Public Sub GetFileFromServerNonAcceleratedBAK(ByVal row As DataRow, ByVal iLoop As Integer, ByVal sFileLocation As String, ByVal localpointer As Byte(), ByVal AttachmentSize As Long, ByVal cn As SqlConnection, ByVal fs As FileStream)

		Dim sErrorMsg As String = ""
		Dim FileContents As Byte()

		Try
			FileContents = Start.Proxy.GetFile(sContract, sRelease, row.Item("itemcode"))

			CreateFile(sErrorMsg, sTargetDir & "\" & row.Item("item").ToString.Trim, FileContents)

		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), sErrorMsg, Me.ProductVersion)
		End Try
	End Sub

	''' <summary>
	''' Writes the bytes to the full file path given as sTargetDir, a parameter that hides the field
	''' of the same name, replacing any existing file. Returns True on success, or for error number
	''' 57 with the exact user-mapped-section message; other number-57 errors set vMsg, anything
	''' else is shown and reported, and both return False.
	''' </summary>
	Private Function CreateFile(ByRef vMsg As String, ByVal sTargetDir As String, ByVal sAttachment As Byte()) As Boolean

		vMsg = ""

		Try

			Dim fs = New FileStream(sTargetDir, FileMode.Create, FileAccess.Write)
			fs.Write(sAttachment, 0, sAttachment.Length)
			fs.Flush()
			fs.Close()


		Catch ex As Exception
			If Err.Number = 57 Then
				If ex.Message.Trim = "The requested operation cannot be performed on a file with a user-mapped section open." Then
					Return True
				Else
					vMsg = "Cannot Copy File:" & vbCr & ex.Message
				End If
			Else
				XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Dim ssError As String = ""
				ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
			End If
			Return False
		End Try

		Return True

	End Function

	''' <summary>
	''' Resolves a row's target folder into vTargetDir. An empty target gives
	''' Application.StartupPath for type "11", otherwise vRoot. A target starting with two
	''' backslashes has them replaced by vDrive, with "\SAP\Flex" added for type 3, nothing added
	''' for types 1 and 10 or locations w and p, and "\" &amp; vVer added otherwise, except under
	''' \\inetpub, which is never extended. A non-empty target without a leading backslash goes
	''' under vRoot; anything else is used as is.
	''' </summary>
	Private Sub GetFileType(ByVal vFileType As String, ByVal vOriginalTarget As String, ByVal vLocation As String, ByVal vVer As String, ByVal vRoot As String, ByVal vUserName As String, ByVal vDrive As String, ByRef vTargetDir As String)
		Dim iX86 As Integer = 0

		Try

			' DBNull.Value.ToString gives the same empty string that the caller's ToString
			' produces for a null targetdir.
			If vOriginalTarget = DBNull.Value.ToString Then

				If vFileType = "11" Then
					vTargetDir = Application.StartupPath
				Else
					vTargetDir = vRoot
				End If

			ElseIf Strings.Left(vOriginalTarget, 2) = "\\" Then
				If Mid(vOriginalTarget.ToString.Trim, 1, 9) <> "\\inetpub" Then 'so long as the targetdir of the file is not the iinetpub website (meaning its not a .asp page)
					If vFileType = "3" Then
						vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\" & vVer & "\Flex"
					ElseIf (vFileType = "1" Or vFileType = "10") Then
						vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
					ElseIf vLocation = "w" Or vLocation = "p" Then
						vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
					Else
						vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2) & "\" & vVer
					End If
				Else
					vTargetDir = vDrive & Strings.Right(vOriginalTarget, vOriginalTarget.Length - 2)
				End If

			ElseIf vOriginalTarget <> "" And Mid(vOriginalTarget, 1, 1) <> "\" Then
				vTargetDir = vRoot & "\" & vOriginalTarget
			Else
				vTargetDir = vOriginalTarget
			End If

			' The first "Program Files" is replaced on 64-bit systems: in "C:\Program Files\App"
			' InStr finds 4, Mid keeps "C:\", and from position 17 keeps "\App", giving
			' "C:\Program Files (x86)\App".
			If g_b64BitDetected = True Then
				iX86 = InStr(vTargetDir.ToUpper, "PROGRAM FILES", CompareMethod.Text)
				If iX86 <> 0 Then
					vTargetDir = Mid(vTargetDir, 1, (iX86 - 1)) & "Program Files (x86)" & Mid(vTargetDir, iX86 + 13, Len(vTargetDir))
				End If
			End If

		Catch ex As Exception
			XtraMessageBox.Show(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Dim ssError As String = ""
			ReportError(g_sCompany, g_sContract, g_sRelease, "Class: " & Me.GetType.Name & " Method: " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & vbNewLine & "Error: " & ex.Message & vbNewLine & "Stack Trace: " & ex.StackTrace.ToString(), ssError, Me.ProductVersion)
		End Try

	End Sub


End Class
