Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyCoupons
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpCoupons = New System.Windows.Forms.GroupBox()
        Me.findButton = New System.Windows.Forms.Button()
        Me.codeTextBox = New System.Windows.Forms.TextBox()
        Me.codeLabel = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.gbApplied = New System.Windows.Forms.GroupBox()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.lbApplied = New System.Windows.Forms.ListBox()
        Me.statusBar = New System.Windows.Forms.StatusStrip()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpCoupons.SuspendLayout()
        Me.gbApplied.SuspendLayout()
        Me.statusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(313, 261)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 36)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(406, 261)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 34)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpCoupons
        '
        Me.grpCoupons.Controls.Add(Me.findButton)
        Me.grpCoupons.Controls.Add(Me.codeTextBox)
        Me.grpCoupons.Controls.Add(Me.codeLabel)
        Me.grpCoupons.Controls.Add(Me.btnApply)
        Me.grpCoupons.Location = New System.Drawing.Point(12, 13)
        Me.grpCoupons.Name = "grpCoupons"
        Me.grpCoupons.Size = New System.Drawing.Size(481, 76)
        Me.grpCoupons.TabIndex = 0
        Me.grpCoupons.TabStop = False
        Me.grpCoupons.Text = "Available Coupons"
        '
        'findButton
        '
        Me.findButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.findButton.Location = New System.Drawing.Point(388, 21)
        Me.findButton.Name = "findButton"
        Me.findButton.Size = New System.Drawing.Size(87, 36)
        Me.findButton.TabIndex = 3
        Me.findButton.Text = "Find"
        Me.findButton.UseVisualStyleBackColor = True
        '
        'codeTextBox
        '
        Me.codeTextBox.Location = New System.Drawing.Point(109, 29)
        Me.codeTextBox.Name = "codeTextBox"
        Me.codeTextBox.Size = New System.Drawing.Size(180, 22)
        Me.codeTextBox.TabIndex = 1
        '
        'codeLabel
        '
        Me.codeLabel.AutoSize = True
        Me.codeLabel.Location = New System.Drawing.Point(18, 32)
        Me.codeLabel.Name = "codeLabel"
        Me.codeLabel.Size = New System.Drawing.Size(85, 14)
        Me.codeLabel.TabIndex = 0
        Me.codeLabel.Text = "Coupon Code:"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Enabled = False
        Me.btnApply.Location = New System.Drawing.Point(295, 21)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(87, 36)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'gbApplied
        '
        Me.gbApplied.Controls.Add(Me.btnRemoveAll)
        Me.gbApplied.Controls.Add(Me.btnRemove)
        Me.gbApplied.Controls.Add(Me.lbApplied)
        Me.gbApplied.Location = New System.Drawing.Point(12, 95)
        Me.gbApplied.Name = "gbApplied"
        Me.gbApplied.Size = New System.Drawing.Size(481, 160)
        Me.gbApplied.TabIndex = 8
        Me.gbApplied.TabStop = False
        Me.gbApplied.Text = "Applied Coupons"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveAll.Enabled = False
        Me.btnRemoveAll.Location = New System.Drawing.Point(388, 63)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(87, 36)
        Me.btnRemoveAll.TabIndex = 2
        Me.btnRemoveAll.Text = "Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(388, 21)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(87, 36)
        Me.btnRemove.TabIndex = 1
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'lbApplied
        '
        Me.lbApplied.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbApplied.FormattingEnabled = True
        Me.lbApplied.ItemHeight = 14
        Me.lbApplied.Location = New System.Drawing.Point(8, 21)
        Me.lbApplied.Name = "lbApplied"
        Me.lbApplied.Size = New System.Drawing.Size(374, 130)
        Me.lbApplied.TabIndex = 0
        '
        'statusBar
        '
        Me.statusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progressBar, Me.statusLabel})
        Me.statusBar.Location = New System.Drawing.Point(0, 321)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(509, 22)
        Me.statusBar.TabIndex = 9
        Me.statusBar.Text = "statusStrip1"
        '
        'progressBar
        '
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(100, 16)
        Me.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.progressBar.Visible = False
        '
        'statusLabel
        '
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(0, 17)
        Me.statusLabel.Visible = False
        '
        'ApplyCoupons
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(509, 343)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.gbApplied)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpCoupons)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ApplyCoupons"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "lorlaVel Apply Coupons"
        Me.grpCoupons.ResumeLayout(False)
        Me.grpCoupons.PerformLayout()
        Me.gbApplied.ResumeLayout(False)
        Me.statusBar.ResumeLayout(False)
        Me.statusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpCoupons As System.Windows.Forms.GroupBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents gbApplied As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lbApplied As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents findButton As System.Windows.Forms.Button
    Friend WithEvents codeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents codeLabel As System.Windows.Forms.Label
    Private WithEvents statusBar As System.Windows.Forms.StatusStrip
    Private WithEvents progressBar As System.Windows.Forms.ToolStripProgressBar
    Private WithEvents statusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
End Namespace
