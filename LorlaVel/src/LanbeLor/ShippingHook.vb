' Requires a shipping customer to be a global customer, but only when the Configuration table's
' SyncId is 1. In that case a customer who isn't global is offered conversion, and one who accepts
' or is already global is flagged and saved through the entity mapper.
Imports GARLAVEX.RetailFramework

Namespace LanbeLor
  Partial Public Class ShippingHook

    Private Function IsHQEnabled() As Boolean
      Dim syncId As Integer
      Using dbAccess As New DB.DataAccess
        Dim paramHQEnabled As Data.Common.DbParameter = DB.DataAccess.CreateOutParameter("@1", Data.SqlDbType.Int)
        ' The query writes SyncId into the output parameter, and its value is read only after
        ' Execute returns.
        dbAccess.Execute("select @1=SyncId from Configuration", New Data.Common.DbParameter() {paramHQEnabled})
        syncId = paramHQEnabled.Value
      End Using
      Return syncId = 1
    End Function

    Private Function IsValidGlobalCustomer(ByRef customer As GARLAVEX.RetailFramework.Entities.Customer) As Boolean
      If Not IsHQEnabled() Then Return True

      ' if Not Global customer.  Then ask to convert
      If Not customer.GlobalCustomer Then
        Dim response As DialogResult = _
        MessageBox.Show("This customer must be converted to a global customer to continue.  Would you like to continue?", _
        "GARLAVEXRetail", MessageBoxButtons.YesNo)
        If response = Windows.Forms.DialogResult.No Then
          Return False
        End If
      End If

      ' This line is reached for converted and already global customers alike, so the customer is
      ' saved in both cases.
      customer.GlobalCustomer = True
      DB.DBEntityMapper.GetMapper(Of GARLAVEX.RetailFramework.Entities.Customer)().Save(customer)

      Return True
    End Function

  End Class

End Namespace
