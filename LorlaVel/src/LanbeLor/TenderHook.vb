Imports System.Runtime.InteropServices
Imports System.Math
Imports System.EnterpriseServices
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.CentralWebService
Imports GARLAVEX.RetailFramework.DB
Imports GARLAVEX.RetailFramework.Entities
Imports GARLAVEX.RetailFramework.Logging
Imports GARLAVEX.RetailFramework.BusinessTypes

Namespace LanbeLor
    ''' <summary>
    ''' The Guid is the COM class identifier and the ProgId is the name the host uses to create this
    ''' hook. Changing either means the hook must be registered again before the host can find it.
    ''' </summary>
    <ComVisible(True), Guid("EC0C3CEA-C549-4cfa-958B-3EE12DD042F4"), ProgIdAttribute("LanbeLor.TenderHook")> _
    Public Class TenderHook

#Region "RMS Hook Fields and Properties"
        ''' <summary>
        ''' These fields are typed Object, so every member access on them is resolved at run time. A
        ''' misspelled or missing member fails only when that line runs, and its exception reaches
        ''' the catch in Process, which fails the tender.
        ''' </summary>
        Private transaction As Object
        Private rmsSession As Object
        Private recallType As Integer
        Private transactionType As Integer
        Private cashier As Object

        ' An EVTRMSHook's entry point method - Process - is called by Microsoft RMS.
        ' When RMS calls this method, it passes a reference to its session 
        ' object. For more information about this object, see the RMS 
        ' documentation and help files.
        Public Function Process(ByVal session As Object) As Boolean
            Dim start As DateTime = DateTime.Now

            ' If running in "offline mode" (communication with GARLAVEX servers is down, or the GARLAVEX database connection was broken)
            ' then display a message to the user and abort the Hook processing.  The customer and loyalty data will not
            ' be updated.  The user may use GARLAVEXRetail X-Client to update the customer information after the main system
            ' comes back online.  Note: this condition can be detected and notification presented in the RMS Customer
            ' module.  This hook only needs to detect that it is running in "offline mode" and suggest to the operator
            ' that the customer information be updated manually when the connection to the main system is restored

            If MachineConfig.Current.HookOfflineMode Then
                ' In offline mode the tender goes ahead with no checks at all. Returns, voids,
                ' discounts, gift cards, card details, birth date and compliance are all skipped.
                MessageBox.Show("GARLAVEXRetail RMS Enhancement Module is currently running in offline mode.  " & _
                                "Customer and Loyalty information will not be updated." & Environment.NewLine & _
                                Environment.NewLine & "When database access is restored, enable GARLAVEXRetail POS Enhancement " & _
                                "Modules from the GARLAVEXRetail tray icon.", "GARLAVEXRetail Customer and Loyalty", MessageBoxButtons.OK, _
                                 MessageBoxIcon.Information)

                ' return success, because the app is running "silently" in the background
                ' without the GARLAVEXRetail TayIcon utility the user will not be aware weather the
                ' application is running in online/offline mode, or if it is running at all

                Return True
            End If

            ' The fields are filled again on each call, after the offline check, and the helper
            ' methods read them. recallType and transactionType are snapshots taken here, before
            ' discounts are merged back into the transaction.
            rmsSession = session
            transaction = rmsSession.Transaction
            recallType = transaction.RecallType
            transactionType = transaction.TransactionType
            cashier = session.Cashier
            Try
                ' Do Tender processing
                Process = ExecuteHook()

                ' Log total time taken for processing
                HookUtils.LogProcessTime("TenderHook", start)
            Catch ex As Exception
                ' Any exception from any step is logged, shown as a generic message and fails the
                ' tender. The processing time is logged only when ExecuteHook returns normally.
                Logger.LogException(LogCategory.DebugAssert, ex, "TenderHook")
                MsgBox("An error has occured while tendering this sale.  " & _
                       "Please try again.  If this problem persists, contact technical support for assistance")
                Return False
            End Try
        End Function
#End Region

#Region "Session Properties"
        Private _customer As Customer
        Private ReadOnly Property Customer() As Customer
            Get
                ' The customer is loaded at most once per hook instance and then cached, so later
                ' changes to the transaction's customer are not picked up. Until a customer has
                ' been loaded this returns Nothing, and the methods that need a customer skip
                ' their work. Both sides of And are evaluated.
                If transaction.Customer.Loaded = True And _customer Is Nothing Then
                    _customer = DB.EntityContext2.Load(Of Customer)(New BusinessId(CInt(transaction.Customer.ID)))
                End If

                Return _customer
            End Get
        End Property
#End Region

#Region "Private methods"
        ''' <summary>
        ''' Steps run in this order, and the first one that returns False stops the tender, so no
        ''' later step runs. Discounts are processed before the gift card checks read the entries.
        ''' Compliance runs last, so an order is submitted only after every other check has passed.
        ''' A birth date saved by CheckBirthdate stays saved even if compliance then fails.
        ''' </summary>
        Private Function ExecuteHook() As Boolean
            ' Return transactions are not handled by the Gift Card Extension module.  Display a message
            ' to the user suggesting to use the standard GARLAVEXRetail Order Return screen to respond
            ' to an item return

            If Not CheckReturn() Then
                Return False
            End If

            ' Void transactions are not handled by the Gift Card Extension module.  Display a message
            ' to the user suggesting to use the standard GARLAVEXRetail Order Void screen to respond
            ' to an item void

            If Not CheckVoid() Then
                Return False
            End If

            ' Process discounts (verify auto-discount order line items, process discounts manually
            ' applied at RMS to associate the discount with the customer and GARLAVEXRetail item code
            ' for accurate tax information) - item and shipping discounts are handled here.  Dollar
            ' discounts may be processed accurately even when assigned to a generic RMS item code, as
            ' they do not affect the tax information for the item

            If Not ProcessDiscounts() Then
                Return False
            End If

            ' Now check for Gift Cards...
            If Not ValidateGiftCardItems() Then
                Return False
            End If

            If Not VerifyGiftCardActions() Then
                Return False
            End If

            If Not ProcessGiftCardReturns() Then
                Return False
            End If

            If Not PopulateCreditCardInformation() Then
                Return False
            End If

            If Not CheckBirthdate() Then
                Return False
            End If

            If Not ProcessCompliance() Then
                Return False
            End If

            Return True
        End Function

        ' If the RMS Hook Processor is tendering a Return/Refund, check the return to see if it
        ' is based on an GARLAVEX Order, returning all items on the Order.  If the return encompasses 
        ' the entire original Order, display a message to the user suggesting they use the 
        ' GARLAVEXRetail Return Order function instead of Tendering the RMS Transaction

        Private Function CheckReturn() As Boolean
            ' We are only concerned with sales transactions that are RMS returns

            If Not (transactionType = 1) Or Not (recallType = 1) Then ' 1 =Sales, 1 = Return
                ' Only a sale recalled as a return gets past here. Every path below returns True,
                ' so this check informs the operator and never blocks the tender.
                Return True
            End If

            ' this transaction is an RMS return
            ' check to see if it is based off of an GARLAVEX Order
            ' and display an alert if it is in a Return Status

            If transaction.RecallId <> 0 Then
                ' RecallId is the identifier of the original sales transaction
                ' being returned
                Dim salesTxn = BusinessRegistry.Factory.Load(Of SalesTransaction)(CInt(transaction.RecallId))

                ' Notify the user that items have been returned.  If the returned items 
                ' encompass the entire associated Order, they may choose to return the Order
                ' instead of the RMS Transaction.  Just notify the user that voiding the RMS
                ' transaction will also void the associated Order in GARLAVEXRetail.

                If Not BusinessType.IsNull(salesTxn.GarlavexOrderId) Then
                    ' When the original sale is linked to an order, only this message is shown and
                    ' the loyalty entries are not examined.
                    MessageBox.Show("This transaction has an associated Order in GARLAVEX Director.  If you complete " & _
                        "this return in RMS you will also need to manually return the associated Order in your " & _
                        "GARLAVEX Director account.  If you wish to return the entire RMS transaction, then consider Voiding " & _
                        "the transaciton in RMS instead.  Voiding a transaction in RMS will automatically Cancel the " & _
                        "associated Order in GARLAVEX Director as well.", "GARLAVEXRetail POS Enhancement Pack", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Return LoyaltyBalance entries are Negative, so the original entries have
                    ' to be loaded to accurately recreate the loyalty information

                    Dim origLoyaltyPoints As Decimal = 0
                    Dim origLoyaltyDollars As Decimal = 0
                    ' Sums the loyalty entries of the original transaction by action. For example,
                    ' "UpdateLoyaltyPoints" entries of 50 and 25 give 75 points, shown as 75.00 by
                    ' the N format. Dollars use the current culture's currency format. Other
                    ' actions are ignored, and no message appears when both sums are zero.
                    Dim loyaltyBalances = BusinessRegistry.Factory.CreateEntity(Of LoyaltyBalance)().EntityMapper.Search( _
                                "TransactionNumber", CInt(transaction.RecallId))
                    If Not (loyaltyBalances Is Nothing) Then
                        If loyaltyBalances.Count > 0 Then
                            For Each entry As LoyaltyBalance In loyaltyBalances
                                If entry.Action = "UpdateLoyaltyPoints" Then
                                    origLoyaltyPoints = origLoyaltyPoints + CType(entry.Value, Decimal)
                                End If
                                If entry.Action = "UpdateLoyaltyDollars" Then
                                    origLoyaltyDollars = origLoyaltyDollars + CType(entry.Value, Decimal)
                                End If
                            Next
                            If Not (origLoyaltyPoints = 0 And origLoyaltyDollars = 0) Then
                                MessageBox.Show(String.Format("This transaction is associated with loyalty balances " & _
                                    "in GARLAVEX Director.  When the order was made, {0:N} loyalty points and " & _
                                    "{1:C} loyalty dollars were awarded.  If you complete this " & _
                                    "return in RMS you will also need to manually adjust the loyalty points in " & _
                                    "your GARLAVEX Director account.  If you wish to return the entire RMS transaction, " & _
                                     "then consider Voiding the transaciton in RMS instead.  Voiding a transaction " & _
                                    "in RMS will automatically update the associated loyalty balances in GARLAVEX Director.", _
                                        origLoyaltyPoints, origLoyaltyDollars), "GARLAVEXRetail POS Enhancement Pack", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
            End If
            Return True
        End Function

        ' If the RMS Hook Processor is tendering a Void, check the void to see if it
        ' is based on an GARLAVEX Order, voiding all items on the Order.  If the void 
        ' encompasses the entire original Order, display a message to the user 
        ' suggesting they use the GARLAVEXRetail Void Order function instead of Tendering 
        ' the RMS Transaction

        Private Function CheckVoid() As Boolean
            ' We are only concerned with sales transactions that are RMS voids

            If Not (transactionType = 1) Or Not (recallType = 3) Then ' 1 =Sales, 3 = Void
                ' Runs only for a sale recalled as a void with a non-zero RecallId. It may change
                ' entry taxes but always returns True.
                Return True
            End If

            ' this transaction is an RMS void
            ' check to see if it is based off of an GARLAVEX Order
            ' and display an alert if it is in a Void Status

            If (transaction.RecallId = 0) Then
                Return True
            End If

            ' RecallId is the identifier of the original sales transaction
            ' being voided
            Dim salesTxn = BusinessRegistry.Factory.Load(Of SalesTransaction)(CInt(transaction.RecallId))

            ' If the transaction had tax associated with it, load the original tax groups

            Dim productTaxGroup As TaxGroup = Nothing
            Dim shippingTaxGroup As TaxGroup = Nothing

            If Not (BusinessString.IsNullOrEmpty(salesTxn.ProductTaxGroupCode)) Then
                If productTaxGroup Is Nothing Then
                    productTaxGroup = BusinessRegistry.Factory.LoadByDomainId(Of TaxGroup)(salesTxn.ProductTaxGroupCode)
                    If (productTaxGroup Is Nothing) Then
                        MessageBox.Show(String.Format("This transaction was associated with an item tax " & _
                            "(Code '{0}') which no longer exists.  If you complete this " & _
                            "void, you may be returning a different amount of tax than was " & _
                            "originally charged.", salesTxn.ProductTaxGroupCode), "GARLAVEXRetail POS Enhancement Pack", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

            If Not (BusinessString.IsNullOrEmpty(salesTxn.ShippingTaxGroupCode)) Then
                shippingTaxGroup = BusinessRegistry.Factory.LoadByDomainId(Of TaxGroup)(salesTxn.ShippingTaxGroupCode)
                If (shippingTaxGroup Is Nothing) Then
                    MessageBox.Show(String.Format("The shipping charge in this transaction was associated with an item tax " & _
                        "(Code '{0}'), which no longer exists.  If you complete this void, " & _
                        "you may be returning a different amount of tax than was originally " & _
                        "charged.", salesTxn.ShippingTaxGroupCode), "GARLAVEXRetail POS Enhancement Pack", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' The RMS Transaction entries  must be re-taxed based on the original transaction, otherwise the 
            ' valudation hooks will fail (The Avalara Hooks validate every Void at the Item Level against the tax service)
            ' This situation can only happen if 1) a transaction is voided, 2) the item taxes are removed, 3) the transaction
            ' is re-opened and voided AGAIN, or held and recalled by the sane register

            ' If there are no taxes involved with this original transaction, return to the hook call stream since
            ' there is no reason to check the RMS transaction entries

            If (productTaxGroup Is Nothing) AndAlso (shippingTaxGroup Is Nothing) Then
                ' With neither tax group loaded, either because the codes were empty or because
                ' the groups no longer exist, the entries keep whatever taxes they have.
                Return True
            End If

            ' Get the "Taxable" property of the Void transaction.

            Dim voidTaxable As Boolean = transaction.Taxable

            Dim productTaxItem = Nothing
            Dim shippingTaxItem = Nothing

            ' Find the correct taxes for the current void

            ' Find the tax item objects that match the original transaction's product and shipping tax groups.
            ' If no matching tax item exists, the item will be null.

            For Each taxItem In transaction.ItemTaxes
                ' Tax items are matched by Id against the tax group Id converted to Integer. If
                ' several items match, the last one in ItemTaxes wins. A group with no matching
                ' item leaves its entries unchanged.
                If (Not (productTaxGroup Is Nothing)) Then
                    If (taxItem.Id = CInt(productTaxGroup.Id)) Then
                        productTaxItem = taxItem
                    End If
                End If
                If (Not (shippingTaxGroup Is Nothing)) Then
                    If (taxItem.Id = CInt(shippingTaxGroup.Id)) Then
                        shippingTaxItem = taxItem
                    End If
                End If
            Next

            ' And then set the RMS Transaction entries to match the void taxes

            For Each entry In rmsSession.Transaction.Entries

                ' Entries with the EVTSHIPSERVICE lookup code take the shipping tax whatever their
                ' Taxable flag. Every other entry takes the product tax only when it is taxable.
                If (CStr(entry.Item.ItemLookupCode) <> "EVTSHIPSERVICE") Then

                    ' Set the item entry tax to the correct tax group, if the entry
                    ' is taxable and a matching product tax was found

                    If (entry.Taxable AndAlso Not productTaxItem Is Nothing) Then
                        entry.SetItemTax(productTaxItem)
                    End If
                Else
                    If (Not shippingTaxItem Is Nothing) Then
                        entry.SetItemTax(shippingTaxItem)
                    End If
                End If
            Next

            ' The order returns unchanged
            Return True
        End Function

        ''' <summary>
        ''' Process potential discounts in the current transaction both RMS and GARLAVEXRetail discounts will be processed in GARLAVEXRetail.
        ''' </summary>
        Private Function ProcessDiscounts() As Boolean
            ' Any exception inside this block, including one from the merge, asks the operator
            ' whether to continue. The default button is No, so pressing Enter fails the tender.
            ' Yes continues with the discount step unfinished.
            Try
                ' Only process discounts if the GARLAVEXRetail system is configured to support discounts
                If Not IsAutoDiscountEnabled() Then
                    Logger.LogTrace(LogCategory.DebugTrace, LogTraceLevel.Information, "TenderHook.ProcessDiscounts", _
                        "Skip auto-processing based on site setting.")
                    Return True
                End If

                ' Discounts are tied to sales transactions only
                If (rmsSession.Transaction.TransactionType <> 1) Then
                    ' The transaction type is read from the session here, not from the cached
                    ' field.
                    Logger.LogTrace(LogCategory.DebugTrace, LogTraceLevel.Information, "TenderHook.ProcessDiscounts", _
                        "Skip processing on everything but Sales Transactions (transaction type = {0})", _
                        rmsSession.Transaction.TransactionType)
                    Return True
                End If

                Logger.LogTrace(LogCategory.DebugTrace, LogTraceLevel.Information, "TenderHook.ProcessDiscounts", _
                    "Found sales transaction (transaction type = {0})", _
                    rmsSession.Transaction.TransactionType)

                ' Prepare the discount processing form
                ' Before showing the form, convert the transaction to a pseudo order

                Using discountForm = New DiscountsForm()
                    discountForm.Session = rmsSession
                    discountForm.AutoDisplayMode = True

                    ' Show the form to the user

                    Logger.LogTrace(LogCategory.DebugTrace, "TenderHook.ProcessDiscounts", "Displaying DiscountForm")
                    ' Cancel on the discount form fails the whole tender. Any other result merges
                    ' the form's order back into the RMS transaction.
                    If discountForm.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                        Logger.LogTrace(LogCategory.DebugTrace, "TenderHook.ProcessDiscounts", _
                            "DiscountForm returned false - discounts won't be processed - failing the tender hook call.")

                        Return False
                    End If

                    ' Merge our copy of the order (with discounts) back into the
                    ' RMS transaction

                    Logger.LogTrace(LogCategory.DebugTrace, "TenderHook.ProcessDiscounts", _
                        "Merging discount information back into original order.")
                    HookUtils.SalesOrderToTransaction(rmsSession, discountForm.Order, _
                                                      discountForm.ApplyFrequentBuyDiscounts, discountForm.IgnoreDiscounts)
                End Using

            Catch ex As VSFApplicationException
                Dim errorMsg As String = "A critical error has occured: " & ex.Message & _
                    Environment.NewLine & Environment.NewLine & "Contine to tender this sale?"
                If MsgBox(errorMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "GARLAVEXRetail") = MsgBoxResult.No Then
                    Return False
                End If
            Catch ex As Exception
                Dim errorMsg As String = "A critical error has occured: " & ex.Message & _
                    Environment.NewLine & Environment.NewLine & "Contine to tender this sale?"
                If MsgBox(errorMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "GARLAVEXRetail") = MsgBoxResult.No Then
                    Return False
                End If
            End Try

            ' Verify that the site is authorized to use discounts, then process any active discounts in the 
            ' transaction
            ' To process discounts, GARLAVEX localizes the discountready and the original item codes, processes
            ' the discount information within GARLAVEXRetail, then reconciles the GARLAVEX item codes and tax types
            ' by updating the local RMS transaction.

            Return True
        End Function

        ' When tendering, if the credit card screen is used, some information may not be filled in, 
        ' even if available in the GARLAVEX database.  Populate the available information
        ' so that the card may be processed with additional details

        Private Function PopulateCreditCardInformation() As Boolean

            ' Credit card information is only available for customer accounts
            If Customer Is Nothing Then
                Return True
            End If

            ' Credit card information is only available in GARLAVEX accounts that were
            ' registered/updated from the RMS Session screens

            For Each tender In transaction.Tenders
                ' Every tender that requires credit or debit card details gets the account number
                ' and expiration from CustomText4 and CustomText5, overwriting anything already
                ' entered. Other tenders are left as they are, and this method never fails the
                ' tender.
                If (tender.RequireCreditCardInfo Or tender.RequireDebitCardInfo) Then
                    tender.AccountNumber = CStr(Customer.CustomText4)
                    tender.AccountExpiration = CStr(Customer.CustomText5)
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Prompts only for a sale with a loaded customer, when the machine setting requires a
        ''' birth date and the customer has none. Cancel fails the tender. Otherwise the birth date
        ''' is saved to the database at once, before the remaining steps run.
        ''' </summary>
        Private Function CheckBirthdate() As Boolean

            ' Age information is only available for customer accounts
            If Customer Is Nothing Then
                Return True
            End If

            If transactionType <> 1 Then
                ' 1 =Sales Only
                Return True
            End If

            ' Has this customer's birthdate been collected?

            If MachineConfig.Current.BirthDateRequired And BusinessType.IsNull(Customer.BirthDate) Then
                ' Check for permissions is handled by the Customer Complete form

                ' Prompt the operator for a birth date
                Using birthDateForm As New BirthDateForm()
                    If birthDateForm.ShowDialog() = DialogResult.Cancel Then
                        Return False
                    Else
                        Customer.BirthDate = birthDateForm.BirthDate
                        DB.EntityContext(Of Customer).Save(Customer)
                    End If
                End Using
            End If

            Return True
        End Function

#Region "Gift Card Processing"
        ' Once a transaction is tendered, validate that GARLAVEX Gift Card QOH is accurate
        Private Function ValidateGiftCardItems() As Boolean

            ' Only gift card sales are handled by the GARLAVEX Gift Card Module
            If Not (transaction.TransactionType = 1 Or transaction.TransactionType = 2) Then ' 1 = Sales, 2 = Returns
                Return True
            End If
            ' Only GIFTCARDSALE lines with a non-zero quantity are checked, and only for sales and
            ' returns. A price of exactly zero fails the tender. A lookup code of Nothing makes
            ' StartsWith throw, which Process turns into a failed tender.
            For Each entry In transaction.Entries
                Dim itemLookupCode As String = entry.Item.ItemLookupCode

                If Not (itemLookupCode.StartsWith("GIFTCARDSALE", StringComparison.OrdinalIgnoreCase) _
                        And (entry.QuantityPurchased <> 0)) Then
                    Continue For
                End If

                If (entry.Price = 0) Then
                    MsgBox("Error!  Gift Card sales cannot be sold for zero dollar ($0.00) amounts.", _
                        MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "GARLAVEXRetail Transaction Error")
                    Return False
                End If
            Next

            Return True
        End Function

        ' Once a transaction is tendered, check the transaction information to see if a gift 
        ' card is being activated or deactivated.  If an activation or deactivation is attempted
        ' and the transaction does not meet the conditions for a gift card action, notify the 
        ' user that no transaction will occur
        Private Function VerifyGiftCardActions() As Boolean

            ' Both GIFTCARDSALE and GIFTCARDINC lines count, case-insensitively, for any
            ' transaction type. Each such line must have a quantity of 1 or -1, and only one such
            ' line is allowed. For example, one line of quantity 2 fails, and so do two lines of
            ' quantity 1. Lines with quantity 0 are ignored.
            Dim hasCard As Boolean = False

            For Each entry In transaction.Entries
                Dim itemLookupCode As String = entry.Item.ItemLookupCode

                If Not ((itemLookupCode.StartsWith("GIFTCARDSALE", StringComparison.OrdinalIgnoreCase) _
                        Or itemLookupCode.StartsWith("GIFTCARDINC", StringComparison.OrdinalIgnoreCase)) _
                        And (entry.QuantityPurchased <> 0)) Then
                    Continue For
                End If

                ' Allow a single card to be sold or returned per entry
                If (entry.QuantityPurchased > 1) Or (entry.QuantityPurchased < -1) Then
                    MsgBox("You may only sell or return one gift card per transaction.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Gift Card Activation")
                    Return False
                End If

                If (hasCard) Then
                    MsgBox("You may only sell or return one gift card per transaction.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Gift Card Activation")
                    Return False
                End If

                ' Only allow one gift card sale or return per transaction
                hasCard = True
            Next

            Return True
        End Function

        Private Function ProcessGiftCardReturns() As Boolean
            ' Once a transaction is tendered, check the transaction information to see if a gift 
            ' card has been marked as returned.  It it has, check to make sure the transaction is
            ' within the rules for a gift card to apply.  If the conditions of the transaction do 
            ' not match the conditions for a gift card action, notify the user that no transaction 
            ' will occur.
            For Each entry In transaction.Entries
                Dim itemLookupCode As String = entry.Item.ItemLookupCode
                ' Lines with quantity 0 are not skipped here. The sign test below gives them no
                ' action.
                If Not (itemLookupCode.StartsWith("GIFTCARDSALE", StringComparison.OrdinalIgnoreCase) _
                        Or itemLookupCode.StartsWith("GIFTCARDINC", StringComparison.OrdinalIgnoreCase)) Then
                    Continue For
                End If

                ' Item refers to a Gift Card
                Dim action As GiftCardForm.GiftCardFormAction = GiftCardForm.GiftCardFormAction.All
                Select Case recallType
                    Case 0, 4, 5 ' 0 = Normal, 4 = Order, 5 = Lay-by
                        If ((entry.QuantityPurchased > 0) And (entry.Price < 0)) Or ((entry.QuantityPurchased < 0) And (entry.Price > 0)) Then
                            action = GiftCardForm.GiftCardFormAction.ReturnCard
                        End If
                    Case 1 ' Return
                        If ((entry.QuantityPurchased > 0) And (entry.Price < 0)) Or ((entry.QuantityPurchased < 0) And (entry.Price > 0)) Then
                            action = GiftCardForm.GiftCardFormAction.ReturnCard
                        End If
                    Case 3 ' Void
                        If ((entry.QuantityPurchased > 0) And (entry.Price < 0)) Or ((entry.QuantityPurchased < 0) And (entry.Price > 0)) Then
                            action = GiftCardForm.GiftCardFormAction.Void
                        End If
                End Select

                If Not (action = GiftCardForm.GiftCardFormAction.All) Then
                    Using gcForm As New GiftCardForm()
                        gcForm.RegisterId = rmsSession.Register.ID
                        gcForm.CardAmount = Abs(entry.Price)
                        gcForm.CardCount = Abs(entry.QuantityPurchased)
                        gcForm.Action = action
                        gcForm.InTransaction = True
                        ' The form opens once for each matching line, and Cancel on any of them
                        ' fails the tender.
                        If gcForm.ShowDialog() = DialogResult.Cancel Then
                            Return False
                        End If
                    End Using
                End If
            Next

            ' Transaction will process normally
            Return True
        End Function
#End Region

        ''' <summary>
        ''' Runs only for a sale with a loaded customer whose recall type is not 1, 2 or 3 and which
        ''' contains the EVTSHIPSERVICE product. A missing site record, shipping service, built
        ''' order, or purchaser or receiver state each fails the tender with a message.
        ''' </summary>
        Private Function ProcessCompliance() As Boolean
            ' Customer Compliance only runs if there is a customer record, GARLAVEX Ship Service
            ' is being used and compliance is turned on.  You may choose to "alert" the user
            ' even if compliance is turned off, but every order in GARLAVEX is Check Complianced before
            ' it is shipped, so resubmitting the orders for compliance in RMS is not required 
            ' even if GARLAVEX Compliance is turned off.

            If Customer Is Nothing Then
                Return True
            End If

            ' We are only concerned with sales transactions

            If (transactionType <> 1) Then ' 1 =Sales
                Return True
            End If

            ' GARLAVEX Ship Services can be used for returns, but compliance only applies to Shipping

            If (recallType = 1 Or recallType = 2 Or recallType = 3) Then
                Return True
            End If

            If Not HookUtils.IsProductInTransaction(transaction, "EVTSHIPSERVICE") Then
                Return True
            End If

            ' Get the Site ID
            Dim site = BusinessRegistry.Factory.LoadByGarlavexId(Of Site)(New BusinessId(GlobalRegistry.SiteId))

            If (site Is Nothing) Then
                MsgBox("Unable to submit shipment order to GARLAVEXRetail." & System.Environment.NewLine & System.Environment.NewLine & _
                        "Unable to load local site information.", MsgBoxStyle.OkOnly, "GARLAVEXRetail POS Enhancement Pack")
                Logger.LogWarning(LogCategory.DebugTrace, "TenderHook.ProcessCompliance", "Unable to load site information.")
                Return False
            End If

            ' CTRL Compliance is a POS feature.  It may be skipped, but every order will be compliance
            ' checked before it is shipped -- we do not want to force the end-user to compliance check
            ' an order twice, but we can inform them that it is turned Off or not explictly tested if
            ' they choose to submit the order with compliance turned Off
            ' Do check compliance

            ' Is a shipping method selected?

            If (transaction.Shipping.Service Is Nothing) Then
                MsgBox("Unable to submit shipment order to GARLAVEXRetail." & System.Environment.NewLine & System.Environment.NewLine & _
                        "This order cannot be completed until a shipping service is selected.  Please select a shipping service to continue.", _
                        MsgBoxStyle.OkOnly, "GARLAVEXRetail POS Enhancement Pack")
                Return False
            End If

            ' Build the order  
            Dim order = HookUtils.BuildSalesOrder(rmsSession, Customer, transaction, False, True)
            If (order Is Nothing) Then
                MsgBox("Unable to submit shipment order to GARLAVEXRetail." & System.Environment.NewLine & System.Environment.NewLine & _
                        "Unable to build sales order.  Verify the RMS transaction and customer information.", _
                        MsgBoxStyle.OkOnly, "GARLAVEXRetail POS Enhancement Pack")
                Logger.LogWarning(LogCategory.DebugTrace, "TenderHook.ProcessCompliance", "Unable to build sales order.")
                Return False
            End If

            If (order.Purchaser.Address.State Is Nothing) Then
                MsgBox("Unable to submit shipment order to GARLAVEXRetail." & System.Environment.NewLine & System.Environment.NewLine & _
                        "The customer's billing state is not a valid US state name or abbreviation.  Shipping request cannot be completed.", _
                        MsgBoxStyle.OkOnly, "GARLAVEXRetail POS Enhancement Pack")
                Return False
            End If

            If (order.Receiver.Address.State Is Nothing) Then
                MsgBox("Unable to submit shipment order to GARLAVEXRetail." & System.Environment.NewLine & System.Environment.NewLine & _
                        "The customer's shipping state is not a valid US state name or abbreviation.  Shipping request cannot be completed.", _
                        MsgBoxStyle.OkOnly, "GARLAVEXRetail POS Enhancement Pack")
                Return False
            End If

            ' Mark the order as deleted, so it is not added to the local POS Order ViewModel
            ' The User can not see the Shipping Order - if it is imported it will display twice in the Order 
            ' List Screen and could result in variance errors being reported on the "second" order imported
            ' (duplicate package tracking numbers are applied to the two individual orders that will result in
            '  the loss of tracking information)
            ' The Transaction Order is the customer record - the Shipping Order is simply used as an interface for
            ' CTRL Compliance and Shipping Engines.

            order.OrderDeleted = True

            ' Set the transaction status to Not Committed until compliance check competes
            ' POSTransactionState
            HookUtils.UpdatePOSTransactionState(transaction, POSTransactionState.NotCommitted)

            ' Before this form opens, the order is flagged deleted and the POS transaction is set
            ' to NotCommitted. If the form does not close with OK, the tender fails and the state
            ' stays NotCommitted.
            Using submitForm As New SubmitOrderAsync()
                ' Pass the order information
                submitForm.Customer = Customer
                submitForm.CashierName = cashier.Name
                submitForm.RMSTransaction = transaction

                ' With compliance disabled on the site, the order is still submitted through the
                ' form, only without the compliance check.
                If site.ComplianceEnabled Then
                    submitForm.CheckCompliance = True
                    submitForm.ComplianceAction = CTRLComplianceAction.None
                Else
                    submitForm.CheckCompliance = False
                End If

                submitForm.Order = order

                Dim result As DialogResult = submitForm.ShowDialog()

                ' if the order was actually sent to the server, update the 
                ' package status and mark the POS Transaction for Update

                ' This logic is required because the form does a deferred
                ' save and the user has a chance to Cancel the submittal 
                ' (cancel the compliance passed request or hit ESC to skip
                ' sending the order) - the user may have changed the address
                ' and sent the order successfully both times - one time from
                ' the RMS hook, and then again when they reship the order


                If (submitForm.OrderSubmitted) Then
                    ' the order was saved
                    HookUtils.UpdateOrderId(order.GarlavexId)
                    ' This runs whenever the form reports the order as submitted, however the
                    ' dialog closed. The order and package IDs are therefore recorded even when
                    ' the tender fails below.
                    HookUtils.UpdatePackageId(order)
                End If


                ' An OK result with no result object, or with a passed result, marks the order
                ' POSCleared and lets the tender go on.
                If result = DialogResult.OK Then
                    ' Order successfully submitted (or not)

                    If (Not submitForm.Result Is Nothing AndAlso Not submitForm.Result.Passed) Then

                        ' Set the "not committed" flag, so the order stays in the POS until reshipped

                        Using alertForm As New ComplianceAlert()
                            alertForm.Result = submitForm.Result
                            Dim alertResult As DialogResult = alertForm.ShowDialog()
                            If alertResult = DialogResult.OK Then
                                ' Only the RMS transaction's shipping address is changed from the
                                ' alert. The tender fails below whether or not the operator
                                ' accepted it, and the state is set to Waiting.
                                UpdateAddresses(order, alertForm.Address1, alertForm.City, alertForm.State, alertForm.ZipCode)
                            End If
                        End Using

                        ' POSTransactionState
                        HookUtils.UpdatePOSTransactionState(transaction, POSTransactionState.Waiting)

                        Return False
                    Else
                        ' mark the Order with a tag telling us this order has passed Compliance checking by the POS Enhancement Pack

                        HookUtils.UpdateComplianceFlags(OrderComplianceFlags.POSCleared)
                    End If
                Else
                    ' show the user why the order was not successfully delivered

                    If Not (submitForm.ErrorInformation Is Nothing) Then
                        ' When no error information is available, the tender fails without any
                        ' message.
                        MsgBox("Unable to submit shipment order to GARLAVEXRetail." & System.Environment.NewLine & System.Environment.NewLine & _
                                submitForm.ErrorInformation.Message, MsgBoxStyle.OkOnly, "GARLAVEXRetail POS Enhancement Pack")
                    End If

                    ' return False to prevent tendering the order

                    Return False
                End If
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Writes straight into the transaction's shipping address; no customer record is saved
        ''' here.
        ''' </summary>
        Private Sub UpdateAddresses(ByVal order As SalesOrder, ByVal address As String, ByVal city As String, ByVal state As String, ByVal zip As String)
            ' the current transaction uses an RMS Customer and CANNOT be modified or saved
            ' RMS has a new address for the customer, so update the shipping address of the transaction

            transaction.Shipping.Address.StreetAddress = address
            transaction.Shipping.Address.City = city
            transaction.Shipping.Address.State = state
            transaction.Shipping.Address.Zip = zip
        End Sub

        ' check the GARLAVEX SiteConfig settings to see if AutoDiscount is enabled
        Private Function IsAutoDiscountEnabled() As Boolean
            Dim site = BusinessRegistry.Factory.LoadByGarlavexId(Of Site)(New BusinessId(GlobalRegistry.SiteId))
            ' With no site record this returns False, so discounts are skipped without a message.
            If (site Is Nothing) Then
                Return False
            End If

            Return site.POSLoyaltyEnabled
        End Function
#End Region

    End Class

End Namespace
