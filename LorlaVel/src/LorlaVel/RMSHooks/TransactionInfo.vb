Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>
''' What the hooks keep about the transaction in progress. One instance is shared by every hook
''' object of the POS process (the COM shim creates a new hook object on each call); the
''' InitializeTransaction hook replaces it at the start of each transaction.
''' </summary>
Public Class TransactionInfo
    Public Property LoadedCustomer As Customer
    Public Property RMSCustomerId As Integer
    Public Property CurrentCoupons As New List(Of Coupon)
    Public Property ShippingPrice As ShippingPrice
    Public Property ShippingAddress As ShippingAddress
    Public Property GiftCardTender As Boolean
    Public Property LoyaltyTender As Boolean
    Public Property GiftCardTransactionList As New List(Of GiftCardTransaction)
    Public Property BlankHeader As Boolean
    Public Property Channel As Order.Channels
    ''' <summary>The discounts the cashier excluded from the loyalty calculation.</summary>
    Public Property ExcludedDiscounts As New List(Of LorlaVel.VSFramework.DTOs.CartDiscountDto)
    ''' <summary>What the tender calculated for the sale; the receipt keeps them in b_OrderData.</summary>
    Public Property CalculatedTransaction As Transaction
    Public Property CurrentOrder As Order
    Public Property OrderInfo As OrderInfo
    ''' <summary>The loyalty dollars tendered (LoyaltyTenderHookImpl); TenderEnd submits them.</summary>
    Public Property LoyaltyBalances As New List(Of OrderBalance)

    Public Sub SetChannel(ByVal channel As Order.Channels)
        Me.Channel = channel
    End Sub
End Class
End Namespace
