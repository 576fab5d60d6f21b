Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J9 Calculate Discounts and J13 Apply Coupon from the POS stand-in; the calculator's rules.</summary>
<TestFixture>
Public Class DiscountJobTests
    Inherits JobTests

    ''' <summary>Two mugs and a T-shirt.</summary>
    Private Const TwoItems As String = "cashier 101 Alice Baker" & vbLf & "register 1" & vbLf & "item 100-1001 2" & vbLf & "item 100-2002 1" & vbLf
    ''' <summary>With the loyalty customer Jane Doe, chosen through Find Customer (ChooseCustomer answers it).</summary>
    Private Const JanesSale As String = TwoItems & "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf

    ''' <summary>
    ''' Runs before each test. This keeps the one test that turns the delay on from leaving it on
    ''' for the others.
    ''' </summary>
    <SetUp>
    Public Sub NoDelayBeforeTheCancelDialog()
        RMSConnectorSettings.Current.SetValue("DelayLoyaltyCalculationCancelDialog", False)
    End Sub

    ''' <summary>
    ''' Find also searches nested containers. Single throws when the name is missing or used twice,
    ''' so a renamed control fails loudly.
    ''' </summary>
    Private Shared Function Shown(ByVal form As Form, ByVal name As String) As String
        Return form.Controls.Find(name, True).Single().Text
    End Function

    ''' <summary>Types the code in the open Apply Coupons dialog and applies it.</summary>
    Private Shared Sub TypeCoupon(ByVal code As String)
        ' Only queues the answer. The dialog opens when the script presses the coupon button.
        Cashier.Answer(Of ApplyCoupons)(
            Sub(f)
                f.Controls.Find("codeTextBox", True).Single().Text = code
                Cashier.Click(f, "Apply")
            End Sub)
    End Sub

    ''' <summary>Presses OK in Apply Coupons once it lists that many coupons.</summary>
    Private Shared Sub AcceptCoupons(ByVal count As Integer)
        ' Waits for the applied list to reach the count and for the code box to be enabled again,
        ' so the last apply has finished.
        Cashier.Answer(Of ApplyCoupons)(Sub(f) Cashier.Click(f, "OK"),
                                        Function(f) DirectCast(f.Controls.Find("lbApplied", True).Single(), ListBox).Items.Count = count AndAlso f.Controls.Find("codeTextBox", True).Single().Enabled)
    End Sub

    <Test>
    Public Sub CalculateDiscountsShowsTheDiscountsPointsAndCouponOfTheSale()
        ' Answers are queued in the order the dialogs open: customer, the two coupon steps, then
        ' the discounts summary.
        ChooseCustomer("jane")
        TypeCoupon("SAVE10")
        AcceptCoupons(1)
        Dim summary As String = Nothing
        Cashier.Answer(Of DiscountsForm)(
            Sub(f)
                ' Joining the four boxes lets each expected line be searched for without knowing
                ' which box holds it.
                summary = String.Join(vbLf, {"tbPricing", "tbDiscount", "tbLoyalty", "tbAppliedCoupons"}.Select(Function(name) Shown(f, name)))
                Cashier.Click(f, "OK")
            End Sub)

        ' The coupon is applied before calculating so the summary can list it.
        Dim sale = HostSale.Run(JanesSale & "button LorlaVel.RMSComHooks.ApplyCouponHook" & vbLf & "button Calculate Discounts")

        StringAssert.Contains("CalculateDiscountsHook: True", sale.Output)
        ' The expected lines cover a price rule, two discounts, two kinds of loyalty accrual and
        ' the coupon.
        For Each line In {"Applied Price: Summer T-Shirt Price (SUMMER-TEE)", "Applied Discount: 20% off Coffee Mugs (MUG20)", "Applied Discount: $5 off $30 for members (MEMBER5)",
                          "Will accrue 24 Harbor Points", "Will accrue 0.49 Reward Dollars", "Applied Coupon: Ten Percent Off (SAVE10)"}
            StringAssert.Contains(line, summary)
        Next
    End Sub

    <Test>
    Public Sub PreviewCouponsAndExcludeFeedBackIntoTheCalculation()
        ChooseCustomer("jane")
        TypeCoupon("SAVE10")
        AcceptCoupons(1)
        ' Values read inside the answers are kept in these locals and checked after the run.
        Dim subtotal As String = Nothing, tax As Object = Nothing, afterExclude As String = Nothing, afterCoupons As String = Nothing, previous As String = Nothing
        ' The first press of Calculate Discounts runs through preview, exclude and coupons, then
        ' OK. The second press uses the answers queued after the comment below.
        Cashier.Answer(Of DiscountsForm)(Sub(f) Cashier.Click(f, "Preview..."))
        Cashier.Answer(Of OrderPreviewForm)(
            Sub(f)
                subtotal = Shown(f, "lblSubTotalAmount")
                ' Reads the formatted Tax cell of the first grid row, so the check is on the
                ' displayed text.
                tax = DirectCast(f.Controls.Find("lbEntry", True).Single(), DataGridView).Rows(0).Cells("Tax").FormattedValue
                Cashier.Click(f, "Close")
            End Sub)
        Cashier.Answer(Of DiscountsForm)(Sub(f) Cashier.Click(f, "Exclude..."))
        Cashier.Answer(Of ExcludeDiscountsForm)(
            Sub(f)
                Dim discounts = DirectCast(f.Controls.Find("clbDiscounts", True).Single(), CheckedListBox)
                ' Ticking the members discount should drop it from the recalculated discount box
                ' read next.
                discounts.SetItemChecked(discounts.Items.Cast(Of Object)().ToList().FindIndex(Function(d) d.ToString() = "$5 off $30 for members"), True)
                Cashier.Click(f, "OK")
            End Sub)
        Cashier.Answer(Of DiscountsForm)(
            Sub(f)
                afterExclude = Shown(f, "tbDiscount")
                Cashier.Click(f, "Coupons...")
            End Sub)
        Cashier.Answer(Of ApplyCoupons)(
            Sub(f)
                ' Remove All then OK leaves the sale with no coupons.
                Cashier.Click(f, "Remove All")
                Cashier.Click(f, "OK")
            End Sub)
        Cashier.Answer(Of DiscountsForm)(
            Sub(f)
                afterCoupons = Shown(f, "tbAppliedCoupons")
                Cashier.Click(f, "OK")
            End Sub)
        ' Pressed again: the exclusion stays, listed among the previous ones, also when nothing new is ticked.
        Cashier.Answer(Of DiscountsForm)(Sub(f) Cashier.Click(f, "Exclude..."))
        Cashier.Answer(Of ExcludeDiscountsForm)(
            Sub(f)
                previous = String.Join(",", DirectCast(f.Controls.Find("lbPreviousExclusions", True).Single(), ListBox).Items.Cast(Of Object)())
                Cashier.Click(f, "OK")
            End Sub)
        Cashier.Answer(Of DiscountsForm)(
            Sub(f)
                ' Asserted inside the answer: on the second press the excluded discount is still
                ' absent.
                StringAssert.DoesNotContain("MEMBER5", Shown(f, "tbDiscount"))
                Cashier.Click(f, "Cancel")
            End Sub)

        HostSale.Run(JanesSale & "button LorlaVel.RMSComHooks.ApplyCouponHook" & vbLf & "button Calculate Discounts" & vbLf & "button Calculate Discounts")

        StringAssert.Contains("24.63", subtotal)
        StringAssert.Contains("0.90", CStr(tax))
        StringAssert.Contains("MUG20", afterExclude)
        StringAssert.DoesNotContain("MEMBER5", afterExclude)
        StringAssert.Contains("No coupons have been applied", afterCoupons)
        ' Removing all coupons in the dialog also empties HookUtils.CurrentCoupons.
        Assert.That(HookUtils.CurrentCoupons, [Is].Empty)
        ' Only the one discount ticked earlier is listed.
        Assert.That(previous, [Is].EqualTo("$5 off $30 for members"))
    End Sub
    <Test>
    Public Sub ApplyCouponRefusesAnExpiredCouponAndFindsTheActiveOnes()
        ' SPRING5 is refused as expired, and the OK answers that message box.
        TypeCoupon("SPRING5")
        Cashier.Press("OK")
        Dim found As String = Nothing
        ' Find is pressed only once the code box is enabled again after the refused apply.
        Cashier.Answer(Of ApplyCoupons)(Sub(f) Cashier.Click(f, "Find"), Function(f) f.Controls.Find("codeTextBox", True).Single().Enabled)
        Cashier.Answer(Of FindCoupon)(
            Sub(f)
                ' The find list holds only the active coupon, shown as code, dash, name.
                found = String.Join(",", DirectCast(f.Controls.Find("couponListBox", True).Single(), ListBox).Items.Cast(Of Object)())
                Cashier.Click(f, "OK")
            End Sub)
        AcceptCoupons(1)

        HostSale.Run("cashier 101 Alice Baker" & vbLf & "privileges 9" & vbLf & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.ApplyCouponHook")

        StringAssert.Contains("Coupon SPRING5 cannot be applied, it is not valid after", Cashier.Messages.Last())
        Assert.That(found, [Is].EqualTo("SAVE10 - Ten Percent Off"))
        ' Only the coupon picked through Find is applied.
        Assert.That(HookUtils.CurrentCoupons.Select(Function(c) c.Code), [Is].EqualTo({"SAVE10"}))
    End Sub

    ''' <summary>Two mugs with their tax and three T-shirts for the customer, with an expired coupon, priced by the calculator.</summary>
    Private Shared Function Calculate(ByVal customerId As Integer) As CartResponseDto
        ' The expired SPRING5 is the only coupon sent, so no coupon should apply.
        Dim cart As New CartRequestDto With {.CustomerId = customerId, .CouponCodes = {"SPRING5"}.ToList()}
        ' The mug line carries its own tax amount. The T-shirt line has none.
        cart.Lines.Add(New CartRequestLineDto With {.ProductCode = "100-1001", .ProductName = "Coffee Mug", .Quantity = 2, .Price = 8.99D, .Tax = 1.48D})
        cart.Lines.Add(New CartRequestLineDto With {.ProductCode = "100-2002", .ProductName = "T-Shirt", .Quantity = 3, .Price = 19.99D})
        ' Posts straight to the calculator service and blocks on Result, without any dialog. The
        ' access key is the DeviceAccessKey value that the unknown-device test restores.
        Return RestAPI.PostAsync(Of CartRequestDto, CartResponseDto)(ConnectorSettings.Current.LoyaltyCustomUrl, "harbor", "HARBOR-ACCESS-1", "api/v4/{loginDomain}/{accessKey}/calculator", cart, Nothing, Nothing, CancellationToken.None).Result
    End Function

    <Test>
    Public Sub TheCalculatorPricesTheLinesAndTheOrderFromTheRulesAndTheCustomersBalance()
        Dim jane = Calculate(1)
        ' Order discounts are per unit. Mug: 8.99 - 1.80 - 1.58 = 5.61. T-shirt: 17.99 - 0 - 3.95
        ' = 14.04, with the sale price below the 19.99 sent.
        Assert.That(jane.Lines.Select(Function(l) {l.SalePrice, l.Discount, l.OrderDiscount, l.NetPrice}), [Is].EqualTo({New Decimal() {8.99D, 1.8D, 1.58D, 5.61D}, New Decimal() {17.99D, 0D, 3.95D, 14.04D}}))
        Assert.That(jane.Lines(0).TaxDetails.Single().Amount, [Is].EqualTo(0.92D))
        ' 15.01 = 2 × 1.58 + 3 × 3.95, the per-unit order discounts times the quantities. The 1000
        ' points used go with the REDEEM1000 discount.
        Assert.That({jane.OrderDiscount, jane.LoyaltyPointsUsed, jane.LoyaltyPointsAccrued, jane.LoyaltyCurrencyAccrued}, [Is].EqualTo({15.01D, 1000D, 53D, 1.07D}))
        Assert.That(jane.AppliedDiscounts.Select(Function(d) d.Code), [Is].EqualTo({"MUG20", "MEMBER5", "REDEEM1000"}))
        Assert.That(jane.AppliedCoupons, [Is].Empty, "an expired coupon")

        Dim john = Calculate(2)
        ' Customer 2 gets the same rule discounts but not the redemption.
        Assert.That(john.AppliedDiscounts.Select(Function(d) d.Code), [Is].EqualTo({"MUG20", "MEMBER5"}), "300 points are not enough")
        Assert.That(john.LoyaltyPointsUsed, [Is].EqualTo(0))

        ' With customer id 0, only the mug discount applies and nothing accrues.
        Dim noCustomer = Calculate(0)
        Assert.That(noCustomer.AppliedDiscounts.Select(Function(d) d.Code), [Is].EqualTo({"MUG20"}))
        Assert.That({noCustomer.LoyaltyPointsAccrued, noCustomer.LoyaltyCurrencyAccrued}, [Is].EqualTo({0D, 0D}))
    End Sub

    <Test>
    Public Sub TheServiceRefusesAnUnknownDevice()
        ' An unknown access key makes the service refuse the request.
        ConnectorSettings.Current.SetValue("DeviceAccessKey", "NO-SUCH-KEY")
        Cashier.Press("OK")
        Try
            Dim sale = HostSale.Run(TwoItems & "button Calculate Discounts")

            StringAssert.Contains("CalculateDiscountsHook: False", sale.Output)
            StringAssert.Contains("The loyalty discounts could not be calculated", Cashier.Messages.Last())
        Finally
            ' Restored in Finally to the key the other tests use.
            ConnectorSettings.Current.SetValue("DeviceAccessKey", "HARBOR-ACCESS-1")
        End Try
    End Sub

    <Test>
    Public Sub TheCancelDialogShowsAfterTheDelayAndCancelsTheCalculation()
        RMSConnectorSettings.Current.SetValue("DelayLoyaltyCalculationCancelDialog", True)
        RMSConnectorSettings.Current.SetValue("LoyaltyCalculationCancelDelayInSeconds", 1)
        ' Port 0 lets the system pick a free port. The listener accepts connections but never
        ' answers, so the calculation waits until it is cancelled.
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Dim url = ConnectorSettings.Current.LoyaltyCustomUrl
        ' Points the service URL at the silent listener. The original URL is kept above and
        ' restored in Finally.
        ConnectorSettings.Current.SetValue("LoyaltyCustomUrl", "http://127.0.0.1:" & DirectCast(silent.LocalEndpoint, IPEndPoint).Port & "/")
        Dim requested As DateTime, shownAfter As TimeSpan
        ' Records when the connection arrives, which marks the start of the request.
        Dim accepted = silent.AcceptTcpClientAsync().ContinueWith(Sub(t) requested = DateTime.Now)
        Cashier.Answer(Of CalculateDiscounts)(
            Sub(f)
                ' Time from the request to the cancel dialog appearing.
                shownAfter = DateTime.Now - requested
                Cashier.Click(f, "Cancel")
            End Sub)
        Try
            Dim sale = HostSale.Run(TwoItems & "button Calculate Discounts")

            StringAssert.Contains("CalculateDiscountsHook: False", sale.Output)
            ' With a 1-second delay, 0.9 allows for timing resolution while still proving the
            ' dialog did not appear at once.
            Assert.That(shownAfter, [Is].GreaterThan(TimeSpan.FromSeconds(0.9)))
        Finally
            ConnectorSettings.Current.SetValue("LoyaltyCustomUrl", url)
            silent.Stop()
        End Try
    End Sub

    <Test>
    Public Sub AutomatedProcessingStopsAtAnOrderDiscountOnAGiftCardSale()
        ' The response is built by hand, so no service is called: an order discount of 5 on a
        ' single gift-card-sale line.
        Dim cart As New CartResponseDto With {.OrderDiscount = 5, .Lines = New List(Of CartLineDto) From {New CartLineDto With {.ProductCode = "GIFTCARDSALE25"}},
            .AppliedPrices = New List(Of CartPriceDto), .AppliedDiscounts = New List(Of CartDiscountDto), .AppliedCoupons = New List(Of CartCouponDto)}
        Dim okEnabled = True
        Cashier.Press("OK")
        Cashier.Answer(Of DiscountsForm)(
            Sub(f)
                ' OK must be disabled, since automated processing cannot go on with this cart.
                okEnabled = f.Controls.Find("btnOK", True).Single().Enabled
                Cashier.Click(f, "Cancel")
            End Sub)

        ' Shown modally here. The queued answers close the message, then press Cancel.
        Using summary As New DiscountsForm With {.CalculatedCart = cart, .AutomatedProcessing = True}
            Assert.That(summary.ShowDialog(), [Is].EqualTo(DialogResult.Cancel))
        End Using

        Assert.That(okEnabled, [Is].False)
        StringAssert.Contains("Order level discounts are not supported", Cashier.Messages.Last())
    End Sub

    <Test>
    Public Sub TheOlderDialogsCalculateAnOrderAndKeepToTheTransactionsCoupons()
        ' Customer 1, two mugs and one T-shirt at list price.
        Dim order As New Order With {.CustomerId = 1}
        order.Lines.Add(New OrderLine With {.LookupCode = "100-1001", .ProductName = "Coffee Mug", .Quantity = 2, .Price = 8.99D})
        order.Lines.Add(New OrderLine With {.LookupCode = "100-2002", .ProductName = "T-Shirt", .Quantity = 1, .Price = 19.99D})
        Using calculation As New CalculateDiscountAsync
            calculation.Order = order
            calculation.CouponCodes = New List(Of String) From {"SAVE10", "SPRING5"}
            ' Discount rule 3 is excluded, and only rule 2 is reported in Info.
            calculation.ExcludedDiscountIds = New List(Of Integer) From {3}

            Assert.That(calculation.ShowDialog(), [Is].EqualTo(DialogResult.OK))
            ' Per-unit product discounts are 1.80 and 2.00. The order discount 3.24 is ten percent
            ' of 2 × (8.99 - 1.80) + (19.99 - 2.00) = 32.37, rounded.
            Assert.That(calculation.CalculatedOrder.Lines.Select(Function(l) l.ProductDiscount), [Is].EqualTo({1.8D, 2D}))
            Assert.That(calculation.CalculatedOrder.OrderDiscount, [Is].EqualTo(3.24D))
            Assert.That(calculation.Info.Discounts.Select(Function(d) d.Rule.Id), [Is].EqualTo({2}))
            ' Only coupon id 1 is applied. SPRING5 shows up as the single problem instead.
            Assert.That(calculation.Info.Coupons.Select(Function(c) c.Id), [Is].EqualTo({1}))
            Assert.That(calculation.Problems.Single().Message, [Is].EqualTo("Coupon SPRING5 is not valid today."))
        End Using

        ' Cleared so the selection form starts from an empty list of transaction coupons.
        HookUtils.CurrentCoupons.Clear()
        Cashier.Answer(Of CouponSelectionForm)(
            Sub(f)
                Cashier.Click(f, "Apply")
                Cashier.Click(f, "OK")
            End Sub)
        Using selection As New CouponSelectionForm
            selection.ShowDialog()
        End Using
        ' Apply then OK leaves SAVE10 as the transaction's only coupon.
        Assert.That(HookUtils.CurrentCoupons.Select(Function(c) c.Code), [Is].EqualTo({"SAVE10"}))
    End Sub
End Class
