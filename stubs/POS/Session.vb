' Stand-in for the session object of the RMS Store Operations POS, written for this repository: only
' the members that the hooks use, late-bound, with the behaviour they rely on.
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper

Namespace POS
    ''' <summary>What the host hands to each hook's Process(session).</summary>
    Public Class Session
        Private ReadOnly _variables As New Dictionary(Of Integer, String)

        Public Property Cashier As New Cashier()
        Public Property Register As New Register()
        Public Property Transaction As Transaction

        ''' <summary>The receipt variables (printed with the transaction).</summary>
        Public Property Variable(ByVal number As Integer) As String
            Get
                Return If(_variables.ContainsKey(number), _variables(number), Nothing)
            End Get
            Set(ByVal value As String)
                _variables(number) = value
            End Set
        End Property

        Friend ReadOnly Property Variables As Dictionary(Of Integer, String)
            Get
                Return _variables
            End Get
        End Property
    End Class

    Public Class Cashier
        ''' <summary>Privilege 9: manager (loyalty on/off); 11: change tax.</summary>
        Public Const ChangeTaxPrivilege As Integer = 11

        Public Property Number As String = ""
        Public Property Name As String = ""
        Public ReadOnly Property Privileges As New List(Of Integer)

        Public Function HasPrivilege(ByVal privilege As Integer) As Boolean
            Return Privileges.Contains(privilege)
        End Function
    End Class

    Public Class Register
        Public Property Number As Integer = 1
        Public ReadOnly Property ID As Integer
            Get
                Return Number
            End Get
        End Property
    End Class

    ''' <summary>The transaction being rung up; TransactionNumber is 0 until the sale is saved.</summary>
    Public Class Transaction
        Friend ReadOnly Session As Session
        Friend ReadOnly TaxRate As Decimal

        Public Sub New(ByVal session As Session, ByVal taxRate As Decimal)
            Me.Session = session
            Me.TaxRate = taxRate
            Entries = New Entries(Me)
        End Sub

        ''' <summary>1 = sale, 2 = return (a recall of type 1).</summary>
        Public Property TransactionType As Integer = 1
        Public Property TransactionNumber As Integer
        ''' <summary>How the transaction was recalled (0 = not recalled; 1 = return, 3 = void) and from which saved transaction.</summary>
        Public Property RecallType As Integer
        Public Property RecallId As Integer
        Public ReadOnly Property Entries As Entries
        Public ReadOnly Property Tenders As New List(Of Tender)
        Public ReadOnly Property Customer As New Customer()
        Public ReadOnly Property Shipping As New Shipping()

        ''' <summary>Puts the RMS customer on the transaction: an Integer is the customer's ID, a String its account number; Nothing takes the customer off. False when there is no such customer.</summary>
        Public Function SetCustomer(ByVal key As Object) As Boolean
            If key Is Nothing Then
                Customer.Fill(Nothing)
                Return True
            End If
            Dim column = If(TypeOf key Is String, "AccountNumber", "ID")
            Using dal = LorlaVel.VSFramework.Data.DataConnector.Current.DataAccessFactory.Create()
                Dim rows = dal.Read("SELECT * FROM [Customer] WHERE [" & column & "] = @p0", key).Rows
                If rows.Count = 0 Then Return False
                Customer.Fill(rows(0))
            End Using
            Return True
        End Function

        Public ReadOnly Property SubTotal As Decimal
            Get
                Return Entries.Cast(Of Entry).Sum(Function(e) e.ExtendedPrice)
            End Get
        End Property

        Public ReadOnly Property SalesTax As Decimal
            Get
                Return Entries.Cast(Of Entry).Sum(Function(e) e.Tax)
            End Get
        End Property

        Public ReadOnly Property Total As Decimal
            Get
                Return SubTotal + SalesTax
            End Get
        End Property

        ''' <summary>Total less the tenders (less the change given).</summary>
        Friend ReadOnly Property Due As Decimal
            Get
                Return Total - Tenders.Sum(Function(t) t.AmountIn - t.AmountOut)
            End Get
        End Property

        ''' <summary>A tender that a hook puts on the transaction (e.g. loyalty dollars); the cashier's next tender pays what is still due.</summary>
        Public Sub AddTender(ByVal description As String, ByVal amount As Decimal)
            Tenders.Add(New Tender With {.Description = description, .AmountIn = amount})
        End Sub
    End Class

    ''' <summary>The lines of the transaction: 1-based, enumerable (over a copy, so a line can be removed while enumerating).</summary>
    Public Class Entries
        Implements IEnumerable

        Private ReadOnly _transaction As Transaction
        Private ReadOnly _entries As New List(Of Entry)

        Friend Sub New(ByVal transaction As Transaction)
            _transaction = transaction
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Entry
            Get
                Return _entries(index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _entries.Count
            End Get
        End Property

        ''' <summary>Adds a line for the item with this lookup code, at price (Nothing: the item's price); Nothing when there is no such item.</summary>
        Public Function Add(ByVal lookupCode As String, ByVal quantity As Decimal, Optional ByVal price As Object = Nothing) As Entry
            Dim product = DirectCast(DBEntityMapper.GetMapper(Of RMSProduct)().LoadByBusinessKey(lookupCode), RMSProduct)
            If product Is Nothing Then Return Nothing
            Dim entry As New Entry(_transaction, product, quantity, If(price Is Nothing, product.Price, CDec(price)))
            _entries.Add(entry)
            Return entry
        End Function

        ''' <summary>Removes a line, given as the entry or its 1-based index.</summary>
        Public Sub Remove(ByVal entry As Object)
            If TypeOf entry Is Entry Then _entries.Remove(entry) Else _entries.RemoveAt(CInt(entry) - 1)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _entries.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Entry
        Private ReadOnly _transaction As Transaction

        Friend Sub New(ByVal transaction As Transaction, ByVal item As RMSProduct, ByVal quantity As Decimal, ByVal price As Decimal)
            _transaction = transaction
            Me.Item = item
            QuantityPurchased = quantity
            Me.Price = price
            FullPrice = price
            Taxable = item.Taxable
        End Sub

        ''' <summary>The item as the host's Item table holds it (ID, ItemLookupCode, Description, Price, Cost, Weight, Taxable, Quantity on hand).</summary>
        Public ReadOnly Property Item As RMSProduct
        Public ReadOnly Property QuantityPurchased As Decimal
        ''' <summary>What a work order holds for later pick-up; the stand-in rings sales only, so 0.</summary>
        Public ReadOnly Property QuantityOnOrder As Decimal
        Public ReadOnly Property Price As Decimal
        ''' <summary>The price the line was added at (the item's price unless one was given), before any discount.</summary>
        Public ReadOnly Property FullPrice As Decimal
        Public ReadOnly Property Taxable As Boolean
        ''' <summary>1 = normal.</summary>
        Public Property PriceSource As Integer = 1

        Public ReadOnly Property Description As String
            Get
                Return Item.Description
            End Get
        End Property

        Public ReadOnly Property Quantity As Decimal
            Get
                Return QuantityPurchased
            End Get
        End Property

        ''' <summary>Extended cost: the item's cost times the quantity.</summary>
        Public ReadOnly Property CostOfGoods As Decimal
            Get
                Return Item.Cost * QuantityPurchased
            End Get
        End Property

        Friend ReadOnly Property ExtendedPrice As Decimal
            Get
                Return Math.Round(Price * QuantityPurchased, 2, MidpointRounding.AwayFromZero)
            End Get
        End Property

        Public ReadOnly Property Tax As Decimal
            Get
                Return If(Taxable, Math.Round(ExtendedPrice * _transaction.TaxRate, 2, MidpointRounding.AwayFromZero), 0D)
            End Get
        End Property

        ''' <summary>Changes the line's price; its full price stays.</summary>
        Public Sub SetPrice(ByVal price As Decimal)
            _Price = price
        End Sub

        ''' <summary>Returns 0 when done, 500 when the cashier lacks the privilege to change tax.</summary>
        Public Function SetTaxable(ByVal value As Boolean) As Integer
            If Not _transaction.Session.Cashier.HasPrivilege(Cashier.ChangeTaxPrivilege) Then Return 500
            _Taxable = value
            Return 0
        End Function
    End Class

    ''' <summary>The RMS customer on the transaction; ID 0 (Loaded False) when there is none.</summary>
    Public Class Customer
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property AccountNumber As String = ""
        Public ReadOnly Property FirstName As String = ""
        Public ReadOnly Property LastName As String = ""

        Public ReadOnly Property Loaded As Boolean
            Get
                Return ID <> 0
            End Get
        End Property

        Friend Sub Fill(ByVal row As DataRow)
            _ID = If(row Is Nothing, 0, CInt(row("ID")))
            _AccountNumber = If(row Is Nothing, "", CStr(row("AccountNumber")))
            _FirstName = If(row Is Nothing, "", CStr(row("FirstName")))
            _LastName = If(row Is Nothing, "", CStr(row("LastName")))
        End Sub
    End Class

    ''' <summary>Where the order ships to.</summary>
    Public Class Shipping
        Public ReadOnly Property Address As New Address()
    End Class

    Public Class Address
        Public Property Name As String = ""
        Public Property Company As String = ""
        Public Property StreetAddress As String = ""
        Public Property StreetAddress2 As String = ""
        Public Property City As String = ""
        Public Property State As String = ""
        Public Property Zip As String = ""
        Public Property Country As String = ""
        Public Property EmailAddress As String = ""
        Public Property PhoneNumber As String = ""
        Public Property FaxNumber As String = ""

        Public Overrides Function ToString() As String
            Return String.Join(", ", {Name, Company, StreetAddress, StreetAddress2, City, Trim(State & " " & Zip), Country, EmailAddress, PhoneNumber, FaxNumber}.Where(Function(s) s <> ""))
        End Function
    End Class

    Public Class Tender
        Public Property Description As String
        Public Property AmountIn As Decimal
        ''' <summary>Change given back.</summary>
        Public Property AmountOut As Decimal
    End Class
End Namespace
