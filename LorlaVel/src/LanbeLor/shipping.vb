' Runs the COM-visible shipping hook for a POS session. Process hands off to ProcessShippingHook,
' which checks offline mode, the customer, the cart and that the service product exists. It then
' calls IsValidGlobalCustomer, builds a sales order and shows ShipForm. When the form returns OK,
' SetShipping writes the chosen carrier, service, destination address and tax into the late-bound
' transaction, replaces any shipping service entry and records the order's tax group and options
' in HookUtils. The last shipping location is kept in HookUtils.GetPOSTransactionInfo, so each
' call starts from the location chosen before.
Imports Microsoft.VisualBasic
Imports System
Imports System.Configuration
Imports System.Math
Imports System.Security.Cryptography
Imports System.Web
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.CentralWebService
Imports GARLAVEX.RetailFramework.VSFFactory
Imports GARLAVEX.RetailFramework.MachineConfig
Imports GARLAVEX.RetailFramework.Entities
Imports GARLAVEX.RetailFramework.BusinessTypes


Namespace LanbeLor
#Region " Shipping "
  <Runtime.InteropServices.Guid("914B23F8-063A-40d1-87C6-FE8FDA0B2397"), Runtime.InteropServices.ProgId("LanbeLor.ShippingHook"), Runtime.InteropServices.ComVisible(True)> Partial Public Class ShippingHook

