' Runs a shipping dialog as a chain of asynchronous steps, each started from the completion
' handler of the one before. First an optional customer export runs, then the location fetch, then
' a rate fetch on the background worker. Two flags, _gettingLocations and _syncingCustomer, mark
' outstanding service calls, and KeyPreview stays on while one runs. The selected location is held
' in _shippingLocation across list reloads. _refreshServices queues one more rate fetch when a
' request arrives while the worker is busy. Custom-code combo boxes are built at load time, and
' _customCodeControls maps their slot numbers to the controls read back on OK.
Imports GARLAVEX.RetailFramework.CentralWebService
Imports GARLAVEX.RetailFramework.BusinessTypes
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.Entities
Imports System.Collections
Imports System.Collections.Generic
Imports GARLAVEX.RetailFramework.DB
Imports GARLAVEX.RetailFramework.Services
Imports System.ComponentModel
Imports GARLAVEX.RetailFramework.Logging
Imports System.Text

Namespace LanbeLor
''' <summary>
''' Shipping dialog. On load it makes sure the customer has a GarlavexId, then loads that customer's
''' locations. Picking a location starts a background fetch of carrier services. OK writes the
''' chosen service to ShipOption and the order options to the current POS transaction.
''' </summary>
Public Class ShipForm
    ''' <summary>
    ''' Lets RefreshShipServices read a combo box's selection through Control.Invoke, so the control
    ''' is touched only on the UI thread while the rate fetch runs on the worker thread.
    ''' </summary>
    Delegate Function SelectedItemDelegate(ByVal cb As ComboBox) As Object
    Public Function SelectedItem(ByVal cb As ComboBox) As Object
        Return cb.SelectedItem
    End Function

    ''' <summary>
    ''' Used on load to decide whether an export is needed, as the export target, and as the source
    ''' of the GarlavexId used to fetch locations.
    ''' </summary>
    Public Property Customer As Customer
    ''' <summary>
    ''' Supplies CustomerId for the fresh customer load in RefreshShipServices; its Receiver.Address
    ''' is overwritten with the selected location before rates are requested.
    ''' </summary>
    Public Property Order As SalesOrder
    ''' <summary>
    ''' Set from the selected service list entry when the dialog completes with OK.
    ''' </summary>
    Public Property ShipOption As CShipOptions
    ''' <summary>
    ''' The code writes the backing field _shippingLocation directly; GetLocationsCompleted uses it
    ''' to reselect a location after the list is reloaded.
    ''' </summary>
    Public Property ShippingLocation As Location
    Public Property Shipment As Shipment
    Private _shipToList As New List(Of Location)
    ''' <summary>
    ''' Set when GetServices is called while the worker is busy; RunWorkerCompleted clears it and
    ''' starts one more run, so the latest location still gets rates.
    ''' </summary>
    Private _refreshServices As Boolean = False
    ''' <summary>
    ''' Keyed by CustomCode.Slot. It is Nothing until LoadGarlavexCustomCodes runs.
    ''' </summary>
    Private _customCodeControls As Dictionary(Of Int32, ComboBox)
    ''' <summary>
    ''' Created in ShipForm_Load, with its completion event wired to GetLocationsCompleted; KeyPress
    ''' cancels it on Esc.
    ''' </summary>
    Private _locService As LocationService
    Private _entitySync As EntitySyncService
    ''' <summary>
    ''' True from RequestLocations until GetLocationsCompleted; ShipForm_KeyPress only cancels the
    ''' location fetch while it is set.
    ''' </summary>
    Private _gettingLocations As Boolean
    ''' <summary>
    ''' Set by UploadCustomer and cleared at the start of ExportCustomerCompletedHandler.
    ''' </summary>
    Private _syncingCustomer As Boolean

    Private Sub ShipForm_Load(sender As System.Object, e As System.EventArgs) _
        Handles MyBase.Load
        ' Both completion handlers are attached before either async call is started below, so
        ' neither completion can arrive unhandled.
        _locService = New LocationService
        AddHandler _locService.OnGetLocationsCompleted, AddressOf GetLocationsCompleted
        _entitySync = New EntitySyncService
        AddHandler _entitySync.OnExportEntityCompleted, AddressOf ExportCustomerCompletedHandler


        ' A customer with no GarlavexId is uploaded first. ExportCustomerCompletedHandler then
        ' requests locations once the export succeeds.
        If BusinessType.IsNull(Customer.GarlavexId) Then
            ' Locations are not requested here; they follow from ExportCustomerCompletedHandler
            ' after a successful export, because the location fetch needs the GarlavexId.
            UploadCustomer()
        Else
            'If it is a new customer, GARLAVEX Director needs to be called to create a GarlavexId number before shipping
            RequestLocations()

        End If


        ' Must run before the custom-code restore below, because _customCodeControls is Nothing
        ' until this call and ContainsKey would fail.
        LoadGarlavexCustomCodes()

        ' Restores the gift flag, comment and custom codes already saved on the current POS
        ' transaction, so reopening the dialog shows earlier choices.
        Dim trans As POSTransaction = HookUtils.GetPOSTransactionInfo

        cbIsGift.Checked = trans.IsGift
        txtComment.Text = trans.Comment
        ' A saved code is applied only if its slot got a combo box; when no item matches,
        ' FindCustomCodeItem keeps the default chosen while the combos were built.
        If trans.CustomCode1 IsNot Nothing And _
           _customCodeControls.ContainsKey(1) Then
            FindCustomCodeItem(_customCodeControls(1), trans.CustomCode1)
        End If
        If trans.CustomCode2 IsNot Nothing And _
            _customCodeControls.ContainsKey(2) Then
            FindCustomCodeItem(_customCodeControls(2), trans.CustomCode2)
        End If
        If trans.CustomCode3 IsNot Nothing And _
            _customCodeControls.ContainsKey(3) Then
            FindCustomCodeItem(_customCodeControls(3), trans.CustomCode3)
        End If
        If trans.CustomCode4 IsNot Nothing And _
            _customCodeControls.ContainsKey(4) Then
            FindCustomCodeItem(_customCodeControls(4), trans.CustomCode4)
        End If

        ' The ship date starts at today, and earlier days cannot be picked.
        dtShipDate.Value = Date.Today
        dtShipDate.MinDate = Date.Today

    End Sub

    Private Sub lbShipService_MeasureItem(sender As Object, e As System.Windows.Forms.MeasureItemEventArgs) Handles lbShipService.MeasureItem

        ' Every service entry gets the same 50-pixel row height.
        e.ItemHeight = 50

    End Sub
    ''' <summary>
    ''' Starts the background rate fetch for the current location, or only marks a pending refresh
    ''' when a fetch is already running.
    ''' </summary>
    Private Sub GetServices()

        If shipRateWorker.IsBusy Then
            _refreshServices = True
            Return
        End If

        shipRateWorker.CancelAsync()

        lblShipWait.Visible = True
        lblShipWait.Text = "Please Wait..."
        ' Old rates are cleared at once, so a service from a previous location cannot stay
        ' selected while the new fetch runs.
        lbShipService.Items.Clear()

        shipRateWorker.RunWorkerAsync()

    End Sub

    Private Sub cbShipLocations_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) _
        Handles cbShipLocations.SelectedIndexChanged

        ' OK stays off until rates for the new location arrive and one is selected, which
        ' re-enables it through lbShipService_SelectedIndexChanged.
        btnOK.Enabled = False
        ' Assumes every combo item is a ShippingListItem wrapping a Location; the value is kept in
        ' the backing field so a later list reload can reselect it.
        _shippingLocation = DirectCast(DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item, Location)

        SetLocation()

        GetServices()


    End Sub
    ''' <summary>
    ''' Builds the multi-line address shown under the location picker and sets whether Make Primary
    ''' is available.
    ''' </summary>
    Private Sub SetLocation()

        Dim sb As New StringBuilder

        ' The empty branches cover no selection and an item with no location: the address label is
        ' set to empty text and the Make Primary button keeps its previous state.
        If cbShipLocations.SelectedItem Is Nothing Then
        ElseIf DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item Is Nothing Then
        ElseIf TypeOf (DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item) Is Location Then
            Dim GarlavexLoc As Location = _
                DirectCast(DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item, Location)
            If Not BusinessString.IsNullOrEmpty(GarlavexLoc.Name) Then
                sb.AppendLine(CStr(GarlavexLoc.Name))
            End If
            If Not BusinessString.IsNullOrEmpty(GarlavexLoc.CompanyName) Then
                sb.AppendLine(CStr(GarlavexLoc.CompanyName))
            End If
            If Not String.IsNullOrEmpty(GarlavexLoc.Address1) Then
                sb.AppendLine(GarlavexLoc.Address1)
            End If
            If Not String.IsNullOrEmpty(GarlavexLoc.Address2) Then
                sb.AppendLine(GarlavexLoc.Address2)
            End If
            ' City and state share one line with the zip. For example, City "Springfield", State
            ' "IL" and Zip "62701" give "Springfield, IL 62701"; with no city the line is "IL
            ' 62701".
            If Not String.IsNullOrEmpty(GarlavexLoc.City) Then
                sb.Append(GarlavexLoc.City)
            End If
            If Not String.IsNullOrEmpty(GarlavexLoc.State) Then
                If Not String.IsNullOrEmpty(GarlavexLoc.City) Then
                    sb.Append(", ")
                End If
                sb.Append(GarlavexLoc.State)
            End If
            ' The space and zip are always appended, so an empty zip still ends the city/state
            ' line.
            sb.Append(" ")
            sb.AppendLine(GarlavexLoc.Zip)

            If Not String.IsNullOrEmpty(GarlavexLoc.Phone) Then
                sb.AppendLine(GarlavexLoc.Phone)
            End If
            If Not String.IsNullOrEmpty(GarlavexLoc.EMail) Then
                sb.AppendLine(GarlavexLoc.EMail)
            End If
            ' A primary location cannot be made primary again, so the button is disabled for it.
            If (GarlavexLoc.IsPrimary) Then
                sb.AppendLine()
                sb.AppendLine("** Default Shipping Address **")
                Me.btnMakePrimary.Enabled = False
            Else
                Me.btnMakePrimary.Enabled = True
            End If
        End If

        Me.lblAddress.Text = sb.ToString

    End Sub

    ''' <summary>
    ''' Runs on the worker thread via shipRateWorker_DoWork and returns the service options for the
    ''' receiver address, or raises an error that reaches RunWorkerCompleted.
    ''' </summary>
    Private Function RefreshShipServices() As CShipOptions()

        Dim wsShip As New GARLAVEX.RetailFramework.Services.ShipService()

        ' This runs on the worker thread, so the label is hidden on the UI thread.
        Me.Invoke(New MethodInvoker(Sub() lblStatusMessage.Visible = False))

        Try
            ' A fresh copy is loaded from the local store by the order's CustomerId, separate from
            ' the Customer property used by the UI thread.
            Dim loadedCustomer As Customer = _
                EntityContext2.Load(Of Customer)(Order.CustomerId)
            If loadedCustomer Is Nothing Then
                Throw New VSFApplicationException("Error loading customer")
            End If

            ' A customer without a GarlavexId is exported synchronously and saved before rates are
            ' requested, so the new id is stored locally.
            If BusinessType.IsNull(loadedCustomer.GarlavexId) Then
                ' Sync changes to customer before sending 
                ' to central for shipping
                Dim entitySync As New EntitySyncService
                entitySync.Export(loadedCustomer)

                EntityContext(Of Customer).Save(loadedCustomer)
            End If

            Dim del As SelectedItemDelegate = AddressOf SelectedItem
            ' The combo box read is marshalled to the UI thread through the delegate; the selected
            ' location becomes the order's receiver address for the rate request.
            Me.Order.Receiver.Address = DirectCast(Me.Invoke(del, New Object() {Me.cbShipLocations}), ShippingListItem).Item


            ' The whole order, including the receiver set above, is sent to the shipping service.
            Dim shipOptionResult As CShipOptionsOut _
                = wsShip.GetShippingOptions(Order)

            If shipOptionResult Is Nothing Then
                Throw New VSFApplicationException("Get Shipping Options returned null")
            End If

            Return shipOptionResult.ShipOptions
        Catch tae As Threading.ThreadAbortException
            MessageBox.Show(tae.GetType().Name + ":" + tae.Message)
        Catch ex As Exception
            Logger.LogException(LogCategory.Exception, ex, "RefreshShipServices")
            ' Rethrown, so that RunWorkerCompleted shows the error instead of an empty list.
            Throw
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' The web call runs to completion before cancellation is checked, so CancelAsync does not stop
    ''' the call; it only marks the result as cancelled so it is not shown.
    ''' </summary>
    Private Sub shipRateWorker_DoWork(ByVal sender As Object, _
                                           ByVal e As DoWorkEventArgs) _
                                           Handles shipRateWorker.DoWork

        ' Do all web calls and COM activity 
        ' in the DoWork event handler for the background worker. 
        ' The background worker puts the call in it's own thread.
        e.Result = RefreshShipServices()

        ' Check to see if BackgroundWorker was canceled.
        Dim worker As BackgroundWorker = _
               DirectCast(sender, BackgroundWorker)
        If worker.CancellationPending Then
            e.Cancel = True
        End If

    End Sub
    ''' <summary>
    ''' Runs on the UI thread after each worker run and fills the service list from the returned
    ''' options.
    ''' </summary>
    Private Sub shipRateWorker_RunWorkerCompleted( _
            ByVal sender As Object, _
            ByVal e As RunWorkerCompletedEventArgs) _
        Handles shipRateWorker.RunWorkerCompleted

        ' The queued run starts before this result is processed; this result is shown now and is
        ' replaced when the queued run completes.
        If _refreshServices Then
            _refreshServices = False
            shipRateWorker.RunWorkerAsync()
        End If

        ' A cancelled or failed run leaves the list cleared by GetServices and the wait label
        ' visible.
        If e.Cancelled Then
            Return
        ElseIf Not (e.Error Is Nothing) Then
            MsgBox(e.Error.Message)
            Return
        End If
        SyncLock (lbShipService.Items)
            lbShipService.Items.Clear()
            Dim shipservices As CShipOptions() = _
                DirectCast(e.Result, CShipOptions())

            If shipservices IsNot Nothing Then

                For Each shipService As CShipOptions In shipservices
                    ' Each returned option is matched to a local ShippingService by its ServiceID
                    ' as a GarlavexId; options with no local match are dropped and the status
                    ' message is shown, which RefreshShipServices hid at the start of the run.
                    Dim businessServiceId As BusinessId = New BusinessId(shipService.ServiceID)
                    Dim svcEntity As ShippingService = DB.EntityContext(Of ShippingService).LoadByGarlavexId(businessServiceId)

                    If svcEntity IsNot Nothing Then 'make sure we have it on our end before allowing it.
                        lbShipService.Items.Add(shipService)
                    Else
                        lblStatusMessage.Visible = True
                    End If

                Next
            End If
        End SyncLock

        ' Selecting the first entry fires lbShipService_SelectedIndexChanged, which enables OK;
        ' with no entries OK stays disabled.
        If lbShipService.Items.Count = 0 Then
            lblShipWait.Text = "No Services Available!"
            lbShipService.TabStop = False
        Else
            lbShipService.TabStop = True
            lbShipService.SelectedIndex = 0
            lblShipWait.Visible = False
        End If

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) _
        Handles btnOK.Click

        CompleteAndClose()

    End Sub
    ''' <summary>
    ''' Shared by OK and double-click: it stops any running rate fetch, takes the selected service,
    ''' and writes the options to the POS transaction before closing with OK.
    ''' </summary>
    Private Sub CompleteAndClose()

        If shipRateWorker.IsBusy Then
            shipRateWorker.CancelAsync()
        End If

        Me.ShipOption = DirectCast(lbShipService.SelectedItem, CShipOptions)

        Dim trans As POSTransaction = HookUtils.GetPOSTransactionInfo
        trans.IsGift = cbIsGift.Checked

        trans.Comment = New BusinessString(txtComment.Text)

        ' Only the date part is stored, so the time of day the dialog was used is dropped.
        trans.ShipDate = New BusinessDateTime(dtShipDate.Value.Date)

        ' Each of slots 1 to 4 takes the Value of its combo's selected CustomCodeItem. A slot with
        ' no combo is cleared to Nothing. An optional code left at "<None>" stores an empty
        ' BusinessString rather than Nothing.
        If _customCodeControls.ContainsKey(1) Then
            trans.CustomCode1 = New BusinessString( _
                CStr(DirectCast(_customCodeControls(1).SelectedItem, CustomCodeItem).Value))
        Else
            trans.CustomCode1 = Nothing
        End If
        If _customCodeControls.ContainsKey(2) Then
            trans.CustomCode2 = New BusinessString( _
                CStr(DirectCast(_customCodeControls(2).SelectedItem, CustomCodeItem).Value))
        Else
            trans.CustomCode2 = Nothing
        End If
        If _customCodeControls.ContainsKey(3) Then
            trans.CustomCode3 = New BusinessString( _
                CStr(DirectCast(_customCodeControls(3).SelectedItem, CustomCodeItem).Value))
        Else
            trans.CustomCode3 = Nothing
        End If
        If _customCodeControls.ContainsKey(4) Then
            trans.CustomCode4 = New BusinessString( _
                CStr(DirectCast(_customCodeControls(4).SelectedItem, CustomCodeItem).Value))
        Else
            trans.CustomCode4 = Nothing
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' Stops any running rate fetch so its result is not applied after the dialog closes.
        shipRateWorker.CancelAsync()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lbShipService_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lbShipService.SelectedIndexChanged

        ' OK is enabled exactly while a service entry is selected.
        btnOK.Enabled = lbShipService.SelectedIndex >= 0

    End Sub

    Private Sub btnGetRates_Click(sender As System.Object, e As System.EventArgs)

        ' Re-runs the rate fetch for the current location.
        GetServices()

    End Sub

    ''' <summary>
    ''' Edits the selected location, exports it, and makes it the only primary entry among the
    ''' listed locations.
    ''' </summary>
    Private Sub btnEditLocation_Click(sender As System.Object, e As System.EventArgs) Handles btnEditLocation.Click

        Dim editDialog As GARLAVEX.Controls.EditLocation = New GARLAVEX.Controls.EditLocation
        Dim selindex As Object
        selindex = Me.cbShipLocations.SelectedIndex

        ' The dialog edits the location object held by the selected list item.
        editDialog.CustomerLocation = DirectCast(DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item, Location)

        If editDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim loc As Location = editDialog.CustomerLocation
            Dim sync As New EntitySyncService
            sync.Export(loc)


            _shippingLocation = loc

            ' The edited location replaces the one wrapped by the selected list entry.
            DirectCast(cbShipLocations.SelectedItem, ShippingListItem).Item = loc

            ' Other entries flagged primary are cleared in memory only; removing and reinserting
            ' each one at the same index makes the combo redraw its text.
            For n As Int32 = 0 To cbShipLocations.Items.Count - 1
                Dim item As ShippingListItem = cbShipLocations.Items(n)
                If item.Item IsNot Nothing AndAlso _
                   DirectCast(item.Item, Location).IsPrimary AndAlso _
                   selindex <> n Then
                    cbShipLocations.Items.RemoveAt(n)
                    DirectCast(item.Item, Location).IsPrimary = False
                    cbShipLocations.Items.Insert(n, item)

                End If

            Next

            ' The address text and rates are refreshed because the edited address may change the
            ' shipping options.
            SetLocation()
            GetServices()
        End If

    End Sub

    Private Sub lbShipService_DoubleClick(sender As Object, e As System.EventArgs) Handles lbShipService.DoubleClick
        ' The same rule as OK's: a service must be selected.
        If btnOK.Enabled Then CompleteAndClose()
    End Sub

    ''' <summary>
    ''' Marks the selected location as primary, exports it, and clears the primary flag on the other
    ''' listed entries in memory.
    ''' </summary>
    Private Sub btnMakePrimary_Click(sender As System.Object, e As System.EventArgs) Handles btnMakePrimary.Click

        Dim selectedIdx As Int32 = Me.cbShipLocations.SelectedIndex
        Dim listItem As ShippingListItem = DirectCast(Me.cbShipLocations.SelectedItem, ShippingListItem)
        Dim GarlavexLoc As Location = _
            DirectCast(listItem.Item, Location)

        GarlavexLoc.IsPrimary = True
        Dim sync As New EntitySyncService
        sync.Export(GarlavexLoc)

        ' Same remove-and-reinsert loop as in the edit handler, so the changed entries redraw
        ' while their positions stay the same.
        For n As Int32 = 0 To cbShipLocations.Items.Count - 1
            Dim item As ShippingListItem = cbShipLocations.Items(n)
            If item.Item IsNot Nothing AndAlso _
               DirectCast(item.Item, Location).IsPrimary AndAlso _
               selectedIdx <> n Then
                cbShipLocations.Items.RemoveAt(n)
                DirectCast(item.Item, Location).IsPrimary = False
                cbShipLocations.Items.Insert(n, item)

            End If

        Next

        ' The selected location is now primary, so SetLocation adds the default note and disables
        ' this button.
        SetLocation()
    End Sub
    ''' <summary>
    ''' Adds one label and combo box per slot-type custom code to the options group, grows the form
    ''' to fit, and records each combo by slot in _customCodeControls.
    ''' </summary>
    Private Sub LoadGarlavexCustomCodes()

        Dim customCodes As ArrayList = BusinessRegistry.Factory.CreateEntity(Of CustomCode)().EntityMapper.Search("Type", CustomCodeType.Slot, "Slot")

        Me.SuspendLayout()
        ' Each code adds 28 pixels. For example, 3 codes make the form and the group box 84 pixels
        ' taller.
        Me.Size = New Size(Me.Size.Width, Me.Size.Height + _
            (28 * customCodes.Count))
        ' The status label is kept 74 pixels above the new bottom of the form.
        Me.lblStatusMessage.Location = New Point(Me.lblStatusMessage.Left, Me.Size.Height - 74)


        'the groupbox and everything under it need to slide down the height of the combo box

        Me.gbOptions.SuspendLayout()
        gbOptions.Size = New Size(gbOptions.Size.Width, (gbOptions.Size.Height + (28 * customCodes.Count)))
        _customCodeControls = New Dictionary(Of Int32, ComboBox)(customCodes.Count)

        ' Rows start 20 pixels down the group box and step 28 pixels. With 3 codes the rows sit at
        ' 20, 48 and 76, and nextCustomCodeY ends at 104.
        Dim nextCustomCodeY As Int32 = 20
        Dim nextCustomCodeX As Int32 = 4
        Dim txtWidth As Int32 = gbOptions.Size.Width - 4
        Dim ctlIdx As Int32 = 0

        For Each CustomCode As CustomCode In customCodes

            'Labels seem to like to resize themselves and not respect an initial location.

            'Set text or it won't take text into account for width
            Dim cLbl As New Label
            cLbl.Text = CustomCode.Label
            cLbl.Location = New Point(nextCustomCodeX, nextCustomCodeY)
            cLbl.Margin = New Padding(4, 0, 4, 0)

            cLbl.Name = String.Format("CustomCodeLabel{0}", CustomCode.Slot)
            cLbl.Font = New Font("Tahoma", 9)
            ' The label is sized to its text and capped at 130 pixels, which is where the combo
            ' box starts, so a long label cannot overlap it.
            cLbl.Size = TextRenderer.MeasureText(CustomCode.Label, cLbl.Font)

            If cLbl.Size.Width > 130 Then
                cLbl.Size = New Size(130, cLbl.Size.Height)
            End If
            ' Label and combo tab indexes alternate per row: row 0 uses 0 and 1, row 1 uses 2 and
            ' 3.
            cLbl.TabIndex = (ctlIdx * 2)

            'Comboboxes seem to behave appropriately

            Dim cCombo As New ComboBox
            cCombo.Location = New Point(nextCustomCodeX + 130, nextCustomCodeY - 3)
            cCombo.Size = New Size(240, 20)
            cCombo.TabIndex = (ctlIdx * 2) + 1
            cCombo.Name = String.Format("CustomCodeCombo{0}", CustomCode.Slot)
            ' DropDownList restricts the choice to the listed CustomCodeItem entries that
            ' CompleteAndClose reads back.
            cCombo.DropDownStyle = ComboBoxStyle.DropDownList

            Dim codeItems As ArrayList = BusinessRegistry.Factory.CreateEntity(Of CustomCodeItem)().EntityMapper.Search("CodeId", CInt(CustomCode.Id))
            Dim defaultItem As CustomCodeItem = Nothing
            Dim entity As CustomCodeItem
            ' Only optional codes get a leading "<None>" entry with an empty value; required codes
            ' must take one of their items.
            If CustomCode.Required = False Then
                Dim noneItem As CustomCodeItem = BusinessRegistry.Factory.CreateEntity(Of CustomCodeItem)()
                noneItem.Name = New BusinessString("<None>")
                noneItem.Value = New BusinessString()
                cCombo.Items.Add(noneItem)
            End If
            For Each entity In codeItems
                ' When several items are marked default, the last one in search order wins.
                If entity.Default Then
                    defaultItem = entity
                End If
                cCombo.Items.Add(entity)
            Next

            ' Without a default the first entry is chosen, which is "<None>" for an optional code.
            If defaultItem IsNot Nothing Then
                cCombo.SelectedItem = defaultItem
            ElseIf cCombo.Items.Count > 0 Then
                cCombo.SelectedIndex = 0
            End If

            gbOptions.Controls.Add(cLbl)
            gbOptions.Controls.Add(cCombo)

            ' Keyed by slot; a second code with the same slot would make Dictionary.Add throw.
            _customCodeControls.Add(CustomCode.Slot, cCombo)
            nextCustomCodeY += 28
            ctlIdx += 1
        Next

        ' The fixed fields move below the last code row. With 3 codes (y 104) the date label is at
        ' 107, the picker at 104, the comment label at 135, the comment box at 132 and the gift
        ' box at 160.
        Me.lblShipDate.Location = New Point(Me.lblShipDate.Left, _
                                             nextCustomCodeY + 3)
        Me.dtShipDate.Location = New Point(dtShipDate.Left, nextCustomCodeY)

        Me.lblComment.Location = New Point(Me.lblComment.Left, _
                                              (nextCustomCodeY + 31))

        Me.txtComment.Location = New Point(Me.txtComment.Left, _
                                             nextCustomCodeY + 28)

        Me.cbIsGift.Location = New Point(Me.cbIsGift.Left, _
                                             nextCustomCodeY + 56)

        gbOptions.ResumeLayout()
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Selects the first entry whose Value equals the given value; with no match the combo keeps
    ''' its current selection.
    ''' </summary>
    Private Sub FindCustomCodeItem(ByVal combo As ComboBox, ByVal value As BusinessString)

        For n As Int32 = 0 To combo.Items.Count - 1
            If DirectCast(combo.Items(n), CustomCodeItem).Value = value Then
                combo.SelectedIndex = n
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' Completion of the async location fetch: it ends the progress display and Esc handling, then
    ''' fills the location picker.
    ''' </summary>
    Private Sub GetLocationsCompleted(sender As Object, e As GetLocationCompleteEventArgs)

        Me.progressBar.Visible = False
        Me.progressBar.Enabled = False
        Me.statusBar.Text = ""
        Me.statusBar.Visible = False
        Me.KeyPreview = False
        _gettingLocations = False

        ' An error is reported before cancellation is checked, and either one leaves the picker
        ' unfilled.
        If e.Error IsNot Nothing Then
            MessageBox.Show( _
                String.Format("Unable to load customer shipping locations.  {0}", e.Error.Message) _
                , "GARLAVEXRetail Shipping" _
                , MessageBoxButtons.OK _
                , MessageBoxIcon.Exclamation)
            Return
        End If
        If e.Cancelled Then
            MessageBox.Show( _
                "Loading customer shipping locations was cancelled." _
                , "GARLAVEXRetail Shipping" _
                , MessageBoxButtons.OK _
                , MessageBoxIcon.Information)
            Return
        End If

        If e.Locations.Count = 0 Then
            ' The answer is Yes, No or Cancel. No falls through and loads the empty list.
            Dim response As MsgBoxResult = _
                MsgBox(
                    "There are no shipping addresses for this customer.  Do you want to add the billing address as a shipping address?" _
                    , CType(MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, MsgBoxStyle) _
                    , "GARLAVEXRetail Shipping")

            ' Cancel closes the whole shipping dialog, not just the prompt.
            If response = MsgBoxResult.Cancel Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
                Return
            ElseIf response = MsgBoxResult.Yes Then
                Dim es As New EntitySyncService
                ' The customer must have a GarlavexId before a location can be exported for it.
                ' Saving keeps the new id locally.
                If BusinessType.IsNull(Customer.GarlavexId) Then
                    es.Export(Me.Customer)

                    Customer.EntityMapper.Save(Customer)
                End If

                ' A primary location is built from the customer's billing details and exported,
                ' then becomes the only entry in the picker.
                Dim billingLocation As New Location(Customer.Id, Customer.Address)

                billingLocation.Name = Customer.Name
                billingLocation.Phone = Customer.Phone
                billingLocation.Fax = Customer.Fax
                billingLocation.EMail = Customer.EMail
                billingLocation.IsPrimary = True

                es.Export(billingLocation)

                Dim item As New ShippingListItem(billingLocation)
                cbShipLocations.Items.Add(item)
                ' Selecting it fires cbShipLocations_SelectedIndexChanged, which shows the address
                ' and starts the rate fetch.
                cbShipLocations.SelectedIndex = 0

                SetLocation()

                Return
            End If

        End If

        Dim primaryItem As ShippingListItem = Nothing
        Dim currentSelected As ShippingListItem = Nothing

        ' BeginUpdate and EndUpdate wrap the rebuild, so the combo is not redrawn for each added
        ' entry.
        cbShipLocations.BeginUpdate()
        cbShipLocations.Items.Clear()

        For Each loc As Location In e.Locations
            Dim item As New ShippingListItem(loc)
            cbShipLocations.Items.Add(item)

            ' The last primary location in the returned list is the one kept as the fallback
            ' selection.
            If loc.IsPrimary Then
                primaryItem = item
            End If

            ' A location chosen before the reload, such as one just added, is found again by
            ' GarlavexId.
            If _shippingLocation IsNot Nothing AndAlso _
               loc.GarlavexId = _shippingLocation.GarlavexId Then

                currentSelected = item
            End If

        Next


        ' The selection is chosen in order: the only entry, then the location chosen before the
        ' reload, then the primary. If none applies, nothing is selected and no rates are fetched
        ' until the user picks a location.
        If cbShipLocations.Items.Count = 1 Then
            cbShipLocations.SelectedIndex = 0
        ElseIf currentSelected IsNot Nothing Then
            cbShipLocations.SelectedItem = currentSelected
        ElseIf primaryItem IsNot Nothing Then
            cbShipLocations.SelectedItem = primaryItem
        End If


        cbShipLocations.EndUpdate()

    End Sub

    ''' <summary>
    ''' Completion of the async customer export. A cancel or error offers a retry through
    ''' UploadCustomer; answering No leaves the dialog open with no locations.
    ''' </summary>
    Private Sub ExportCustomerCompletedHandler(ByVal sender As Object, ByVal e As ExportEntityCompleteArgs)

        Me.progressBar.Visible = False
        Me.progressBar.Enabled = False
        Me.statusBar.Text = ""
        Me.statusBar.Visible = False
        Me.KeyPreview = False
        _syncingCustomer = False

        If e.Cancelled Then
            Dim result As DialogResult = _
                MessageBox.Show( _
                "The customer synchronization was cancelled." & vbCrLf & vbCrLf & "Until this customer has been synchronized with GARLAVEXRetail Director, shipping will not be available.  Do you want to synchronize this customer now?" _
                , "GARLAVEXRetail Shipping" _
                , MessageBoxButtons.YesNo _
                , MessageBoxIcon.Question _
                )
            If result = Windows.Forms.DialogResult.Yes Then
                UploadCustomer()
                Return
            End If
        ElseIf e.Error IsNot Nothing Then
            Dim result As DialogResult = _
                MessageBox.Show( _
                  String.Format(
                    "The customer synchronization failed.  Error: {0}" & vbCrLf & vbCrLf & "Until this customer has been synchronized with GARLAVEXRetail Director, shipping will not be available.  Do you want to synchronize this customer now?" _
                    , e.Error.Message) _
                  , "GARLAVEXRetail Shipping" _
                  , MessageBoxButtons.YesNo _
                  , MessageBoxIcon.Question _
                 )
            If result = Windows.Forms.DialogResult.Yes Then
                UploadCustomer()
                Return
            End If
        Else

            ' Saves the GarlavexId obtained from the export before locations are requested with
            ' it.
            Customer.EntityMapper.Save(Customer)

            RequestLocations()

        End If

    End Sub

    ''' <summary>
    ''' KeyPreview lets the form see Esc before the focused control; Esc cancels the location fetch
    ''' only while one is in progress.
    ''' </summary>
    Private Sub ShipForm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If _gettingLocations AndAlso e.KeyChar = ChrW(27) Then
            e.Handled = True
            _locService.CancelAsync(Me)
        End If
    End Sub

    ''' <summary>
    ''' Adds a new location for the customer, exports it, and reloads the list so the new entry is
    ''' selected.
    ''' </summary>
    Private Sub btnAddLocation_Click(sender As Object, e As System.EventArgs) Handles btnAddLocation.Click
        Dim editDialog As GARLAVEX.Controls.EditLocation = New GARLAVEX.Controls.EditLocation
        editDialog.CustomerLocation = BusinessRegistry.Factory.CreateEntity(Of Location)()
        ' The new location is tied to the customer through the customer's local Id.
        editDialog.CustomerLocation.PartyId = Customer.Id
        If editDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim sync As New EntitySyncService
            sync.Export(editDialog.CustomerLocation)

            ' Remembered so that GetLocationsCompleted reselects the new entry by GarlavexId after
            ' the reload.
            _shippingLocation = editDialog.CustomerLocation

            RequestLocations()
        End If


    End Sub
    ''' <summary>
    ''' Starts the async customer export with the form as user state; its result arrives in
    ''' ExportCustomerCompletedHandler.
    ''' </summary>
    Private Sub UploadCustomer()
        Me.progressBar.Visible = True
        Me.progressBar.Enabled = True
        Me.statusBar.Text = "Syncing customer...Press <Esc> to cancel"
        Me.statusBar.Visible = True
        _syncingCustomer = True
        _entitySync.ExportAsync(_customer, Me)
        Me.KeyPreview = True
    End Sub
    ''' <summary>
    ''' Starts the async location fetch by the customer's GarlavexId, so it is called only after the
    ''' customer has one. Its result arrives in GetLocationsCompleted.
    ''' </summary>
    Private Sub RequestLocations()
        Me.progressBar.Visible = True
        Me.progressBar.Enabled = True
        Me.statusBar.Text = "Retrieving shipping locations...Press <Esc> to cancel"
        Me.statusBar.Visible = True
        _gettingLocations = True
        _locService.GetLocationsAsync(_customer.GarlavexId, Me)
        Me.KeyPreview = True
    End Sub


End Class
End Namespace
