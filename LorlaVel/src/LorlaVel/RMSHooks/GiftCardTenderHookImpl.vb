' Handles the gift card tender hook by flipping the GiftCardTender flag on the current transaction
' info, so successive firings switch it on and off (False, True, False). It returns True with no
' change when CheckForDisabledHooks reports disabled hooks or gift processing is off, and returns
' False after reporting an exception.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.RMSHelpers

Namespace LorlaVel.RMSHooks
Public Class GiftCardTenderHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' 	Processes the hook
    ''' </summary>
    ''' <returns> Returns whether to halt further processing of the hook </returns>
    Public Function Process() As Boolean
        If CheckForDisabledHooks() Then Return True

        Try
            If Not CurrentDevice.GiftEnabled Then
                MessageBox.Show("lorlaVel Gift processing is not enabled.", ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                SetFocusToRMS()
                Return True
            End If

            GetTransInfo().GiftCardTender = Not GetTransInfo().GiftCardTender

            SetFocusToRMS()

            Return True
        Catch ex As Exception
            MessageBox.Show("Unable to get tender gift cards. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            SetFocusToRMS()
            Return False
        End Try
    End Function
End Class
End Namespace