#Region " Shipping "

    ''' <summary>
    ''' Focus goes back to RMS whatever the outcome, and only then is the result returned.
    ''' </summary>
    Public Function Process(ByVal session) As Boolean
      Dim result As Boolean = ProcessShippingHook(session)
      HookUtils.SetFocusToRMS()
      Return result
    End Function

    Private Function ProcessShippingHook(ByVal session) As Boolean
      ' Ensure we are not in Offline Mode
      If Current.HookOfflineMode Then
        MessageBox.Show("GARLAVEXRetail Shipping is not available in offline mode." & Environment.NewLine & Environment.NewLine & _
        "When database access is restored, enable GARLAVEXRetail POS Enhancement Modules from the GARLAVEXRetail tray icon.", _
        "GARLAVEXRetail Shipping", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Offline mode returns True, the same as a completed run, without touching the
        ' transaction.
        Return True
      End If

      ' Do not process shipment if no customer selected
      Dim transaction = session.Transaction
      If transaction.Customer.Loaded = False Then
        MsgBox("A customer must be set in order to ship an order.")
        Return False
      End If

      ' Do not process shipment if shopping cart is empty
      If transaction.Entries.Count = 0 Then
        MsgBox("Cannot ship order.  Cart is empty.")
        Return False
      End If

      ' Find shipping service product
      Dim svcProduct As New Product
      ' The product found here is not used again. Its lookup only confirms that an item with code
      ' EVTSHIPSERVICE exists, because SetShipping adds an entry with that code.
      If Not svcProduct.EntityMapper.LoadByExternalId(svcProduct, "LookupCode", "EVTSHIPSERVICE") Then
        MessageBox.Show("Cannot calculate shipping costs." & vbLf & vbLf & _
        "RMS has not been configured to support GARLAVEXRetail online shipping." & vbLf & _
        "Please see the GARLAVEXRetail RMS Implementation guide for details", "GARLAVEXRetail Shipping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
      End If

      ' Get customer ready to ride
      Dim shipCustomer As Customer = HookUtils.LoadCustomer(transaction)
      shipCustomer.LoadAssociations()


      ' This can prompt the user. Declining the conversion ends the hook with False before the
      ' form opens.
      If Not IsValidGlobalCustomer(shipCustomer) Then Return False


      ' Load and execute shipping form
      Using f As New ShipForm
        f.Customer = shipCustomer
        f.ShippingLocation = HookUtils.GetPOSTransactionInfo().ShippingLocation

        ' BuildSalesOrder gets the session's transaction, not the local late-bound copy, although
        ' both come from session.Transaction.
        f.Order = HookUtils.BuildSalesOrder(session, shipCustomer, session.Transaction, False, False)
        ' If true then errors occured during BuildSalesOrder
        If f.Order Is Nothing Then Return False

        If f.ShowDialog() = DialogResult.OK Then
          SetShipping(session, transaction, f.ShipOption, CInt(shipCustomer.Id), f.ShippingLocation)
          ' The form's location is stored even when SetShipping has returned early on a failed
          ' lookup.
          HookUtils.GetPOSTransactionInfo().ShippingLocation = f.ShippingLocation
        End If
      End Using
      Return True
    End Function


    ''' <summary>
    ''' Each check shows a message and returns early. The carrier and service are already written to
    ''' the transaction when a later service or tax check fails, but the charge, address and entries
    ''' change only after all checks pass.
    ''' </summary>
    Private Sub SetShipping(ByVal session As Object, ByVal transaction As Object, ByVal shipOption As CShipOptions, ByVal customerId As Integer, ByVal shippingLocation As Location)
      ' Set Carrier
      Dim carrier As Object = Nothing
      Dim bHasCarrier As Boolean = False
      For Each c In session.Carriers
        ' Names are compared with the default equality, and the first carrier that matches wins.
        If c.Name = shipOption.Carrier Then
          carrier = c
          transaction.Shipping.Carrier = c
          bHasCarrier = True
          Exit For
        End If
      Next
      If Not bHasCarrier Then
        MsgBox("The Shipping Carrier you selected was not found in RMS.  Please try again later.  If the problem persists, contact technical support for assistance")
        Return
      End If

      ' Set Service
      Dim bHasService As Boolean = False
      For Each s In carrier.Services
        If s.Name = shipOption.Service Then
          transaction.Shipping.Service = s
          bHasService = True
          Exit For
        End If
      Next
      If Not bHasService Then
        ' The Or evaluates both sides, and either empty value falls back to the generic message.
        If String.IsNullOrEmpty(shipOption.Carrier) Or String.IsNullOrEmpty(shipOption.Service) Then
          MsgBox("This Shipping Service you selected was not found in RMS.  Please try again later.  If this problem persists, contact technical support for assistance")
        Else
          MsgBox(String.Format("This Shipping Service you selected ({0}-{1}) was not found in RMS.  Please try again later.  If this problem persists, contact technical support for assistance", shipOption.Carrier, shipOption.Service))
        End If
        Return
      End If

      ' Set Taxes
      Dim newTaxGroup As TaxGroup = Nothing
      ' The numeric id takes priority. If it is 0, or if its lookup returns Nothing, the tax code
      ' is tried. For example, id 5 that is not found, with code "X", ends in a lookup by "X".
      If shipOption.TaxGroupID <> 0 Then
        newTaxGroup = DirectCast(BusinessRegistry.Factory, VSFFactory).LoadByGarlavexId(Of TaxGroup)(New BusinessId(shipOption.TaxGroupID))
      End If
      If newTaxGroup Is Nothing AndAlso Not String.IsNullOrEmpty(shipOption.TaxCode) Then
        newTaxGroup = DirectCast(BusinessRegistry.Factory, VSFFactory).LoadByDomainId(Of TaxGroup)(New BusinessString(shipOption.TaxCode))
      End If

      ' Which message appears depends on what was supplied: no code and id 0 means no group was
      ' given, an id alone names that id, and a code names the code.
      If newTaxGroup Is Nothing Then
        If String.IsNullOrEmpty(shipOption.TaxCode) Then
          If shipOption.TaxGroupID = 0 Then
            MsgBox("There was no destination Tax Group found in your Director account for this region.  A Tax Group configuration is required for all shipments even when shipping to non-Taxable regions. Contact your administrator.", MsgBoxStyle.Exclamation, "GARLAVEXRetail Shipping")
            Exit Sub
          Else
            MsgBox(String.Format("The destination tax (GarlavexId={0}) was not found in RMS.  Please verify that the tax information is available locally for the current destination.  If this problem persists, contact technical support for assistance.", shipOption.TaxGroupID), MsgBoxStyle.Information, "GARLAVEXRetail Shipping")
            Exit Sub
          End If
        Else
          MsgBox(String.Format("The destination tax ({0}) was not found in RMS.  Please verify that the tax information is available locally for the current destination.  If this problem persists, contact technical support for assistance.", shipOption.TaxCode), MsgBoxStyle.Information, "GARLAVEXRetail Shipping")
          Exit Sub
        End If
      End If

      ' The order-level charge is fixed at 0 because the shipping charge is added below as its own
      ' entry.
      transaction.Shipping.ChargeOverride = True
      transaction.Shipping.ChargeOnOrder = 0


      'Set the shipping destination
      transaction.Shipping.Address.Name = CStr(shippingLocation.Name)
      transaction.Shipping.Address.Company = CStr(shippingLocation.CompanyName)
      transaction.Shipping.Address.StreetAddress = shippingLocation.Address1
      transaction.Shipping.Address.StreetAddress2 = shippingLocation.Address2
      transaction.Shipping.Address.City = shippingLocation.City
      transaction.Shipping.Address.State = shippingLocation.State
      transaction.Shipping.Address.Zip = shippingLocation.Zip
      transaction.Shipping.Address.Country = shippingLocation.Country
      transaction.Shipping.Address.EmailAddress = CStr(shippingLocation.EMail)
      transaction.Shipping.Address.PhoneNumber = CType(shippingLocation.Phone, BusinessString).ToString()
      transaction.Shipping.Address.FaxNumber = CType(shippingLocation.Fax, BusinessString).ToString()

      ' Apply order tax group
      Dim bItemTaxableOrg As Boolean = transaction.Taxable
      Dim destinationTax As Object = Nothing
      ' destinationTax stays Nothing when the group is not among the transaction's item taxes. Items
      ' then keep their own tax, and the shipping line is not taxable.
      For Each tax In transaction.ItemTaxes
        ' The match is by id only, and the first match is used.
        If tax.Id = CInt(newTaxGroup.Id) Then
          destinationTax = tax
          Exit For
        End If
      Next

      ' Walks the entries from the last, since a shipping service entry is removed on the way.
      For i As Integer = transaction.Entries.Count To 1 Step -1
        Dim itm As Object = transaction.Entries(i)
        If String.Compare(itm.Item.ItemLookupCode, "EVTSHIPSERVICE", StringComparison.OrdinalIgnoreCase) = 0 Then
          ' Remove any existing shipping service products
          transaction.Entries.Remove(itm)

        Else
          ' Only taxable items get the destination tax. Non-taxable ones and every item when no
          ' match was found keep their current tax.
          If itm.Taxable And (Not destinationTax Is Nothing) Then
            itm.SetItemTax(destinationTax)
          End If
        End If
      Next

      ' Restores the transaction-level taxable flag that was read before any item tax was changed.
      transaction.SetTaxable(bItemTaxableOrg)

      ' Create a product entry for shipping
      Dim svcEntry As Object = transaction.Entries.Add(0, "EVTSHIPSERVICE", 1, 0, True, shipOption.Charge)
      ' The new shipping entry is taxable only when the destination tax matched and the chosen
      ' option taxes shipping.
      If Not (destinationTax Is Nothing) Then
        svcEntry.SetItemTax(destinationTax)
        svcEntry.SetTaxable(shipOption.TaxShipping)
      Else
        svcEntry.SetTaxable(False)
      End If


      ' These are reached only when the carrier, service and tax group were all found.
      HookUtils.SetOrderTaxGroup(newTaxGroup)
      HookUtils.SetOrderShippingOptions(shipOption)
    End Sub

#End Region

  End Class
#End Region

  ''' <summary>
  ''' List entry for choosing a shipping address. Its Item holds a Location, or Nothing when it
  ''' stands for a new address.
  ''' </summary>
  Public Class ShippingListItem
    Property Item As Object

    Sub New()
    End Sub

    Sub New(ByVal location As Location)
      ' This writes the backing field of the auto-property Item directly.
      Me._item = location
    End Sub

    ''' <summary>
    ''' Nothing gives the new-address placeholder. A Location gives "Address1 City, State Zip", so
    ''' with parts A, C, S and Z the result is "A C, S Z". Any other object gives an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
      If _item Is Nothing Then Return "<New Shipping Address>"
      If TypeOf (_item) Is Location Then
        Dim l As Location = CType(_item, Location)
        Return String.Format("{0} {1}, {2} {3}", l.Address1, l.City, l.State, l.Zip)
      End If

      Return ""
    End Function

  End Class

End Namespace
