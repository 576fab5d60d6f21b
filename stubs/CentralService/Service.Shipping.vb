' Part of the stand-in for the maker's central service (see Program.vb): the customers' ship-to
' addresses and the carriers' shipping rates.
Imports LorlaVel.VSFramework.OrderProcessing

Namespace CentralService
    Partial Public Class Service
        ''' <summary>
        ''' Stores a new address (Id 0: the next id) or replaces one the customer has. A primary address
        ''' makes the customer's other addresses not primary. An unknown customer, or an id that is not
        ''' the customer's, is a problem.
        ''' </summary>
        Private Function SaveShippingAddress(ByVal address As ShippingAddress, ByVal problems As List(Of ProblemReport)) As ShippingAddress
            Dim existing = _data.ShippingAddresses.FirstOrDefault(Function(a) a.Id = address.Id AndAlso a.CustomerId = address.CustomerId)
            If Not _data.Customers.Any(Function(c) c.Id = address.CustomerId) OrElse (address.Id <> 0 AndAlso existing Is Nothing) Then
                problems.Add(New ProblemReport With {.Number = 6, .Message = "Customer " & address.CustomerId & " has no address " & address.Id & "."})
                Return Nothing
            End If
            If address.IsPrimary Then
                For Each other In _data.ShippingAddresses.Where(Function(a) a.CustomerId = address.CustomerId)
                    other.IsPrimary = False
                Next
            End If
            If existing Is Nothing Then
                address.Id = _data.ShippingAddresses.Select(Function(a) a.Id).DefaultIfEmpty().Max() + 1
                _data.ShippingAddresses.Add(address)
            Else
                _data.ShippingAddresses(_data.ShippingAddresses.IndexOf(existing)) = address
            End If
            Return address
        End Function

        ''' <summary>
        ''' The price of each carrier service that ships to the address's state, cheapest first: its base
        ''' charge, its charge per pound of the lines' weight (weight times quantity, rounded up to whole
        ''' pounds) and its charge for the state.
        ''' </summary>
        Private Function ShippingPrices(ByVal address As ShippingAddress, ByVal lines As OrderLine()) As ShippingPrice()
            Dim state = If(address.State, "").Trim().ToUpperInvariant()
            Dim pounds = Math.Ceiling(lines.Sum(Function(l) l.Weight * l.Quantity))
            Return _data.CarrierServices.Where(Function(s) s.StateCharges.ContainsKey(state)).Select(
                Function(s) New ShippingPrice With {
                    .ShippingService = New ShippingService With {.Name = s.Name, .ShippingCarrier = New ShippingCarrier With {.Name = s.Carrier}},
                    .ShippingCharge = s.BaseCharge + s.ChargePerPound * pounds + s.StateCharges(state)}).OrderBy(Function(p) p.ShippingCharge).ToArray()
        End Function
    End Class
End Namespace
