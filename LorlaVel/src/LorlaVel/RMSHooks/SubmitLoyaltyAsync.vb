Imports System.ComponentModel
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>
''' Modal dialog that submits loyalty balances in the background. Customer, Balances and Cart must be
''' set before it is shown, because Load starts the worker at once. The form's controls and its
''' cancellable bwSubmit worker are in the designer partial.
''' </summary>
Public Class SubmitLoyaltyAsync

    Private _balances As IList
    Private _cart As CartRequestDto
    Private _customer As Customer
    Private _earnedBalances As List(Of OrderBalance)
    Private _errorInformation As Exception

    Public WriteOnly Property Balances() As IList
        Set(ByVal value As IList)
            _balances = value
        End Set
    End Property

    ''' <summary>The sale whose earned and used loyalty goes with the balances (Nothing: none).</summary>
    Public WriteOnly Property Cart() As CartRequestDto
        Set(ByVal value As CartRequestDto)
            _cart = value
        End Set
    End Property

    Public WriteOnly Property Customer() As Customer
        Set(ByVal value As Customer)
            _customer = value
        End Set
    End Property

    ''' <summary>What the cart earned and used, as the service applied it; set when the dialog closes with OK.</summary>
    Public ReadOnly Property EarnedBalances() As List(Of OrderBalance)
        Get
            Return _earnedBalances
        End Get
    End Property

    Public ReadOnly Property ErrorInformation() As Exception
        Get
            Return _errorInformation
        End Get
    End Property

    Private Sub SubmitLoyalty_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        bwSubmit.RunWorkerAsync()
    End Sub

    Private Sub bwSubmit_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSubmit.DoWork

        Dim bgw As BackgroundWorker = CType(sender, BackgroundWorker)

        Try
            bgw.ReportProgress(1)
            _earnedBalances = HookUtils.GetOrderProcessingWebService().SubmitBalances(ConnectorSettings.Current.DeviceKey, _customer.Id, _cart, _balances.Cast(Of OrderBalance)().ToList())

            e.Result = True

        Catch ex As Exception
            ' Failures are passed to RunWorkerCompleted as the result instead of being thrown, so
            ' the dialog can report them.
            e.Result = ex
        End Try

    End Sub

    Private Sub bwSubmit_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSubmit.RunWorkerCompleted
        If Not e.Cancelled Then
            If TypeOf e.Result Is Exception Then
                ' Cancel with ErrorInformation set means the submit failed; Cancel with it still
                ' Nothing means the user cancelled.
                _errorInformation = DirectCast(e.Result, Exception)
                Me.DialogResult = DialogResult.Cancel
            Else
                Me.DialogResult = DialogResult.OK
            End If
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    Private Sub bwSubmit_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwSubmit.ProgressChanged

        Dim bgw As BackgroundWorker = CType(sender, BackgroundWorker)

        If bgw.CancellationPending Then
            Return
        End If

        If e.ProgressPercentage = 100 Then
            pgDiscount.Value = 0
        Else
            pgDiscount.Value += 1
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        ' CancelAsync only sets CancellationPending; it does not interrupt a submit call already
        ' in progress.
        Me.bwSubmit.CancelAsync()
        btnCancel.Enabled = False

    End Sub

    Private Sub SubmitLoyaltyAsync_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel (a DialogResult button) would close the dialog while the submit goes on; it waits
        ' for the worker instead, so that its result tells whether the balances were submitted.
        If bwSubmit.IsBusy Then e.Cancel = True
    End Sub

End Class
End Namespace
