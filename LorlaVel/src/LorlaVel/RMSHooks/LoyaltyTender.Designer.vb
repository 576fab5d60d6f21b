Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoyaltyTender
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoyaltyTender))
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.sbFooter = New System.Windows.Forms.StatusStrip()
        Me.progbarStatus = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblTransAmount = New System.Windows.Forms.Label()
        Me.txtTransAmount = New System.Windows.Forms.TextBox()
        Me.lblLoyaltyAvailable = New System.Windows.Forms.Label()
        Me.txtLoyaltyAvailable = New System.Windows.Forms.TextBox()
        Me.lblLoyaltyApplied = New System.Windows.Forms.Label()
        Me.txtLoyaltyApplied = New System.Windows.Forms.TextBox()
        Me.errInvalidNumber = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        Me.sbFooter.SuspendLayout()
        CType(Me.errInvalidNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Enabled = False
        Me.btnApply.Location = New System.Drawing.Point(413, 71)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(117, 34)
        Me.btnApply.TabIndex = 7
        Me.btnApply.Text = "&Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(413, 111)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(117, 34)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(394, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(150, 52)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.BackColor = System.Drawing.Color.Transparent
        Me.lblInstructions.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.ForeColor = System.Drawing.Color.White
        Me.lblInstructions.Location = New System.Drawing.Point(33, 19)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(311, 14)
        Me.lblInstructions.TabIndex = 5
        Me.lblInstructions.Text = "Please set the amount of loyalty tender to apply."
        '
        'pnlHeader
        '
        Me.pnlHeader.BackgroundImage = CType(resources.GetObject("pnlHeader.BackgroundImage"), System.Drawing.Image)
        Me.pnlHeader.Controls.Add(Me.lblInstructions)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(544, 52)
        Me.pnlHeader.TabIndex = 0
        '
        'sbFooter
        '
        Me.sbFooter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progbarStatus, Me.lblStatus})
        Me.sbFooter.Location = New System.Drawing.Point(0, 211)
        Me.sbFooter.Name = "sbFooter"
        Me.sbFooter.Size = New System.Drawing.Size(544, 22)
        Me.sbFooter.TabIndex = 9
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
        'lblTransAmount
        '
        Me.lblTransAmount.AutoSize = True
        Me.lblTransAmount.Location = New System.Drawing.Point(55, 86)
        Me.lblTransAmount.Name = "lblTransAmount"
        Me.lblTransAmount.Size = New System.Drawing.Size(162, 14)
        Me.lblTransAmount.TabIndex = 1
        Me.lblTransAmount.Text = "Current transaction amount:"
        '
        'txtTransAmount
        '
        Me.txtTransAmount.BackColor = System.Drawing.SystemColors.Info
        Me.txtTransAmount.Location = New System.Drawing.Point(235, 83)
        Me.txtTransAmount.Name = "txtTransAmount"
        Me.txtTransAmount.ReadOnly = True
        Me.txtTransAmount.Size = New System.Drawing.Size(130, 22)
        Me.txtTransAmount.TabIndex = 2
        Me.txtTransAmount.TabStop = False
        Me.txtTransAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLoyaltyAvailable
        '
        Me.lblLoyaltyAvailable.AutoSize = True
        Me.lblLoyaltyAvailable.Location = New System.Drawing.Point(55, 114)
        Me.lblLoyaltyAvailable.Name = "lblLoyaltyAvailable"
        Me.lblLoyaltyAvailable.Size = New System.Drawing.Size(132, 14)
        Me.lblLoyaltyAvailable.TabIndex = 3
        Me.lblLoyaltyAvailable.Text = "Available loyalty dollars:"
        '
        'txtLoyaltyAvailable
        '
        Me.txtLoyaltyAvailable.BackColor = System.Drawing.SystemColors.Info
        Me.txtLoyaltyAvailable.Location = New System.Drawing.Point(235, 111)
        Me.txtLoyaltyAvailable.Name = "txtLoyaltyAvailable"
        Me.txtLoyaltyAvailable.ReadOnly = True
        Me.txtLoyaltyAvailable.Size = New System.Drawing.Size(130, 22)
        Me.txtLoyaltyAvailable.TabIndex = 4
        Me.txtLoyaltyAvailable.TabStop = False
        Me.txtLoyaltyAvailable.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLoyaltyApplied
        '
        Me.lblLoyaltyApplied.AutoSize = True
        Me.lblLoyaltyApplied.Location = New System.Drawing.Point(55, 142)
        Me.lblLoyaltyApplied.Name = "lblLoyaltyApplied"
        Me.lblLoyaltyApplied.Size = New System.Drawing.Size(134, 14)
        Me.lblLoyaltyApplied.TabIndex = 5
        Me.lblLoyaltyApplied.Text = "Loyalty dollars to apply:"
        '
        'txtLoyaltyApplied
        '
        Me.txtLoyaltyApplied.Location = New System.Drawing.Point(235, 139)
        Me.txtLoyaltyApplied.Name = "txtLoyaltyApplied"
        Me.txtLoyaltyApplied.Size = New System.Drawing.Size(130, 22)
        Me.txtLoyaltyApplied.TabIndex = 6
        Me.txtLoyaltyApplied.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'errInvalidNumber
        '
        Me.errInvalidNumber.ContainerControl = Me
        '
        'LoyaltyTender
        '
        Me.AcceptButton = Me.btnApply
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(544, 233)
        Me.Controls.Add(Me.txtLoyaltyApplied)
        Me.Controls.Add(Me.lblLoyaltyApplied)
        Me.Controls.Add(Me.txtLoyaltyAvailable)
        Me.Controls.Add(Me.lblLoyaltyAvailable)
        Me.Controls.Add(Me.txtTransAmount)
        Me.Controls.Add(Me.lblTransAmount)
        Me.Controls.Add(Me.sbFooter)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(550, 200)
        Me.Name = "LoyaltyTender"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "lorlaVel -  Loyalty Tender"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.sbFooter.ResumeLayout(False)
        Me.sbFooter.PerformLayout()
        CType(Me.errInvalidNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents sbFooter As System.Windows.Forms.StatusStrip
    Friend WithEvents progbarStatus As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTransAmount As System.Windows.Forms.Label
    Friend WithEvents txtTransAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblLoyaltyAvailable As System.Windows.Forms.Label
    Friend WithEvents txtLoyaltyAvailable As System.Windows.Forms.TextBox
    Friend WithEvents lblLoyaltyApplied As System.Windows.Forms.Label
    Friend WithEvents txtLoyaltyApplied As System.Windows.Forms.TextBox
    Friend WithEvents errInvalidNumber As System.Windows.Forms.ErrorProvider
End Class
End Namespace
