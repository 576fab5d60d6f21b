' Shows the transaction's coupons in the ApplyCoupons dialog, with a manager flag for the cashier,
' and writes the edited list back only on OK before handing focus back to RMS.
Imports LorlaVel.RMSHooks
Imports LorlaVel.POSConnector
Imports System.Windows.Forms

Namespace LorlaVel.RMSHooks
Public Class ApplyCouponHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean
        ' Check for disabled hooks.
        If CheckForDisabledHooks() Then
            ' Disabled hooks skip the dialog entirely.
            Return True
        End If

        Using form As New ApplyCoupons
            form.CurrentCoupons = GetTransInfo.CurrentCoupons
            form.IsManager = RMS.RMSHelpers.CashierIsManager(New RMS.RMSWrappers.POSSession(Me.Session))
            If RMS.RMSHelpers.DisplayDialog(form) = DialogResult.OK Then
                ' Any result other than OK leaves the transaction's coupons unchanged.
                GetTransInfo.CurrentCoupons = form.CurrentCoupons
            End If
            ' Runs whatever the dialog result was.
            RMS.RMSHelpers.SetFocusToRMS()
        End Using
    End Function

End Class
End Namespace
