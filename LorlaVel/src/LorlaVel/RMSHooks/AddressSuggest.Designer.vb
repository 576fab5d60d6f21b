Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressSuggest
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
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblCurrentAddress = New System.Windows.Forms.Label
        Me.txtCurrentAddress = New System.Windows.Forms.TextBox
        Me.lblProposedAddress = New System.Windows.Forms.Label
        Me.txtProposedAddress = New System.Windows.Forms.TextBox
        Me.cbUpdateCustomer = New System.Windows.Forms.CheckBox
        Me.lblWarning = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAccept.Location = New System.Drawing.Point(434, 12)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(102, 40)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(434, 58)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 40)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblCurrentAddress
        '
        Me.lblCurrentAddress.AutoSize = True
        Me.lblCurrentAddress.Location = New System.Drawing.Point(35, 70)
        Me.lblCurrentAddress.Name = "lblCurrentAddress"
        Me.lblCurrentAddress.Size = New System.Drawing.Size(101, 16)
        Me.lblCurrentAddress.TabIndex = 3
        Me.lblCurrentAddress.Text = "Current Address"
        '
        'txtCurrentAddress
        '
        Me.txtCurrentAddress.Location = New System.Drawing.Point(152, 70)
        Me.txtCurrentAddress.Multiline = True
        Me.txtCurrentAddress.Name = "txtCurrentAddress"
        Me.txtCurrentAddress.ReadOnly = True
        Me.txtCurrentAddress.Size = New System.Drawing.Size(241, 84)
        Me.txtCurrentAddress.TabIndex = 4
        '
        'lblProposedAddress
        '
        Me.lblProposedAddress.AutoSize = True
        Me.lblProposedAddress.Location = New System.Drawing.Point(35, 160)
        Me.lblProposedAddress.Name = "lblProposedAddress"
        Me.lblProposedAddress.Size = New System.Drawing.Size(111, 16)
        Me.lblProposedAddress.TabIndex = 4
        Me.lblProposedAddress.Text = "Proposed Address"
        '
        'txtProposedAddress
        '
        Me.txtProposedAddress.Location = New System.Drawing.Point(152, 160)
        Me.txtProposedAddress.Multiline = True
        Me.txtProposedAddress.Name = "txtProposedAddress"
        Me.txtProposedAddress.ReadOnly = True
        Me.txtProposedAddress.Size = New System.Drawing.Size(241, 84)
        Me.txtProposedAddress.TabIndex = 5
        '
        'cbUpdateCustomer
        '
        Me.cbUpdateCustomer.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cbUpdateCustomer.Checked = True
        Me.cbUpdateCustomer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbUpdateCustomer.Location = New System.Drawing.Point(38, 266)
        Me.cbUpdateCustomer.Name = "cbUpdateCustomer"
        Me.cbUpdateCustomer.Size = New System.Drawing.Size(319, 20)
        Me.cbUpdateCustomer.TabIndex = 6
        Me.cbUpdateCustomer.Text = "Update customer record with proposed address."
        Me.cbUpdateCustomer.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cbUpdateCustomer.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWarning.Location = New System.Drawing.Point(26, 16)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(367, 28)
        Me.lblWarning.TabIndex = 7
        Me.lblWarning.Text = "Label1"
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AddressSuggest
        '
        Me.AcceptButton = Me.btnAccept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(550, 298)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cbUpdateCustomer)
        Me.Controls.Add(Me.txtProposedAddress)
        Me.Controls.Add(Me.lblProposedAddress)
        Me.Controls.Add(Me.txtCurrentAddress)
        Me.Controls.Add(Me.lblCurrentAddress)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAccept)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "AddressSuggest"
        Me.Text = "Address Correction"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblCurrentAddress As System.Windows.Forms.Label
    Friend WithEvents txtCurrentAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblProposedAddress As System.Windows.Forms.Label
    Friend WithEvents txtProposedAddress As System.Windows.Forms.TextBox
    Friend WithEvents cbUpdateCustomer As System.Windows.Forms.CheckBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
End Class
End Namespace
