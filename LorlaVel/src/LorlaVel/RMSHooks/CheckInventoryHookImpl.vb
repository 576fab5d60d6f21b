Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.RMS.Configuration
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper

Namespace LorlaVel.RMSHooks
''' <summary>
''' Compares the quantities on the transaction with the stock that RMS holds for each item and tells
''' the cashier what is short. Nothing in the repository tells what this hook did; its behaviour is
''' read from its name alone.
''' </summary>
Public Class CheckInventoryHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then Return True

        Try
            ' Quantities by item, several lines of one item together; the connector's shipping lines
            ' are charges, not stock.
            Dim quantities As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
            For Each entry In Session.Transaction.Entries
                Dim lookupCode As String = CStr(entry.Item.ItemLookupCode).Trim()
                If lookupCode = RMSConnectorSettings.Current.ShipServiceLookupCode OrElse lookupCode = RMSConnectorSettings.Current.TaxLookupCode Then Continue For
                quantities(lookupCode) = If(quantities.ContainsKey(lookupCode), quantities(lookupCode), 0D) + CDec(entry.QuantityPurchased)
            Next

            Dim productMapper As DBEntityMapper = DBEntityMapper.GetMapper(Of RMSProduct)()
            Dim shortItems As New List(Of String)
            For Each quantity In quantities
                Dim product = DirectCast(productMapper.LoadByBusinessKey(quantity.Key), RMSProduct)
                If product IsNot Nothing AndAlso quantity.Value > product.Quantity Then
                    shortItems.Add(String.Format("{0} {1}: {2:0.##} on the transaction, {3:0.##} in stock", product.ItemLookupCode, product.Description, quantity.Value, product.Quantity))
                End If
            Next

            If shortItems.Count = 0 Then
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Every item on the transaction is in stock.", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Not enough in stock:" & vbCrLf & String.Join(vbCrLf, shortItems), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            RMSHelpers.SetFocusToRMS()
            Return True
        Catch ex As Exception
            MessageBox.Show("Unable to check the inventory. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return False
        End Try
    End Function

End Class
End Namespace
