Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoyaltyReturnForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoyaltyReturnForm))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.lblDollars = New System.Windows.Forms.Label()
        Me.txtDollarsReturned = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDollarsAccrued = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.loyaltyDollarLabel = New System.Windows.Forms.Label()
        Me.loyaltyPointsLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPointsAccrued = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPointsReturned = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBox1.Location = New System.Drawing.Point(12, 12)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(420, 52)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "The recalled transaction accrued loyalty balances.  Choose the number of points an" & _
    "d dollars to remove from the accrued totals.  Choosing cancel will return to the " & _
    "transaction."
        '
        'lblDollars
        '
        Me.lblDollars.AutoSize = True
        Me.lblDollars.Location = New System.Drawing.Point(28, 106)
        Me.lblDollars.Name = "lblDollars"
        Me.lblDollars.Size = New System.Drawing.Size(44, 14)
        Me.lblDollars.TabIndex = 2
        Me.lblDollars.Text = "Return"
        '
        'txtDollarsReturned
        '
        Me.txtDollarsReturned.Location = New System.Drawing.Point(78, 103)
        Me.txtDollarsReturned.Name = "txtDollarsReturned"
        Me.txtDollarsReturned.Size = New System.Drawing.Size(72, 22)
        Me.txtDollarsReturned.TabIndex = 3
        Me.txtDollarsReturned.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(469, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(469, 41)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(156, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 14)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "of possible"
        '
        'txtDollarsAccrued
        '
        Me.txtDollarsAccrued.Location = New System.Drawing.Point(226, 103)
        Me.txtDollarsAccrued.Name = "txtDollarsAccrued"
        Me.txtDollarsAccrued.ReadOnly = True
        Me.txtDollarsAccrued.Size = New System.Drawing.Size(100, 22)
        Me.txtDollarsAccrued.TabIndex = 5
        Me.txtDollarsAccrued.TabStop = False
        Me.txtDollarsAccrued.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(332, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 14)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "accrued "
        '
        'loyaltyDollarLabel
        '
        Me.loyaltyDollarLabel.Location = New System.Drawing.Point(12, 81)
        Me.loyaltyDollarLabel.Name = "loyaltyDollarLabel"
        Me.loyaltyDollarLabel.Size = New System.Drawing.Size(374, 19)
        Me.loyaltyDollarLabel.TabIndex = 1
        Me.loyaltyDollarLabel.Text = "Loyalty Dollars"
        '
        'loyaltyPointsLabel
        '
        Me.loyaltyPointsLabel.Location = New System.Drawing.Point(12, 140)
        Me.loyaltyPointsLabel.Name = "loyaltyPointsLabel"
        Me.loyaltyPointsLabel.Size = New System.Drawing.Size(374, 19)
        Me.loyaltyPointsLabel.TabIndex = 7
        Me.loyaltyPointsLabel.Text = "Loyalty Points"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(332, 165)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 14)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "accrued "
        '
        'txtPointsAccrued
        '
        Me.txtPointsAccrued.Location = New System.Drawing.Point(226, 162)
        Me.txtPointsAccrued.Name = "txtPointsAccrued"
        Me.txtPointsAccrued.ReadOnly = True
        Me.txtPointsAccrued.Size = New System.Drawing.Size(100, 22)
        Me.txtPointsAccrued.TabIndex = 11
        Me.txtPointsAccrued.TabStop = False
        Me.txtPointsAccrued.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(156, 165)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 14)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "of possible"
        '
        'txtPointsReturned
        '
        Me.txtPointsReturned.Location = New System.Drawing.Point(78, 162)
        Me.txtPointsReturned.Name = "txtPointsReturned"
        Me.txtPointsReturned.Size = New System.Drawing.Size(72, 22)
        Me.txtPointsReturned.TabIndex = 9
        Me.txtPointsReturned.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 165)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 14)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Return"
        '
        'LoyaltyReturnForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(559, 226)
        Me.Controls.Add(Me.loyaltyPointsLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtPointsAccrued)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtPointsReturned)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.loyaltyDollarLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDollarsAccrued)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtDollarsReturned)
        Me.Controls.Add(Me.lblDollars)
        Me.Controls.Add(Me.TextBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LoyaltyReturnForm"
        Me.Text = "lorlaVel POS Connector for RMS - Loyalty Returns"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDollars As System.Windows.Forms.Label
    Friend WithEvents txtDollarsReturned As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDollarsAccrued As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents loyaltyDollarLabel As System.Windows.Forms.Label
    Friend WithEvents loyaltyPointsLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPointsAccrued As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPointsReturned As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
End Namespace
