' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports LorlaVel.VSFramework.Mapper

Namespace LorlaVel.VSFramework.Entities
    ''' <summary>An RMS item (table Item); its business key is the item lookup code.</summary>
    <DBTable("Item", "ItemLookupCode")>
    Public Class RMSProduct
        Public Property ID As Integer
        Public Property ItemLookupCode As String
        Public Property Description As String
        Public Property Price As Decimal
        Public Property Cost As Decimal
        Public Property Weight As Decimal
        Public Property Taxable As Boolean
        ''' <summary>Quantity on hand.</summary>
        Public Property Quantity As Decimal
    End Class
End Namespace
