' COM-visible inventory hook that leaves all the work to CheckInventoryHookImpl, which is built
' anew on every Process call with the session as its constructor argument.
Imports System.Runtime.InteropServices
Imports System.Reflection

<ComVisible(True), Guid("F110192F-A1CB-4fa4-8FB9-BE32C49EDC52"), ProgId("LorlaVel.RMSComHooks.CheckInventoryHook")> _
Public Class CheckInventoryHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' The type lookup is case-sensitive because ignoreCase is False.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.CheckInventoryHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
