Option Explicit Off
Option Strict Off

Imports System.Windows.Forms
Imports System.Drawing
Imports GARLAVEX.RetailFramework.CentralWebService

Namespace LanbeLor

''' <summary>
''' Owner-drawn list box that paints each item as a shipping option: a background fill, the service
''' name at the bottom left, the carrier in small type just above it, and the charge as currency at
''' the bottom right. The three fonts are created in the constructor, used by the DrawItem handler,
''' and disposed with the control. Every item must be a CShipOptions, or the cast in the draw
''' handler throws.
''' </summary>
Public Class ShipServiceListBox
    Inherits ListBox

#Region "Class level Declarations"

    ''' <summary>
    ''' Owned by this control and released in Dispose, so callers must not dispose them.
    ''' </summary>
    Dim chargeFont As Font
    Dim carrierFont As Font
    Dim serviceFont As Font

#End Region

#Region "Constructor and Destructors"

    Public Sub New()
        Dim mySetStyles As ControlStyles = ControlStyles.AllPaintingInWmPaint Or _
                                           ControlStyles.ResizeRedraw Or _
                                           ControlStyles.OptimizedDoubleBuffer


        Me.SetStyle(mySetStyles, True)

        ' Every row gets the same ItemHeight, and all text is anchored to the row's bottom edge.
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        AddHandler Me.DrawItem, AddressOf Me.DrawService

        chargeFont = New Font("Tahoma", 12, FontStyle.Bold)
        carrierFont = New Font("Tahoma", 7, FontStyle.Regular)
        serviceFont = New Font("Tahoma", 10, FontStyle.Bold)

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        MyBase.Dispose(disposing)
        If disposing Then
            chargeFont.Dispose()
            carrierFont.Dispose()
            serviceFont.Dispose()
        End If
    End Sub

#End Region

#Region "Event Handling"

    Protected Sub DrawService(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim myListBox As ListBox = CType(sender, ListBox)

        'Make sure the background is drawn professionally (i.e. not just a white rectangle)
        e.DrawBackground()

        ' Index is -1 when there is nothing to draw, such as an empty list, so only the background
        ' and focus rectangle are painted.
        If e.Index >= 0 And myListBox.Items.Count > 0 Then
            Dim myBackColor2 As Color

            ' Insets the text area by 2 pixels on each side; bounds (0,0,200,40) become
            ' (2,2,196,36).
            Dim myBounds As System.Drawing.Rectangle = Rectangle.Inflate(e.Bounds, -2, -2)

            Dim myShipOptions As CShipOptions = CType(myListBox.Items(e.Index), CShipOptions)


            ' A gradient for an unselected row; a selected row gets a flat pale yellow fill.
            Dim myBackColor As Color = Drawing.Color.Beige
            myBackColor2 = Drawing.Color.LightGray

            If (e.State And System.Windows.Forms.DrawItemState.Selected) = System.Windows.Forms.DrawItemState.Selected Then
                myBackColor = Drawing.Color.FromArgb(255, 255, 255, 192)
                myBackColor2 = myBackColor
            End If

            Using myGradient As New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, myBackColor, myBackColor2, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(myGradient, e.Bounds)
            End Using

            Using myForeBrush As New SolidBrush(Color.Black)

                ' Render the string
                Dim myString As String = myShipOptions.Charge.ToString("C")
                Dim mySize As System.Drawing.SizeF
                mySize = e.Graphics.MeasureString(myString, chargeFont)
                ' Right-aligned by subtracting the measured width; with Right 198 and width 60,
                ' the text starts at x 138.
                e.Graphics.DrawString(myString, chargeFont, myForeBrush, myBounds.Right - mySize.Width, myBounds.Bottom - mySize.Height)

                mySize = e.Graphics.MeasureString(myShipOptions.Service, serviceFont)
                e.Graphics.DrawString(myShipOptions.Service, serviceFont, myForeBrush, myBounds.Left, myBounds.Bottom - mySize.Height)

                Dim carrierTextSize As System.Drawing.SizeF
                carrierTextSize = e.Graphics.MeasureString(myShipOptions.Carrier, carrierFont)

                ' mySize still holds the service text size from above, so the carrier line sits
                ' directly on top of the service line; measuring anything else into mySize first
                ' would misplace it.
                e.Graphics.DrawString(myShipOptions.Carrier, _
                                      carrierFont, _
                                      myForeBrush, _
                                      myBounds.Left, _
                                      myBounds.Bottom - (mySize.Height + carrierTextSize.Height))

            End Using
        End If

        'Make sure any focus indicator (dotted rectangle is drawn)
        e.DrawFocusRectangle()
    End Sub

#End Region 'Event Handling

#Region "Data Access"

#End Region 'Data Access

End Class

End Namespace
