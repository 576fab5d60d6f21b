' COM-callable coupon hook: each Process call creates a new ApplyCouponHookImpl from the shared
' hook library, hands it the session and relays its result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("9558FAF0-1C8C-4DC2-83F9-9695D3E62226"), ComVisible(True), ProgId("LorlaVel.RMSComHooks.ApplyCouponHook")> _
Public Class ApplyCouponHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.ApplyCouponHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        ' Process is called late-bound, and the value it returns is converted to Boolean.
        Return hookImplInstance.Process()
    End Function

End Class
