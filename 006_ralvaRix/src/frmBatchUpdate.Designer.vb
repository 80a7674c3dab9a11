<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchUpdate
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblCurrent = New System.Windows.Forms.Label()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.lblClickHere = New System.Windows.Forms.Label()
        Me.txtWhatsNewLink = New System.Windows.Forms.LinkLabel()
        Me.btYes = New DevExpress.XtraEditors.SimpleButton()
        Me.btNo = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFiles = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkConfirm = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkConfirm.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(54, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "The build you are updating to is different than your current build."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.QuestionII
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'lblCurrent
        '
        Me.lblCurrent.AutoSize = True
        Me.lblCurrent.Location = New System.Drawing.Point(54, 47)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(73, 13)
        Me.lblCurrent.TabIndex = 6
        Me.lblCurrent.Text = "Current Build:"
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.Location = New System.Drawing.Point(54, 73)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(57, 13)
        Me.lblNew.TabIndex = 7
        Me.lblNew.Text = "New Build:"
        '
        'lblClickHere
        '
        Me.lblClickHere.AutoSize = True
        Me.lblClickHere.Location = New System.Drawing.Point(54, 99)
        Me.lblClickHere.Name = "lblClickHere"
        Me.lblClickHere.Size = New System.Drawing.Size(200, 13)
        Me.lblClickHere.TabIndex = 8
        Me.lblClickHere.Text = "Click here to see what's new in Build 544"
        '
        'txtWhatsNewLink
        '
        Me.txtWhatsNewLink.AutoSize = True
        Me.txtWhatsNewLink.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.txtWhatsNewLink.Location = New System.Drawing.Point(54, 113)
        Me.txtWhatsNewLink.Name = "txtWhatsNewLink"
        Me.txtWhatsNewLink.Size = New System.Drawing.Size(121, 13)
        Me.txtWhatsNewLink.TabIndex = 9
        Me.txtWhatsNewLink.TabStop = True
        Me.txtWhatsNewLink.Text = "What's New in Build 544"
        '
        'btYes
        '
        Me.btYes.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btYes.Location = New System.Drawing.Point(182, 262)
        Me.btYes.Name = "btYes"
        Me.btYes.Size = New System.Drawing.Size(83, 26)
        Me.btYes.TabIndex = 0
        Me.btYes.Text = "Yes"
        '
        'btNo
        '
        Me.btNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btNo.Location = New System.Drawing.Point(271, 262)
        Me.btNo.Name = "btNo"
        Me.btNo.Size = New System.Drawing.Size(83, 26)
        Me.btNo.TabIndex = 10
        Me.btNo.Text = "No"
        '
        'lblFiles
        '
        Me.lblFiles.AutoSize = True
        Me.lblFiles.Location = New System.Drawing.Point(54, 141)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.Size = New System.Drawing.Size(216, 13)
        Me.lblFiles.TabIndex = 11
        Me.lblFiles.Text = "There are 10 files that need to be updated."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(54, 167)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(407, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Update Information has been placed on the clipboard and can be pasted into excel." &
    ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(54, 193)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(183, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Would you like to update these files?"
        '
        'chkConfirm
        '
        Me.chkConfirm.EditValue = True
        Me.chkConfirm.Location = New System.Drawing.Point(57, 221)
        Me.chkConfirm.Name = "chkConfirm"
        Me.chkConfirm.Properties.Caption = "Confirm update to this major release version"
        Me.chkConfirm.Size = New System.Drawing.Size(404, 20)
        Me.chkConfirm.TabIndex = 15
        Me.chkConfirm.Visible = False
        '
        'frmBatchUpdate
        '
        Me.AcceptButton = Me.btYes
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 302)
        Me.Controls.Add(Me.chkConfirm)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblFiles)
        Me.Controls.Add(Me.btYes)
        Me.Controls.Add(Me.btNo)
        Me.Controls.Add(Me.txtWhatsNewLink)
        Me.Controls.Add(Me.lblClickHere)
        Me.Controls.Add(Me.lblNew)
        Me.Controls.Add(Me.lblCurrent)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmBatchUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Updated Build"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkConfirm.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents lblCurrent As Label
    Friend WithEvents lblNew As Label
    Friend WithEvents lblClickHere As Label
    Friend WithEvents txtWhatsNewLink As LinkLabel
    Private WithEvents btYes As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFiles As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents chkConfirm As DevExpress.XtraEditors.CheckEdit
End Class
