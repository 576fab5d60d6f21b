Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J12 Loyalty Tender and the loyalty of a return (J5's return step), from the POS stand-in, against the central service's balances.</summary>
<TestFixture>
Public Class LoyaltyJobTests
    Inherits JobTests

    ''' <summary>Two mugs and a T-shirt: for a loyalty customer 27.37 after the calculator's discounts, earning 27 points and 0.55 loyalty dollars.</summary>
    Private Const Sale As String = "cashier 101 Alice Baker" & vbLf & "register 1" & vbLf & "item 100-1001 2" & vbLf & "item 100-2002 1" & vbLf
    ''' <summary>
    ''' Each button line ends in vbLf so the constants can be joined into one script.
    ''' </summary>
    Private Const FindCustomer As String = "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf
    Private Const LoyaltyTenderButton As String = "button LorlaVel.RMSComHooks.LoyaltyTenderHook" & vbLf

    ''' <summary>
    ''' Returns points first and dollars second; the tests compare and index the whole pair in that
    ''' order.
    ''' </summary>
    Private Shared Function Balances(ByVal accountNumber As String) As Decimal()
        Dim customer = HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber(accountNumber)
        Return {customer.LoyaltyPoints, customer.LoyaltyDollars}
    End Function

    ''' <summary>
    ''' Changes the customer's loyalty dollars straight on the service, outside any sale, returning
    ''' the service's reply; used to move a balance during a run and to put it back.
    ''' </summary>
    Private Shared Function Submit(ByVal accountNumber As String, ByVal dollars As Decimal) As List(Of OrderBalance)
        Return HookUtils.GetOrderProcessingWebService().SubmitBalances(ConnectorSettings.Current.DeviceKey, HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber(accountNumber).Id, Nothing,
                                                                       New List(Of OrderBalance) From {New OrderBalance With {.Action = OrderBalance.UpdateLoyaltyDollars, .Value = dollars}})
    End Function

    ''' <summary>Types the amount into the loyalty tender dialog and leaves the box; False when the dialog refuses it.</summary>
    Private Shared Function Enter(ByVal f As LoyaltyTender, ByVal amount As String) As Boolean
        f.Controls.Find("txtLoyaltyApplied", True).Single().Text = amount
        ' ValidateChildren runs the Validating handlers, so it returns False when the dialog
        ' cancels the typed amount.
        Return f.ValidateChildren()
    End Function

    Private Shared Function Text(ByVal f As Form, ByVal name As String) As String
        Return f.Controls.Find(name, True).Single().Text
    End Function

    <Test>
    Public Sub LoyaltyDollarsPayPartOfTheSaleAndTheServersBalanceDropsByThem()
        Dim before = Balances("C1001")
        ChooseCustomer("jane")
        ' tooMuch starts True so a handler that never ran fails the assertion.
        Dim shown As String() = Nothing, tooMuch = True
        Cashier.Answer(Of LoyaltyTender)(
            Sub(f)
                ' Captured as the dialog opens: both boxes show everything the customer holds,
                ' because that is less than the sale's total.
                shown = {Text(f, "txtLoyaltyAvailable"), Text(f, "txtLoyaltyApplied")}
                ' One dollar more than the customer holds, e.g. 11.00 against 10.00 held, must be
                ' refused.
                tooMuch = Enter(f, (before(1) + 1).ToString("0.00"))
                Enter(f, "5.00")
                Cashier.Click(f, "Apply")
            End Sub)

        ' Run stops at the end of the script, leaving the sale open with the loyalty tender
        ' applied but not yet finished.
        Dim run = HostSale.Run(Sale & FindCustomer & LoyaltyTenderButton)

        StringAssert.Contains("LoyaltyTenderHook: True", run.Output)
        Assert.That(shown, [Is].EqualTo({before(1).ToString("0.00"), before(1).ToString("0.00")}), "all that the customer holds, less than the total")
        Assert.That(tooMuch, [Is].False, "more than the customer holds")
        StringAssert.Contains("Loyalty", run.StatusHtml)
        Assert.That(Balances("C1001"), [Is].EqualTo(before), "nothing submitted before the run ends")

        ' Continues the same open sale, so the cash tender ends it and the loyalty change is
        ' submitted.
        run.RunLines({"tender Cash"}, Nothing)

        Dim sold = run.Completed.Single()
        Assert.That(sold.Tenders.Select(Function(t) Tuple.Create(t.Description, t.AmountIn)).First(), [Is].EqualTo(Tuple.Create("Loyalty", 5D)))
        ' Points gain the 27 earned; dollars drop by the 5 spent and gain the 0.55 earned, e.g.
        ' 10.00 held becomes 5.55.
        Assert.That(Balances("C1001"), [Is].EqualTo({before(0) + 27, before(1) - 5 + 0.55D}))
    End Sub

    <Test>
    Public Sub TheServiceRefusesLoyaltyDollarsTheCustomerNoLongerHoldsAndTheSaleStillEnds()
        Dim before = Balances("C1002")
        ChooseCustomer("john")
        ' Applies without typing, so the amount applied is the default of everything the customer
        ' holds.
        Cashier.Answer(Of LoyaltyTender)(Sub(f) Cashier.Click(f, "Apply"))
        Dim run = HostSale.Run(Sale & FindCustomer & LoyaltyTenderButton)
        ' The customer spends part of them elsewhere before this run ends.
        Submit("C1002", -1)
        ' Answers the message shown when the service refuses the submission.
        Cashier.Press("OK")
        Try
            run.RunLines({"tender Cash"}, Nothing)

            StringAssert.Contains("were not submitted", Cashier.Messages.Last())
            StringAssert.Contains("holds", Cashier.Messages.Last())
            ' The sale still ends with the loyalty tender at its full original amount even though
            ' the service refused it.
            Assert.That(run.Completed.Single().Tenders.First().AmountIn, [Is].EqualTo(before(1)))
            ' Only the 1 taken outside the sale is gone; neither the spend nor the earned points
            ' reached the service.
            Assert.That(Balances("C1002"), [Is].EqualTo({before(0), before(1) - 1}))
        Finally
            ' Runs even when an assertion fails, giving the dollar back so later tests see the
            ' same starting balance.
            Submit("C1002", 1)
        End Try
    End Sub

    <Test>
    Public Sub AReturnTakesBackUpToTheLoyaltyTheSaleEarned()
        ChooseCustomer("jane")
        Dim run = HostSale.Run(Sale & FindCustomer & "tender Cash")
        ' Read after the sale ends, so it already includes the 27 points and 0.55 dollars that
        ' this sale earned.
        Dim before = Balances("C1001")
        Dim shown As String() = Nothing
        Cashier.Answer(Of LoyaltyReturnForm)(
            Sub(f)
                shown = {Text(f, "txtPointsAccrued"), Text(f, "txtPointsReturned"), Text(f, "txtDollarsReturned")}
                ' An out-of-range value is refused with the message checked below; the form stays
                ' open so the second value can be entered.
                f.Controls.Find("txtPointsReturned", True).Single().Text = "99999999999"
                Cashier.Click(f, "OK")
                f.Controls.Find("txtPointsReturned", True).Single().Text = "20"
                Cashier.Click(f, "OK")
            End Sub)
        ' Answers the message box raised by the refused value.
        Cashier.Press("OK")

        run.RunLines({"recall " & run.Completed.Single().TransactionNumber & " 1", "tender Cash"}, Nothing)

        Assert.That(shown, [Is].EqualTo({"27", "27", "0.55"}))
        StringAssert.Contains("Points returned must be an integer number between 0 and 27", Cashier.Messages.Last())
        StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: True", run.Output)
        Assert.That(run.Completed.Last().TransactionType, [Is].EqualTo(2))
        ' Points drop by the 20 chosen, while dollars drop by the full 0.55 the sale earned.
        Assert.That(Balances("C1001"), [Is].EqualTo({before(0) - 20, before(1) - 0.55D}))
    End Sub

    <Test>
    Public Sub AReturnOfASaleThatEarnedNothingOpensNoFormAndTakesItsRefundInLoyaltyDollarsWithinTheTotal()
        ' No customer is on the sale, so it earns nothing and its return opens no loyalty return
        ' form.
        Dim run = HostSale.Run(Sale & "tender Cash")
        Dim before = Balances("C1001")
        ChooseCustomer("jane")
        ' Both start True so the assertion fails if the dialog was never shown.
        Dim positive = True, beyondTotal = True
        Cashier.Answer(Of LoyaltyTender)(
            Sub(f)
                ' On a return a positive amount is refused, as is a refund larger than the
                ' return's total; -5.00 is accepted.
                positive = Enter(f, "5.00")
                beyondTotal = Enter(f, "-1000.00")
                Enter(f, "-5.00")
                Cashier.Click(f, "Apply")
            End Sub)

        ' Split on vbLf turns the joined text, whose constants each end in vbLf, into one script
        ' line per step.
        run.RunLines(("recall " & run.Completed.Single().TransactionNumber & " 1" & vbLf & FindCustomer & LoyaltyTenderButton & "tender Cash").Split(CChar(vbLf)), Nothing)

        Assert.That({positive, beyondTotal}, [Is].EqualTo({False, False}))
        Dim returned = run.Completed.Last()
        ' Cash covers the rest, so the two tenders add up to the total: -5 + (Total + 5) = Total.
        Assert.That(returned.Tenders.Select(Function(t) Tuple.Create(t.Description, t.AmountIn)), [Is].EqualTo({Tuple.Create("Loyalty", -5D), Tuple.Create("Cash", returned.Total + 5)}))
        ' The refund raises the customer's dollars by 5 and leaves points unchanged.
        Assert.That(Balances("C1001"), [Is].EqualTo({before(0), before(1) + 5}))
    End Sub
End Class
