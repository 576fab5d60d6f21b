Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J15, J16: the gift-card buttons from the POS stand-in; the gift-card dialog against the central service's cards.</summary>
<TestFixture>
Public Class GiftCardJobTests
    Private Const Cashier101 As String = "cashier 101 Alice Baker" & vbLf & "register 1" & vbLf

    ''' <summary>Enters the card in the open gift-card dialog (and the amount, when given) and presses Submit.</summary>
    Private Shared Sub Submit(ByVal card As String, Optional ByVal amount As String = Nothing)
        Cashier.Answer(Of GiftCardForm)(
            Sub(f)
                f.Controls.Find("txtCardNumber", True).Single().Text = card
                If amount IsNot Nothing Then f.Controls.Find("txtAmount", True).Single().Text = amount
                Cashier.Click(f, "Submit")
            End Sub,
            Function(f) f.Controls.Find("txtCardNumber", True).Single().Enabled)
    End Sub

    Private Shared Function Balance(ByVal card As String) As Decimal
        Return HookUtils.GetOrderProcessingWebService().ProcessGiftCard(New GiftCardRequest(card) With {.Action = GiftCardAction.Check}).CardBalance
    End Function

    <SetUp>
    Public Sub LoyaltyOn()
        RMSConnectorSettings.Current.NoLoyaltyProcessing = False
        HookUtils.CompletingTransaction = False
        Cashier.Watch()
    End Sub

    <TearDown>
    Public Sub EveryDialogAnswered()
        Assert.That(Cashier.Pending(), [Is].EqualTo(0), "dialogs that did not open")
        Assert.That(Cashier.Unexpected, [Is].Empty, "dialogs that were not expected")
    End Sub

    <Test>
    Public Sub BalanceCheckRefusesAnUnknownCardAndShowsTheBalanceOfAKnownOne()
        Dim shown As String = Nothing
        Submit("6006999999999")
        Cashier.Press("OK")
        Submit(";6006000000100=4912?")
        Cashier.Answer(Of GiftCardForm)(
            Sub(f)
                shown = f.Controls.Find("txtAmount", True).Single().Text
                Cashier.Click(f, "Done")
            End Sub,
            Function(f) f.Controls.Find("txtAmount", True).Single().Visible)

        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.GiftCardBalanceHook")

        StringAssert.Contains("Unknown gift card 6006999999999", Cashier.Messages.Last())
        Assert.That(shown, [Is].EqualTo(50D.ToString("C")))
        StringAssert.Contains("GiftCardBalanceHook: True", sale.Output)
    End Sub

    <Test>
    Public Sub WithGiftCardsOffForTheRegisterTheBalanceButtonShowsTheNotice()
        ConnectorSettings.Current.SetValue("DeviceKey", "HARBOR-STORE14-REG1")
        Try
            Cashier.Press("OK")

            Dim sale = HostSale.Run(Cashier101 & "button LorlaVel.RMSComHooks.GiftCardBalanceHook")

            StringAssert.Contains("Gift processing is not enabled", Cashier.Messages.Last())
            StringAssert.Contains("GiftCardBalanceHook: True", sale.Output)
        Finally
            ConnectorSettings.Current.SetValue("DeviceKey", "HARBOR-STORE12-REG1")
        End Try
    End Sub

    <Test>
    Public Sub GiftCardTenderTogglesTheTransactionsFlagShownInTheStatusWindow()
        Dim once = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook")
        Dim twice = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook" & vbLf & "button LorlaVel.RMSComHooks.GiftCardTenderHook")

        StringAssert.Contains("GiftCardTenderHook: True", once.Output)
        StringAssert.Contains("Gift Card", once.StatusHtml)
        StringAssert.DoesNotContain("Gift Card", twice.StatusHtml)
    End Sub

    <Test>
    Public Sub RedeemingMoreThanTheBalanceIsRefusedAndLeavesTheBalance()
        Submit("6006000000200", "45.00")
        Cashier.Press("OK")
        Submit("6006000000200", "15.00")
        Cashier.Press("OK")
        Cashier.Answer(Of GiftCardForm)(Sub(f) Cashier.Click(f, "Done"), Function(f) f.Controls.Find("btnOK", True).Single().Enabled)

        Using f As New GiftCardForm With {.Action = GiftCardForm.GiftCardFormAction.Redeem}
            f.ShowDialog()
        End Using

        StringAssert.Contains("balance of only 40.00", Cashier.Messages(Cashier.Messages.Count - 2))
        StringAssert.Contains("balance 25.00", Cashier.Messages.Last())
        Assert.That(Balance("6006000000200"), [Is].EqualTo(25D))
    End Sub
End Class
