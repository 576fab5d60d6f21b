' Part of the stand-in for the maker's central service (see Program.vb): the changes of the
' customers' loyalty balances.
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.OrderProcessing
Imports Newtonsoft.Json.Linq

Namespace CentralService
    Partial Public Class Service
        ''' <summary>
        ''' Changes the customer's loyalty points and dollars by the balances given (loyalty dollars
        ''' tendered, loyalty taken back) and, with a cart, by the points it earns less the points it
        ''' uses and by the currency it earns, as the calculator prices it. All or nothing: a balance
        ''' that would fall below zero refuses the whole. Result: the cart's balances.
        ''' </summary>
        Private Function SubmitBalances(ByVal args As JObject) As JObject
            DeviceOf(args)
            Dim customer = CustomerOf(args.Value(Of Integer)("customerId"))
            Dim earned As New List(Of OrderBalance)
            Dim cart = args("cart").ToObject(Of CartRequestDto)()
            If cart IsNot Nothing Then
                Dim priced = Calculate(cart, New List(Of DiscountRuleData))
                earned.Add(New OrderBalance With {.Action = OrderBalance.UpdateLoyaltyPoints, .Value = priced.LoyaltyPointsAccrued - priced.LoyaltyPointsUsed})
                earned.Add(New OrderBalance With {.Action = OrderBalance.UpdateLoyaltyDollars, .Value = priced.LoyaltyCurrencyAccrued})
            End If
            Dim changes = args("balances").ToObject(Of List(Of OrderBalance))().Concat(earned).ToList()
            Dim points = customer.LoyaltyPoints + changes.Where(Function(b) b.Action = OrderBalance.UpdateLoyaltyPoints).Sum(Function(b) b.Value)
            Dim dollars = customer.LoyaltyDollars + changes.Where(Function(b) b.Action = OrderBalance.UpdateLoyaltyDollars).Sum(Function(b) b.Value)
            If points < 0 OrElse dollars < 0 Then
                Throw New ServiceFaultException(String.Format("{0} {1} holds {2:0} loyalty points and {3:0.00} loyalty dollars, less than this takes off.", customer.FirstName, customer.LastName, customer.LoyaltyPoints, customer.LoyaltyDollars))
            End If
            customer.LoyaltyPoints = points
            customer.LoyaltyDollars = dollars
            Return Result(earned, Nothing)
        End Function
    End Class
End Namespace
