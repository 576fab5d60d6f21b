' Runs a loyalty balance submission on a background worker while a modal progress dialog stays
' open, then reports the outcome through DialogResult and ErrorInformation. The caller sets
' Customer, TransactionGlobalId and Balances before showing the form, because Load starts the
' worker at once and DoWork reads those fields from another thread. DoWork turns either success or
' any caught exception into e.Result. RunWorkerCompleted maps that to OK or Cancel and closes the
' form, and FormClosing refuses any close while the worker is still busy.
Imports System.ComponentModel
Imports EVT.RetailFramework.BusinessTypes
Imports EVT.RetailFramework.Entities
Imports EVT.RetailFramework
Imports EVT.RetailFramework.Services

Namespace LanbeLor
Public Class SubmitLoyaltyAsync

    Private _balances As IList
    Private _customer As Customer
    ''' <summary>
    ''' Set only on the UI thread in RunWorkerCompleted when DoWork caught an exception; it stays
    ''' Nothing after a successful submit.
    ''' </summary>
    Private _errorInformation As Exception
    Private _transactionGlobalId As BusinessString

    Public WriteOnly Property TransactionGlobalId() As BusinessString
        Set(ByVal value As BusinessString)
            _transactionGlobalId = value
        End Set
    End Property

    Public WriteOnly Property Balances() As IList
        Set(ByVal value As IList)
            _balances = value
        End Set
    End Property

    Public WriteOnly Property Customer() As Customer
        Set(ByVal value As Customer)
            _customer = value
        End Set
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
            ' Reported once, so ProgressChanged advances pgDiscount by a single step; only a
            ' report of 100 would reset it to zero.
            bgw.ReportProgress(1)
            Dim discountService As New DiscountService

            discountService.SubmitBalances(_customer, _transactionGlobalId, _balances.ConvertToList(Of OrderBalance))

            e.Result = True

        Catch ex As Exception
            ' The exception is handed back as the result instead of being rethrown, so a null
            ' Balances or a failing service call ends with DialogResult.Cancel and
            ' ErrorInformation set.
            e.Result = ex
        End Try

    End Sub

    Private Sub bwSubmit_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSubmit.RunWorkerCompleted
        If Not e.Cancelled Then
            If TypeOf e.Result Is Exception Then
                _errorInformation = DirectCast(e.Result, Exception)
                Me.DialogResult = DialogResult.Cancel
            Else
                Me.DialogResult = DialogResult.OK
            End If
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        ' BackgroundWorker clears IsBusy before raising RunWorkerCompleted, so FormClosing does
        ' not block this Close.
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
