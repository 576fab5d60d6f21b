' Part of the small working replacement for the maker's connector libraries: the dialog of
' LorlaVel.Controls in which staff choose the compliance level an order is checked at.
Namespace LorlaVel.Controls
    ''' <summary>
    ''' Level 1 checks an order against every compliance rule; a higher level waives the rules it
    ''' overrides. The levels offered go up to SecurityLevel, the user's override level. OK keeps the
    ''' chosen Level, Cancel leaves it as it was.
    ''' </summary>
    Public Class ComplianceSettings
        Inherits Form

        Friend nudLevel As New NumericUpDown With {.Name = "nudLevel", .Minimum = 1}
        Friend WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Friend btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        Public Property Level As Integer = 1
        Public Property SecurityLevel As Integer = 1

        Public Sub New()
            Text = "Compliance Settings"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(300, 110)
            Dim label As New Label With {.Text = "Compliance level (1: every rule is checked):"}
            label.SetBounds(10, 15, 200, 34)
            nudLevel.SetBounds(220, 15, 70, 24)
            btnOK.SetBounds(112, 74, 86, 26)
            btnCancel.SetBounds(204, 74, 86, 26)
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {label, nudLevel, btnOK, btnCancel})
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            nudLevel.Maximum = Math.Max(SecurityLevel, 1)
            nudLevel.Value = Math.Min(Math.Max(Level, 1), nudLevel.Maximum)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Level = CInt(nudLevel.Value)
        End Sub
    End Class
End Namespace
