' Exposes the two advanced settings as Boolean properties that read and write the checkboxes
' directly. A value set before the form is shown appears in its box, and a value read afterwards
' reflects the user's edit. On load, explanatory tooltips are attached to both checkboxes.
Namespace LorlaVel.RMSHooks
Public Class AdvancedRMSConfig

    ''' <summary>
    ''' No separate field backs this setting, so the checkbox state is the only stored value.
    ''' </summary>
    Public Property EnableMultipleGiftCards() As Boolean
        Get
            Return Me.cbMultipleGiftCards.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.cbMultipleGiftCards.Checked = value
        End Set
    End Property

    Public Property EnableManagerUI() As Boolean
        Get
            Return cbManagerGiftCardUI.Checked
        End Get
        Set(ByVal value As Boolean)
            cbManagerGiftCardUI.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The tooltips are registered when the form loads, so they are present whenever the form is on
    ''' screen.
    ''' </summary>
    Private Sub AdvancedRMSConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ttAdvancedConfig.SetToolTip(cbMultipleGiftCards, "This box controls the sale of EVT gift cards.  If this box is not checked, only one gift card can be loaded in each RMS transaction.  Checking this box allows multiple cards to be sold in one RMS sales transaction.")
        ttAdvancedConfig.SetToolTip(cbManagerGiftCardUI, "If checked, RMS managers and administrators have access to the full EVT Gift Card UI, allowing them to activate and redeem Gift Cards outside of an RMS transaction.")
    End Sub
    End Class
End Namespace
