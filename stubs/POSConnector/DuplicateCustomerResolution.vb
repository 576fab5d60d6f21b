' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.POSConnector
    ''' <summary>
    ''' Several customers share an e-mail address: the cashier picks one of them (Load, OK with
    ''' ExistingCustomer set), asks for a new customer (New, OK with ExistingCustomer Nothing), or
    ''' cancels.
    ''' </summary>
    Public Class DuplicateCustomerResolution
        Inherits Form

        Friend lstCustomers As New ListBox
        Friend WithEvents btnLoad As New Button With {.Text = "Load"}
        Friend WithEvents btnNew As New Button With {.Text = "New", .DialogResult = DialogResult.OK}
        Friend btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "Customers with this e-mail address"
            ClientSize = New Size(420, 260)
            lstCustomers.SetBounds(10, 10, 400, 200)
            btnLoad.SetBounds(130, 222, 86, 26)
            btnNew.SetBounds(222, 222, 86, 26)
            btnCancel.SetBounds(314, 222, 86, 26)
            CancelButton = btnCancel
            Controls.AddRange(New Control() {lstCustomers, btnLoad, btnNew, btnCancel})
        End Sub

        Public Property DuplicateCustomers As List(Of Customer)
        Public Property ExistingCustomer As Customer

        Public Property ShowLoadButton As Boolean
            Get
                Return btnLoad.Visible
            End Get
            Set(ByVal value As Boolean)
                btnLoad.Visible = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            For Each c In DuplicateCustomers
                lstCustomers.Items.Add(String.Format("{0} {1} ({2})", c.FirstName, c.LastName, c.AccountNumber))
            Next
            If lstCustomers.Items.Count > 0 Then lstCustomers.SelectedIndex = 0
        End Sub

        Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
            If lstCustomers.SelectedIndex < 0 Then Return
            ExistingCustomer = DuplicateCustomers(lstCustomers.SelectedIndex)
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
            ExistingCustomer = Nothing
        End Sub
    End Class
End Namespace
