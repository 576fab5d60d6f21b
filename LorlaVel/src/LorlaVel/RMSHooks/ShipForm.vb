' Two asynchronous paths drive the dialog: the address list comes from the shared service client
' through GetShippingAddressesCompleted, and carrier prices come from shipRateWorker on a
' background thread. Selecting an address in cbShipLocations links the two, either by the cashier
' or by the reload's own choice. Every add, edit or make-primary saves through SaveLocation and
' then reloads the whole list, so the combo always mirrors the service. TransInfo must carry a
' loaded customer before the form opens, because loading, adding and the billing-address offer all
' read its Id.
Imports System.ComponentModel
Imports System.Text
Imports LorlaVel.Controls
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>
''' Shipping dialog. On load it requests the loaded customer's ship-to addresses from the service.
''' Picking an address starts a background fetch of the carrier services' prices for the order lines.
''' OK leaves the chosen price and address in TransInfo.
''' </summary>
Public Class ShipForm
    Public Property IsManager As Boolean
    ''' <summary>
    ''' Read for the loaded customer and the earlier address, and written only on OK;
    ''' TenderHookImpl.ProcessCompliance later refuses a shipped sale whose ShippingAddress is still
    ''' Nothing.
    ''' </summary>
    Public Property TransInfo As TransactionInfo
    Public Property Channel As Order.Channels
    ''' <summary>
    ''' Sent, as an array, with every price request the worker makes.
    ''' </summary>
    Public Property OrderLines As List(Of OrderLine)
    ''' <summary>The selected address; the one chosen before opens selected.</summary>
    Private _shippingAddress As ShippingAddress
    ''' <summary>
    ''' Set when a new address is picked while a price fetch is still running; the completion
    ''' handler consumes it and starts one more fetch, so only one worker run is ever in flight.
    ''' </summary>
    Private _refreshServices As Boolean = False
    ''' <summary>
    ''' The client for address loads and Esc aborts; the price worker creates its own client instead
    ''' of sharing this one across threads.
    ''' </summary>
    Private _service As OrderProcessingClient
    ''' <summary>
    ''' True from RequestLocations until GetLocationsCompleted; only then does Esc abort anything.
    ''' </summary>
    Private _gettingLocations As Boolean

    Private Sub ShipForm_Load(sender As System.Object, e As System.EventArgs) _
        Handles MyBase.Load
        ' The client and its handler must exist before RequestLocations, which calls it straight
        ' away.
        _service = HookUtils.GetOrderProcessingWebService()
        AddHandler _service.GetShippingAddressesCompleted, AddressOf GetLocationsCompleted
        _shippingAddress = TransInfo.ShippingAddress
        RequestLocations()
    End Sub

    Private Sub GetServices()

        ' A busy worker cannot be started again, so the request is deferred instead; the wait
        ' label and the old list stay as they are until the rerun.
        If shipRateWorker.IsBusy Then
            _refreshServices = True
            Return
        End If

        lblShipWait.Visible = True
        lblShipWait.Text = "Please Wait..."
        lbShipService.Items.Clear()

        ' The address travels as the worker argument, so DoWork never reads the field that the UI
        ' thread keeps changing.
        shipRateWorker.RunWorkerAsync(_shippingAddress)

    End Sub

    Private Sub cbShipLocations_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
        Handles cbShipLocations.SelectedIndexChanged

        ' Clearing the list for a reload leaves nothing selected; the selection made next counts.
        If cbShipLocations.SelectedItem Is Nothing Then Return
        ' OK stays off until the fetch for this address lists a service and
        ' lbShipService_SelectedIndexChanged turns it on again.
        btnOK.Enabled = False
        _shippingAddress = DirectCast(DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item, ShippingAddress)

        SetLocation()

        GetServices()

    End Sub
    Private Sub SetLocation()

        ' Example: Address1 "1 Main St", City "Town", State "ST", ZipCode "12345" produces "1 Main
        ' St", then "Town, ST 12345". With no city or state, the zip line starts with the single
        ' space.
        Dim sb As New StringBuilder

        ' With nothing selected, the address label is cleared and btnMakePrimary keeps its
        ' previous state.
        If _shippingAddress IsNot Nothing Then
            If Not String.IsNullOrEmpty(_shippingAddress.Address1) Then
                sb.AppendLine(_shippingAddress.Address1)
            End If
            If Not String.IsNullOrEmpty(_shippingAddress.Address2) Then
                sb.AppendLine(_shippingAddress.Address2)
            End If
            If Not String.IsNullOrEmpty(_shippingAddress.City) Then
                sb.Append(_shippingAddress.City)
            End If
            If Not String.IsNullOrEmpty(_shippingAddress.State) Then
                If Not String.IsNullOrEmpty(_shippingAddress.City) Then
                    sb.Append(", ")
                End If
                sb.Append(_shippingAddress.State)
            End If
            sb.Append(" ")
            sb.AppendLine(_shippingAddress.ZipCode)

            ' The primary address cannot be made primary again, so its button is disabled.
            If (_shippingAddress.IsPrimary) Then
                sb.AppendLine()
                sb.AppendLine("** Default Shipping Address **")
                Me.btnMakePrimary.Enabled = False
            Else
                Me.btnMakePrimary.Enabled = True
            End If
        End If

        Me.lblAddress.Text = sb.ToString

    End Sub

    Private Sub shipRateWorker_DoWork(ByVal sender As Object, _
                                           ByVal e As DoWorkEventArgs) _
                                           Handles shipRateWorker.DoWork

        ' The service call runs on the worker's own thread, for the address selected when it started.
        e.Result = HookUtils.GetOrderProcessingWebService().GetShippingPrices(DirectCast(e.Argument, ShippingAddress), OrderLines.ToArray())

        ' Check to see if BackgroundWorker was canceled.
        Dim worker As BackgroundWorker = _
               DirectCast(sender, BackgroundWorker)
        ' The service call itself is not interrupted; a cancel only makes the completion handler
        ' throw the finished result away.
        If worker.CancellationPending Then
            e.Cancel = True
        End If

    End Sub
    Private Sub shipRateWorker_RunWorkerCompleted( _
            ByVal sender As Object, _
            ByVal e As RunWorkerCompletedEventArgs) _
        Handles shipRateWorker.RunWorkerCompleted

        ' Checked before the refresh flag, so a run cancelled by OK or Cancel never restarts.
        If e.Cancelled Then
            Return
        End If
        ' By the time RunWorkerCompleted runs, IsBusy is already False, so a refresh that arrived
        ' during the run restarts here; its result, for the address selected now, is the one listed.
        If _refreshServices Then
            _refreshServices = False
            shipRateWorker.RunWorkerAsync(_shippingAddress)
            Return
        End If

        ' The list keeps whatever was cleared in GetServices, so no service is selected and OK
        ' stays off.
        If Not (e.Error Is Nothing) Then
            lblShipWait.Text = "No Services Available!"
            MessageBox.Show(e.Error.Message, "lorlaVel Shipping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        lbShipService.Items.Clear()
        Dim shipservices As ShippingPrice() = _
            DirectCast(e.Result, ShippingPrice())

        If shipservices IsNot Nothing Then
            lbShipService.Items.AddRange(shipservices)
        End If

        If lbShipService.Items.Count = 0 Then
            lblShipWait.Text = "No Services Available!"
            lbShipService.TabStop = False
        Else
            lbShipService.TabStop = True
            ' Selecting the first service raises lbShipService_SelectedIndexChanged, which enables
            ' OK.
            lbShipService.SelectedIndex = 0
            lblShipWait.Visible = False
        End If

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) _
        Handles btnOK.Click

        CompleteAndClose()

    End Sub
    Private Sub CompleteAndClose()

        ' A run still waiting on its service call ends as cancelled, so its completion returns
        ' without touching the list of a closed form.
        If shipRateWorker.IsBusy Then
            shipRateWorker.CancelAsync()
        End If

        ' OK is reachable only with a service selected, so the price matches the listed services
        ' for this address.
        TransInfo.ShippingPrice = DirectCast(lbShipService.SelectedItem, ShippingPrice)
        TransInfo.ShippingAddress = _shippingAddress

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        shipRateWorker.CancelAsync()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lbShipService_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lbShipService.SelectedIndexChanged

        btnOK.Enabled = lbShipService.SelectedIndex >= 0

    End Sub

    Private Sub lbShipService_DoubleClick(sender As Object, e As System.EventArgs) Handles lbShipService.DoubleClick
        ' The same rule as OK's: a service must be selected.
        If btnOK.Enabled Then CompleteAndClose()
    End Sub

    Private Sub btnEditLocation_Click(sender As System.Object, e As System.EventArgs) Handles btnEditLocation.Click

        ' Editing needs an address to start from; with none selected the button does nothing.
        If _shippingAddress Is Nothing Then Return
        Dim editDialog As New EditLocation
        editDialog.CustomerLocation = _shippingAddress

        If editDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SaveLocation(editDialog.CustomerLocation)
        End If

    End Sub

    Private Sub btnMakePrimary_Click(sender As System.Object, e As System.EventArgs) Handles btnMakePrimary.Click

        ' The service clears the flag on the customer's other addresses.
        _shippingAddress.IsPrimary = True
        ' The reload that SaveLocation starts brings the updated flags back from the service and
        ' refreshes the label.
        SaveLocation(_shippingAddress)

    End Sub

    Private Sub GetLocationsCompleted(sender As Object, e As GetShippingAddressesCompletedEventArgs)

        ' The progress UI is reset before any outcome, so error, cancel and success all leave the
        ' form usable.
        Me.progressBar.Visible = False
        Me.progressBar.Enabled = False
        Me.statusBar.Text = ""
        Me.statusBar.Visible = False
        ' Esc is no longer needed once the request has ended.
        Me.KeyPreview = False
        _gettingLocations = False

        If e.Error IsNot Nothing Then
            MessageBox.Show( _
                String.Format("Unable to load customer shipping locations.  {0}", e.Error.Message) _
                , "lorlaVel Shipping" _
                , MessageBoxButtons.OK _
                , MessageBoxIcon.Exclamation)
            Return
        End If
        If e.Cancelled Then
            MessageBox.Show( _
                "Loading customer shipping locations was cancelled." _
                , "lorlaVel Shipping" _
                , MessageBoxButtons.OK _
                , MessageBoxIcon.Information)
            Return
        End If

        If e.Result.Length = 0 Then
            ' No falls through and loads the empty list.
            Dim response As DialogResult = _
                MessageBox.Show(
                    "There are no shipping addresses for this customer.  Do you want to add the billing address as a shipping address?" _
                    , "lorlaVel Shipping" _
                    , MessageBoxButtons.YesNoCancel _
                    , MessageBoxIcon.Question)

            ' Cancel here closes the whole shipping dialog, not just the prompt.
            If response = Windows.Forms.DialogResult.Cancel Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
                Return
            ElseIf response = Windows.Forms.DialogResult.Yes Then
                ' The billing address becomes the one shipping address and is marked primary.
                Dim loadedCustomer As Customer = TransInfo.LoadedCustomer
                ' SaveLocation starts a new load, and this handler runs again with the saved
                ' address in the result.
                SaveLocation(New ShippingAddress With {.CustomerId = loadedCustomer.Id, .Address1 = loadedCustomer.Address1, .Address2 = loadedCustomer.Address2, .City = loadedCustomer.City,
                                                       .State = loadedCustomer.State, .ZipCode = loadedCustomer.ZipCode, .ZipPlus4 = loadedCustomer.ZipPlus4, .IsPrimary = True})
                ' The empty result must not be listed, because the reload will replace it.
                Return
            End If

        End If

        Dim primaryItem As ShippingListItem = Nothing
        Dim currentSelected As ShippingListItem = Nothing

        ' BeginUpdate only holds off redrawing; the selection set below still raises
        ' SelectedIndexChanged and starts a price fetch.
        cbShipLocations.BeginUpdate()
        cbShipLocations.Items.Clear()

        For Each loc As ShippingAddress In e.Result
            Dim item As New ShippingListItem With {.Item = loc}
            cbShipLocations.Items.Add(item)

            If loc.IsPrimary Then
                primaryItem = item
            End If

            ' An address chosen before the reload, such as one just added, is found again by Id.
            If _shippingAddress IsNot Nothing AndAlso _
               loc.Id = _shippingAddress.Id Then

                currentSelected = item
            End If

        Next


        ' Precedence is sole address, then the earlier choice, then the primary. Example: three
        ' addresses, the second matching the earlier Id and the third primary, selects the second.
        ' With several addresses and neither match, nothing is selected and no fetch starts until
        ' the cashier picks one.
        If cbShipLocations.Items.Count = 1 Then
            cbShipLocations.SelectedIndex = 0
        ElseIf currentSelected IsNot Nothing Then
            cbShipLocations.SelectedItem = currentSelected
        ElseIf primaryItem IsNot Nothing Then
            cbShipLocations.SelectedItem = primaryItem
        End If


        cbShipLocations.EndUpdate()

    End Sub

    Private Sub ShipForm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' ChrW(27) is Esc; Handled stops it from also reaching the form's other keystroke
        ' handling.
        If _gettingLocations AndAlso e.KeyChar = ChrW(27) Then
            e.Handled = True
            _service.Abort()
        End If
    End Sub

    Private Sub btnAddLocation_Click(sender As Object, e As System.EventArgs) Handles btnAddLocation.Click
        Dim editDialog As New EditLocation
        ' A new address carries only the customer's Id; the service assigns its own Id on save.
        editDialog.CustomerLocation = New ShippingAddress With {.CustomerId = TransInfo.LoadedCustomer.Id}
        If editDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SaveLocation(editDialog.CustomerLocation)
        End If


    End Sub
    ''' <summary>
    ''' Saves the address on the service, then lists the customer's addresses again as the service
    ''' holds them, with the saved one selected.
    ''' </summary>
    Private Sub SaveLocation(ByVal address As ShippingAddress)
        ' Filled by the service when the save fails, and shown to the cashier as the reasons.
        Dim problems() As ProblemReport = Nothing
        Dim saved As ShippingAddress = HookUtils.GetOrderProcessingWebService().SaveShippingAddress(address, False, False, problems)
        If saved Is Nothing Then
            ProblemMessage.Show(Me, problems, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, "lorlaVel POS Connector", "Unable to save the shipping address on the customer record.")
        Else
            _shippingAddress = saved
        End If
        ' The reload runs even after a failed save, so the list and selection come from the
        ' service either way.
        RequestLocations()
    End Sub
    Private Sub RequestLocations()
        Me.progressBar.Visible = True
        Me.progressBar.Enabled = True
        Me.statusBar.Text = "Retrieving shipping locations...Press <Esc> to cancel"
        Me.statusBar.Visible = True
        _gettingLocations = True
        ' The form goes along as the call's user state; the results arrive in
        ' GetLocationsCompleted, registered at load.
        _service.GetShippingAddressesAsync(TransInfo.LoadedCustomer.Id, Me)
        ' KeyPreview lets the form see Esc before the focused control does.
        Me.KeyPreview = True
    End Sub


End Class
End Namespace
