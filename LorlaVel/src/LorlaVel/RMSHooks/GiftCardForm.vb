' Runs a dialog that activates, credits, redeems, voids, returns or checks the balance of gift
' cards through the order-processing web service. SetAction fits the labels and buttons to the
' chosen action. The card number box turns a card-reader swipe into raw capture data, and
' btnOK_Click builds a GiftCardRequest that a BackgroundWorker sends with retries.
' RunWorkerCompleted restores the controls and shows the result. Within a transaction it also
' counts successful cards against CardCount before closing with OK. Action, CardCount, CardAmount,
' RegisterId, InTransaction and Cashier are read in Load, so they must be set before the form is
' shown.
Imports System.ComponentModel
Imports System.Drawing
Imports LorlaVel.RMSHooks.POSC
Imports LorlaVel.VSFramework.Helpers
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing
Imports System.Windows.Forms

Namespace LorlaVel.RMSHooks
Public Class GiftCardForm
    ''' <summary>
    ''' All leaves the mode toolstrip visible so the user picks an action with its buttons; any
    ''' other value fixes the form to that one action.
    ''' </summary>
    Enum GiftCardFormAction
        All
        Activate
        Redeem
        AddBalance
        CheckBalance
        [Void]
        ReturnCard
    End Enum


    ''' <summary>
    ''' Load narrows the default All to CheckBalance when the cashier lacks both activate and
    ''' add-balance privileges.
    ''' </summary>
    Public Action As GiftCardFormAction = GiftCardFormAction.All
    ''' <summary>
    ''' currentCard counts up to this, and the dialog returns OK once it is passed; titles show it
    ''' as the "of" total.
    ''' </summary>
    Public CardCount As Integer = 1
    ''' <summary>
    ''' Written into the amount box with two decimals on load and on every Clear, so 25 shows as
    ''' "25.00".
    ''' </summary>
    Public CardAmount As Double = 0.0
    Public RegisterId As Integer = 0
    Public InTransaction As Boolean = False
    Public AuthCode As String

    ''' <summary>
    ''' One-based slot of the card now being processed; it only advances after a successful result
    ''' inside a transaction.
    ''' </summary>
    Private currentCard As Integer = 1
    ''' <summary>
    ''' Raw characters of a swipe, starting with its sentinel. While set, it is sent in place of the
    ''' number shown in the box.
    ''' </summary>
    Private cardCapture As String
    ''' <summary>
    ''' True from a start sentinel until the closing carriage return; meanwhile every key goes into
    ''' cardCapture and not into the box.
    ''' </summary>
    Private captureCard As Boolean = False

    ''' <summary>
    ''' Typed as Object, so HasPrivilege in Load is resolved at run time; Nothing counts as lacking
    ''' privileges.
    ''' </summary>
    Public Cashier As Object = Nothing

    ''' <summary>
    ''' The amount controls are reset to visible and editable before the cases, so leaving a balance
    ''' check (which hides them) brings them back. Only text changes here; btnOK_Click maps Action
    ''' to the request action later.
    ''' </summary>
    Private Sub SetAction(ByVal newAction As GiftCardFormAction)
        Me.Action = newAction

        Me.lblAmount.Visible = True
        Me.txtAmount.Visible = True
        Me.txtAmount.ReadOnly = False
        ' Inside a transaction the button aborts the sale step; outside one the user is simply
        ' finished.
        Me.btnCancel.Text = IIf(Me.InTransaction, "Cancel", "Done")

        Select Case newAction
            Case GiftCardFormAction.CheckBalance
                Me.lblTitle.Text = "Check Card Balance"
                Me.lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to check the gift card balance"
                Me.lblAmount.Text = "Card Balance:"
                Me.btnOK.Text = "Submit"
                Me.txtAmount.ReadOnly = True
                Me.lblAmount.Visible = False
                Me.txtAmount.Visible = False
            Case GiftCardFormAction.Activate
                Me.lblDescription.Text = "Swipe or manually enter the gift card information below and press Activate to activate the gift card."
                Me.lblAmount.Text = "Initial Balance:"
                Me.btnOK.Text = "Activate"

                ' With several cards the title starts at slot 1, and RunWorkerCompleted rewrites
                ' it as the slot advances.
                If Me.CardCount = 1 Then
                    Me.lblTitle.Text = "Activate Gift Card"
                Else
                    Me.lblTitle.Text = String.Format("Activate Gift Cards (1 of {0})", Me.CardCount)
                End If
            Case GiftCardFormAction.Redeem
                Me.btnOK.Text = "Submit"
                Me.lblTitle.Text = "Redeem Gift Card"
                Me.lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to redeem the gift card."
                Me.lblAmount.Text = "Charge Amount:"
            Case GiftCardFormAction.Void
                Me.btnOK.Text = "Submit"
                Me.lblTitle.Text = "Void Gift Card"
                Me.lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to void the gift card."
                Me.lblAmount.Text = "Void Amount:"
            Case GiftCardFormAction.ReturnCard
                Me.btnOK.Text = "Submit"
                Me.lblTitle.Text = "Return Gift Card"
                Me.lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to return the gift card."
                Me.lblAmount.Text = "Return Amount:"
            Case GiftCardFormAction.AddBalance
                Me.lblDescription.Text = "Swipe or manually enter the gift card information below and press Submit to credit the gift card balance."
                Me.lblAmount.Text = "Credit Amount:"
                Me.btnOK.Text = "Submit"

                If Me.CardCount = 1 Then
                    Me.lblTitle.Text = "Add Balance to card"
                Else
                    Me.lblTitle.Text = String.Format("Add Balance to cards (1 of {0})", Me.CardCount)
                End If
        End Select
    End Sub

    Private Sub GiftCard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtAmount.Text = Me.CardAmount.ToString("f2")

        If Me.Action = GiftCardFormAction.All Then
            If Me.Cashier Is Nothing OrElse Not (Me.Cashier.HasPrivilege(BLPrivilegesEnum.GiftCardActivate) Or Me.Cashier.HasPrivilege(BLPrivilegesEnum.GiftCardAddBalance)) Then
                'This user does not have sufficient privileges, so only allowing balance checks.
                Me.Action = GiftCardFormAction.CheckBalance
            End If
        End If

        ' Runs after the privilege check so a narrowed action gets its own labels.
        SetAction(Me.Action)

        ' A fixed action has no use for the mode toolstrip, so it is hidden and the form shortened
        ' to a fixed height.
        If Me.Action <> GiftCardFormAction.All Then
            Me.toolStrip.Visible = False
            Me.Height = 300
        Else
            ' All mode always says Done, overriding the Cancel text SetAction gives inside a
            ' transaction.
            Me.btnCancel.Text = "Done"
        End If

        ' Must follow SetAction, which makes the amount editable; within a transaction the
        ' caller's CardAmount is what gets charged.
        If Me.InTransaction Then
            txtAmount.ReadOnly = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only an empty box is rejected here; the service judges whether the number is valid.
        If txtCardNumber.Text.Length = 0 Then
            MsgBox("Please enter a valid card number to continue")
            Exit Sub
        End If

        Dim amount As Double
        If Not Me.Action = GiftCardFormAction.CheckBalance Then
            'Check amount
            ' An amount that does not parse, or is zero or negative, is rejected; balance checks
            ' need no amount.
            If Not Double.TryParse(txtAmount.Text, amount) OrElse amount <= 0 Then
                MessageBox.Show("Please enter a valid amount to continue", "lorlaVel POS Connector for RMS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' A swiped card sends its full raw capture, a typed card the text as entered.
        Dim request As New GiftCardRequest(If(String.IsNullOrEmpty(cardCapture), txtCardNumber.Text, cardCapture))

        Select Case Me.Action
            Case GiftCardFormAction.Activate
                request.Action = GiftCardAction.Activate
            Case GiftCardFormAction.AddBalance
                request.Action = GiftCardAction.Increment
            Case GiftCardFormAction.CheckBalance
                request.Action = GiftCardAction.Check
            ' Redeem, void and return all take the amount off the card; only the labels differ.
            Case GiftCardFormAction.Redeem, GiftCardFormAction.Void, GiftCardFormAction.ReturnCard
                request.Action = GiftCardAction.Decrement
        End Select
        ' For a balance check the amount is never parsed and stays 0.
        request.Amount = CDec(amount)
        request.RegisterId = Me.RegisterId

        ' Input is locked while the worker runs; RunWorkerCompleted re-enables every control
        ' disabled here.
        Me.lblProgress.Text = "Please wait..."
        Me.lblProgress.Visible = True
        Me.GiftCardProgress.Enabled = True
        Me.GiftCardProgress.Visible = True

        Me.btnClear.Enabled = False
        Me.txtCardNumber.Enabled = False
        Me.txtAmount.Enabled = False
        ' Stays disabled until RunWorkerCompleted, so that one request runs at a time.
        Me.btnOK.Enabled = False

        ' The request reaches DoWork as e.Argument.
        GiftCardWorker.RunWorkerAsync(request)
    End Sub

    ''' <summary>
    ''' Resets the inputs between cards and on btnClear, dropping any stored swipe so the next
    ''' request uses fresh input.
    ''' </summary>
    Private Sub Clear()
        Me.txtCardNumber.Text = ""
        Me.txtAmount.Text = Me.CardAmount.ToString("f2")
        Me.cardCapture = Nothing

        Me.txtCardNumber.BackColor = SystemColors.Window
        ' Restores the OK default that a swipe start removes.
        Me.AcceptButton = btnOK
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Clear()
        Me.txtCardNumber.Focus()
    End Sub

    Private Sub btnBalance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBalance.Click
        SetAction(GiftCardFormAction.CheckBalance)
        ' Blanked because a balance check sends no amount and the balance is later written into
        ' this box.
        txtAmount.Text = ""
    End Sub

    Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        SetAction(GiftCardFormAction.Activate)
    End Sub

    Private Sub btnIncrement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncrement.Click
        SetAction(GiftCardFormAction.AddBalance)
    End Sub

    Private Sub btnRedeem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRedeem.Click
        SetAction(GiftCardFormAction.Redeem)
    End Sub

    ''' <summary>
    ''' Splits keystrokes into a swipe, which the reader types as a sentinel, the track data and a
    ''' carriage return, and manual typing.
    ''' </summary>
    Private Sub txtCardNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCardNumber.KeyPress
        If captureCard Then
            ' The carriage return ends the swipe; only the parsed card number is shown, while
            ' cardCapture keeps the raw data for the request.
            If e.KeyChar = ControlChars.Cr Then
                captureCard = False

                Dim cardInfo As FinancialCard = New FinancialCard(cardCapture)
                txtCardNumber.Text = cardInfo.CardNumber
                Me.txtCardNumber.BackColor = SystemColors.Window
                e.Handled = True
                Me.AcceptButton = Me.btnOK
            Else
                ' Marked handled so track data never appears in the box.
                cardCapture = cardCapture & e.KeyChar.ToString

                e.Handled = True
            End If
        ElseIf (e.KeyChar = "%"c) Or (e.KeyChar = ";"c) Then
            'Check to make sure we're in the beginning of the text, or the entire text is selected
            If txtCardNumber.Text.Length = 0 Or txtCardNumber.SelectionLength = txtCardNumber.Text.Length Then
                ' A % or ; is the usual start of magnetic-stripe track 1 or track 2. Capture
                ' starts only on an empty or fully selected box, and AcceptButton is cleared so
                ' the reader's carriage return cannot press OK.
                txtCardNumber.Text = Nothing
                Me.AcceptButton = Nothing
                captureCard = True
                cardCapture = e.KeyChar
                e.Handled = True
                ' The tinted background shows a swipe is being read; both ends of capture and
                ' Clear set it back.
                Me.txtCardNumber.BackColor = Color.FromArgb(255, 255, 166)
            End If
        Else
            ' Any ordinary key means manual entry, so an earlier swipe is discarded and the typed
            ' text is sent instead.
            cardCapture = Nothing
            Me.AcceptButton = Me.btnOK
        End If
    End Sub

    Private Sub txtCardNumber_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCardNumber.Leave
        ' Moving focus away stops collecting, so later keystrokes are treated as typing.
        captureCard = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' While a request runs, Cancel only asks the worker to stop.
        If GiftCardWorker.IsBusy Then
            GiftCardWorker.CancelAsync()
            btnCancel.Enabled = False
            ' None keeps the dialog open until RunWorkerCompleted decides what happens.
            DialogResult = Windows.Forms.DialogResult.None
            lblProgress.Text = "Cancelling transaction..."
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and touches no controls; it reports back only through
    ''' ReportProgress, e.Result, e.Cancel or a thrown exception.
    ''' </summary>
    Private Sub GiftCardWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles GiftCardWorker.DoWork
        Dim backgroundWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
        Dim request As GiftCardRequest = CType(e.Argument, GiftCardRequest)
        ' One client serves all attempts of this request.
        Dim cardService As OrderProcessingClient = HookUtils.GetOrderProcessingWebService()

        Dim attempts As Integer = 1
        ' Up to 3 attempts; the attempt number goes to ProgressChanged as the percentage. An error
        ' the service reports is not retried.
        While attempts <= 3
            GiftCardWorker.ReportProgress(attempts)
            Try
                Dim result As GiftCardResponse = cardService.ProcessGiftCard(request)

                ' A result that arrives after Cancel was pressed is dropped.
                If backgroundWorker.CancellationPending Then
                    e.Cancel = True
                Else
                    e.Result = result
                End If
                Exit While
            Catch vex As VSFApplicationException
                ' Rethrown unchanged so its message reaches e.Error in RunWorkerCompleted.
                Throw
            Catch ex As Exception
                Logging.Logger.LogException(Logging.LogCategory.XPOC, ex, "GiftCard.ProcessGiftCard")

                ' After the third failure the original error is only logged; the user sees this
                ' general message instead.
                If attempts = 3 Then
                    Throw New VSFApplicationException("An error has occurred while trying to process the gift card.  Please try again later." & Chr(13) _
                                   & "If this problem persists, please contact techincal support for assistance.")
                End If

                ' Cancellation is checked between attempts, so pressing Cancel during a call waits
                ' for that call to return.
                If backgroundWorker.CancellationPending Then
                    e.Cancel = True
                    Exit While
                End If
            End Try

            attempts += 1
        End While
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once DoWork ends by result, cancellation or exception.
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

        ' Holds an exception thrown in DoWork, such as the message after three failed attempts.
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
            ' Within a transaction a cancelled request leaves the dialog open, so the card can be
            ' tried again or Cancel pressed once more.
            If Not InTransaction Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        Else
            Dim result As GiftCardResponse = CType(e.Result, GiftCardResponse)

            If result.Success Then
                ' The answer carries the request's action. The balance shows in the amount box,
                ' which a balance check hides until now.
                If result.Action = GiftCardAction.Check Then
                    lblAmount.Visible = True
                    txtAmount.Visible = True
                    ' "C" formats the balance as currency in the current culture.
                    txtAmount.Text = result.CardBalance.ToString("C")
                Else
                    MessageBox.Show(result.Message, "Gift Card Result", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Within a transaction the dialog returns OK once CardCount cards have succeeded;
                ' a failed card is tried again on the same slot.
                If InTransaction Then
                    ' With CardCount 3, success on slot 1 makes it 2 and the dialog stays open;
                    ' success on slot 3 makes it 4, which is over 3, so the dialog closes with OK.
                    currentCard += 1
                    If currentCard > CardCount Then
                        DialogResult = Windows.Forms.DialogResult.OK
                        Close()
                        Return
                    Else
                        ' Reached only when more cards remain, clearing the inputs for the next
                        ' slot.
                        Clear()
                    End If
                End If
            Else
                ' A failure leaves currentCard unchanged, so the title below repeats the same
                ' slot.
                MessageBox.Show(result.Message, "Gift Card Result", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' The title shows the next slot, e.g. "(2 of 3)" after the first of three.
            Select Case Action
                ' Redeem and balance-check titles are left as SetAction wrote them.
                Case GiftCardFormAction.Activate
                    lblTitle.Text = String.Format("Activate Gift Cards ({0} of {1})", currentCard, CardCount)
                Case GiftCardFormAction.ReturnCard
                    lblTitle.Text = String.Format("Return Gift Cards ({0} of {1})", currentCard, CardCount)
                Case GiftCardFormAction.Void
                    lblTitle.Text = String.Format("Void Gift Cards ({0} of {1})", currentCard, CardCount)
                Case GiftCardFormAction.AddBalance
                    lblTitle.Text = String.Format("Add Balance to cards ({0} of {1})", currentCard, CardCount)
            End Select

            ' Returns focus so the next card can be swiped at once.
            txtCardNumber.Focus()
        End If
    End Sub

    Private Sub GiftCardWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles GiftCardWorker.ProgressChanged
        ' The first attempt keeps "Please wait..."; attempts 2 and 3 show their number, e.g.
        ' "Attempt #2".
        If e.ProgressPercentage > 1 Then
            lblProgress.Text = "Please Wait.. Attempt #" & e.ProgressPercentage
        End If
    End Sub

    ''' <summary>
    ''' Also fires when code sets the text at swipe start and end, so OK stays disabled while a
    ''' swipe is read.
    ''' </summary>
    Private Sub txtCardNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCardNumber.TextChanged
        If captureCard Or txtCardNumber.Text.Length = 0 Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If
    End Sub
End Class
End Namespace
