Namespace LanbeLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShipForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShipForm))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.shipRateWorker = New System.ComponentModel.BackgroundWorker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gbOptions = New System.Windows.Forms.GroupBox()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.cbIsGift = New System.Windows.Forms.CheckBox()
        Me.lblShipWait = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbShipLocations = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnAddLocation = New System.Windows.Forms.Button()
        Me.btnMakePrimary = New System.Windows.Forms.Button()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.btnEditLocation = New System.Windows.Forms.Button()
        Me.lblStatusMessage = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusBar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblShipDate = New System.Windows.Forms.Label()
        Me.dtShipDate = New System.Windows.Forms.DateTimePicker()
        Me.Line3D1 = New GARLAVEX.Controls.Line3D()
        Me.lbShipService = New LanbeLor.ShipServiceListBox()
        Me.Panel1.SuspendLayout()
        Me.gbOptions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(481, 388)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 31)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(573, 388)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(86, 31)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'shipRateWorker
        '
        Me.shipRateWorker.WorkerSupportsCancellation = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.gbOptions)
        Me.Panel1.Controls.Add(Me.lblShipWait)
        Me.Panel1.Controls.Add(Me.lbShipService)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.cbShipLocations)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(0, -5)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(668, 387)
        Me.Panel1.TabIndex = 0
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.dtShipDate)
        Me.gbOptions.Controls.Add(Me.lblShipDate)
        Me.gbOptions.Controls.Add(Me.txtComment)
        Me.gbOptions.Controls.Add(Me.lblComment)
        Me.gbOptions.Controls.Add(Me.cbIsGift)
        Me.gbOptions.Location = New System.Drawing.Point(15, 255)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(383, 110)
        Me.gbOptions.TabIndex = 4
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Order Options"
        '
        'txtComment
        '
        Me.txtComment.Location = New System.Drawing.Point(123, 50)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(238, 22)
        Me.txtComment.TabIndex = 11
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.Location = New System.Drawing.Point(13, 53)
        Me.lblComment.Margin = New System.Windows.Forms.Padding(0)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComment.Size = New System.Drawing.Size(68, 14)
        Me.lblComment.TabIndex = 10
        Me.lblComment.Text = "Comment"
        '
        'cbIsGift
        '
        Me.cbIsGift.AutoSize = True
        Me.cbIsGift.Location = New System.Drawing.Point(16, 79)
        Me.cbIsGift.Name = "cbIsGift"
        Me.cbIsGift.Size = New System.Drawing.Size(124, 18)
        Me.cbIsGift.TabIndex = 12
        Me.cbIsGift.Text = "This order is a gift"
        Me.cbIsGift.UseVisualStyleBackColor = True
        '
        'lblShipWait
        '
        Me.lblShipWait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblShipWait.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblShipWait.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShipWait.ForeColor = System.Drawing.Color.Gray
        Me.lblShipWait.Location = New System.Drawing.Point(429, 15)
        Me.lblShipWait.Name = "lblShipWait"
        Me.lblShipWait.Size = New System.Drawing.Size(223, 335)
        Me.lblShipWait.TabIndex = 2
        Me.lblShipWait.Text = "Please Wait..."
        Me.lblShipWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 14)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Address:"
        '
        'cbShipLocations
        '
        Me.cbShipLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbShipLocations.FormattingEnabled = True
        Me.cbShipLocations.Location = New System.Drawing.Point(12, 34)
        Me.cbShipLocations.Name = "cbShipLocations"
        Me.cbShipLocations.Size = New System.Drawing.Size(386, 22)
        Me.cbShipLocations.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnAddLocation)
        Me.GroupBox1.Controls.Add(Me.btnMakePrimary)
        Me.GroupBox1.Controls.Add(Me.lblAddress)
        Me.GroupBox1.Controls.Add(Me.btnEditLocation)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(386, 186)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ship To:"
        '
        'btnAddLocation
        '
        Me.btnAddLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddLocation.Location = New System.Drawing.Point(19, 139)
        Me.btnAddLocation.Name = "btnAddLocation"
        Me.btnAddLocation.Size = New System.Drawing.Size(86, 31)
        Me.btnAddLocation.TabIndex = 7
        Me.btnAddLocation.Text = "&Add"
        Me.btnAddLocation.UseVisualStyleBackColor = True
        '
        'btnMakePrimary
        '
        Me.btnMakePrimary.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMakePrimary.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMakePrimary.Location = New System.Drawing.Point(204, 139)
        Me.btnMakePrimary.Name = "btnMakePrimary"
        Me.btnMakePrimary.Size = New System.Drawing.Size(86, 31)
        Me.btnMakePrimary.TabIndex = 6
        Me.btnMakePrimary.Text = "Make Primary"
        Me.btnMakePrimary.UseVisualStyleBackColor = True
        '
        'lblAddress
        '
        Me.lblAddress.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAddress.Location = New System.Drawing.Point(16, 27)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(334, 100)
        Me.lblAddress.TabIndex = 5
        '
        'btnEditLocation
        '
        Me.btnEditLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEditLocation.Location = New System.Drawing.Point(112, 139)
        Me.btnEditLocation.Name = "btnEditLocation"
        Me.btnEditLocation.Size = New System.Drawing.Size(86, 31)
        Me.btnEditLocation.TabIndex = 4
        Me.btnEditLocation.Text = "&Edit"
        Me.btnEditLocation.UseVisualStyleBackColor = True
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusMessage.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusMessage.Location = New System.Drawing.Point(15, 388)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(386, 24)
        Me.lblStatusMessage.TabIndex = 8
        Me.lblStatusMessage.Text = "Not all GARLAVEX shipping services are available for use in RMS"
        Me.lblStatusMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblStatusMessage.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progressBar, Me.statusBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 428)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(668, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'progressBar
        '
        Me.progressBar.Enabled = False
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(100, 16)
        Me.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.progressBar.Visible = False
        '
        'statusBar
        '
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(0, 17)
        Me.statusBar.Visible = False
        '
        'lblShipDate
        '
        Me.lblShipDate.AutoSize = True
        Me.lblShipDate.Location = New System.Drawing.Point(13, 25)
        Me.lblShipDate.Margin = New System.Windows.Forms.Padding(0)
        Me.lblShipDate.Name = "lblShipDate"
        Me.lblShipDate.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblShipDate.Size = New System.Drawing.Size(93, 14)
        Me.lblShipDate.TabIndex = 13
        Me.lblShipDate.Text = "Est. Ship Date"
        '
        'dtShipDate
        '
        Me.dtShipDate.Location = New System.Drawing.Point(123, 21)
        Me.dtShipDate.Name = "dtShipDate"
        Me.dtShipDate.Size = New System.Drawing.Size(238, 22)
        Me.dtShipDate.TabIndex = 14
        '
        'Line3D1
        '
        Me.Line3D1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Line3D1.Location = New System.Drawing.Point(3, 376)
        Me.Line3D1.Name = "Line3D1"
        Me.Line3D1.Size = New System.Drawing.Size(668, 10)
        Me.Line3D1.TabIndex = 7
        Me.Line3D1.Text = "Line3D1"
        '
        'lbShipService
        '
        Me.lbShipService.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbShipService.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbShipService.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbShipService.CausesValidation = False
        Me.lbShipService.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbShipService.IntegralHeight = False
        Me.lbShipService.ItemHeight = 40
        Me.lbShipService.Location = New System.Drawing.Point(413, 3)
        Me.lbShipService.Margin = New System.Windows.Forms.Padding(0)
        Me.lbShipService.Name = "lbShipService"
        Me.lbShipService.Size = New System.Drawing.Size(254, 384)
        Me.lbShipService.TabIndex = 1
        '
        'ShipForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(668, 450)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.lblStatusMessage)
        Me.Controls.Add(Me.Line3D1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(620, 350)
        Me.Name = "ShipForm"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GARLAVEXRetail Shipping"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Line3D1 As GARLAVEX.Controls.Line3D
    Friend WithEvents shipRateWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbShipLocations As System.Windows.Forms.ComboBox
    Friend WithEvents lblShipWait As System.Windows.Forms.Label
    Friend WithEvents lbShipService As LanbeLor.ShipServiceListBox
    Friend WithEvents btnEditLocation As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
    Friend WithEvents btnMakePrimary As System.Windows.Forms.Button
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cbIsGift As System.Windows.Forms.CheckBox
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents progressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents statusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnAddLocation As System.Windows.Forms.Button
    Friend WithEvents lblShipDate As System.Windows.Forms.Label
    Friend WithEvents dtShipDate As System.Windows.Forms.DateTimePicker
End Class
End Namespace
