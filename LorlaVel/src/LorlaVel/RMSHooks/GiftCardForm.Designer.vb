Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GiftCardForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GiftCardForm))
        Me.txtAmount = New System.Windows.Forms.TextBox
        Me.lblAmount = New System.Windows.Forms.Label
        Me.txtCardNumber = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.GiftCardProgress = New System.Windows.Forms.ProgressBar
        Me.lblProgress = New System.Windows.Forms.Label
        Me.GiftCardWorker = New System.ComponentModel.BackgroundWorker
        Me.Separator1 = New LorlaVel.Controls.Line
        Me.Separator3 = New LorlaVel.Controls.Line
        Me.toolStrip = New LorlaVel.Controls.CustomToolStrip
        Me.btnBalance = New System.Windows.Forms.ToolStripButton
        Me.btnActivate = New System.Windows.Forms.ToolStripButton
        Me.btnIncrement = New System.Windows.Forms.ToolStripButton
        Me.btnRedeem = New System.Windows.Forms.ToolStripButton
        Me.toolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAmount
        '
        Me.txtAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAmount.Location = New System.Drawing.Point(145, 170)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(97, 26)
        Me.txtAmount.TabIndex = 3
        Me.txtAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAmount
        '
        Me.lblAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmount.Location = New System.Drawing.Point(12, 173)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(127, 18)
        Me.lblAmount.TabIndex = 29
        Me.lblAmount.Text = "Amount:"
        Me.lblAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCardNumber
        '
        Me.txtCardNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtCardNumber.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCardNumber.Location = New System.Drawing.Point(145, 138)
        Me.txtCardNumber.Name = "txtCardNumber"
        Me.txtCardNumber.Size = New System.Drawing.Size(198, 26)
        Me.txtCardNumber.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 141)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 18)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Gift Card Number:"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(12, 282)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(96, 27)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = "&Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(250, 282)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 27)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(146, 282)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(96, 27)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Location = New System.Drawing.Point(19, 80)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(324, 32)
        Me.lblDescription.TabIndex = 37
        Me.lblDescription.Text = "Swipe or enter card"
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(12, 62)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(100, 16)
        Me.lblTitle.TabIndex = 36
        Me.lblTitle.Text = "Check Balance"
        '
        'GiftCardProgress
        '
        Me.GiftCardProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GiftCardProgress.Enabled = False
        Me.GiftCardProgress.Location = New System.Drawing.Point(58, 231)
        Me.GiftCardProgress.Name = "GiftCardProgress"
        Me.GiftCardProgress.Size = New System.Drawing.Size(243, 23)
        Me.GiftCardProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.GiftCardProgress.TabIndex = 40
        Me.GiftCardProgress.Visible = False
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(55, 212)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(74, 13)
        Me.lblProgress.TabIndex = 41
        Me.lblProgress.Text = "Progress Text"
        Me.lblProgress.Visible = False
        '
        'GiftCardWorker
        '
        Me.GiftCardWorker.WorkerReportsProgress = True
        Me.GiftCardWorker.WorkerSupportsCancellation = True
        '
        'Separator1
        '
        Me.Separator1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Separator1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Separator1.Location = New System.Drawing.Point(12, 115)
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Size = New System.Drawing.Size(331, 10)
        Me.Separator1.TabIndex = 39
        Me.Separator1.Text = "Separator1"
        '
        'Separator3
        '
        Me.Separator3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Separator3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Separator3.Location = New System.Drawing.Point(0, 270)
        Me.Separator3.Name = "Separator3"
        Me.Separator3.Size = New System.Drawing.Size(360, 10)
        Me.Separator3.TabIndex = 38
        Me.Separator3.Text = "Separator3"
        '
        'toolStrip
        '
        Me.toolStrip.BackgroundImage = CType(resources.GetObject("toolStrip.BackgroundImage"), System.Drawing.Image)
        Me.toolStrip.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnBalance, Me.btnActivate, Me.btnIncrement, Me.btnRedeem})
        Me.toolStrip.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip.Name = "toolStrip"
        Me.toolStrip.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.toolStrip.Size = New System.Drawing.Size(358, 49)
        Me.toolStrip.TabIndex = 15
        Me.toolStrip.Text = "toolStrip"
        '
        'btnBalance
        '
        Me.btnBalance.AutoSize = False
        Me.btnBalance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBalance.ForeColor = System.Drawing.Color.White
        Me.btnBalance.Image = My.Resources.Resources.trends
        Me.btnBalance.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnBalance.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBalance.Name = "btnBalance"
        Me.btnBalance.Padding = New System.Windows.Forms.Padding(0, 1, 4, 0)
        Me.btnBalance.Size = New System.Drawing.Size(65, 42)
        Me.btnBalance.Text = "Balance"
        Me.btnBalance.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBalance.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBalance.ToolTipText = "Check the current balance of a gift card"
        '
        'btnActivate
        '
        Me.btnActivate.AutoSize = False
        Me.btnActivate.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivate.ForeColor = System.Drawing.Color.White
        Me.btnActivate.Image = My.Resources.Resources.trends
        Me.btnActivate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnActivate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.btnActivate.Size = New System.Drawing.Size(65, 42)
        Me.btnActivate.Text = "Activate"
        Me.btnActivate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnActivate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnActivate.ToolTipText = "Activate a gift card"
        '
        'btnIncrement
        '
        Me.btnIncrement.AutoSize = False
        Me.btnIncrement.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIncrement.ForeColor = System.Drawing.Color.White
        Me.btnIncrement.Image = My.Resources.Resources.trends
        Me.btnIncrement.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnIncrement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnIncrement.Name = "btnIncrement"
        Me.btnIncrement.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.btnIncrement.Size = New System.Drawing.Size(65, 42)
        Me.btnIncrement.Text = "Increment"
        Me.btnIncrement.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnIncrement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnIncrement.ToolTipText = "Credit additional funds to the gift card"
        '
        'btnRedeem
        '
        Me.btnRedeem.AutoSize = False
        Me.btnRedeem.ForeColor = System.Drawing.Color.White
        Me.btnRedeem.Image = My.Resources.Resources.trends
        Me.btnRedeem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRedeem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRedeem.Name = "btnRedeem"
        Me.btnRedeem.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.btnRedeem.Size = New System.Drawing.Size(65, 42)
        Me.btnRedeem.Text = "Redeem"
        Me.btnRedeem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnRedeem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'GiftCardForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(358, 321)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.GiftCardProgress)
        Me.Controls.Add(Me.Separator1)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.Separator3)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtAmount)
        Me.Controls.Add(Me.lblAmount)
        Me.Controls.Add(Me.txtCardNumber)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.toolStrip)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GiftCardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BeldaVex Gift Card Processing"
        Me.toolStrip.ResumeLayout(False)
        Me.toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents toolStrip As LorlaVel.Controls.CustomToolStrip
    Friend WithEvents btnActivate As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBalance As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnIncrement As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents txtCardNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Separator3 As LorlaVel.Controls.Line
    Friend WithEvents btnRedeem As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Separator1 As LorlaVel.Controls.Line
    Friend WithEvents GiftCardProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents GiftCardWorker As System.ComponentModel.BackgroundWorker
End Class
End Namespace
