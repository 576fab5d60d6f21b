Imports LorlaVel.VSFramework.OrderProcessing
Namespace LorlaVel.RMSHooks
Public Class ShippingListItem
    Private _item As Object
    ''' <summary>
    ''' "Address1 City, State Zip"; an empty item means a new address is to be entered.
    ''' </summary>
    Public Overrides Function ToString() As String
        If _item Is Nothing Then Return "<New Shipping Address>"
        If TypeOf (_item) Is ShippingAddress Then
            Dim address As ShippingAddress = CType(_item, ShippingAddress)
            Return String.Format("{0} {1}, {2} {3}", address.Address1, address.City, address.State, address.ZipCode)
        End If

        ' A non-address item shows as an empty string.
        Return ""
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
