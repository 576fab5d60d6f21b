Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.POSConnector.Core

Namespace LorlaVel.RMSHooks
Partial Public Class CalculateDiscounts
    Public Async Sub StartCalculation()
        Dim url As String = ConnectorSettings.Current.LoyaltyCustomUrl
        ' The request starts before the dialog's visibility is decided, so it is already in flight
        ' either way.
        Dim results = RestAPI.PostAsync(Of CartRequestDto, CartResponseDto)(url, ConnectorSettings.Current.LoginDomain, ConnectorSettings.Current.DeviceAccessKey, "api/v4/{loginDomain}/{accessKey}/calculator", _cart, Nothing, Nothing, _cancellationSource.Token)

        If RMSConnectorSettings.Current.DelayLoyaltyCalculationCancelDialog Then
            delayDisplayTimer.Interval = RMSConnectorSettings.Current.LoyaltyCalculationCancelDelayInSeconds
            delayDisplayTimer.Enabled = True
            Me.Visible = False
        Else
            Me.Visible = True
        End If

        ' Cancellation through _cancellationSource arrives as OperationCanceledException. It must
        ' be caught before the general Exception, or it would reach OnError.
        Try
            OnCompletion(Await results)
        Catch ex As OperationCanceledException
            OnCancelled()
        Catch ex As Exception
            OnError(ex)
        End Try


    End Sub

End Class
End Namespace
