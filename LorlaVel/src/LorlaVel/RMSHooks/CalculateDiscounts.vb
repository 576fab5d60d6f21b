Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.POSConnector.Core
Imports System.Threading

Namespace LorlaVel.RMSHooks
Partial Public Class CalculateDiscounts
    Public Async Sub StartCalculation()
        Dim url As String = ConnectorSettings.Current.LoyaltyCustomUrl
        ' The request starts before the dialog's visibility is decided, so it is already in flight
        ' either way.
        Dim results = RestAPI.PostAsync(Of CartRequestDto, CartResponseDto)(url, ConnectorSettings.Current.LoginDomain, ConnectorSettings.Current.DeviceAccessKey, "api/v4/{loginDomain}/{accessKey}/calculator", _cart, Nothing, Nothing, _cancellationSource.Token)

        If RMSConnectorSettings.Current.DelayLoyaltyCalculationCancelDialog Then
            delayDisplayTimer.Interval = RMSConnectorSettings.Current.LoyaltyCalculationCancelDelayInSeconds * 1000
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

    Private _cart As CartRequestDto
    Private ReadOnly _cancellationSource As New CancellationTokenSource
    Private _calculatedCart As CartResponseDto
    Private _errorInformation As Exception
    Private _finished As Boolean

    ''' <summary>The cart to price; set before RunCalculation.</summary>
    Public WriteOnly Property Cart As CartRequestDto
        Set(ByVal value As CartRequestDto)
            _cart = value
        End Set
    End Property

    ''' <summary>The priced cart, once RunCalculation returned OK.</summary>
    Public ReadOnly Property CalculatedCart As CartResponseDto
        Get
            Return _calculatedCart
        End Get
    End Property

    ''' <summary>Why the calculation failed; Nothing after OK or a cancel.</summary>
    Public ReadOnly Property ErrorInformation As Exception
        Get
            Return _errorInformation
        End Get
    End Property

    ''' <summary>
    ''' Runs StartCalculation and waits for its end, the messages of the POS handled meanwhile, while
    ''' the dialog shows (at once, or after the configured delay). OK with CalculatedCart set, or
    ''' Cancel: cancelled by the cashier, or failed with ErrorInformation set.
    ''' </summary>
    Public Function RunCalculation() As DialogResult
        StartCalculation()
        Do Until _finished
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return DialogResult
    End Function

    Private Sub OnCompletion(ByVal result As CartResponseDto)
        _calculatedCart = result
        Finish(DialogResult.OK)
    End Sub

    Private Sub OnCancelled()
        Finish(DialogResult.Cancel)
    End Sub

    Private Sub OnError(ByVal ex As Exception)
        _errorInformation = ex
        Finish(DialogResult.Cancel)
    End Sub

    Private Sub Finish(ByVal result As DialogResult)
        delayDisplayTimer.Enabled = False
        DialogResult = result
        _finished = True
        Close()
    End Sub

    ''' <summary>The delay is over and the calculation still runs: the cashier may cancel it now.</summary>
    Private Sub delayDisplayTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles delayDisplayTimer.Tick
        delayDisplayTimer.Enabled = False
        Me.Visible = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        btnCancel.Enabled = False
        _cancellationSource.Cancel()
    End Sub

End Class
End Namespace
