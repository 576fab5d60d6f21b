' Part of the stand-in for the maker's central service (see Program.vb): its gift cards.
Imports LorlaVel.VSFramework.OrderProcessing
Imports Newtonsoft.Json.Linq

Namespace CentralService
    ''' <summary>A gift card the service issued: inactive until a sale activates it.</summary>
    Public Class GiftCard
        Public Property CardNumber As String
        Public Property Active As Boolean
        Public Property Balance As Decimal
        ''' <summary>The loyalty customer of the sale that activated it.</summary>
        Public Property CustomerId As Integer
    End Class

    Partial Public Class Service
        ''' <summary>
        ''' Carries out a GiftCardRequest on the card. Refused, with the reason: an unknown card, an
        ''' inactive card (but to activate it), an active card to activate, an amount of 0 or less
        ''' (but to check), and taking off more than the balance.
        ''' </summary>
        Private Function ProcessGiftCard(ByVal request As JObject) As GiftCardResponse
            Dim number = request.Value(Of String)("CardNumber")
            Dim action As GiftCardAction = request.Value(Of Integer)("Action")
            Dim amount = request.Value(Of Decimal)("Amount")
            Dim card = _data.GiftCards.FirstOrDefault(Function(c) c.CardNumber = number)
            Dim refusal As String = Nothing
            If card Is Nothing Then
                refusal = "Unknown gift card " & number & "."
            ElseIf action = GiftCardAction.Activate AndAlso card.Active Then
                refusal = "Gift card " & number & " is already active."
            ElseIf action <> GiftCardAction.Activate AndAlso Not card.Active Then
                refusal = "Gift card " & number & " is not active."
            ElseIf action <> GiftCardAction.Check AndAlso amount <= 0 Then
                refusal = "The amount must be more than 0."
            ElseIf action = GiftCardAction.Decrement AndAlso amount > card.Balance Then
                refusal = String.Format("Gift card {0} has a balance of only {1:0.00}.", number, card.Balance)
            End If
            If refusal Is Nothing Then
                Select Case action
                    Case GiftCardAction.Activate
                        card.Active = True
                        card.Balance = amount
                        card.CustomerId = request.Value(Of Integer)("CustomerId")
                    Case GiftCardAction.Increment
                        card.Balance += amount
                    Case GiftCardAction.Decrement
                        card.Balance -= amount
                End Select
            End If
            Return New GiftCardResponse With {.Success = refusal Is Nothing, .Action = action, .CardBalance = If(card Is Nothing, 0D, card.Balance),
                .Message = If(refusal, String.Format("Gift card {0}: {1}balance {2:0.00}.", number, If(action = GiftCardAction.Check, "", String.Format("{0} {1:0.00} done, ", action, amount)), card.Balance))}
        End Function
    End Class
End Namespace
