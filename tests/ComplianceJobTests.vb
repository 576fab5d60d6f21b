Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.Controls
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.OrderProcessing

''' <summary>J5 Tender, its compliance step: a shipped sale from the POS stand-in, the dialogs answered by the test.</summary>
<TestFixture>
Public Class ComplianceJobTests
    Inherits JobTests

    ''' <summary>
    ''' Both answers that ShipToOakland queues match on this text, so changing it changes which
    ''' entry each one picks.
    ''' </summary>
    Private Const Oakland As String = "88 Grand Avenue Oakland, CA 94612"

    ''' <summary>Answers the shipping dialog with Jane Doe's Oakland address.</summary>
    Friend Shared Sub ShipToOakland()
        ' The address answer is queued before the service answer because Cashier only takes the
        ' first queued answer, and only once the top visible form fits it.
        ShippingJobTests.PickAddress(Oakland)
        ShippingJobTests.ChooseService(Oakland, "Ground")
    End Sub

    ''' <summary>A coffee mug, which may not go to California, shipped to Jane Doe (ShipToOakland), then the tender.</summary>
    Private Shared Function MugToOakland(ByVal privileges As String) As POS.SaleRunner
        ' This blocks while the host's dialogs are open, so every answer a test needs must be
        ' queued before the call. The caller's privileges text is used as given.
        Return HostSale.Run("cashier 101 Alice Baker" & vbLf & "privileges " & privileges & vbLf & "customer C1001" & vbLf & "item 100-1001 1" & vbLf & "button Shipping" & vbLf & "tender Cash")
    End Function

    ''' <summary>
    ''' This searches all nested controls. Single throws when no control or more than one control
    ''' has the name, so a renamed control fails the test rather than being skipped.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    <Test>
    Public Sub AShipOrderToAStateAProductMayNotGoToIsStoppedAndCancelBlocksTheTender()
        ' canChangeLevel starts True, so the False check at the end passes only if the alert
        ' answer actually ran and read the button.
        Dim failure = "", issue = "", rule = "", canChangeLevel = True
        ShipToOakland()
        Cashier.Answer(Of ComplianceAlertDialog)(
            Sub(f)
                ' ListBox.Text is the selected item's text, so this relies on the alert opening
                ' with its failure selected.
                failure = Find(Of ListBox)(f, "lbFailures").Text
                canChangeLevel = Find(Of Button)(f, "btnLevel").Visible
                Cashier.Click(f, "Details...")
            End Sub)
        Cashier.Answer(Of ComplianceDetails)(
            Sub(f)
                issue = Find(Of ListBox)(f, "lbIssues").Text
                rule = Find(Of TextBox)(f, "txtRule").Text
                Cashier.Click(f, "Close")
            End Sub)
        ' When Details closes, the same alert is the top form again, and this second alert answer
        ' cancels it.
        Cashier.Answer(Of ComplianceAlertDialog)(Sub(f) Cashier.Click(f, "Cancel"))

        ' The script passes "11" as its privileges. The assertion message below calls this a
        ' cashier without the override.
        Dim sale = MugToOakland("11")

        StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: False", sale.Output)
        Assert.That(sale.Completed, [Is].Empty)
        ' The values were copied out inside the answers and are checked here, so each answer only
        ' records and clicks.
        Assert.That({failure, issue}, [Is].EqualTo({"Products that may not be shipped to CA.", "Coffee Mug (CA-PROP65)"}))
        StringAssert.Contains("Proposition 65", rule)
        Assert.That(canChangeLevel, [Is].False, "a cashier without the override")
    End Sub

    <Test>
    Public Sub AManagerRaisesTheLevelAndRetryLetsTheOrderThrough()
        Dim highest As Decimal
        ShipToOakland()
        ' Only two answers are queued. If the alert came back after the settings dialog's OK, no
        ' answer would fit it, and after 10 seconds it would be closed and reported as unexpected
        ' in teardown.
        Cashier.Answer(Of ComplianceAlertDialog)(Sub(f) Cashier.Click(f, "Compliance Settings..."))
        Cashier.Answer(Of ComplianceSettings)(
            Sub(f)
                Dim level = Find(Of NumericUpDown)(f, "nudLevel")
                ' The spinner's maximum must equal the manager override level setting.
                highest = level.Maximum
                ' A NumericUpDown throws ArgumentOutOfRangeException for a value outside Minimum
                ' to Maximum, so 2 must be within the range this dialog allows.
                level.Value = 2
                Cashier.Click(f, "OK")
            End Sub)

        Dim sale = MugToOakland("9 11")

        StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: True", sale.Output)
        Assert.That(highest, [Is].EqualTo(RMSConnectorSettings.Current.ManagerComplianceOverrideLevel))
        Dim trx As Transaction = Nothing, order As Order = Nothing, info As OrderInfo = Nothing
        ' LoadOrderData fills trx, order and info through its ByRef arguments. Single fails unless
        ' exactly one sale completed.
        HookUtils.LoadOrderData(sale.Completed.Single().TransactionNumber, trx, order, info)
        Assert.That({order.ComplianceLevel, order.ShippingAddress.City, order.Lines.First().LookupCode}, [Is].EqualTo({2, "Oakland", "100-1001"}))
    End Sub

    <Test>
    Public Sub AddressesTheServiceCorrectsAreAcceptedAndSavedOnTheCustomerRecord()
        Dim warnings As New List(Of String)
        ' The first dialog of this sale is a message box, answered Yes.
        Cashier.Press("Yes") ' no ship-to address: the billing address
        ShippingJobTests.ChooseService("9 Harbor Way Tacoma, OR 98402", "Ground")
        ' There are two identical answers: the first records the shipping-address warning and the
        ' second the billing-address warning, in the order checked below.
        For i = 1 To 2
            Cashier.Answer(Of AddressSuggest)(
                Sub(f)
                    ' CRLF is replaced before lone LF, so each CRLF becomes one space, not two.
                    warnings.Add(Find(Of Label)(f, "lblWarning").Text & " " & Find(Of TextBox)(f, "txtProposedAddress").Text.Replace(vbCrLf, " ").Replace(vbLf, " "))
                    ' Ticking cbUpdateCustomer is what the customer-record check below depends on.
                    Find(Of CheckBox)(f, "cbUpdateCustomer").Checked = True
                    Cashier.Click(f, "Accept")
                End Sub)
        Next
        ' Next time the shipping dialog lists the saved address.
        ShippingJobTests.ChooseService("9 Harbor Way Tacoma, WA 98402", "Ground")

        ' The second sale for C1004 stops after Shipping without a tender, so only the first
        ' completes, which is why Single is used below.
        Dim sale = HostSale.Run("cashier 101 Alice Baker" & vbLf & "privileges 11" & vbLf & "customer C1004" & vbLf & "item 100-3003 1" & vbLf & "button Shipping" & vbLf & "tender Cash" & vbLf &
                                "customer C1004" & vbLf & "item 100-3003 1" & vbLf & "button Shipping")

        StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: True", sale.Output)
        Assert.That(warnings, [Is].EqualTo({"Shipping address is invalid for the order. 9 Harbor Way Tacoma, WA  98402",
                                            "Billing address is invalid for the order. 9 Harbor Way Tacoma, WA  98402"}))
        Assert.That(HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber("C1004").State, [Is].EqualTo("WA"))
        Assert.That(sale.Completed.Single().Shipping.Address.ToString(), [Is].EqualTo("Tom Lee, 9 Harbor Way, Tacoma, WA 98402"))
    End Sub

    <Test>
    Public Sub ACashierCannotGoPastItsOverrideLevelAndACancelledSettingsDialogLeavesTheAlertOpen()
        Dim cashierMayChange = True
        ShipToOakland()
        Cashier.Answer(Of ComplianceAlertDialog)(
            Sub(f)
                Dim level = Find(Of Button)(f, "btnLevel")
                ' This is False only when the level button is shown but disabled.
                cashierMayChange = Not level.Visible OrElse level.Enabled
                Cashier.Click(f, "Cancel")
            End Sub)
        ' The setting is shared through RMSConnectorSettings.Current. Finally restores it even
        ' when the sale throws, so later tests start with it off.
        RMSConnectorSettings.Current.SetValue("CashierOverrideCompliance", True)
        Dim cashierSale As POS.SaleRunner
        Try
            cashierSale = MugToOakland("11")
        Finally
            RMSConnectorSettings.Current.SetValue("CashierOverrideCompliance", False)
        End Try

        ShipToOakland()
        Cashier.Answer(Of ComplianceAlertDialog)(Sub(f) Cashier.Click(f, "Compliance Settings..."))
        Cashier.Answer(Of ComplianceSettings)(
            Sub(f)
                Find(Of NumericUpDown)(f, "nudLevel").Value = 2
                ' Cancel discards the level change, and the alert stays open for the next queued
                ' answer.
                Cashier.Click(f, "Cancel")
            End Sub)
        Cashier.Answer(Of ComplianceAlertDialog)(Sub(f) Cashier.Click(f, "Cancel"))
        Dim managerSale = MugToOakland("9 11")

        Assert.That(cashierMayChange, [Is].False, "the level button, shown for the cashier's override level 1")
        For Each sale In {cashierSale, managerSale}
            StringAssert.Contains("Tender hook LorlaVel.RMSComHooks.TenderHook: False", sale.Output)
            Assert.That(sale.Completed, [Is].Empty)
        Next
    End Sub

    ''' <summary>
    ''' The dialog is shown directly here, with no sale.
    ''' </summary>
    <Test>
    Public Sub TheOlderAlertOffersBypassToAManagerOnly()
        Dim problems As New List(Of ComplianceProblemReport) From {New ComplianceProblemReport With {.Message = "Products that may not be shipped to CA."}}
        Dim shown As New List(Of String)
        For Each manager In {False, True}
            ' The answer is queued before ShowDialog, which blocks until the dialog closes.
            Cashier.Answer(Of ComplianceErrorDialog)(
                Sub(f)
                    Dim failures = Find(Of ListBox)(f, "lbFailures")
                    shown.Add(failures.GetItemText(failures.Items(0)))
                    ' Bypass is clicked only when its button is visible, so each dialog's result
                    ' shows which button it offered.
                    Cashier.Click(f, If(Find(Of Button)(f, "btnBypass").Visible, "Bypass", "Cancel"))
                End Sub)
            Using alert As New ComplianceErrorDialog With {.ComplianceProblems = problems, .IsManager = manager}
                ' A manager's Bypass must close the dialog with Ignore. Anyone else's Cancel
                ' closes it with Cancel.
                Assert.That(alert.ShowDialog(), [Is].EqualTo(If(manager, DialogResult.Ignore, DialogResult.Cancel)))
            End Using
        Next
        Assert.That(shown, [Is].EqualTo({problems(0).Message, problems(0).Message}))
    End Sub
End Class
