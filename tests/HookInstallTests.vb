Imports Microsoft.Win32
Imports NUnit.Framework
Imports LorlaVel.RMSHooks

''' <summary>J1 and J2: HookAdmin as HookInstall SET and CLEAR call it, on the key that the RMS install creates.</summary>
<TestFixture>
Public Class HookInstallTests
    ''' <summary>
    ''' Registry path under LocalMachine that setup deletes and re-creates before each test, and
    ''' that every assertion below reads from.
    ''' </summary>
    Private Const HooksKey As String = "Software\Microsoft\Retail Management System\Store Operations\Hooks"

    ''' <summary>
    ''' Opens the key writable on each call, so a test can add subkeys and values, and each fresh
    ''' handle sees what HookAdmin has written since.
    ''' </summary>
    Private Shared Function Hooks() As RegistryKey
        Return Registry.LocalMachine.OpenSubKey(HooksKey, True)
    End Function

    ''' <summary>
    ''' Slot keys are named by the slot padded to three digits, e.g. slot 5 reads "005"; the slot
    ''' key has to exist because GetValue is called on what OpenSubKey returns, while a missing
    ''' value comes back as Nothing and CStr turns it into an empty string.
    ''' </summary>
    Private Shared Function Entry(ByVal slot As Integer, ByVal name As String) As String
        Return CStr(Hooks().OpenSubKey(slot.ToString("000")).GetValue(name))
    End Function

    ''' <summary>
    ''' Clears and then sets, in that order; calling this twice is how the first test checks that
    ''' setting again does not add duplicates.
    ''' </summary>
    Private Shared Sub HookInstallSet()
        Dim hookAdmin As New HookAdmin()
        hookAdmin.ClearHooks()
        hookAdmin.SetHooks()
    End Sub

    <SetUp>
    Public Sub FreshInstall()
        ' Passing False means a missing key on the first run does not throw; Install then rebuilds
        ' the key, so each test starts from the same layout.
        Registry.LocalMachine.DeleteSubKeyTree(HooksKey, False)
        POS.Program.Install()
    End Sub

    <Test>
    Public Sub SetRegistersTheCoreHooksOnceWhenRunTwice()
        HookInstallSet()
        HookInstallSet()

        Assert.That(Hooks().GetValue("Count"), [Is].EqualTo("5"))
        Dim expected = {({"Start POS Hook", "7", "LorlaVel.RMSComHooks.StartPOSHook"}),
                        ({"InitializeTransaction Hook", "6", "LorlaVel.RMSComHooks.InitializeTransactionHook"}),
                        ({"Tender Hook", "2", "LorlaVel.RMSComHooks.TenderHook"}),
                        ({"PrintReceipt Hook", "1", "LorlaVel.RMSComHooks.PrintReceiptHook"}),
                        ({"TenderEnd Hook", "15", "LorlaVel.RMSComHooks.TenderEndHook"})}
        For slot = 0 To 4
            Assert.That({Entry(slot, "Caption"), Entry(slot, "HookType"), Entry(slot, "ObjectName")}, [Is].EqualTo(expected(slot)))
        Next
        Assert.That(Entry(5, "ObjectName"), [Is].Empty)
    End Sub

    <Test>
    Public Sub ClearRemovesOursAndMovesAThirdPartysHookDown()
        HookInstallSet()
        ' Puts a foreign hook in slot 005, right after the five of ours, and raises Count to 6 to
        ' match.
        Dim other = Hooks().CreateSubKey("005")
        other.SetValue("Caption", "Other Hook")
        other.SetValue("HookType", "2")
        other.SetValue("ObjectName", "Other.TenderHook")
        Hooks().SetValue("Count", "6")

        Call New HookAdmin().ClearHooks()

        ' Clearing leaves only the foreign hook, moved down from 005 to 000, with Count lowered
        ' from 6 to 1.
        Assert.That(Hooks().GetValue("Count"), [Is].EqualTo("1"))
        Assert.That({Entry(0, "Caption"), Entry(0, "ObjectName")}, [Is].EqualTo({"Other Hook", "Other.TenderHook"}))
        ' Slots up to 029 must be readable and empty, so the foreign entry was moved rather than
        ' copied.
        For slot = 1 To 29
            Assert.That(Entry(slot, "ObjectName"), [Is].Empty, "slot " & slot)
        Next
    End Sub
End Class
