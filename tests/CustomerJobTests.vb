Imports System.Windows.Forms
Imports NUnit.Framework
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks

''' <summary>J3, J4, J8, J11, J14, J21: the transaction's start and the loyalty customer, from the POS stand-in.</summary>
<TestFixture>
Public Class CustomerJobTests
    Inherits JobTests

    <Test>
    Public Sub NewTransactionRegistersTheRegisterAndOpensFindCustomer()
        ' Turned on so that starting the transaction opens the customer view by itself. No script
        ' line presses a customer button here.
        RMSConnectorSettings.Current.SetValue("ShowPOSConnectorOnInitializeTransaction", True)
        ' The answer is queued ahead of time because the dialog only opens while HostSale.Run
        ' plays the script.
        ChooseCustomer("Smith")

        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 1")

        ' Both hooks report True from the transaction's start, before any button is pressed.
        StringAssert.Contains("StartPOS hook LorlaVel.RMSComHooks.StartPOSHook: True", sale.Output)
        StringAssert.Contains("InitializeTransaction hook LorlaVel.RMSComHooks.InitializeTransactionHook: True", sale.Output)
        Assert.That(CustomerView.Registered)
        Assert.That(LorlaVel.POSConnector.RMS.RMSHelpers.CurrentDevice.StoreId, [Is].EqualTo(12))
        ' The customer picked through the "Smith" search lands on the transaction.
        Assert.That(sale.Session.Transaction.Customer.AccountNumber, [Is].EqualTo("C1002"))
    End Sub

    <Test>
    Public Sub FindCustomerPutsTheCustomerOnTheSaleAndInTheStatusWindow()
        ChooseCustomer("jane")

        Dim sale = HostSale.Run(Cashier101 & "item 100-1001 1" & vbLf & "button LorlaVel.RMSComHooks.FindCustomerHook")

        ' "jane" resolves to account C1001, which is not the C1002 of the "Smith" search.
        Assert.That(sale.Session.Transaction.Customer.AccountNumber, [Is].EqualTo("C1001"))
        StringAssert.Contains("Jane Doe", sale.StatusHtml)
        StringAssert.Contains("Alice Baker", sale.StatusHtml)
        StringAssert.Contains("Newsletter", sale.StatusHtml)
    End Sub

    <Test>
    Public Sub CustomerViewShowsTheSalesCustomerAndSwitchesToTheChosenOne()
        Dim shown As String = Nothing
        ' The callback gets the open form. Joining every top-level Label's text captures what the
        ' view showed before the search switched customers.
        ChooseCustomer("Smith", Sub(f) shown = String.Join(" ", f.Controls.OfType(Of Label)().Select(Function(l) l.Text)))

        ' The sale starts on account C1001. Choosing through the view must replace it with C1002.
        Dim sale = HostSale.Run(Cashier101 & "customer C1001" & vbLf & "item 100-1001 1" & vbLf & "button Customer View")

        StringAssert.Contains("Jane Doe", shown)
        Assert.That(sale.Session.Transaction.Customer.AccountNumber, [Is].EqualTo("C1002"))
    End Sub

    <Test>
    Public Sub OnlyAManagerSwitchesLoyaltyProcessingOff()
        ' There are two passes: an empty privileges line, then a privileges line. Each pass queues
        ' the same clicks before its run.
        For Each privileges In {"", "privileges 9" & vbLf}
            Cashier.Answer(Of CustomerView)(Sub(f) Cashier.Click(f, "Disable lorlaVel"))
            ' Only the pass without privileges gets a refusal message box, so an OK is queued just
            ' for that pass.
            If privileges = "" Then Cashier.Press("OK")
            Cashier.Answer(Of CustomerView)(Sub(f) Cashier.Click(f, "Close"))

            HostSale.Run(Cashier101 & privileges & "item 100-1001 1" & vbLf & "button Customer View")

            ' A fresh instance loaded from storage shows what was persisted, not the in-memory
            ' Current object.
            Dim saved As New RMSConnectorSettings
            saved.Load()
            ' Expected False after the first pass and True after the second.
            Assert.That(saved.NoLoyaltyProcessing, [Is].EqualTo(privileges <> ""))
        Next
        ' This requires that the second pass adds no later message, so the refusal from the first
        ' pass is still the last one.
        StringAssert.Contains("RMS Manager rights are required to disable", Cashier.Messages.Last())
    End Sub

    <Test>
    Public Sub EmailRegistrationSavesTheAddressAndGroupsOfTheLoadedCustomer()
        ChooseCustomer("jane")
        ' The condition holds the answer back until the group list has items, so the group to tick
        ' exists.
        Cashier.Answer(Of EmailRegistration)(
            Sub(f)
                f.Controls.Find("txtEmailAddress", True).Single().Text = "jane.new@example.com"
                Dim groups = DirectCast(f.Controls.Find("clbGroups", True).Single(), CheckedListBox)
                ' FindIndex gives -1 for a missing group, which SetItemChecked rejects. A renamed
                ' group therefore fails here, not at the assertion.
                groups.SetItemChecked(groups.Items.Cast(Of Object)().ToList().FindIndex(Function(g) g.ToString() = "Weekly Deals"), True)
                Cashier.Click(f, "Save")
            End Sub,
            Function(f) DirectCast(f.Controls.Find("clbGroups", True).Single(), CheckedListBox).Items.Count > 0)
        ' Answers the confirmation that follows Save.
        Cashier.Press("Yes")

        Dim sale = HostSale.Run(Cashier101 & "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf & "button Email Registration")

        ' Reads the customer back through the order-processing service, so the check covers what
        ' was stored, not only the form.
        Dim saved = HookUtils.OrderProcessingService.LoadCustomerFromAccountNumber("C1001")
        StringAssert.Contains("EmailRegistrationHook: True", sale.Output)
        Assert.That(saved.EmailAddress, [Is].EqualTo("jane.new@example.com"))
        Assert.That(saved.GroupMemberships.Select(Function(m) m.SubscriberGroup.Name), Has.Member("Weekly Deals"))
        StringAssert.Contains("jane.new@example.com", sale.StatusHtml)
    End Sub

    <Test>
    Public Sub EmailRegistrationStaysUsableAfterAnUnknownQuickSetCustomerOrACancelledChoiceAmongDuplicates()
        For Each name In {"Pat", "Sam"}
            ' Two customers share one email address, so saving that address brings up the
            ' duplicate-resolution dialog.
            HookUtils.GetOrderProcessingWebService().SaveCustomer(New LorlaVel.VSFramework.OrderProcessing.Customer With {.FirstName = name, .LastName = "Twin", .EmailAddress = "twins@example.com"}, False, False, Nothing)
        Next
        ' The quick-set entry names an account that does not exist. The text before the bar is the
        ' button caption clicked below.
        ConnectorSettings.Current.SetValue("CustomerQuickSetButtons", "Nobody|C9999")
        ' The form counts as idle once its status-bar progress item is hidden. Answers that must
        ' wait for a lookup use this as their condition.
        Dim idle = Function(f As EmailRegistration) Not DirectCast(f.Controls.Find("sbFooter", True).Single(), StatusStrip).Items("progbarStatus").Visible
        Cashier.Answer(Of EmailRegistration)(Sub(f) Cashier.Click(f, "Nobody"))
        Cashier.Press("OK")
        Cashier.Answer(Of EmailRegistration)(
            Sub(f)
                f.Controls.Find("txtEmailAddress", True).Single().Text = "twins@example.com"
                Cashier.Click(f, "Save")
            End Sub, idle)
        Cashier.Answer(Of LorlaVel.POSConnector.DuplicateCustomerResolution)(Sub(f) Cashier.Click(f, "Cancel"))
        ' The last answer waits until the form is idle with Save enabled again, then cancels.
        Cashier.Answer(Of EmailRegistration)(Sub(f) Cashier.Click(f, "Cancel"), Function(f) idle(f) AndAlso f.Controls.Find("btnSave", True).Single().Enabled)
        Try
            HostSale.Run(Cashier101 & "button Email Registration")
        Finally
            ' The setting lives on the shared ConnectorSettings.Current, so it is cleared even
            ' when the run fails.
            ConnectorSettings.Current.SetValue("CustomerQuickSetButtons", "")
        End Try

        StringAssert.Contains("quick-set customer was not found", Cashier.Messages.Last())
    End Sub

    <Test>
    Public Sub EmailRegistrationRefusesAnInvalidAddress()
        Dim saveEnabled As Boolean = True
        Cashier.Answer(Of EmailRegistration)(
            Sub(f)
                ' An address with nothing after the at sign. Save's state is read right after
                ' typing.
                f.Controls.Find("txtEmailAddress", True).Single().Text = "jane.doe@"
                saveEnabled = f.Controls.Find("btnSave", True).Single().Enabled
                Cashier.Click(f, "Cancel")
            End Sub)

        Dim sale = HostSale.Run(Cashier101 & "button Email Registration")

        Assert.That(saveEnabled, [Is].False)
        ' Cancelling the dialog makes the hook report False.
        StringAssert.Contains("EmailRegistrationHook: False", sale.Output)
    End Sub

    <Test>
    Public Sub WithLoyaltyProcessingOffTheCustomerHooksOpenNothing()
        RMSConnectorSettings.Current.NoLoyaltyProcessing = True

        Dim sale = HostSale.Run(Cashier101 & "button LorlaVel.RMSComHooks.FindCustomerHook" & vbLf & "button Email Registration")

        StringAssert.Contains("FindCustomerHook: True", sale.Output)
        StringAssert.Contains("EmailRegistrationHook: True", sale.Output)
        ' Both hooks still return True, while the status window carries the disabled notice.
        StringAssert.Contains("loyalty processing is currently disabled", sale.StatusHtml)
    End Sub

    <Test>
    Public Sub AnOldDatabaseDisablesTheHooks()
        ' Queued first, for the message box about the database that appears during the run.
        Cashier.Press("OK")
        Using dal = LorlaVel.VSFramework.Data.DataConnector.Current.DataAccessFactory.Create()
            ' Renaming the table makes the database lack one of the tables the hooks need.
            dal.Execute("RENAME TABLE [b_OrderData] TO [b_OrderData_Old]")
        End Using
        Try
            Dim sale = HostSale.Run(Cashier101 & "button Email Registration")

            StringAssert.Contains("EmailRegistrationHook: True", sale.Output)
            StringAssert.Contains("does not have the tables", Cashier.Messages.Last())
        Finally
            Using dal = LorlaVel.VSFramework.Data.DataConnector.Current.DataAccessFactory.Create()
                ' Renamed back in Finally so later tests have the table even if an assertion
                ' failed.
                dal.Execute("RENAME TABLE [b_OrderData_Old] TO [b_OrderData]")
            End Using
            ' Cleared so the hooks are not left disabled for later tests.
            LorlaVel.POSConnector.RMS.RMSHelpers.HooksDisabledForDbVersion = False
        End Try
    End Sub

    <Test>
    Public Sub ACustomerNotFoundLeavesTheSaleAsItWas()
        Dim shown As String = Nothing
        Cashier.Answer(Of CustomerView)(
            Sub(f)
                ' The form must have exactly one TextBox, or Single throws.
                f.Controls.OfType(Of TextBox)().Single().Text = "nobody"
                Cashier.Click(f, "Find")
                ' The label text is captured before Close, while the form still shows the
                ' not-found result.
                shown = String.Join(" ", f.Controls.OfType(Of Label)().Select(Function(l) l.Text))
                Cashier.Click(f, "Close")
            End Sub)

        Dim sale = HostSale.Run(Cashier101 & "customer C1002" & vbLf & "button LorlaVel.RMSComHooks.FindCustomerHook")

        StringAssert.Contains("No customer found.", shown)
        ' The customer from the script's "customer C1002" line survives the failed search.
        Assert.That(sale.Session.Transaction.Customer.AccountNumber, [Is].EqualTo("C1002"))
    End Sub
End Class
