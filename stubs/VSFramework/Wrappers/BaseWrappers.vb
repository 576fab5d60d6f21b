' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: list items that show a coupon or a discount.
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.VSFramework.Base.Wrappers
    Public Class CouponWrapper
        Public ReadOnly Property Coupon As Coupon

        Public Sub New(ByVal coupon As Coupon)
            Me.Coupon = coupon
        End Sub

        ''' <summary>The code, then the name when the coupon has one.</summary>
        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(Coupon.Name), Coupon.Code, Coupon.Code & " - " & Coupon.Name)
        End Function
    End Class

    Public Class CartDiscountWrapper
        Public ReadOnly Property CartDiscount As CartDiscountDto

        Public Sub New(ByVal discount As CartDiscountDto)
            CartDiscount = discount
        End Sub

        ''' <summary>True when the list holds a discount with the same code.</summary>
        Public Function IsWrapperInRuleList(ByVal discounts As List(Of CartDiscountDto)) As Boolean
            Return discounts IsNot Nothing AndAlso discounts.Any(Function(d) d.Code = CartDiscount.Code)
        End Function

        Public Overrides Function ToString() As String
            Return CartDiscount.Name
        End Function
    End Class
End Namespace
