' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the client of the central service's order processing
' operations, with the call shapes of a generated service client.
Imports System.ComponentModel
Imports LorlaVel.VSFramework.Base.Services
Imports Newtonsoft.Json.Linq

Namespace LorlaVel.VSFramework.OrderProcessing
    ''' <summary>
    ''' Synchronous calls return the result (ByRef values filled); each ...Async call returns at once
    ''' and raises its ...Completed event on the caller's thread. The two Boolean options of the saves
    ''' are passed on as the callers give them; the stand-in service does not use them.
    ''' </summary>
    Public Class OrderProcessingClient
        Inherits ServiceClient

        Public Event GetAllSubscriberGroupsCompleted As EventHandler(Of GetAllSubscriberGroupsCompletedEventArgs)
        Public Event RegisterEmailAddressCompleted As EventHandler(Of RegisterEmailAddressCompletedEventArgs)
        Public Event SaveCustomerCompleted As EventHandler(Of SaveCustomerCompletedEventArgs)
        Public Event LoadCustomerCompleted As EventHandler(Of LoadCustomerCompletedEventArgs)
        Public Event LoadCustomerFromAccountNumberCompleted As EventHandler(Of LoadCustomerFromAccountNumberCompletedEventArgs)
        Public Event SaveSubscriberGroupMembershipCompleted As EventHandler(Of SaveSubscriberGroupMembershipCompletedEventArgs)
        Public Event LoadCouponFromBusinessKeyCompleted As EventHandler(Of LoadCouponFromBusinessKeyCompletedEventArgs)

        ''' <summary>address: the service's base address, e.g. http://127.0.0.1:8731/</summary>
        Public Sub New(ByVal address As String)
            MyBase.New(address, "OrderProcessing")
        End Sub

        Public Sub GetCurrentDeviceInfo(ByVal deviceKey As String, ByRef clientId As Integer, ByRef storeId As Integer, ByRef deviceId As Integer)
            Dim answer = Post("GetCurrentDeviceInfo", New With {deviceKey})
            clientId = Value(Of Integer)(answer, "clientId")
            storeId = Value(Of Integer)(answer, "storeId")
            deviceId = Value(Of Integer)(answer, "deviceId")
        End Sub

        ''' <summary>Marks the device registered for the register; returns it with its client. An unknown key throws ServiceFaultException.</summary>
        Public Function RegisterConnector(ByVal deviceKey As String, ByVal registerNumber As String) As Device
            Return Value(Of Device)(Post("RegisterConnector", New With {deviceKey, registerNumber}), "Result")
        End Function

        Public Sub UnregisterConnector(ByVal deviceKey As String)
            Post("UnregisterConnector", New With {deviceKey})
        End Sub

        ''' <summary>The customer, or Nothing when no customer has the id.</summary>
        Public Function LoadCustomer(ByVal customerId As Integer, ByVal entities As CustomerEntities) As Customer
            Return Value(Of Customer)(Post("LoadCustomer", New With {customerId, entities}), "Result")
        End Function

        ''' <summary>The customer, or Nothing when no customer has the account number.</summary>
        Public Function LoadCustomerFromAccountNumber(ByVal accountNumber As String, ByVal entities As CustomerEntities) As Customer
            Return Value(Of Customer)(Post("LoadCustomerFromAccountNumber", New With {accountNumber, entities}), "Result")
        End Function

        ''' <summary>The customers whose account number, name, e-mail address or phone number contains the text (case-insensitive).</summary>
        Public Function FindCustomers(ByVal searchText As String, ByVal entities As CustomerEntities) As Customer()
            Return Value(Of Customer())(Post("FindCustomers", New With {searchText, entities}), "Result")
        End Function

        ''' <summary>Saves a new (Id 0) or existing customer; Nothing with problems filled when it cannot.</summary>
        Public Function SaveCustomer(ByVal customer As Customer, ByVal option1 As Boolean, ByVal option2 As Boolean, ByRef problems As ProblemReport()) As Customer
            Dim answer = Post("SaveCustomer", New With {customer, option1, option2})
            problems = Value(Of ProblemReport())(answer, "problems")
            Return Value(Of Customer)(answer, "Result")
        End Function

        Public Sub GetAllSubscriberGroupsAsync(ByVal entities As SubscriberGroupEntities)
            PostAsync("GetAllSubscriberGroups", New With {entities}, Sub(a, e, c) RaiseEvent GetAllSubscriberGroupsCompleted(Me, New GetAllSubscriberGroupsCompletedEventArgs(a, e, c, Nothing)))
        End Sub

        ''' <summary>Result: every customer with the address (a new one when there was none); a single customer joins the groups.</summary>
        Public Sub RegisterEmailAddressAsync(ByVal emailAddress As String, ByVal signupPoint As SignupPoints, ByVal entities As CustomerEntities, ByVal groupIds As Integer())
            PostAsync("RegisterEmailAddress", New With {emailAddress, signupPoint, entities, groupIds}, Sub(a, e, c) RaiseEvent RegisterEmailAddressCompleted(Me, New RegisterEmailAddressCompletedEventArgs(a, e, c, Nothing)))
        End Sub

        Public Sub SaveCustomerAsync(ByVal customer As Customer, ByVal option1 As Boolean, ByVal option2 As Boolean)
            PostAsync("SaveCustomer", New With {customer, option1, option2}, Sub(a, e, c) RaiseEvent SaveCustomerCompleted(Me, New SaveCustomerCompletedEventArgs(a, e, c, Nothing)))
        End Sub

        Public Sub LoadCustomerAsync(ByVal customerId As Integer, ByVal entities As CustomerEntities)
            PostAsync("LoadCustomer", New With {customerId, entities}, Sub(a, e, c) RaiseEvent LoadCustomerCompleted(Me, New LoadCustomerCompletedEventArgs(a, e, c, Nothing)))
        End Sub

        Public Sub LoadCustomerFromAccountNumberAsync(ByVal accountNumber As String, ByVal entities As CustomerEntities)
            PostAsync("LoadCustomerFromAccountNumber", New With {accountNumber, entities}, Sub(a, e, c) RaiseEvent LoadCustomerFromAccountNumberCompleted(Me, New LoadCustomerFromAccountNumberCompletedEventArgs(a, e, c, Nothing)))
        End Sub

        Public Sub SaveSubscriberGroupMembershipAsync(ByVal membership As SubscriberGroupMembership, ByVal option1 As Boolean, ByVal option2 As Boolean, ByVal userState As Object)
            PostAsync("SaveSubscriberGroupMembership", New With {membership, option1, option2}, Sub(a, e, c) RaiseEvent SaveSubscriberGroupMembershipCompleted(Me, New SaveSubscriberGroupMembershipCompletedEventArgs(a, e, c, userState)))
        End Sub

        ''' <summary>Carries out the request on the card; a request the card's data does not allow comes back with Success False and the reason in Message.</summary>
        Public Function ProcessGiftCard(ByVal request As GiftCardRequest) As GiftCardResponse
            Return Value(Of GiftCardResponse)(Post("ProcessGiftCard", New With {request}), "Result")
        End Function

        ''' <summary>Result: the coupon with the code, whether active or not; Nothing when no coupon has it.</summary>
        Public Sub LoadCouponFromBusinessKeyAsync(ByVal deviceKey As String, ByVal code As String, ByVal entities As Coupon.Entities)
            PostAsync("LoadCouponFromBusinessKey", New With {deviceKey, code, entities}, Sub(a, e, c) RaiseEvent LoadCouponFromBusinessKeyCompleted(Me, New LoadCouponFromBusinessKeyCompletedEventArgs(a, e, c, Nothing)))
        End Sub

        ''' <summary>The coupons active today (Active, within their dates) for the channel.</summary>
        Public Function GetAllActiveCouponsByChannel(ByVal deviceKey As String, ByVal channel As Order.Channels, ByVal entities As Coupon.Entities) As List(Of Coupon)
            Return Value(Of List(Of Coupon))(Post("GetAllActiveCouponsByChannel", New With {deviceKey, channel, entities}), "Result")
        End Function

        ''' <summary>The coupons active today (the older call, without a device).</summary>
        Public Function GetAllActiveCoupons(ByVal entities As CouponEntities) As Coupon()
            Return Value(Of Coupon())(Post("GetAllActiveCoupons", New With {entities}), "Result")
        End Function

        ''' <summary>The order with its discounts calculated (each line's ProductDiscount, OrderDiscount); info lists what applied, problems the coupons that could not.</summary>
        Public Function CalculateOrder(ByVal order As Order, ByVal couponCodes As String(), ByVal excludedDiscountIds As Integer(), ByRef info As OrderInfo, ByRef problems As ProblemReport()) As Order
            Dim answer = Post("CalculateOrder", New With {order, couponCodes, excludedDiscountIds})
            info = Value(Of OrderInfo)(answer, "info")
            problems = Value(Of ProblemReport())(answer, "problems")
            Return Value(Of Order)(answer, "Result")
        End Function

        ''' <summary>The transaction with its discounts calculated, as CalculateOrder does for an order.</summary>
        Public Function CalculateTransactionDiscounts(ByVal trx As Transaction, ByVal couponCodes As String(), ByVal excludedDiscountIds As Integer(), ByRef info As OrderInfo, ByRef problems As ProblemReport()) As Transaction
            Dim answer = Post("CalculateTransactionDiscounts", New With {.order = trx, couponCodes, excludedDiscountIds})
            info = Value(Of OrderInfo)(answer, "info")
            problems = Value(Of ProblemReport())(answer, "problems")
            Return Value(Of Transaction)(answer, "Result")
        End Function

        Public Event GetShippingAddressesCompleted As EventHandler(Of GetShippingAddressesCompletedEventArgs)

        ''' <summary>Result: the customer's ship-to addresses.</summary>
        Public Sub GetShippingAddressesAsync(ByVal customerId As Integer, ByVal userState As Object)
            PostAsync("GetShippingAddresses", New With {customerId}, Sub(a, e, c) RaiseEvent GetShippingAddressesCompleted(Me, New GetShippingAddressesCompletedEventArgs(a, e, c, userState)))
        End Sub

        ''' <summary>Saves a new (Id 0) or existing ship-to address of a customer; Nothing with problems filled when it cannot.</summary>
        Public Function SaveShippingAddress(ByVal address As ShippingAddress, ByVal option1 As Boolean, ByVal option2 As Boolean, ByRef problems As ProblemReport()) As ShippingAddress
            Dim answer = Post("SaveShippingAddress", New With {address, option1, option2})
            problems = Value(Of ProblemReport())(answer, "problems")
            Return Value(Of ShippingAddress)(answer, "Result")
        End Function

        ''' <summary>What each carrier service that ships to the address charges for the lines, cheapest first.</summary>
        Public Function GetShippingPrices(ByVal address As ShippingAddress, ByVal lines As OrderLine()) As ShippingPrice()
            Return Value(Of ShippingPrice())(Post("GetShippingPrices", New With {address, lines}), "Result")
        End Function

        ''' <summary>Counts a visit of the customer, from the register with the device key; returns the customer. An unknown customer throws ServiceFaultException.</summary>
        Public Function RecordVisit(ByVal deviceKey As String, ByVal customerId As Integer) As Customer
            Return Value(Of Customer)(Post("RecordVisit", New With {deviceKey, customerId}), "Result")
        End Function

        ''' <summary>The sale with that number at that store, or Nothing.</summary>
        Public Function LoadTransaction(ByVal storeId As Integer, ByVal transactionNumber As Integer) As Transaction
            Return Value(Of Transaction)(Post("LoadTransaction", New With {storeId, transactionNumber}), "Result")
        End Function

        ''' <summary>
        ''' Changes the customer's loyalty balances by the balances and by what the cart (Nothing: none)
        ''' earns and uses as the loyalty calculator prices it; returns the cart's balances. A balance
        ''' that would fall below zero refuses the whole (ServiceFaultException).
        ''' </summary>
        Public Function SubmitBalances(ByVal deviceKey As String, ByVal customerId As Integer, ByVal cart As LorlaVel.VSFramework.DTOs.CartRequestDto, ByVal balances As List(Of OrderBalance)) As List(Of OrderBalance)
            Return Value(Of List(Of OrderBalance))(Post("SubmitBalances", New With {deviceKey, customerId, cart, balances}), "Result")
        End Function

        ''' <summary>Submits the ship order (Id 0: a new one) at its compliance level: returns it with its id, complianceProblems the rules it fails; Nothing with problems filled when it cannot be taken.</summary>
        Public Function SubmitOrder(ByVal order As Order, ByRef complianceProblems As ComplianceProblemReport(), ByRef problems As ProblemReport()) As Order
            Dim answer = Post("SubmitOrder", New With {order})
            complianceProblems = Value(Of ComplianceProblemReport())(answer, "complianceProblems")
            problems = Value(Of ProblemReport())(answer, "problems")
            Return Value(Of Order)(answer, "Result")
        End Function
    End Class

    ''' <summary>The outcome of an ...Async call: Error, Cancelled, UserState, Result and the problems reported.</summary>
    Public Class ServiceCompletedEventArgs(Of T)
        Inherits AsyncCompletedEventArgs

        Private ReadOnly _answer As JObject

        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New([error], cancelled, userState)
            _answer = answer
        End Sub

        Public ReadOnly Property Result As T
            Get
                Return ServiceClient.Value(Of T)(_answer, "Result")
            End Get
        End Property

        Public ReadOnly Property problems As ProblemReport()
            Get
                Return ServiceClient.Value(Of ProblemReport())(_answer, "problems")
            End Get
        End Property
    End Class

    Public Class GetAllSubscriberGroupsCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of SubscriberGroup())
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class RegisterEmailAddressCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of Customer())
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class SaveCustomerCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of Customer)
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class LoadCustomerCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of Customer)
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class LoadCustomerFromAccountNumberCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of Customer)
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class SaveSubscriberGroupMembershipCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of SubscriberGroupMembership)
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class LoadCouponFromBusinessKeyCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of Coupon)
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class

    Public Class GetShippingAddressesCompletedEventArgs
        Inherits ServiceCompletedEventArgs(Of ShippingAddress())
        Public Sub New(ByVal answer As JObject, ByVal [error] As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(answer, [error], cancelled, userState)
        End Sub
    End Class
End Namespace
