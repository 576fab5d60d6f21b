Imports LorlaVel.VSFramework.Logging

Namespace LorlaVel.RMSHooks
''' <summary>
''' After the receipt: keeps the sale's calculated transaction, order and order info with the saved
''' sale (b_OrderData), then clears the per-transaction state.
''' </summary>
Public Class PrintReceiptHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Always returns True: an error is only logged, and the state is cleared on every path.
    ''' </summary>
    Public Function Process() As Boolean
        Dim startTime As DateTime = DateTime.Now

        Try
            Dim transaction = Session.Transaction
            ' Only a completed sale: the host has given it its transaction number.
            If transaction IsNot Nothing AndAlso transaction.TransactionType = 1 AndAlso CInt(transaction.TransactionNumber) <> 0 Then
                Dim info As TransactionInfo = GetTransInfo()
                HookUtils.SaveOrderData(CInt(transaction.TransactionNumber), info.CalculatedTransaction, info.CurrentOrder, info.OrderInfo)
            End If
        Catch ex As Exception
            Logger.LogException(LogCategory.Hook, ex, "PrintReceiptHook")
        End Try

        InitializeTransInfo()

        LogProcessTime("PrintReceiptHook", startTime)
        Return True
    End Function
End Class
End Namespace
