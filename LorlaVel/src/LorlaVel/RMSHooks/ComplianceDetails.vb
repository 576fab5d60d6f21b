Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
Public Class ComplianceDetails
    Public Property Issues As List(Of ComplianceIssue)

    ''' <summary>
    ''' Selecting the first issue fills the rule box through SelectedIndexChanged.
    ''' </summary>
    Private Sub ComplianceDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'populate the listbox with the issues
        For Each issue In _issues
            lbIssues.Items.Add(issue)
        Next

        'set the display member
        lbIssues.DisplayMember = "ComplianceDescription"

        'select the first element
        If lbIssues.Items.Count > 0 Then lbIssues.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The list shows ComplianceDescription, while the box below shows the longer Description.
    ''' </summary>
    Private Sub lbIssues_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbIssues.SelectedIndexChanged
        'get the issue
        Dim issue = DirectCast(lbIssues.SelectedItem, ComplianceIssue)

        'show the description in the textbox
        txtRule.Text = issue.Description
    End Sub
End Class
End Namespace
