' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use: the loyalty customer window and the connector's
' registration with the central service.
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.POSConnector.Core
    Partial Public Class CustomerView
        Inherits Form

        Private Shared _registered As Boolean

        Private ReadOnly _service As IOrderProcessingService
        Private _customer As Customer
        Private _found As Customer() = {}

        Friend WithEvents Menu As New ToolStrip
        Friend WithEvents btnReconnect As New ToolStripButton("Reconnect")
        Friend lblCashier As New Label
        Friend txtSearch As New TextBox
        Friend WithEvents btnFind As New Button
        Friend lstFound As New ListBox
        Friend WithEvents btnSelect As New Button
        Friend lblCustomer As New Label
        Friend WithEvents btnClose As New Button

        Public Event BeforeSelectCustomer As BeforeSelectCustomerEventHandler
        Public Event CustomerChanged As CustomerChangedEventHandler
        Public Event ConfigurationChanged As ConfigurationChangedEventHandler

        Public Sub New(ByVal service As IOrderProcessingService)
            _service = service
            Text = "lorlaVel Customer"
            ClientSize = New Size(460, 400)
            Menu.Items.Add(btnReconnect)
            lblCashier.SetBounds(10, 35, 440, 20)
            txtSearch.SetBounds(10, 60, 340, 24)
            btnFind.SetBounds(360, 58, 90, 26)
            btnFind.Text = "Find"
            lstFound.SetBounds(10, 92, 440, 120)
            btnSelect.SetBounds(360, 218, 90, 26)
            btnSelect.Text = "Select"
            lblCustomer.SetBounds(10, 250, 440, 100)
            btnClose.SetBounds(360, 360, 90, 26)
            btnClose.Text = "Close"
            btnClose.DialogResult = DialogResult.Cancel
            AcceptButton = btnFind
            CancelButton = btnClose
            Controls.AddRange(New Control() {Menu, lblCashier, txtSearch, btnFind, lstFound, btnSelect, lblCustomer, btnClose})
        End Sub

        ''' <summary>The account number of the customer to show when the window opens.</summary>
        Public Property AccountNumber As String
        Public Property CashierName As String
        Public Property CashierCode As Object
        ''' <summary>Text put in the search box when the window opens.</summary>
        Public Property SearchText As String
        ''' <summary>Runs the search as soon as the window opens.</summary>
        Public Property SearchOnOpen As Boolean

        Public Shared ReadOnly Property Registered As Boolean
            Get
                Return _registered
            End Get
        End Property

        ''' <summary>The client (retailer) of the registered device, with its names for the loyalty balances.</summary>
        Public Shared ReadOnly Property CurrentClient As Client
            Get
                Return RMS.RMSHelpers.CurrentDevice.Client
            End Get
        End Property

        ''' <summary>Registers this register with the central service; OK when it is online.</summary>
        Public Shared Function RegisterConnector(ByVal registerNumber As String) As DialogResult
            Try
                RMS.RMSHelpers.CurrentDevice = GetOrderProcessingService().RegisterConnector(ConnectorSettings.Current.DeviceKey, CStr(registerNumber))
                _registered = True
                Return DialogResult.OK
            Catch ex As Exception
                _registered = False
                RMS.RMSHelpers.DisplayMessageBox(RMS.RMSHelpers.ShortConnectorTitle, "The lorlaVel server is not available: " & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return DialogResult.Abort
            End Try
        End Function

        Public Shared Sub UnregisterConnector()
            _registered = False
            Try
                GetOrderProcessingService().UnregisterConnector(ConnectorSettings.Current.DeviceKey)
            Catch ex As Exception
                VSFramework.Logging.Logger.LogException(VSFramework.Logging.LogCategory.Error, ex, "CustomerView.UnregisterConnector")
            End Try
        End Sub

        Public Sub AddMenuItem(ByVal item As ToolStripItem)
            Menu.Items.Add(item)
        End Sub

        ''' <summary>Offline, the window does not search the central service.</summary>
        Public Sub SetOffLine(ByVal offline As Boolean)
            txtSearch.Enabled = Not offline
            btnFind.Enabled = Not offline
            btnSelect.Enabled = Not offline
            If offline Then lblCustomer.Text = "lorlaVel loyalty processing is off."
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            lblCashier.Text = "Cashier: " & CashierName & " (" & CStr(CashierCode) & ")"
            txtSearch.Text = SearchText
            If btnFind.Enabled AndAlso Not String.IsNullOrEmpty(AccountNumber) Then
                ShowCustomer(_service.LoadCustomerFromAccountNumber(AccountNumber))
            End If
            If btnFind.Enabled AndAlso SearchOnOpen Then btnFind.PerformClick()
        End Sub

        Private Sub ShowCustomer(ByVal customer As Customer)
            _customer = customer
            If customer Is Nothing Then
                lblCustomer.Text = "No lorlaVel customer."
            Else
                lblCustomer.Text = String.Format("{0} {1}{4}Account {2}{4}{3}", customer.FirstName, customer.LastName, customer.AccountNumber, customer.EmailAddress, Environment.NewLine)
            End If
        End Sub

        Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
            _found = _service.FindCustomers(txtSearch.Text)
            lstFound.Items.Clear()
            For Each c In _found
                lstFound.Items.Add(String.Format("{0} {1} ({2})", c.FirstName, c.LastName, c.AccountNumber))
            Next
            If _found.Length > 0 Then lstFound.SelectedIndex = 0 Else lblCustomer.Text = "No customer found."
        End Sub

        ''' <summary>The listeners may refuse the change; otherwise they put the customer on the transaction.</summary>
        Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.Click
            If lstFound.SelectedIndex < 0 Then Return
            Dim chosen = _found(lstFound.SelectedIndex)
            Dim before As New BeforeSelectCustomerEventArgs(chosen)
            RaiseEvent BeforeSelectCustomer(Me, before)
            If before.Cancel Then Return
            ShowCustomer(chosen)
            RaiseEvent CustomerChanged(Me, New CustomerChangedEventArgs(chosen))
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnReconnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReconnect.Click
            Dim changed As New ConfigurationChangedEventArgs
            RaiseEvent ConfigurationChanged(Me, changed)
            SetOffLine(Not changed.ConnectorOnline)
        End Sub
    End Class
End Namespace
