' Exposes the POS startup hook to COM: Process creates a StartPOSHookImpl with the session and
' relays its Process result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("785B71C3-0724-46f7-B906-E2984D937AF2"), ProgId("LorlaVel.RMSComHooks.StartPOSHook"), ComVisible(True)> _
Public Class StartPOSHook

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' The folder that holds this assembly must also contain RMSHooks.dll.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.StartPOSHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function

End Class
