' COM wrapper whose Process builds POSConnectorHookImpl from the hook library, not the connector
' library, passing the session, and returns its Process result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("F37278AC-5A20-4007-93FF-D3566FE2FA03"), ComVisible(True), ProgId("LorlaVel.RMSComHooks.POSConnectorHook")> _
Public Class POSConnectorHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' A new instance is created on each call, so no state carries over between calls.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.POSConnectorHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function

End Class
