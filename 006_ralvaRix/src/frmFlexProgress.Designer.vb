<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFlexProgress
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbUpdate = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblUpdate = New DevExpress.XtraEditors.LabelControl()
        CType(Me.pbUpdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbUpdate
        '
        Me.pbUpdate.Location = New System.Drawing.Point(10, 24)
        Me.pbUpdate.Name = "pbUpdate"
        Me.pbUpdate.Properties.Step = 1
        Me.pbUpdate.Size = New System.Drawing.Size(331, 18)
        Me.pbUpdate.TabIndex = 0
        '
        'lblUpdate
        '
        Me.lblUpdate.Location = New System.Drawing.Point(12, 5)
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(66, 13)
        Me.lblUpdate.TabIndex = 1
        Me.lblUpdate.Text = "LabelControl1"
        '
        'frmFlexProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 49)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblUpdate)
        Me.Controls.Add(Me.pbUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFlexProgress"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.pbUpdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbUpdate As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblUpdate As DevExpress.XtraEditors.LabelControl
End Class
