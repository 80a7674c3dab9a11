<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFeedback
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFeedback))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.btnFeedbackNo = New DevExpress.XtraEditors.SimpleButton()
        Me.btnFeedbackYes = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageEdit1 = New DevExpress.XtraEditors.PictureEdit()
        CType(Me.ImageEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(96, 23)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Thank You!"
        '
        'LabelControl2
        '
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl2.Location = New System.Drawing.Point(12, 41)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(260, 26)
        Me.LabelControl2.TabIndex = 1
        Me.LabelControl2.Text = "We appreciate your time for providing us feedback and allowing us to improve your" &
    " experience."
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(55, 107)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(195, 13)
        Me.LabelControl3.TabIndex = 2
        Me.LabelControl3.Text = "Is this computer your production server?"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(55, 88)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(78, 13)
        Me.LabelControl4.TabIndex = 6
        Me.LabelControl4.Text = "Question 1 of 1:"
        '
        'btnFeedbackNo
        '
        Me.btnFeedbackNo.Image = My.Resources.Resources._1385_Disable_16x16_72
        Me.btnFeedbackNo.Location = New System.Drawing.Point(151, 142)
        Me.btnFeedbackNo.Name = "btnFeedbackNo"
        Me.btnFeedbackNo.Size = New System.Drawing.Size(75, 23)
        Me.btnFeedbackNo.TabIndex = 4
        Me.btnFeedbackNo.Text = "No"
        '
        'btnFeedbackYes
        '
        Me.btnFeedbackYes.Image = My.Resources.Resources._109_AllAnnotations_Default_16x16_72
        Me.btnFeedbackYes.Location = New System.Drawing.Point(59, 142)
        Me.btnFeedbackYes.Name = "btnFeedbackYes"
        Me.btnFeedbackYes.Size = New System.Drawing.Size(75, 23)
        Me.btnFeedbackYes.TabIndex = 3
        Me.btnFeedbackYes.Text = "Yes"
        '
        'ImageEdit1
        '
        Me.ImageEdit1.EditValue = My.Resources.Resources.PendingRequest_32x32_72
        Me.ImageEdit1.Location = New System.Drawing.Point(12, 88)
        Me.ImageEdit1.Margin = New System.Windows.Forms.Padding(0)
        Me.ImageEdit1.Name = "ImageEdit1"
        Me.ImageEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ImageEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.ImageEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ImageEdit1.Size = New System.Drawing.Size(40, 40)
        Me.ImageEdit1.TabIndex = 7
        Me.ImageEdit1.TabStop = True
        '
        'frmFeedback
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 180)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.btnFeedbackNo)
        Me.Controls.Add(Me.btnFeedbackYes)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.ImageEdit1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFeedback"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FenbeNex - Feedback"
        CType(Me.ImageEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnFeedbackYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFeedbackNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageEdit1 As DevExpress.XtraEditors.PictureEdit
End Class
