Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedRMSConfig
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedRMSConfig))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cbMultipleGiftCards = New System.Windows.Forms.CheckBox
        Me.ttAdvancedConfig = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbManagerGiftCardUI = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(304, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(304, 41)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbMultipleGiftCards
        '
        Me.cbMultipleGiftCards.AutoSize = True
        Me.cbMultipleGiftCards.Location = New System.Drawing.Point(12, 16)
        Me.cbMultipleGiftCards.Name = "cbMultipleGiftCards"
        Me.cbMultipleGiftCards.Size = New System.Drawing.Size(274, 17)
        Me.cbMultipleGiftCards.TabIndex = 2
        Me.cbMultipleGiftCards.Text = "Allow the sale of multiple gift cards in one transaction"
        Me.cbMultipleGiftCards.UseVisualStyleBackColor = True
        '
        'ttAdvancedConfig
        '
        Me.ttAdvancedConfig.AutoPopDelay = 5000
        Me.ttAdvancedConfig.InitialDelay = 500
        Me.ttAdvancedConfig.IsBalloon = True
        Me.ttAdvancedConfig.ReshowDelay = 100
        '
        'cbManagerGiftCardUI
        '
        Me.cbManagerGiftCardUI.AutoSize = True
        Me.cbManagerGiftCardUI.Location = New System.Drawing.Point(12, 41)
        Me.cbManagerGiftCardUI.Name = "cbManagerGiftCardUI"
        Me.cbManagerGiftCardUI.Size = New System.Drawing.Size(242, 17)
        Me.cbManagerGiftCardUI.TabIndex = 3
        Me.cbManagerGiftCardUI.Text = "Enable full gift card functionality for managers."
        Me.cbManagerGiftCardUI.UseVisualStyleBackColor = True
        '
        'AdvancedRMSConfig
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(391, 129)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbManagerGiftCardUI)
        Me.Controls.Add(Me.cbMultipleGiftCards)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AdvancedRMSConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbMultipleGiftCards As System.Windows.Forms.CheckBox
    Friend WithEvents ttAdvancedConfig As System.Windows.Forms.ToolTip
    Friend WithEvents cbManagerGiftCardUI As System.Windows.Forms.CheckBox
End Class
End Namespace
