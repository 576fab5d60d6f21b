Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS

Namespace LorlaVel.RMSHooks
''' <summary>
''' Records a visit of the loaded loyalty customer with the central service. Nothing in the
''' repository tells what this hook did; its behaviour is read from its name alone.
''' </summary>
Public Class RecordVisitHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean
        ' When CheckForDisabledHooks returns True, the hook does nothing and reports success.
        If CheckForDisabledHooks() Then Return True

        Try
            Dim customer = GetTransInfo().LoadedCustomer
            If customer Is Nothing Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "You must first select a customer using the lorlaVel Find Customer or View Customer button before recording a visit.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                RMSHelpers.SetFocusToRMS()
                ' Returning False with no customer loaded means the service is never called.
                Return False
            End If

            ' The service's returned customer replaces the local one, so the visit count and names
            ' shown come from the service's record.
            customer = HookUtils.GetOrderProcessingWebService().RecordVisit(ConnectorSettings.Current.DeviceKey, customer.Id)
            ' Written back so later reads of LoadedCustomer see the updated record.
            GetTransInfo().LoadedCustomer = customer
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, String.Format("Visit {0} of {1} {2} recorded.", customer.Visits, customer.FirstName, customer.LastName), MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return True
        Catch ex As Exception
            ' Any exception, including one from RecordVisit, ends here with False; if RecordVisit
            ' threw, LoadedCustomer still holds the earlier customer.
            MessageBox.Show("Unable to record the visit. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return False
        End Try
    End Function

End Class
End Namespace
