''' <summary>
''' Tools > Set Debug Flags: the flags of DebugOptions.ini through cDebugFlagsClone. Load ticks the
''' flags that are on in the file; Save writes every flag as ticked and rebuilds the file.
''' </summary>
Public Class frmDebug

    Private m_oDebugFlags As New cDebugFlagsClone

    Private Sub frmDebug_Load(sender As Object, e As EventArgs) Handles Me.Load
        With m_oDebugFlags
            clbFlags.Items.Add("Connection", .DebugConnection.GetValueOrDefault)
            clbFlags.Items.Add("Printing", .DebugPrinting.GetValueOrDefault)
            clbFlags.Items.Add("PP4 Confirm Shipping", .DebugPP4ConfirmShip.GetValueOrDefault)
            clbFlags.Items.Add("Agility Trx Designer", .DebugAgilityTrxDesign.GetValueOrDefault)
            clbFlags.Items.Add("Agility Trx Form", .DebugAgilityTrxForm.GetValueOrDefault)
            clbFlags.Items.Add("Distribution Center Check", .DebugDistributionCenterCheck.GetValueOrDefault)
        End With
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Dim sErrMsg As String = ""
        With m_oDebugFlags
            ' The order is the order Load added the items in.
            .DebugConnection = clbFlags.GetItemChecked(0)
            .DebugPrinting = clbFlags.GetItemChecked(1)
            .DebugPP4ConfirmShip = clbFlags.GetItemChecked(2)
            .DebugAgilityTrxDesign = clbFlags.GetItemChecked(3)
            .DebugAgilityTrxForm = clbFlags.GetItemChecked(4)
            .DebugDistributionCenterCheck = clbFlags.GetItemChecked(5)
            If .SaveSettings(sErrMsg) <> 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, sErrMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End With
        Me.Close()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

End Class
