' Records a transaction audit trail in a frmTrxAudit window and fills message templates from data
' rows. One window is kept in c_fAudit and is created by whichever add method runs first while
' c_bDoAuditTrail is on. ShutDownAuditWindow discards that window, so the next add builds a fresh
' one. Whether auditing is on depends on the constructor used and on a per-user registry value
' read by GetRegistryValues. BuildStatusMessage does not use the window; it replaces bracketed
' column names with values from a DataRow.
Imports DevExpress.XtraEditors
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports DevExpress.Utils.Extensions

Public Class TrxTrace
    ''' <summary>
    ''' This is the single audit window shared by all the add methods. When it is Nothing or
    ''' disposed, the next add recreates it.
    ''' </summary>
    Dim c_fAudit As frmTrxAudit
    ''' <summary>
    ''' Every add method and ShowTrxAuditForm check this gate and do nothing while it is False.
    ''' </summary>
    Dim c_bDoAuditTrail As Boolean = False
    Dim c_sAuditTitle As String = "Transaction Audit List"
    Dim c_bSilentMode As Boolean = False


    ''' <summary>
    ''' Setting the field to Nothing after Dispose makes the add methods build a new window on their
    ''' next call instead of touching a disposed one.
    ''' </summary>
    Sub ShutDownAuditWindow()
        If IsNothing(c_fAudit) = False Then
            c_fAudit.Close()
            c_fAudit.Dispose()
            c_fAudit = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Reveals a window that silent mode kept hidden. It does nothing when auditing is off or the
    ''' window was never created or has been closed.
    ''' </summary>
    Sub ShowTrxAuditForm()
        If c_bDoAuditTrail AndAlso IsNothing(c_fAudit) = False AndAlso Not c_fAudit.IsDisposed Then
            c_fAudit.Show()
        End If

    End Sub

    WriteOnly Property DoAuditTrailOrderRide As Boolean
        Set(value As Boolean)
            c_bDoAuditTrail = True
        End Set
    End Property
    Sub AddStartUpValues(sQueryName As String, dtResults As DataTable)
        If c_bDoAuditTrail Then
            ' The audit window is created on first use, and again once it was shut down or closed.
            ' In silent mode it stays hidden until ShowTrxAuditForm is called.
            If IsNothing(c_fAudit) OrElse c_fAudit.IsDisposed Then
                c_fAudit = New frmTrxAudit
                c_fAudit.lblListName.Text = c_sAuditTitle
                If c_bSilentMode = False Then
                    c_fAudit.Show()
                End If
            End If
            ' The second tab page holds the startup values. Each call makes it visible, titles it
            ' with the query name and rebinds the grid to the new table.
            c_fAudit.XtraTabControl1.TabPages(1).PageVisible = True
            c_fAudit.XtraTabControl1.TabPages(1).Text = sQueryName

            c_fAudit.vgStartup.DataSource = dtResults
        End If
    End Sub
    Sub AddTextToAudit(iIndentLevel As Short, eImageType As frmTrxAudit.AuditImageType, sText As String, oSqlCommandObj As SqlCommand)
        If c_bDoAuditTrail Then
            If IsNothing(c_fAudit) OrElse c_fAudit.IsDisposed Then
                c_fAudit = New frmTrxAudit
                c_fAudit.lblListName.Text = c_sAuditTitle
                If c_bSilentMode = False Then
                    c_fAudit.Show()
                End If
            End If
            ' Padding to the current length plus the indent puts exactly iIndentLevel spaces in
            ' front, so "Saving" with indent 2 becomes "  Saving".
            sText = sText.PadLeft(sText.Length + iIndentLevel, " ")
            c_fAudit.AddAuditLine(eImageType, sText, oSqlCommandObj)
        End If

    End Sub

    Sub AddTextToAudit(iIndentLevel As Short, eImageType As frmTrxAudit.AuditImageType, sText As String)
        If c_bDoAuditTrail Then
            If IsNothing(c_fAudit) OrElse c_fAudit.IsDisposed Then
                c_fAudit = New frmTrxAudit
                c_fAudit.lblListName.Text = c_sAuditTitle
                If c_bSilentMode = False Then
                    c_fAudit.Show()
                End If
            End If
            sText = sText.PadLeft(sText.Length + iIndentLevel, " ")
            c_fAudit.AddAuditLine(eImageType, sText)
        End If
    End Sub


    ''' <summary>
    ''' The registry result replaces c_bDoAuditTrail, so it can switch off auditing that the
    ''' three-argument constructor just enabled. If the read throws, the current value is kept.
    ''' </summary>
    Private Sub GetRegistryValues()
        Try
            Dim oReg As New RegistryFunctions
            c_bDoAuditTrail = oReg.RegValue(Microsoft.Win32.RegistryHive.CurrentUser, "SOFTWARE\Fenbenex\Agility", "ShowTrxAudit", False, False, "")

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The filled message comes back through sRtnNewStatusMsg. It starts as the raw text and
    ''' becomes empty if an exception reaches the outer handler.
    ''' </summary>
    Function BuildStatusMessage(sRawMessage As String, ByVal drCurrentDataRow As DataRow, ByRef sRtnNewStatusMsg As String) As Integer
        Dim bContinue As Boolean = True
        Dim iCountOfTotalLoops As Short = 0
        Dim iStartPtr As Short = -1
        Dim iEndPtr As Short = -1
        Dim sOrigColName As String = ""
        Dim sCurrentValue As String = ""

        sRtnNewStatusMsg = sRawMessage

        Try
            '--  find brackets, strip field name out, swap out field name with value for the current record
            If sRawMessage.Trim <> "" Then
                ' Each pass replaces the first bracket pair. The counter caps the loop at 26
                ' passes, which also ends it when a bracketed name is not a column of the row and
                ' the same bracket keeps being found.
                Do While bContinue AndAlso iCountOfTotalLoops <= 25
                    '-- loop
                    iCountOfTotalLoops += 1
                    iStartPtr = InStr(sRawMessage, "[")
                    If iStartPtr > 0 Then
                        bContinue = True
                    Else
                        bContinue = False
                    End If
                    If bContinue = True Then
                        iEndPtr = InStr(sRawMessage, "]")
                        If iEndPtr > iStartPtr Then
                            ' InStr is 1-based, so iStartPtr is already the 0-based index just
                            ' after "[". For "Order [Id] done", "[" is at 7 and "]" at 10, giving
                            ' Substring(7, 2) = "Id". The rebuilt text is then "Order " + value +
                            ' " done".
                            sOrigColName = sRawMessage.Substring(iStartPtr, (iEndPtr - (iStartPtr + 1)))
                            If drCurrentDataRow.Table.Columns.Contains(sOrigColName) Then
                                sCurrentValue = drCurrentDataRow(sOrigColName).ToString
                                Try
                                    sRtnNewStatusMsg = sRawMessage.Substring(0, (iStartPtr - 1)) + sCurrentValue.Trim + sRawMessage.Substring(iEndPtr, (sRawMessage.Length - iEndPtr))
                                    sRawMessage = sRtnNewStatusMsg
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                Loop
            End If

        Catch ex As Exception
            sRtnNewStatusMsg = ""
        End Try
    End Function


    Sub New()
        GetRegistryValues()
    End Sub
    ''' <summary>
    ''' A blank title keeps the default caption.
    ''' </summary>
    Sub New(sTitle As String, bSilentMode As Boolean, bCheckRegistrySetting As Boolean)
        If sTitle.Trim <> "" Then
            c_sAuditTitle = sTitle
        End If
        c_bSilentMode = bSilentMode
        ' Auditing is switched on here, and the optional registry check below may turn it off
        ' again.
        c_bDoAuditTrail = True
        If bCheckRegistrySetting Then
            GetRegistryValues()
        End If

    End Sub
    Sub New(sTitle As String, bSilentMode As Boolean)
        If sTitle.Trim <> "" Then
            c_sAuditTitle = sTitle
        End If
        c_bSilentMode = bSilentMode
        GetRegistryValues()

    End Sub

End Class
