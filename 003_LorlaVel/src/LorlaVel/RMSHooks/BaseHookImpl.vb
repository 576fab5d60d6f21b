Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.Data
Imports LorlaVel.VSFramework.Logging

Namespace LorlaVel.RMSHooks
''' <summary>
''' What the hook implementations share: the host's session, the per-transaction state and the
''' loyalty customer search. Each subclass has its own Process().
''' </summary>
Public Class BaseHookImpl
    Private Shared _transInfo As TransactionInfo

    Private ReadOnly _session As Object

    Public Sub New()
    End Sub

    Public Sub New(ByVal session As Object)
        _session = session
    End Sub

    ''' <summary>The POS host's session, late-bound.</summary>
    Protected ReadOnly Property Session As Object
        Get
            Return _session
        End Get
    End Property

    ''' <summary>True when loyalty processing is switched off, so the hook has nothing to do.</summary>
    Protected Function CheckForDisabledHooks() As Boolean
        Return RMSConnectorSettings.Current.NoLoyaltyProcessing
    End Function

    Protected Function GetTransInfo() As TransactionInfo
        If _transInfo Is Nothing Then _transInfo = New TransactionInfo
        Return _transInfo
    End Function

    Protected Sub InitializeTransInfo()
        _transInfo = New TransactionInfo
    End Sub

    ''' <summary>
    ''' Opens the loyalty customer search; a chosen customer goes onto the transaction through
    ''' CustomerChanged. With searchTransactionCustomer the search starts from the account number of
    ''' the customer already on the transaction; with searchNow it runs at once.
    ''' </summary>
    Protected Function ShowFindCustomer(ByVal searchNow As Boolean, ByVal searchTransactionCustomer As Boolean) As DialogResult
        Using finder As New CustomerView(HookUtils.OrderProcessingService)
            AddHandler finder.BeforeSelectCustomer, AddressOf BeforeCustomerChanged
            AddHandler finder.CustomerChanged, AddressOf CustomerChanged
            finder.CashierName = Session.Cashier.Name
            finder.CashierCode = Session.Cashier.Number
            If searchTransactionCustomer Then finder.SearchText = Session.Transaction.Customer.AccountNumber
            finder.SearchOnOpen = searchNow OrElse searchTransactionCustomer
            Return RMSHelpers.DisplayDialog(finder)
        End Using
    End Function

    ''' <summary>Puts the chosen loyalty customer on the transaction and in the transaction state.</summary>
    Protected Sub CustomerChanged(ByVal sender As Object, ByVal e As CustomerChangedEventArgs)
        GetTransInfo().LoadedCustomer = e.Customer
        If e.Customer Is Nothing Then
            GetTransInfo().RMSCustomerId = 0
        Else
            ' The RMS customer with the same account number goes on the transaction.
            Session.Transaction.SetCustomer(e.Customer.AccountNumber)
            GetTransInfo().RMSCustomerId = Session.Transaction.Customer.Id
        End If
    End Sub

    ''' <summary>The shipping price and address belong to the customer being replaced.</summary>
    Protected Sub BeforeCustomerChanged(ByVal sender As Object, ByVal e As BeforeSelectCustomerEventArgs)
        GetTransInfo().ShippingPrice = Nothing
        GetTransInfo().ShippingAddress = Nothing
    End Sub

    ''' <summary>The RMS database has the connector's own table.</summary>
    Protected Function IsDbVersionCurrent() As Boolean
        Try
            Using dal = DataConnector.Current.DataAccessFactory.Create
                dal.ExecuteScalar("SELECT COUNT(*) FROM [b_OrderData] WHERE 1 = 0")
            End Using
            Return True
        Catch ex As Exception
            Logger.LogException(LogCategory.Hook, ex, "IsDbVersionCurrent")
            Return False
        End Try
    End Function

    Protected Sub LogProcessTime(ByVal hookName As String, ByVal startTime As DateTime)
        Logger.LogTrace(LogCategory.Hook, hookName, String.Format("ProcessTime = {0:0000.0000} seconds.", DateTime.Now.Subtract(startTime).TotalMilliseconds / 1000))
    End Sub
End Class
End Namespace
