' Holds a per-item quantity record keyed by a lookup code, and a set of hook categories that can
' be combined.
Option Strict On
Option Explicit On

Imports EVT.RetailFramework.Interfaces
Imports EVT.RetailFramework.Entities

Namespace LanbeLor

    Public Class TransactionItemRecord
        Public Property LookupCode As String
        Public Property DiscountSource As DiscountSource
        Public Property Bought As Double
        Public Property Returned As Double
        Public Property FromCentral As Double
    End Class

    ''' <summary>
    ''' Each member is a distinct power of two, so values combine with Or and test with And; None is
    ''' zero, meaning no category.
    ''' </summary>
    <Flags()> Public Enum HookList
        None = 0
        Director = 1
        Discounting = 2
        CustomerView = 4
        GiftCards = 8
        Shipping = 16
    End Enum

End Namespace
