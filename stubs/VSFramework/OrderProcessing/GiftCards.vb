' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the gift-card request and answer of the central service.
Imports LorlaVel.VSFramework.Helpers

Namespace LorlaVel.VSFramework.OrderProcessing
    ''' <summary>What a request does to the card: Activate and Increment put value on it, Decrement takes value off.</summary>
    Public Enum GiftCardAction
        Activate
        Increment
        Check
        Decrement
    End Enum

    Public Class GiftCardRequest
        ''' <summary>cardData: a swipe's raw track or the number as typed.</summary>
        Public Sub New(ByVal cardData As String)
            CardNumber = New FinancialCard(cardData).CardNumber
        End Sub

        Public Property CardNumber As String
        Public Property Action As GiftCardAction
        Public Property Amount As Decimal
        Public Property RegisterId As Integer
        ''' <summary>The loyalty customer of the sale; 0 when there is none.</summary>
        Public Property CustomerId As Integer
    End Class

    ''' <summary>Action is the request's; CardBalance the card's balance after it.</summary>
    Public Class GiftCardResponse
        Public Property Success As Boolean
        Public Property Action As GiftCardAction
        Public Property CardBalance As Decimal
        Public Property Message As String
    End Class
End Namespace
