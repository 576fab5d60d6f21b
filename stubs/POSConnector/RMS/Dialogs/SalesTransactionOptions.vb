' Part of the small working replacement for the maker's POS connector library, written for this
' repository: the dialog of the Sales Transaction Options hook (see HookProcessing).
Imports LorlaVel.POSConnector.RMS.Configuration

Namespace LorlaVel.POSConnector.RMS.Dialogs
    ''' <summary>The connector's option for the sales transactions at this register (RMSConnectorSettings); OK saves it.</summary>
    Public Class SalesTransactionOptions
        Inherits Form

        Friend cbFindCustomer As New CheckBox With {.Name = "cbFindCustomer", .Text = "Open the lorlaVel customer search at the start of each transaction"}
        Friend WithEvents btnOK As New Button With {.Text = "OK"}
        Friend btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "Sales Transaction Options"
            ClientSize = New Size(420, 80)
            cbFindCustomer.SetBounds(10, 10, 400, 24)
            btnOK.SetBounds(220, 44, 90, 26)
            btnCancel.SetBounds(320, 44, 90, 26)
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {cbFindCustomer, btnOK, btnCancel})
            cbFindCustomer.Checked = RMSConnectorSettings.Current.ShowPOSConnectorOnInitializeTransaction
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            RMSConnectorSettings.Current.ShowPOSConnectorOnInitializeTransaction = cbFindCustomer.Checked
            RMSConnectorSettings.Current.Save()
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
