' Keeps one cached record of the sale in progress at the till. It uses that record to turn the
' till's transaction into a sales order, and to write a returned sales order back onto the till.
' The till's session, transaction and entries arrive as Object and are used through late binding,
' so their members are resolved only at run time. GetPOSTransactionInfo creates the shared record
' on first use; the Update and Set methods fill it, BuildSalesOrder reads it together with the
' till entries, and SalesOrderToTransaction merges an order's lines into it and pushes quantities,
' prices and discounts back into the till entries. Cached order lines are tied to till entries by
' entry key, and the order, package and transaction global ids are created once and reused until
' ClearPOSTransInfo drops the record. Entries whose lookup code is the shipping or order discount
' code are handled as charges and discounts, not as products.
Imports System.Text
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.DB
Imports GARLAVEX.RetailFramework.Entities
Imports GARLAVEX.RetailFramework.BusinessTypes
Imports GARLAVEX.RetailFramework.Logging
Imports GARLAVEX.RetailFramework.WindowsHelper
Imports GARLAVEX.RetailFramework.StrUtil
Imports GARLAVEX.RetailFramework.CentralWebService
Namespace LanbeLor
    ''' <summary>
    ''' Every member is Shared and works on the one cached record in posTransactionInfo, so all
    ''' callers in the process see the same sale until ClearPOSTransInfo resets it. The attribute
    ''' keeps the class out of COM exposure.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class HookUtils
        ' This holds the information related to the current transaction.
        ' This is for 'One' transaction at a time
        Private Shared posTransactionInfo As GARLAVEX.RetailFramework.Entities.POSTransaction

        'Constants
        Public Const ShipServiceLookupCode As String = "EVTSHIPSERVICE"
        ''' <summary>
        ''' These item lookup codes mark till entries that stand for a shipping charge and for an
        ''' order level discount. Such entries are priced and discounted separately and are not
        ''' turned into order lines when an order is built from the till.
        ''' </summary>
        Public Const OrderDiscountLookupCode As String = "ORDERDISCOUNT"

        ''' <summary>
        ''' Logs the wall-clock time elapsed since startTime, in seconds.
        ''' </summary>
        Public Shared Sub LogProcessTime(ByVal hookType As String, ByVal startTime As DateTime)
            ' CInt rounds the milliseconds to a whole number before the division, so 1234.6 ms
            ' becomes 1235 and is logged as 0001.2350 seconds.
            Dim processTimeMilliseconds As Integer = CInt((DateTime.Now.Subtract(startTime)).TotalMilliseconds)
            Logger.LogTrace(LogCategory.Hook, LogTraceLevel.Info, hookType, "ProcessTime = {0:0000.0000} seconds.", processTimeMilliseconds / 1000)
        End Sub

        ''' <summary>
        ''' Adds a tender entry to the order for each till tender that was entered and whose
        ''' description matches a tender name in the database. The tender list is loaded once before
        ''' the loop and searched for each till tender by FindTender. Unmatched tenders and tenders
        ''' not entered are skipped without notice.
        ''' </summary>
        Public Shared Sub SetOrderTenders(ByVal transaction As Object, ByVal order As SalesOrder)

            Dim posOrderTender As GARLAVEX.RetailFramework.Entities.Tender = CType(GARLAVEX.RetailFramework.GlobalRegistry.Factory.CreateEntity("Tender"), GARLAVEX.RetailFramework.Entities.Tender)
            Dim tenderList As ArrayList = GARLAVEX.RetailFramework.DB.DBEntityMapper.GetMapper(Of GARLAVEX.RetailFramework.Entities.Tender).GetAll()
            For Each tempTender As Object In transaction.Tenders
                posOrderTender = FindTender(tenderList, tempTender.Descriptor.Description)
                ' And evaluates both sides, so Entered is read even when no tender matched; the
                ' entry is added only when both conditions hold.
                If Not (posOrderTender Is Nothing) And tempTender.Entered = True Then
                    Dim tentry As New GARLAVEX.RetailFramework.Entities.TenderEntry
                    ' The net amount is what was taken in minus the change given back, e.g. 50.00
                    ' in and 7.25 out gives 42.75.
                    Dim tenderamount As Decimal = tempTender.AmountIn - tempTender.AmountOut
                    tentry.AmountIn = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(tenderamount)
                    ' Entries are marked approved and captured and each gets a fresh system global
                    ' id, so each call adds a new set of entries to the order.
                    tentry.Approved = True
                    tentry.Captured = True
                    tentry.Tender = posOrderTender
                    tentry.GlobalId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(GARLAVEX.RetailFramework.DB.DBEntityMapper.CreateSystemGlobalId())
                    order.TenderEntries.Add(tentry)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the shared record for the sale in progress. On first use it is created with
        ''' empty order and package global ids, a null order id and an empty OrderInfo.
        ''' PopulateIdentifiers, AddPackage and GetTransactionGlobalId test those empty ids to
        ''' decide whether to create new ones.
        ''' </summary>
        Public Shared Function GetPOSTransactionInfo() As GARLAVEX.RetailFramework.Entities.POSTransaction
            If posTransactionInfo Is Nothing Then
                Logger.LogTrace(LogCategory.Hook, "HookUtils.GetPOSTransactionInfo", "Creating new POSTransInfo")
                posTransactionInfo = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.CreateEntity(Of GARLAVEX.RetailFramework.Entities.POSTransaction)()
                posTransactionInfo.OrderGlobalId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString
                posTransactionInfo.OrderGarlavexId = GARLAVEX.RetailFramework.BusinessTypes.BusinessId.Null
                posTransactionInfo.PackageGlobalId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString
                posTransactionInfo.Info = New GARLAVEX.RetailFramework.Entities.OrderInfo
            End If

            Return posTransactionInfo
        End Function

        ''' <summary>
        ''' Copies the cached tax group's id and code onto the order, then takes the order tax rate
        ''' from the till entries.
        ''' </summary>
        Private Shared Sub GetTaxInfo(ByVal transaction As Object, ByVal order As SalesOrder)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()

            ' Without a tax group set through SetOrderTaxGroup, the order's tax group id and code
            ' stay as created.
            If Not (tranInfo.TaxGroup Is Nothing) Then
                order.TaxGroupId = tranInfo.TaxGroup.Id
                order.TaxCode = tranInfo.TaxGroup.Code
            End If

            ' The first entry with a nonzero rate wins: rates 0, 0.07 and 0.05 give 0.07. If every
            ' rate is zero, or there are no entries, the rate falls through to 0.
            For Each entry As Object In transaction.Entries
                If entry.TaxRate <> 0.0 Then
                    order.TaxRate = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.TaxRate))
                    Exit Sub
                End If
            Next

            order.TaxRate = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(0D)
        End Sub

        ''' <summary>
        ''' Gives the order the cached global id, creating it on the first build of this sale, so
        ''' building the order again for the same sale keeps the same global id. The order's remote
        ''' id also comes from the cache and stays null until UpdateOrderId stores one.
        ''' </summary>
        Private Shared Sub PopulateIdentifiers(ByVal order As SalesOrder)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()

            If GARLAVEX.RetailFramework.BusinessTypes.BusinessString.IsNullOrEmpty(tranInfo.OrderGlobalId) Then
                tranInfo.OrderGlobalId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(GARLAVEX.RetailFramework.DB.DBEntityMapper.CreateSystemGlobalId)
                Logger.LogTrace(LogCategory.Hook, "HookUtils.PopulateIdentifiers", "Created new OrderGlobalId = {0}", tranInfo.OrderGlobalId)
            Else
                Logger.LogTrace(LogCategory.Hook, "HookUtils.PopulateIdentifiers", "Using existing OrderGlobalId = {0}", tranInfo.OrderGlobalId)
            End If

            order.GlobalId = tranInfo.OrderGlobalId
            order.GarlavexId = tranInfo.OrderGarlavexId

            ' Only the Canada and Mexico compliance bits are carried onto the order flags. They
            ' are ORed in, so flags already on the order are kept.
            If (tranInfo.ComplianceFlags And OrderComplianceFlags.ShipToCanada) = OrderComplianceFlags.ShipToCanada Then
                order.OrderFlags = order.OrderFlags Or OrderFlags.ShipToCanada
            End If

            If (tranInfo.ComplianceFlags And OrderComplianceFlags.ShipToMexico) = OrderComplianceFlags.ShipToMexico Then
                order.OrderFlags = order.OrderFlags Or OrderFlags.ShipToMexico
            End If

        End Sub

        ''' <summary>
        ''' Replaces the cached OrderInfo; GetPosOrderInfo returns it, and BuildSalesOrder casts it
        ''' back to OrderInfo.
        ''' </summary>
        Private Shared Sub SetPosOrderInfo(ByVal orderInfo As GARLAVEX.RetailFramework.Entities.OrderInfo)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            tranInfo.Info = orderInfo
        End Sub

        Public Shared Function GetPosOrderInfo() As Object
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            Return tranInfo.Info
        End Function

        ''' <summary>
        ''' Builds a shipping package for a shipping charge entry and adds it to the order, always
        ''' with package number 1. The package id is the one UpdatePackageId stored after an earlier
        ''' save, so rebuilding the order refers to the same package.
        ''' </summary>
        Friend Shared Sub AddPackage(ByVal transaction As Object, ByVal transactionLine As Object, ByVal order As SalesOrder)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()

            ' Only the first package built for a sale creates the global id; later calls reuse it.
            If GARLAVEX.RetailFramework.BusinessTypes.BusinessString.IsNullOrEmpty(tranInfo.PackageGlobalId) Then
                tranInfo.PackageGlobalId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(GARLAVEX.RetailFramework.DB.DBEntityMapper.CreateSystemGlobalId)
                Logger.LogTrace(LogCategory.Hook, "HookUtils.AddPackage", "Created new PackageGlobalId = {0}", tranInfo.PackageGlobalId)
            Else
                Logger.LogTrace(LogCategory.Hook, "HookUtils.AddPackage", "Using existing PackageGlobalId = {0}", tranInfo.PackageGlobalId)
            End If

            Dim pkg As New GARLAVEX.RetailFramework.Entities.ShipPackage
            pkg.GlobalId = tranInfo.PackageGlobalId
            pkg.GarlavexId = tranInfo.PackageGarlavexId

            ' The site is loaded from the registry's site id to get the remote id put on the
            ' package.
            Dim store As New GARLAVEX.RetailFramework.Entities.Site
            store.Load(New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(GARLAVEX.RetailFramework.GlobalRegistry.SiteId))
            pkg.SiteGarlavexId = store.GarlavexId

            pkg.Delivered = False
            ' The shipping charge is the entry's full price, whatever discount or override
            ' follows.
            pkg.ShippingCharge = CDec(transactionLine.FullPrice)

            ' With PriceSource 16, the gap between full price and price is recorded as a discount;
            ' any other price difference is recorded as an override. Full 20.00 and price 15.00
            ' give a 5.00 discount under PriceSource 16 and an override of 15.00 otherwise; equal
            ' prices set neither.
            If transactionLine.PriceSource = 16 Then
                pkg.Discount = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(transactionLine.FullPrice) - CDec(transactionLine.Price))
            ElseIf transactionLine.FullPrice <> transactionLine.Price Then
                pkg.ShippingOverride = CDec(transactionLine.Price)
                pkg.ShippingOverriden = True
            End If
            ' The ship date comes from the cached record, and the shipping tax from the entry.
            pkg.ShippedDate = tranInfo.ShipDate
            pkg.ShippingTax = CDec(transactionLine.Tax)

            Dim packageTitle As New Text.StringBuilder
            Dim shipService As New Entities.ShippingService
            ' The service is loaded by the id on the till's shipping data, not by the entry, so
            ' every package built for one transaction gets the same service.
            shipService.Load(New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(CInt(transaction.Shipping.Service.ID)))

            Dim ServiceName As String = shipService.Name
            Dim carrier As ShippingCarrier = Entities.BusinessRegistry.Factory.Load(Of ShippingCarrier)(shipService.CarrierId)
            'Note: Both the Carrier and Service names must be used for the package title.
            'Example: CarrierName = "UPS" ServiceName = "Next Day Air Early A.M."
            'Title Result: "UPS Next Day Air Early A.M."

            'However in some cases, bloated names shown above are preprocessed by the 
            'RMS UI to contain only one of the names. 
            'Example: In the above case RMS UI might show Shipping Service as "Next Day Air Early A.M."
            'Result If :
            'Title Result: "UPS - Next Day Air Early A.M." ' Note the Inserted "-"
            'Result Else:
            'Title Result: "Next Day Air Early A.M."

            'The code below does employ some logic to prevent appending the Carrier to anything 
            'that already starts with the Carrier Name, but it contains no logic to determine if 
            'ServiceName contains or equals CarrierName. So in the case where ServiceName = CarrierName 
            'The Title will not bloat but may not match RMS UI.

            'Title Assembly Code
            If Not carrier Is Nothing Then
                Dim CarrierName As String = CStr(carrier.Name)
                ' Compares the carrier name with the same number of leading characters of the
                ' service name, using String.Compare's default culture-sensitive, case-sensitive
                ' rules. Carrier Acme with service Acme Ground matches and gives Acme Ground; with
                ' service Ground, the prefix Grou differs and gives Acme - Ground. A service name
                ' shorter than the carrier name is prefixed.
                If String.Compare(CarrierName, ServiceName.Substring(0, Math.Min(CarrierName.Length, ServiceName.Length))) <> 0 Then
                    packageTitle.AppendFormat("{0} - ", carrier.Name)
                End If
            End If
            ' The service name is appended in every case, after the optional carrier prefix; with
            ' no carrier loaded, the title is just the service name.
            packageTitle.Append(shipService.Name)

            pkg.ShippingService = shipService
            pkg.Title = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(packageTitle.ToString())
            pkg.PackageNumber = 1
            order.Packages.Add(pkg)
        End Sub

        ''' <summary>
        ''' Stores the order's remote id after the order is saved, so later builds of this sale give
        ''' the order that id through PopulateIdentifiers.
        ''' </summary>
        Public Shared Sub UpdateOrderId(ByVal orderGarlavexId As GARLAVEX.RetailFramework.BusinessTypes.BusinessId)
            Logger.LogTrace(LogCategory.Hook, "HookUtils.UpdateOrderId", "OrderGarlavexId = {0}", orderGarlavexId)

            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            If tranInfo Is Nothing Then
                Exit Sub
            End If

            tranInfo.OrderGarlavexId = orderGarlavexId
        End Sub

        ''' <summary>
        ''' Adds compliance bits to the cached set by OR. Bits are not removed here; they go only
        ''' when ClearPOSTransInfo discards the record. PopulateIdentifiers reads them.
        ''' </summary>
        Public Shared Sub UpdateComplianceFlags(ByVal complianceFlags As GARLAVEX.RetailFramework.Entities.OrderComplianceFlags)
            Logger.LogTrace(LogCategory.Hook, "HookUtils.UpdateComplianceFlags", "ComplianceFlags = {0}", complianceFlags)

            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            If tranInfo Is Nothing Then
                Exit Sub
            End If

            tranInfo.ComplianceFlags = tranInfo.ComplianceFlags Or complianceFlags
        End Sub

        ''' <summary>
        ''' Linear search that returns the first tender whose name equals the description, or
        ''' Nothing. Every element of tenderList must be a Tender, or the loop's cast fails.
        ''' </summary>
        Public Shared Function FindTender(ByVal tenderList As ArrayList, ByVal tenderDescription As String) As GARLAVEX.RetailFramework.Entities.Tender
            For Each tmptender As GARLAVEX.RetailFramework.Entities.Tender In tenderList
                If CStr(tmptender.Name) = tenderDescription Then
                    Return tmptender
                End If
            Next

            Return Nothing
        End Function


        ''' <summary>
        ''' Maps a remote id to the local id of an entity of the given type by loading the entity
        ''' through its remote id. Returns Nothing when the load fails, so callers must check the
        ''' result before use.
        ''' </summary>
        Public Shared Function LocalIdFromRemote(ByVal type As Type, ByVal remoteId As GARLAVEX.RetailFramework.BusinessTypes.BusinessId) As GARLAVEX.RetailFramework.BusinessTypes.BusinessId
            Dim ent As GARLAVEX.RetailFramework.Entity = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.CreateEntity(type)
            If ent.LoadByGarlavexId(remoteId) Then
                Return ent.Id
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Ordinal, case-insensitive match on item lookup codes across all till entries; a
        ''' transaction with no entries returns False.
        ''' </summary>
        Public Shared Function IsProductInTransaction(ByVal transaction As Object, ByVal itemLookupCode As String) As Boolean
            For Each tLine As Object In transaction.Entries
                If String.Compare(tLine.Item.ItemLookupCode, itemLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return True
                End If
            Next
            Return False

        End Function

        ''' <summary>
        ''' Loads the framework customer whose local id is the till customer's ID, but only when the
        ''' till reports a customer loaded. Otherwise it returns Nothing, which BuildSalesOrder
        ''' treats as no purchaser and no receiver.
        ''' </summary>
        Public Shared Function LoadCustomer(ByVal transaction As Object) As GARLAVEX.RetailFramework.Entities.Customer
            Dim loadedCustomer As GARLAVEX.RetailFramework.Entities.Customer = Nothing

            If transaction.Customer.Loaded = True Then
                loadedCustomer = GARLAVEX.RetailFramework.DB.EntityContext2.Load(Of GARLAVEX.RetailFramework.Entities.Customer)(New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(CInt(transaction.Customer.ID)))
            End If

            Return loadedCustomer
        End Function

        ''' <summary>
        ''' Builds a new SalesOrder entity based
        ''' on the PosLog Transaction data and OrderInfo data.
        ''' </summary>
        ''' <remarks>
        ''' If the current transaction is a SUSPEND,
        ''' RECALL or a non-DP COMPLETE transaction, the
        ''' OrderInfo will be empty. This affects all
        ''' sorts of rules that our framework needs.
        ''' Also, if data about this order exists in the
        ''' Central system, it should come down in the
        ''' OrderInfo object.
        '''
        ''' This makes use of the "HookUtils.PosTransactionInfo"
        ''' This is defined BEFORE the AddLineItem and AddTenderLine
        ''' events and stores compliance information.
        ''' </remarks>
        Public Shared Function BuildSalesOrder(ByVal session As Object, ByVal customer As GARLAVEX.RetailFramework.Entities.Customer, ByVal transaction As Object, _
                                        ByVal excludeDiscountLines As Boolean, ByVal populateShippingInfo As Boolean) As GARLAVEX.RetailFramework.Entities.SalesOrder
            Logger.LogTrace(LogCategory.Hook, "HookUtils.BuildSalesOrder", "")

            ' Grab the current Store
            Dim store As New GARLAVEX.RetailFramework.Entities.Site
            store.LoadByGarlavexId(New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(GARLAVEX.RetailFramework.GlobalRegistry.SiteId))

            ' The order starts as a fully paid in-store sale with amounts copied from the till.
            ' Created and Updated share one timestamp, while OrderDate takes a second reading of
            ' the clock.
            Dim order As GARLAVEX.RetailFramework.Entities.SalesOrder = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.CreateEntity(Of GARLAVEX.RetailFramework.Entities.SalesOrder)()
            order.PaymentStatus = GARLAVEX.RetailFramework.Entities.PaymentStatus.FullPayment
            order.SalesChannel = GARLAVEX.RetailFramework.Entities.SalesChannel.Instore
            order.SiteId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(GARLAVEX.RetailFramework.GlobalRegistry.SiteId)
            order.Subtotal = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(transaction.SubTotal))
            order.Tax = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(transaction.SalesTax))
            order.Total = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(transaction.Total))
            order.Created = DateTime.Now
            order.Updated = order.Created
            order.OrderDate = DateTime.Now

            order.IsTaxable = transaction.Taxable

            ' Maps the till's recall type codes to the framework enum; any other value leaves
            ' RecallType as the new entity had it.
            Select Case transaction.RecallType
                Case 0 'RECALL_TYPE_NONE
                    order.RecallType = GARLAVEX.RetailFramework.Entities.RecallType.None

                Case 1 'RECALL_TYPE_SUSPEND
                    order.RecallType = GARLAVEX.RetailFramework.Entities.RecallType.Suspend

                Case 2 'RECALL_TYPE_LAYAWAY_CREATION
                    order.RecallType = GARLAVEX.RetailFramework.Entities.RecallType.LayawayCreation

                Case 3 'RECALL_TYPE_LAYAWAY_PAYMENT
                    order.RecallType = GARLAVEX.RetailFramework.Entities.RecallType.LayawayPayment

                Case 4 'RECALL_TYPE_ORDER_CREATION
                    order.RecallType = GARLAVEX.RetailFramework.Entities.RecallType.OrderCreation

                Case 5 'RECALL_TYPE_ORDER_PAYMENT
                    order.RecallType = GARLAVEX.RetailFramework.Entities.RecallType.OrderPayment

            End Select

            ' Sets the order's global id, remote id and compliance flags from the cached record.
            PopulateIdentifiers(order)

            ' Purchaser and receiver are filled only when a customer was passed. The receiver's
            ' whole name goes into FirstName, and both state fields are converted by
            ' GetUSStateAbbreviation.
            If Not customer Is Nothing Then
                order.CustomerId = customer.Id
                order.Purchaser = New GARLAVEX.RetailFramework.Entities.PartySummary(customer)
                order.Purchaser.Address.State = GetUSStateAbbreviation(order.Purchaser.Address.State)

                Dim shipReceiver As New GARLAVEX.RetailFramework.Entities.DeliveryReceiver
                shipReceiver.FirstName = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(CStr(transaction.Shipping.Address.Name))
                shipReceiver.CompanyName = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(CStr(transaction.Shipping.Address.Company))
                shipReceiver.EMail = New GARLAVEX.RetailFramework.BusinessTypes.EmailAddress(CStr(transaction.Shipping.Address.EmailAddress))
                shipReceiver.Phone = New GARLAVEX.RetailFramework.BusinessTypes.Phone(CStr(transaction.Shipping.Address.PhoneNumber))
                shipReceiver.Fax = New GARLAVEX.RetailFramework.BusinessTypes.Phone(CStr(transaction.Shipping.Address.FaxNumber))
                shipReceiver.Address = New GARLAVEX.RetailFramework.Entities.Address
                shipReceiver.Address.Address1 = transaction.Shipping.Address.StreetAddress
                shipReceiver.Address.Address2 = transaction.Shipping.Address.StreetAddress2
                shipReceiver.Address.City = transaction.Shipping.Address.City
                shipReceiver.Address.State = GetUSStateAbbreviation(CStr(transaction.Shipping.Address.State))
                shipReceiver.Address.Zip = transaction.Shipping.Address.Zip
                shipReceiver.Address.Country = transaction.Shipping.Address.Country
                order.Receiver = shipReceiver
            End If

            ' For till orders, the order's local id is the till's order id; otherwise Id stays as
            ' created.
            If transaction.IsOrder Then
                order.Id = New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(CInt(transaction.OrderId))
            End If


            'Subtract the shipping amount
            order.Subtotal.Value -= ShippingServicePriceOnOrder(transaction.Entries)

            ' Rebuilds the order lines from the till entries and the cached lines, and sets
            ' ShippingCharge, packages and an OrderDiscount total. The subtotal above has already
            ' lost the shipping entry prices: 100.00 with a 12.00 shipping entry becomes 88.00.
            LoadOrderLinesFromTransaction(order, transaction)

            ' Tax group and tax rate come from the cache and the till entries.
            GetTaxInfo(transaction, order)

            'retrieve order info stored in hook utils
            order.Info = CType(GetPosOrderInfo(), OrderInfo)
            ' Must follow both the Info assignment and LoadOrderLinesFromTransaction, because it
            ' recomputes OrderDiscount from order.Info and order.OrderLines and replaces the total
            ' the line load accumulated.
            UpdateOrderDiscount(order)

            'get pos transaction info stores in hook.utils
            Dim tempPOSTransactionInfo As POSTransaction = GetPOSTransactionInfo()

            'copy carry over info from hook.utils to order
            order.IsGift = tempPOSTransactionInfo.IsGift
            ' The gift flag, custom codes and comment are copied unchanged from the cached record.
            order.CustomCode1 = tempPOSTransactionInfo.CustomCode1
            order.CustomCode2 = tempPOSTransactionInfo.CustomCode2
            order.CustomCode3 = tempPOSTransactionInfo.CustomCode3
            order.CustomCode4 = tempPOSTransactionInfo.CustomCode4
            order.Comment = tempPOSTransactionInfo.Comment


            Return order
        End Function

        ''' <summary>
        ''' Recomputes OrderDiscount as the order level discounts in Info plus each line's discount
        ''' times its quantity.
        ''' </summary>
        Private Shared Sub UpdateOrderDiscount(ByVal order As SalesOrder)
            'reset order discount
            order.OrderDiscount = New BusinessMoney(0D)

            If Not order.Info Is Nothing Then
                Dim discount As OrderDiscount
                For Each discount In order.Info.Discounts
                    order.OrderDiscount += discount.Discount
                Next
            End If

            'add discounts for discount groups and promo codes that are included in the orderline discount amount
            If Not order.OrderLines Is Nothing Then
                Dim line As OrderLine
                For Each line In order.OrderLines
                    If line.QuantityOrdered <> 0 Then
                        ' Info discounts of 5.00 and a line with discount 2.00 and quantity 3 give
                        ' 11.00. A line with zero quantity adds its discount once, and a negative
                        ' quantity lowers the total.
                        order.OrderDiscount += CDec(line.DiscountAmount) * CInt(line.QuantityOrdered)
                    Else
                        order.OrderDiscount += CDec(line.DiscountAmount)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Total price of every shipping charge entry, matched without regard to case; zero when
        ''' there are none.
        ''' </summary>
        Private Shared Function ShippingServicePriceOnOrder(ByVal entries As Object) As GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney
            Dim total As Decimal
            For Each entry As Object In entries
                If String.Compare(entry.Item.ItemLookupCode, ShipServiceLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                    total += CDec(entry.Price)
                End If
            Next
            Return CType(total, GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney)
        End Function

        ''' <summary>
        ''' Returns the first cached line whose Key equals the till entry key, or Nothing.
        ''' </summary>
        Private Shared Function FindOrderLineFromKey(ByVal key As String) As GARLAVEX.RetailFramework.Entities.OrderLine
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            Dim i As Integer
            For i = 0 To tranInfo.OrderLines.Count - 1
                If tranInfo.OrderLines(i).Key = key Then
                    Return CType(tranInfo.OrderLines(i), GARLAVEX.RetailFramework.Entities.OrderLine)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Walks the till entries once, handling order discount entries, shipping entries and
        ''' product entries. It then drops cached lines whose till entry is gone and puts the cached
        ''' lines on the order. Cached lines found by key are updated in place, so values carried
        ''' from earlier calls, such as the discount source and reason id, can survive.
        ''' </summary>
        Private Shared Sub LoadOrderLinesFromTransaction(ByVal order As GARLAVEX.RetailFramework.Entities.SalesOrder, ByVal transaction As Object)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            Dim recomputeDiscountSource As Boolean
            ' OrderDiscount is rebuilt from zero here; BuildSalesOrder later replaces it again in
            ' UpdateOrderDiscount.
            order.OrderDiscount = CType(0.0, Decimal)

            For Each entry As Object In transaction.Entries
                If String.Compare(entry.Item.ItemLookupCode, OrderDiscountLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                    ' Order discount entries carry a negative price, so subtracting adds to the
                    ' discount: a price of -10.00 adds 10.00. Zero-priced entries, such as those
                    ' reset by UpdateOrderLevelDiscounts, are skipped.
                    If entry.Price <> 0 Then
                        order.OrderDiscount -= CType(CDec(entry.Price), GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney)
                    End If
                    Continue For
                ElseIf String.Compare(entry.Item.ItemLookupCode, ShipServiceLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                    'this is shipping
                    'include shipping charge in order
                    order.ShippingCharge = CDec(entry.Price)

                    'set OrderDiscount for shipping discount
                    If entry.PriceSource = 16 Then
                        ' The shipping discount under PriceSource 16 is full price minus price,
                        ' e.g. 15.00 and 8.00 add 7.00. Each shipping entry overwrites
                        ' ShippingCharge and adds its own package through AddPackage.
                        order.OrderDiscount += CType((CDec(entry.FullPrice) - CDec(entry.Price)), GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney)
                    End If

                    'add shipping package
                    AddPackage(transaction, entry, order)

                Else
                    Dim tempOrderLine As GARLAVEX.RetailFramework.Entities.OrderLine = Nothing

                    ' Assume the discount source must be recomputed; only an unchanged cached
                    ' TotalDiscount line clears this below.
                    recomputeDiscountSource = True

                    'Currently the HookUtil.AddLineItem will create a transaction line entry
                    'for every value returned for a line (this means orderlines returned). We
                    'need to then check the current value being returned back to the RMS with
                    'that of the info returned from Central.
                    tempOrderLine = FindOrderLineFromKey(CStr(entry.Key))
                    ' A cached line for this key is reused; its fields are overwritten below
                    ' either way.
                    If Not tempOrderLine Is Nothing Then
                        If CInt(tempOrderLine.ProductId) = entry.Item.ID Then
                            ' A cached line keeps its discount source only when product, price,
                            ' discount and full price all match and it was a TotalDiscount line
                            ' still carrying PriceSource 16. Any other case leaves recomputeDiscountSource
                            ' set, so the source is recomputed below.
                            If tempOrderLine.Price = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.Price)) And _
                                    tempOrderLine.DiscountAmount = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.Discount)) And _
                                    tempOrderLine.FullPrice = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.FullPrice)) AndAlso _
                                    (tempOrderLine.DiscountSource = DiscountSource.TotalDiscount And entry.PriceSource = 16) Then
                                'same orderline, keep its order level discount
                                recomputeDiscountSource = False
                            End If
                        End If
                    Else
                        ' A till entry with no cached line gets a new one, keyed by the entry key
                        ' and stored in the cache, so the next build finds it.
                        tempOrderLine = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.CreateEntity(Of GARLAVEX.RetailFramework.Entities.OrderLine)()
                        tempOrderLine.Key = CStr(entry.Key)
                        tranInfo.OrderLines.Add(tempOrderLine)
                    End If

                    ' The product is loaded by the till item id, and VerifyGlobalId is called
                    ' before its GlobalId is copied onto the line.
                    Dim tempProduct As GARLAVEX.RetailFramework.Entities.Product = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.CreateEntity(Of GARLAVEX.RetailFramework.Entities.Product)()
                    tempProduct.Load(New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(CInt(entry.Item.ID)))
                    tempProduct.VerifyGlobalId()

                    ' Quantity, prices, tax and product data are overwritten from the till entry,
                    ' whether the line was cached or new.
                    tempOrderLine.QuantityOrdered = New GARLAVEX.RetailFramework.BusinessTypes.BusinessQuantity(CInt(entry.Quantity))
                    tempOrderLine.Price = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.Price))
                    tempOrderLine.DiscountAmount = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.Discount))
                    tempOrderLine.FullPrice = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.FullPrice))
                    tempOrderLine.Weight = New GARLAVEX.RetailFramework.BusinessTypes.BusinessQuantity(Convert.ToSingle(CDec(entry.Item.Weight)))
                    tempOrderLine.GarlavexId = tempProduct.GarlavexId
                    tempOrderLine.ProductGlobalId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(tempProduct.GlobalId)
                    tempOrderLine.ProductId = New GARLAVEX.RetailFramework.BusinessTypes.BusinessId(CInt(entry.Item.ID))
                    tempOrderLine.LookupCode = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(CStr(entry.Item.ItemLookupCode))
                    tempOrderLine.Description = New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(CStr(entry.Description))
                    tempOrderLine.IsTaxable = entry.Taxable
                    tempOrderLine.Tax = New GARLAVEX.RetailFramework.BusinessTypes.BusinessMoney(CDec(entry.Tax))

                    ' Since we cannot set the number of packages in RMS for now, default to 1 package
                    If tempOrderLine.PackageNumber = 0 Then
                        tempOrderLine.PackageNumber = 1
                    End If

                    ' Till price levels 0 to 3 map to 1 to 4; other values leave the line's
                    ' PriceLevel as it was, which for a new line is the entity's default.
                    Select Case transaction.PriceLevel
                        Case 0
                            tempOrderLine.PriceLevel = 1
                        Case 1
                            tempOrderLine.PriceLevel = 2
                        Case 2
                            tempOrderLine.PriceLevel = 3
                        Case 3
                            tempOrderLine.PriceLevel = 4
                    End Select

                    ' PriceSource 1 gives no discount source; any other value gives ProductGroup.
                    If recomputeDiscountSource = True Then
                        If entry.PriceSource <> 1 Then
                            tempOrderLine.DiscountSource = DiscountSource.ProductGroup
                        Else
                            tempOrderLine.DiscountSource = DiscountSource.None
                        End If
                    End If

                    ' A reason code on the entry sets the line's reason id; without one, a cached
                    ' line keeps its earlier reason id.
                    If Not entry.DiscountReasonCode Is Nothing Then
                        tempOrderLine.DiscountReasonId = New BusinessId(CInt(entry.DiscountReasonCode.ID))
                    End If

                    ' The discount is added once per line, not multiplied by quantity.
                    order.OrderDiscount += tempOrderLine.DiscountAmount
                End If
            Next

            'do the orderlines exist
            For i As Integer = tranInfo.OrderLines.Count - 1 To 0 Step -1
                ' Walks backwards so RemoveAt does not shift lines still to be visited; a cached
                ' line whose key no longer has a till entry is dropped.
                Dim tmpOrderLine As GARLAVEX.RetailFramework.Entities.OrderLine = CType(tranInfo.OrderLines(i), GARLAVEX.RetailFramework.Entities.OrderLine)

                Dim entry As Object = FindTransactionEntryByKey(transaction, tmpOrderLine.Key)
                If entry Is Nothing Then
                    tranInfo.OrderLines.RemoveAt(i)
                End If
            Next

            'copy orderlines from posTransactionInfo to sales order
            order.OrderLines = tranInfo.OrderLines
        End Sub

        ''' <summary>
        ''' Returns the first record with the given lookup code, or Nothing; records are matched on
        ''' lookup code alone.
        ''' </summary>
        Private Shared Function FindItemRecord(ByVal itemRecords As List(Of TransactionItemRecord), ByVal lookupCode As String, ByVal source As DiscountSource) As Object
            Dim i As Integer

            For i = 0 To itemRecords.Count - 1
                If itemRecords(i).LookupCode = lookupCode Then
                    Return itemRecords(i)
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Tallies quantities per lookup code before MergeOrderLines changes them. Bought sums
        ''' positive cached quantities, Returned sums the zero and negative ones, and FromCentral
        ''' sums the incoming order's quantities. Cached lines A 2 and A -1 with an incoming A 3
        ''' give one record with Bought 2, Returned -1 and FromCentral 3.
        ''' </summary>
        Private Shared Function SetupItemRecords(ByVal posOrderLines As ArrayList, ByVal centralOrderLines As ArrayList) As List(Of TransactionItemRecord)
            Dim itemRecords As New List(Of TransactionItemRecord)

            For i As Integer = 0 To posOrderLines.Count - 1
                Dim posOrderLine As OrderLine = posOrderLines(i)
                Dim itemRecord As TransactionItemRecord = FindItemRecord(itemRecords, posOrderLine.LookupCode, posOrderLine.DiscountSource)
                ' The first line seen with a lookup code, cached or incoming, creates its record.
                If itemRecord Is Nothing Then
                    itemRecord = New TransactionItemRecord
                    itemRecord.LookupCode = posOrderLine.LookupCode
                    itemRecord.DiscountSource = posOrderLine.DiscountSource
                    itemRecords.Add(itemRecord)
                End If


                If posOrderLine.QuantityOrdered > 0 Then
                    itemRecord.Bought += CDbl(posOrderLine.QuantityOrdered)
                Else
                    itemRecord.Returned += CDbl(posOrderLine.QuantityOrdered)
                End If
            Next

            For i As Integer = 0 To centralOrderLines.Count - 1
                Dim centralOrderLine As OrderLine = centralOrderLines(i)
                Dim itemRecord As TransactionItemRecord = FindItemRecord(itemRecords, centralOrderLine.LookupCode, centralOrderLine.DiscountSource)
                If itemRecord Is Nothing Then
                    itemRecord = New TransactionItemRecord
                    itemRecord.LookupCode = centralOrderLine.LookupCode
                    itemRecord.DiscountSource = centralOrderLine.DiscountSource
                    itemRecords.Add(itemRecord)
                End If

                itemRecord.FromCentral += CDbl(centralOrderLine.QuantityOrdered)
            Next

            Return itemRecords

        End Function

        ''' <summary>
        ''' Merges the incoming order's lines into the cached lines, so each incoming quantity
        ''' claims quantity on a cached line of the same product. bought(j) holds how much of cached
        ''' line j has been claimed so far. Whatever an incoming line cannot place is appended as a
        ''' new cached line. A final pass tops up any lookup code whose cached bought or returned
        ''' quantity fell short of the tallies taken before the merge, and the order ends up with
        ''' the cached lines.
        ''' </summary>
        Private Shared Sub MergeOrderLines(ByVal order As GARLAVEX.RetailFramework.Entities.SalesOrder)
            Dim posTransactionInfo As POSTransaction = GetPOSTransactionInfo()

            ' Pre-initializes bought array to zeroes
            Dim bought(posTransactionInfo.OrderLines.Count) As Integer

            ' Must run before the loops below, which change quantities on both sides.
            Dim itemRecords As List(Of TransactionItemRecord) = SetupItemRecords(posTransactionInfo.OrderLines, order.OrderLines)

            For i As Integer = 0 To order.OrderLines.Count - 1
                Dim centralLine As OrderLine = order.OrderLines(i)
                ' A PriceLevel 0 line pairs only with an unclaimed cached line whose
                ' DiscountSource is 1 and whose product and quantity are the same. A match claims
                ' the whole cached line and zeroes the incoming quantity; an unmatched line of
                ' this kind is not appended.
                If centralLine.PriceLevel = 0 Then
                    For j As Integer = 0 To posTransactionInfo.OrderLines.Count - 1
                        If bought(j) <= 0 Then
                            Dim rmsLine As OrderLine = posTransactionInfo.OrderLines.Item(j)
                            If rmsLine.DiscountSource = 1 And rmsLine.ProductId = centralLine.ProductId And _
                                rmsLine.QuantityOrdered = centralLine.QuantityOrdered Then
                                bought(j) = CInt(centralLine.QuantityOrdered)
                                centralLine.QuantityOrdered = 0
                                Exit For
                            End If
                        End If
                    Next
                Else
                    ' The first pass takes cached lines with the same product, a non-negative
                    ' quantity, unclaimed quantity left, and the same full price and discount
                    ' amount.
                    For j As Integer = 0 To posTransactionInfo.OrderLines.Count - 1
                        Dim rmsLine As OrderLine = posTransactionInfo.OrderLines.Item(j)

                        ' Skip if ProductIDs are not equal
                        If rmsLine.ProductId <> centralLine.ProductId Then
                            Continue For
                        End If

                        ' Cached return lines are never claimed by incoming lines, in either pass.
                        If rmsLine.QuantityOrdered < 0 Then
                            Continue For
                        End If

                        ' Skip this line if already processed
                        If bought(j) = CInt(rmsLine.QuantityOrdered) Then
                            Continue For
                        End If

                        ' New lines has less quantity than pushed lines on RMS side and all other values are the same
                        If rmsLine.FullPrice = centralLine.FullPrice And rmsLine.DiscountAmount = centralLine.DiscountAmount Then
                            ' With cached 5, nothing claimed and incoming 3, the line claims 3,
                            ' zeroes the incoming line and sets the cached quantity to the claimed
                            ' total of 3. Incoming 7 instead claims all 5 and carries 2 on to the
                            ' next cached line.
                            Dim unclaimedQuantity As Integer = CInt(rmsLine.QuantityOrdered) - bought(j)

                            If CInt(centralLine.QuantityOrdered) <= unclaimedQuantity Then
                                bought(j) += CInt(centralLine.QuantityOrdered)
                                centralLine.QuantityOrdered = 0
                                rmsLine.QuantityOrdered = CSng(bought(j))
                                Exit For
                            Else
                                bought(j) += unclaimedQuantity
                                centralLine.QuantityOrdered -= New BusinessQuantity(unclaimedQuantity)
                            End If
                        End If
                    Next
                    If centralLine.QuantityOrdered = 0 Then
                        Continue For
                    End If

                    ' The second pass ignores prices. The remaining quantity claims any cached
                    ' line of the same product with unclaimed quantity, and that cached line takes
                    ' the incoming line's prices and discount ids, plus a discount source from the
                    ' sign of its discount.
                    For j As Integer = 0 To posTransactionInfo.OrderLines.Count - 1
                        Dim rmsLine As OrderLine = posTransactionInfo.OrderLines.Item(j)

                        ' Skip if ProductIDs are not equal
                        If rmsLine.ProductId <> centralLine.ProductId Then
                            Continue For
                        End If

                        If rmsLine.QuantityOrdered < 0 Then
                            Continue For
                        End If

                        If bought(j) <> CInt(rmsLine.QuantityOrdered) Then
                            ' New line has less quantity than pushed line on RMS side
                            Dim unclaimedQuantity As Object = CInt(rmsLine.QuantityOrdered) - bought(j)
                            If CInt(centralLine.QuantityOrdered) <= unclaimedQuantity Then
                                bought(j) += CInt(centralLine.QuantityOrdered)
                                centralLine.QuantityOrdered = 0
                                rmsLine.QuantityOrdered = CSng(bought(j))
                            Else
                                bought(j) += unclaimedQuantity
                                centralLine.QuantityOrdered -= unclaimedQuantity
                            End If

                            ' Update rms line with data from new line
                            rmsLine.FullPrice = centralLine.FullPrice
                            rmsLine.Price = centralLine.Price
                            rmsLine.DiscountAmount = centralLine.DiscountAmount
                            rmsLine.DiscountReasonId = centralLine.DiscountReasonId
                            rmsLine.DiscountRuleId = centralLine.DiscountRuleId
                            ' A positive discount makes the line TotalDiscount, which
                            ' ResetOrderLineDiscounts and the cache-match test in
                            ' LoadOrderLinesFromTransaction look for; zero or negative gives None.
                            If rmsLine.DiscountAmount > 0D Then
                                rmsLine.DiscountSource = DiscountSource.TotalDiscount
                            Else
                                rmsLine.DiscountSource = DiscountSource.None
                            End If

                            ' Stops once the incoming quantity is used up; otherwise it goes on
                            ' claiming further cached lines.
                            If centralLine.QuantityOrdered = 0 Then Exit For
                        End If
                    Next

                    ' Leftover quantity becomes a new cached line. If that line has an empty key,
                    ' SalesOrderToTransaction adds a till entry for it.
                    If centralLine.QuantityOrdered > 0 Then
                        If centralLine.DiscountAmount > 0D Then
                            centralLine.DiscountSource = DiscountSource.TotalDiscount
                        Else
                            centralLine.DiscountSource = DiscountSource.None
                        End If
                        posTransactionInfo.OrderLines.Add(centralLine)
                        ' bought keeps one slot per cached line, the appended one included.
                        ReDim Preserve bought(posTransactionInfo.OrderLines.Count)
                    End If
                End If
            Next
            ' The final pass compares current cached totals per lookup code with the tallies taken
            ' before the merge and adds lines at the product's base price for any shortfall.
            ' Bought 5 with 3 now cached adds a line of 2; Returned -3 with -1 now cached adds a
            ' line of -2.
            For i As Integer = 0 To itemRecords.Count - 1
                Dim itemRecord As TransactionItemRecord = itemRecords(i)
                Dim totalBought As Double = 0.0
                Dim returned As Double = 0.0

                For j As Integer = 0 To posTransactionInfo.OrderLines.Count - 1
                    Dim line As OrderLine = posTransactionInfo.OrderLines(j)

                    If CStr(line.LookupCode) = itemRecord.LookupCode Then
                        If line.QuantityOrdered > 0 Then
                            totalBought += CDbl(line.QuantityOrdered)
                        Else
                            returned += CDbl(line.QuantityOrdered)
                        End If
                    End If
                Next

                If totalBought < itemRecord.Bought Then
                    Dim newLine As OrderLine = CType(CreateOrderLine(New BusinessString(itemRecord.LookupCode), New BusinessQuantity(CType(CSng(itemRecord.Bought - totalBought), BusinessQuantity))), OrderLine)

                    ' CreateOrderLine returns Nothing for an unknown lookup code, and then no line
                    ' is added.
                    If Not newLine Is Nothing Then
                        posTransactionInfo.OrderLines.Add(newLine)
                    End If
                End If
                If returned > itemRecord.Returned Then
                    Dim newLine As OrderLine = CType(CreateOrderLine(New BusinessString(itemRecord.LookupCode), New BusinessQuantity(CType(CSng(itemRecord.Returned - returned), BusinessQuantity))), OrderLine)

                    If Not newLine Is Nothing Then
                        posTransactionInfo.OrderLines.Add(newLine)
                    End If
                End If
            Next
            order.OrderLines = posTransactionInfo.OrderLines
        End Sub

        ''' <summary>
        ''' Builds a keyless line for the product found by lookup code, with Price and FullPrice
        ''' both at its base price; returns Nothing when no product has that lookup code.
        ''' </summary>
        Private Shared Function CreateOrderLine(ByVal lookupCode As BusinessString, ByVal quantity As BusinessQuantity) As Object
            Dim prod As Product = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.LoadByDomainId(Of GARLAVEX.RetailFramework.Entities.Product)(lookupCode)
            If prod Is Nothing Then
                Return Nothing
            End If
            Dim line As OrderLine = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.CreateEntity(Of OrderLine)()
            line.QuantityOrdered = quantity
            line.LookupCode = lookupCode
            line.ProductId = prod.Id
            line.Price = prod.Price.Base
            line.FullPrice = prod.Price.Base
            Return line
        End Function

        ''' <summary>
        ''' Linear search of till entries by key; returns Nothing when no entry has it.
        ''' </summary>
        Private Shared Function FindTransactionEntryByKey(ByVal transaction As Object, ByVal key As String) As Object
            For Each entry As Object In transaction.Entries
                If CStr(entry.Key) = key Then
                    Return entry
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the session reason code with the given id and ReasonCodeType 4. Returns Nothing
        ''' when none matches, which clears the entry's reason code wherever the result is assigned.
        ''' </summary>
        Private Shared Function FindReasonCodeFromId(ByVal session As Object, ByVal id As BusinessId) As Object
            For Each reasonCode As Object In session.ReasonCodes
                If CType(reasonCode.Id, Integer) = CInt(id) And reasonCode.ReasonCodeType = 4 Then
                    Return reasonCode
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Writes a sales order back onto the till transaction. With discounts, the incoming lines
        ''' are merged into the cached ones. When discounts are ignored, the cached lines' total
        ''' discounts are removed and the incoming lines are replaced by the cached lines. Order
        ''' discount entries are updated before the per-line values and shipping discounts after
        ''' them, and the cached Info takes the order's Info at the end.
        ''' </summary>
        Public Shared Sub SalesOrderToTransaction(ByRef session As Object, ByVal order As SalesOrder, ByVal applyFrequentBuyDiscounts As Boolean, ByVal ignoreDiscounts As Boolean)
            If Not ignoreDiscounts Then
                MergeOrderLines(order)
            Else
                ResetOrderLineDiscounts(order)
            End If

            ' Lines without a key are new to the till: each is added as an entry at its full
            ' price, and the entry's key is stored on the line. This must happen before the loop
            ' below, which finds entries by key.
            For Each line As OrderLine In order.OrderLines
                Dim ent As Object = Nothing
                'If line doesn't have a key, add it to transaction.
                If String.IsNullOrEmpty(line.Key) Then
                    Dim itemID As Integer = line.ProductId
                    Dim itemLookupCode As String = line.LookupCode
                    Dim itemQuantity As Double = line.QuantityOrdered
                    Dim itemPrice As Decimal = line.FullPrice
                    ent = session.Transaction.Entries.Add(itemID, itemLookupCode, itemQuantity, 0, False, itemPrice)
                    line.Key = ent.Key
                End If
            Next

            UpdateOrderLevelDiscounts(session, session.Transaction, order.Info)

            ' ProductGroup lines are left as the till priced them. For the rest, quantity and
            ' prices are pushed only when they differ, and then the reason code and price source
            ' are brought in line.
            For Each line As OrderLine In order.OrderLines
                Dim entry As Object = Nothing
                entry = FindTransactionEntryByKey(session.Transaction, line.Key)

                If Not CInt(line.DiscountSource) = DiscountSource.ProductGroup Then
                    If CDbl(entry.Quantity) <> CDbl(line.QuantityOrdered) Then
                        entry.SetQuantityPurchased(CDbl(line.QuantityOrdered))
                    End If

                    'Initialize Full Price for line item
                    If CDec(entry.FullPrice) <> CDec(line.FullPrice) Then
                        entry.SetFullPrice(CDec(line.FullPrice))
                    End If

                    If CDec(entry.Price) <> CDec(line.Price) Then
                        entry.SetPrice(CDec(line.Price))
                    End If

                    ' Three cases: add a reason code when the entry has none and the line has one,
                    ' clear it when the line has none, and replace it when the ids differ.
                    If entry.DiscountReasonCode Is Nothing Then
                        If Not BusinessType.IsNull(line.DiscountReasonId) Then
                            entry.DiscountReasonCode = FindReasonCodeFromId(session, line.DiscountReasonId)
                        End If
                    ElseIf BusinessType.IsNull(line.DiscountReasonId) Then
                        entry.DiscountReasonCode = Nothing
                    Else
                        If CInt(entry.DiscountReasonCode.Id) <> CInt(line.DiscountReasonId) Then
                            entry.DiscountReasonCode = FindReasonCodeFromId(session, line.DiscountReasonId)
                        End If
                    End If

                    ' DiscountSource None writes PriceSource 1; any other source writes 16.
                    If CInt(line.DiscountSource) = DiscountSource.None Then
                        entry.PriceSource = 1
                    Else
                        entry.PriceSource = 16
                    End If

                End If
            Next

            ' Shipping discounts are applied to the shipping entry after the product lines.
            UpdateShippingDiscounts(session, session.Transaction, order.Info)

            ' The cached Info now matches the order, so a later BuildSalesOrder sees these
            ' discounts.
            GetPOSTransactionInfo().Info = order.Info
        End Sub

        ''' <summary>
        ''' Keeps one order discount entry for each positive product discount in Info, where an
        ''' empty DiscountType counts as product. Every existing order discount entry is first reset
        ''' to price 0 with no reason and PriceSource 1, any missing entries are added, and each
        ''' discount is then written as a negative price on the next entry. Discounts of 5.00 and
        ''' 3.00 with one existing entry add one entry, then set prices -5.00 and -3.00. Surplus
        ''' entries stay at zero.
        ''' </summary>
        Private Shared Sub UpdateOrderLevelDiscounts(ByVal session As Object, ByVal transaction As Object, ByVal info As OrderInfo)
            Dim numProductDiscounts As Integer = 0
            For Each discount As OrderDiscount In info.Discounts
                If BusinessString.IsNullOrEmpty(discount.DiscountType) Or CStr(discount.DiscountType) = "Product" Then
                    'order discount for this product
                    If discount.Discount > 0 Then
                        numProductDiscounts += 1
                    End If
                End If
            Next

            Dim numOrderDiscountEntries As Integer = 0
            For Each entry As Object In transaction.Entries
                If entry.Item.ItemLookupCode = OrderDiscountLookupCode Then
                    entry.SetPrice(0)
                    entry.DiscountReasonCode = Nothing
                    entry.PriceSource = 1
                    numOrderDiscountEntries += 1
                End If
            Next

            If numProductDiscounts > numOrderDiscountEntries Then
                Dim orderDiscountProduct As GARLAVEX.RetailFramework.Entities.Product
                orderDiscountProduct = GARLAVEX.RetailFramework.Entities.BusinessRegistry.Factory.LoadByDomainId(Of GARLAVEX.RetailFramework.Entities.Product)(New GARLAVEX.RetailFramework.BusinessTypes.BusinessString(OrderDiscountLookupCode))
                ' Without the order discount product, no entries are added and the method returns
                ' before applying any discount, leaving existing entries at zero.
                If orderDiscountProduct Is Nothing Then
                    Logger.LogWarning(LogCategory.System, "HookUtils.UpdateOrderLevelDiscounts", "Unable to add order level discounts - ORDERDISCOUNT item not found.")
                    Exit Sub
                End If

                For i As Integer = numOrderDiscountEntries + 1 To numProductDiscounts
                    Dim itemID As Integer = orderDiscountProduct.Id
                    Dim itemLookupCode As String = orderDiscountProduct.LookupCode
                    Dim itemQuantity As Double = 1
                    Dim itemPrice As Decimal = 0
                    ' New entries start at price 0 and are priced by the loop below.
                    transaction.Entries.Add(itemID, itemLookupCode, itemQuantity, 0, True, itemPrice)
                Next
            End If

            ' entryIndex is 1-based and shared across all discounts. The nth qualifying discount
            ' is written to the nth ORDERDISCOUNT entry in till order. Advancing entryIndex first keeps
            ' one entry from taking two discounts.
            Dim entryIndex As Integer = 0
            For Each orderDisc As OrderDiscount In info.Discounts
                ' Skips discounts typed as anything but Product, and also zero discounts.
                If Not BusinessString.IsNullOrEmpty(orderDisc.DiscountType) And Not CStr(orderDisc.DiscountType) = "Product" Then
                    Continue For
                End If
                If orderDisc.Discount = 0 Then
                    Continue For
                End If

                entryIndex += 1
                Dim entry As Object = Nothing
                Do While entryIndex <= transaction.Entries.Count
                    If transaction.Entries(entryIndex).Item.ItemLookupCode = OrderDiscountLookupCode Then
                        entry = transaction.Entries(entryIndex)
                        Exit Do
                    End If

                    entryIndex += 1
                Loop

                ' The discount amount becomes a negative price with PriceSource 16 and the
                ' matching reason code.
                entry.SetPrice(-(CDec(orderDisc.Discount)))
                entry.PriceSource = 16
                entry.DiscountReasonCode = FindReasonCodeFromId(session, orderDisc.ReasonId)
            Next

        End Sub

        ''' <summary>
        ''' Sums all Shipping discounts in Info and takes the reason id of the last one that has a
        ''' reason. It then sets the first shipping charge entry's price to its full price minus
        ''' that sum: full price 15.00 with shipping discounts of 5.00 and 2.00 gives 8.00. A zero
        ''' total returns early and leaves the entry's price untouched.
        ''' </summary>
        Private Shared Sub UpdateShippingDiscounts(ByVal session As Object, ByVal transaction As Object, ByVal info As OrderInfo)
            Dim entry As Object
            Dim i As Integer
            Dim totalDiscount As Decimal = 0
            Dim reasonId As New BusinessId

            'calculate a total of the order discounts
            For Each discount As OrderDiscount In info.Discounts
                If CStr(discount.DiscountType) = "Shipping" Then
                    totalDiscount += CDec(discount.Discount)
                    If Not discount.ReasonId Is Nothing Then
                        reasonId = discount.ReasonId
                    End If
                End If
            Next

            'if the discounts total amount to 0 then there is no shipping discount
            'so we can skip the rest of this function
            If totalDiscount = 0 Then
                Exit Sub
            End If

            'get the entry for the shipping charge
            i = 1
            entry = Nothing
            ' Till entries are indexed from 1 here.
            Do While i <= transaction.Entries.Count
                If String.Compare(transaction.Entries(i).Item.ItemLookupCode, ShipServiceLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                    entry = transaction.Entries(i)
                    Exit Do
                End If
                i += 1
            Loop

            ' Without a shipping charge entry there is nothing to discount.
            If entry Is Nothing Then
                Exit Sub
            End If

            'set the price and subtract the Order level discount
            entry.SetPrice(entry.FullPrice - totalDiscount)
            ' PriceSource 16 marks the entry as discounted, as SalesOrderToTransaction does for
            ' discounted lines.
            entry.PriceSource = 16

            'set the reason code used to make the discount
            entry.DiscountReasonCode = FindReasonCodeFromId(session, reasonId)
        End Sub

        ''' <summary>
        ''' Undoes TotalDiscount lines in the cache by restoring full price and clearing the
        ''' discount amount, reason, rule and source; other lines are left as they are. The order's
        ''' lines are then replaced by the cached lines, so incoming lines play no part.
        ''' </summary>
        Private Shared Sub ResetOrderLineDiscounts(ByVal order As SalesOrder)
            Dim posTransactionInfo As POSTransaction = GetPOSTransactionInfo()
            Dim line As OrderLine
            For Each line In posTransactionInfo.OrderLines
                If line.DiscountSource = DiscountSource.TotalDiscount Then
                    line.Price = line.FullPrice
                    line.DiscountAmount = New BusinessMoney(0D)
                    line.DiscountReasonId = BusinessId.Null
                    line.DiscountRuleId = BusinessId.Null
                    line.DiscountSource = DiscountSource.None
                End If
            Next

            order.OrderLines = posTransactionInfo.OrderLines
        End Sub

        ''' <summary>
        ''' Stores the till's transaction state on the cached record.
        ''' </summary>
        Public Shared Sub UpdatePOSTransactionState(ByVal transaction As Object, ByVal state As GARLAVEX.RetailFramework.Entities.POSTransactionState)
            Logger.LogTrace(LogCategory.Hook, "HookUtils.UpdatePOSTransactionState", "State = {0}", state)

            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            If tranInfo Is Nothing Then
                Exit Sub
            End If

            tranInfo.State = state
        End Sub

        ''' <summary>
        ''' After an order is saved, finds its package with the cached package global id and keeps
        ''' that package's remote id, which AddPackage puts on the package in later builds. Nothing
        ''' changes when the order has no packages or none matches.
        ''' </summary>
        Public Shared Sub UpdatePackageId(ByVal order As GARLAVEX.RetailFramework.Entities.SalesOrder)
            Logger.LogTrace(LogCategory.Hook, "HookUtils.UpdatePackageId", "Order GarlavexId = {0}", order.GarlavexId)

            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()

            If Not order.Packages Is Nothing Then
                If order.Packages.Count > 0 Then
                    For Each pkg As GARLAVEX.RetailFramework.Entities.ShipPackage In order.Packages
                        If pkg.GlobalId = tranInfo.PackageGlobalId Then
                            tranInfo.PackageGarlavexId = pkg.GarlavexId
                            Exit For
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Discards the cached sale. The next GetPOSTransactionInfo starts a new record, so ids,
        ''' compliance flags, tax group and cached lines all start over.
        ''' </summary>
        Public Shared Sub ClearPOSTransInfo()
            posTransactionInfo = Nothing
        End Sub

        ''' <summary>
        ''' The tax group stored here is what GetTaxInfo copies onto the order.
        ''' </summary>
        Public Shared Sub SetOrderTaxGroup(ByVal taxGroup As TaxGroup)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            tranInfo.TaxGroup = taxGroup
        End Sub

        ''' <summary>
        ''' Stores the shipping options on the cached record.
        ''' </summary>
        Public Shared Sub SetOrderShippingOptions(ByVal options As CShipOptions)
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            tranInfo.ShippingOptions = options
        End Sub

        ''' <summary>
        ''' Creates the transaction global id on first request and returns the same value until
        ''' ClearPOSTransInfo.
        ''' </summary>
        Public Shared Function GetTransactionGlobalId() As BusinessString
            Dim tranInfo As GARLAVEX.RetailFramework.Entities.POSTransaction = GetPOSTransactionInfo()
            If BusinessString.IsNullOrEmpty(tranInfo.TransactionGlobalId) Then
                tranInfo.TransactionGlobalId = New BusinessString(DBEntityMapper.CreateSystemGlobalId)
            End If
            Return tranInfo.TransactionGlobalId
        End Function

        ''' <summary>
        ''' Brings the till's main window, found by window class and title, to the foreground, then
        ''' focuses a child control found by class name. If either window is not found, that step is
        ''' skipped.
        ''' </summary>
        Public Shared Sub SetFocusToRMS()
            Dim rmsForm As IntPtr = FindWindow("ThunderRT6FormDC", "Store Operations POS")
            If rmsForm <> IntPtr.Zero Then
                SetForegroundWindow(rmsForm)
                Dim focusControl As IntPtr = FindChildWindow(rmsForm, "ATL:1004F9A0")
                If focusControl <> IntPtr.Zero Then
                    SetFocus(focusControl)
                End If
            End If
        End Sub

    End Class
End Namespace
