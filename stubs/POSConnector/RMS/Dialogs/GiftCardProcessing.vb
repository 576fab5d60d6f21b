' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use: the dialog that carries out, when a sale ends, the
' gift-card transactions queued during it.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.POSConnector.RMS.Dialogs
    ''' <summary>
    ''' Takes the transactions of TransList in order: for each, the cashier swipes or types the card
    ''' (a card number the transaction has is filled in) and presses Submit, which carries it out on
    ''' the central service. A refused card stays current, to try another card, until the cashier
    ''' skips it. Each outcome is added to the list; the transaction keeps the card it was done on.
    ''' </summary>
    Public Class GiftCardProcessing
        Inherits Form

        ''' <summary>The request's action for each GiftCardTransaction.Actions.</summary>
        Private Shared ReadOnly RequestActions As GiftCardAction() = {GiftCardAction.Activate, GiftCardAction.Increment, GiftCardAction.Decrement}

        Friend lblCurrent As New Label
        Friend txtCardNumber As New TextBox
        Friend WithEvents btnSubmit As New Button With {.Text = "Submit"}
        Friend WithEvents btnSkip As New Button With {.Text = "Skip"}
        Friend lstResults As New ListBox
        Friend btnClose As New Button With {.Text = "Close", .DialogResult = DialogResult.OK}
        Private _index As Integer

        ''' <summary>The loyalty customer of the sale; 0 when there is none.</summary>
        Public Property CustomerId As Integer
        Public Property TransList As List(Of GiftCardTransaction)

        Public Sub New()
            Text = "lorlaVel Gift Card Processing"
            ClientSize = New Size(420, 300)
            lblCurrent.SetBounds(10, 10, 400, 36)
            txtCardNumber.SetBounds(10, 50, 220, 24)
            btnSubmit.SetBounds(240, 48, 80, 26)
            btnSkip.SetBounds(330, 48, 80, 26)
            lstResults.SetBounds(10, 84, 400, 170)
            btnClose.SetBounds(330, 264, 80, 26)
            AcceptButton = btnSubmit
            Controls.AddRange(New Control() {lblCurrent, txtCardNumber, btnSubmit, btnSkip, lstResults, btnClose})
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ShowCurrent()
        End Sub

        Private Sub ShowCurrent()
            Dim done = _index >= TransList.Count
            txtCardNumber.Enabled = Not done
            btnSubmit.Enabled = Not done
            btnSkip.Enabled = Not done
            If done Then
                lblCurrent.Text = "All gift card transactions are done."
                AcceptButton = btnClose
            Else
                Dim current = TransList(_index)
                lblCurrent.Text = String.Format("{0} of {1}: {2} {3:0.00}. Swipe or enter the gift card.", _index + 1, TransList.Count, current.Action, current.Amount)
                txtCardNumber.Text = current.CardNumber
            End If
        End Sub

        Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmit.Click
            Dim current = TransList(_index)
            Dim request As New GiftCardRequest(txtCardNumber.Text) With {.Action = RequestActions(current.Action), .Amount = current.Amount, .CustomerId = CustomerId}
            Try
                Dim answer = CustomerView.GetOrderProcessingService().ProcessGiftCard(request)
                lstResults.Items.Add(answer.Message)
                If answer.Success Then
                    current.CardNumber = request.CardNumber
                    _index += 1
                End If
            Catch ex As Exception
                lstResults.Items.Add(String.Format("{0} {1}: {2}", current.Action, request.CardNumber, ex.Message))
            End Try
            ShowCurrent()
        End Sub

        Private Sub btnSkip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSkip.Click
            lstResults.Items.Add(String.Format("{0} {1:0.00}: skipped", TransList(_index).Action, TransList(_index).Amount))
            _index += 1
            ShowCurrent()
        End Sub
    End Class
End Namespace
