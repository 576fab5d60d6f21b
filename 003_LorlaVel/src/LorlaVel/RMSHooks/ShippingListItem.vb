Namespace LorlaVel.RMSHooks
Public Class ShippingListItem
    Private _item As Object
    ''' <summary>
    ''' ToString returns Nothing rather than any text from Item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nothing
    End Function
    Public Property Item() As Object
        Get
            Return _item
        End Get
        Set(ByVal Value As Object)
            _item = Value
        End Set
    End Property
End Class
End Namespace
