Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.POSConnector.RMS.Dialogs
Imports LorlaVel.RMSHooks

''' <summary>J17 Multi-store Return, J18 Check Inventory, J19 Record Visit, J20 Sales Transaction Options, from the POS stand-in.</summary>
<TestFixture>
Public Class HookJobTests
    Inherits JobTests

    <TearDown>
    Public Sub NoSearchAtNewTransaction()
        ' Turns the flag back off so that the options test below, which sets it, cannot make later
        ' sales open the connector at each new transaction.
        RMSConnectorSettings.Current.ShowPOSConnectorOnInitializeTransaction = False
    End Sub

    ''' <summary>Looks up the sale in the open return dialog; act then sees the dialog.</summary>
    Private Shared Sub FindSale(ByVal store As String, ByVal number As String, ByVal act As Action(Of MultiStoreReturn))
        ' Registers the answer for the next return dialog; it runs when the hook opens that dialog
        ' during HostSale.Run, so this must be called before Run.
        Cashier.Answer(Of MultiStoreReturn)(
            Sub(f)
                ' Find with True also searches nested containers; Single throws if the name is
                ' missing or appears more than once, so a renamed field fails loudly.
                f.Controls.Find("txtStore", True).Single().Text = store
                f.Controls.Find("txtTransaction", True).Single().Text = number
                Cashier.Click(f, "Find")
                ' Runs after Find so that act sees the dialog showing the lookup's result.
                act(f)
            End Sub)
    End Sub

    <Test>
    Public Sub MultiStoreReturnAddsTheOtherStoresLinesAsReturned()
        FindSale("14", "2051", Sub(f) Cashier.Click(f, "Return"))

        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.MultiStoreReturnHook")

        StringAssert.Contains("MultiStoreReturnHook: True", sale.Output)
        ' The sold mug keeps its positive quantity, and the other store's two lines come in with
        ' negative quantities at their own prices, e.g. two at 17.99 as -2.
        Assert.That(sale.Session.Transaction.Entries.Cast(Of POS.Entry)().Select(Function(e) Tuple.Create(e.Item.ItemLookupCode, e.QuantityPurchased, e.Price)),
                    [Is].EqualTo({Tuple.Create("100-1001", 1D, 8.99D), Tuple.Create("100-2002", -2D, 17.99D), Tuple.Create("100-3003", -1D, 2.5D)}))
    End Sub

    <Test>
    Public Sub MultiStoreReturnOfASaleNotFoundAddsNothing()
        ' Both start at values the assertion rejects, so the test fails if the dialog handler
        ' never ran.
        Dim shown As String = Nothing, canReturn = True
        FindSale("12", "2051",
            Sub(f)
                shown = f.Controls.Find("lblSale", True).Single().Text
                canReturn = f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Return").Enabled
                ' Cancel closes the dialog without adding lines, which the count of 1 below
                ' checks.
                Cashier.Click(f, "Cancel")
            End Sub)

        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.MultiStoreReturnHook")

        Assert.That({shown, canReturn}, [Is].EqualTo({"No sale found.", False}))
        Assert.That(sale.Session.Transaction.Entries.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub CheckInventoryTellsWhatIsShort()
        ' Answers in advance the message box that the hook shows with its result.
        Cashier.Press("OK")

        ' The mug is entered twice, 500 and then 1, so the check must add up both lines to report
        ' 501; the single 100-3003 is not short and must not be listed.
        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 500" & vbLf & "item 100-3003 1" & vbLf & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.CheckInventoryHook")

        StringAssert.Contains("CheckInventoryHook: True", sale.Output)
        StringAssert.Contains("100-1001 Coffee Mug: 501 on the transaction", Cashier.Messages.Last())
        StringAssert.DoesNotContain("100-3003", Cashier.Messages.Last())
    End Sub

    <Test>
    Public Sub RecordVisitCountsAVisitOfTheLoadedCustomer()
        ' Reads the count first so the assertion holds whatever earlier runs left on the shared
        ' service.
        Dim before = HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber("C1001").Visits
        ChooseCustomer("jane")
        Cashier.Press("OK")

        ' FindCustomerHook loads the customer that RecordVisitHook then records the visit for, so
        ' their order in the script matters.
        Dim sale = HostSale.Run(Cashier101 & "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf & "button LorlaVel.RMSComHooks.RecordVisitHook")

        StringAssert.Contains("RecordVisitHook: True", sale.Output)
        Assert.That(HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber("C1001").Visits, [Is].EqualTo(before + 1))
        StringAssert.Contains("of Jane Doe recorded", Cashier.Messages.Last())
    End Sub

    <Test>
    Public Sub SalesTransactionOptionsSavesTheManagersChoice()
        Cashier.Answer(Of SalesTransactionOptions)(
            Sub(f)
                ' Ticks the box that maps to ShowPOSConnectorOnInitializeTransaction, which the
                ' assertion below reads back.
                DirectCast(f.Controls.Find("cbFindCustomer", True).Single(), CheckBox).Checked = True
                Cashier.Click(f, "OK")
            End Sub)

        Dim sale = HostSale.Run(Cashier101 & "privileges 9" & vbLf & "button LorlaVel.RMSComHooks.SalesTransactionOptionsHook")

        StringAssert.Contains("SalesTransactionOptionsHook: True", sale.Output)
        ' A fresh object loaded from storage shows that the choice was saved, not only held in
        ' Current.
        Dim saved As New RMSConnectorSettings
        saved.Load()
        Assert.That(saved.ShowPOSConnectorOnInitializeTransaction)
    End Sub
End Class
