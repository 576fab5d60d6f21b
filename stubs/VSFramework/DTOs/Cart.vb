' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the cart the loyalty REST API's calculator takes and
' its answer.
Namespace LorlaVel.VSFramework.DTOs
    ''' <summary>The sale to price: its lines, the loyalty customer (Id 0: none), the coupons applied and the discounts the cashier excluded.</summary>
    Public Class CartRequestDto
        Public Property CustomerId As Integer
        Public Property Lines As New List(Of CartRequestLineDto)
        Public Property CouponCodes As New List(Of String)
        Public Property ExcludedDiscountCodes As New List(Of String)
    End Class

    Public Class CartRequestLineDto
        Public Property ProductCode As String
        Public Property ProductName As String
        Public Property Quantity As Decimal
        Public Property Price As Decimal
        ''' <summary>The tax the POS charges on the line at its price.</summary>
        Public Property Tax As Decimal
    End Class

    ''' <summary>The cart as the calculator priced it: its lines, what it applied and the loyalty it earns and uses.</summary>
    Public Class CartResponseDto
        Public Property Lines As List(Of CartLineDto)
        Public Property OrderDiscount As Decimal
        Public Property AppliedPrices As List(Of CartPriceDto)
        Public Property AppliedDiscounts As List(Of CartDiscountDto)
        Public Property AppliedCoupons As List(Of CartCouponDto)
        Public Property LoyaltyPointsAccrued As Integer
        Public Property LoyaltyPointsUsed As Integer
        Public Property LoyaltyCurrencyAccrued As Decimal
    End Class

    Public Class CartLineDto
        Public Property ProductCode As String
        Public Property ProductName As String
        Public Property Quantity As Decimal
        Public Property Price As Decimal
        Public Property SalePrice As Decimal
        ''' <summary>The line's own discount.</summary>
        Public Property Discount As Decimal
        ''' <summary>The line's share of the order discount.</summary>
        Public Property OrderDiscount As Decimal
        Public Property NetPrice As Decimal
        Public Property DiscountReasonCode As String
        Public Property TaxDetails As List(Of TaxDetailDto)
    End Class

    Public Class TaxDetailDto
        Public Property Amount As Decimal
    End Class

    Public Class CartPriceDto
        Public Property Name As String
        Public Property Code As String
    End Class

    Public Class CartDiscountDto
        Public Property Name As String
        Public Property Code As String
    End Class

    Public Class CartCouponDto
        Public Property Name As String
        Public Property Code As String
    End Class
End Namespace
