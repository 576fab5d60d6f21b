' Runs after a receipt prints. For a sale (type 1) with a nonzero transaction number, it loads the
' saved SalesTransaction and copies the order id, tax group codes and global id from HookUtils'
' POS transaction info onto it. It then writes loyalty balance rows, all inside one DataAccess
' scope. Exceptions are only logged. The POS info held by HookUtils is cleared on every path, and
' True is always returned.
Imports EVT.RetailFramework
Imports EVT.RetailFramework.Attributes
Imports EVT.RetailFramework.BusinessTypes
Imports EVT.RetailFramework.DB
Imports EVT.RetailFramework.Entities
Imports EVT.RetailFramework.Interfaces
Imports EVT.RetailFramework.ServerServices
Imports EVT.RetailFramework.Validation
Imports System.Runtime.InteropServices

Imports EVT.RetailFramework.Logging

Namespace LanbeLor
    ''' <summary>
    ''' Updates the Sales Transaction with the EvtOrderId and TaxCode, 
    ''' generates the LoyaltyBalance row for the transaction. 
    ''' </summary>
    <ComVisible(True)> <Guid("CC296E12-3E9E-4593-912E-77A4A7F9C112")> <ProgId("LanbeLor.PrintReceiptHook")>
    Public Class PrintReceiptHook

        ''' <summary>
        ''' Process the Post Print Hook
        ''' </summary>
        ''' <param name="session">current register session</param>
        ''' <returns>False will halt further progress</returns>
        Public Function Process(ByVal session As Object) As Boolean
            ' The start time is captured before Try so the logged duration also covers runs that
            ' fail.
            Dim startTime As DateTime = DateTime.Now
            Try
                'If pos transaction, save EVT ids
                If Not session.Transaction Is Nothing AndAlso session.Transaction.TransactionType = 1 AndAlso CInt(session.Transaction.TransactionNumber) <> 0 Then
                    Dim salesTrans As SalesTransaction
                    ' If no SalesTransaction matches the number, nothing is written, but the POS
                    ' info is still cleared below.
                    salesTrans = BusinessRegistry.Factory.Load(Of SalesTransaction)(CInt(session.Transaction.TransactionNumber))
                    If Not salesTrans Is Nothing Then
                        Using dataAccess As New DataAccess(DbTransactionScope.NoTransaction)
                            Dim posTrans As POSTransaction = HookUtils.GetPOSTransactionInfo()
                            ' The header fields are copied only when an order id exists; the
                            ' balance rows below are written whenever the POS info is present,
                            ' even without an order id.
                            If Not posTrans Is Nothing AndAlso Not BusinessType.IsNull(posTrans.OrderEvtId) Then
                                salesTrans.EvtOrderId = posTrans.OrderEvtId
                                salesTrans.ProductTaxGroupCode = New BusinessString(posTrans.ShippingOptions.TaxCode)
                                ' When shipping is not taxed, ShippingTaxGroupCode keeps whatever
                                ' value was loaded.
                                If posTrans.ShippingOptions.TaxShipping Then
                                    salesTrans.ShippingTaxGroupCode = New BusinessString(posTrans.ShippingOptions.TaxCode)
                                End If
                                salesTrans.GlobalId = posTrans.TransactionGlobalId
                                salesTrans.EntityMapper.Save(salesTrans)
                            End If
                            ' Writes one LoyaltyBalance row per balance, keyed to the sale id; an
                            ' empty list, or no transaction info, writes none.
                            If Not posTrans Is Nothing Then
                                For Each balance As OrderBalance In posTrans.Info.Balances
                                    Dim balanceEntry As LoyaltyBalance = BusinessRegistry.Factory.CreateEntity(Of LoyaltyBalance)()
                                    balanceEntry.TransactionNumber = salesTrans.Id
                                    balanceEntry.ProductEvtId = balance.ItemId
                                    balanceEntry.Action = balance.Action
                                    balanceEntry.Value = balance.Value
                                    balanceEntry.LookupCode = balance.LookupCode
                                    balanceEntry.EntityMapper.Save(balanceEntry)
                                Next
                            End If
                            ' Complete is reached only when every save above succeeded; an
                            ' exception skips it, disposes the scope and goes to Catch.
                            dataAccess.Complete()
                        End Using
                    End If
                End If
            Catch ex As Exception
                Logger.LogException(EVT.RetailFramework.Logging.LogCategory.Default, ex, "PrintReceiptHook.Process")
            End Try

            ' This sits outside Try so the POS info is cleared even after a failure or a skipped
            ' transaction, keeping it from carrying over to the next sale.
            HookUtils.ClearPOSTransInfo()

            HookUtils.LogProcessTime("PrintReceiptHook", startTime)
            ' The hook always returns True, so receipt processing is never halted.
            Return True
        End Function

    End Class

End Namespace
