' Stand-in for the RMS Store Operations POS, written for this repository: it runs a sale given in a
' small text file and fires the registered hooks at their moments, as the host does. It is not the
' real program.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports LorlaVel.VSFramework.Data
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper

Namespace POS
    ''' <summary>
    ''' Runs the lines of a sale file (see README, "The POS stand-in") against a session and prints
    ''' what the host shows: each hook call with its result, each finished transaction.
    ''' </summary>
    Public Class SaleRunner
        Public Const PrintReceiptHook As Integer = 1
        Public Const TenderHook As Integer = 2
        Public Const InitializeTransactionHook As Integer = 6
        Public Const StartPOSHook As Integer = 7
        Public Const TenderEndHook As Integer = 15

        Private ReadOnly _out As TextWriter
        ''' <summary>The registered hooks in registry order: hook type, ProgId, the object (or the error creating it).</summary>
        Private ReadOnly _hooks As New List(Of Tuple(Of Integer, String, Object))
        Private ReadOnly _buttons As List(Of RMSButton)
        Private ReadOnly _storeName As String
        Private ReadOnly _taxRate As Decimal
        Private _started As Boolean

        Public ReadOnly Property Session As New Session()
        ''' <summary>The saved transactions, in order.</summary>
        Public ReadOnly Property Completed As New List(Of Transaction)
        ''' <summary>What the status window object returned last (Nothing after an error).</summary>
        Public Property StatusHtml As String

        Public Sub New(ByVal out As TextWriter)
            _out = out
            ' Stands in for COM registration: the hook classes are found by ProgId in this assembly.
            Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(GetType(SaleRunner).Assembly.Location), "LorlaVel.RMSComHooks.dll"))
            Dim hooksKey = Registry.LocalMachine.OpenSubKey(Program.HooksKey)
            For slot = 0 To If(hooksKey Is Nothing, 0, CInt(hooksKey.GetValue("Count", "0"))) - 1
                Dim hook = hooksKey.OpenSubKey(slot.ToString("000"))
                Dim progId = CStr(hook.GetValue("ObjectName"))
                _hooks.Add(Tuple.Create(CInt(hook.GetValue("HookType")), progId, Create(progId)))
                _out.WriteLine("hook {0} {1}", _hooks.Last.Item1, progId)
            Next
            _buttons = DBEntityMapper.GetMapper(Of RMSButton)().GetAll(Of RMSButton)("SequenceNumber")
            For Each button In _buttons
                _out.WriteLine("button {0}: {1}", button.Caption, button.Command)
            Next
            Using dal = DataConnector.Current.DataAccessFactory.Create()
                Dim store = dal.Read("SELECT [StoreName], [TaxRate] FROM [Configuration]").Rows(0)
                _storeName = CStr(store("StoreName"))
                _taxRate = CDec(store("TaxRate"))
            End Using
        End Sub

        ''' <summary>Runs a sale file's text and returns the runner, holding the output, the session and the saved transactions.</summary>
        Public Shared Function Run(ByVal saleText As String, Optional ByVal statusFile As String = Nothing) As SaleRunner
            Dim out As New StringWriter()
            Dim runner As New SaleRunner(out)
            runner.RunLines(saleText.Split({vbLf}, StringSplitOptions.None), statusFile)
            Return runner
        End Function

        Public ReadOnly Property Output As String
            Get
                Return _out.ToString()
            End Get
        End Property

        ''' <summary>
        ''' What COM does for the real host. Mono has no COM activation (VB's CreateObject fails
        ''' there with "Cannot create ActiveX component."), so then the class is looked up by its
        ''' ProgId attribute among the loaded assemblies. Returns the object or the exception.
        ''' </summary>
        Private Shared Function Create(ByVal progId As String) As Object
            Try
                Return CreateObject(progId)
            Catch ex As Exception
                For Each type In AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) Not a.IsDynamic).SelectMany(Function(a) a.GetExportedTypes())
                    If String.Equals(type.GetCustomAttribute(Of ProgIdAttribute)()?.Value, progId, StringComparison.OrdinalIgnoreCase) Then Return Activator.CreateInstance(type)
                Next
                Return ex
            End Try
        End Function

        ''' <summary>Calls obj.Process(session) and prints the result; an exception counts as no result (Nothing).</summary>
        Private Function Process(ByVal what As String, ByVal obj As Object) As Object
            Try
                If TypeOf obj Is Exception Then Throw DirectCast(obj, Exception)
                Dim result As Boolean = obj.Process(Session)
                _out.WriteLine("{0}: {1}", what, result)
                Return result
            Catch ex As Exception
                _out.WriteLine("{0}: {1}", what, Describe(ex))
                Return Nothing
            End Try
        End Function

        ''' <summary>The error as the hook raised it: type and message.</summary>
        Private Shared Function Describe(ByVal ex As Exception) As String
            While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            End While
            Return ex.GetType().Name & ": " & ex.Message
        End Function

        ''' <summary>Fires the registered hooks of one type in registry order; False when one returned False (the others after it are not called).</summary>
        Private Function Fire(ByVal hookType As Integer, ByVal name As String) As Boolean
            For Each hook In _hooks.Where(Function(h) h.Item1 = hookType)
                If False.Equals(Process(name & " hook " & hook.Item2, hook.Item3)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>StartPOS once, then InitializeTransaction for each new transaction.</summary>
        Private Sub EnsureTransaction()
            If Not _started Then
                _started = True
                Fire(StartPOSHook, "StartPOS")
            End If
            If Session.Transaction Is Nothing Then
                Session.Transaction = New Transaction(Session, _taxRate)
                Fire(InitializeTransactionHook, "InitializeTransaction")
            End If
        End Sub

        Public Sub RunLines(ByVal lines As IEnumerable(Of String), ByVal statusFile As String)
            For Each line In lines
                Dim words = line.Split("#"c)(0).Split({" "c, vbTab(0), vbCr(0)}, StringSplitOptions.RemoveEmptyEntries)
                If words.Length = 0 Then Continue For
                Dim rest = String.Join(" ", words.Skip(1))
                Select Case words(0).ToLower()
                    Case "cashier"
                        Session.Cashier = New Cashier With {.Number = words(1), .Name = String.Join(" ", words.Skip(2))}
                    Case "privileges"
                        Session.Cashier.Privileges.AddRange(words.Skip(1).Select(AddressOf Integer.Parse))
                    Case "register"
                        Session.Register.Number = CInt(words(1))
                    Case "customer"
                        EnsureTransaction()
                        If Not Session.Transaction.SetCustomer(rest) Then _out.WriteLine("no customer with account number " & rest)
                    Case "item"
                        EnsureTransaction()
                        Dim price = If(words.Length > 3, CObj(Decimal.Parse(words(3), Globalization.CultureInfo.InvariantCulture)), Nothing)
                        If Session.Transaction.Entries.Add(words(1), Decimal.Parse(words(2), Globalization.CultureInfo.InvariantCulture), price) Is Nothing Then _out.WriteLine("no item " & words(1))
                    Case "recall"
                        EnsureTransaction()
                        Recall(CInt(words(1)), CInt(words(2)))
                    Case "button"
                        EnsureTransaction()
                        Dim button = _buttons.FirstOrDefault(Function(b) String.Equals(b.Caption, rest, StringComparison.OrdinalIgnoreCase))
                        Dim progId = If(button Is Nothing, rest, button.Command)
                        If button IsNot Nothing AndAlso button.Type = ButtonType.HyperLink Then
                            _out.WriteLine("button {0}: the host opens {1} in a browser", button.Caption, button.Command)
                            Continue For
                        End If
                        Process("button " & progId, Create(progId))
                    Case "tender"
                        EnsureTransaction()
                        Dim amount As Decimal
                        Dim hasAmount = Decimal.TryParse(words.Last, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, amount)
                        Dim description = String.Join(" ", words.Skip(1).Take(words.Length - If(hasAmount, 2, 1)))
                        AddTender(description, If(hasAmount, amount, Session.Transaction.Due))
                    Case Else
                        Throw New FormatException("unknown line: " & line)
                End Select
            Next
            If Session.Transaction IsNot Nothing AndAlso Session.Transaction.Entries.Count > 0 Then
                _out.WriteLine("open transaction (not tendered):")
                Print(Session.Transaction)
            End If
            WriteStatus(If(Session.Transaction, Completed.LastOrDefault()), statusFile)
        End Sub

        ''' <summary>Starts the transaction from a saved one: its customer and lines, negated for a return (1) or a void (3).</summary>
        Private Sub Recall(ByVal transactionNumber As Integer, ByVal recallType As Integer)
            Dim transaction = Session.Transaction
            transaction.RecallId = transactionNumber
            transaction.RecallType = recallType
            If recallType = 1 Then transaction.TransactionType = 2
            Dim sign = If(recallType = 1 OrElse recallType = 3, -1, 1)
            Using dal = DataConnector.Current.DataAccessFactory.Create()
                Dim saved = dal.Read("SELECT [CustomerID] FROM [Transaction] WHERE [TransactionNumber] = @p0", transactionNumber).Rows
                If saved.Count = 0 Then
                    _out.WriteLine("no transaction " & transactionNumber)
                    Return
                End If
                If CInt(saved(0)("CustomerID")) <> 0 Then transaction.SetCustomer(CInt(saved(0)("CustomerID")))
                For Each row As DataRow In dal.Read("SELECT i.[ItemLookupCode], e.[Quantity], e.[Price] FROM [TransactionEntry] e JOIN [Item] i ON i.[ID] = e.[ItemID] WHERE e.[TransactionNumber] = @p0 ORDER BY e.[ID]", transactionNumber).Rows
                    transaction.Entries.Add(CStr(row(0)), sign * CDec(row(1)), CDec(row(2)))
                Next
            End Using
        End Sub

        ''' <summary>The Tender hooks may cancel the tender; once the total is paid the sale ends: TenderEnd, saved, PrintReceipt.</summary>
        Private Sub AddTender(ByVal description As String, ByVal amount As Decimal)
            Dim transaction = Session.Transaction
            If Not Fire(TenderHook, "Tender") Then
                _out.WriteLine("tender {0} {1:0.00} cancelled", description, amount)
                Return
            End If
            Dim tender As New Tender With {.Description = description, .AmountIn = amount}
            transaction.Tenders.Add(tender)
            If Math.Sign(transaction.Due) = Math.Sign(transaction.Total) AndAlso transaction.Due <> 0 Then Return
            tender.AmountOut = -transaction.Due
            Fire(TenderEndHook, "TenderEnd")
            Save(transaction)
            Fire(PrintReceiptHook, "PrintReceipt")
            Print(transaction)
            Completed.Add(transaction)
            Session.Transaction = Nothing
        End Sub

        ''' <summary>Saves the sale, its lines and tenders, takes the sold quantities off hand, and sets its transaction number.</summary>
        Private Sub Save(ByVal transaction As Transaction)
            Using dal = DataConnector.Current.DataAccessFactory.Create()
                transaction.TransactionNumber = CInt(dal.ExecuteScalar(
                    "INSERT INTO [Transaction] ([Time], [RegisterNumber], [CashierNumber], [CustomerID], [RecallID], [RecallType], [SalesTax], [Total]) VALUES (NOW(), @p0, @p1, @p2, @p3, @p4, @p5, @p6); SELECT LAST_INSERT_ID()",
                    Session.Register.Number, Session.Cashier.Number, transaction.Customer.ID, transaction.RecallId, transaction.RecallType, transaction.SalesTax, transaction.Total))
                For Each entry As Entry In transaction.Entries
                    dal.Execute("INSERT INTO [TransactionEntry] ([TransactionNumber], [ItemID], [Price], [FullPrice], [Quantity], [Taxable]) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                transaction.TransactionNumber, entry.Item.ID, entry.Price, entry.FullPrice, entry.QuantityPurchased, entry.Taxable)
                    dal.Execute("UPDATE [Item] SET [Quantity] = [Quantity] - @p0 WHERE [ID] = @p1", entry.QuantityPurchased, entry.Item.ID)
                Next
                For Each tender In transaction.Tenders
                    dal.Execute("INSERT INTO [TenderEntry] ([TransactionNumber], [Description], [Amount]) VALUES (@p0, @p1, @p2)",
                                transaction.TransactionNumber, tender.Description, tender.AmountIn - tender.AmountOut)
                Next
                dal.Complete()
            End Using
        End Sub

        Private Sub Print(ByVal transaction As Transaction)
            Dim w = _out
            w.WriteLine("transaction {0} ({1}{2}) register {3} cashier {4} {5}", transaction.TransactionNumber,
                        If(transaction.TransactionType = 2, "return", "sale"),
                        If(transaction.RecallType = 0, "", String.Format(", recall type {0} of {1}", transaction.RecallType, transaction.RecallId)),
                        Session.Register.Number, Session.Cashier.Number, Session.Cashier.Name)
            If transaction.Customer.Loaded Then
                w.WriteLine("  customer {0} {1} {2} (ID {3})", transaction.Customer.AccountNumber, transaction.Customer.FirstName, transaction.Customer.LastName, transaction.Customer.ID)
            End If
            If transaction.Shipping.Address.ToString() <> "" Then w.WriteLine("  ship to {0}", transaction.Shipping.Address)
            For Each entry As Entry In transaction.Entries
                w.WriteLine("  {0,-15} {1,-20} {2,6:0.##} x {3,8:0.00} = {4,8:0.00}{5}{6}", entry.Item.ItemLookupCode, entry.Description, entry.QuantityPurchased, entry.Price,
                            entry.ExtendedPrice, If(entry.Taxable, " T", ""), If(entry.Price <> entry.FullPrice, String.Format(" (full price {0:0.00})", entry.FullPrice), ""))
            Next
            w.WriteLine("  subtotal {0:0.00} tax {1:0.00} total {2:0.00}", transaction.SubTotal, transaction.SalesTax, transaction.Total)
            For Each tender In transaction.Tenders
                w.WriteLine("  tender {0} {1:0.00}{2}", tender.Description, tender.AmountIn, If(tender.AmountOut <> 0, String.Format(" change {0:0.00}", tender.AmountOut), ""))
            Next
            For Each variable In Session.Variables.Where(Function(v) Not String.IsNullOrEmpty(v.Value)).OrderBy(Function(v) v.Key)
                w.WriteLine("  variable {0}: {1}", variable.Key, variable.Value)
            Next
        End Sub

        ''' <summary>What the POS status page does: create the status window object, give it the client parameters and the customer, and ask for its HTML.</summary>
        Private Sub WriteStatus(ByVal transaction As Transaction, ByVal statusFile As String)
            If transaction Is Nothing Then Return
            Try
                Dim window As Object = Create("LorlaVel.RMSComHooks.EVTStatusWindow")
                If TypeOf window Is Exception Then Throw DirectCast(window, Exception)
                window.CustomerId = transaction.Customer.ID
                window.SetClientParameter("totalqty", transaction.Entries.Cast(Of Entry).Sum(Function(e) e.QuantityPurchased))
                window.SetClientParameter("storename", _storeName)
                window.SetClientParameter("registernumber", Session.Register.Number)
                window.SetClientParameter("cashiername", Session.Cashier.Name)
                Using dal = DataConnector.Current.DataAccessFactory.Create()
                    Dim rows = dal.Read("SELECT * FROM [Customer] WHERE [ID] = @p0", transaction.Customer.ID).Rows
                    For i = 1 To 5
                        ' RMS sends a blank text as "", a blank number as 0 and a blank date as 1/1/1940.
                        window.SetClientParameter("customtext" & i, If(rows.Count = 0 OrElse IsDBNull(rows(0)("CustomText" & i)), "", rows(0)("CustomText" & i)))
                        window.SetClientParameter("customnumber" & i, If(rows.Count = 0, 0.0, rows(0)("CustomNumber" & i)))
                        window.SetClientParameter("customdate" & i, If(rows.Count = 0 OrElse IsDBNull(rows(0)("CustomDate" & i)), New Date(1940, 1, 1), rows(0)("CustomDate" & i)))
                    Next
                End Using
                StatusHtml = window.GetStatusHTML()
                If statusFile IsNot Nothing Then File.WriteAllText(statusFile, StatusHtml)
                _out.WriteLine("status window: {0} characters of HTML{1}", StatusHtml.Length, If(statusFile Is Nothing, "", " in " & statusFile))
            Catch ex As Exception
                _out.WriteLine("status window: " & Describe(ex))
            End Try
        End Sub
    End Class
End Namespace
