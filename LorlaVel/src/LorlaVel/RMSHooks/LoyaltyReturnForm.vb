' Dialog that lets a user choose how many loyalty dollars and points to take back on a return. The
' caller sets the maximum properties, which also fill the accrued text boxes, and may preset the
' returned amounts. On OK the returned text boxes are parsed straight into the backing fields, so
' the ReturnedDollars and ReturnedPoints getters give the accepted values once the dialog closes.
' Invalid input shows a warning and keeps the dialog open.
Imports LorlaVel.POSConnector.Core

Namespace LorlaVel.RMSHooks
Public Class LoyaltyReturnForm
    ''' <summary>
    ''' Set the maximum possible Dollar value to be returned.
    ''' </summary>
    ''' <value>Decimal value of dollars in original transaction.</value>
    Public WriteOnly Property MaximumDollars() As Decimal
        Set(ByVal Value As Decimal)
            _maximumDollars = Value
            ' Shown as currency, while the other boxes use plain ToString.
            txtDollarsAccrued.Text = _maximumDollars.ToString("C")
        End Set
    End Property

    Public WriteOnly Property MaximumPoints() As Decimal
        Set(ByVal Value As Decimal)
            _maximumPoints = Value
            txtPointsAccrued.Text = _maximumPoints.ToString
        End Set
    End Property

    ''' <summary>
    ''' The setter writes the value into the returned box so it becomes the starting entry the user
    ''' edits.
    ''' </summary>
    Public Property ReturnedDollars() As Decimal
        Get
            Return _returnedDollars
        End Get
        Set(ByVal Value As Decimal)
            _returnedDollars = Value
            txtDollarsReturned.Text = _returnedDollars.ToString
        End Set
    End Property

    Public Property ReturnedPoints() As Decimal
        Get
            Return _returnedPoints
        End Get
        Set(ByVal value As Decimal)
            _returnedPoints = value
            txtPointsReturned.Text = _returnedPoints.ToString
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Accepts a value between zero and the maximum on either side of zero: with a maximum of
        ' 50, 0 to 50 passes; with a maximum of -20, -20 to 0 passes, and -25 or 5 fails.
        If Not Decimal.TryParse(txtDollarsReturned.Text, _returnedDollars) _
                OrElse (_maximumDollars >= 0 AndAlso (_returnedDollars < 0 OrElse _returnedDollars > _maximumDollars)) _
                OrElse (_maximumDollars < 0 AndAlso (_returnedDollars > 0 OrElse _returnedDollars < _maximumDollars)) Then
            MessageBox.Show(String.Format("Dollars returned must be a decimal value between 0 and {0}.", _maximumDollars), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Setting DialogResult to None stops the form closing so the entry can be corrected.
            ' Points are checked only after dollars pass.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If
        ' _returnedPoints is an Integer, so only a whole number within its range parses.
        If Not Integer.TryParse(txtPointsReturned.Text, Globalization.NumberStyles.Number, Nothing, _returnedPoints) _
                OrElse (_maximumPoints >= 0 AndAlso (_returnedPoints < 0 OrElse _returnedPoints > _maximumPoints)) _
                OrElse (_maximumPoints < 0 AndAlso (_returnedPoints > 0 OrElse _returnedPoints < _maximumPoints)) Then
            MessageBox.Show(String.Format("Points returned must be an integer number between 0 and {0}.", _maximumPoints), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Local form store of the maximum dollar value.
    ''' </summary>
    Private _maximumDollars As Decimal
    Private _maximumPoints As Integer

    ''' <summary>
    ''' Local form store for the actual returned dollars.
    ''' </summary>
    Private _returnedDollars As Decimal
    Private _returnedPoints As Integer

    Private Sub LoyaltyReturnForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Label wording comes from the current client's customer labels rather than fixed text.
        loyaltyDollarLabel.Text = CustomerView.CurrentClient.CustomerLabels.LoyaltyDollars
        loyaltyPointsLabel.Text = CustomerView.CurrentClient.CustomerLabels.LoyaltyPoints
    End Sub
End Class
End Namespace
