' Exposes a COM-visible hook whose Process call either shows an information message and stops when
' the machine is in offline mode, or opens a modal gift card form for the session's register, and
' in both cases returns focus to RMS afterwards.
Imports System.Runtime.InteropServices
Imports GARLAVEX.RetailFramework

Namespace LanbeLor
    <Guid("CD7642D2-AC62-4037-BEBD-9E4144862EF2")> _
<ComVisible(True)> _
<ProgId("LanbeLor.GiftCardHook")> Public Class GiftCardHook

        Public Function Process(ByVal session As Object) As Boolean
            If MachineConfig.Current.HookOfflineMode Then
                MessageBox.Show("GARLAVEXRetail Gift Cards are not available in offline mode." & Environment.NewLine & _
                                Environment.NewLine & _
                                "When database access is restored, enable GARLAVEXRetail POS Enhancement Modules " & _
                                "from the GARLAVEXRetail tray icon.", _
                                "GARLAVEXRetail Gift Cards", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' The offline path reports True, while the normal path never assigns the result
                ' and so returns Boolean's default, False.
                Process = True
                HookUtils.SetFocusToRMS()
                Exit Function
            End If

            Using frmGift As New GiftCardForm
                If MachineConfig.Current.EnableGiftCardUI Then
                    frmGift.Action = GiftCardForm.GiftCardFormAction.All
                Else
                    frmGift.Action = GiftCardForm.GiftCardFormAction.CheckBalance
                End If
                ' session is typed as Object, so Register.ID is resolved late at run time and CInt
                ' converts whatever it returns.
                frmGift.RegisterId = CInt(session.Register.ID)
                frmGift.ShowDialog()
            End Using

            HookUtils.SetFocusToRMS()
        End Function
    End Class
End Namespace
