' A dialog for building the list of coupons applied to an order. On load, the left list is filled
' with active coupons from the database mapper, and the right list is pre-filled from
' CouponsSelected, which the caller sets before showing the form. Applying a coupon, by button or
' by double-click, adds a new OrderCoupon copied from the selected coupon. OK copies the right
' list into a new ArrayList that the caller reads back through CouponsSelected. The remove buttons
' are enabled only while the applied list has items.
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.Entities

Namespace LanbeLor
Public Class CouponSelectionForm
    Private _couponsSelected As ArrayList

    ''' <summary>
    ''' The value set here must be an ArrayList, and its items must be OrderCoupon, because Load
    ''' casts each one when filling the applied list.
    ''' </summary>
    Public Property CouponsSelected() As Object
        Get
            Return _couponsSelected
        End Get
        Set(ByVal Value As Object)
            _couponsSelected = Value
        End Set
    End Property

    Private Sub CouponSelectionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim coupons As ArrayList = GARLAVEX.RetailFramework.DB.DBEntityMapper.GetMapper(Of Coupon)().GetAll()
        lbCoupons.BeginUpdate()
        Dim availableCoupon As Coupon
        For Each availableCoupon In coupons
            If availableCoupon.IsActive Then
                lbCoupons.Items.Add(availableCoupon)
            End If
        Next
        lbCoupons.EndUpdate()
        ' Selecting the first coupon means Apply has an item to act on as soon as the form opens.
        If lbCoupons.Items.Count > 0 Then
            btnApply.Enabled = True
            lbCoupons.SelectedIndex = 0
        Else
            btnApply.Enabled = False
        End If
        If Not _couponsSelected Is Nothing Then
            Dim coupon As OrderCoupon
            For Each coupon In _couponsSelected
                lbApplied.Items.Add(coupon)
            Next
        End If
        If lbApplied.Items.Count > 0 Then
            lbApplied.SelectedIndex = 0
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
        Else
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyCoupon()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' The old index is saved before removal. For example, with 3 items, removing index 2
        ' leaves 2 items, so index 1 is selected; removing index 0 selects the new index 0, which
        ' is the item that was below it.
        Dim idx As Int32 = lbApplied.SelectedIndex
        lbApplied.Items.RemoveAt(lbApplied.SelectedIndex)
        If idx < lbApplied.Items.Count Then
            'select below item
            lbApplied.SelectedIndex = idx
        ElseIf lbApplied.Items.Count = 0 Then
            ' dont have any item
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
        Else
            'select the above item
            lbApplied.SelectedIndex = idx - 1
        End If
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        lbApplied.Items.Clear()
        btnRemove.Enabled = False
        btnRemoveAll.Enabled = False
    End Sub

    Private Sub lbCoupons_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbCoupons.DoubleClick
        ApplyCoupon()
    End Sub

    Private Sub ApplyCoupon()

        Dim selectedCoupon As Coupon = CType(lbCoupons.SelectedItem, Coupon)
        If selectedCoupon Is Nothing Then Return
        ' A fresh entity is created each time, so applying the same coupon twice adds two separate
        ' entries.
        Dim ordCoupon As OrderCoupon = CType(BusinessRegistry.Factory, VSFFactory).CreateEntity(Of OrderCoupon)()
        ordCoupon.Name = selectedCoupon.Name
        ordCoupon.GarlavexId = selectedCoupon.GarlavexId
        ordCoupon.Code = selectedCoupon.Code
        ordCoupon.Active = True
        lbApplied.Items.Add(ordCoupon)
        ' Only the first addition selects an item and enables the remove buttons; later additions
        ' keep the current selection.
        If lbApplied.Items.Count = 1 Then
            lbApplied.SelectedIndex = 0
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'add to stored coupon list
        _couponsSelected = New ArrayList()
        Dim coupon As OrderCoupon
        For Each coupon In lbApplied.Items
            _couponsSelected.Add(coupon)
        Next
    End Sub
End Class
End Namespace
