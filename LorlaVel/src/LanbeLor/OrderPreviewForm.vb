' Builds a preview grid of an order: one row for each order line in Items, then one bold row for
' each positive order-level discount in Discounts, and a subtotal label below. Both lists are read
' once, at Load, so they must be assigned before the form is shown; a list left as Nothing adds no
' rows. Whenever the grid is resized after Load, the other six columns keep their widths and
' Description takes whatever space is left. Each discounted row shares one bold font, created at
' Load.
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.Entities
Imports System.Windows.Forms

Namespace LanbeLor
Public Class OrderPreviewForm

    ''' <summary>
    ''' Every element must be an OrderDiscount, because the Load loop casts each one to that type.
    ''' </summary>
    Public Discounts As ArrayList
    ''' <summary>
    ''' Every element must be an OrderLine, because the Load loop casts each one to that type.
    ''' </summary>
    Public Items As ArrayList
    ''' <summary>
    ''' Stays False until Load, so any Resize event raised before the form loads leaves the column
    ''' widths untouched.
    ''' </summary>
    Dim handleResize As Boolean = False
    ''' <summary>The one bold font of the discounted rows, made at Load and disposed with the form.</summary>
    Private _boldFont As Font
    ''' <summary>
    ''' Description width is the grid width minus the six other column widths minus 3. For example,
    ''' a grid 800 wide with other columns summing to 430 gets a Description width of 800 - 433 =
    ''' 367.
    ''' </summary>
    Private Sub lbEntry_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbEntry.Resize
        If handleResize Then
            lbEntry.Columns("Description").Width = (lbEntry.Width - (lbEntry.Columns("Quantity").Width + lbEntry.Columns("FullPrice").Width + _
            lbEntry.Columns("Price").Width + lbEntry.Columns("Discount").Width + lbEntry.Columns("ExtendedPrice").Width + lbEntry.Columns("Tax").Width + 3))
        End If

    End Sub

    Private Sub OrderPreviewForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set first so that every later resize also recomputes Description, using the same formula
        ' as the resize handler.
        handleResize = True
        lbEntry.Columns("Description").Width = (lbEntry.Width - (lbEntry.Columns("Quantity").Width + lbEntry.Columns("FullPrice").Width + _
            lbEntry.Columns("Price").Width + lbEntry.Columns("Discount").Width + lbEntry.Columns("ExtendedPrice").Width + lbEntry.Columns("Tax").Width + 3))

        Dim total As Decimal = 0.0
        ' Created once before either loop and used by every discounted line row and every
        ' order-level discount row.
        _boldFont = New Font(Me.Font, FontStyle.Bold)
        If Items IsNot Nothing Then
            For Each li As OrderLine In Items
                Dim rowIndex As Integer = lbEntry.Rows.Add
                Dim hasDiscount As Boolean = False
                Dim entryFont As Font = Me.Font
                ' Only a positive line discount switches the row to bold and triggers the
                ' reason-code lookup below.
                If (li.DiscountAmount > 0D) Then
                    hasDiscount = True
                    entryFont = _boldFont
                End If
                Dim descriptionText As String = ""
                Dim rc As ReasonCode

                If hasDiscount Then
                    ' The reason code is loaded through the registry factory only when the line
                    ' has a reason id. If no id exists, or the lookup returns Nothing, the
                    ' description stays on one line.
                    If Not BusinessTypes.BusinessType.IsNull(li.DiscountReasonId) Then
                        rc = CType(BusinessRegistry.Factory, VSFFactory).Load(Of ReasonCode)(li.DiscountReasonId)
                        If rc IsNot Nothing Then
                            ' The line feed puts the code on a second line, so the row height is
                            ' doubled and the cell wraps to make that line visible.
                            descriptionText = String.Format(ControlChars.Lf & "Discount Code: {0}", rc.Code)
                            lbEntry.Rows(rowIndex).Height = lbEntry.Rows(rowIndex).Height * 2
                        End If
                    End If
                    lbEntry.Rows(rowIndex).Cells("Description").Value = (li.Description.ToString & descriptionText)
                    lbEntry.Rows(rowIndex).Cells("Description").Style.WrapMode = DataGridViewTriState.True
                    lbEntry.Rows(rowIndex).Cells("Description").Style.Alignment = DataGridViewContentAlignment.TopLeft
                Else
                    ' Rows without a discount skip the wrap setting and the extra line.
                    lbEntry.Rows(rowIndex).Cells("Description").Value = (li.Description.ToString)
                End If


                lbEntry.Rows(rowIndex).Cells("Description").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("Description").Style.Alignment = DataGridViewContentAlignment.TopLeft

                ' The quantity is shown as a Double whatever its source type.
                lbEntry.Rows(rowIndex).Cells("Quantity").Value = CDbl(li.QuantityOrdered)
                lbEntry.Rows(rowIndex).Cells("Quantity").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("Quantity").Style.Alignment = DataGridViewContentAlignment.TopRight

                lbEntry.Rows(rowIndex).Cells("FullPrice").Value = CDec(li.FullPrice)
                lbEntry.Rows(rowIndex).Cells("FullPrice").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("FullPrice").Style.Format = "C"
                lbEntry.Rows(rowIndex).Cells("FullPrice").Style.Alignment = DataGridViewContentAlignment.TopRight

                lbEntry.Rows(rowIndex).Cells("Discount").Value = CDec(li.DiscountAmount)
                lbEntry.Rows(rowIndex).Cells("Discount").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("Discount").Style.Format = "C"
                lbEntry.Rows(rowIndex).Cells("Discount").Style.Alignment = DataGridViewContentAlignment.TopRight


                lbEntry.Rows(rowIndex).Cells("Price").Value = CDec(li.Price)
                lbEntry.Rows(rowIndex).Cells("Price").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("Price").Style.Format = "C"
                lbEntry.Rows(rowIndex).Cells("Price").Style.Alignment = DataGridViewContentAlignment.TopRight

                ' Extended price is Price times QuantityOrdered, not FullPrice times it. For
                ' example, 2.50 × 3 shows as 7.50.
                lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Value = CDec(CDec(li.Price) * li.QuantityOrdered)
                lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Style.Alignment = DataGridViewContentAlignment.TopRight
                lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Style.Format = "C"

                lbEntry.Rows(rowIndex).Cells("Tax").Value = CBool(li.IsTaxable)
                lbEntry.Rows(rowIndex).Cells("Tax").Style.Font = entryFont
                lbEntry.Rows(rowIndex).Cells("Tax").Style.Alignment = DataGridViewContentAlignment.TopCenter
                lbEntry.Rows(rowIndex).Cells("Tax").Style.Format = "C"

                ' Adds the same product as the ExtendedPrice cell, so the subtotal before order
                ' discounts is the sum of that column.
                total += CDec(CDec(li.Price) * li.QuantityOrdered)
            Next
        End If

        'Put in the order level discounts
        If Discounts IsNot Nothing Then
            For Each od As OrderDiscount In Discounts
                ' Only positive order-level discounts get a row of their own.
                If od.Discount > 0D Then
                    Dim rowIndex As Integer = lbEntry.Rows.Add
                    Dim odFont As Font = _boldFont
                    lbEntry.Rows(rowIndex).Cells("Description").Value = "Order Level Discount"
                    lbEntry.Rows(rowIndex).Cells("Description").Style.Font = odFont

                    lbEntry.Rows(rowIndex).Cells("Quantity").Value = CDbl(1)
                    lbEntry.Rows(rowIndex).Cells("Quantity").Style.Font = odFont
                    lbEntry.Rows(rowIndex).Cells("Quantity").Style.Alignment = DataGridViewContentAlignment.TopRight

                    ' Quantity 1 and a zero full price make the row read as a single deduction.
                    lbEntry.Rows(rowIndex).Cells("FullPrice").Value = CDbl(0)
                    lbEntry.Rows(rowIndex).Cells("FullPrice").Style.Font = odFont
                    lbEntry.Rows(rowIndex).Cells("FullPrice").Style.Format = "C"
                    lbEntry.Rows(rowIndex).Cells("FullPrice").Style.Alignment = DataGridViewContentAlignment.TopRight

                    ' Negated so the row shows as a deduction. A discount of 5 appears as -5.00 in
                    ' the Discount, Price and ExtendedPrice cells.
                    lbEntry.Rows(rowIndex).Cells("Discount").Value = -CDec(od.Discount)
                    lbEntry.Rows(rowIndex).Cells("Discount").Style.Font = odFont
                    lbEntry.Rows(rowIndex).Cells("Discount").Style.Format = "C"
                    lbEntry.Rows(rowIndex).Cells("Discount").Style.Alignment = DataGridViewContentAlignment.TopRight

                    lbEntry.Rows(rowIndex).Cells("Price").Value = -CDec(od.Discount)
                    lbEntry.Rows(rowIndex).Cells("Price").Style.Font = odFont
                    lbEntry.Rows(rowIndex).Cells("Price").Style.Alignment = DataGridViewContentAlignment.TopRight
                    lbEntry.Rows(rowIndex).Cells("Price").Style.Format = "C"

                    lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Value = -CDec(od.Discount)
                    lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Style.Font = odFont
                    lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Style.Alignment = DataGridViewContentAlignment.TopRight
                    lbEntry.Rows(rowIndex).Cells("ExtendedPrice").Style.Format = "C"

                    lbEntry.Rows(rowIndex).Cells("Tax").Value = False
                    lbEntry.Rows(rowIndex).Cells("Tax").Style.Font = odFont
                    lbEntry.Rows(rowIndex).Cells("Tax").Style.Alignment = DataGridViewContentAlignment.TopCenter
                    lbEntry.Rows(rowIndex).Cells("Tax").Style.Format = "C"
                End If
                ' Applied after all line totals have been added, so the subtotal is line
                ' extensions minus order discounts.
                total -= od.Discount
            Next
        End If
        ' Shown in currency format for the current culture.
        lblSubTotalAmount.Text = total.ToString("C")

    End Sub

End Class
End Namespace
