' Forwards the email registration hook from COM to EmailRegistrationHookImpl: every Process call
' creates one instance with the session and returns what its Process reports.
Imports System.Runtime.InteropServices
Imports System.Reflection

<Guid("B12E988E-F629-436c-B4EC-813D295281A4"), ComVisible(True), ProgId("LorlaVel.RMSComHooks.EmailRegistrationHook")> _
Public Class EmailRegistrationHook

    Private session As Object

    Public Function Process(ByVal session As Object) As Boolean

        Dim constructorParams As Object() = {session}

        Dim hookImplInstance = RMSHookAssembly.GetHookAssembly.CreateInstance( _
                "LorlaVel.RMSHooks.EmailRegistrationHookImpl", False, _
                BindingFlags.CreateInstance, Nothing, constructorParams, Nothing, Nothing)

        ' No instance is kept, so the impl's state does not outlive the call.
        Return hookImplInstance.Process()
    End Function
End Class
