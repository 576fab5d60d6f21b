' Submits a sales order from a modal dialog on a background worker and, when CheckCompliance is
' set, follows it with a compliance check. The caller fills the public fields before showing the
' form. Shown starts the worker, which exports and saves a customer that has no EvtId yet, submits
' the order, records OrderSubmitted and stores the compliance outcome in Result. Progress reports
' 1 and 2 bold the matching lblProgress label, and RunWorkerCompleted turns cancellation or a
' caught exception into DialogResult.Cancel and success into OK before closing. FormClosing keeps
' the dialog open until the worker has finished.
Imports EVT.RetailFramework
Imports EVT.RetailFramework.Services
Imports System.ComponentModel
Imports EVT.RetailFramework.Entities
Imports EVT.RetailFramework.CentralWebService

Namespace LanbeLor
Public Class SubmitOrderAsync

    Public Customer As Customer
    Public Order As SalesOrder
    Public CheckCompliance As Boolean = False
    Public CashierName As String
    Public Result As CComplianceOut
    Public ComplianceAction As CTRLComplianceAction
    Public ErrorInformation As Exception
    Public RMSTransaction As Object

    ''' <summary>
    ''' Becomes True as soon as SubmitOrder returns, so it can be True even when the later
    ''' compliance check throws and the dialog ends with Cancel.
    ''' </summary>
    Private _orderSubmitted As Boolean = False

    Public ReadOnly Property OrderSubmitted As Boolean
        Get
            Return _orderSubmitted
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SubmitOrderAsync_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        bwCompliance.RunWorkerAsync()
    End Sub

    Private Sub bwCompliance_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCompliance.DoWork

        Dim bgw As BackgroundWorker = CType(sender, BackgroundWorker)

        Try
            bgw.ReportProgress(1)

            If BusinessTypes.BusinessType.IsNull(Customer.EvtId) Then
                Dim syncService As New EntitySyncService()
                syncService.Export(Customer)
                Customer.EntityMapper.Save(Customer)
            End If

            Dim os As New OrderService

            Dim cashier = CashierName
            If String.IsNullOrEmpty(cashier) Then
                Dim principal As New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent)
                ' When no cashier name is given, the Windows account running the process is sent
                ' as the cashier.
                cashier = principal.Identity.Name
            End If
            ' Cancel pressed before this point sends no order.
            If bgw.CancellationPending Then
                e.Cancel = True
                Return
            End If
            os.SubmitOrder(cashier, Order)

            _orderSubmitted = True

            If CheckCompliance Then
                bgw.ReportProgress(2)
                Dim shipService As New ShipService()
                ' Uses ComplianceAction exactly as the caller supplied it; nothing in this form
                ' assigns it.
                Result = shipService.CheckOrderCompliance(ComplianceAction, Order.EvtId)
            End If
            e.Result = True
        Catch ex As Exception
            e.Result = ex
        End Try

    End Sub

    Private Sub bwCompliance_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwCompliance.RunWorkerCompleted

        'Caution: the result contains the actions to take.
        'Therefore setting up the proper DialogResult is critical
        If Not e.Cancelled Then
            If TypeOf e.Result Is Exception Then
                me.DialogResult = DialogResult.Cancel
                ErrorInformation = DirectCast(e.Result,Exception)
            Else
                Me.DialogResult = DialogResult.OK
            End If
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    Private Sub bwCompliance_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwCompliance.ProgressChanged

        Dim bgw As BackgroundWorker = CType(sender, BackgroundWorker)

        If bgw.CancellationPending Then
            Exit Sub
        End If

        Dim progress As Integer = e.ProgressPercentage

        ' For progress 2, lblProgress1 goes back to Regular and lblProgress2 becomes Bold;
        ' progress 1 only bolds lblProgress1.
        If progress > 1 Then SetProgressLineStyle(progress - 1, FontStyle.Regular)
        SetProgressLineStyle(progress, FontStyle.Bold)

    End Sub

    Private Sub SetProgressLineStyle(ByVal lineNumber As Integer, ByVal style As FontStyle)

        ' The search includes nested child controls, and a label named lblProgress plus the number
        ' must exist, or indexing the empty result throws. The new Font keeps the family and size
        ' and changes only the style.
        With DirectCast(Controls.Find("lblProgress" & lineNumber, True)(0), Label)
            .Font = New Font(.Font, style)
        End With
    End Sub

    Private Sub SubmitOrderAsync_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not CheckCompliance Then
            ' Hides the compliance step line, since DoWork never reports progress 2 in this case.
            Me.lblProgress2.Visible = False
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.bwCompliance.CancelAsync()
        Me.btnCancel.Enabled = False
        ' Closes once the worker has stopped (see FormClosing), so OrderSubmitted tells whether the
        ' order was sent.
        Me.Close()
    End Sub

    Private Sub SubmitOrderAsync_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' While the worker runs the dialog stays open; RunWorkerCompleted closes it with the result.
        If bwCompliance.IsBusy Then e.Cancel = True
    End Sub
End Class
End Namespace
