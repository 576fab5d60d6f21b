' Clears register session variables 2 through 9, except 6, after each transaction. For a sale
' (type 1) with a loaded customer, it reloads that customer and writes loyalty balance and points
' text into the lowest free variables, starting at 2. Errors are logged and shown in a message
' box, never stopping the register, and True is always returned.
Option Explicit On

Imports EVT.RetailFramework
Imports EVT.RetailFramework.Attributes
Imports EVT.RetailFramework.BusinessTypes
Imports EVT.RetailFramework.DB
Imports EVT.RetailFramework.Entities
Imports EVT.RetailFramework.Interfaces
Imports EVT.RetailFramework.ServerServices
Imports EVT.RetailFramework.Validation
Imports System.Runtime.InteropServices
Imports EVT.RetailFramework.Logging
Namespace LanbeLor

#Region "Post Transaction Hooks"

#Region "NoOverride"
    ''' <summary> 
    ''' Gets the customer loayalty balance and points information for the current transaction 
    ''' and saves them to the register session variables.
    ''' </summary>
    <ComVisible(True)> <Guid("CDE18A95-387E-4895-A6A4-F31BFAF8029E")> <ProgId("LanbeLor.PostTransactionHook")> _
    Public Class PostTransactionHook

        Public Function Process(ByVal session As Object) As Boolean
            Dim startTime As DateTime = DateTime.Now

            Try
                Dim varNumber As Integer

                ' Clearing first means a customer without loyalty values, or a non-sale
                ' transaction, leaves these slots empty instead of showing the previous customer's
                ' text.
                For varNumber = 2 To 9
                    If varNumber <> 6 Then
                        session.Variable(varNumber) = Nothing
                    End If
                Next

                ' This uses non-short-circuit And, so TransactionType is read even when
                ' Customer.Loaded is False.
                If session.Transaction.Customer.Loaded = True And session.Transaction.TransactionType = 1 Then
                    Dim loyaltyCustomer As Customer = BusinessRegistry.Factory.CreateEntity(Of Customer)()

                    ' If the load fails, the user sees a warning and the hook returns True early,
                    ' which also skips the process-time log; the cleared variables stay empty.
                    If Not loyaltyCustomer.Load(New BusinessId(CInt(session.Transaction.Customer.ID))) Then
                        MsgBox("Unable to load the customer loyalty balance information.", _
                            MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Load Customer Error")

                        Return True
                    End If

                    ' Slots are filled consecutively, so they have no gaps. For example, balance 0
                    ' and points 150 gives variable 2 = "Loyalty Points : 150". Balance 12.5 and
                    ' points 150 gives variable 2 the currency-formatted balance and variable 3
                    ' the points.
                    varNumber = 2
                    If loyaltyCustomer.LoyaltyBalance > 0 Then
                        session.Variable(varNumber) = "Loyalty Balance : " & loyaltyCustomer.LoyaltyBalance.ToString("C")
                        varNumber += 1
                    End If

                    If loyaltyCustomer.LoyaltyPoints > 0 Then
                        session.Variable(varNumber) = "Loyalty Points : " & loyaltyCustomer.LoyaltyPoints.ToString()
                        varNumber += 1
                    End If

                End If
            Catch ex As Exception
                ' Execution falls through to the timing log and Return True, so an exception never
                ' halts the transaction.
                Logger.LogException(EVT.RetailFramework.Logging.LogCategory.Default, ex, "PostTransactionHook")
                MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Load Customer Error")
            End Try

            HookUtils.LogProcessTime("PostTransactionHook", startTime)

            Return True
        End Function

    End Class

#End Region

#End Region

End Namespace
