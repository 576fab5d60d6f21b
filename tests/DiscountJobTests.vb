Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks

''' <summary>J9 Calculate Discounts and J13 Apply Coupon from the POS stand-in; the calculator's rules.</summary>
<TestFixture>
Public Class DiscountJobTests
    ''' <summary>Two mugs and a T-shirt; the loyalty customer Jane Doe chosen through Find Customer.</summary>
    Private Const JanesSale As String = "cashier 101 Alice Baker" & vbLf & "register 1" & vbLf & "item 100-1001 2" & vbLf & "item 100-2002 1" & vbLf &
        "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf

    <SetUp>
    Public Sub LoyaltyOn()
        RMSConnectorSettings.Current.NoLoyaltyProcessing = False
        RMSConnectorSettings.Current.SetValue("ShowPOSConnectorOnInitializeTransaction", False)
        RMSConnectorSettings.Current.SetValue("DelayLoyaltyCalculationCancelDialog", False)
        HookUtils.CompletingTransaction = False
        Cashier.Watch()
        Cashier.Answer(Of CustomerView)(
            Sub(f)
                f.Controls.OfType(Of TextBox)().Single().Text = "jane"
                Cashier.Click(f, "Find")
                Cashier.Click(f, "Select")
            End Sub)
    End Sub

    <TearDown>
    Public Sub EveryDialogAnswered()
        Assert.That(Cashier.Pending(), [Is].EqualTo(0), "dialogs that did not open")
        Assert.That(Cashier.Unexpected, [Is].Empty, "dialogs that were not expected")
    End Sub

    Private Shared Function Shown(ByVal form As Form, ByVal name As String) As String
        Return form.Controls.Find(name, True).Single().Text
    End Function

    ''' <summary>Types the code in the open Apply Coupons dialog and applies it.</summary>
    Private Shared Sub TypeCoupon(ByVal code As String)
        Cashier.Answer(Of ApplyCoupons)(
            Sub(f)
                f.Controls.Find("codeTextBox", True).Single().Text = code
                Cashier.Click(f, "Apply")
            End Sub)
    End Sub

    ''' <summary>Presses OK in Apply Coupons once it lists that many coupons.</summary>
    Private Shared Sub AcceptCoupons(ByVal count As Integer)
        Cashier.Answer(Of ApplyCoupons)(Sub(f) Cashier.Click(f, "OK"),
                                        Function(f) DirectCast(f.Controls.Find("lbApplied", True).Single(), ListBox).Items.Count = count AndAlso f.Controls.Find("codeTextBox", True).Single().Enabled)
    End Sub

    <Test>
    Public Sub CalculateDiscountsShowsTheDiscountsPointsAndCouponOfTheSale()
        TypeCoupon("SAVE10")
        AcceptCoupons(1)
        Dim summary As String = Nothing
        Cashier.Answer(Of DiscountsForm)(
            Sub(f)
                summary = String.Join(vbLf, {"tbPricing", "tbDiscount", "tbLoyalty", "tbAppliedCoupons"}.Select(Function(name) Shown(f, name)))
                Cashier.Click(f, "OK")
            End Sub)

        Dim sale = HostSale.Run(JanesSale & "button LorlaVel.RMSComHooks.ApplyCouponHook" & vbLf & "button Calculate Discounts")

        StringAssert.Contains("CalculateDiscountsHook: True", sale.Output)
        For Each line In {"Applied Price: Summer T-Shirt Price (SUMMER-TEE)", "Applied Discount: 20% off Coffee Mugs (MUG20)", "Applied Discount: $5 off $30 for members (MEMBER5)",
                          "Will accrue 24 Harbor Points", "Will accrue 0.49 Reward Dollars", "Applied Coupon: Ten Percent Off (SAVE10)"}
            StringAssert.Contains(line, summary)
        Next
    End Sub
End Class
