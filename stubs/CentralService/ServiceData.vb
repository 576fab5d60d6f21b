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
        Public Property Coupons As New List(Of Coupon)
        Public Property DiscountRules As New List(Of DiscountRuleData)

        Public Shared Function Load(ByVal path As String) As ServiceData
            Return JsonConvert.DeserializeObject(Of ServiceData)(File.ReadAllText(path))
        End Function
    End Class
End Namespace
