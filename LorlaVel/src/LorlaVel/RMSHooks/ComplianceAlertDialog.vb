Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.Controls
Imports LorlaVel.POSConnector.RMS.Configuration

Namespace LorlaVel.RMSHooks
''' <summary>
''' Lists the compliance failures for an order and returns Retry after the compliance level is
''' changed, or Cancel when staff back out.
''' </summary>
Public Class ComplianceAlertDialog
    Public Property ComplianceProblems As List(Of ComplianceProblemReport)
    Public Property IsManager As Boolean = False
    Public Property CurrentOrder As Order

    Private Sub ComplianceAlertDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'If it's enabled for either, show the level change button
        If RMSConnectorSettings.Current.CashierOverrideCompliance = True OrElse (RMSConnectorSettings.Current.ManagerOverrideCompliance = True AndAlso IsManager = True) Then
            ' The cashier setting shows the button to everyone, while the manager setting shows it
            ' only when IsManager is set.
            btnLevel.Visible = True
        End If

        'tooltips
        ttComplianceError.SetToolTip(btnCancel, "Cancel the submission and return to the RMS transaction screen.")
        ttComplianceError.SetToolTip(btnLevel, "Change the compliance check to allow the order to be submitted.")

        'load the failure area list box
        lbFailures.Items.AddRange(_complianceProblems.ToArray)
        lbFailures.DisplayMember = "Message"
        ' Selecting the first entry raises SelectedIndexChanged, which fills the detail boxes.
        ' With no failures they stay blank.
        If lbFailures.Items.Count > 0 Then lbFailures.SelectedIndex = 0

        'set the visible/enabled state of the components based on the override status
        If IsManager Then
            ' The button can be visible but disabled when the override level is 1 or lower.
            btnLevel.Enabled = RMSConnectorSettings.Current.ManagerComplianceOverrideLevel > 1
        Else
            btnLevel.Enabled = RMSConnectorSettings.Current.CashierComplianceOverrideLevel > 1
        End If
    End Sub

    Private Sub lbFailures_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbFailures.SelectedIndexChanged
        'update the labels below to show the failure details
        Dim reportEntry = DirectCast(lbFailures.SelectedItem, ComplianceProblemReport)

        ' An entry with issues shows placeholders and enables Details; any other shows its own
        ' area, key and error code.
        If reportEntry.Issues IsNot Nothing AndAlso reportEntry.Issues.Count > 0 Then
            txtComplianceArea.Text = "Compliance Issue"
            txtKeyField.Text = "See details..."
            txtErrorCode.Text = "See details..."
        Else
            txtComplianceArea.Text = reportEntry.Target
            txtKeyField.Text = reportEntry.Key
            txtErrorCode.Text = reportEntry.ErrorCode
        End If

        'enable/disable the detail button
        btnDetails.Enabled = reportEntry.Issues IsNot Nothing AndAlso reportEntry.Issues.Count > 0
    End Sub

    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        'get the selected problem
        Dim reportEntry = DirectCast(lbFailures.SelectedItem, ComplianceProblemReport)

        'display the details dialog
        Using detailsDialog As New ComplianceDetails
            ' The details dialog gets its own copy of the list.
            detailsDialog.Issues = New List(Of ComplianceIssue)(reportEntry.Issues)
            detailsDialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnLevel_Click(sender As Object, e As EventArgs) Handles btnLevel.Click
        Using levelDialog As New ComplianceSettings
            'configure the level settings dialog
            levelDialog.Level = _currentOrder.ComplianceLevel
            If IsManager Then
                levelDialog.SecurityLevel = RMSConnectorSettings.Current.ManagerComplianceOverrideLevel
            Else
                levelDialog.SecurityLevel = RMSConnectorSettings.Current.CashierComplianceOverrideLevel
            End If

            'show the dialog and if OK, save the changes and continue
            Dim result = levelDialog.ShowDialog(Me)
            ' Unless the settings are accepted, the dialog stays open.
            If result = DialogResult.OK Then
                _currentOrder.ComplianceLevel = levelDialog.Level
                ' Retry closes this dialog so the caller can resubmit with the new level.
                DialogResult = DialogResult.Retry
            End If
        End Using
    End Sub
End Class
End Namespace
