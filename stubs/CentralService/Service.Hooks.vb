' Part of the stand-in for the maker's central service (see Program.vb): the customers' visits.
Imports LorlaVel.VSFramework.OrderProcessing

Namespace CentralService
    Partial Public Class Service
        ''' <summary>Counts a visit of the customer; an unknown customer is refused.</summary>
        Private Function RecordVisit(ByVal customerId As Integer) As Customer
            Dim customer = CustomerOf(customerId)
            customer.Visits += 1
            customer.LastVisit = Date.Now
            Return customer
        End Function
    End Class
End Namespace
