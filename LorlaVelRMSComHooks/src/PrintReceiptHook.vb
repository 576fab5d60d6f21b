' Receipt printing hook for COM: Process builds a PrintReceiptHookImpl with the session and
' returns, as Boolean, whatever that instance's Process yields.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("2F85FAAE-AA3C-44d1-9A73-4960A60D6F24"), ProgId("LorlaVel.RMSComHooks.PrintReceiptHook"), ComVisible(True)> _
Public Class PrintReceiptHook

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' RMSHooks.dll is loaded once and shared with the other hooks.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.PrintReceiptHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function

End Class
