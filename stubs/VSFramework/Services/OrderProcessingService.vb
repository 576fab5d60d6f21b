' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.Threading
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.VSFramework.Base.Services
    ''' <summary>The customer look-ups the connector's windows make, each loading the customer with all its memberships.</summary>
    Public Interface IOrderProcessingService
        ''' <summary>Nothing when no customer has the account number.</summary>
        Function LoadCustomerFromAccountNumber(ByVal accountNumber As String) As Customer
        ''' <summary>Nothing when no customer has the id.</summary>
        Function LoadCustomer(ByVal customerId As Integer) As Customer
        ''' <summary>The customers whose account number, name, e-mail address or phone number contains the text.</summary>
        Function FindCustomers(ByVal searchText As String) As Customer()
        ''' <summary>The sale with that number at that store (any store of the chain), or Nothing.</summary>
        Function LoadTransaction(ByVal storeId As Integer, ByVal transactionNumber As Integer) As Transaction
    End Interface

    ''' <summary>Makes each call on a client from the factory (the client is created at the first call).</summary>
    Public Class OrderProcessingService
        Implements IOrderProcessingService

        Private Const AllEntities As CustomerEntities = CustomerEntities.ClubMemberships Or CustomerEntities.ProgramMemberships Or CustomerEntities.GroupMemberships
        Private ReadOnly _client As Lazy(Of OrderProcessingClient)

        Public Sub New(ByVal factory As Func(Of OrderProcessingClient))
            _client = New Lazy(Of OrderProcessingClient)(factory, LazyThreadSafetyMode.PublicationOnly)
        End Sub

        Public Function LoadCustomerFromAccountNumber(ByVal accountNumber As String) As Customer Implements IOrderProcessingService.LoadCustomerFromAccountNumber
            Return _client.Value.LoadCustomerFromAccountNumber(accountNumber, AllEntities)
        End Function

        Public Function LoadCustomer(ByVal customerId As Integer) As Customer Implements IOrderProcessingService.LoadCustomer
            Return _client.Value.LoadCustomer(customerId, AllEntities)
        End Function

        Public Function FindCustomers(ByVal searchText As String) As Customer() Implements IOrderProcessingService.FindCustomers
            Return _client.Value.FindCustomers(searchText, AllEntities)
        End Function

        Public Function LoadTransaction(ByVal storeId As Integer, ByVal transactionNumber As Integer) As Transaction Implements IOrderProcessingService.LoadTransaction
            Return _client.Value.LoadTransaction(storeId, transactionNumber)
        End Function
    End Class
End Namespace
