' Part of the small working replacement for the maker's POS connector library, written for this
' repository. Nothing in the repository tells what this hook did; its behaviour is read from its
' name alone (README).
Imports LorlaVel.POSConnector.RMS.Dialogs

Namespace LorlaVel.POSConnector.RMS.HookProcessing
    ''' <summary>The Sales Transaction Options hook: a manager sets the connector's options for the sales at this register.</summary>
    Public Class SalesTransactionOptionsHookImpl
        Private ReadOnly _session As RMSWrappers.POSSession

        Public Sub New(ByVal session As Object)
            _session = New RMSWrappers.POSSession(session)
        End Sub

        ''' <summary>True when the options were saved.</summary>
        Public Function Process() As Boolean
            If RMSHelpers.CheckForInvalidDbVersion() Then Return True
            Try
                If Not RMSHelpers.CashierIsManager(_session) Then
                    RMSHelpers.DisplayMessageBox(RMSHelpers.ShortConnectorTitle, "RMS Manager rights are required to change the sales transaction options.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                Using options As New SalesTransactionOptions()
                    Return RMSHelpers.DisplayDialog(options) = DialogResult.OK
                End Using
            Finally
                RMSHelpers.SetFocusToRMS()
            End Try
        End Function
    End Class
End Namespace
