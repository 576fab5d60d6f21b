' COM entry for the gift card tender hook: Process hands the session to a new
' GiftCardTenderHookImpl from the hook library and passes back its Process result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("FE98DE97-8E31-4416-87C3-C935BB17EF76"), ProgId("LorlaVel.RMSComHooks.GiftCardTenderHook"), ComVisible(True)> _
Public Class GiftCardTenderHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.GiftCardTenderHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        ' The result is resolved late-bound and then converted to Boolean.
        Return hookImplInstance.Process()
    End Function

End Class
