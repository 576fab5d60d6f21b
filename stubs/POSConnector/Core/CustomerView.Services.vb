' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use: the service clients of the customer window.
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.ReferenceEntityMgmt

Namespace LorlaVel.POSConnector.Core
    Partial Public Class CustomerView
        ''' <summary>A new client of the central service at ConnectorSettings.Current.ServiceAddress.</summary>
        Public Shared Function GetOrderProcessingService() As OrderProcessingClient
            Return New OrderProcessingClient(ConnectorSettings.Current.ServiceAddress)
        End Function

        ''' <summary>A new client of the central service's reference lists at ConnectorSettings.Current.ServiceAddress.</summary>
        Public Shared Function GetEntityMgmtService() As ReferenceEntityMgmtClient
            Return New ReferenceEntityMgmtClient(ConnectorSettings.Current.ServiceAddress)
        End Function
    End Class
End Namespace
