' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the entities the order processing service sends and
' takes (JSON on the wire; XML-serialisable where the hooks store them in b_OrderData).
Namespace LorlaVel.VSFramework.OrderProcessing
    ''' <summary>Which related lists a customer is loaded with.</summary>
    <Flags>
    Public Enum CustomerEntities
        None = 0
        ClubMemberships = 32
        ProgramMemberships = 64
        GroupMemberships = 128
    End Enum

    Public Enum SubscriberGroupEntities
        None
    End Enum

    Public Enum CouponEntities
        Coupon
    End Enum

    ''' <summary>Where a customer or a membership was signed up.</summary>
    <Flags>
    Public Enum SignupPoints
        None = 0
        POS = 1
        EmailAutoRegistration = 2
    End Enum

    Public Class Customer
        Public Property Id As Integer
        Public Property AccountNumber As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property EmailAddress As String
        Public Property PhoneNumber As String
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property City As String
        Public Property State As String
        Public Property ZipCode As String
        Public Property ZipPlus4 As String
        Public Property LoyaltyPoints As Decimal
        Public Property LoyaltyDollars As Decimal
        Public Property Created As Date
        Public Property SignupSource As SignupPoints
        Public Property ClubMemberships As ClubMembership() = {}
        Public Property ProgramMemberships As LoyaltyProgramMembership() = {}
        Public Property GroupMemberships As SubscriberGroupMembership() = {}
        ''' <summary>The visits the stores recorded: how many, and the last one's time.</summary>
        Public Property Visits As Integer
        Public Property LastVisit As Date
    End Class

    Public Class Club
        Public Property Id As Integer
        Public Property Name As String
    End Class

    Public Class ClubMembership
        Public Enum MembershipStatus
            Active
            Suspended
            Expired
        End Enum

        Public Property Club As Club
        Public Property Status As MembershipStatus
    End Class

    Public Class LoyaltyProgram
        Public Property Id As Integer
        Public Property Name As String
    End Class

    Public Class LoyaltyProgramMembership
        Public Property LoyaltyProgram As LoyaltyProgram
    End Class

    Public Class SubscriberGroup
        Public Property Id As Integer
        Public Property Name As String
        ''' <summary>The sign-up points from which customers may join the group.</summary>
        Public Property SignupAllowed As SignupPoints
    End Class

    Public Class SubscriberGroupMembership
        Public Property Id As Integer
        Public Property SubscriberGroupId As Integer
        Public Property CustomerId As Integer
        Public Property SignupSource As SignupPoints
        Public Property Created As Date
        Public Property SubscriberGroup As SubscriberGroup
    End Class

    ''' <summary>Why the service did not carry out a save.</summary>
    Public Class ProblemReport
        Public Property Number As Integer
        Public Property Message As String
    End Class

    ''' <summary>A client of the service (the retailer) and its wording for the loyalty balances.</summary>
    Public Class Client
        Public Property Id As Integer
        Public Property Name As String
        Public Property CustomerLabels As New CustomerLabels
        ''' <summary>The client's name in the loyalty REST API's addresses (api/v4/{loginDomain}/...).</summary>
        Public Property LoginDomain As String
    End Class

    Public Class CustomerLabels
        Public Property LoyaltyPoints As String
        Public Property LoyaltyDollars As String
    End Class

    ''' <summary>A register known to the service by its device key.</summary>
    Public Class Device
        Public Property Id As Integer
        Public Property DeviceKey As String
        ''' <summary>The device's key to the loyalty REST API (api/v4/{loginDomain}/{accessKey}/...).</summary>
        Public Property AccessKey As String
        Public Property ClientId As Integer
        Public Property StoreId As Integer
        Public Property RegisterNumber As String
        Public Property Registered As Boolean
        Public Property GiftEnabled As Boolean
        Public Property Client As Client
    End Class

    Public Class Coupon
        Public Enum Entities
            None
            Coupon
        End Enum

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Active As Boolean
        Public Property StartDate As Date
        Public Property EndDate As Date
    End Class

    Public Class Order
        Public Enum Channels
            POSRetail
        End Enum

        Public Property Id As Integer
        ''' <summary>The compliance level the order is checked at: 1 checks every rule, a higher level waives the rules it overrides.</summary>
        Public Property ComplianceLevel As Integer
        ''' <summary>The loyalty customer (0: none).</summary>
        Public Property CustomerId As Integer
        Public Property Lines As New List(Of OrderLine)
        ''' <summary>The order-level discount of the order, as calculated.</summary>
        Public Property OrderDiscount As Decimal
        ''' <summary>Where a ship order goes.</summary>
        Public Property ShippingAddress As ShippingAddress
    End Class

    ''' <summary>Why an order failed its compliance check: one area (Target, Key, ErrorCode) or a list of issues.</summary>
    Public Class ComplianceProblemReport
        Public Property Message As String
        Public Property Target As String
        Public Property Key As String
        Public Property ErrorCode As String
        Public Property Issues As List(Of ComplianceIssue)
        ''' <summary>For an address the service could not verify (Target ShippingAddress or Customer): the address it proposes, if any.</summary>
        Public Property SuggestedAddress As ShippingAddress
    End Class

    Public Class ComplianceIssue
        Public Property ComplianceDescription As String
        Public Property Description As String
    End Class

    Public Class DiscountRule
        Public Property Id As Integer
        Public Property Name As String
    End Class

    ''' <summary>A discount rule applied to an order.</summary>
    Public Class OrderDiscount
        Public Property Rule As DiscountRule
    End Class

    ''' <summary>A coupon applied to an order.</summary>
    Public Class OrderCoupon
        Public Property Id As Integer
    End Class

    ''' <summary>What a calculation applied to an order: its discount rules and coupons.</summary>
    Public Class OrderInfo
        Public Property Discounts As New List(Of OrderDiscount)
        Public Property Coupons As New List(Of OrderCoupon)
        ''' <summary>What the sale earned and used of the customer's loyalty balances, as submitted.</summary>
        Public Property Balances As New List(Of OrderBalance)
    End Class

    ''' <summary>The service's copy of a POS transaction.</summary>
    Public Class Transaction
        Public Property StoreId As Integer
        Public Property TransactionNumber As Integer
        ''' <summary>The loyalty customer (0: none).</summary>
        Public Property CustomerId As Integer
        Public Property Lines As New List(Of OrderLine)
        ''' <summary>The order-level discount of the transaction, as calculated.</summary>
        Public Property OrderDiscount As Decimal
    End Class

    Public Class OrderLine
        Public Property LookupCode As String
        Public Property ProductName As String
        Public Property PackageNumber As Integer
        Public Property Cost As Decimal
        Public Property Price As Decimal
        Public Property Quantity As Decimal
        Public Property ProductDiscount As Decimal
        Public Property Weight As Decimal
    End Class

    Public Class ShippingAddress
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property City As String
        Public Property State As String
        Public Property ZipCode As String
        Public Property ZipPlus4 As String
        ''' <summary>0 until the service has saved the address.</summary>
        Public Property Id As Integer
        Public Property CustomerId As Integer
        ''' <summary>The customer's default ship-to address.</summary>
        Public Property IsPrimary As Boolean
    End Class

    Public Class ShippingCarrier
        Public Property Name As String
    End Class

    Public Class ShippingService
        Public Property Name As String
        Public Property ShippingCarrier As ShippingCarrier
    End Class

    Public Class ShippingPrice
        Public Property ShippingService As ShippingService
        Public Property ShippingCharge As Decimal
    End Class

    ''' <summary>A gift-card action queued during the sale; the lower actions act on the card directly.</summary>
    Public Class GiftCardTransaction
        Public Enum Actions
            Activate
            AddBalance
            Redeem
        End Enum

        Public Property Action As Actions
        Public Property Amount As Decimal
        ''' <summary>The card, once known (GiftCardProcessing keeps the card it was carried out on).</summary>
        Public Property CardNumber As String
    End Class
End Namespace
