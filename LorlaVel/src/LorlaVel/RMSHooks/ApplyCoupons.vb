' A dialog for editing the coupons on a transaction. It fills its list box from the list in
' CurrentCoupons, adds coupons found by code through the order processing service or chosen in a
' FindCoupon dialog, and removes entries. A code lookup locks the form through SetUIStateImpl,
' starts an asynchronous call, and HandleLoadCoupon checks the result before adding it. The list
' box is copied back into the caller's list only when OK is clicked. Escape either aborts a
' pending lookup or cancels the dialog.
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Base.Wrappers
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.CommonControls
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports System.ComponentModel

Namespace LorlaVel.RMSHooks
Public Class ApplyCoupons

    ''' <summary>
    ''' Must be set before the form loads, because the For Each in Load fails on Nothing. OK clears
    ''' and refills this same object in place, so the caller sees the edits through its own
    ''' reference.
    ''' </summary>
    Private _currentCoupons As List(Of Coupon)
    Private _captureCard As Boolean = False
    Private _swiped As Boolean = False
    Private _cardCapture As String = Nothing
    Private _isManager As Boolean = False
    ''' <summary>
    ''' Set when closing starts, so that a lookup completing late does not touch controls or show
    ''' messages.
    ''' </summary>
    Private _formClosing As Boolean = False
    Private _svc As OrderProcessingClient = Nothing
    ''' <summary>
    ''' True from the start of a lookup until its completion handler runs; Escape reads it to decide
    ''' between aborting the call and closing the form.
    ''' </summary>
    Private _runningAsync As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property CurrentCoupons() As List(Of Coupon)
        Get
            Return _currentCoupons
        End Get
        Set(ByVal value As List(Of Coupon))
            _currentCoupons = value
        End Set
    End Property

    Public Property IsManager() As Boolean
        Get
            Return _isManager
        End Get
        Set(ByVal value As Boolean)
            _isManager = value
        End Set
    End Property

    Public ReadOnly Property Svc() As OrderProcessingClient
        Get
            ' Creates the client on first use and attaches the completion handler once for each
            ' client. After Escape clears _svc, the next access builds a fresh client with its own
            ' handler.
            If _svc Is Nothing Then
                _svc = HookUtils.GetOrderProcessingWebService()

                AddHandler _svc.LoadCouponFromBusinessKeyCompleted, AddressOf HandleLoadCoupon
            End If

            Return _svc
        End Get
    End Property

    Private Sub ApplyCoupons_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Whether Find is offered depends on the user's role and the connector settings.
        If IsManager Then
            findButton.Enabled = RMSConnectorSettings.Current.ManagerFindCoupons
        Else
            findButton.Enabled = RMSConnectorSettings.Current.CashierFindCoupons
        End If

        For Each c As Coupon In _currentCoupons
            lbApplied.Items.Add(New CouponWrapper(c))
        Next c

        ' Selecting the first entry gives Remove a target as soon as the form opens.
        If lbApplied.Items.Count > 0 Then
            lbApplied.SelectedIndex = 0
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
        Else
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyCoupon()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' Keeps the selection near the removed entry. With three items and index 2 removed, 2 is
        ' not less than the new count of 2, so index 1 is selected. Removing the only item leaves
        ' nothing to select, so both remove buttons are disabled.
        Dim selectedIndex As Integer = lbApplied.SelectedIndex

        lbApplied.Items.RemoveAt(lbApplied.SelectedIndex)

        If selectedIndex < lbApplied.Items.Count Then
            lbApplied.SelectedIndex = selectedIndex
        Else
            If lbApplied.Items.Count = 0 Then
                btnRemove.Enabled = False
                btnRemoveAll.Enabled = False
            Else
                lbApplied.SelectedIndex = selectedIndex - 1
            End If
        End If
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        lbApplied.Items.Clear()
        btnRemove.Enabled = False
        btnRemoveAll.Enabled = False
    End Sub

    Private Sub lbCoupons_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ApplyCoupon()
    End Sub

    Private Sub ApplyCoupon()
        ' Input is locked before the call starts, so a second lookup cannot begin while one is
        ' pending.
        SetUIStateImpl(True)

        _runningAsync = True

        ' The code is trimmed before lookup. The result arrives in HandleLoadCoupon, not here.
        Svc.LoadCouponFromBusinessKeyAsync(ConnectorSettings.Current.DeviceKey, codeTextBox.Text.Trim(), Coupon.Entities.None)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Replaces the caller's coupons with the list box contents. Cancel and Escape skip this,
        ' so they leave the caller's list unchanged.
        _currentCoupons.Clear()
        For Each c As CouponWrapper In lbApplied.Items
            _currentCoupons.Add(c.Coupon)
        Next c
    End Sub

    Private Sub CodeTextBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles codeTextBox.Enter
        codeTextBox.SelectAll()

        ' Sets the default button: with a code typed, Enter runs a lookup; with an empty box,
        ' Enter confirms the dialog.
        If codeTextBox.Text.Length > 0 Then
            Me.AcceptButton = btnApply
        Else
            Me.AcceptButton = btnOK
        End If
    End Sub

    Private Sub HandleLoadCoupon(ByVal sender As Object, ByVal e As LorlaVel.VSFramework.OrderProcessing.LoadCouponFromBusinessKeyCompletedEventArgs)
        ' Runs when the service call completes. The busy flag and controls are reset before the
        ' closing and disposal checks, so the flag is cleared even when the result is then
        ' ignored.
        _runningAsync = False
        SetUIStateImpl(False)

        If _formClosing Then
            Return
        End If

        If Me.IsDisposed Then
            Return
        End If

        ' Checks run in order: call error, cancellation (silently ignored), unknown code, inactive
        ' coupon, start date after today, end date before today. A coupon whose EndDate is today
        ' at midnight is not before Date.Today, so it is accepted.
        If e.Error IsNot Nothing Then
            MessageBox.Show(String.Format("An error occured trying to find coupon {0}:" & vbCrLf & vbLf & vbTab & "{1}", Me.codeTextBox.Text, e.Error.Message), "lorlaVel Apply Coupons", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Not e.Cancelled Then
            Dim c As Coupon = e.Result

            If c Is Nothing Then
                MessageBox.Show(String.Format("Coupon {0} does not exist.", Me.codeTextBox.Text), "lorlaVel Apply Coupons", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf c.Active = False Then
                MessageBox.Show(String.Format("Coupon {0} cannot be applied, it is not currently active in lorlaVel.", c.Code), "lorlaVel Apply Coupons", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf c.StartDate > Date.Today() Then
                MessageBox.Show(String.Format("Coupon {0} cannot be applied, it is not valid until {1:D}.", c.Code, c.StartDate), "lorlaVel Apply Coupons", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf c.EndDate < Date.Today() Then
                MessageBox.Show(String.Format("Coupon {0} cannot be applied, it is not valid after {1:D}.", c.Code, c.EndDate), "lorlaVel Apply Coupons", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                lbApplied.Items.Add(New CouponWrapper(c))

                ' Only the first entry needs selecting and the remove buttons enabling. Later
                ' additions keep the current selection.
                If lbApplied.Items.Count = 1 Then
                    lbApplied.SelectedIndex = 0
                    btnRemove.Enabled = True
                    btnRemoveAll.Enabled = True
                End If

                ' Clear the text box after a successful find.
                codeTextBox.Text = ""
            End If
        End If

        ' Returns focus to the box, so the next code can be typed right away or a rejected one
        ' corrected.
        codeTextBox.SelectAll()
        codeTextBox.Focus()
    End Sub

    Private Sub CodeTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles codeTextBox.Leave
        ' Once the box loses focus, Enter goes back to confirming the dialog.
        Me.AcceptButton = btnOK
    End Sub

    Private Sub CodeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles codeTextBox.TextChanged
        ' Apply is usable only while there is a code to look up.
        If codeTextBox.Text.Length > 0 Then
            btnApply.Enabled = True
            Me.AcceptButton = btnApply
        Else
            Me.AcceptButton = btnOK
            btnApply.Enabled = False
        End If
    End Sub

    Private Sub findButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles findButton.Click
        Using find As FindCoupon = New FindCoupon()
            Dim result As DialogResult = find.ShowDialog(Me)

            ' A coupon picked in FindCoupon is added here without the active and date checks that
            ' HandleLoadCoupon makes.
            If result = DialogResult.OK AndAlso find.Coupon IsNot Nothing Then
                lbApplied.Items.Add(New CouponWrapper(find.Coupon))

                If lbApplied.Items.Count = 1 Then
                    lbApplied.SelectedIndex = 0
                    btnRemove.Enabled = True
                    btnRemoveAll.Enabled = True
                End If
            End If
        End Using

        codeTextBox.Focus()
    End Sub

    ''' <summary>
    ''' True locks every input and shows the progress bar and status text; False restores them.
    ''' HandleLoadCoupon calls this before clearing the code box, so btnOK is enabled whenever the
    ''' looked-up code was non-empty.
    ''' </summary>
    Sub SetUIStateImpl(ByVal startingSearch As Boolean)
        If _formClosing Then Return

        If startingSearch Then
            btnApply.Enabled = False
            findButton.Enabled = False
            btnOK.Enabled = False
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
            btnCancel.Enabled = False
            lbApplied.Enabled = False
            codeTextBox.Enabled = False

            progressBar.Enabled = True
            progressBar.Visible = True
            statusLabel.Text = "Searching for coupon... Press <esc> to cancel"
            statusLabel.Visible = True
        Else
            btnApply.Enabled = True

            ' Find availability is recomputed from the same settings Load uses, because starting a
            ' search had disabled it.
            If Me.IsManager Then
                findButton.Enabled = RMSConnectorSettings.Current.ManagerFindCoupons
            Else
                findButton.Enabled = RMSConnectorSettings.Current.CashierFindCoupons
            End If

            btnOK.Enabled = codeTextBox.Text.Length > 0
            btnRemove.Enabled = lbApplied.SelectedItem IsNot Nothing
            btnRemoveAll.Enabled = lbApplied.SelectedItem IsNot Nothing
            btnCancel.Enabled = True
            lbApplied.Enabled = True
            codeTextBox.Enabled = True

            statusLabel.Text = ""
            statusLabel.Visible = False

            progressBar.Enabled = False
            progressBar.Visible = False
        End If
    End Sub

    Private Sub ApplyCoupons_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Checked by SetUIStateImpl and HandleLoadCoupon.
        _formClosing = True
    End Sub

    Private Sub ApplyCoupons_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Other keys stay unhandled, so they still reach the focused control.
        e.Handled = False

        ' KeyPreview lets the form see Escape before the focused control. During a lookup it
        ' aborts the service call, and the next lookup makes a new client; otherwise it cancels the
        ' dialog.
        If e.KeyChar = Chr(Keys.Escape) Then
            If _runningAsync = True Then
                ' The client is aborted first and then dropped, so the aborted instance is not
                ' used again.
                Svc.Abort()
                _svc = Nothing
            Else
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
            End If
            e.Handled = True
        End If
    End Sub

End Class
End Namespace
