' Relays the gift card balance hook from COM to GiftCardBalanceHookImpl, creating one per Process
' call with the session and returning its result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<ComVisible(True), ProgId("LorlaVel.RMSComHooks.GiftCardBalanceHook"), Guid("CA8AC965-AE16-47b6-AB2D-8A919F4424ED")> _
Public Class GiftCardBalanceHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' The first use here may trigger the loading of RMSHooks.dll.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.GiftCardBalanceHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
