' Holds one line's data as settable properties: lookup and external keys, flags, price source,
' prices, discounts, quantity and reason codes.
Namespace LorlaVel.RMSHooks
Public Class TrxMergeLine
    ''' <summary>
    ''' Also fills LookupCode and TagAlongParentKey, which the shorter constructor leaves as
    ''' Nothing.
    ''' </summary>
    Public Sub New(lookupCode As String, externalKey As String, priceSource As Integer, quantity As Decimal, newLine As Boolean, tagAlongParentKey As String)
        Me.LookupCode = lookupCode
        Me.ExternalKey = externalKey
        Me.PriceSource = priceSource
        Me.Quantity = quantity
        Me.NewLine = newLine
        Me.TagAlongParentKey = tagAlongParentKey
    End Sub

    ''' <summary>
    ''' Sets only key, price source, quantity and new-line flag; LookupCode and TagAlongParentKey
    ''' stay Nothing.
    ''' </summary>
    Public Sub New(externalKey As String, priceSource As Integer, quantity As Decimal, newLine As Boolean)
        Me.ExternalKey = externalKey
        Me.PriceSource = priceSource
        Me.Quantity = quantity
        Me.NewLine = newLine
    End Sub

    ''' <summary>
    ''' Neither constructor sets LineId, Used, Override, the prices, discounts or reason codes, so
    ''' these stay zero, False or Nothing until assigned.
    ''' </summary>
    Public Property LineId As Integer
    Public Property LookupCode As String
    Public Property ExternalKey As String
    Public Property Used As Boolean
    Public Property NewLine As Boolean
    Public Property [Override] As Boolean
    Public Property PriceSource As Integer
    Public Property FullPrice As Decimal
    Public Property Price As Decimal
    Public Property LineDiscount As Decimal
    Public Property OrderDiscount As Decimal
    Public Property Quantity As Decimal
    Public Property DiscountReasonCode As String
    Public Property ReturnReasonCode As String
    Public Property TagAlongParentKey As String
End Class
End Namespace
