' Part of the stand-in for the maker's central service (see Program.vb): its operations.
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.OrderProcessing
Imports Newtonsoft.Json.Linq

Namespace CentralService
    ''' <summary>
    ''' Answers each operation from its arguments and the data; saves change the data. An answer is a
    ''' JSON object with "Result" and the ByRef values by name; a refused request throws
    ''' ServiceFaultException (sent as HTTP 500).
    ''' </summary>
    Partial Public Class Service
        Private Const AllLists As CustomerEntities = CustomerEntities.ClubMemberships Or CustomerEntities.ProgramMemberships Or CustomerEntities.GroupMemberships
        Private ReadOnly _data As ServiceData

        Public Sub New(ByVal data As ServiceData)
            _data = data
        End Sub

        Public Function Answer(ByVal operation As String, ByVal args As JObject) As JObject
            Dim entities As CustomerEntities = args.Value(Of Integer?)("entities").GetValueOrDefault()
            Select Case operation
                Case "OrderProcessing/GetCurrentDeviceInfo"
                    Dim device = DeviceOf(args)
                    Return New JObject From {{"clientId", device.ClientId}, {"storeId", device.StoreId}, {"deviceId", device.Id}}
                Case "OrderProcessing/RegisterConnector"
                    Dim device = DeviceOf(args)
                    device.RegisterNumber = args.Value(Of String)("registerNumber")
                    device.Registered = True
                    device.Client = _data.Clients.FirstOrDefault(Function(c) c.Id = device.ClientId)
                    Return Result(device, Nothing)
                Case "OrderProcessing/UnregisterConnector"
                    DeviceOf(args).Registered = False
                    Return New JObject
                Case "OrderProcessing/LoadCustomer"
                    Return Result(View(_data.Customers.FirstOrDefault(Function(c) c.Id = args.Value(Of Integer)("customerId")), entities), Nothing)
                Case "OrderProcessing/LoadCustomerFromAccountNumber"
                    Return Result(View(_data.Customers.FirstOrDefault(Function(c) String.Equals(c.AccountNumber, args.Value(Of String)("accountNumber"), StringComparison.OrdinalIgnoreCase)), entities), Nothing)
                Case "OrderProcessing/FindCustomers"
                    Dim text = args.Value(Of String)("searchText")
                    Return Result(_data.Customers.Where(Function(c) Matches(c, text)).Select(Function(c) View(c, entities)).ToArray(), Nothing)
                Case "OrderProcessing/SaveCustomer"
                    Dim problems As New List(Of ProblemReport)
                    Return Result(View(SaveCustomer(args("customer").ToObject(Of Customer)(), problems), AllLists), problems)
                Case "OrderProcessing/GetAllSubscriberGroups"
                    Return Result(_data.SubscriberGroups, Nothing)
                Case "OrderProcessing/RegisterEmailAddress"
                    Return RegisterEmailAddress(args, entities)
                Case "OrderProcessing/SaveSubscriberGroupMembership"
                    Dim problems As New List(Of ProblemReport)
                    Dim membership = args("membership").ToObject(Of SubscriberGroupMembership)()
                    Return Result(AddMembership(_data.Customers.FirstOrDefault(Function(c) c.Id = membership.CustomerId), membership.SubscriberGroupId, membership.SignupSource, problems), problems)
                Case "ReferenceEntityMgmt/GetAllStates"
                    DeviceOf(args)
                    Return Result(_data.States.OrderBy(Function(s) s.Name), Nothing)
                Case "ReferenceEntityMgmt/GetAllCountries"
                    DeviceOf(args)
                    Return Result(_data.Countries.OrderBy(Function(c) c.Name), Nothing)
                Case "OrderProcessing/ProcessGiftCard"
                    Return Result(ProcessGiftCard(DirectCast(args("request"), JObject)), Nothing)
                Case "OrderProcessing/LoadCouponFromBusinessKey"
                    DeviceOf(args)
                    Return Result(_data.Coupons.FirstOrDefault(Function(c) String.Equals(c.Code, args.Value(Of String)("code"), StringComparison.OrdinalIgnoreCase)), Nothing)
                Case "OrderProcessing/GetAllActiveCouponsByChannel"
                    DeviceOf(args)
                    Return Result(_data.Coupons.Where(AddressOf IsActive), Nothing)
                Case "OrderProcessing/GetAllActiveCoupons"
                    Return Result(_data.Coupons.Where(AddressOf IsActive), Nothing)
                Case "OrderProcessing/CalculateOrder"
                    Return CalculateOrder(Of Order)(args)
                Case "OrderProcessing/CalculateTransactionDiscounts"
                    Return CalculateOrder(Of Transaction)(args)
                Case "OrderProcessing/GetShippingAddresses"
                    Return Result(_data.ShippingAddresses.Where(Function(a) a.CustomerId = args.Value(Of Integer)("customerId")), Nothing)
                Case "OrderProcessing/SaveShippingAddress"
                    Dim problems As New List(Of ProblemReport)
                    Return Result(SaveShippingAddress(args("address").ToObject(Of ShippingAddress)(), problems), problems)
                Case "OrderProcessing/GetShippingPrices"
                    Return Result(ShippingPrices(args("address").ToObject(Of ShippingAddress)(), args("lines").ToObject(Of OrderLine())()), Nothing)
                Case "OrderProcessing/RecordVisit"
                    DeviceOf(args)
                    Return Result(View(RecordVisit(args.Value(Of Integer)("customerId")), AllLists), Nothing)
                Case "OrderProcessing/LoadTransaction"
                    Return Result(_data.Transactions.FirstOrDefault(Function(t) t.StoreId = args.Value(Of Integer)("storeId") AndAlso t.TransactionNumber = args.Value(Of Integer)("transactionNumber")), Nothing)
                Case "OrderProcessing/SubmitBalances"
                    Return SubmitBalances(args)
                Case "OrderProcessing/SubmitOrder"
                    Return SubmitOrder(args("order").ToObject(Of Order)())
            End Select
            If operation.StartsWith("api/v4/") Then Return RestAnswer(operation, args)
            Throw New ServiceFaultException("No operation " & operation & ".")
        End Function

        Private Shared Function Result(ByVal value As Object, ByVal problems As List(Of ProblemReport)) As JObject
            Dim answer As New JObject From {{"Result", If(value Is Nothing, JValue.CreateNull(), JToken.FromObject(value))}}
            If problems IsNot Nothing Then answer.Add("problems", JToken.FromObject(problems))
            Return answer
        End Function

        Private Function DeviceOf(ByVal args As JObject) As Device
            Dim key = args.Value(Of String)("deviceKey")
            Dim device = _data.Devices.FirstOrDefault(Function(d) d.DeviceKey = key)
            If device Is Nothing Then Throw New ServiceFaultException("Unknown device key '" & key & "'.")
            Return device
        End Function

        ''' <summary>The customer with the id; an unknown id is refused.</summary>
        Private Function CustomerOf(ByVal customerId As Integer) As Customer
            Dim customer = _data.Customers.FirstOrDefault(Function(c) c.Id = customerId)
            If customer Is Nothing Then Throw New ServiceFaultException("No customer has id " & customerId & ".")
            Return customer
        End Function

        ''' <summary>The text (case-insensitive) in the account number, a name, the e-mail address or the phone number.</summary>
        Private Shared Function Matches(ByVal customer As Customer, ByVal text As String) As Boolean
            Return {customer.AccountNumber, customer.FirstName & " " & customer.LastName, customer.EmailAddress, customer.PhoneNumber}.Any(
                Function(field) field IsNot Nothing AndAlso field.IndexOf(If(text, ""), StringComparison.OrdinalIgnoreCase) >= 0)
        End Function

        ''' <summary>A copy of the customer with the lists that entities names, each membership with its group.</summary>
        Private Function View(ByVal customer As Customer, ByVal entities As CustomerEntities) As Customer
            If customer Is Nothing Then Return Nothing
            Dim copy = JToken.FromObject(customer).ToObject(Of Customer)()
            If (entities And CustomerEntities.ClubMemberships) = 0 Then copy.ClubMemberships = {}
            If (entities And CustomerEntities.ProgramMemberships) = 0 Then copy.ProgramMemberships = {}
            If (entities And CustomerEntities.GroupMemberships) = 0 Then copy.GroupMemberships = {}
            For Each membership In copy.GroupMemberships
                membership.SubscriberGroup = _data.SubscriberGroups.FirstOrDefault(Function(g) g.Id = membership.SubscriberGroupId)
            Next
            Return copy
        End Function

        ''' <summary>
        ''' Stores a new customer (Id 0: next id, account number C and 1000 + id when none is given) or
        ''' replaces an existing one, keeping its memberships (they are saved on their own). An account
        ''' number another customer has, or an unknown id, is a problem.
        ''' </summary>
        Private Function SaveCustomer(ByVal customer As Customer, ByVal problems As List(Of ProblemReport)) As Customer
            Dim existing = _data.Customers.FirstOrDefault(Function(c) c.Id = customer.Id)
            If customer.Id <> 0 AndAlso existing Is Nothing Then
                problems.Add(New ProblemReport With {.Number = 1, .Message = "No customer has id " & customer.Id & "."})
                Return Nothing
            End If
            If Not String.IsNullOrEmpty(customer.AccountNumber) AndAlso _data.Customers.Any(Function(c) c.Id <> customer.Id AndAlso c.AccountNumber = customer.AccountNumber) Then
                problems.Add(New ProblemReport With {.Number = 2, .Message = "Account number " & customer.AccountNumber & " belongs to another customer."})
                Return Nothing
            End If
            If existing Is Nothing Then
                customer.Id = _data.Customers.Select(Function(c) c.Id).DefaultIfEmpty().Max() + 1
                If String.IsNullOrEmpty(customer.AccountNumber) Then customer.AccountNumber = "C" & (1000 + customer.Id)
                customer.ClubMemberships = {}
                customer.ProgramMemberships = {}
                customer.GroupMemberships = {}
                _data.Customers.Add(customer)
            Else
                customer.ClubMemberships = existing.ClubMemberships
                customer.ProgramMemberships = existing.ProgramMemberships
                customer.GroupMemberships = existing.GroupMemberships
                _data.Customers(_data.Customers.IndexOf(existing)) = customer
            End If
            Return customer
        End Function

        ''' <summary>Adds the customer to the group; Nothing, with the problem, for an unknown customer or group or an existing membership.</summary>
        Private Function AddMembership(ByVal customer As Customer, ByVal groupId As Integer, ByVal source As SignupPoints, ByVal problems As List(Of ProblemReport)) As SubscriberGroupMembership
            Dim group = _data.SubscriberGroups.FirstOrDefault(Function(g) g.Id = groupId)
            If customer Is Nothing OrElse group Is Nothing Then
                problems.Add(New ProblemReport With {.Number = 3, .Message = "Unknown customer or subscriber group " & groupId & "."})
                Return Nothing
            End If
            If customer.GroupMemberships.Any(Function(m) m.SubscriberGroupId = groupId) Then
                problems.Add(New ProblemReport With {.Number = 4, .Message = "The customer is already a member of " & group.Name & "."})
                Return Nothing
            End If
            Dim membership As New SubscriberGroupMembership With {
                .Id = _data.Customers.SelectMany(Function(c) c.GroupMemberships).Select(Function(m) m.Id).DefaultIfEmpty().Max() + 1,
                .SubscriberGroupId = groupId, .CustomerId = customer.Id, .SignupSource = source, .Created = Date.UtcNow}
            customer.GroupMemberships = customer.GroupMemberships.Concat({membership}).ToArray()
            Return New SubscriberGroupMembership With {.Id = membership.Id, .SubscriberGroupId = groupId, .CustomerId = customer.Id, .SignupSource = source, .Created = membership.Created, .SubscriberGroup = group}
        End Function

        ''' <summary>
        ''' Every customer with the address; a new customer when there is none. When exactly one
        ''' customer has it, that customer joins the groups. An empty address is a problem.
        ''' </summary>
        Private Function RegisterEmailAddress(ByVal args As JObject, ByVal entities As CustomerEntities) As JObject
            Dim problems As New List(Of ProblemReport)
            Dim address = args.Value(Of String)("emailAddress")
            Dim source As SignupPoints = args.Value(Of Integer)("signupPoint")
            If String.IsNullOrWhiteSpace(address) Then
                problems.Add(New ProblemReport With {.Number = 5, .Message = "An e-mail address is required."})
                Return Result(New Customer() {}, problems)
            End If
            Dim found = _data.Customers.Where(Function(c) String.Equals(c.EmailAddress, address, StringComparison.OrdinalIgnoreCase)).ToList()
            If found.Count = 0 Then found.Add(SaveCustomer(New Customer With {.EmailAddress = address, .SignupSource = source, .Created = Date.UtcNow}, problems))
            If found.Count = 1 Then
                For Each groupId In args("groupIds").ToObject(Of Integer())()
                    AddMembership(found(0), groupId, source, problems)
                Next
            End If
            Return Result(found.Select(Function(c) View(c, entities)).ToArray(), problems)
        End Function
    End Class
End Namespace
