<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaitForm1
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
        Me.lblCaption = New DevExpress.XtraEditors.LabelControl()
        Me.lblDescription = New DevExpress.XtraEditors.LabelControl()
        Me.prgWait = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Appearance.Options.UseFont = True
        Me.lblCaption.Location = New System.Drawing.Point(14, 12)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(90, 16)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Please Wait"
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(14, 34)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblDescription.TabIndex = 1
        Me.lblDescription.Text = "Loading ..."
        '
        'prgWait
        '
        Me.prgWait.Location = New System.Drawing.Point(14, 56)
        Me.prgWait.MarqueeAnimationSpeed = 30
        Me.prgWait.Name = "prgWait"
        Me.prgWait.Size = New System.Drawing.Size(218, 14)
        Me.prgWait.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.prgWait.TabIndex = 2
        '
        'WaitForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(246, 82)
        Me.ControlBox = False
        Me.Controls.Add(Me.prgWait)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "WaitForm1"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents prgWait As System.Windows.Forms.ProgressBar
End Class
