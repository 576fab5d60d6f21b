Imports System.Runtime.InteropServices
Imports System.Reflection

''' <summary>
''' The fixed Guid and ProgId let COM clients create this class by name; it holds no logic of its
''' own.
''' </summary>
<Guid("8B62265E-7B42-4787-B3D1-D60D7B1131D9"), ProgId("LorlaVel.RMSComHooks.MultiStoreReturnHook"), ComVisible(True)> _
Public Class MultiStoreReturnHook
    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        ' The session is the only constructor argument, so CreateInstance binds to an
        ' implementation constructor that takes one argument.
        Dim constructorParams As Object() = {session}

        ' The implementation is the hooks' own, in RMSHooks.dll.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.MultiStoreReturnHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        ' CreateInstance returns Object, so Process is bound at run time, and its Boolean goes
        ' back to the COM caller.
        Return hookImplInstance.Process()
    End Function
End Class
