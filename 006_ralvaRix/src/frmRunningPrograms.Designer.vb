<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRunningPrograms
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lstPrograms = New System.Windows.Forms.ListBox()
        Me.btRetry = New System.Windows.Forms.Button()
        Me.btContinue = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(360, 32)
        Me.lblInfo.Text = "These programs are running and will be updated. Please close them, then press Retry."
        '
        'lstPrograms
        '
        Me.lstPrograms.Location = New System.Drawing.Point(12, 44)
        Me.lstPrograms.Name = "lstPrograms"
        Me.lstPrograms.Size = New System.Drawing.Size(360, 134)
        Me.lstPrograms.TabIndex = 0
        '
        'btRetry
        '
        Me.btRetry.Location = New System.Drawing.Point(196, 188)
        Me.btRetry.Name = "btRetry"
        Me.btRetry.Size = New System.Drawing.Size(85, 26)
        Me.btRetry.TabIndex = 1
        Me.btRetry.Text = "&Retry"
        '
        'btContinue
        '
        Me.btContinue.Location = New System.Drawing.Point(287, 188)
        Me.btContinue.Name = "btContinue"
        Me.btContinue.Size = New System.Drawing.Size(85, 26)
        Me.btContinue.TabIndex = 2
        Me.btContinue.Text = "&Continue"
        '
        'frmRunningPrograms
        '
        Me.AcceptButton = Me.btRetry
        Me.ClientSize = New System.Drawing.Size(384, 226)
        Me.Controls.Add(Me.btContinue)
        Me.Controls.Add(Me.btRetry)
        Me.Controls.Add(Me.lstPrograms)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRunningPrograms"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Running Programs"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lstPrograms As System.Windows.Forms.ListBox
    Friend WithEvents btRetry As System.Windows.Forms.Button
    Friend WithEvents btContinue As System.Windows.Forms.Button
End Class
