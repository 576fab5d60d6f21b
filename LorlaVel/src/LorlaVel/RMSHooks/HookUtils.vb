' Gathers shared helpers for the RMS hook classes: connector titles, service client lookups,
' service values cached in shared fields after the first fetch, and persistence of a transaction's
' state. SaveOrderData serializes a Transaction, Order and OrderInfo to XML and inserts them as
' one b_OrderData row keyed by transaction number. LoadOrderData reads those three columns back
' and deserializes them. CompletingTransaction is a shared flag that InitializeTransactionHookImpl
' sets after showing the customer search and clears on its next call.
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework.OrderProcessing
Imports LorlaVel.VSFramework.Base.Data
Imports LorlaVel.VSFramework.Data
Imports System.Text
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.SqlClient
Imports LorlaVel.VSFramework.Base.Services

Namespace LorlaVel.RMSHooks
<System.Runtime.InteropServices.ComVisible(False)>
Public Class HookUtils
    ''' <summary>
    ''' Filled together through ByRef arguments of GetCurrentDeviceInfo when StoreId is first read;
    ''' only _storeId is exposed.
    ''' </summary>
    Private Shared _clientId As Integer
    Private Shared _storeId As Integer
    Private Shared _deviceId As Integer
    Private Shared _stateList As List(Of LorlaVel.VSFramework.ReferenceEntityMgmt.State)
    Private Shared _countryList As List(Of LorlaVel.VSFramework.ReferenceEntityMgmt.Country)

    ''' <summary>
    ''' Shared across all hook instances; InitializeTransactionHookImpl uses it to cut short the
    ''' call that follows its customer search.
    ''' </summary>
    Public Shared Property CompletingTransaction As Boolean = False

    ''' <summary>
    ''' Created once with the class; it receives a function that obtains the order processing
    ''' client, not a client instance.
    ''' </summary>
    Public Shared ReadOnly Property OrderProcessingService As IOrderProcessingService = New OrderProcessingService(Function() CustomerView.GetOrderProcessingService())

	Public Const FullConnectorTitle As String = "lorlaVel POS Connector for RMS"
	Public Const ShortConnectorTitle As String = "lorlaVel POS Connector"

    ''' <summary>The coupons of the transaction in progress (its TransactionInfo's list).</summary>
    Public Shared ReadOnly Property CurrentCoupons As List(Of Coupon)
        Get
            Return BaseHookImpl.CurrentTransInfo().CurrentCoupons
        End Get
    End Property

    Public Shared Function GetOrderProcessingWebService() As OrderProcessingClient
        Return CustomerView.GetOrderProcessingService()
    End Function

    Public Shared Function GetReferenceWebService() As LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtClient
        Return CustomerView.GetEntityMgmtService()
    End Function

    ''' <summary>
    ''' Declared without a type, so it returns an Object holding the Integer. Zero doubles as the
    ''' not-loaded test: the first read calls the service and later reads return the cached value.
    ''' If the service reports store 0, each read calls the service again.
    ''' </summary>
    Public Shared ReadOnly Property StoreId
        Get
            If _storeId = 0 Then
                Dim processingClient As OrderProcessingClient = GetOrderProcessingWebService()

                processingClient.GetCurrentDeviceInfo(ConnectorSettings.Current.DeviceKey, _clientId, _storeId, _deviceId)
            End If

            Return _storeId
        End Get
    End Property

    Public Shared ReadOnly Property StateList() As List(Of LorlaVel.VSFramework.ReferenceEntityMgmt.State)
        Get
            ' Cached after the first call; a Nothing result from the service leaves the cache
            ' empty, so the next read retries. CountryList follows the same pattern.
            If _stateList Is Nothing Then
                Dim referenceService As LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtClient = GetReferenceWebService()

                _stateList = referenceService.GetAllStates(ConnectorSettings.Current.DeviceKey, LorlaVel.VSFramework.ReferenceEntityMgmt.State.Entities.State_DefaultView)
            End If

            Return _stateList
        End Get
    End Property

    Public Shared ReadOnly Property CountryList() As List(Of LorlaVel.VSFramework.ReferenceEntityMgmt.Country)
        Get
            If _countryList Is Nothing Then
                Dim referenceService As LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtClient = GetReferenceWebService()

                _countryList = referenceService.GetAllCountries(ConnectorSettings.Current.DeviceKey, LorlaVel.VSFramework.ReferenceEntityMgmt.Country.Entities.Country_DefaultView)
            End If

            Return _countryList
        End Get
    End Property

    ''' <summary>
    ''' Reverses SaveOrderData: three scalar queries fetch the XML columns for the transaction
    ''' number, and each non-empty string is then deserialized. order and info are reset to Nothing
    ''' first, so an empty column yields Nothing. trx, however, keeps whatever the caller passed in
    ''' when no transaction XML is stored.
    ''' </summary>
    Public Shared Sub LoadOrderData(ByVal transactionNumber As Integer, ByRef trx As Transaction, ByRef order As Order, ByRef info As OrderInfo)
        Dim serializedTrx As String = Nothing
        Dim serializedOrder As String = Nothing
        Dim serializedInfo As String = Nothing

        order = Nothing
        info = Nothing

        Using dal As DataAccess = DataConnector.Current.DataAccessFactory.Create
            Dim stmt As New StringBuilder

            stmt.AppendFormat("SELECT [TransactionXml] FROM [b_OrderData] WHERE [TransactionNumber] = '{0}'", transactionNumber)
            Dim trxdata As Object = dal.ExecuteScalar(stmt.ToString)

            ' A DBNull column leaves the string as Nothing, which the IsNullOrEmpty checks below
            ' skip.
            If Not Convert.IsDBNull(trxdata) Then
                serializedTrx = CType(trxdata, String)
            End If

            ' Empties the builder so it can be reused for the next query.
            stmt.Length = 0
            stmt.AppendFormat("SELECT [OrderXml] FROM [b_OrderData] WHERE [TransactionNumber] = '{0}'", transactionNumber)
            Dim orderdata As Object = dal.ExecuteScalar(stmt.ToString)

            If Not Convert.IsDBNull(orderdata) Then
                serializedOrder = CType(orderdata, String)
            End If

            stmt.Length = 0
            stmt.AppendFormat("SELECT [InfoXml] FROM [b_OrderData] WHERE [TransactionNumber] = '{0}'", transactionNumber)
            Dim infodata As Object = dal.ExecuteScalar(stmt.ToString)

            If Not Convert.IsDBNull(infodata) Then
                serializedInfo = CType(infodata, String)
            End If

            dal.Complete()
        End Using

        If Not String.IsNullOrEmpty(serializedTrx) Then
            Dim trxReader As New StringReader(serializedTrx)
            Dim trxSerializer As New XmlSerializer(GetType(Transaction))

            trx = CType(trxSerializer.Deserialize(trxReader), Transaction)
        End If

        If Not String.IsNullOrEmpty(serializedOrder) Then
            Dim orderReader As New StringReader(serializedOrder)
            Dim orderSerializer As New XmlSerializer(GetType(Order))

            order = CType(orderSerializer.Deserialize(orderReader), Order)
        End If

        If Not String.IsNullOrEmpty(serializedInfo) Then
            Dim infoReader As New StringReader(serializedInfo)
            Dim infoSerializer As New XmlSerializer(GetType(OrderInfo))

            info = CType(infoSerializer.Deserialize(infoReader), OrderInfo)
        End If
    End Sub

    ''' <summary>
    ''' Serializes each object into its own StringBuilder. A Nothing object, or an order whose Id is
    ''' 0, leaves an empty string, which LoadOrderData treats as absent. Each call inserts a new
    ''' row; an existing row is not updated.
    ''' </summary>
    Public Shared Sub SaveOrderData(ByVal transactionNumber As Integer, ByVal trx As Transaction, ByVal order As Order, ByVal info As OrderInfo)
        Dim serializedTrx As New StringBuilder
        Dim serializedOrder As New StringBuilder
        Dim serializedInfo As New StringBuilder

        If trx IsNot Nothing Then
            Dim trxWriter As New StringWriter(serializedTrx)
            Dim trxSerializer As New XmlSerializer(GetType(Transaction))

            trxSerializer.Serialize(trxWriter, trx)
        End If

        If order IsNot Nothing AndAlso order.Id <> 0 Then
            Dim orderWriter As New StringWriter(serializedOrder)
            Dim orderSerializer As New XmlSerializer(GetType(Order))

            orderSerializer.Serialize(orderWriter, order)
        End If

        If info IsNot Nothing Then
            Dim infoWriter As New StringWriter(serializedInfo)
            Dim infoSerializer As New XmlSerializer(GetType(OrderInfo))

            infoSerializer.Serialize(infoWriter, info)
        End If

        Using dal As DataAccess = DataConnector.Current.DataAccessFactory.Create
            Dim stmt As New StringBuilder

            stmt.AppendFormat("INSERT [b_OrderData] ([TransactionNumber], [TransactionXml], [OrderXml], [InfoXml]) VALUES ({0}, '", transactionNumber)
            ' Doubling single quotes keeps apostrophes in the XML from ending the SQL string
            ' literal; for example, it's is written as it''s.
            stmt.Append(serializedTrx.ToString.Replace("'", "''"))
            stmt.Append("','")
            stmt.Append(serializedOrder.ToString.Replace("'", "''"))
            stmt.Append("','")
            stmt.Append(serializedInfo.ToString.Replace("'", "''"))
            stmt.Append("')")
            dal.Execute(stmt.ToString)

            dal.Complete()
        End Using
    End Sub

    ''' <summary>
    ''' RMS does not properly check the Taxable flag when attemping to mix line items
    ''' with differing tax rates, so we'll check here before allowing the addition
    ''' of the item to order.
    ''' </summary>
    ''' <param name="transaction">A VSFramework transaction object.</param>
    ''' <param name="mismatchedLookupCode">The conflicting Lookup Code, if any</param>
    ''' <remarks>Not used after moving to RMS 14</remarks>
    Public Shared Function AreTaxableFlagsConflictingInOrder(ByVal transaction As Object, _
                                                             ByRef mismatchedLookupCode As String)
        ' transaction is late-bound, so Entries and its members resolve at run time, and with no
        ' declared return type the function hands back an Object holding a Boolean. Entries are
        ' indexed 1 to Count. Each pair of purchased entries with equal trimmed lookup codes is
        ' compared, and the first pair whose Taxable flags differ ends the search. Example:
        ' entries ABC (taxable), XYZ, and "ABC " (not taxable) return True with ABC.
        For candidateIndex As Integer = 1 To transaction.Entries.Count
            ' Entries with zero quantity purchased are skipped on both sides of the comparison.
            If transaction.Entries(candidateIndex).QuantityPurchased = 0 Then Continue For
            For compareIndex As Integer = candidateIndex + 1 To transaction.Entries.Count
                If transaction.Entries(compareIndex).QuantityPurchased = 0 Then Continue For
                Dim candidateLookupCode As String = transaction.Entries(candidateIndex).Item.ItemLookupCode.Trim
                If candidateLookupCode = transaction.Entries(compareIndex).Item.ItemLookupCode.Trim Then
                    Dim candidateTaxableFlag = transaction.Entries(candidateIndex).Taxable
                    Dim compareTaxableFlag = transaction.Entries(compareIndex).Taxable
                    If candidateTaxableFlag <> compareTaxableFlag Then
                        mismatchedLookupCode = transaction.Entries(candidateIndex).Item.ItemLookupCode.Trim
                        Return True
                    End If
                End If
            Next
        Next
        ' Cleared so that a caller sees no leftover code when no conflict exists.
        mismatchedLookupCode = ""
        Return False
    End Function
End Class
End Namespace
