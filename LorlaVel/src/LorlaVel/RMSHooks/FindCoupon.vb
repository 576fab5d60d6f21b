' Shows the active coupons for this device's POS retail channel and records the one the user
' picks. Load fetches the coupons from the order-processing service. OK stores the selection, and
' a double-click stores it and closes with an OK result. Coupon stays Nothing until one of these
' runs with an item selected.
Imports LorlaVel.CommonControls
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.Base.Wrappers

Namespace LorlaVel.RMSHooks
Public Class FindCoupon
    Private _coupon As Coupon = Nothing

#Region "property"

    Public ReadOnly Property Coupon() As Coupon
        Get
            Return _coupon
        End Get
    End Property

#End Region

    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click

        If couponListBox.SelectedItem Is Nothing Then
            Exit Sub
        End If

        ' DirectCast relies on each list item being a CouponWrapper, as Load adds only those.
        _coupon = DirectCast(couponListBox.SelectedItem, CouponWrapper).Coupon

    End Sub

    Private Sub FindCoupon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim coupons As List(Of Coupon)

        Dim orderProcessingService As OrderProcessingClient = HookUtils.GetOrderProcessingWebService()
        coupons = orderProcessingService.GetAllActiveCouponsByChannel(POSConnector.Core.ConnectorSettings.Current.DeviceKey, Order.Channels.POSRetail, Coupon.Entities.Coupon)

        couponListBox.BeginUpdate()

        For Each item As Coupon In coupons

            ' Coupons flagged inactive in the returned list are still skipped here.
            If Not item.Active Then
                Continue For
            End If

            couponListBox.Items.Add(New CouponWrapper(item))

        Next

        couponListBox.EndUpdate()


        ' With no coupons OK stays disabled; otherwise the first is preselected so OK has a
        ' selection from the start.
        If couponListBox.Items.Count > 0 Then
            okButton.Enabled = True
            couponListBox.SelectedIndex = 0
        Else
            okButton.Enabled = False
        End If

    End Sub

    Private Sub couponListBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles couponListBox.DoubleClick

        If couponListBox.SelectedItem Is Nothing Then
            Exit Sub
        End If

        _coupon = DirectCast(couponListBox.SelectedItem, CouponWrapper).Coupon
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub
End Class
End Namespace
