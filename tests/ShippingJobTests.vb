Imports System.Reflection
Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.Controls
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J10: shipping the sale, from the POS stand-in, the shipping dialog answered by the test.</summary>
<TestFixture>
Public Class ShippingJobTests
    Inherits JobTests

    ''' <summary>
    ''' Prices are listed once OK is enabled; given an address, the combo must also show that
    ''' address, so a handler can wait for the prices of a newly picked address.
    ''' </summary>
    Private Shared Function Listed(ByVal f As ShipForm, ByVal address As String) As Boolean
        Return f.Controls.Find("btnOK", True)(0).Enabled AndAlso (address Is Nothing OrElse f.Controls.Find("cbShipLocations", True)(0).Text = address)
    End Function

    ''' <summary>Once the first prices are listed, picks the address (as the list shows it).</summary>
    Friend Shared Sub PickAddress(ByVal address As String)
        ' The second argument is the condition the dialog must meet before the handler runs, here
        ' only that the first prices are listed.
        Cashier.Answer(Of ShipForm)(
            Sub(f)
                Dim combo = DirectCast(f.Controls.Find("cbShipLocations", True)(0), ComboBox)
                ' FindStringExact returns -1 when no entry matches, which leaves nothing selected.
                combo.SelectedIndex = combo.FindStringExact(address)
            End Sub, Function(f) Listed(f, Nothing))
    End Sub

    ''' <summary>Once the prices for the address are listed, picks the service and presses OK.</summary>
    Friend Shared Sub ChooseService(ByVal address As String, ByVal service As String)
        Cashier.Answer(Of ShipForm)(
            Sub(f)
                Dim prices = DirectCast(f.Controls.Find("lbShipService", True)(0), ListBox)
                ' Single throws unless exactly one listed price has that service name.
                prices.SelectedItem = prices.Items.Cast(Of ShippingPrice)().Single(Function(p) p.ShippingService.Name = service)
                Cashier.Click(f, "OK")
            End Sub, Function(f) Listed(f, address))
    End Sub

    Private Shared Function Lines(ByVal sale As POS.SaleRunner) As String()
        ' Each line shows the lookup code, the price to two decimals and a T when taxable, so the
        ' tests can check tax being taken off.
        Return sale.Session.Transaction.Entries.Cast(Of POS.Entry)().Select(Function(e) e.Item.ItemLookupCode & " " & e.Price.ToString("0.00") & If(e.Taxable, " T", "")).ToArray()
    End Function

    ''' <summary>
    ''' Clears a private static flag by reflection; without it a flag set by an earlier test would
    ''' skip the ship item lookup, which the refusal test relies on.
    ''' </summary>
    <SetUp>
    Public Sub ShipItemsLookedUpAgain()
        ' A new POS process: the ship items are looked up again.
        GetType(ShippingHookImpl).GetField("shippingItemsValidated", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
    End Sub

    <Test>
    Public Sub ShippingPutsTheChargeAndTheShipToOnTheSaleAndTakesTheTaxOff()
        ' The address is picked first; the service answer then waits until that address's prices
        ' are listed.
        PickAddress("77 Lake Road Bend, OR 97701")
        ChooseService("77 Lake Road Bend, OR 97701", "Ground")

        Dim sale = HostSale.Run(Cashier101 & "privileges 11" & vbLf & "customer C1001" & vbLf & "item 100-1001 2" & vbLf & "item 100-2002 1" & vbLf & "button Shipping")

        StringAssert.Contains("button LorlaVel.RMSComHooks.ShippingHook: True", sale.Output)
        ' 2 lb to Oregon by Ground: 6.00 + 2 x 0.75 + 1.50
        Assert.That(Lines(sale), [Is].EqualTo({"100-1001 8.99", "100-2002 19.99", "SHIPPING 9.00"}))
        ' The ship-to includes the second address line, which the address as listed does not show.
        Assert.That(sale.Session.Transaction.Shipping.Address.ToString(), [Is].EqualTo("Jane Doe, 77 Lake Road, Cabin 4, Bend, OR 97701"))
    End Sub

    <Test>
    Public Sub ACustomerWithoutShipToGetsTheBillingAddressAndShippingAgainReplacesTheCharge()
        ' Answers the prompt about having no shipping addresses; the sale then ships to the
        ' billing address.
        Cashier.Press("Yes")
        ChooseService("400 Oak Avenue Portland, OR 97204", "Ground")
        ' The second Shipping press gets this second answer; only one SHIPPING line remains
        ' afterwards, at the Priority Mail price.
        ChooseService("400 Oak Avenue Portland, OR 97204", "Priority Mail")

        Dim sale = HostSale.Run(Cashier101 & "privileges 11" & vbLf & "customer C1002" & vbLf & "item 100-3003 1" & vbLf & "button Shipping" & vbLf & "button Shipping")

        StringAssert.Contains("no shipping addresses for this customer", Cashier.Messages.Last())
        ' 1 lb to Oregon by Priority Mail: 7.95 + 0.50
        Assert.That(Lines(sale), [Is].EqualTo({"100-3003 2.50", "SHIPPING 8.45"}))
        Assert.That(sale.Session.Transaction.Shipping.Address.ToString(), [Is].EqualTo("John Smith, 400 Oak Avenue, Portland, OR 97204"))
    End Sub

    <Test>
    Public Sub AnAddressAddedInTheLocationDialogIsSavedSelectedAndPriced()
        ' Answers the prompt with No and then presses Add, which opens the location dialog.
        Cashier.Press("No")
        Cashier.Answer(Of ShipForm)(Sub(f) Cashier.Click(f, "Add"))
        Cashier.Answer(Of EditLocation)(
            Sub(f)
                For Each field In {"Address1=5 Bay Street", "City=Oakland", "State=CA", "ZipCode=94607", "ZipPlus4=1234"}
                    ' Controls(name) only looks among the form's direct children and returns
                    ' Nothing for a missing name, so these fields must sit directly on the form.
                    f.Controls(field.Split("="c)(0)).Text = field.Split("="c)(1)
                Next
                Cashier.Click(f, "OK")
            End Sub)
        ' The list shows the address without its ZIP+4, while the saved ship-to below keeps
        ' 94607-1234.
        ChooseService("5 Bay Street Oakland, CA 94607", "Ground")

        Dim sale = HostSale.Run(Cashier101 & "privileges 11" & vbLf & "customer C1003" & vbLf & "item 100-1001 1" & vbLf & "button Shipping")

        ' 1 lb to California by Ground: 6.00 + 0.75 + 3.00
        Assert.That(Lines(sale), [Is].EqualTo({"100-1001 8.99", "SHIPPING 9.75"}))
        Assert.That(sale.Session.Transaction.Shipping.Address.ToString(), [Is].EqualTo("Maria Garcia, 5 Bay Street, Oakland, CA 94607-1234"))
    End Sub

    <Test>
    Public Sub ShippingNeedsACustomerTheTaxPrivilegeAndTheShipServiceItem()
        ' The ship items are looked up until they are found, so the missing one comes first.
        For Each refusal In {({"privileges 11", "customer C1001"}, "NOSUCHITEM", "Product NOSUCHITEM must be created in RMS"),
                             ({"privileges 11"}, "SHIPPING", "You must first select a customer"),
                             ({"customer C1001"}, "SHIPPING", "You must have the privilege to set taxing information")}
            ' Each case sets the lookup code the hook searches for before the sale is run.
            RMSConnectorSettings.Current.SetValue("ShipServiceLookupCode", refusal.Item2)
            ' Answers the refusal message that the hook shows.
            Cashier.Press("OK")
            Try
                Dim sale = HostSale.Run(Cashier101 & String.Join(vbLf, refusal.Item1) & vbLf & "item 100-1001 1" & vbLf & "button Shipping")

                StringAssert.Contains("button LorlaVel.RMSComHooks.ShippingHook: False", sale.Output)
                StringAssert.StartsWith(refusal.Item3, Cashier.Messages.Last())
                ' The item stays taxable and no SHIPPING line is added, so a refusal leaves the
                ' sale unchanged.
                Assert.That(Lines(sale), [Is].EqualTo({"100-1001 8.99 T"}))
            Finally
                ' Restores the real code even when an assertion fails, so the next case and later
                ' tests find the item.
                RMSConnectorSettings.Current.SetValue("ShipServiceLookupCode", "SHIPPING")
            End Try
        Next
    End Sub
End Class
