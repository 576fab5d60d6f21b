' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Namespace LorlaVel.POSConnector.RMS
    Public Module RMSHelpers
        Public Const FullConnectorTitle As String = "lorlaVel POS Connector for RMS"
        Public Const ShortConnectorTitle As String = "lorlaVel POS Connector"
    End Module
End Namespace
