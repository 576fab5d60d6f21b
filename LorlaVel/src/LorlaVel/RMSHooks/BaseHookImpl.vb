Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.Data
Imports LorlaVel.VSFramework.Logging
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.DTOs

Namespace LorlaVel.RMSHooks
''' <summary>
''' What the hook implementations share: the host's session, the per-transaction state and the
''' loyalty customer search. Each subclass has its own Process().
''' </summary>
Public Class BaseHookImpl
    Private Shared _transInfo As TransactionInfo

    Private ReadOnly _session As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal session As Object)
        _session = session
    End Sub

    ''' <summary>The POS host's session, late-bound.</summary>
    Protected ReadOnly Property Session As Object
        Get
            Return _session
        End Get
    End Property

    ''' <summary>True when loyalty processing is switched off, so the hook has nothing to do.</summary>
    Protected Function CheckForDisabledHooks() As Boolean
        Return RMSConnectorSettings.Current.NoLoyaltyProcessing
    End Function

    Protected Function GetTransInfo() As TransactionInfo
        Return CurrentTransInfo()
    End Function

    ''' <summary>The per-transaction state, for the forms that keep to it (HookUtils.CurrentCoupons).</summary>
    Friend Shared Function CurrentTransInfo() As TransactionInfo
        If _transInfo Is Nothing Then _transInfo = New TransactionInfo
        Return _transInfo
    End Function

    Protected Sub InitializeTransInfo()
        _transInfo = New TransactionInfo
    End Sub

    ''' <summary>
    ''' Opens the loyalty customer search; a chosen customer goes onto the transaction through
    ''' CustomerChanged. With searchTransactionCustomer the search starts from the account number of
    ''' the customer already on the transaction; with searchNow it runs at once.
    ''' </summary>
    Protected Function ShowFindCustomer(ByVal searchNow As Boolean, ByVal searchTransactionCustomer As Boolean) As DialogResult
        Using finder As New CustomerView(HookUtils.OrderProcessingService)
            AddHandler finder.BeforeSelectCustomer, AddressOf BeforeCustomerChanged
            AddHandler finder.CustomerChanged, AddressOf CustomerChanged
            finder.CashierName = Session.Cashier.Name
            finder.CashierCode = Session.Cashier.Number
            If searchTransactionCustomer Then finder.SearchText = Session.Transaction.Customer.AccountNumber
            finder.SearchOnOpen = searchNow OrElse searchTransactionCustomer
            Return RMSHelpers.DisplayDialog(finder)
        End Using
    End Function

    ''' <summary>Puts the chosen loyalty customer on the transaction and in the transaction state.</summary>
    Protected Sub CustomerChanged(ByVal sender As Object, ByVal e As CustomerChangedEventArgs)
        GetTransInfo().LoadedCustomer = e.Customer
        If e.Customer Is Nothing Then
            GetTransInfo().RMSCustomerId = 0
        Else
            ' The RMS customer with the same account number goes on the transaction.
            Session.Transaction.SetCustomer(e.Customer.AccountNumber)
            GetTransInfo().RMSCustomerId = Session.Transaction.Customer.Id
        End If
    End Sub

    ''' <summary>The shipping price and address belong to the customer being replaced.</summary>
    Protected Sub BeforeCustomerChanged(ByVal sender As Object, ByVal e As BeforeSelectCustomerEventArgs)
        GetTransInfo().ShippingPrice = Nothing
        GetTransInfo().ShippingAddress = Nothing
    End Sub

    ''' <summary>The RMS database has the connector's own table.</summary>
    Protected Function IsDbVersionCurrent() As Boolean
        Try
            Using dal = DataConnector.Current.DataAccessFactory.Create
                dal.ExecuteScalar("SELECT COUNT(*) FROM [b_OrderData] WHERE 1 = 0")
            End Using
            Return True
        Catch ex As Exception
            Logger.LogException(LogCategory.Hook, ex, "IsDbVersionCurrent")
            Return False
        End Try
    End Function

    ''' <summary>The loyalty customer with the RMS customer's account number.</summary>
    Protected Function ResolveCustomer(ByVal accountNumber As String) As CustomerResolution
        Dim found = HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber(accountNumber)
        Return New CustomerResolution With {.Customer = found, .Status = If(found Is Nothing, CustomerResolution.ResolutionStatus.NotFound, CustomerResolution.ResolutionStatus.Unique)}
    End Function

    Protected Function GetChannel() As Order.Channels
        Return Order.Channels.POSRetail
    End Function

    ''' <summary>A work order holds its lines on order rather than purchased.</summary>
    Protected ReadOnly Property IsWorkOrder As Boolean
        Get
            For Each entry In Session.Transaction.Entries
                If entry.QuantityOnOrder <> 0 Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>Writes the shipping address on the transaction, in the loaded customer's name.</summary>
    Protected Sub SetShipTo(ByVal customerId As Integer, ByVal address As ShippingAddress)
        Dim shipTo = Session.Transaction.Shipping.Address
        Dim customer = GetTransInfo().LoadedCustomer
        If customer IsNot Nothing Then shipTo.Name = (customer.FirstName & " " & customer.LastName).Trim()
        shipTo.StreetAddress = address.Address1
        shipTo.StreetAddress2 = address.Address2
        shipTo.City = address.City
        shipTo.State = address.State
        shipTo.Zip = If(String.IsNullOrEmpty(address.ZipPlus4), address.ZipCode, address.ZipCode & "-" & address.ZipPlus4)
    End Sub

    Protected Sub RemoveEntry(ByVal entry As Object)
        Session.Transaction.Entries.Remove(entry)
    End Sub

    ''' <summary>The transaction's line for the item, added at that price when there is none; Nothing when RMS has no such item.</summary>
    Protected Function CreateEntryIfNeeded(ByVal lookupCode As String, ByVal quantity As Decimal, ByVal price As Decimal) As Object
        For Each entry In Session.Transaction.Entries
            If String.Compare(CStr(entry.Item.ItemLookupCode).Trim(), lookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then Return entry
        Next
        Return Session.Transaction.Entries.Add(lookupCode, quantity, price)
    End Function

    ''' <summary>The transaction as the loyalty calculator takes it: its lines (a line this code priced at its full price), the loaded loyalty customer, the coupons and the excluded discounts given.</summary>
    Protected Function GetCartRequest(ByVal coupons As List(Of Coupon), ByVal excludedDiscounts As List(Of CartDiscountDto)) As CartRequestDto
        Dim cart As New CartRequestDto
        If GetTransInfo().LoadedCustomer IsNot Nothing Then cart.CustomerId = GetTransInfo().LoadedCustomer.Id
        For Each entry In Session.Transaction.Entries
            cart.Lines.Add(New CartRequestLineDto With {.ProductCode = CStr(entry.Item.ItemLookupCode).Trim(), .ProductName = entry.Description,
                                                        .Quantity = entry.QuantityPurchased, .Price = If(entry.PriceSource = 16, entry.FullPrice, entry.Price), .Tax = entry.Tax})
        Next
        cart.CouponCodes.AddRange(coupons.Select(Function(c) c.Code))
        cart.ExcludedDiscountCodes.AddRange(excludedDiscounts.Select(Function(d) d.Code))
        Return cart
    End Function

    Protected Sub LogProcessTime(ByVal hookName As String, ByVal startTime As DateTime)
        Logger.LogTrace(LogCategory.Hook, hookName, String.Format("ProcessTime = {0:0000.0000} seconds.", DateTime.Now.Subtract(startTime).TotalMilliseconds / 1000))
    End Sub
End Class
End Namespace
