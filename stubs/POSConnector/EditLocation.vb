' Part of the small working replacement for the maker's connector libraries: the dialog of
' LorlaVel.Controls in which the cashier enters or changes a customer's ship-to address.
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.Controls
    ''' <summary>Shows CustomerLocation's fields; OK writes them into it, Cancel leaves it as it was.</summary>
    Public Class EditLocation
        Inherits Form

        ''' <summary>The address fields edited, each with its label.</summary>
        Private Shared ReadOnly Fields As String(,) = {{"Address1", "Address"}, {"Address2", "Address 2"}, {"City", "City"}, {"State", "State"}, {"ZipCode", "ZIP code"}, {"ZipPlus4", "ZIP+4"}}
        Friend WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Friend btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        Public Property CustomerLocation As ShippingAddress

        Public Sub New()
            Text = "Shipping Address"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(370, 230)
            For i = 0 To Fields.GetLength(0) - 1
                Dim label As New Label With {.Text = Fields(i, 1)}
                label.SetBounds(10, 15 + 30 * i, 90, 20)
                Dim box As New TextBox With {.Name = Fields(i, 0)}
                box.SetBounds(100, 12 + 30 * i, 260, 24)
                Controls.AddRange(New Control() {label, box})
            Next
            btnOK.SetBounds(182, 194, 86, 26)
            btnCancel.SetBounds(274, 194, 86, 26)
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {btnOK, btnCancel})
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            For i = 0 To Fields.GetLength(0) - 1
                Controls(Fields(i, 0)).Text = CStr(CallByName(CustomerLocation, Fields(i, 0), CallType.Get))
            Next
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            For i = 0 To Fields.GetLength(0) - 1
                CallByName(CustomerLocation, Fields(i, 0), CallType.Let, Controls(Fields(i, 0)).Text.Trim())
            Next
        End Sub
    End Class
End Namespace
