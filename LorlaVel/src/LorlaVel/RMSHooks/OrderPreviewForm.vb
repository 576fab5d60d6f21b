' Fills a grid with one row per cart line and a subtotal label from a cart that the caller sets
' before the form loads. The Load handler turns each line into a grid row and adds each line's
' extended price to the subtotal. Lines with any item or order discount are drawn in one shared
' bold font, and they can carry a second description line with a discount code. The Description
' column takes whatever width the other columns leave, both at Load and on each later resize, and
' a flag keeps resize handling off until Load has run.
Imports LorlaVel.VSFramework.OrderProcessing
Imports LoyaltyService.DTO
Imports LorlaVel.VSFramework.DTOs

Namespace LorlaVel.RMSHooks
Public Class OrderPreviewForm
    ''' <summary>
    ''' Stays False until Load starts, so Resize events raised before Load leave the Description
    ''' column alone.
    ''' </summary>
    Dim handleResize As Boolean = False
    ''' <summary>The one bold font of the discounted rows, made at Load and disposed with the form.</summary>
    Private _boldFont As Font

#Region " Private Members "
    Private _cart As CartResponseDto
    Private _info As OrderInfo
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Must be set before the form loads, because Load reads _cart.Lines with no null check.
    ''' </summary>
    Public WriteOnly Property Cart() As CartResponseDto
        Set(ByVal value As CartResponseDto)
            _cart = value
        End Set
    End Property
#End Region

#Region " Listview Handlers "
    Private Sub lbEntry_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles lbEntry.Resize
        If handleResize Then
            ' Description gets the grid width minus the seven other columns and 3 more pixels; for
            ' example, an 800-pixel grid whose other columns total 500 leaves Description 297.
            lbEntry.Columns("Description").Width = lbEntry.Width - (lbEntry.Columns("Quantity").Width + lbEntry.Columns("Price").Width +
                        lbEntry.Columns("SalePrice").Width + lbEntry.Columns("Discount").Width + lbEntry.Columns("ExtendedPrice").Width + lbEntry.Columns("Tax").Width +
                        lbEntry.Columns("OrderDiscount").Width + 3)
        End If
    End Sub
#End Region
    Private Sub OrderPreviewForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        handleResize = True
        ' the standard columns have already consumed the room they need.  The rest goes to the frist column
        lbEntry.Columns("Description").Width = lbEntry.Width - (lbEntry.Columns("Quantity").Width + lbEntry.Columns("Price").Width +
                        lbEntry.Columns("SalePrice").Width + lbEntry.Columns("Discount").Width + lbEntry.Columns("ExtendedPrice").Width + lbEntry.Columns("Tax").Width +
                        lbEntry.Columns("OrderDiscount").Width + 3)

        Dim subTotal As Decimal = 0
        Dim newRow As Integer
        Dim descriptionText As String
        Dim lineTotal As Decimal
        _boldFont = New Font(Font, FontStyle.Bold)
        For Each line In _cart.Lines
            newRow = lbEntry.Rows.Add()
            Dim discountApplied As Boolean = False
            Dim lineFont As Font = Font

            ' A line counts as discounted when its item and order discounts together are positive;
            ' for example, Discount 2 with OrderDiscount 0 makes every cell of the row bold.
            If line.Discount + line.OrderDiscount > 0 Then
                discountApplied = True
                lineFont = _boldFont
            End If

            descriptionText = ""
            If discountApplied Then
                If Not String.IsNullOrWhiteSpace(line.DiscountReasonCode) Then
                    ' The code goes on a second line of the same cell, and the row height is
                    ' doubled so that wrapping can show both lines; a discounted line with no
                    ' reason code keeps a single line.
                    descriptionText = String.Format(vbLf & "Discount Code: {0}", line.DiscountReasonCode)
                    lbEntry.Rows(newRow).Height *= 2
                End If

                lbEntry.Rows(newRow).Cells("Description").Value = line.ProductName & descriptionText
                lbEntry.Rows(newRow).Cells("Description").Style.WrapMode = DataGridViewTriState.True
                lbEntry.Rows(newRow).Cells("Description").Style.Alignment = DataGridViewContentAlignment.TopLeft
            Else
                lbEntry.Rows(newRow).Cells("Description").Value = line.ProductName.ToString()
            End If
            ' Extended price uses NetPrice, not Price or SalePrice; for example, quantity 3 at net
            ' 4.50 gives 13.50, and this value feeds the subtotal.
            lineTotal = line.Quantity * line.NetPrice

            lbEntry.Rows(newRow).Cells("Description").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("Description").Style.Alignment = DataGridViewContentAlignment.TopLeft

            lbEntry.Rows(newRow).Cells("Quantity").Value = line.Quantity
            lbEntry.Rows(newRow).Cells("Quantity").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("Quantity").Style.Alignment = DataGridViewContentAlignment.TopRight

            lbEntry.Rows(newRow).Cells("Price").Value = line.Price
            lbEntry.Rows(newRow).Cells("Price").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("Price").Style.Format = "C"
            lbEntry.Rows(newRow).Cells("Price").Style.Alignment = DataGridViewContentAlignment.TopRight

            ' SalePrice is stored as text that is already formatted, while Price keeps a number
            ' and is formatted through Style.Format.
            lbEntry.Rows(newRow).Cells("SalePrice").Value = line.SalePrice.ToString("C")
            lbEntry.Rows(newRow).Cells("SalePrice").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("SalePrice").Style.Alignment = DataGridViewContentAlignment.TopRight

            ' Both discounts are negated so that they show as negative currency amounts.
            lbEntry.Rows(newRow).Cells("Discount").Value = -line.Discount
            lbEntry.Rows(newRow).Cells("Discount").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("Discount").Style.Format = "C"
            lbEntry.Rows(newRow).Cells("Discount").Style.Alignment = DataGridViewContentAlignment.TopRight

            lbEntry.Rows(newRow).Cells("OrderDiscount").Value = -line.OrderDiscount
            lbEntry.Rows(newRow).Cells("OrderDiscount").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("OrderDiscount").Style.Format = "C"
            lbEntry.Rows(newRow).Cells("OrderDiscount").Style.Alignment = DataGridViewContentAlignment.TopRight

            lbEntry.Rows(newRow).Cells("ExtendedPrice").Value = lineTotal
            lbEntry.Rows(newRow).Cells("ExtendedPrice").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("ExtendedPrice").Style.Alignment = DataGridViewContentAlignment.TopRight
            lbEntry.Rows(newRow).Cells("ExtendedPrice").Style.Format = "C"

            ' Tax is the sum of the line's tax detail amounts, or zero when the line has no
            ' details. It is shown in the row but is not added to the subtotal.
            lbEntry.Rows(newRow).Cells("Tax").Value = If(line.TaxDetails IsNot Nothing, line.TaxDetails.Sum(Function(t As TaxDetailDto) t.Amount), 0D)
            lbEntry.Rows(newRow).Cells("Tax").Style.Font = lineFont
            lbEntry.Rows(newRow).Cells("Tax").Style.Alignment = DataGridViewContentAlignment.TopCenter
            lbEntry.Rows(newRow).Cells("Tax").Style.Format = "C"

            subTotal += lineTotal
        Next
        ' The subtotal holds only extended prices, so tax is not included.
        lblSubTotalAmount.Text = subTotal.ToString("C")
    End Sub
End Class
End Namespace
