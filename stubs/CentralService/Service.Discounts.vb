' Part of the stand-in for the maker's central service (see Program.vb): the coupons, the loyalty
' REST API's calculator and the older order calculation, all priced by the seed's discount rules.
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.OrderProcessing
Imports Newtonsoft.Json.Linq

Namespace CentralService
    ''' <summary>
    ''' A rule of the seed's "DiscountRules". Type says what it does:
    ''' Price: sells ProductCode at Price; Product: Percent and/or Amount off each unit of ProductCode
    ''' (of every product when none); Order: Percent and/or Amount off the subtotal, from MinimumSubtotal;
    ''' Points: Amount off the order for Points of the customer's balance, from MinimumSubtotal;
    ''' Accrual: Points per currency unit paid, and Percent of it in loyalty currency, for a customer.
    ''' A rule with a CouponCode applies only with that coupon; MembersOnly only with a loyalty customer.
    ''' </summary>
    Public Class DiscountRuleData
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Type As String
        Public Property ProductCode As String
        Public Property Price As Decimal
        Public Property Percent As Decimal
        Public Property Amount As Decimal
        Public Property MinimumSubtotal As Decimal
        Public Property Points As Decimal
        Public Property CouponCode As String
        Public Property MembersOnly As Boolean
    End Class

    Partial Public Class Service
        ''' <summary>Active, and today within its dates.</summary>
        Private Shared Function IsActive(ByVal coupon As Coupon) As Boolean
            Return coupon.Active AndAlso coupon.StartDate <= Date.Today AndAlso coupon.EndDate >= Date.Today
        End Function

        ''' <summary>The loyalty REST API: api/v4/{loginDomain}/{accessKey}/{resource}, for a device of the client with that login domain.</summary>
        Private Function RestAnswer(ByVal operation As String, ByVal args As JObject) As JObject
            Dim parts = operation.Split("/"c)
            Dim device = _data.Devices.FirstOrDefault(Function(d) parts.Length = 5 AndAlso d.AccessKey = parts(3) AndAlso
                                                          _data.Clients.Any(Function(c) c.Id = d.ClientId AndAlso c.LoginDomain = parts(2)))
            If device Is Nothing Then Throw New ServiceFaultException("Unknown device access key '" & parts(3) & "'.")
            If parts(4) = "calculator" Then Return JObject.FromObject(Calculate(args.ToObject(Of CartRequestDto)(), New List(Of DiscountRuleData)))
            Throw New ServiceFaultException("No resource " & operation & ".")
        End Function

        ''' <summary>
        ''' Prices the cart: each line at its lowest Price rule and less its Product rules (per unit);
        ''' then the Order and Points rules off the subtotal, shared out over the lines by their
        ''' amounts (per unit, to the cent); then the customer's accrual on what is paid. Excluded
        ''' rules, coupons not active today and rules that do not apply are left out; applied
        ''' receives the rules that changed something.
        ''' </summary>
        Private Function Calculate(ByVal cart As CartRequestDto, ByVal applied As List(Of DiscountRuleData)) As CartResponseDto
            Dim customer = _data.Customers.FirstOrDefault(Function(c) cart.CustomerId <> 0 AndAlso c.Id = cart.CustomerId)
            Dim coupons = _data.Coupons.Where(Function(c) IsActive(c) AndAlso cart.CouponCodes.Contains(c.Code, StringComparer.OrdinalIgnoreCase)).ToList()
            Dim rules = _data.DiscountRules.Where(Function(r) Not cart.ExcludedDiscountCodes.Contains(r.Code) AndAlso (Not r.MembersOnly OrElse customer IsNot Nothing) AndAlso
                                                      (r.CouponCode Is Nothing OrElse coupons.Any(Function(c) String.Equals(c.Code, r.CouponCode, StringComparison.OrdinalIgnoreCase)))).ToList()
            Dim answer As New CartResponseDto With {.Lines = New List(Of CartLineDto), .AppliedPrices = New List(Of CartPriceDto), .AppliedDiscounts = New List(Of CartDiscountDto), .AppliedCoupons = New List(Of CartCouponDto)}
            Dim forLine = Function(r As DiscountRuleData, l As CartRequestLineDto) r.ProductCode Is Nothing OrElse String.Equals(r.ProductCode, l.ProductCode, StringComparison.OrdinalIgnoreCase)

            For Each l In cart.Lines
                Dim line As New CartLineDto With {.ProductCode = l.ProductCode, .ProductName = l.ProductName, .Quantity = l.Quantity, .Price = l.Price, .SalePrice = l.Price}
                Dim price = rules.Where(Function(r) r.Type = "Price" AndAlso forLine(r, l) AndAlso r.Price < l.Price).OrderBy(Function(r) r.Price).FirstOrDefault()
                If price IsNot Nothing Then
                    line.SalePrice = price.Price
                    applied.Add(price)
                End If
                For Each rule In rules.Where(Function(r) r.Type = "Product" AndAlso forLine(r, l))
                    Dim off = Math.Min(line.SalePrice - line.Discount, Math.Round(line.SalePrice * rule.Percent / 100, 2, MidpointRounding.AwayFromZero) + rule.Amount)
                    If off > 0 Then
                        line.Discount += off
                        line.DiscountReasonCode = rule.Code
                        applied.Add(rule)
                    End If
                Next
                answer.Lines.Add(line)
            Next

            Dim subtotal = answer.Lines.Sum(Function(l) l.Quantity * (l.SalePrice - l.Discount))
            Dim orderOff = 0D, pointsUsed = 0
            For Each rule In rules.Where(Function(r) (r.Type = "Order" OrElse r.Type = "Points") AndAlso subtotal > 0 AndAlso subtotal >= r.MinimumSubtotal)
                If rule.Type = "Points" Then
                    If customer Is Nothing OrElse customer.LoyaltyPoints - pointsUsed < rule.Points Then Continue For
                    pointsUsed += CInt(rule.Points)
                End If
                orderOff += Math.Round((subtotal - orderOff) * rule.Percent / 100, 2, MidpointRounding.AwayFromZero) + rule.Amount
                applied.Add(rule)
            Next
            orderOff = Math.Min(orderOff, subtotal)
            For Each line In answer.Lines.Where(Function(l) l.Quantity <> 0 AndAlso orderOff > 0)
                line.OrderDiscount = Math.Round(orderOff * (line.SalePrice - line.Discount) / subtotal, 2, MidpointRounding.AwayFromZero)
            Next
            For i = 0 To answer.Lines.Count - 1
                Dim line = answer.Lines(i), taxed = cart.Lines(i)
                line.NetPrice = line.SalePrice - line.Discount - line.OrderDiscount
                If taxed.Tax <> 0 AndAlso taxed.Price <> 0 Then line.TaxDetails = New List(Of TaxDetailDto) From {New TaxDetailDto With {.Amount = Math.Round(taxed.Tax * line.NetPrice / taxed.Price, 2, MidpointRounding.AwayFromZero)}}
            Next
            answer.OrderDiscount = answer.Lines.Sum(Function(l) l.Quantity * l.OrderDiscount)
            answer.LoyaltyPointsUsed = pointsUsed

            Dim paid = answer.Lines.Sum(Function(l) l.Quantity * l.NetPrice)
            For Each rule In rules.Where(Function(r) r.Type = "Accrual" AndAlso customer IsNot Nothing AndAlso paid > 0)
                answer.LoyaltyPointsAccrued += CInt(Math.Floor(paid * rule.Points))
                answer.LoyaltyCurrencyAccrued += Math.Round(paid * rule.Percent / 100, 2, MidpointRounding.AwayFromZero)
            Next

            For Each rule In applied.Distinct().ToList()
                If rule.Type = "Price" Then
                    answer.AppliedPrices.Add(New CartPriceDto With {.Name = rule.Name, .Code = rule.Code})
                ElseIf rule.CouponCode Is Nothing Then
                    answer.AppliedDiscounts.Add(New CartDiscountDto With {.Name = rule.Name, .Code = rule.Code})
                Else
                    Dim coupon = coupons.First(Function(c) String.Equals(c.Code, rule.CouponCode, StringComparison.OrdinalIgnoreCase))
                    If Not answer.AppliedCoupons.Any(Function(c) c.Code = coupon.Code) Then answer.AppliedCoupons.Add(New CartCouponDto With {.Name = coupon.Name, .Code = coupon.Code})
                End If
            Next
            Return answer
        End Function

        ''' <summary>
        ''' The older calculation of an Order or a Transaction ("order"): each line's ProductDiscount
        ''' (from its Price, per unit) and the OrderDiscount as the calculator prices them; "info" the
        ''' rules and coupons applied; a problem for each coupon code not active today.
        ''' </summary>
        Private Function CalculateOrder(Of T)(ByVal args As JObject) As JObject
            Dim order As Object = args("order").ToObject(Of T)()
            Dim codes = args("couponCodes").ToObject(Of String())()
            Dim excludedIds = args("excludedDiscountIds").ToObject(Of Integer())()
            Dim problems As New List(Of ProblemReport)
            For Each code In codes.Where(Function(c) Not _data.Coupons.Any(Function(k) IsActive(k) AndAlso String.Equals(k.Code, c, StringComparison.OrdinalIgnoreCase)))
                problems.Add(New ProblemReport With {.Number = 6, .Message = "Coupon " & code & " is not valid today."})
            Next
            Dim cart As New CartRequestDto With {.CustomerId = order.CustomerId, .CouponCodes = codes.ToList(),
                .ExcludedDiscountCodes = _data.DiscountRules.Where(Function(r) excludedIds.Contains(r.Id)).Select(Function(r) r.Code).ToList()}
            For Each line As OrderLine In order.Lines
                cart.Lines.Add(New CartRequestLineDto With {.ProductCode = line.LookupCode, .ProductName = line.ProductName, .Quantity = line.Quantity, .Price = line.Price - line.ProductDiscount})
            Next
            Dim applied As New List(Of DiscountRuleData)
            Dim priced = Calculate(cart, applied)
            For i = 0 To priced.Lines.Count - 1
                order.Lines(i).ProductDiscount = order.Lines(i).Price - priced.Lines(i).SalePrice + priced.Lines(i).Discount
            Next
            order.OrderDiscount = priced.OrderDiscount
            Dim info As New OrderInfo
            info.Discounts.AddRange(applied.Distinct().Where(Function(r) r.Type <> "Price" AndAlso r.CouponCode Is Nothing).Select(Function(r) New OrderDiscount With {.Rule = New DiscountRule With {.Id = r.Id, .Name = r.Name}}))
            info.Coupons.AddRange(_data.Coupons.Where(Function(c) priced.AppliedCoupons.Any(Function(a) a.Code = c.Code)).Select(Function(c) New OrderCoupon With {.Id = c.Id}))
            Dim answer = Result(order, problems)
            answer.Add("info", JToken.FromObject(info))
            Return answer
        End Function
    End Class
End Namespace
