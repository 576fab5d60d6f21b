' Loyalty tender hook exposed to COM: every Process call creates a LoyaltyTenderHookImpl from
' RMSHooks.dll with the session and returns its result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("8668841B-44CC-407b-91F7-CD06D134E726"), ProgId("LorlaVel.RMSComHooks.LoyaltyTenderHook"), ComVisible(True)> _
Public Class LoyaltyTenderHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.LoyaltyTenderHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        ' Process is found at run time, not at compile time.
        Return hookImplInstance.Process()
    End Function

End Class
