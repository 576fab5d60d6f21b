' Records a visit through COM by creating a RecordVisitHookImpl from the hook library with the
' session and returning its Process result.
Imports System.Runtime.InteropServices
Imports System.Reflection

<ProgId("LorlaVel.RMSComHooks.RecordVisitHook"), Guid("E1F926AA-7621-4e54-8458-E6C60DD4A1C9"), ComVisible(True)> _
Public Class RecordVisitHook
    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        ' The instance is discarded after Process returns.
        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.RecordVisitHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        Return hookImplInstance.Process()
    End Function
End Class
