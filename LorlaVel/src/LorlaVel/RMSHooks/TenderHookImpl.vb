Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.Logging
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>
''' The tender check. Its steps run in order, and the first one that returns False cancels the
''' tender, so no later step runs.
''' </summary>
Public Class TenderHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' 	Processes the hook
    ''' </summary>
    ''' <returns> False cancels the tender </returns>
    Public Function Process() As Boolean
        ' With loyalty processing off, or the hooks offline, the tender goes ahead with no checks.
        If CheckForDisabledHooks() OrElse HookUserSettings.Current.HookOffline Then Return True

        Dim startTime As DateTime = DateTime.Now
        Try
            ' Returns: the loyalty a recalled sale earned, taken back.
            If Not CheckReturn() Then Return False

            If Not ProcessDiscounts() Then Return False

            ' Gift cards: the card lines and the gift-card tender queued for TenderEnd.
            If Not ProcessGiftCards() Then Return False

            ' Compliance: the ship order submitted and checked.
            If Not ProcessCompliance() Then Return False

            LogProcessTime("TenderHook", startTime)
            Return True
        Catch ex As Exception
            ' Any error from any step is logged, shown, and fails the tender.
            Logger.LogException(LogCategory.Hook, ex, "TenderHook")
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "An error has occurred while tendering this sale.  Please try again.  If this problem persists, contact technical support for assistance." &
                                         Environment.NewLine & Environment.NewLine & ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For a sale with a loyalty customer: the loyalty calculation and its summary, which shows only
    ''' when coupons apply. Cancel there, or a calculation cancelled or failed, fails the tender. On OK
    ''' the calculated transaction and its info are kept for the receipt and, with
    ''' MergeOrderWithTransaction, the calculated prices go onto the host's entries.
    ''' </summary>
    Private Function ProcessDiscounts() As Boolean
        If Session.Transaction.TransactionType <> 1 OrElse GetTransInfo().LoadedCustomer Is Nothing OrElse Not HookUserSettings.Current.EnablePOSLoyalty Then Return True

        Dim discounts As New CalculateDiscountsHookImpl(Session)
        If discounts.ShowDiscounts(True) <> DialogResult.OK Then Return False

        Dim cart As CartResponseDto = discounts.CalculatedCart
        Dim calculated As New Transaction With {.CustomerId = GetTransInfo().LoadedCustomer.Id, .OrderDiscount = cart.OrderDiscount}
        Dim mergeLines As New List(Of TrxMergeLine)
        ' The calculator answers line for line, in the order of the host's entries.
        For Each line In cart.Lines
            Dim discount As New LineDiscount With {.ProductDiscount = line.Price - line.SalePrice + line.Discount, .OrderDiscount = line.OrderDiscount}
            calculated.Lines.Add(New OrderLine With {.LookupCode = line.ProductCode, .ProductName = line.ProductName, .Quantity = line.Quantity, .Price = line.Price, .ProductDiscount = discount.ProductDiscount})
            ' Price source 16 marks a price set by this code, 1 a normal one.
            mergeLines.Add(New TrxMergeLine(line.ProductCode, Nothing, If(discount.ProductDiscount + discount.OrderDiscount = 0, 1, 16), line.Quantity, False, Nothing) With {
                           .LineId = mergeLines.Count + 1, .Price = line.Price - discount.ProductDiscount - discount.OrderDiscount})
        Next

        Dim info As New OrderInfo
        info.Discounts.AddRange(cart.AppliedDiscounts.Select(Function(d) New OrderDiscount With {.Rule = New DiscountRule With {.Name = d.Name}}))
        info.Coupons.AddRange(GetTransInfo().CurrentCoupons.Where(Function(c) cart.AppliedCoupons.Any(Function(a) a.Code = c.Code)).Select(Function(c) New OrderCoupon With {.Id = c.Id}))
        GetTransInfo().CalculatedTransaction = calculated
        GetTransInfo().OrderInfo = info

        If HookUserSettings.Current.MergeOrderWithTransaction Then MergeWithTransaction(mergeLines)
        Return True
    End Function

    ''' <summary>
    ''' The sale's gift-card lines and the gift-card tender. A card sold for nothing fails the tender,
    ''' and so, unless EnableMultipleGiftCards, do more than one card line or a line of more than one
    ''' card. A line that gives cards back (its quantity and price of opposite signs) returns them, or
    ''' for a recalled void voids them, at once in GiftCardForm, where Cancel fails the tender. Each
    ''' card sold or added to is queued for TenderEnd at the line's price, and with the gift-card
    ''' tender the sale's total is queued to be redeemed. The list is made again at each tender.
    ''' </summary>
    Private Function ProcessGiftCards() As Boolean
        Dim transaction = Session.Transaction
        Dim queue = GetTransInfo().GiftCardTransactionList
        queue.Clear()
        Dim cardLines = 0
        For Each entry In transaction.Entries
            Dim code As String = entry.Item.ItemLookupCode
            Dim activate = code.StartsWith(RMSConnectorSettings.Current.GiftCardActivateLookupCode, StringComparison.OrdinalIgnoreCase)
            If entry.QuantityPurchased = 0 OrElse Not (activate OrElse code.StartsWith(RMSConnectorSettings.Current.GiftCardIncrementLookupCode, StringComparison.OrdinalIgnoreCase)) Then Continue For

            ' Only sales (1) and returns (2) sell cards.
            If activate AndAlso entry.Price = 0 AndAlso (transaction.TransactionType = 1 OrElse transaction.TransactionType = 2) Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Gift Card sales cannot be sold for zero dollar ($0.00) amounts.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            cardLines += 1
            If Not HookUserSettings.Current.EnableMultipleGiftCards AndAlso (cardLines > 1 OrElse Math.Abs(entry.QuantityPurchased) > 1) Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "You may only sell or return one gift card per transaction.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Dim cards = CInt(Math.Abs(entry.QuantityPurchased))
            If entry.QuantityPurchased * entry.Price > 0 Then
                For card = 1 To cards
                    queue.Add(New GiftCardTransaction With {.Action = If(activate, GiftCardTransaction.Actions.Activate, GiftCardTransaction.Actions.AddBalance), .Amount = Math.Abs(entry.Price)})
                Next
            ElseIf entry.QuantityPurchased * entry.Price < 0 AndAlso {0, 1, 3, 4, 5}.Contains(CInt(transaction.RecallType)) Then
                ' Recall type 3 is a void; a sale (0), return (1), order (4) or lay-by (5) returns the cards.
                Using form As New GiftCardForm With {.RegisterId = Session.Register.ID, .CardAmount = Math.Abs(entry.Price), .CardCount = cards, .InTransaction = True,
                                                     .Action = If(transaction.RecallType = 3, GiftCardForm.GiftCardFormAction.Void, GiftCardForm.GiftCardFormAction.ReturnCard)}
                    If RMSHelpers.DisplayDialog(form) = DialogResult.Cancel Then Return False
                End Using
            End If
        Next

        If GetTransInfo().GiftCardTender Then queue.Add(New GiftCardTransaction With {.Action = GiftCardTransaction.Actions.Redeem, .Amount = transaction.Total})
        Return True
    End Function

    ''' <summary>
    ''' Writes each line's calculated price and price source onto its entry. A gift card keeps its
    ''' price, which is the card's value (see DiscountsForm).
    ''' </summary>
    Private Sub MergeWithTransaction(ByVal mergeLines As List(Of TrxMergeLine))
        For Each line In mergeLines
            If DiscountsForm.IsGiftCardProduct(line.LookupCode) Then Continue For

            Dim entry = Session.Transaction.Entries(line.LineId)
            If entry.Price <> line.Price Then entry.SetPrice(line.Price)
            entry.PriceSource = line.PriceSource
        Next
    End Sub

    ''' <summary>
    ''' For a sale recalled as a return: what the original sale earned and used of the customer's
    ''' loyalty (its order data), of which the cashier takes back up to that in LoyaltyReturnForm; the
    ''' customer's balances change by it at once. Cancel there, or a refused change, fails the tender.
    ''' </summary>
    Private Function CheckReturn() As Boolean
        If Session.Transaction.RecallType <> 1 OrElse Session.Transaction.RecallId = 0 Then Return True

        Dim trx As Transaction = Nothing, order As Order = Nothing, info As OrderInfo = Nothing
        HookUtils.LoadOrderData(CInt(Session.Transaction.RecallId), trx, order, info)
        If trx Is Nothing OrElse info Is Nothing Then Return True
        Dim points = info.Balances.Where(Function(b) b.Action = OrderBalance.UpdateLoyaltyPoints).Sum(Function(b) b.Value)
        Dim dollars = info.Balances.Where(Function(b) b.Action = OrderBalance.UpdateLoyaltyDollars).Sum(Function(b) b.Value)
        If points = 0 AndAlso dollars = 0 Then Return True

        Using returnForm As New LoyaltyReturnForm
            returnForm.MaximumDollars = dollars
            returnForm.MaximumPoints = points
            returnForm.ReturnedDollars = dollars
            returnForm.ReturnedPoints = points
            If RMSHelpers.DisplayDialog(returnForm) <> DialogResult.OK Then Return False

            Using submit As New SubmitLoyaltyAsync
                submit.Customer = New Customer With {.Id = trx.CustomerId}
                submit.Balances = New List(Of OrderBalance) From {
                    New OrderBalance With {.Action = OrderBalance.UpdateLoyaltyPoints, .Value = -returnForm.ReturnedPoints},
                    New OrderBalance With {.Action = OrderBalance.UpdateLoyaltyDollars, .Value = -returnForm.ReturnedDollars}}
                If RMSHelpers.DisplayDialog(submit) = DialogResult.OK Then Return True
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "The loyalty of the returned sale could not be taken back." &
                                             If(submit.ErrorInformation Is Nothing, "", Environment.NewLine & Environment.NewLine & submit.ErrorInformation.Message), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End Using
        End Using
    End Function
End Class
End Namespace
