Namespace LorlaVel.RMSHooks
<Global.System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RMSConfig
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
		Me.ChkClearHooks = New System.Windows.Forms.CheckBox()
		Me.chkCustomWindow = New System.Windows.Forms.CheckBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.cbLorlaVelHooks = New System.Windows.Forms.CheckBox()
		Me.cbDirector = New System.Windows.Forms.CheckBox()
		Me.cbCustomerView = New System.Windows.Forms.CheckBox()
		Me.cbDiscounts = New System.Windows.Forms.CheckBox()
		Me.cbShipping = New System.Windows.Forms.CheckBox()
		Me.cbLoyaltyTender = New System.Windows.Forms.CheckBox()
		Me.cbEmailRegistration = New System.Windows.Forms.CheckBox()
		Me.Line3D1 = New LorlaVel.Controls.Line3D()
		Me.btnAdvanced = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'ChkClearHooks
		'
		Me.ChkClearHooks.AutoSize = True
		Me.ChkClearHooks.Location = New System.Drawing.Point(35, 266)
		Me.ChkClearHooks.Name = "ChkClearHooks"
		Me.ChkClearHooks.Size = New System.Drawing.Size(187, 17)
		Me.ChkClearHooks.TabIndex = 11
		Me.ChkClearHooks.Text = "Remove ALL existing RMS Hooks"
		Me.ChkClearHooks.UseVisualStyleBackColor = True
		'
		'chkCustomWindow
		'
		Me.chkCustomWindow.AutoSize = True
		Me.chkCustomWindow.Checked = True
		Me.chkCustomWindow.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkCustomWindow.Location = New System.Drawing.Point(35, 288)
		Me.chkCustomWindow.Name = "chkCustomWindow"
		Me.chkCustomWindow.Size = New System.Drawing.Size(212, 17)
		Me.chkCustomWindow.TabIndex = 6
		Me.chkCustomWindow.Text = "Install Customized RMS Status Window"
		Me.chkCustomWindow.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(244, 51)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Select the lorlaVel POS Connector for RMS modules you would like to use."
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.Location = New System.Drawing.Point(50, 326)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 23)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(131, 326)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'cbLorlaVelHooks
		'
		Me.cbLorlaVelHooks.AutoSize = True
		Me.cbLorlaVelHooks.Checked = True
		Me.cbLorlaVelHooks.CheckState = System.Windows.Forms.CheckState.Checked
		Me.cbLorlaVelHooks.Location = New System.Drawing.Point(35, 243)
		Me.cbLorlaVelHooks.Name = "cbLorlaVelHooks"
		Me.cbLorlaVelHooks.Size = New System.Drawing.Size(125, 17)
		Me.cbLorlaVelHooks.TabIndex = 14
		Me.cbLorlaVelHooks.Text = "Enable lorlaVel hooks"
		Me.cbLorlaVelHooks.UseVisualStyleBackColor = True
		'
		'cbDirector
		'
		Me.cbDirector.AutoSize = True
		Me.cbDirector.Location = New System.Drawing.Point(35, 53)
		Me.cbDirector.Name = "cbDirector"
		Me.cbDirector.Size = New System.Drawing.Size(133, 17)
		Me.cbDirector.TabIndex = 15
		Me.cbDirector.Text = "Enable Director Button"
		Me.cbDirector.UseVisualStyleBackColor = True
		'
		'cbCustomerView
		'
		Me.cbCustomerView.AutoSize = True
		Me.cbCustomerView.Location = New System.Drawing.Point(35, 76)
		Me.cbCustomerView.Name = "cbCustomerView"
		Me.cbCustomerView.Size = New System.Drawing.Size(136, 17)
		Me.cbCustomerView.TabIndex = 16
		Me.cbCustomerView.Text = "Enable POS Connector"
		Me.cbCustomerView.UseVisualStyleBackColor = True
		'
		'cbDiscounts
		'
		Me.cbDiscounts.AutoSize = True
		Me.cbDiscounts.Location = New System.Drawing.Point(35, 99)
		Me.cbDiscounts.Name = "cbDiscounts"
		Me.cbDiscounts.Size = New System.Drawing.Size(145, 17)
		Me.cbDiscounts.TabIndex = 17
		Me.cbDiscounts.Text = "Enable Discount Preview"
		Me.cbDiscounts.UseVisualStyleBackColor = True
		'
		'cbShipping
		'
		Me.cbShipping.AutoSize = True
		Me.cbShipping.Location = New System.Drawing.Point(35, 122)
		Me.cbShipping.Name = "cbShipping"
		Me.cbShipping.Size = New System.Drawing.Size(103, 17)
		Me.cbShipping.TabIndex = 18
		Me.cbShipping.Text = "Enable Shipping"
		Me.cbShipping.UseVisualStyleBackColor = True
		'
		'cbLoyaltyTender
		'
		Me.cbLoyaltyTender.AutoSize = True
		Me.cbLoyaltyTender.Location = New System.Drawing.Point(35, 145)
		Me.cbLoyaltyTender.Name = "cbLoyaltyTender"
		Me.cbLoyaltyTender.Size = New System.Drawing.Size(132, 17)
		Me.cbLoyaltyTender.TabIndex = 19
		Me.cbLoyaltyTender.Text = "Enable Loyalty Tender"
		Me.cbLoyaltyTender.UseVisualStyleBackColor = True
		'
		'cbEmailRegistration
		'
		Me.cbEmailRegistration.AutoSize = True
		Me.cbEmailRegistration.Location = New System.Drawing.Point(35, 168)
		Me.cbEmailRegistration.Name = "cbEmailRegistration"
		Me.cbEmailRegistration.Size = New System.Drawing.Size(146, 17)
		Me.cbEmailRegistration.TabIndex = 20
		Me.cbEmailRegistration.Text = "Enable Email Registration"
		Me.cbEmailRegistration.UseVisualStyleBackColor = True
		'
		'Line3D1
		'
		Me.Line3D1.Location = New System.Drawing.Point(-3, 311)
		Me.Line3D1.Name = "Line3D1"
		Me.Line3D1.Size = New System.Drawing.Size(287, 10)
		Me.Line3D1.TabIndex = 12
		Me.Line3D1.Text = "Line3D1"
		'
		'btnAdvanced
		'
		Me.btnAdvanced.Location = New System.Drawing.Point(35, 200)
		Me.btnAdvanced.Name = "btnAdvanced"
		Me.btnAdvanced.Size = New System.Drawing.Size(75, 23)
		Me.btnAdvanced.TabIndex = 21
		Me.btnAdvanced.Text = "Advanced..."
		Me.btnAdvanced.UseVisualStyleBackColor = True
		'
		'RMSConfig
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(271, 361)
		Me.Controls.Add(Me.cbEmailRegistration)
		Me.Controls.Add(Me.cbLoyaltyTender)
		Me.Controls.Add(Me.cbShipping)
		Me.Controls.Add(Me.cbDiscounts)
		Me.Controls.Add(Me.cbCustomerView)
		Me.Controls.Add(Me.cbDirector)
		Me.Controls.Add(Me.cbLorlaVelHooks)
		Me.Controls.Add(Me.ChkClearHooks)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.chkCustomWindow)
		Me.Controls.Add(Me.Line3D1)
		Me.Controls.Add(Me.btnAdvanced)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "RMSConfig"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "RMS Configuration"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkCustomWindow As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ChkClearHooks As System.Windows.Forms.CheckBox
    Friend WithEvents Line3D1 As LorlaVel.Controls.Line3D
    Friend WithEvents cbLorlaVelHooks As System.Windows.Forms.CheckBox
    Friend WithEvents cbDirector As System.Windows.Forms.CheckBox
    Friend WithEvents cbCustomerView As System.Windows.Forms.CheckBox
    Friend WithEvents cbDiscounts As System.Windows.Forms.CheckBox
    Friend WithEvents cbShipping As System.Windows.Forms.CheckBox
    Friend WithEvents cbLoyaltyTender As System.Windows.Forms.CheckBox
    Friend WithEvents cbEmailRegistration As System.Windows.Forms.CheckBox
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
End Class
End Namespace
