Imports System.IO
Imports Microsoft.Win32
Imports NUnit.Framework
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.Data

''' <summary>Runs a sale through the POS stand-in, in this process, with the core hooks registered as HookInstall SET does.</summary>
Public Class HostSale
    ''' <summary>
    ''' Shared for the whole test process, so the database start script runs at most once.
    ''' </summary>
    Private Shared _databaseStarted As Boolean

    ''' <summary>Starts the RMS database (stubs/db/start) once, registers the core hooks, runs the sale file's text.</summary>
    Public Shared Function Run(ByVal saleText As String, Optional ByVal statusFile As String = Nothing) As POS.SaleRunner
        If Not _databaseStarted Then
            ' Runs the start script with bash from the stubs folder beside the output folder and
            ' waits for it to exit.
            Using db = Process.Start(New ProcessStartInfo("bash", Path.Combine(Start.OutDir, "..", "stubs", "db", "start")) With {.UseShellExecute = False})
                db.WaitForExit()
                Assert.That(db.ExitCode, [Is].EqualTo(0), "stubs/db/start failed")
            End Using
            ' Set only after the exit code passed; a failing assertion throws first, so the next
            ' Run tries the script again.
            _databaseStarted = True
        End If
        ' Rebuilds the hooks key on every run, the same way HookInstallTests does, so a sale never
        ' sees registrations left by an earlier test.
        Registry.LocalMachine.DeleteSubKeyTree(POS.Program.HooksKey, False)
        POS.Program.Install()
        Dim hookAdmin As New HookAdmin()
        hookAdmin.ClearHooks()
        hookAdmin.SetHooks()
        Return POS.SaleRunner.Run(saleText, statusFile)
    End Function
End Class

''' <summary>The POS host stand-in: the start of every hook job.</summary>
<TestFixture>
Public Class PosTests
    <Test>
    Public Sub SaleFiresTheRegisteredHooksAtTheirMomentsAndIsSaved()
        Dim sale = HostSale.Run(String.Join(vbLf, "cashier 101 Alice Baker", "register 2", "customer C1001",
                                            "item 100-1001 2", "item 100-3003 1", "tender Cash 30"))

        ' Keeps output lines whose second word is "hook"; their first word names the moment the
        ' hook fired.
        Dim calls = sale.Output.Split({vbLf}, StringSplitOptions.None).Select(Function(line) line.Split(" "c)).Where(Function(words) words.Length > 2 AndAlso words(1) = "hook")
        Assert.That(calls.Select(Function(words) words(0)), [Is].EqualTo({"StartPOS", "InitializeTransaction", "Tender", "TenderEnd", "PrintReceipt"}))
        Dim sold = sale.Completed.Single()
        ' Subtotal 20.48 is 2 x 8.99 + 2.50; adding 1.48 tax gives 21.96, and 30 tendered leaves
        ' 8.04 change.
        Assert.That({sold.Customer.AccountNumber, sold.Entries.Count, sold.SubTotal, sold.SalesTax, sold.Tenders.Single().AmountOut}, [Is].EqualTo({"C1001", 2, 20.48D, 1.48D, 8.04D}))
        Using dal = DataConnector.Current.DataAccessFactory.Create()
            ' Reading the total back from the database shows the sale was saved, not only kept in
            ' memory.
            Assert.That(dal.ExecuteScalar("SELECT [Total] FROM [Transaction] WHERE [TransactionNumber] = @p0", sold.TransactionNumber), [Is].EqualTo(21.96D))
        End Using
        StringAssert.Contains("transaction " & sold.TransactionNumber & " (sale) register 2 cashier 101 Alice Baker", sale.Output)
    End Sub
End Class
