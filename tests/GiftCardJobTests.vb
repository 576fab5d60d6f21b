Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.POSConnector.RMS.Dialogs
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J15, J16, J7: the gift-card buttons and the tender's card lines from the POS stand-in; the gift-card dialogs against the central service's cards.</summary>
<TestFixture>
Public Class GiftCardJobTests
    Inherits JobTests

    ''' <summary>Enters the card in the open gift-card dialog (and the amount, when given) and presses Submit.</summary>
    Private Shared Sub Submit(ByVal card As String, Optional ByVal amount As String = Nothing)
        ' Waits until the card field is enabled, so nothing is typed into a form still busy with
        ' the previous card.
        Cashier.Answer(Of GiftCardForm)(
            Sub(f)
                f.Controls.Find("txtCardNumber", True).Single().Text = card
                ' Amounts are given only for redemptions. Balance checks pass none.
                If amount IsNot Nothing Then f.Controls.Find("txtAmount", True).Single().Text = amount
                Cashier.Click(f, "Submit")
            End Sub,
            Function(f) f.Controls.Find("txtCardNumber", True).Single().Enabled)
    End Sub

    Private Shared Function Balance(ByVal card As String) As Decimal
        ' A Check request reads the balance without changing it, so it can verify what other
        ' actions left.
        Return HookUtils.GetOrderProcessingWebService().ProcessGiftCard(New GiftCardRequest(card) With {.Action = GiftCardAction.Check}).CardBalance
    End Function

    <Test>
    Public Sub BalanceCheckRefusesAnUnknownCardAndShowsTheBalanceOfAKnownOne()
        Dim shown As String = Nothing
        ' The unknown card raises a message box, answered by the OK after it.
        Submit("6006999999999")
        Cashier.Press("OK")
        Submit(";6006000000100=4912?")
        ' This answer waits until the amount box is visible, which is where the balance appears.
        Cashier.Answer(Of GiftCardForm)(
            Sub(f)
                shown = f.Controls.Find("txtAmount", True).Single().Text
                Cashier.Click(f, "Done")
            End Sub,
            Function(f) f.Controls.Find("txtAmount", True).Single().Visible)

        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.GiftCardBalanceHook")

        StringAssert.Contains("Unknown gift card 6006999999999", Cashier.Messages.Last())
        ' Compared with 50 formatted as currency, so it follows the machine's current culture.
        Assert.That(shown, [Is].EqualTo(50D.ToString("C")))
        StringAssert.Contains("GiftCardBalanceHook: True", sale.Output)
    End Sub

    <Test>
    Public Sub WithGiftCardsOffForTheRegisterTheBalanceButtonShowsTheNotice()
        ' Switches to a register whose gift processing is off. It is restored in Finally because
        ' ConnectorSettings.Current is shared.
        ConnectorSettings.Current.SetValue("DeviceKey", "HARBOR-STORE14-REG1")
        Try
            Cashier.Press("OK")

            Dim sale = HostSale.Run(Cashier101 & "button LorlaVel.RMSComHooks.GiftCardBalanceHook")

            StringAssert.Contains("Gift processing is not enabled", Cashier.Messages.Last())
            ' The hook still returns True after showing the notice.
            StringAssert.Contains("GiftCardBalanceHook: True", sale.Output)
        Finally
            ConnectorSettings.Current.SetValue("DeviceKey", "HARBOR-STORE12-REG1")
        End Try
    End Sub

    <Test>
    Public Sub GiftCardTenderTogglesTheTransactionsFlagShownInTheStatusWindow()
        Dim once = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook")
        ' Two separate sales: one press turns the gift-card flag on, and a second press turns it
        ' off again.
        Dim twice = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook")

        StringAssert.Contains("GiftCardTenderHook: True", once.Output)
        StringAssert.Contains("Gift Card", once.StatusHtml)
        StringAssert.DoesNotContain("Gift Card", twice.StatusHtml)
    End Sub

    <Test>
    Public Sub RedeemingMoreThanTheBalanceIsRefusedAndLeavesTheBalance()
        ' The card holds 40.00, so 45.00 is refused. 15.00 then succeeds and leaves 25.00.
        Submit("6006000000200", "45.00")
        Cashier.Press("OK")
        Submit("6006000000200", "15.00")
        Cashier.Press("OK")
        Cashier.Answer(Of GiftCardForm)(Sub(f) Cashier.Click(f, "Done"), Function(f) f.Controls.Find("btnOK", True).Single().Enabled)

        ' The dialog is shown directly in Redeem mode, outside any sale. The answers queued above
        ' drive it.
        Using f As New GiftCardForm With {.Action = GiftCardForm.GiftCardFormAction.Redeem}
            f.ShowDialog()
        End Using

        ' The refusal is the second-to-last message and the confirmation the last.
        StringAssert.Contains("balance of only 40.00", Cashier.Messages(Cashier.Messages.Count - 2))
        StringAssert.Contains("balance 25.00", Cashier.Messages.Last())
        Assert.That(Balance("6006000000200"), [Is].EqualTo(25D))
    End Sub

    ''' <summary>The Tender and TenderEnd hook results and whether the sale ended.</summary>
    Private Shared Function Hooks(ByVal sale As POS.SaleRunner) As String
        ' Keeps output lines that start with "Tender" and turns each into its first word, an
        ' equals sign and its last word, such as "TenderEnd=True". The completed-sale count is
        ' appended.
        Return String.Join(" ", sale.Output.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("Tender")).Select(Function(l) l.Split(" "c)(0) & "=" & l.Split(" "c).Last())) & " sold " & sale.Completed.Count
    End Function

    <Test>
    Public Sub ASoldCardIsActivatedAtTenderEndBeforeTheGiftCardTenderRedeemsTheTotal()
        Dim shown As New List(Of String)
        ' Three cards are tried in turn: the sold card is activated, the unknown card leaves the
        ' step unchanged, and the third card redeems the total.
        Cashier.Answer(Of GiftCardProcessing)(
            Sub(f)
                Dim card = f.Controls.OfType(Of TextBox)().Single()
                For Each number In {"6006000000001", "6006999999999", "6006000000300"}
                    ' The label is read before each submit, so the list records the step shown at
                    ' that moment.
                    shown.Add(f.Controls.OfType(Of Label)().Single().Text)
                    card.Text = number
                    Cashier.Click(f, "Submit")
                Next
                ' The list box lines follow. Six entries in all means three labels and three list
                ' lines.
                shown.AddRange(f.Controls.OfType(Of ListBox)().Single().Items.Cast(Of String)())
                Cashier.Click(f, "Close")
            End Sub)

        ' The last field of the item line sets the price, 25.00.
        Dim sale = HostSale.Run(Cashier101 & "item GIFTCARDSALE 1 25.00" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook" & vbLf & "tender Gift Card")

        Assert.That(Hooks(sale), [Is].EqualTo("Tender=True TenderEnd=True sold 1"))
        StringAssert.StartsWith("1 of 2: Activate 25.00", shown(0))
        StringAssert.StartsWith("2 of 2: Redeem 25.00", shown(1))
        StringAssert.StartsWith("2 of 2: Redeem 25.00", shown(2))
        StringAssert.Contains("Unknown gift card 6006999999999", shown(4))
        Assert.That(shown.Count, [Is].EqualTo(6))
        Dim activated = HookUtils.GetOrderProcessingWebService().ProcessGiftCard(New GiftCardRequest("6006000000001") With {.Action = GiftCardAction.Check})
        Assert.That({activated.Success, activated.CardBalance}, [Is].EqualTo({True, 25D}))
        ' Redeeming 25.00 left 5.00 on the paying card.
        Assert.That(Balance("6006000000300"), [Is].EqualTo(5D))
    End Sub

    <Test>
    Public Sub ACardSoldForNothingOrMoreThanOneCardCancelsTheTenderUnlessMultipleCardsAreOn()
        Dim refused As New List(Of String)
        ' Off for the three refused sales, each of which queues an OK for its message.
        HookUserSettings.Current.EnableMultipleGiftCards = False
        ' The three refused sales are: a card with no price, a card with a second gift-card line,
        ' and one line of quantity two.
        For Each lines In {"item GIFTCARDSALE 1", "item GIFTCARDSALE 1 10.00" & vbLf & "item GIFTCARDINC 1 5.00", "item GIFTCARDSALE 2 10.00"}
            Cashier.Press("OK")
            refused.Add(Hooks(HostSale.Run(Cashier101 & lines & vbLf & "tender Cash")))
        Next
        Dim shown As String = Nothing
        ' Queued for the run with multiple cards on, where the processing form opens.
        Cashier.Answer(Of GiftCardProcessing)(
            Sub(f)
                shown = f.Controls.OfType(Of Label)().Single().Text
                Cashier.Click(f, "Close")
            End Sub)
        HookUserSettings.Current.EnableMultipleGiftCards = True
        Dim multiple As POS.SaleRunner
        Try
            multiple = HostSale.Run(Cashier101 & "item GIFTCARDSALE 2 10.00" & vbLf & "tender Cash")
        Finally
            ' Reset in Finally because HookUserSettings.Current is shared with later tests.
            HookUserSettings.Current.EnableMultipleGiftCards = False
        End Try

        Assert.That(refused, [Is].All.EqualTo("Tender=False sold 0"))
        ' The first case gives the zero-dollar message. The last two give the one-card message.
        StringAssert.Contains("zero dollar", Cashier.Messages(Cashier.Messages.Count - 3))
        Assert.That(Cashier.Messages.Skip(Cashier.Messages.Count - 2), [Is].All.EqualTo("You may only sell or return one gift card per transaction."))
        Assert.That(Hooks(multiple), [Is].EqualTo("Tender=True TenderEnd=True sold 1"))
        StringAssert.StartsWith("1 of 2: Activate 10.00", shown)
    End Sub

    <Test>
    Public Sub AReturnedCardIsTakenOffTheCardInTheGiftCardDialogWhoseCancelCancelsTheTender()
        Dim amount As String = Nothing
        ' The first tender opens the gift-card dialog with the returned amount, and cancelling it
        ' cancels that tender.
        Cashier.Answer(Of GiftCardForm)(
            Sub(f)
                amount = f.Controls.Find("txtAmount", True).Single().Text
                Cashier.Click(f, "Cancel")
            End Sub)
        ' The second tender submits the card, and the OK answers the message that follows.
        Submit("6006000000400")
        Cashier.Press("OK")

        ' Quantity -1 makes the line a returned card. Cash is tendered twice because the first
        ' tender is cancelled.
        Dim sale = HostSale.Run(Cashier101 & "item GIFTCARDSALE -1 25.00" & vbLf & "tender Cash" & vbLf & "tender Cash")

        Assert.That(Hooks(sale), [Is].EqualTo("Tender=False Tender=True TenderEnd=True sold 1"))
        Assert.That(amount, [Is].EqualTo("25.00"))
        ' The card's balance ends at zero after the 25.00 return.
        Assert.That(Balance("6006000000400"), [Is].EqualTo(0D))
    End Sub
End Class
