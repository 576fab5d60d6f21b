' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use: the return of a sale made at another store.
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.POSConnector.RMS
    ''' <summary>
    ''' Finds a sale of another store through the central service by store and transaction number;
    ''' Return puts its lines on the host's transaction as returned (negative quantities) at the
    ''' prices paid.
    ''' </summary>
    Public Class MultiStoreReturn
        Inherits Form

        Private ReadOnly _service As IOrderProcessingService
        Private ReadOnly _session As RMSWrappers.POSSession
        Private _sale As Transaction

        Friend txtStore As New TextBox With {.Name = "txtStore"}
        Friend txtTransaction As New TextBox With {.Name = "txtTransaction"}
        Friend WithEvents btnFind As New Button With {.Text = "Find"}
        Friend lstLines As New ListBox
        Friend lblSale As New Label With {.Name = "lblSale"}
        Friend WithEvents btnReturn As New Button With {.Text = "Return", .Enabled = False}
        Friend btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        Public Sub New(ByVal service As IOrderProcessingService, ByVal session As RMSWrappers.POSSession)
            _service = service
            _session = session
            Text = "Multi-store Return"
            ClientSize = New Size(420, 290)
            Dim lblStore As New Label With {.Text = "Store"}, lblTransaction As New Label With {.Text = "Transaction"}
            lblStore.SetBounds(10, 14, 50, 20)
            txtStore.SetBounds(60, 10, 60, 24)
            lblTransaction.SetBounds(130, 14, 80, 20)
            txtTransaction.SetBounds(210, 10, 100, 24)
            btnFind.SetBounds(320, 8, 90, 26)
            lblSale.SetBounds(10, 42, 400, 20)
            lstLines.SetBounds(10, 64, 400, 180)
            btnReturn.SetBounds(220, 254, 90, 26)
            btnCancel.SetBounds(320, 254, 90, 26)
            AcceptButton = btnFind
            CancelButton = btnCancel
            Controls.AddRange(New Control() {lblStore, txtStore, lblTransaction, txtTransaction, btnFind, lblSale, lstLines, btnReturn, btnCancel})
        End Sub

        Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
            Dim store, number As Integer
            _sale = Nothing
            lstLines.Items.Clear()
            If Integer.TryParse(txtStore.Text, store) AndAlso Integer.TryParse(txtTransaction.Text, number) Then _sale = _service.LoadTransaction(store, number)
            If _sale Is Nothing Then
                lblSale.Text = "No sale found."
            Else
                lblSale.Text = String.Format("Sale {0} of store {1}:", _sale.TransactionNumber, _sale.StoreId)
                For Each line In _sale.Lines
                    lstLines.Items.Add(String.Format("{0}  {1}  {2:0.##} x {3:0.00}", line.LookupCode, line.ProductName, line.Quantity, line.Price))
                Next
            End If
            btnReturn.Enabled = _sale IsNot Nothing
        End Sub

        ''' <summary>A line whose item this store does not have is left out, and the cashier told.</summary>
        Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReturn.Click
            Dim missing As New List(Of String)
            For Each line In _sale.Lines
                If _session.Transaction.Entries.Add(line.LookupCode, -line.Quantity, line.Price) Is Nothing Then missing.Add(line.LookupCode)
            Next
            If missing.Count > 0 Then
                RMSHelpers.DisplayMessageBox(RMSHelpers.ShortConnectorTitle, "Not returned (no such item at this store): " & String.Join(", ", missing), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
