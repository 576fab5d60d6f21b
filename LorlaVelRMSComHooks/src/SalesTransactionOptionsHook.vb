Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("2C234846-6C9E-45C2-B5FA-6B1C3998C898"), ProgId("LorlaVel.RMSComHooks.SalesTransactionOptionsHook"), ComVisible(True)> _
Public Class SalesTransactionOptionsHook

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' Resolved from the connector library, POSConnector.RMS.dll; a wrong type name yields
        ' Nothing instead of an exception here.
        Dim hookImplInstance = RMSHookAssembly.GetConnectorAssembly.CreateInstance( _
                "LorlaVel.POSConnector.RMS.HookProcessing.SalesTransactionOptionsHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function

End Class
