Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.VSFramework.DTOs
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.RMSHooks
''' <summary>
''' The "Calculate Discounts" button (Discount Preview): prices the sale with the loyalty calculator
''' and shows its prices, discounts, coupons and loyalty. Coupons or exclusions changed there are
''' priced again; OK keeps them for the transaction.
''' </summary>
Public Class CalculateDiscountsHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>The last calculated cart.</summary>
    Public Property CalculatedCart As CartResponseDto

    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then Return True

        If RMSHelpers.CheckForInvalidDbVersion() Then Return True

        Dim result As DialogResult = ShowDiscounts(False)
        RMSHelpers.SetFocusToRMS()
        Return result = DialogResult.OK
    End Function

    ''' <summary>
    ''' Calculates and shows the discounts until the cashier closes the summary with OK or Cancel
    ''' (automated: OK without showing it when no coupon applies). A failed or cancelled calculation
    ''' is Cancel. OK keeps the coupons and exclusions for the transaction.
    ''' </summary>
    Public Function ShowDiscounts(ByVal automated As Boolean) As DialogResult
        Dim coupons As New List(Of Coupon)(GetTransInfo().CurrentCoupons)
        Dim excluded As New List(Of CartDiscountDto)(GetTransInfo().ExcludedDiscounts)
        Do
            Using calculation As New CalculateDiscounts
                calculation.Cart = GetCartRequest(coupons, excluded)
                If calculation.RunCalculation() <> DialogResult.OK Then
                    If calculation.ErrorInformation IsNot Nothing Then
                        RMSHelpers.DisplayMessageBox(RMSHelpers.ShortConnectorTitle, "The loyalty discounts could not be calculated: " & calculation.ErrorInformation.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Return DialogResult.Cancel
                End If
                CalculatedCart = calculation.CalculatedCart
            End Using

            Using summary As New DiscountsForm
                summary.CalculatedCart = CalculatedCart
                summary.Coupons = coupons
                summary.ExcludedDiscounts = excluded
                summary.IsManager = RMSHelpers.CashierIsManager(New RMSWrappers.POSSession(Session))
                summary.CustomerExists = GetTransInfo().LoadedCustomer IsNot Nothing
                summary.AutomatedProcessing = automated
                Dim answer As DialogResult = RMSHelpers.DisplayDialog(summary)
                If answer <> DialogResult.Retry Then
                    If answer = DialogResult.OK Then
                        GetTransInfo().CurrentCoupons = summary.Coupons
                        GetTransInfo().ExcludedDiscounts = excluded
                    End If
                    Return answer
                End If
                coupons = summary.Coupons
            End Using
        Loop
    End Function

End Class
End Namespace
