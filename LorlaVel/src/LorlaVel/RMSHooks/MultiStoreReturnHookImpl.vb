Imports LorlaVel.POSConnector.RMS
Namespace LorlaVel.RMSHooks
''' <summary>
''' Opens the multi-store return dialog, built on the shared order processing service and a wrapper
''' around this hook's session.
''' </summary>
Public Class MultiStoreReturnHookImpl
    Inherits BaseHookImpl

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Returns True whenever the dialog closes, whatever its result; only an exception returns
    ''' False, after a message. Focus goes back to RMS on both paths.
    ''' </summary>
    Public Function Process() As Boolean
        Try
            ' Using disposes the dialog once it closes.
            Using returnDialog As New MultiStoreReturn(HookUtils.OrderProcessingService, New POSConnector.RMS.RMSWrappers.POSSession(Me.Session))
                RMSHelpers.DisplayDialog(returnDialog)
            End Using
            RMSHelpers.SetFocusToRMS()
            Return True
        Catch ex As System.Exception
            MessageBox.Show("Unable to return. " & ex.Message, ShortConnectorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RMSHelpers.SetFocusToRMS()
            Return False
        End Try
    End Function

End Class
End Namespace
