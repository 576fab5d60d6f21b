' Part of the stand-in for the maker's central service (see Program.vb): its data.
Imports System.IO
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.ReferenceEntityMgmt
Imports Newtonsoft.Json

Namespace CentralService
    ''' <summary>Everything the service knows, read from the seed file (JSON with these lists by name).</summary>
    Public Class ServiceData
        Public Property Clients As New List(Of Client)
        Public Property Devices As New List(Of Device)
        Public Property Customers As New List(Of Customer)
        Public Property SubscriberGroups As New List(Of SubscriberGroup)
        Public Property States As New List(Of State)
        Public Property Countries As New List(Of Country)
        Public Property GiftCards As New List(Of GiftCard)
        Public Property Coupons As New List(Of Coupon)
        Public Property DiscountRules As New List(Of DiscountRuleData)
        Public Property ShippingAddresses As New List(Of ShippingAddress)
        Public Property CarrierServices As New List(Of CarrierService)
        ''' <summary>The sales of the chain's stores.</summary>
        Public Property Transactions As New List(Of Transaction)
        ''' <summary>The ship orders submitted.</summary>
        Public Property Orders As New List(Of Order)
        Public Property ComplianceRules As New List(Of ComplianceRule)
        ''' <summary>The ZIP codes the service knows, each with its city and state: what addresses are verified against.</summary>
        Public Property ZipCodes As New List(Of ShippingAddress)

        Public Shared Function Load(ByVal path As String) As ServiceData
            Return JsonConvert.DeserializeObject(Of ServiceData)(File.ReadAllText(path))
        End Function
    End Class

    ''' <summary>A carrier's service and its rates: a base charge, a charge per pound, and a charge per destination state (the states it ships to).</summary>
    Public Class CarrierService
        Public Property Carrier As String
        Public Property Name As String
        Public Property BaseCharge As Decimal
        Public Property ChargePerPound As Decimal
        Public Property StateCharges As New Dictionary(Of String, Decimal)
    End Class

    ''' <summary>
    ''' A compliance rule: with a ProductCode, the product may not be shipped to State; without one, the
    ''' ship-to and billing addresses must match their ZIP codes. An order at OverrideLevel or higher is
    ''' not checked against it.
    ''' </summary>
    Public Class ComplianceRule
        Public Property Code As String
        Public Property Description As String
        Public Property ProductCode As String
        Public Property State As String
        Public Property OverrideLevel As Integer
    End Class
End Namespace
