Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports NUnit.Framework
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper

''' <summary>J22: the configuration dialog as the admin tool's stand-in opens it, then the POS stand-in's buttons.</summary>
<TestFixture>
Public Class ConfigJobTests
    Inherits JobTests

    ''' <summary>
    ''' Deleting this key in setup makes each test begin as a first configuration.
    ''' </summary>
    Private Const SettingsKey As String = "Software\GARLAVEXRetail\RMSEnhancementPack"
    ''' <summary>
    ''' Taken in setup and written back in teardown, so button changes made by one test do not reach
    ''' the next.
    ''' </summary>
    Private _seedButtons As List(Of RMSButton)

    Private Shared Function Buttons() As List(Of RMSButton)
        ' The rows are ordered by SequenceNumber, so caption comparisons below also check the
        ' button order.
        Return DBEntityMapper.GetMapper(Of RMSButton)().GetAll(Of RMSButton)("SequenceNumber")
    End Function

    Private Shared Function Captions() As String()
        Return Buttons().Select(Function(b) b.Caption).ToArray()
    End Function

    Private Shared Sub Tick(ByVal f As Form, ByVal box As String, ByVal value As Boolean)
        ' Setting Checked raises CheckedChanged just as a click does, so any confirmation that
        ' handler shows is answered from the Cashier queue.
        DirectCast(f.Controls.Find(box, True).Single(), CheckBox).Checked = value
    End Sub

    <SetUp>
    Public Sub FirstConfiguration()
        HostSale.Run("") ' the database up and the core hooks registered
        _seedButtons = Buttons()
        ' With False, a missing key is not an error.
        Registry.LocalMachine.DeleteSubKeyTree(SettingsKey, False)
    End Sub

    <TearDown>
    Public Sub SeedButtonsBack()
        Dim mapper = DBEntityMapper.GetMapper(Of RMSButton)()
        Buttons().ForEach(Sub(b) mapper.DeleteEntity(b, False))
        For Each button In _seedButtons
            ' The rows these IDs named were deleted just above, so each button is saved with its
            ' ID cleared.
            button.ID = 0
            mapper.Save(button)
        Next
    End Sub

    <Test>
    Public Sub ThePickedModulesBecomePOSButtonsThatRunTheirHooks()
        ' Install writes a fresh hooks key, so the count checked below comes from Install plus
        ' this configuration.
        Registry.LocalMachine.DeleteSubKeyTree(POS.Program.HooksKey, False)
        POS.Program.Install()
        ' The answer is queued before Main, because Main shows the dialog modally.
        Cashier.Answer(Of RMSConfig)(
            Sub(f)
                Tick(f, "cbDiscounts", False)
                Tick(f, "cbShipping", False)
                Tick(f, "cbEmailRegistration", True)
                Cashier.Click(f, "OK")
            End Sub)

        Assert.That(AdminTool.Program.Main(), [Is].EqualTo(0))

        Dim written = Buttons()
        ' Backslashes become slashes so GetFileName takes the last part whichever separator the
        ' stored path uses.
        Assert.That(written.Select(Function(b) {b.Caption, b.Command, b.Type.ToString(), Path.GetFileName(b.ImagePath.Replace("\", "/"))}),
                    [Is].EqualTo({({"lorlaVel Director", "https://director.example", "HyperLink", "lorlavel-director.gif"}),
                                  ({"Customer View", "LorlaVel.RMSComHooks.POSConnectorHook", "Hook", "view-customer.gif"}),
                                  ({"Email Registration", "LorlaVel.RMSComHooks.EmailRegistrationHook", "Hook", "email-registration.gif"})}))
        Dim hooks = Registry.LocalMachine.OpenSubKey(POS.Program.HooksKey)
        Assert.That(hooks.GetValue("Count"), [Is].EqualTo("5"))
        Assert.That(CStr(hooks.OpenSubKey("001").GetValue("ObjectName")), [Is].EqualTo("LorlaVel.RMSComHooks.InitializeTransactionHook"))
        ' Discounts and Shipping were unticked and are absent. GiftCards stays set although this
        ' test never touched it.
        Assert.That(Registry.LocalMachine.OpenSubKey(SettingsKey).GetValue("Hooks"), [Is].EqualTo(CInt(HookList.Director Or HookList.CustomerView Or HookList.GiftCards Or HookList.EmailRegistration)))
        Dim statusPage = CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display").GetValue("TransactionWebStatusFilename"))
        Assert.That(statusPage, [Is].EqualTo(Path.Combine(Start.OutDir, "Images\status.htm")))
        Assert.That(File.Exists(statusPage))

        ' This is set again after the admin tool ran, so the sale runs with loyalty processing on.
        RMSConnectorSettings.Current.NoLoyaltyProcessing = False
        Cashier.Answer(Of EmailRegistration)(Sub(f) Cashier.Click(f, "Cancel"))
        Dim sale = HostSale.Run("cashier 101 Alice Baker" & vbLf & "button lorlaVel Director" & vbLf & "button Email Registration")

        StringAssert.Contains("button Email Registration: LorlaVel.RMSComHooks.EmailRegistrationHook", sale.Output)
        StringAssert.DoesNotContain("button Shipping", sale.Output)
        StringAssert.Contains("button lorlaVel Director: the host opens https://director.example", sale.Output)
        ' Cancelling the Email Registration dialog makes its hook report False.
        StringAssert.Contains("button LorlaVel.RMSComHooks.EmailRegistrationHook: False", sale.Output)
    End Sub

    <Test>
    Public Sub RemovingAllHooksAsksTwiceAndThenRemovesEveryButton()
        ' A button from another vendor's hook, needed for the other-vendors warning checked below.
        DBEntityMapper.GetMapper(Of RMSButton)().Save(RMSButton.CreateRMSButton(9, "Other.VendorHook", "Other Vendor", Nothing))
        Dim tickedAfterNo As Boolean = True
        ' Messages accumulates over all tests, so the first message of this test is at this index.
        Dim asked = Cashier.Messages.Count
        Dim afterSecondNo As String() = Nothing
        Cashier.Answer(Of RMSConfig)(
            Sub(f)
                ' The first tick's confirmation is answered No, which must leave the box unticked,
                ' and the second tick is answered Yes.
                Tick(f, "ChkClearHooks", True)
                tickedAfterNo = DirectCast(f.Controls.Find("ChkClearHooks", True).Single(), CheckBox).Checked
                Tick(f, "ChkClearHooks", True)
                Cashier.Click(f, "OK")
                ' This is read after the first OK's confirmation was answered No, so nothing may
                ' have been removed yet.
                afterSecondNo = Captions()
                Cashier.Click(f, "OK")
            End Sub)
        ' The four presses are used in the order the four message boxes appear: two for ticking
        ' and two for OK.
        For Each answer In {"No", "Yes", "No", "Yes"}
            Cashier.Press(answer)
        Next

        Assert.That(AdminTool.Program.Main(), [Is].EqualTo(0))

        Assert.That(tickedAfterNo, [Is].False)
        Assert.That(afterSecondNo, Has.Member("Other Vendor").And.Member("Loyalty Tender"))
        Assert.That(Captions(), [Is].EqualTo({"lorlaVel Director", "Customer View", "Calculate Discounts", "Shipping"}))
        StringAssert.Contains("including hooks for add-ins from other vendors", Cashier.Messages(asked))
        StringAssert.Contains("You have chosen to remove all installed RMS Hooks", Cashier.Messages(asked + 2))
    End Sub

    <Test>
    Public Sub ASecondOKKeepsOneButtonEachAndTheGiftCardSettings()
        ' A first OK sets the baseline for captions; its result is not checked.
        Cashier.Answer(Of RMSConfig)(Sub(f) Cashier.Click(f, "OK"))
        AdminTool.Program.Main()
        Dim first = Captions()
        Cashier.Answer(Of RMSConfig)(
            Sub(f)
                ' Advanced opens modally, and the AdvancedRMSConfig answer runs before OK is
                ' clicked.
                Cashier.Click(f, "Advanced...")
                Cashier.Click(f, "OK")
            End Sub)
        Cashier.Answer(Of AdvancedRMSConfig)(
            Sub(f)
                Tick(f, "cbMultipleGiftCards", True)
                Tick(f, "cbManagerGiftCardUI", True)
                Cashier.Click(f, "OK")
            End Sub)

        Assert.That(AdminTool.Program.Main(), [Is].EqualTo(0))

        ' A second OK must not add any buttons.
        Assert.That(Captions(), [Is].EqualTo(first))
        Assert.That(first, [Is].EqualTo({"lorlaVel Director", "Customer View", "Calculate Discounts", "Shipping"}))
        Dim saved As New HookUserSettings
        ' Load reads the stored settings.
        saved.Load()
        Assert.That({saved.EnableGiftCardSupport, saved.EnableMultipleGiftCards, saved.EnableGiftCardUI}, [Is].EqualTo({True, True, True}))
    End Sub
End Class
