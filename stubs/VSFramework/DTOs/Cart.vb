' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the answer of the loyalty REST API's calculator.
Namespace LorlaVel.VSFramework.DTOs
    ''' <summary>The cart as the calculator priced it: its lines, what it applied and the loyalty it earns and uses.</summary>
    Public Class CartResponseDto
        Public Property Lines As List(Of CartLineDto)
        Public Property OrderDiscount As Decimal
        Public Property AppliedPrices As List(Of CartPriceDto)
        Public Property AppliedDiscounts As List(Of CartDiscountDto)
        Public Property AppliedCoupons As List(Of CartCouponDto)
        Public Property LoyaltyPointsAccrued As Decimal
        Public Property LoyaltyPointsUsed As Decimal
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
