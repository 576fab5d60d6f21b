' A gift card dialog that takes a card number, either swiped or typed, and an amount. On each
' submit it sends one request to GiftCardService on a background worker. SetAction relabels the
' form for the chosen operation, which the caller fixes through Action or the user picks from the
' toolbar when Action is All. btnOK_Click checks the input, builds a GiftCardRequest and disables
' the inputs before starting GiftCardWorker. DoWork retries the service up to three times, and
' RunWorkerCompleted re-enables the controls and reports the outcome. When InTransaction is set,
' the dialog stays open until CardCount cards succeed and then returns OK.
Imports GARLAVEX.RetailFramework.Services
Imports GARLAVEX.RetailFramework

Namespace LanbeLor
Public Class GiftCardForm

    ''' <summary>
    ''' All means the caller did not fix an operation: the toolbar stays visible and the form starts
    ''' on CheckBalance.
    ''' </summary>
    Public Enum GiftCardFormAction
        All
        Activate
        Redeem
        AddBalance
        CheckBalance
        Void
        ReturnCard
    End Enum

    Public Action As GiftCardFormAction = GiftCardFormAction.All
    ''' <summary>
    ''' Number of cards to process before an in-transaction dialog returns OK; it is also the N in
    ''' the "1 of N" titles.
    ''' </summary>
    Public CardCount As Integer = 1
    ''' <summary>
    ''' Default amount, shown with two decimals on load and after each Clear.
    ''' </summary>
    Public CardAmount As Double = 0
    Public RegisterId As Integer = 0
    ''' <summary>
    ''' When True, the amount box is read-only and a successful card resets the form for the next
    ''' one. A cancelled request also leaves DialogResult unchanged.
    ''' </summary>
    Public InTransaction As Boolean = False
    Public AuthCode As String
    ''' <summary>
    ''' One-based slot of the card being processed; only RunWorkerCompleted advances it.
    ''' </summary>
    Private currentCard As Integer = 1
    ''' <summary>
    ''' Raw characters captured from a swipe, including the leading % or ;. When set, btnOK_Click
    ''' sends this instead of the displayed number.
    ''' </summary>
    Private cardCapture As String
    ''' <summary>
    ''' True while swipe keystrokes are being collected, from the start character until the carriage
    ''' return.
    ''' </summary>
    Private captureCard As Boolean = False


    Private Sub SetAction(ByVal newAction As GiftCardFormAction)
        Me.Action = newAction

        ' Visibility and editability are reset first because the CheckBalance case hides and locks
        ' the amount box, and a later switch to another action must undo that.
        lblAmount.Visible = True
        txtAmount.Visible = True
        txtAmount.ReadOnly = False

        btnCancel.Text = IIf(InTransaction, "Cancel", "Done")

        Select Case newAction
            Case GiftCardFormAction.CheckBalance
                lblTitle.Text = "Check Card Balance"
                lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to check the gift card balance"
                lblAmount.Text = "Card Balance:"
                btnOK.Text = "Submit"
                txtAmount.ReadOnly = True
                lblAmount.Visible = False
                txtAmount.Visible = False
            Case GiftCardFormAction.Activate
                lblDescription.Text = "Swipe or manually enter the gift card information below and press Activate to activate the gift card."
                lblAmount.Text = "Initial Balance:"
                btnOK.Text = "Activate"
                ' A single card gets a plain title; with CardCount 3 this shows "Activate Gift
                ' Cards (1 of 3)", which RunWorkerCompleted later advances.
                If CardCount = 1 Then
                    lblTitle.Text = "Activate Gift Card"
                Else
                    lblTitle.Text = String.Format("Activate Gift Cards (1 of {0})", CardCount)
                End If
            Case GiftCardFormAction.Redeem
                btnOK.Text = "Submit"
                lblTitle.Text = "Redeem Gift Card"
                lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to redeem the gift card."
                lblAmount.Text = "Charge Amount:"
            Case GiftCardFormAction.Void
                btnOK.Text = "Submit"
                lblTitle.Text = "Void Gift Card"
                lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to void the gift card."
                lblAmount.Text = "Void Amount:"
            Case GiftCardFormAction.ReturnCard
                btnOK.Text = "Submit"
                lblTitle.Text = "Return Gift Card"
                lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to return the gift card."
                lblAmount.Text = "Return Amount:"
            Case GiftCardFormAction.AddBalance
                lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to credit the gift card balance."
                lblAmount.Text = "Credit Amount:"
                btnOK.Text = "Submit"
                If CardCount = 1 Then
                    lblTitle.Text = "Add Balance to card"
                Else
                    lblTitle.Text = String.Format("Add Balance to cards (1 of {0})", CardCount)
                End If
        End Select
    End Sub

    Private Sub GiftCard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtAmount.Text = CardAmount.ToString("f2")

        ' A caller-fixed action hides the toolbar and shrinks the form, so the operation cannot be
        ' switched.
        If Action <> GiftCardFormAction.All Then
            toolStrip.Visible = False
            Height = 300

        Else
            btnCancel.Text = "Done"

        End If

        ' All is not a real operation, so it falls back to a balance check before the labels are
        ' set.
        If Action = GiftCardFormAction.All Then
            Action = GiftCardFormAction.CheckBalance
        End If

        SetAction(Action)

        ' This is applied after SetAction, which would otherwise make the box editable again; in a
        ' transaction the caller's CardAmount is the amount sent.
        If InTransaction Then
            txtAmount.ReadOnly = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If txtCardNumber.Text.Length = 0 Then
            MsgBox("Please enter a valid card number to continue")
            Return
        End If
        Dim amount As Double
        Dim request As GiftCardRequest
        ' A swipe leaves the raw track text in cardCapture. Typing any other key clears it, so a
        ' typed number falls back to the text box.
        If String.IsNullOrEmpty(cardCapture) Then
            request = New GiftCardRequest(txtCardNumber.Text)
        Else
            request = New GiftCardRequest(cardCapture)
        End If

        'Verify input
        If Not Action = GiftCardFormAction.CheckBalance Then
            'Do not check input amount when checking balance
            If txtAmount.Text.Length = 0 Then
                MsgBox("Please enter an amount to continue")
                Return
            End If
            ' Example: 12.50 parses to 12.5 and passes; 0.00 fails the zero check and -5 fails the
            ' sign check.
            If Not Double.TryParse(txtAmount.Text, amount) Then
                MsgBox("Please enter a valid amount to continue.")
                Return
            End If
            If amount = 0 Then
                MsgBox("Please enter an amount to continue")
                Return
            End If
            If amount < 0 Then
                MsgBox("Please enter a positive value for the amount to continue")
                Return
            End If
        End If


        'Set the action
        Select Case Action
            Case GiftCardFormAction.Activate
                request.Action = GiftCardAction.Activate
            Case GiftCardFormAction.AddBalance
                request.Action = GiftCardAction.Increment
            ' A balance check skips the amount parsing above, so the request's amount stays zero.
            Case GiftCardFormAction.CheckBalance
                request.Action = GiftCardAction.Check
            ' Redeem, Void and ReturnCard all map to Decrement, so each one subtracts the amount
            ' from the card; they differ only in labels and title.
            Case GiftCardFormAction.Redeem, GiftCardFormAction.Void, GiftCardFormAction.ReturnCard
                request.Action = GiftCardAction.Decrement
        End Select

        'Set request amount
        request.Amount = CDec(amount)

        'Set register ID
        request.RegisterId = RegisterId

        ' The inputs and OK stay disabled until RunWorkerCompleted re-enables them, which blocks a
        ' second submit while the worker is busy. Cancel stays usable so the user can request
        ' cancellation.
        lblProgress.Text = "Please wait..."
        lblProgress.Visible = True
        GiftCardProgress.Enabled = True
        GiftCardProgress.Visible = True
        btnClear.Enabled = False
        txtCardNumber.Enabled = False
        txtAmount.Enabled = False
        btnOK.Enabled = False

        ' The request reaches DoWork as e.Argument.
        GiftCardWorker.RunWorkerAsync(request)
    End Sub

    ''' <summary>
    ''' Prepares the form for the next card: it drops any swipe data so the next submit reads the
    ''' text box, and restores OK as the Enter target that a swipe had removed.
    ''' </summary>
    Private Sub Clear()
        txtCardNumber.Text = ""
        txtAmount.Text = CardAmount.ToString("f2")
        cardCapture = Nothing
        txtCardNumber.BackColor = SystemColors.Window
        AcceptButton = btnOK

    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Clear()
        txtCardNumber.Focus()
    End Sub

    Private Sub btnBalance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBalance.Click
        SetAction(GiftCardFormAction.CheckBalance)
        ' The amount is cleared because a balance check ignores it, and the box stays hidden until
        ' a result arrives.
        txtAmount.Text = String.Empty

    End Sub

    Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        SetAction(GiftCardFormAction.Activate)

    End Sub

    Private Sub btnIncrement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIncrement.Click
        SetAction(GiftCardFormAction.AddBalance)

    End Sub

    Private Sub btnRedeem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRedeem.Click
        SetAction(GiftCardFormAction.Redeem)

    End Sub

    Private Sub txtCardNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCardNumber.KeyPress
        ' While capturing, each key is swallowed and appended to cardCapture, so the raw swipe
        ' never appears in the box; the carriage return ends the capture.
        If captureCard Then
            If e.KeyChar = vbCr Then
                'The last character was a carriage return.
                captureCard = False
                ' FinancialCard parses the captured text and only its CardNumber is shown, while
                ' the full text stays in cardCapture for the request. captureCard is already False
                ' here, so the TextChanged raised by the next line enables OK.
                Dim cardInfo As New FinancialCard(cardCapture)
                txtCardNumber.Text = cardInfo.CardNumber
                txtCardNumber.BackColor = SystemColors.Window
                e.Handled = True
                AcceptButton = btnOK
            Else
                cardCapture &= e.KeyChar
                e.Handled = True
            End If
            Return
        End If

        ' A % or ; typed first is what a magnetic-stripe reader sends at the start of a swipe.
        ' Capture starts only on an empty or fully selected box, so these characters typed inside
        ' a number are not taken as a swipe.
        If e.KeyChar = "%" Or e.KeyChar = ";" Then
            If txtCardNumber.Text.Length = 0 Or txtCardNumber.SelectionLength = txtCardNumber.Text.Length Then
                'This is the beginning of a credit card number
                txtCardNumber.Text = Nothing
                ' Removing AcceptButton lets the reader's closing carriage return reach this
                ' handler instead of clicking OK in the middle of a swipe.
                AcceptButton = Nothing
                captureCard = True
                cardCapture = e.KeyChar
                e.Handled = True
                txtCardNumber.BackColor = Color.FromArgb(255, 255, 166)
            End If
        Else
            ' Any ordinary keystroke means manual entry, so leftover swipe data is discarded.
            cardCapture = Nothing
            AcceptButton = btnOK
        End If
    End Sub

    Private Sub txtCardNumber_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCardNumber.Leave
        ' Capture stops if focus moves away during a swipe, so later keys in the box are treated
        ' as typing.
        captureCard = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel the asynchronous operation.
        If GiftCardWorker.IsBusy Then

            ' CancelAsync only sets a flag that DoWork checks after each service call. Setting
            ' DialogResult to None keeps the form open until RunWorkerCompleted runs, and
            ' disabling Cancel prevents repeated requests.
            GiftCardWorker.CancelAsync()
            btnCancel.Enabled = False
            Me.DialogResult = Windows.Forms.DialogResult.None
            lblProgress.Text = "Cancelling transaction..."
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so it touches no controls and reports only through ReportProgress,
    ''' e.Result and thrown exceptions.
    ''' </summary>
    Private Sub GiftCardWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles GiftCardWorker.DoWork
        Dim backgroundWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
        Dim result As GiftCardResponse
        Dim request As GiftCardRequest = CType(e.Argument, GiftCardRequest)

        Dim cardService As GiftCardService = New GiftCardService()

        ' Up to three attempts are made. A VSFApplicationException is rethrown at once without a
        ' retry. Any other exception is logged and retried, and on the third failure it is
        ' replaced by a VSFApplicationException whose message the completion handler shows.
        Dim attempts As Integer = 1
        While attempts <= 3
            GiftCardWorker.ReportProgress(attempts)
            Try
                result = GiftCardService.Execute(request)

                ' A result that arrives after cancellation was requested is dropped, so the form
                ' never acts on it even though the service call already ran.
                If backgroundWorker.CancellationPending Then
                    e.Cancel = True
                    Exit While
                Else
                    e.Result = result
                End If
                Exit While
            Catch vex As VSFApplicationException
                Throw
            Catch ex As Exception
                'Log the exception 
                Logging.Logger.LogException(Logging.LogCategory.XPOC, ex, "GiftCard.ProcessGiftCard")

                If attempts = 3 Then
                    Throw New VSFApplicationException("An error has occurred while trying to process the gift card.  Please try again later." & Chr(13) _
                                   & "If this problem persists, please contact techincal support for assistance.")
                End If

                If backgroundWorker.CancellationPending Then
                    e.Cancel = True
                    Exit While
                End If
            End Try

            attempts += 1
        End While
    End Sub

    ''' <summary>
    ''' Runs back on the UI thread and restores each control that btnOK_Click disabled before
    ''' branching on error, cancel or result.
    ''' </summary>
    Private Sub GiftCardWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles GiftCardWorker.RunWorkerCompleted

        Me.Cursor = Cursors.Default
        lblProgress.Text = "Please wait..."
        lblProgress.Visible = False
        GiftCardProgress.Enabled = False
        GiftCardProgress.Visible = False
        btnClear.Enabled = True
        txtCardNumber.Enabled = True
        txtAmount.Enabled = True
        btnOK.Enabled = True
        btnCancel.Enabled = True

        ' First, handle the case where an exception was thrown.
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
            ' Next, handle the case where the user cancelled 
            ' the operation.
            If Not InTransaction Then
                ' In a transaction, a cancelled request leaves the dialog open for another try;
                ' otherwise the Cancel result ends the dialog.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If

        Else
            ' Finally, handle the case where the operation 
            ' succeeded.
            Dim result As GiftCardResponse
            result = CType(e.Result, GiftCardResponse)

            If result.Success Then
                ' The balance shows in the amount box, which a balance check hides until now.
                If result.Action = GiftCardAction.Balance Then
                    lblAmount.Visible = True
                    txtAmount.Visible = True
                    txtAmount.Text = result.CardBalance.ToString("C")
                Else
                    MessageBox.Show(result.Message, "Gift Card Result", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' currentCard counts only successful cards. A failed card is retried on the same slot,
                ' and the dialog returns OK once CardCount cards have succeeded.
                If InTransaction Then
                    currentCard += 1
                    If currentCard > CardCount Then
                        DialogResult = Windows.Forms.DialogResult.OK
                        Close()
                        Return
                    Else
                        Clear()
                    End If
                End If
            Else
                MessageBox.Show(result.Message, "Gift Card Result", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' Multi-card titles are refreshed with the current slot, also after a failure, so the
            ' counter stays on the same card. Redeem and CheckBalance keep their titles.
            Select Case Action
                Case GiftCardFormAction.Activate
                    lblTitle.Text = String.Format("Activate Gift Cards ({0} of {1})", currentCard, CardCount)
                Case GiftCardFormAction.ReturnCard
                    lblTitle.Text = String.Format("Return Gift Cards ({0} of {1})", currentCard, CardCount)
                Case GiftCardFormAction.Void
                    lblTitle.Text = String.Format("Void Gift Cards ({0} of {1})", currentCard, CardCount)
                Case GiftCardFormAction.AddBalance
                    lblTitle.Text = String.Format("Add Balance to cards ({0} of {1})", currentCard, CardCount)
            End Select

            txtCardNumber.Focus()
        End If
    End Sub

    Private Sub GiftCardWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles GiftCardWorker.ProgressChanged
        ' The first attempt keeps the plain "Please wait..." text; from the second attempt on, the
        ' number is shown, for example "Attempt #2".
        If e.ProgressPercentage > 1 Then
            lblProgress.Text = "Please Wait.. Attempt #" & e.ProgressPercentage
        End If
    End Sub


    Private Sub txtCardNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCardNumber.TextChanged
        ' OK is off while a swipe is being captured or the box is empty, which matches the empty
        ' check in btnOK_Click.
        If captureCard Or txtCardNumber.Text.Length = 0 Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If
    End Sub
End Class
End Namespace
