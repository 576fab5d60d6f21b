' Runs the shipping action for a point-of-sale transaction. It checks the preconditions, opens
' ShipForm with order lines built from the transaction entries and, on OK, rewrites the
' transaction so that shipping is one charge line and the other lines are untaxed. Process wraps
' ProcessShippingHook and always hands focus back to the host afterwards. ProcessShippingHook
' calls itself again once a customer has been loaded. The shared shippingItemsValidated flag
' records that both lookup-code products exist. SetShipping reads the chosen charge from the same
' transaction info object that is passed to the dialog.
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Mapper
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.Core.Configuration
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.RMSWrappers
Imports LorlaVel.POSConnector.RMS.Configuration
Namespace LorlaVel.RMSHooks
Public Class ShippingHookImpl
    Inherits BaseHookImpl
    ''' <summary>
    ''' Shared across instances, so once both products are found, later calls in this process skip
    ''' the lookups; while any lookup fails the flag stays False and the check repeats next time.
    ''' </summary>
    Private Shared shippingItemsValidated As Boolean = False
    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub
    Public Function Process() As Boolean
        Dim processResult As Boolean = ProcessShippingHook()
        RMSHelpers.SetFocusToRMS()
        Return processResult
    End Function
    Private Function ProcessShippingHook() As Boolean
        ' An invalid database version ends the hook at once with True and no message.
        If RMSHelpers.CheckForInvalidDbVersion Then
            Return True
        End If
        Dim product As RMSProduct
        Dim productMapper As DBEntityMapper
        If Not shippingItemsValidated Then
            productMapper = DBEntityMapper.GetMapper(Of RMSProduct)()
            product = DirectCast(productMapper.LoadByBusinessKey(RMSConnectorSettings.Current.ShipServiceLookupCode), RMSProduct)
            If product Is Nothing Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, String.Format(
                        "Product {0} must be created in RMS to track shipping charges before shipping can be processed.",
                        RMSConnectorSettings.Current.ShipServiceLookupCode), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' The flag is set only after both the shipping-charge product and the tax product have
            ' been found.
            product = DirectCast(productMapper.LoadByBusinessKey(RMSConnectorSettings.Current.TaxLookupCode), RMSProduct)
            If product Is Nothing Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, String.Format(
                        "Product {0} must be created in RMS to track shipping taxes before shipping can be processed.",
                        RMSConnectorSettings.Current.TaxLookupCode), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                shippingItemsValidated = True
            End If
        End If
        ' The transaction has a customer (nonzero Id) but none has been loaded yet, so it is
        ' resolved by account number. A unique match is stored and the method recurses, and this
        ' branch is then skipped. Otherwise the find-customer dialog opens: Cancel returns True,
        ' OK recurses, and any other result continues to the checks below.
        If GetTransInfo().LoadedCustomer Is Nothing AndAlso Session.Transaction.Customer.Id <> 0 Then
            Dim resolution As CustomerResolution = ResolveCustomer(Session.Transaction.Customer.AccountNumber)
            If resolution.Status = CustomerResolution.ResolutionStatus.JustifiedException Then
                ' Silently fail if a serial number is provided, but the Bloc function is disabled (excluded by POS)
                Return True
            ElseIf resolution.Status = CustomerResolution.ResolutionStatus.Unique Then
                GetTransInfo().LoadedCustomer = resolution.Customer
                GetTransInfo().RMSCustomerId = Session.Transaction.Customer.Id
                Return ProcessShippingHook()
            Else
                Dim result = ShowFindCustomer(False, True)
                If result = DialogResult.Cancel Then
                    Return True
                ElseIf result = DialogResult.OK Then
                    Return ProcessShippingHook()
                End If
            End If
        ElseIf GetTransInfo().LoadedCustomer Is Nothing Then
            MessageBox.Show(
                    "You must first select a customer using the lorlaVel Find Customer or View Customer button before selecting shipping.",
                    FullConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        If Session.Transaction.Entries.Count() = 0 Then
            MessageBox.Show(
                    "You must have at least one product on the order before before selecting shipping.",
                    FullConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The privilege is checked before the dialog opens, so a cashier without it is stopped
        ' before entering shipping details.
        If Not Session.Cashier.HasPrivilege(11) Then
            RMSHelpers.DisplayMessageBox( _
                ShortConnectorTitle, _
                "You must have the privilege to set taxing information when shipping an order.", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error _
            )
            Return False
        End If
        ' The dialog is disposed after its result is read, and the transaction is changed only
        ' when the result is OK.
        Using shipDialog As New ShipForm()
            shipDialog.IsManager = RMSHelpers.CashierIsManager(New POSSession(Session))
            shipDialog.TransInfo = GetTransInfo()
            shipDialog.Channel = GetChannel()
            shipDialog.OrderLines = New List(Of OrderLine)()
            For Each entry In Session.Transaction.Entries()
                Dim quantity As Decimal = Nothing
                ' Work orders use the quantity on order, other transactions the quantity
                ' purchased; this value is used only to derive the unit cost.
                If IsWorkOrder Then
                    quantity = entry.QuantityOnOrder
                Else
                    quantity = entry.QuantityPurchased
                End If
                Dim oOrderLine As New OrderLine()
                ' Unit cost is CostOfGoods divided by the quantity, with 1 used for a zero
                ' quantity, rounded to 2 places away from zero; 10.01 over 2 gives 5.005, which
                ' becomes 5.01.
                oOrderLine.Cost = CDec(Math.Round(entry.CostOfGoods / IIf(quantity <> 0, quantity, 1), 2, MidpointRounding.AwayFromZero))
                oOrderLine.LookupCode = entry.Item.ItemLookupCode.Trim()
                oOrderLine.ProductName = entry.Description
                oOrderLine.PackageNumber = 1
                oOrderLine.Price = entry.FullPrice
                oOrderLine.Quantity = entry.Quantity
                ' The discount is the full price minus the charged price; 20.00 and 17.50 give
                ' 2.50.
                oOrderLine.ProductDiscount = entry.FullPrice - entry.Price
                oOrderLine.Weight = entry.Item.Weight
                shipDialog.OrderLines.Add(oOrderLine)
            Next
            Dim result = RMSHelpers.DisplayDialog(shipDialog)
            If result = DialogResult.OK Then
                ' The lines are rewritten first, then the ship-to address is set from the stored
                ' customer id and address, and then the dialog's channel is saved to the
                ' transaction info.
                SetShipping()
                SetShipTo(GetTransInfo().RMSCustomerId, GetTransInfo().ShippingAddress)
                shipDialog.TransInfo.SetChannel(shipDialog.Channel)
            End If
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Removes any existing ship-service lines, switches off tax on every other line with a nonzero
    ''' purchased quantity, then adds one ship-service line priced at the chosen charge.
    ''' </summary>
    Private Sub SetShipping()
        Dim returnedStatus As Integer
        ' Walks a copy of the lines, since a ship service line is removed on the way.
        For Each oRow In Enumerable.Cast(Of Object)(Session.Transaction.Entries()).ToList()
            ' Lines with no purchased quantity are left untouched: they are neither removed nor
            ' untaxed.
            If oRow.QuantityPurchased = 0 Then
                Continue For
            End If
            ' The lookup code is trimmed and compared without regard to case, so padding or
            ' capitalisation does not hide an existing ship-service line.
            If String.Compare(oRow.Item.ItemLookupCode.Trim(), RMSConnectorSettings.Current.ShipServiceLookupCode, StringComparison.OrdinalIgnoreCase) = 0 Then
                RemoveEntry(oRow)
            Else
                If oRow.Taxable Then
                    returnedStatus = oRow.SetTaxable(False)
                    ' Any nonzero status counts as a failure; status 500 gets the
                    ' cashier-privilege message and other values are shown as they are. The loop
                    ' then carries on with the next line.
                    If returnedStatus Then
                        If returnedStatus = 500 Then
                            RMSHelpers.DisplayMessageBox( _
                            ShortConnectorTitle, _
                            "Cashier privilege to change tax is required to use lorlaVel Shipping.", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error _
                        )
                        Else
                            RMSHelpers.DisplayMessageBox( _
                            ShortConnectorTitle, _
                            String.Format("Unable to change tax setting.  Status: {0}", returnedStatus), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error _
                        )
                        End If

                    End If
                End If
            End If
        Next
        ' One unit of the ship-service product is priced at the selected charge; Nothing means the
        ' product can no longer be found, so the method stops with a message.
        Dim svcRow = CreateEntryIfNeeded(RMSConnectorSettings.Current.ShipServiceLookupCode, 1, GetTransInfo().ShippingPrice.ShippingCharge)
        If (svcRow Is Nothing) Then
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, String.Format(
                        "Product {0} was removed from RMS.  {0} must be created in RMS to track shipping charges before shipping can be processed.",
                        RMSConnectorSettings.Current.ShipServiceLookupCode), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Exit Sub
        End If
        svcRow.PriceSource = 1

    End Sub
End Class
End Namespace
