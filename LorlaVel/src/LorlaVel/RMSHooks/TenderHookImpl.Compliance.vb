Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.RMSWrappers
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>The compliance step of the tender, for a sale that will be shipped.</summary>
Partial Public Class TenderHookImpl
    ''' <summary>
    ''' For a sale (not a recalled one) with a loyalty customer and a ship-service line: submits the
    ''' ship order to the central service, which checks it for compliance. An address with a proposed
    ''' correction opens AddressSuggest, whose Accept puts the proposal on the order; any other failure
    ''' opens ComplianceAlertDialog, whose Retry (after a level change) submits the order again. Cancel
    ''' in either, or an order the service refuses, fails the tender. A compliant order is kept for
    ''' the receipt.
    ''' </summary>
    Private Function ProcessCompliance() As Boolean
        Dim transaction = Session.Transaction
        Dim customer = GetTransInfo().LoadedCustomer
        If transaction.TransactionType <> 1 OrElse {1, 2, 3}.Contains(CInt(transaction.RecallType)) OrElse customer Is Nothing Then Return True
        Dim shipped = False
        For Each entry In transaction.Entries
            shipped = shipped OrElse String.Compare(CStr(entry.Item.ItemLookupCode).Trim(), RMSConnectorSettings.Current.ShipServiceLookupCode, StringComparison.OrdinalIgnoreCase) = 0
        Next
        If Not shipped Then Return True
        If GetTransInfo().ShippingAddress Is Nothing Then
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "This order cannot be completed until a shipping service is selected.  Please select a shipping service to continue.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim order As New Order With {.CustomerId = customer.Id, .ComplianceLevel = 1, .ShippingAddress = GetTransInfo().ShippingAddress}
        For Each entry In transaction.Entries
            order.Lines.Add(New OrderLine With {.LookupCode = CStr(entry.Item.ItemLookupCode).Trim(), .ProductName = entry.Description, .Quantity = entry.QuantityPurchased, .Price = entry.Price})
        Next
        Do
            Dim complianceProblems As ComplianceProblemReport() = Nothing
            Dim problems As ProblemReport() = Nothing
            Dim submitted = HookUtils.GetOrderProcessingWebService().SubmitOrder(order, complianceProblems, problems)
            If submitted Is Nothing Then
                ProblemMessage.Show(Nothing, problems, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, ShortConnectorTitle, "Unable to submit the ship order.")
                Return False
            End If
            ' A resubmission replaces the order on the service.
            order.Id = submitted.Id
            If complianceProblems.Length = 0 Then
                GetTransInfo().CurrentOrder = submitted
                Return True
            End If

            Dim addressProblem = complianceProblems.FirstOrDefault(Function(p) p.SuggestedAddress IsNot Nothing)
            If addressProblem IsNot Nothing Then
                ' The ship-to, or (Target Customer) the customer's billing address; with its box ticked
                ' the dialog saves the proposal on the customer's record.
                Using suggest As New AddressSuggest With {.CurrentCustomer = customer, .SuggestedAddress = addressProblem.SuggestedAddress}
                    If addressProblem.Target <> "Customer" Then suggest.CurrentAddress = order.ShippingAddress
                    If RMSHelpers.DisplayDialog(suggest) <> DialogResult.OK Then Return False
                End Using
                If addressProblem.Target <> "Customer" Then
                    GetTransInfo().ShippingAddress = addressProblem.SuggestedAddress
                    order.ShippingAddress = addressProblem.SuggestedAddress
                    SetShipTo(GetTransInfo().RMSCustomerId, order.ShippingAddress)
                End If
            Else
                Using alert As New ComplianceAlertDialog With {.ComplianceProblems = complianceProblems.ToList(), .CurrentOrder = order,
                                                              .IsManager = RMSHelpers.CashierIsManager(New POSSession(Session))}
                    ' Retry comes after the level was changed; any other answer stops the order.
                    If RMSHelpers.DisplayDialog(alert) <> DialogResult.Retry Then Return False
                End Using
            End If
        Loop
    End Function
End Class
End Namespace
