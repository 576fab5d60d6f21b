Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("8B62265E-7B42-4787-B3D1-D60D7B1131D9"), ProgId("LorlaVel.RMSComHooks.MultiStoreReturnHook"), ComVisible(True)> _
Public Class MultiStoreReturnHook
    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' Unlike most hooks, this implementation comes from the connector library,
        ' POSConnector.RMS.dll, under its HookProcessing namespace, not from RMSHooks.dll.
        Dim hookImplInstance = RMSHookAssembly.GetConnectorAssembly.CreateInstance( _
                "LorlaVel.POSConnector.RMS.HookProcessing.MultiStoreReturnHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
