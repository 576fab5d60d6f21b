Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.Dialogs
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration

Namespace LorlaVel.RMSHooks
Public Class TenderEndHookImpl
    Inherits BaseHookImpl
    Private _giftTransIndex As Integer = 0

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' Returns True on every path, including disabled processing and an empty list, so this hook
    ''' never stops the tender from ending.
    ''' </summary>
    Public Function Process() As Boolean
        ' NOTE: this method signature and return type (Boolean) are required by the 'hook system'

        If RMSConnectorSettings.Current.NoLoyaltyProcessing Then Return True

        SubmitLoyalty()

        ' if we aren't enabled for gift card processing, return
        If Not CurrentDevice.GiftEnabled Then Return True

        Dim giftCardTransList As List(Of GiftCardTransaction) = GetTransInfo().GiftCardTransactionList

        'PLCSS-298 If GiftCardTransactionList is null or there are not gift cards, then simply return 
        If giftCardTransList Is Nothing OrElse giftCardTransList.Count = 0 Then Return True

        'PLCSS-298 Sort GiftCardTransaction List so indirect gift card transactions are processed last
        'Indirect gift card transactions can only happen once direct gift card transactions are processed
        giftCardTransList.Sort(AddressOf OrderByAction)

        'If there are gift card trans, then process it 
        Using processingDialog As New GiftCardProcessing
            ' Without a loaded customer, CustomerId is left at its default.
            If GetTransInfo().LoadedCustomer IsNot Nothing Then
                processingDialog.CustomerId = GetTransInfo().LoadedCustomer.Id
            End If
            processingDialog.TransList = giftCardTransList
            'PLCSS-626 Action Code occurs on active Dialog
            RMSHelpers.DisplayDialog(processingDialog)
        End Using

        Return True ' always signal success
    End Function

    ''' <summary>
    ''' Submits the loaded customer's loyalty for the sale: the loyalty dollars tendered and, when the
    ''' tender calculated the sale, what it earns and uses, which then goes with the sale's order info
    ''' for the receipt to keep (a return takes it back). A refusal is shown; the sale still ends.
    ''' </summary>
    Private Sub SubmitLoyalty()
        Dim info As TransactionInfo = GetTransInfo()
        If info.LoadedCustomer Is Nothing OrElse (info.CalculatedTransaction Is Nothing AndAlso info.LoyaltyBalances.Count = 0) Then Return

        Using submit As New SubmitLoyaltyAsync
            submit.Customer = info.LoadedCustomer
            submit.Balances = info.LoyaltyBalances
            If info.CalculatedTransaction IsNot Nothing Then submit.Cart = GetCartRequest(info.CurrentCoupons, info.ExcludedDiscounts)
            If RMSHelpers.DisplayDialog(submit) <> DialogResult.OK Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "The loyalty balances of this sale were not submitted." &
                                             If(submit.ErrorInformation Is Nothing, "", Environment.NewLine & Environment.NewLine & submit.ErrorInformation.Message), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf info.OrderInfo IsNot Nothing Then
                info.OrderInfo.Balances.AddRange(submit.EarnedBalances)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Sorts by Action value, lowest first. List.Sort is unstable, so transactions with equal
    ''' actions have no guaranteed relative order.
    ''' </summary>
    Private Function OrderByAction(ByVal x As GiftCardTransaction, ByVal y As GiftCardTransaction) As Integer
        If x.Action < y.Action Then
            Return -1
        ElseIf x.Action > y.Action Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
End Namespace
