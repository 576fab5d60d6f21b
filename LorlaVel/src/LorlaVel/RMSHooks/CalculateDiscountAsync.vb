' A dialog form runs one discount calculation through the order-processing web service on a
' BackgroundWorker while a progress bar is shown. The caller sets Order or Transaction, plus
' optional coupon codes and excluded discount IDs, before showing the form. Load starts the
' worker, DoWork calls the service, and the completion handler sets DialogResult and closes the
' form. Afterwards the caller reads Info, Problems and the calculated result on OK, or
' ErrorInformation on Cancel.
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing
Imports System.ComponentModel
Imports System.Web.Services.Protocols

Namespace LorlaVel.RMSHooks
Public Class CalculateDiscountAsync

    ''' <summary>
    ''' When both _order and _transaction are set, only the order is calculated, because DoWork
    ''' checks it first.
    ''' </summary>
    Private _order As Order
    Private _transaction As Transaction
    Private _couponCodes As List(Of String)
    Private _excludedDiscountIds As List(Of Integer)

    ''' <summary>
    ''' Info and Problems are read back by the caller and hold results only after a run that ended
    ''' with DialogResult.OK.
    ''' </summary>
    Private _info As OrderInfo
    Private _problems As List(Of ProblemReport)
    Private _calculatedOrder As Order
    Private _calculatedTransaction As Transaction
    Private _cashier As String

    ''' <summary>
    ''' Set only when the worker's result is an exception; a user cancel leaves it Nothing.
    ''' </summary>
    Private _errorInformation As Exception
    Private _totalTime As Integer

    Public WriteOnly Property Order() As Order
        Set(ByVal value As Order)
            _order = value
        End Set
    End Property

    Public WriteOnly Property Transaction() As Transaction
        Set(ByVal value As Transaction)
            _transaction = value
        End Set
    End Property

    Public WriteOnly Property CouponCodes() As List(Of String)
        Set(ByVal value As List(Of String))
            _couponCodes = value
        End Set
    End Property

    Public WriteOnly Property ExcludedDiscountIds() As List(Of Integer)
        Set(ByVal value As List(Of Integer))
            _excludedDiscountIds = value
        End Set
    End Property

    Public ReadOnly Property Info() As OrderInfo
        Get
            Return _info
        End Get
    End Property

    Public ReadOnly Property Problems() As List(Of ProblemReport)
        Get
            Return _problems
        End Get
    End Property

    Public ReadOnly Property CalculatedOrder() As Order
        Get
            Return _calculatedOrder
        End Get
    End Property

    Public ReadOnly Property CalculatedTransaction() As Transaction
        Get
            Return _calculatedTransaction
        End Get
    End Property

    Public WriteOnly Property Cashier() As String
        Set(ByVal value As String)
            _cashier = value
        End Set
    End Property

    Public ReadOnly Property ErrorInformation() As Exception
        Get
            Return _errorInformation
        End Get
    End Property


    Private Sub CalculateDiscountAsync_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts the calculation as soon as the form loads, so the caller only sets the inputs and
        ' shows the dialog.
        bwDiscount.RunWorkerAsync()
    End Sub

    Private Sub bwDiscount_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwDiscount.DoWork
        Dim bw As BackgroundWorker = DirectCast(sender, BackgroundWorker)

        Dim orderProcessing As OrderProcessingClient
        Dim problemReports() As ProblemReport

        Try
            ' The progress handler ignores this value except for 100, so this single report moves
            ' the bar up by one step.
            bw.ReportProgress(1)
            orderProcessing = HookUtils.GetOrderProcessingWebService()

            ' Missing lists are replaced with empty ones so that ToArray always gives the service
            ' an array, never Nothing.
            If _couponCodes Is Nothing Then _couponCodes = New List(Of String)(0)
            If _excludedDiscountIds Is Nothing Then _excludedDiscountIds = New List(Of Integer)(0)

            If _order IsNot Nothing Then
                _calculatedOrder = orderProcessing.CalculateOrder(_order, _couponCodes.ToArray, _excludedDiscountIds.ToArray, _info, problemReports)
            ElseIf _transaction IsNot Nothing Then
                _calculatedTransaction = orderProcessing.CalculateTransactionDiscounts(_transaction, _couponCodes.ToArray, _excludedDiscountIds.ToArray, _info, problemReports)
            End If

            _problems = New List(Of ProblemReport)(problemReports)
            ' Success is marked with True and failures are passed back as the exception object, so
            ' the completion handler can tell them apart with TypeOf.
            e.Result = True
        Catch ex As Exception
            e.Result = ex
        End Try
    End Sub

    Private Sub bwDiscount_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles bwDiscount.RunWorkerCompleted
        pgDiscount.Value = 100

        ' Lets the full bar repaint before the form closes.
        Application.DoEvents()
        If Not e.Cancelled Then
            If TypeOf e.Result Is Exception Then
                Me.DialogResult = DialogResult.Cancel
                _errorInformation = DirectCast(e.Result, Exception)
            Else
                Me.DialogResult = DialogResult.OK
            End If
        Else
            ' A cancelled run gives Cancel with no ErrorInformation, so the caller can tell it
            ' apart from a failure.
            Me.DialogResult = DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    Private Sub bwDiscount_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwDiscount.ProgressChanged
        Dim bw As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        If Not bw.CancellationPending Then
            ' A report of 100 resets the bar to 0; any other value adds one, whatever percentage
            ' it carries.
            If e.ProgressPercentage = 100 Then
                Me.pgDiscount.Value = 0
            Else
                Me.pgDiscount.Value = pgDiscount.Value + 1
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' CancelAsync only raises CancellationPending, which the progress handler checks;
        ' disabling the button keeps the request to one.
        bwDiscount.CancelAsync()
        btnCancel.Enabled = False
    End Sub

End Class
End Namespace
