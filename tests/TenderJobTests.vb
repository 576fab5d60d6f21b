Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.Controls
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J5 Tender and J6 PrintReceipt from the POS stand-in: the discounts at tender, the order data kept with the sale.</summary>
<TestFixture>
Public Class TenderJobTests
    Inherits JobTests

    ''' <summary>Two mugs and a T-shirt.</summary>
    Private Const Sale As String = "cashier 101 Alice Baker" & vbLf & "register 1" & vbLf & "item 100-1001 2" & vbLf & "item 100-2002 1" & vbLf
    ''' <summary>The loyalty customer Jane Doe, then the coupon SAVE10.</summary>
    Private Const JaneWithCoupon As String = "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf & "button LorlaVel.RMSComHooks.ApplyCouponHook" & vbLf

    <SetUp>
    Public Sub PricesGoOntoTheSale()
        ' Each test starts with the tender writing its calculated prices onto the sale, because
        ' the price assertions below read those prices back from the completed transaction.
        HookUserSettings.Current.MergeOrderWithTransaction = True
    End Sub

    <TearDown>
    Public Sub HooksOnline()
        ' The settings are shared through Current, so the offline flag set by one test is cleared
        ' here before it can carry into later tests.
        HookUserSettings.Current.HookOffline = False
    End Sub

    ''' <summary>Answers Find Customer with Jane Doe, and with coupon the Apply Coupons dialog with SAVE10.</summary>
    Private Shared Sub ChooseJane(Optional ByVal coupon As Boolean = True)
        ChooseCustomer("jane")
        ' Without the coupon only the customer choice is answered, for tests whose scripts press
        ' Find Customer alone.
        If Not coupon Then Return
        ' The first answer enters the code and clicks Apply, leaving the dialog open for a second
        ' answer.
        Cashier.Answer(Of ApplyCoupons)(
            Sub(f)
                f.Controls.Find("codeTextBox", True).Single().Text = "SAVE10"
                Cashier.Click(f, "Apply")
            End Sub)
        ' The second answer comes with a check that the applied list holds one coupon and the code
        ' box is enabled again, so OK is clicked only once the apply has taken effect.
        Cashier.Answer(Of ApplyCoupons)(Sub(f) Cashier.Click(f, "OK"),
                                        Function(f) DirectCast(f.Controls.Find("lbApplied", True).Single(), ListBox).Items.Count = 1 AndAlso f.Controls.Find("codeTextBox", True).Single().Enabled)
    End Sub

    Private Shared Function Prices(ByVal transaction As POS.Transaction) As Decimal()
        ' The entries' prices come back in sale order, so arrays compare position by position:
        ' mugs first, then the T-shirt.
        Return transaction.Entries.Cast(Of POS.Entry)().Select(Function(e) e.Price).ToArray()
    End Function

    <Test>
    Public Sub TenderWritesTheDiscountsOnTheSaleAndTheReceiptKeepsTheCalculation()
        ChooseJane()
        Cashier.Answer(Of DiscountsForm)(Sub(f) Cashier.Click(f, "OK"))

        Dim result = HostSale.Run(Sale & JaneWithCoupon & "tender Cash")

        StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: True", result.Output)
        StringAssert.Contains("PrintReceipt hook LorlaVel.RMSComHooks.PrintReceiptHook: True", result.Output)
        Dim sold = result.Completed.Single()
        ' Mugs 8.99 less 20% (1.80) and the T-shirt at 17.99, less their shares of $5 and 10% off the order (1.72, 4.30).
        Assert.That(Prices(sold), [Is].EqualTo({5.47D, 13.69D}))
        ' Both rewritten entries carry the same price source.
        Assert.That(sold.Entries.Cast(Of POS.Entry)().Select(Function(e) e.PriceSource), [Is].EqualTo({16, 16}))
        ' The subtotal is 2 × 5.47 + 13.69 = 24.63, which is the 32.37 before the order discount
        ' less 7.74.
        Assert.That(sold.SubTotal, [Is].EqualTo(24.63D))

        Dim trx As Transaction = Nothing, order As Order = Nothing, info As OrderInfo = Nothing
        HookUtils.LoadOrderData(sold.TransactionNumber, trx, order, info)
        Assert.That(trx.CustomerId, [Is].EqualTo(HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber("C1001").Id))
        Assert.That(trx.Lines.Select(Function(l) l.LookupCode), [Is].EqualTo({"100-1001", "100-2002"}))
        ' The stored lines keep list prices and product discounts. The T-shirt's 19.99 less its 2
        ' is the 17.99 in the comment above.
        Assert.That(trx.Lines.SelectMany(Function(l) {l.Quantity, l.Price, l.ProductDiscount}), [Is].EqualTo({2D, 8.99D, 1.8D, 1D, 19.99D, 2D}))
        Assert.That(trx.OrderDiscount, [Is].EqualTo(7.74D))
        ' A walk-in sale saves a transaction and its discount info but no order.
        Assert.That(order, [Is].Null)
        Assert.That(info.Discounts.Select(Function(d) d.Rule.Name), [Is].EqualTo({"20% off Coffee Mugs", "$5 off $30 for members"}))
        Assert.That(info.Coupons.Select(Function(c) c.Id), [Is].EqualTo({1}))
    End Sub

    <Test>
    Public Sub CancelInTheDiscountSummaryCancelsTheTender()
        ChooseJane()
        Cashier.Answer(Of DiscountsForm)(Sub(f) Cashier.Click(f, "Cancel"))

        Dim result = HostSale.Run(Sale & JaneWithCoupon & "tender Cash")

        StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: False", result.Output)
        Assert.That(result.Completed, [Is].Empty)
        ' A cancelled tender leaves the open sale at its list prices, with no discounts written.
        Assert.That(Prices(result.Session.Transaction), [Is].EqualTo({8.99D, 19.99D}))
    End Sub

    <Test>
    Public Sub WithoutALoyaltyCustomerOrWithTheHooksOfflineTheTenderChangesNothing()
        ' With no customer, the tender has no loyalty work to do.
        Dim plain = HostSale.Run(Sale & "tender Cash")

        ChooseJane(False)
        HookUserSettings.Current.HookOffline = True
        Dim offline = HostSale.Run(Sale & "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf & "tender Cash")

        For Each result In {plain, offline}
            StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: True", result.Output)
            Assert.That(Prices(result.Completed.Single()), [Is].EqualTo({8.99D, 19.99D}))
            Dim trx As Transaction = Nothing, order As Order = Nothing, info As OrderInfo = Nothing
            HookUtils.LoadOrderData(result.Completed.Single().TransactionNumber, trx, order, info)
            ' Neither a sale with no customer nor an offline one stores any order data.
            Assert.That({trx, order, info}, [Is].All.Null)
        Next
    End Sub

    <Test>
    Public Sub AServiceErrorAtTenderIsShownAndCancelsTheTender()
        ChooseJane(False)
        Cashier.Press("OK")
        ' Port 1 on the loopback address makes the loyalty service call fail. The Finally block
        ' points it back at the central service so later tests are unaffected.
        ConnectorSettings.Current.SetValue("LoyaltyCustomUrl", "http://127.0.0.1:1/")
        Try
            Dim result = HostSale.Run(Sale & "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf & "tender Cash")

            StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: False", result.Output)
            ' The failure reaches the cashier as the last message shown.
            StringAssert.Contains("could not be calculated", Cashier.Messages.Last())
            Assert.That(result.Completed, [Is].Empty)
        Finally
            ConnectorSettings.Current.SetValue("LoyaltyCustomUrl", "http://127.0.0.1:" & CentralServiceStart.Port & "/")
        End Try
    End Sub
    <Test>
    Public Sub AShippedSaleTenderedAgainAfterACancelledTenderKeepsItsShippingCharge()
        Dim charges As New List(Of Decimal)
        ' The first pass tenders once. The second pass cancels the first compliance alert, which
        ' cancels the first tender, and then tenders again.
        For Each cancelFirst In {False, True}
            ComplianceJobTests.ShipToOakland()
            If cancelFirst Then Cashier.Answer(Of ComplianceAlertDialog)(Sub(f) Cashier.Click(f, "Cancel"))
            Cashier.Answer(Of ComplianceAlertDialog)(Sub(f) Cashier.Click(f, "Compliance Settings..."))
            Cashier.Answer(Of ComplianceSettings)(
                Sub(f)
                    ' The compliance level is set to 2 in the settings dialog opened from the
                    ' alert.
                    DirectCast(f.Controls.Find("nudLevel", True).Single(), NumericUpDown).Value = 2
                    Cashier.Click(f, "OK")
                End Sub)

            ' The second tender line is added to the script only in the cancel pass.
            Dim result = HostSale.Run("cashier 105 Mia Manager" & vbLf & "privileges 9 11" & vbLf & "register 1" & vbLf & "customer C1001" & vbLf & "item 100-1001 2" & vbLf &
                                      "item 100-2002 1" & vbLf & "button Shipping" & vbLf & "tender Cash" & If(cancelFirst, vbLf & "tender Cash", ""))

            ' Single requires exactly one shipping line, so a charge dropped or added twice by the
            ' retry fails here.
            charges.Add(result.Completed.Single().Entries.Cast(Of POS.Entry)().Single(Function(e) e.Item.ItemLookupCode = "SHIPPING").Price)
        Next
        Assert.That(charges(0), [Is].GreaterThan(0D))
        ' The retried sale keeps the same shipping charge as the sale tendered once.
        Assert.That(charges(1), [Is].EqualTo(charges(0)))
    End Sub
End Class
