' Handles the hook that checks a gift card balance. When the current device has gift processing
' enabled, it opens GiftCardForm in check-balance mode as a modal dialog; otherwise it shows a
' notice. Every path hands focus back to RMS. Process returns True after either the notice or the
' dialog, which halts further hook processing, and returns False only after reporting a caught
' exception.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.RMSHelpers

Namespace LorlaVel.RMSHooks
Public Class GiftCardBalanceHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' 	Processes the hook
    ''' </summary>
    ''' <returns> Returns whether to halt further processing of the hook </returns>
    Public Function Process() As Boolean
        Try
            If Not CurrentDevice.GiftEnabled Then
                MessageBox.Show("lorlaVel Gift processing is not enabled.", ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                SetFocusToRMS()
                Return True
            End If

            Using f As New GiftCardForm
                f.Action = GiftCardForm.GiftCardFormAction.CheckBalance
                f.ShowDialog()
            End Using

            SetFocusToRMS()

            Return True ' halt further processing
        Catch ex As Exception
            MessageBox.Show("Unable to get gift card balance. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            SetFocusToRMS()
            Return False
        End Try
    End Function
End Class
End Namespace
