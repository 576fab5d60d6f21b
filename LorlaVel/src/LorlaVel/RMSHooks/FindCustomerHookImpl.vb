' Shows the customer search unless hooks are disabled; Process returns True only in the disabled
' case and otherwise returns the default False.
Namespace LorlaVel.RMSHooks
Public Class FindCustomerHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean

        If CheckForDisabledHooks() Then Return True

        ShowFindCustomer(False, False)

    End Function

End Class
End Namespace
