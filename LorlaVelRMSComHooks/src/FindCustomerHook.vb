' Customer lookup hook for COM callers: Process creates a FindCustomerHookImpl from RMSHooks.dll,
' passing the session, and returns its Boolean outcome.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("C5E61EE2-7860-4664-BE8C-A0228891871B"), ComVisible(True), ProgId("LorlaVel.RMSComHooks.FindCustomerHook")> _
Public Class FindCustomerHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' If the type name is not found, this yields Nothing, and the next line then fails.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.FindCustomerHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
