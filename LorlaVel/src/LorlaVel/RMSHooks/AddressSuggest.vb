' Shows a record's current address next to a suggested one and, on acceptance, can copy the
' suggestion onto the record and save it through the order-processing web service. The caller sets
' the three properties before the form loads. A non-Nothing CurrentAddress selects shipping mode;
' otherwise CurrentCustomer's own address is shown and saved instead. SuggestedAddress is read
' without a null check on both load and accept, so it must always be set. Save failures are
' reported through ProblemMessage, using the problem reports that come back from the service.
Imports System.Windows.Forms
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
Public Class AddressSuggest

   ''' <summary>
   ''' Only read when CurrentAddress is Nothing, which is billing mode.
   ''' </summary>
   Private _currentCustomer As Customer
   Public Property CurrentCustomer() As Customer
      Get
         Return _currentCustomer
      End Get
      Set(ByVal value As Customer)
         _currentCustomer = value
      End Set
   End Property

   ''' <summary>
   ''' Whether this is Nothing decides the mode in both Load and Accept. Accept overwrites this
   ''' object's fields in place.
   ''' </summary>
   Private _currentAddress As ShippingAddress
   Public Property CurrentAddress() As ShippingAddress
      Get
         Return _currentAddress
      End Get
      Set(ByVal value As ShippingAddress)
         _currentAddress = value
      End Set
   End Property

   ''' <summary>
   ''' Holds the replacement values that are displayed and copied on accept.
   ''' </summary>
   Private _suggestedAddress As ShippingAddress
   Public Property SuggestedAddress() As ShippingAddress
      Get
         Return _suggestedAddress
      End Get
      Set(ByVal value As ShippingAddress)
         _suggestedAddress = value
      End Set
   End Property

   ''' <summary>
   ''' The warning text and the current-address box both follow the mode chosen by CurrentAddress.
   ''' </summary>
   Private Sub AddressSuggest_Load(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.Load
      If _currentAddress IsNot Nothing Then
         lblWarning.Text = "Shipping address is invalid for the order."
         txtCurrentAddress.Text = Me.BuildAddress(_currentAddress)
      Else
         lblWarning.Text = "Billing address is invalid for the order."
         txtCurrentAddress.Text = Me.BuildCustomerAddress(_currentCustomer)
      End If

      txtProposedAddress.Text = Me.BuildAddress(_suggestedAddress)
   End Sub

   ''' <summary>
   ''' Each non-empty street line gets its own line, then city, state and zip share a final line
   ''' with no trailing newline. For example, Address1 "A", empty City, State "B" and ZipCode "C"
   ''' give "A", a newline, then "B  C".
   ''' </summary>
   Private Function BuildAddress(ByVal address As ShippingAddress) As String
      Dim sb As New System.Text.StringBuilder

      If Not String.IsNullOrEmpty(address.Address1) Then
         sb.AppendLine(address.Address1)
      End If
      If Not String.IsNullOrEmpty(address.Address2) Then
         sb.AppendLine(address.Address2)
      End If
      ' A comma goes only between city and state, and two spaces go before the zip only when a
      ' city or state precedes it. A zip on its own gets no separator.
      If Not String.IsNullOrEmpty(address.City) Then
         sb.Append(address.City)
         If Not String.IsNullOrEmpty(address.State) Then
            sb.Append(", ")
            sb.Append(address.State)
         End If
         If Not String.IsNullOrEmpty(address.ZipCode) Then
            sb.Append("  ")
            sb.Append(address.ZipCode)
         End If
      ElseIf Not String.IsNullOrEmpty(address.State) Then
         sb.Append(address.State)
         If Not String.IsNullOrEmpty(address.ZipCode) Then
            sb.Append("  ")
            sb.Append(address.ZipCode)
         End If
      ElseIf Not String.IsNullOrEmpty(address.ZipCode) Then
         sb.Append(address.ZipCode)
      End If

      Return sb.ToString
   End Function

   ''' <summary>
   ''' Applies the same layout rules as BuildAddress to the customer's fields, so a change to one
   ''' format must be repeated in the other.
   ''' </summary>
   Private Function BuildCustomerAddress(ByVal currentCustomer As Customer) As String
      Dim sb As New System.Text.StringBuilder

      If Not String.IsNullOrEmpty(currentCustomer.Address1) Then
         sb.AppendLine(currentCustomer.Address1)
      End If
      If Not String.IsNullOrEmpty(currentCustomer.Address2) Then
         sb.AppendLine(currentCustomer.Address2)
      End If
      If Not String.IsNullOrEmpty(currentCustomer.City) Then
         sb.Append(currentCustomer.City)
         If Not String.IsNullOrEmpty(currentCustomer.State) Then
            sb.Append(", ")
            sb.Append(currentCustomer.State)
         End If
         If Not String.IsNullOrEmpty(currentCustomer.ZipCode) Then
            sb.Append("  ")
            sb.Append(currentCustomer.ZipCode)
         End If
      ElseIf Not String.IsNullOrEmpty(currentCustomer.State) Then
         sb.Append(currentCustomer.State)
         If Not String.IsNullOrEmpty(currentCustomer.ZipCode) Then
            sb.Append("  ")
            sb.Append(currentCustomer.ZipCode)
         End If
      ElseIf Not String.IsNullOrEmpty(currentCustomer.ZipCode) Then
         sb.Append(currentCustomer.ZipCode)
      End If

      Return sb.ToString
   End Function

   ''' <summary>
   ''' Nothing is changed or saved unless the update box is ticked.
   ''' </summary>
   Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
      If cbUpdateCustomer.Checked Then
         If _currentAddress IsNot Nothing Then
            ' The fields are overwritten before the save, so the in-memory object keeps the
            ' suggested values even if the save fails. ZipPlus4 is copied although it is never
            ' displayed.
            _currentAddress.Address1 = _suggestedAddress.Address1
            _currentAddress.Address2 = _suggestedAddress.Address2
            _currentAddress.City = _suggestedAddress.City
            _currentAddress.State = _suggestedAddress.State
            _currentAddress.ZipCode = _suggestedAddress.ZipCode
            _currentAddress.ZipPlus4 = _suggestedAddress.ZipPlus4

            Dim updatedAddress As ShippingAddress
            Dim problems() As OrderProcessing.ProblemReport = Nothing
            updatedAddress = HookUtils.GetOrderProcessingWebService().SaveShippingAddress(_currentAddress, _
                                                                                          False, _
                                                                                          False, _
                                                                                          problems)
            ' Only a Nothing result counts as failure. Otherwise the returned copy is discarded,
            ' and _currentAddress is not replaced with it.
            If updatedAddress Is Nothing Then
               ProblemMessage.Show(Me, problems, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, "lorlaVel POS Connector", "Unable to update shipping address on the customer record.")
            End If
         Else
            ' Billing mode writes into the customer object itself, with the same field set and the
            ' same in-place behaviour as the shipping branch.
            _currentCustomer.Address1 = _suggestedAddress.Address1
            _currentCustomer.Address2 = _suggestedAddress.Address2
            _currentCustomer.City = _suggestedAddress.City
            _currentCustomer.State = _suggestedAddress.State
            _currentCustomer.ZipCode = _suggestedAddress.ZipCode
            _currentCustomer.ZipPlus4 = _suggestedAddress.ZipPlus4

            Dim updatedCustomer As OrderProcessing.Customer
            Dim problems() As OrderProcessing.ProblemReport = Nothing
            updatedCustomer = HookUtils.GetOrderProcessingWebService().SaveCustomer(_currentCustomer, _
                                                                                    False, _
                                                                                    False, _
                                                                                    problems)
            ' As with the address, a Nothing result triggers the problem message, and a successful
            ' result is not kept.
            If updatedCustomer Is Nothing Then
               ProblemMessage.Show(Me, problems, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, "lorlaVel POS Connector", "Unable to update customer record with the new address.")
            End If
         End If
      End If

   End Sub

End Class
End Namespace
