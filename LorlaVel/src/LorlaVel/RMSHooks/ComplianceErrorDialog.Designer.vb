Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComplianceErrorDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBypass = New System.Windows.Forms.Button
        Me.lblWarning = New System.Windows.Forms.Label
        Me.ttComplianceError = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbFailures = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(434, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 40)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnBypass
        '
        Me.btnBypass.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.btnBypass.Location = New System.Drawing.Point(434, 58)
        Me.btnBypass.Name = "btnBypass"
        Me.btnBypass.Size = New System.Drawing.Size(102, 40)
        Me.btnBypass.TabIndex = 1
        Me.btnBypass.Text = "Bypass"
        Me.btnBypass.UseVisualStyleBackColor = True
        Me.btnBypass.Visible = False
        '
        'lblWarning
        '
        Me.lblWarning.AutoSize = True
        Me.lblWarning.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(12, 24)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(244, 23)
        Me.lblWarning.TabIndex = 2
        Me.lblWarning.Text = "Shipping Compliance failure"
        '
        'lbFailures
        '
        Me.lbFailures.FormattingEnabled = True
        Me.lbFailures.ItemHeight = 16
        Me.lbFailures.Location = New System.Drawing.Point(16, 58)
        Me.lbFailures.Name = "lbFailures"
        Me.lbFailures.Size = New System.Drawing.Size(395, 132)
        Me.lbFailures.TabIndex = 3
        '
        'ComplianceErrorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(548, 373)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbFailures)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.btnBypass)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ComplianceErrorDialog"
        Me.Text = "Compliance Alert"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBypass As System.Windows.Forms.Button
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents ttComplianceError As System.Windows.Forms.ToolTip
    Friend WithEvents lbFailures As System.Windows.Forms.ListBox
End Class
End Namespace
