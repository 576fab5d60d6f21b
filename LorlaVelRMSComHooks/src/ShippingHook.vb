' Shipping hook for COM callers: Process creates a ShippingHookImpl from RMSHooks.dll with the
' session argument and returns its Process result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<ComVisible(True), ProgId("LorlaVel.RMSComHooks.ShippingHook"), Guid("0CC2FA59-0E4B-42f1-817E-9F21C8D369C0")> _
Public Class ShippingHook


    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.ShippingHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        ' A False or True from the impl passes straight back to the caller.
        Return hookImplInstance.Process()
    End Function
End Class
