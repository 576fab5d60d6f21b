Namespace LorlaVel.RMSHooks
''' <summary>
''' The form's controls and its cancellable bwSubmit worker are in the designer partial.
''' </summary>
Public Class SubmitLoyaltyAsync

End Class
End Namespace
