' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the changes of a customer's loyalty balances.
Namespace LorlaVel.VSFramework.OrderProcessing
    ''' <summary>A change of a customer's loyalty balance: Action names the balance, Value the change (negative: taken off).</summary>
    Public Class OrderBalance
        Public Const UpdateLoyaltyPoints As String = "UpdateLoyaltyPoints"
        Public Const UpdateLoyaltyDollars As String = "UpdateLoyaltyDollars"

        Public Property Action As String
        Public Property Value As Decimal
    End Class
End Namespace
