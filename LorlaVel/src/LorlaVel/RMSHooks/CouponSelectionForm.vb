' Builds a coupon picker: on load it fills one list with the active coupons returned by the
' order-processing web service and a second list with the coupons already held in
' HookUtils.CurrentCoupons. Double-clicking an available coupon or pressing Apply copies it into
' the applied list, and the remove buttons take coupons out. On OK, the applied list replaces the
' contents of HookUtils.CurrentCoupons.
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.Base.Wrappers

Namespace LorlaVel.RMSHooks
Public Class CouponSelectionForm

	Private Sub CouponSelectionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim coupons As Coupon() = HookUtils.GetOrderProcessingWebService.GetAllActiveCoupons(CouponEntities.Coupon)


		lbCoupons.BeginUpdate()
		Dim availableCoupon As Coupon
		For Each availableCoupon In coupons
			' Coupons the service marks inactive are skipped, so only active ones become
			' selectable.
			If availableCoupon.Active = False Then
				Continue For
			End If
			lbCoupons.Items.Add(New CouponWrapper(availableCoupon))
		Next
		lbCoupons.EndUpdate()
		' Apply is only enabled when there is something to pick, and the first coupon is
		' preselected.
		If lbCoupons.Items.Count > 0 Then
			btnApply.Enabled = True
			lbCoupons.SelectedIndex = 0
		Else
			btnApply.Enabled = False
		End If

		' The shared coupon list may be unset, in which case the applied list starts empty.
		If (Not (HookUtils.CurrentCoupons Is Nothing)) Then
			Dim appliedCoupon As Coupon
			For Each appliedCoupon In HookUtils.CurrentCoupons
				lbApplied.Items.Add(New CouponWrapper(appliedCoupon))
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
		Dim index As Integer = lbApplied.SelectedIndex
		lbApplied.Items.RemoveAt(lbApplied.SelectedIndex)
		' Keeps a selection after removal: removing index 2 of 3 leaves 2 items, so index 1 is
		' selected; removing the only item disables both remove buttons.
		If index < lbApplied.Items.Count Then
			lbApplied.SelectedIndex = index
		Else
			If lbApplied.Items.Count = 0 Then
				btnRemove.Enabled = False
				btnRemoveAll.Enabled = False
			Else
				lbApplied.SelectedIndex = index - 1
			End If
		End If
	End Sub

	Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
		lbApplied.Items.Clear()
		btnRemove.Enabled = False
		btnRemoveAll.Enabled = False
	End Sub

	Private Sub lbCoupons_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lbCoupons.DoubleClick
		ApplyCoupon()
	End Sub

	Private Sub ApplyCoupon()
		Dim selectedCoupon As CouponWrapper = DirectCast(lbCoupons.SelectedItem, CouponWrapper)
		If selectedCoupon Is Nothing Then
			Return
		End If

		lbApplied.Items.Add(selectedCoupon)
		' The remove buttons only need enabling when the list goes from empty to one item.
		If lbApplied.Items.Count = 1 Then
			lbApplied.SelectedIndex = 0
			btnRemove.Enabled = True
			btnRemoveAll.Enabled = True
		End If
	End Sub


	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		' The shared list is rebuilt in the order the applied coupons appear on screen.
		HookUtils.CurrentCoupons.Clear()
		Dim appliedWrapper As CouponWrapper
		For Each appliedWrapper In lbApplied.Items
			HookUtils.CurrentCoupons.Add(appliedWrapper.Coupon)
		Next
	End Sub

End Class
End Namespace
