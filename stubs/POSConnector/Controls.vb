' Part of the small working replacement for the maker's connector libraries: the controls of
' LorlaVel.Controls that the dialogs' designers place (separator lines and the tool strip).
Namespace LorlaVel.Controls
    ''' <summary>An etched horizontal separator: a dark line over a light one.</summary>
    Public Class Line3D
        Inherits Control

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim y = Height \ 2
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, y, Width, y)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, y + 1, Width, y + 1)
        End Sub
    End Class

    ''' <summary>A flat separator line, drawn by its border.</summary>
    Public Class Line
        Inherits Label

        Public Sub New()
            AutoSize = False
        End Sub

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' The designer names the line in Text; a separator shows no text.
                MyBase.Text = ""
            End Set
        End Property
    End Class

    ''' <summary>The dialogs' tool strip.</summary>
    Public Class CustomToolStrip
        Inherits ToolStrip

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
        End Sub
    End Class
End Namespace
