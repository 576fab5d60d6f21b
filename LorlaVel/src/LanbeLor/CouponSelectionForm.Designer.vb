Namespace LanbeLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CouponSelectionForm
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
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lbCoupons = New System.Windows.Forms.ListBox
        Me.grpCoupons = New System.Windows.Forms.GroupBox
        Me.btnApply = New System.Windows.Forms.Button
        Me.gbApplied = New System.Windows.Forms.GroupBox
        Me.btnRemoveAll = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.lbApplied = New System.Windows.Forms.ListBox
        Me.grpCoupons.SuspendLayout()
        Me.gbApplied.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(313, 345)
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
        Me.btnCancel.Location = New System.Drawing.Point(406, 345)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 34)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lbCoupons
        '
        Me.lbCoupons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCoupons.FormattingEnabled = True
        Me.lbCoupons.ItemHeight = 14
        Me.lbCoupons.Location = New System.Drawing.Point(6, 21)
        Me.lbCoupons.Name = "lbCoupons"
        Me.lbCoupons.Size = New System.Drawing.Size(374, 130)
        Me.lbCoupons.TabIndex = 3
        '
        'grpCoupons
        '
        Me.grpCoupons.Controls.Add(Me.btnApply)
        Me.grpCoupons.Controls.Add(Me.lbCoupons)
        Me.grpCoupons.Location = New System.Drawing.Point(12, 13)
        Me.grpCoupons.Name = "grpCoupons"
        Me.grpCoupons.Size = New System.Drawing.Size(481, 160)
        Me.grpCoupons.TabIndex = 7
        Me.grpCoupons.TabStop = False
        Me.grpCoupons.Text = "Available Coupons"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(388, 21)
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
        Me.gbApplied.Location = New System.Drawing.Point(12, 179)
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
        Me.btnRemoveAll.TabIndex = 4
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
        Me.btnRemove.TabIndex = 2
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
        Me.lbApplied.Location = New System.Drawing.Point(6, 21)
        Me.lbApplied.Name = "lbApplied"
        Me.lbApplied.Size = New System.Drawing.Size(374, 130)
        Me.lbApplied.TabIndex = 3
        '
        'CouponSelectionForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(509, 397)
        Me.Controls.Add(Me.gbApplied)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpCoupons)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CouponSelectionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GARLAVEXRetail Coupon Selection"
        Me.grpCoupons.ResumeLayout(False)
        Me.gbApplied.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lbCoupons As System.Windows.Forms.ListBox
    Friend WithEvents grpCoupons As System.Windows.Forms.GroupBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents gbApplied As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lbApplied As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button

End Class
End Namespace
