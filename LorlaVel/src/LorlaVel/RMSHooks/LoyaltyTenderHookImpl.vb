Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>
''' The "Loyalty Tender" button: the loaded loyalty customer pays part of the sale with loyalty
''' dollars (for a return, takes part of the refund in them). The amount goes on the transaction as a
''' tender at once and to the central service at TenderEnd (SubmitLoyaltyAsync).
''' </summary>
Public Class LoyaltyTenderHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then Return True

        Try
            Dim customer = GetTransInfo().LoadedCustomer
            If customer Is Nothing Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "You must first select a customer using the lorlaVel Find Customer or View Customer button before applying a loyalty tender.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                RMSHelpers.SetFocusToRMS()
                Return False
            End If

            Using tender As New LoyaltyTender
                tender.Customer = customer
                tender.TransactionTotal = Session.Transaction.Total
                tender.LoyaltyAvailable = HookUtils.OrderProcessingService.LoadCustomer(customer.Id).LoyaltyDollars
                If RMSHelpers.DisplayDialog(tender) = DialogResult.OK AndAlso tender.LoyaltyApplied <> 0 Then
                    Session.Transaction.AddTender("Loyalty", tender.LoyaltyApplied)
                    GetTransInfo().LoyaltyBalances.Add(New OrderBalance With {.Action = OrderBalance.UpdateLoyaltyDollars, .Value = -tender.LoyaltyApplied})
                    GetTransInfo().LoyaltyTender = True
                End If
            End Using

            RMSHelpers.SetFocusToRMS()
            Return True
        Catch ex As Exception
            MessageBox.Show("Unable to apply the loyalty tender. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return False
        End Try
    End Function
End Class
End Namespace
