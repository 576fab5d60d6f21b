' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.POSConnector.Core
    Public Class CustomerChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal customer As Customer)
            Me.Customer = customer
        End Sub

        Public ReadOnly Property Customer As Customer
    End Class

    ''' <summary>Raised before the window switches to Customer; Cancel keeps the current one.</summary>
    Public Class BeforeSelectCustomerEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(ByVal customer As Customer)
            Me.Customer = customer
        End Sub

        Public ReadOnly Property Customer As Customer
    End Class

    ''' <summary>The handler re-registers the connector and says whether it is online.</summary>
    Public Class ConfigurationChangedEventArgs
        Inherits EventArgs

        Public Property ConnectorOnline As Boolean
    End Class

    ''' <summary>The loyalty customer found for an RMS customer's account number, when exactly one is.</summary>
    Public Class CustomerResolution
        Public Enum ResolutionStatus
            Unique
            NotFound
            JustifiedException
        End Enum

        Public Property Status As ResolutionStatus
        Public Property Customer As Customer
    End Class

    Public Delegate Sub CustomerChangedEventHandler(ByVal sender As Object, ByVal e As CustomerChangedEventArgs)
    Public Delegate Sub BeforeSelectCustomerEventHandler(ByVal sender As Object, ByVal e As BeforeSelectCustomerEventArgs)
    Public Delegate Sub ConfigurationChangedEventHandler(ByVal sender As Object, ByVal e As ConfigurationChangedEventArgs)
End Namespace
