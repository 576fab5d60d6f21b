' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Namespace LorlaVel.POSConnector.RMS
    ''' <summary>Helpers the hooks share for dialogs, the cashier's rights and the database version.</summary>
    Public Module RMSHelpers
        Public Const FullConnectorTitle As String = "lorlaVel POS Connector for RMS"
        Public Const ShortConnectorTitle As String = "lorlaVel POS Connector"

        ''' <summary>This register as the central service knows it, from its registration (CustomerView.RegisterConnector).</summary>
        Public Property CurrentDevice As VSFramework.OrderProcessing.Device

        ''' <summary>Set by the InitializeTransaction hook when the RMS database is too old for the hooks.</summary>
        Public Property HooksDisabledForDbVersion As Boolean

        ''' <summary>Shows a form modally in front of the POS.</summary>
        Public Function DisplayDialog(ByVal form As Form) As DialogResult
            form.TopMost = True
            form.StartPosition = FormStartPosition.CenterScreen
            Return form.ShowDialog()
        End Function

        Public Function DisplayMessageBox(ByVal caption As String, ByVal text As Object, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(CStr(text), caption, buttons, icon)
        End Function

        ''' <summary>Gives the focus back to the POS window; the stand-in POS has none, so there is nothing to do.</summary>
        Public Sub SetFocusToRMS()
        End Sub

        ''' <summary>A manager is a cashier with privilege 9 (switching loyalty processing).</summary>
        Public Function CashierIsManager(ByVal session As RMSWrappers.POSSession) As Boolean
            Return session.Cashier.HasPrivilege(9)
        End Function

        ''' <summary>True, after a notice, when the hooks are disabled for the database version.</summary>
        Public Function CheckForInvalidDbVersion() As Boolean
            If HooksDisabledForDbVersion Then
                DisplayMessageBox(ShortConnectorTitle, "The RMS database does not have the tables that " & FullConnectorTitle & " needs. Its hooks are disabled.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return HooksDisabledForDbVersion
        End Function
    End Module
End Namespace
