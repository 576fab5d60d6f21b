' Holds a Windows Forms dialog where the user enters the loyalty dollars to apply to a
' transaction. Before showing it, the caller sets TransactionTotal and LoyaltyAvailable, and may
' also set LoyaltyApplied. Load fills the three text boxes and proposes a default amount.
' Validating parses the entered text back into the applied amount and checks it against a sale
' range or a return range, chosen by the sign of the total. The progress-bar helpers can be called
' from any thread and marshal their work onto the form's thread.
Namespace LorlaVel.RMSHooks
Public Class LoyaltyTender

    Public Delegate Sub ShowProgressBarDelegate(ByVal msg As String)
    Public Delegate Sub HideProgressBarDelegate()
    Public Delegate Sub UpdateProgressBarDelegate(ByVal msg As String)

    ''' <summary>
    ''' These delegate fields point back at the matching Impl methods, so Invoke can re-run the same
    ''' method on the UI thread.
    ''' </summary>
    Dim ShowProgressBar As ShowProgressBarDelegate = AddressOf ShowProgressBarImpl
    Dim HideProgressBar As HideProgressBarDelegate = AddressOf HideProgressBarImpl
    Dim UpdateProgressBar As UpdateProgressBarDelegate = AddressOf UpdateProgressBarImpl

    Private _customer As LorlaVel.VSFramework.OrderProcessing.Customer = Nothing
    Private _transTotal, _loyaltyAvailable, _loyaltyApplied As Decimal

    Public Property TransactionTotal As Decimal
        Set(ByVal value As Decimal)
            _transTotal = value
        End Set
        Get
            Return (_transTotal)
        End Get
    End Property

    Public Property LoyaltyAvailable As Decimal
        Set(ByVal value As Decimal)
            _loyaltyAvailable = value
        End Set
        Get
            Return (_loyaltyAvailable)
        End Get
    End Property

    Public Property LoyaltyApplied As Decimal
        Set(ByVal value As Decimal)
            _loyaltyApplied = value
        End Set
        Get
            Return (_loyaltyApplied)
        End Get
    End Property

    Public WriteOnly Property Customer() As LorlaVel.VSFramework.OrderProcessing.Customer
        Set(ByVal Value As LorlaVel.VSFramework.OrderProcessing.Customer)
            _customer = Value
        End Set
    End Property

    ''' <summary>
    ''' The disposal check comes first because Invoke on a disposing or disposed form would fail.
    ''' Off the UI thread, the method hands itself to Invoke and runs again on the form's thread,
    ''' where it updates the controls.
    ''' </summary>
    Private Sub ShowProgressBarImpl(ByVal msg As String)
        If Me.Disposing = True Or Me.IsDisposed = True Then
            Exit Sub
        End If
        If Me.InvokeRequired = True Then
            Me.Invoke(ShowProgressBar, New Object() {msg})
        Else 'we are on the main thread
            progbarStatus.Visible = True
            progbarStatus.Enabled = True
            lblStatus.Text = msg
            lblStatus.Visible = True
        End If
    End Sub

    Private Sub HideProgressBarImpl()
        If Me.Disposing = True Or Me.IsDisposed = True Then
            Exit Sub
        End If
        If Me.InvokeRequired = True Then
            Me.Invoke(HideProgressBar)
        Else 'we are on the main thread
            progbarStatus.Visible = False
            progbarStatus.Enabled = False
            lblStatus.Text = ""
            lblStatus.Visible = False
        End If
    End Sub

    Private Sub UpdateProgressBarImpl(ByVal msg As String)
        If Me.Disposing = True Or Me.IsDisposed = True Then
            Exit Sub
        End If
        If Me.InvokeRequired = True Then
            Me.Invoke(UpdateProgressBar, New Object() {msg})
        Else 'we are on the main thread
            lblStatus.Text = msg
        End If
    End Sub

    Private Sub txtLoyaltyApplied_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLoyaltyApplied.Validating
        ' TryParse writes straight into _loyaltyApplied, so LoyaltyApplied follows the last text
        ' entered. NumberStyles.Any with the current culture accepts parentheses and currency
        ' symbols, so "(12.50)" as shown by Load reads back as -12.50.
        If (Not Decimal.TryParse(txtLoyaltyApplied.Text, Globalization.NumberStyles.Any, Nothing, _loyaltyApplied)) Then
            e.Cancel = True
            errInvalidNumber.SetError(txtLoyaltyApplied, "Invalid dollar amount.")

        Else
            ' A total of zero or more is a sale, so the amount must lie between 0 and the smaller
            ' of the available and total amounts. For example, with 25 available and a total of
            ' 40, the value 30 is rejected. With a total of zero, only 0 passes.
            If _transTotal >= 0 Then
                If (_loyaltyApplied < 0) Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, "Applied loyalty dollar amount cannot be less than zero.")
                ElseIf (_loyaltyApplied > _loyaltyAvailable) Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, String.Format("Cannot apply more than the available loyalty dollars {0:C}", _loyaltyAvailable))
                ElseIf (_loyaltyApplied > _transTotal) Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, String.Format("Cannot apply more than the total transaction amount {0:C}", _transTotal))
                Else
                    errInvalidNumber.SetError(txtLoyaltyApplied, "")
                End If
            Else
                ' For a return the total is negative, so the amount must lie between the total and
                ' 0. With a total of -30, the value 5 is rejected, -35 is rejected and -20 passes.
                If (_loyaltyApplied > 0) Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, "Applied loyalty dollar amount cannot be greater than zero for a return.")
                ElseIf (_loyaltyApplied < _transTotal) Then
                    e.Cancel = True
                    errInvalidNumber.SetError(txtLoyaltyApplied, String.Format("Cannot more than the total transaction amount {0:C}", _transTotal))
                Else
                    errInvalidNumber.SetError(txtLoyaltyApplied, "")
                End If
            End If
        End If
    End Sub


    Private Sub LoyaltyTender_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Zero means no amount was preset. For a sale with 25 available and a total of 40, the
        ' default becomes 25. For a return with a total of -30, Min picks -30.
        If (_loyaltyApplied = 0) Then
            _loyaltyApplied = Math.Min(_loyaltyAvailable, _transTotal)
        End If
        ' The format shows negatives in parentheses, so -30 is displayed as "(30.00)".
        txtTransAmount.Text = _transTotal.ToString("0.00;(0.00)")
        txtLoyaltyAvailable.Text = _loyaltyAvailable.ToString("0.00;(0.00)")
        txtLoyaltyApplied.Text = _loyaltyApplied.ToString("0.00;(0.00)")
    End Sub

    Private Sub txtLoyaltyApplied_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLoyaltyApplied.TextChanged
        ' Empty text disables Apply. Any other text enables it, and the range checks happen only
        ' in Validating.
        btnApply.Enabled = (txtLoyaltyApplied.Text.Length > 0)
    End Sub

    Private Sub txtLoyaltyApplied_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoyaltyApplied.Enter
        ' Selecting the whole entry on focus lets a typed amount replace the default.
        txtLoyaltyApplied.SelectAll()
    End Sub

End Class
End Namespace
