Namespace LanbeLor
Partial Class RMSConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ChkClearHooks = New System.Windows.Forms.CheckBox
        Me.chkShipping = New System.Windows.Forms.PictureBox
        Me.chkGiftCards = New System.Windows.Forms.PictureBox
        Me.chkCustomerView = New System.Windows.Forms.PictureBox
        Me.chkDiscounts = New System.Windows.Forms.PictureBox
        Me.chkDirector = New System.Windows.Forms.PictureBox
        Me.chkCustomWindow = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Line3D1 = New GARLAVEX.Controls.Line3D
        CType(Me.chkShipping, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkGiftCards, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCustomerView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDiscounts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDirector, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ChkClearHooks
        '
        Me.ChkClearHooks.AutoSize = True
        Me.ChkClearHooks.Location = New System.Drawing.Point(36, 285)
        Me.ChkClearHooks.Name = "ChkClearHooks"
        Me.ChkClearHooks.Size = New System.Drawing.Size(187, 17)
        Me.ChkClearHooks.TabIndex = 11
        Me.ChkClearHooks.Text = "Remove ALL existing RMS Hooks"
        Me.ChkClearHooks.UseVisualStyleBackColor = True
        '
        'chkShipping
        '
        Me.chkShipping.Image = My.Resources.Shipping_Unchecked
        Me.chkShipping.Location = New System.Drawing.Point(59, 227)
        Me.chkShipping.Name = "chkShipping"
        Me.chkShipping.Size = New System.Drawing.Size(167, 37)
        Me.chkShipping.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.chkShipping.TabIndex = 10
        Me.chkShipping.TabStop = False
        '
        'chkGiftCards
        '
        Me.chkGiftCards.Image = My.Resources.GiftCards_Unchecked
        Me.chkGiftCards.Location = New System.Drawing.Point(59, 186)
        Me.chkGiftCards.Name = "chkGiftCards"
        Me.chkGiftCards.Size = New System.Drawing.Size(167, 37)
        Me.chkGiftCards.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.chkGiftCards.TabIndex = 9
        Me.chkGiftCards.TabStop = False
        '
        'chkCustomerView
        '
        Me.chkCustomerView.Image = My.Resources.CustomerView_Unchecked
        Me.chkCustomerView.Location = New System.Drawing.Point(59, 145)
        Me.chkCustomerView.Name = "chkCustomerView"
        Me.chkCustomerView.Size = New System.Drawing.Size(167, 37)
        Me.chkCustomerView.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.chkCustomerView.TabIndex = 7
        Me.chkCustomerView.TabStop = False
        '
        'chkDiscounts
        '
        Me.chkDiscounts.Image = My.Resources.Discounts_Unchecked
        Me.chkDiscounts.Location = New System.Drawing.Point(59, 104)
        Me.chkDiscounts.Name = "chkDiscounts"
        Me.chkDiscounts.Size = New System.Drawing.Size(167, 37)
        Me.chkDiscounts.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.chkDiscounts.TabIndex = 6
        Me.chkDiscounts.TabStop = False
        '
        'chkDirector
        '
        Me.chkDirector.Image = My.Resources.Director_Unchecked
        Me.chkDirector.Location = New System.Drawing.Point(59, 63)
        Me.chkDirector.Name = "chkDirector"
        Me.chkDirector.Size = New System.Drawing.Size(167, 37)
        Me.chkDirector.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.chkDirector.TabIndex = 5
        Me.chkDirector.TabStop = False
        '
        'chkCustomWindow
        '
        Me.chkCustomWindow.AutoSize = True
        Me.chkCustomWindow.Checked = True
        Me.chkCustomWindow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCustomWindow.Location = New System.Drawing.Point(36, 307)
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
        Me.Label1.Text = "Select the GARLAVEXRetail POS Enhancement Pack modules you have licensed.  Each will b" & _
            "e installed if they are not already."
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(117, 350)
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
        Me.btnCancel.Location = New System.Drawing.Point(198, 350)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Line3D1
        '
        Me.Line3D1.Location = New System.Drawing.Point(-2, 336)
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.Size = New System.Drawing.Size(287, 10)
        Me.Line3D1.TabIndex = 12
        Me.Line3D1.Text = "Line3D1"
        '
        'RMSConfig
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(285, 385)
        Me.Controls.Add(Me.ChkClearHooks)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.chkShipping)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkGiftCards)
        Me.Controls.Add(Me.chkCustomerView)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkDiscounts)
        Me.Controls.Add(Me.chkCustomWindow)
        Me.Controls.Add(Me.chkDirector)
        Me.Controls.Add(Me.Line3D1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RMSConfig"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RMS Configuration"
        CType(Me.chkShipping, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkGiftCards, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCustomerView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDiscounts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDirector, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkCustomerView As System.Windows.Forms.PictureBox
    Friend WithEvents chkDiscounts As System.Windows.Forms.PictureBox
    Friend WithEvents chkDirector As System.Windows.Forms.PictureBox
    Friend WithEvents chkCustomWindow As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkGiftCards As System.Windows.Forms.PictureBox
    Friend WithEvents chkShipping As System.Windows.Forms.PictureBox
    Friend WithEvents ChkClearHooks As System.Windows.Forms.CheckBox
    Friend WithEvents Line3D1 As GARLAVEX.Controls.Line3D
End Class
End Namespace
