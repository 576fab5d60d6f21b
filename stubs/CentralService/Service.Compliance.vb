' Part of the stand-in for the maker's central service (see Program.vb): the ship orders and their
' compliance check.
Imports LorlaVel.VSFramework.OrderProcessing
Imports Newtonsoft.Json.Linq

Namespace CentralService
    Partial Public Class Service
        ''' <summary>
        ''' Keeps the order (a new id unless it has one the service knows) and checks it against the rules
        ''' that its compliance level does not waive: the products that may not go to the ship-to state
        ''' (one report, an issue for each line and rule), then the ship-to and the customer's billing
        ''' address. An unknown customer is a problem.
        ''' </summary>
        Private Function SubmitOrder(ByVal order As Order) As JObject
            Dim problems As New List(Of ProblemReport)
            Dim compliance As New List(Of ComplianceProblemReport)
            Dim customer = _data.Customers.FirstOrDefault(Function(c) c.Id = order.CustomerId)
            If customer Is Nothing Then
                problems.Add(New ProblemReport With {.Number = 7, .Message = "No customer has id " & order.CustomerId & "."})
                order = Nothing
            Else
                Dim existing = _data.Orders.FirstOrDefault(Function(o) o.Id = order.Id)
                If existing Is Nothing Then
                    order.Id = _data.Orders.Select(Function(o) o.Id).DefaultIfEmpty().Max() + 1
                    _data.Orders.Add(order)
                Else
                    _data.Orders(_data.Orders.IndexOf(existing)) = order
                End If

                Dim rules = _data.ComplianceRules.Where(Function(r) order.ComplianceLevel < r.OverrideLevel).ToList()
                Dim state = order.ShippingAddress.State
                Dim issues = (From line In order.Lines From rule In rules
                              Where rule.ProductCode = line.LookupCode AndAlso String.Equals(rule.State, state, StringComparison.OrdinalIgnoreCase)
                              Select New ComplianceIssue With {.ComplianceDescription = line.ProductName & " (" & rule.Code & ")", .Description = rule.Description}).ToList()
                If issues.Count > 0 Then compliance.Add(New ComplianceProblemReport With {.Message = "Products that may not be shipped to " & state & ".", .Target = "Products", .Key = state, .Issues = issues})

                Dim addressRule = rules.FirstOrDefault(Function(r) r.ProductCode Is Nothing)
                If addressRule IsNot Nothing Then
                    Dim billing As New ShippingAddress With {.Address1 = customer.Address1, .Address2 = customer.Address2, .City = customer.City, .State = customer.State, .ZipCode = customer.ZipCode, .ZipPlus4 = customer.ZipPlus4}
                    compliance.AddRange({AddressProblem("ShippingAddress", "ship-to", order.ShippingAddress, addressRule),
                                         AddressProblem("Customer", "billing", billing, addressRule)}.Where(Function(p) p IsNot Nothing))
                End If
            End If
            Dim answer = Result(order, problems)
            answer.Add("complianceProblems", JToken.FromObject(compliance))
            Return answer
        End Function

        ''' <summary>
        ''' Nothing when the address has no ZIP code or matches the city and state of its ZIP code. A known
        ''' ZIP code with another city or state: the address with them proposed; an unknown one: the
        ''' address cannot be verified.
        ''' </summary>
        Private Function AddressProblem(ByVal target As String, ByVal name As String, ByVal address As ShippingAddress, ByVal rule As ComplianceRule) As ComplianceProblemReport
            If String.IsNullOrEmpty(address.ZipCode) Then Return Nothing
            Dim known = _data.ZipCodes.FirstOrDefault(Function(z) z.ZipCode = address.ZipCode)
            Dim report As New ComplianceProblemReport With {.Target = target, .Key = address.ZipCode, .ErrorCode = rule.Code}
            If known Is Nothing Then
                report.Message = "The " & name & " address cannot be verified: ZIP code " & address.ZipCode & " is unknown."
            ElseIf Not String.Equals(address.City, known.City, StringComparison.OrdinalIgnoreCase) OrElse Not String.Equals(address.State, known.State, StringComparison.OrdinalIgnoreCase) Then
                report.Message = "The " & name & " address does not match ZIP code " & address.ZipCode & "."
                report.SuggestedAddress = JToken.FromObject(address).ToObject(Of ShippingAddress)()
                report.SuggestedAddress.City = known.City
                report.SuggestedAddress.State = known.State
            Else
                Return Nothing
            End If
            Return report
        End Function
    End Class
End Namespace
