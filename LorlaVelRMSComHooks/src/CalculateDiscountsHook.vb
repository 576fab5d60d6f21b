' Exposes discount calculation to COM by creating a CalculateDiscountsHookImpl on each Process
' call and returning its Process result; the type comes from the hook library that RMSHookAssembly
' loads.
Imports System.Runtime.InteropServices
Imports System.Reflection

<ComVisible(True), ProgId("LorlaVel.RMSComHooks.CalculateDiscountsHook"), Guid("710DCB4C-C8C1-47e0-9A8A-24EC4A1B5683")> _
Public Class CalculateDiscountsHook
    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' The session becomes the only constructor argument.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.CalculateDiscountsHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
