' Moves focus back to RMS through RMSHelpers and always reports success, without reading the
' session.
Namespace LorlaVel.RMSHooks
Public Class GiftCardHookImpl

    Public Function Process(ByVal session As Object) As Boolean
        Call LorlaVel.POSConnector.RMS.RMSHelpers.SetFocusToRMS()
        Return True
    End Function
End Class

End Namespace
