' An owner-drawn list box that paints each ShippingPrice item as a shaded card, with the charge in
' currency at the bottom right, the service name at the bottom left and the carrier name just
' above it. The constructor switches the box to fixed owner drawing, attaches DrawService to
' DrawItem and creates the three fonts once. Dispose releases those fonts. Every item must be a
' ShippingPrice, since each one is cast directly when drawn.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports LorlaVel.VSFramework.OrderProcessing
Namespace LorlaVel.RMSHooks
Public Class ShipServiceListBox
    Inherits ListBox
    Private chargeFont As Font
    Private carrierFont As Font
    Private serviceFont As Font
    Public Sub New()

        ' Redrawing the whole control on resize, double buffering and doing all painting in the
        ' paint message keep the shaded items from flickering.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' With fixed owner drawing every item has the same ItemHeight, so the three stacked text
        ' lines fit only if whoever uses the control sets ItemHeight tall enough.
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        AddHandler Me.DrawItem, AddressOf DrawService
        chargeFont = New System.Drawing.Font("Tahoma", 12, FontStyle.Bold)
        carrierFont = New System.Drawing.Font("Tahoma", 7, FontStyle.Regular)
        serviceFont = New System.Drawing.Font("Tahoma", 10, FontStyle.Bold)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base control is disposed first, then the fonts this control created; they are
        ' touched only when disposing is True, not on the finalizer path.
        MyBase.Dispose(disposing)
        If disposing Then
            chargeFont.Dispose()
            carrierFont.Dispose()
            serviceFont.Dispose()
        End If
    End Sub
    Protected Sub DrawService(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim lb As ListBox = DirectCast(sender, ListBox)

        e.DrawBackground()
        ' Index is -1 when there is no item to draw, and then only the background and the focus
        ' rectangle are painted.
        If e.Index >= 0 And lb.Items.Count > 0 Then
            ' r is the item bounds shrunk by 2 pixels on each side, so the text sits just inside
            ' the edge; bounds (0,0,200,40) give r with Right 198 and Bottom 38.
            Dim r As System.Drawing.Rectangle = Rectangle.Inflate(e.Bounds, -2, -2)
            Dim p As ShippingPrice = DirectCast(lb.Items(e.Index), ShippingPrice)
            Dim c1 As Color
            Dim c2 As Color
            c1 = Color.Beige
            c2 = Color.LightGray
            ' A selected item gets a flat pale-yellow fill, because both ends of the gradient are
            ' the same colour, instead of the beige-to-gray shading.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                c1 = Color.FromArgb(255, 255, 255, 192)
                c2 = c1
            End If
            Using lgb As New LinearGradientBrush(e.Bounds, c1, c2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(lgb, e.Bounds)
            End Using

            Using b As New SolidBrush(Color.Black)

                Dim s As String
                s = p.ShippingCharge.ToString("C")
                Dim textSize As SizeF
                ' The charge is measured so it can be right-aligned: drawing at r.Right minus its
                ' width and r.Bottom minus its height puts its bottom-right corner on r's corner.
                textSize = e.Graphics.MeasureString(s, chargeFont)
                e.Graphics.DrawString(s, chargeFont, b, r.Right - textSize.Width, r.Bottom - textSize.Height)
                textSize = e.Graphics.MeasureString(p.ShippingService.Name, serviceFont)
                e.Graphics.DrawString(p.ShippingService.Name, serviceFont, b, r.Left, r.Bottom - textSize.Height)
                ' textSize still holds the service name's size here, so the carrier name's top is
                ' r.Bottom minus both heights, placing it directly above the service name.
                Dim carrierTextSize As SizeF = e.Graphics.MeasureString(p.ShippingService.ShippingCarrier.Name, carrierFont)
                e.Graphics.DrawString(p.ShippingService.ShippingCarrier.Name, carrierFont, b, r.Left, r.Bottom - (textSize.Height + carrierTextSize.Height))
            End Using
        End If
        ' The focus rectangle is drawn outside the index check, so it also appears for an empty
        ' list.
        e.DrawFocusRectangle()
    End Sub
End Class
End Namespace
