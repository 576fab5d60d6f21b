Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailRegistration
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailRegistration))
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblEmailAddress = New System.Windows.Forms.Label
        Me.clbGroups = New System.Windows.Forms.CheckedListBox
        Me.btnSkip = New System.Windows.Forms.Button
        Me.sbFooter = New System.Windows.Forms.StatusStrip
        Me.progbarStatus = New System.Windows.Forms.ToolStripProgressBar
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pnlHeader = New System.Windows.Forms.Panel
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.lblJoinGroup = New System.Windows.Forms.Label
        Me.pnlQuickSet = New System.Windows.Forms.Panel
        Me.lblQuickSet = New System.Windows.Forms.Label
        Me.btnQuickSetMore = New System.Windows.Forms.Button
        Me.sbFooter.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        Me.pnlQuickSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Location = New System.Drawing.Point(262, 73)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(263, 22)
        Me.txtEmailAddress.TabIndex = 2
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(533, 73)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(117, 34)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(533, 113)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(117, 34)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblEmailAddress
        '
        Me.lblEmailAddress.AutoSize = True
        Me.lblEmailAddress.Location = New System.Drawing.Point(171, 76)
        Me.lblEmailAddress.Name = "lblEmailAddress"
        Me.lblEmailAddress.Size = New System.Drawing.Size(85, 14)
        Me.lblEmailAddress.TabIndex = 1
        Me.lblEmailAddress.Text = "Email Address:"
        '
        'clbGroups
        '
        Me.clbGroups.CheckOnClick = True
        Me.clbGroups.FormattingEnabled = True
        Me.clbGroups.Location = New System.Drawing.Point(262, 113)
        Me.clbGroups.Name = "clbGroups"
        Me.clbGroups.Size = New System.Drawing.Size(263, 140)
        Me.clbGroups.TabIndex = 4
        '
        'btnSkip
        '
        Me.btnSkip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSkip.Location = New System.Drawing.Point(533, 113)
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.Size = New System.Drawing.Size(117, 54)
        Me.btnSkip.TabIndex = 6
        Me.btnSkip.Text = "S&kip and Continue with Sale"
        Me.btnSkip.UseVisualStyleBackColor = True
        Me.btnSkip.Visible = False
        '
        'sbFooter
        '
        Me.sbFooter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progbarStatus, Me.lblStatus})
        Me.sbFooter.Location = New System.Drawing.Point(143, 314)
        Me.sbFooter.Name = "sbFooter"
        Me.sbFooter.Size = New System.Drawing.Size(519, 22)
        Me.sbFooter.TabIndex = 8
        Me.sbFooter.Text = "StatusStrip1"
        '
        'progbarStatus
        '
        Me.progbarStatus.Name = "progbarStatus"
        Me.progbarStatus.Size = New System.Drawing.Size(100, 16)
        Me.progbarStatus.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.progbarStatus.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        Me.lblStatus.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(369, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(150, 52)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'pnlHeader
        '
        Me.pnlHeader.BackgroundImage = CType(resources.GetObject("pnlHeader.BackgroundImage"), System.Drawing.Image)
        Me.pnlHeader.Controls.Add(Me.lblInstructions)
        Me.pnlHeader.Controls.Add(Me.PictureBox1)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(143, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(519, 52)
        Me.pnlHeader.TabIndex = 0
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.BackColor = System.Drawing.Color.Transparent
        Me.lblInstructions.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.ForeColor = System.Drawing.Color.White
        Me.lblInstructions.Location = New System.Drawing.Point(28, 18)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(307, 14)
        Me.lblInstructions.TabIndex = 0
        Me.lblInstructions.Text = "Please enter the Email address for this customer."
        '
        'lblJoinGroup
        '
        Me.lblJoinGroup.AutoSize = True
        Me.lblJoinGroup.Location = New System.Drawing.Point(171, 113)
        Me.lblJoinGroup.Name = "lblJoinGroup"
        Me.lblJoinGroup.Size = New System.Drawing.Size(74, 14)
        Me.lblJoinGroup.TabIndex = 3
        Me.lblJoinGroup.Text = "Join Groups:"
        '
        'pnlQuickSet
        '
        Me.pnlQuickSet.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlQuickSet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlQuickSet.Controls.Add(Me.lblQuickSet)
        Me.pnlQuickSet.Controls.Add(Me.btnQuickSetMore)
        Me.pnlQuickSet.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlQuickSet.Location = New System.Drawing.Point(0, 0)
        Me.pnlQuickSet.Name = "pnlQuickSet"
        Me.pnlQuickSet.Size = New System.Drawing.Size(143, 336)
        Me.pnlQuickSet.TabIndex = 11
        '
        'lblQuickSet
        '
        Me.lblQuickSet.AutoSize = True
        Me.lblQuickSet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblQuickSet.Location = New System.Drawing.Point(12, 18)
        Me.lblQuickSet.Name = "lblQuickSet"
        Me.lblQuickSet.Size = New System.Drawing.Size(116, 14)
        Me.lblQuickSet.TabIndex = 12
        Me.lblQuickSet.Text = "Customer Quick-Set"
        '
        'btnQuickSetMore
        '
        Me.btnQuickSetMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuickSetMore.Location = New System.Drawing.Point(8, 286)
        Me.btnQuickSetMore.Name = "btnQuickSetMore"
        Me.btnQuickSetMore.Size = New System.Drawing.Size(117, 34)
        Me.btnQuickSetMore.TabIndex = 6
        Me.btnQuickSetMore.Text = "&More"
        Me.btnQuickSetMore.UseVisualStyleBackColor = True
        Me.btnQuickSetMore.Visible = False
        '
        'EmailRegistration
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(662, 336)
        Me.Controls.Add(Me.lblJoinGroup)
        Me.Controls.Add(Me.sbFooter)
        Me.Controls.Add(Me.clbGroups)
        Me.Controls.Add(Me.lblEmailAddress)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.Controls.Add(Me.btnSkip)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlQuickSet)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(550, 325)
        Me.Name = "EmailRegistration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "lorlaVel -  Email Auto-Registration"
        Me.sbFooter.ResumeLayout(False)
        Me.sbFooter.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlQuickSet.ResumeLayout(False)
        Me.pnlQuickSet.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblEmailAddress As System.Windows.Forms.Label
    Friend WithEvents clbGroups As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents sbFooter As System.Windows.Forms.StatusStrip
    Friend WithEvents progbarStatus As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblJoinGroup As System.Windows.Forms.Label
    Friend WithEvents pnlQuickSet As System.Windows.Forms.Panel
    Friend WithEvents btnQuickSetMore As System.Windows.Forms.Button
    Friend WithEvents lblQuickSet As System.Windows.Forms.Label
End Class
End Namespace
