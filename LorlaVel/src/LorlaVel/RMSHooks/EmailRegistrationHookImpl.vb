' Handles the email registration hook. It returns True without showing anything when hooks are
' disabled or the database version check fails. Otherwise it shows the EmailRegistration dialog
' for the loaded customer. On Cancel it returns focus to RMS and returns False; on any other
' result it raises CustomerChanged with the dialog's customer, returns focus and returns True.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.VSFramework

Namespace LorlaVel.RMSHooks
Public Class EmailRegistrationHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean

        If CheckForDisabledHooks() Then Return True

        If RMSHelpers.CheckForInvalidDbVersion() Then Return True

        Using signupDialog As New EmailRegistration()
            signupDialog.AutoDisplay = False
            signupDialog.Customer = GetTransInfo.LoadedCustomer
            Dim signupResult As DialogResult = RMSHelpers.DisplayDialog(signupDialog)
            If signupResult = DialogResult.Cancel Then
                'change focus back to rms
                RMSHelpers.SetFocusToRMS()
                Return False
            Else
                ' The dialog's Customer is passed on, so changes made during registration reach
                ' listeners.
                CustomerChanged(Me, New CustomerChangedEventArgs(signupDialog.Customer))
            End If
        End Using

        RMSHelpers.SetFocusToRMS()
        Return True

    End Function

End Class
End Namespace
