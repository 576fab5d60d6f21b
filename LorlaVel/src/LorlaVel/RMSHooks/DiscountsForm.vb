' Shows the result of a cart calculation (sale prices, discounts, coupons and loyalty) and lets
' the cashier apply coupons, exclude discounts or preview the order. The caller must set
' CalculatedCart before the form loads, because Load and every handler read it without a null
' check; Coupons, IsManager, ExcludedDiscounts and AutomatedProcessing are set the same way. On
' Load the gift card check decides whether OK is enabled, and then ShowDiscounts fills the text
' boxes or, under automated processing, closes the form at once with OK. The coupon and exclusion
' dialogs close this form with Retry, so the caller can recalculate and read Coupons back.
Imports System.Text
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.VSFramework.DTOs

Namespace LorlaVel.RMSHooks
Public Class DiscountsForm

    ''' <summary>
    ''' Supplied only through the write-only CalculatedCart property and never created here, so it
    ''' must be set before the form is shown.
    ''' </summary>
    Private _calculatedCart As CartResponseDto = Nothing
    Private _customerExists As Boolean = False
    ''' <summary>
    ''' When true, ShowDiscounts may close the form with OK during Load before the cashier sees it.
    ''' </summary>
    Private _automatedProcessing As Boolean = False
    Private _isManager As Boolean = False

    ''' <summary>
    ''' Handed to the ApplyCoupons dialog and replaced with that dialog's list when it returns OK;
    ''' the caller reads the new list through Coupons after a Retry result.
    ''' </summary>
    Private _coupons As List(Of Coupon)

    Public Property IsManager As Boolean
        Get
            Return _isManager
        End Get
        Set(ByVal value As Boolean)
            _isManager = value
        End Set
    End Property

    Public WriteOnly Property CalculatedCart As CartResponseDto
        Set(ByVal value As CartResponseDto)
            _calculatedCart = value
        End Set
    End Property

    Public Property Coupons As List(Of Coupon)
        Get
            Return _coupons
        End Get
        Set(ByVal value As List(Of Coupon))
            _coupons = value
        End Set
    End Property

    Public Property CustomerExists As Boolean
        Get
            Return _customerExists
        End Get
        Set(ByVal value As Boolean)
            _customerExists = value
        End Set
    End Property

    Public WriteOnly Property AutomatedProcessing As Boolean
        Set(ByVal value As Boolean)
            _automatedProcessing = value
        End Set
    End Property

    ''' <summary>The discounts the cashier excluded from the calculation; Exclude... rewrites it in place.</summary>
    Public Property ExcludedDiscounts As List(Of CartDiscountDto)

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    End Sub

    Private Sub DiscountsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The gift card check must run before ShowDiscounts, because the automatic close there
        ' tests btnOK.Enabled.
        If CheckForOrderDiscountsWithGiftCards() Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If

        ShowDiscounts()
    End Sub

    ' This function is used with the Order Level Discount check as gift cards aren't valid
    ' for order level discounts, so you cant change the price of the Gift Card.
    Private Function CheckForOrderDiscountsWithGiftCards() As Boolean
        ' Example: an OrderDiscount of 0 passes with no line scan; a nonzero discount with no gift
        ' card lines also passes; a nonzero discount with any gift card line shows the error and
        ' returns False.
        If _calculatedCart.OrderDiscount = 0 Then Return True
        If Not _calculatedCart.Lines.Any(Function(line) IsGiftCardProduct(line.ProductCode)) Then Return True

        MessageBox.Show(Me, "Order level discounts are not supported when activating or incrementing gift cards.  Please exclude all order level discounts or remove the gift card sales from the transaction before tendering.", _
            "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Return False
    End Function

    ''' <summary>
    ''' A code matches when it starts with either configured lookup code, ignoring case, so "abc123"
    ''' matches a configured code of "ABC". No return type is declared, so the Boolean result is
    ''' returned as Object.
    ''' </summary>
    Friend Shared Function IsGiftCardProduct(lookupCode As String)

        If lookupCode.StartsWith(RMSConnectorSettings.Current.GiftCardActivateLookupCode, StringComparison.InvariantCultureIgnoreCase) OrElse
            lookupCode.StartsWith(RMSConnectorSettings.Current.GiftCardIncrementLookupCode, StringComparison.InvariantCultureIgnoreCase) Then
            Return True
        End If

        Return False
    End Function

    Private Sub ShowDiscounts()

        Dim bExistsBlock As Boolean = False

        Dim discountText As New StringBuilder()
        Dim couponText As New StringBuilder()
        Dim loyaltyText As New StringBuilder()
        Dim priceText As New StringBuilder()

        ' Each section is built in its own StringBuilder so that an empty section can later get
        ' its own placeholder text.
        For Each appliedPrice As CartPriceDto In _calculatedCart.AppliedPrices
            priceText.AppendFormat("Applied Price: {0} ({1})", appliedPrice.Name, appliedPrice.Code)
            priceText.AppendLine()
        Next appliedPrice

        For Each appliedDiscount As CartDiscountDto In _calculatedCart.AppliedDiscounts
            discountText.AppendFormat("Applied Discount: {0} ({1})", appliedDiscount.Name, appliedDiscount.Code)
            discountText.AppendLine()
        Next appliedDiscount

        For Each appliedCoupon As CartCouponDto In _calculatedCart.AppliedCoupons
            couponText.AppendFormat("Applied Coupon: {0} ({1})", appliedCoupon.Name, appliedCoupon.Code)
            couponText.AppendLine()
        Next appliedCoupon

        ' A zero amount adds no line. For example, 50 points accrued and 0 used gives the single
        ' line "Will accrue 50" followed by the client's loyalty points label.
        If _calculatedCart.LoyaltyPointsAccrued <> 0 Then
            loyaltyText.AppendFormat("Will accrue {0} {1}", _calculatedCart.LoyaltyPointsAccrued, CustomerView.CurrentClient.CustomerLabels.LoyaltyPoints)
            loyaltyText.AppendLine()
        End If

        If _calculatedCart.LoyaltyPointsUsed <> 0 Then
            loyaltyText.AppendFormat("Will use {0} {1}", _calculatedCart.LoyaltyPointsUsed, CustomerView.CurrentClient.CustomerLabels.LoyaltyPoints)
            loyaltyText.AppendLine()
        End If

        If _calculatedCart.LoyaltyCurrencyAccrued <> 0 Then
            loyaltyText.AppendFormat("Will accrue {0} {1}", _calculatedCart.LoyaltyCurrencyAccrued, CustomerView.CurrentClient.CustomerLabels.LoyaltyDollars)
            loyaltyText.AppendLine()
        End If


        ' With no coupons, automated processing accepts the result without showing anything, even
        ' when discounts or loyalty apply, unless the gift card check disabled OK. This runs during Load.
        If _automatedProcessing AndAlso _calculatedCart.AppliedCoupons.Count = 0 AndAlso btnOK.Enabled Then
            DialogResult = DialogResult.OK
            Close()
            Return
        End If

        ' Placeholders are added only after the automatic close check, so they are never shown for
        ' a form that closes at once. An empty collection gives a zero length here.
        If couponText.Length = 0 Then
            couponText.AppendLine("No coupons have been applied")
        End If

        If discountText.Length = 0 Then
            discountText.AppendLine("No discounts are available.")
        End If

        If priceText.Length = 0 Then
            priceText.AppendLine("No sale prices are available.")
        End If

        If loyaltyText.Length = 0 Then
            loyaltyText.AppendLine("No loyalty accrual or usage.")
        End If


        ' All four boxes are written together, so each one holds either its list or its
        ' placeholder.
        tbPricing.Text = priceText.ToString()
        tbDiscount.Text = discountText.ToString()
        tbLoyalty.Text = loyaltyText.ToString()
        tbAppliedCoupons.Text = couponText.ToString()

    End Sub

    Private Sub btnApplyCoupon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyCoupon.Click
        Using applyCouponsDialog As New ApplyCoupons

            ' The dialog receives the manager flag, so coupon rules tied to manager rights follow
            ' the same setting as this form.
            applyCouponsDialog.CurrentCoupons = _coupons
            applyCouponsDialog.IsManager = IsManager

            Dim result As DialogResult = applyCouponsDialog.ShowDialog(Me)

            ' On any result other than OK, the coupon list stays unchanged and this form stays
            ' open.
            If result = Windows.Forms.DialogResult.OK Then
                _coupons = applyCouponsDialog.CurrentCoupons
                Me.DialogResult = Windows.Forms.DialogResult.Retry
                Me.Close()
            End If
        End Using
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        Using previewForm As New OrderPreviewForm

            ' The preview result is ignored, and this form stays open afterwards.
            previewForm.Cart = Me._calculatedCart
            previewForm.ShowDialog(Me)

        End Using

    End Sub

    ''' <summary>
    ''' OK on the exclusions closes this form with Retry, so the caller can recalculate without them.
    ''' </summary>
    Private Sub btnExclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExclude.Click
        Using excludeDialog As New ExcludeDiscountsForm
            excludeDialog.DiscountList = _calculatedCart.AppliedDiscounts
            excludeDialog.ExcludedDiscountList = ExcludedDiscounts
            ' Any result other than OK leaves this form open.
            If excludeDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.DialogResult = Windows.Forms.DialogResult.Retry
                Me.Close()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Linear search by Rule.Id that returns the first match, or Nothing when the array is Nothing
    ''' or holds no match.
    ''' </summary>
    Private Function FindDiscountInDiscountList(ByVal discountId As Integer, ByVal discounts As OrderDiscount()) As OrderDiscount

        If discounts Is Nothing Then Return Nothing

        For Each d In discounts
            If d.Rule.Id = discountId Then
                Return d
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Linear search by coupon Id that returns the first match, or Nothing when the list is Nothing
    ''' or holds no match.
    ''' </summary>
    Private Function FindCouponInCouponList(ByVal couponId As Integer, ByVal coupons As List(Of OrderCoupon)) As OrderCoupon

        If coupons Is Nothing Then Return Nothing

        For Each c As OrderCoupon In coupons
            If c.Id = couponId Then
                Return c
            End If
        Next

        Return Nothing

    End Function

End Class
End Namespace
