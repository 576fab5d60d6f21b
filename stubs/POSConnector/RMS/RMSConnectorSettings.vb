' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Imports LorlaVel.VSFramework.Base.Configuration

Namespace LorlaVel.POSConnector.RMS.Configuration
    ''' <summary>
    ''' The connector's options for this RMS register: RMSConnectorSettings.xml in the machine
    ''' settings folder, one key per property below (the property's name).
    ''' </summary>
    Public Class RMSConnectorSettings
        Inherits Settings

        Private Shared _current As RMSConnectorSettings

        Public Sub New()
            MyBase.New(Level.Machine)
        End Sub

        ''' <summary>Read from the file at the first use.</summary>
        Public Shared ReadOnly Property Current As RMSConnectorSettings
            Get
                If _current Is Nothing Then
                    _current = New RMSConnectorSettings
                    _current.Load()
                End If
                Return _current
            End Get
        End Property

        ''' <summary>Loyalty processing switched off for this register (kept when saved).</summary>
        Public Property NoLoyaltyProcessing As Boolean
            Get
                Return GetValue("NoLoyaltyProcessing", False)
            End Get
            Set(ByVal value As Boolean)
                SetValue("NoLoyaltyProcessing", value)
            End Set
        End Property

        ''' <summary>Open the customer search at the start of each transaction.</summary>
        Public Property ShowPOSConnectorOnInitializeTransaction As Boolean
            Get
                Return GetValue("ShowPOSConnectorOnInitializeTransaction", False)
            End Get
            Set(ByVal value As Boolean)
                SetValue("ShowPOSConnectorOnInitializeTransaction", value)
            End Set
        End Property

        ''' <summary>RMS item that carries the shipping charge.</summary>
        Public ReadOnly Property ShipServiceLookupCode As String
            Get
                Return GetValue("ShipServiceLookupCode", "SHIPPING")
            End Get
        End Property

        ''' <summary>RMS item that carries the tax on shipping.</summary>
        Public ReadOnly Property TaxLookupCode As String
            Get
                Return GetValue("TaxLookupCode", "SHIPPINGTAX")
            End Get
        End Property

        ''' <summary>Prefix of the RMS items that sell (activate) a gift card.</summary>
        Public ReadOnly Property GiftCardActivateLookupCode As String
            Get
                Return GetValue("GiftCardActivateLookupCode", "GIFTCARDSALE")
            End Get
        End Property

        ''' <summary>Prefix of the RMS items that add to a gift card's balance.</summary>
        Public ReadOnly Property GiftCardIncrementLookupCode As String
            Get
                Return GetValue("GiftCardIncrementLookupCode", "GIFTCARDINC")
            End Get
        End Property

        Public ReadOnly Property ManagerFindCoupons As Boolean
            Get
                Return GetValue("ManagerFindCoupons", True)
            End Get
        End Property

        Public ReadOnly Property CashierFindCoupons As Boolean
            Get
                Return GetValue("CashierFindCoupons", False)
            End Get
        End Property

        Public ReadOnly Property ManagerOverrideCompliance As Boolean
            Get
                Return GetValue("ManagerOverrideCompliance", True)
            End Get
        End Property

        Public ReadOnly Property CashierOverrideCompliance As Boolean
            Get
                Return GetValue("CashierOverrideCompliance", False)
            End Get
        End Property

        ''' <summary>Highest compliance level a manager may choose.</summary>
        Public ReadOnly Property ManagerComplianceOverrideLevel As Integer
            Get
                Return GetValue("ManagerComplianceOverrideLevel", 2)
            End Get
        End Property

        ''' <summary>Highest compliance level a cashier may choose.</summary>
        Public ReadOnly Property CashierComplianceOverrideLevel As Integer
            Get
                Return GetValue("CashierComplianceOverrideLevel", 1)
            End Get
        End Property

        ''' <summary>Show the loyalty calculation's Cancel dialog only after a delay.</summary>
        Public ReadOnly Property DelayLoyaltyCalculationCancelDialog As Boolean
            Get
                Return GetValue("DelayLoyaltyCalculationCancelDialog", False)
            End Get
        End Property

        Public ReadOnly Property LoyaltyCalculationCancelDelayInSeconds As Integer
            Get
                Return GetValue("LoyaltyCalculationCancelDelayInSeconds", 2)
            End Get
        End Property
    End Class
End Namespace
