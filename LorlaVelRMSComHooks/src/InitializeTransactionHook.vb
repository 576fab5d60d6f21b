' Starts transaction initialization for COM callers by building an InitializeTransactionHookImpl
' with the session on every Process call and returning that object's Process value.
Imports System.Runtime.InteropServices
Imports System.Reflection

<ComVisible(True), Guid("CC8BBF32-4B9E-4b33-AED0-570162605301"), ProgId("LorlaVel.RMSComHooks.InitializeTransactionHook")> _
Public Class InitializeTransactionHook
    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' The constructor is chosen to match the single session argument.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.InitializeTransactionHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
