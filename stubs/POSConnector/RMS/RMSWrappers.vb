' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Namespace LorlaVel.POSConnector.RMS.RMSWrappers
    ''' <summary>Wraps the POS host's late-bound session object.</summary>
    Public Class POSSession
        Private ReadOnly _session As Object

        Public Sub New(ByVal session As Object)
            _session = session
        End Sub

        Public ReadOnly Property Cashier As Object
            Get
                Return _session.Cashier
            End Get
        End Property

        ''' <summary>The host's transaction in progress.</summary>
        Public ReadOnly Property Transaction As Object
            Get
                Return _session.Transaction
            End Get
        End Property
    End Class
End Namespace
