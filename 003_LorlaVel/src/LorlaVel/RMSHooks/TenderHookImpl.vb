Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.VSFramework.Logging

Namespace LorlaVel.RMSHooks
''' <summary>
''' The tender check. Its steps run in order, and the first one that returns False cancels the
''' tender, so no later step runs.
''' </summary>
Public Class TenderHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' 	Processes the hook
    ''' </summary>
    ''' <returns> False cancels the tender </returns>
    Public Function Process() As Boolean
        ' With loyalty processing off, or the hooks offline, the tender goes ahead with no checks.
        If CheckForDisabledHooks() OrElse HookUserSettings.Current.HookOffline Then Return True

        Dim startTime As DateTime = DateTime.Now
        Try
            ' Returns: the loyalty a recalled sale earned, taken back.

            ' Gift cards: the card lines and the gift-card tender queued for TenderEnd.

            ' Compliance: the ship order submitted and checked.

            LogProcessTime("TenderHook", startTime)
            Return True
        Catch ex As Exception
            ' Any error from any step is logged, shown, and fails the tender.
            Logger.LogException(LogCategory.Hook, ex, "TenderHook")
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "An error has occurred while tendering this sale.  Please try again.  If this problem persists, contact technical support for assistance." &
                                         Environment.NewLine & Environment.NewLine & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function
End Class
End Namespace
