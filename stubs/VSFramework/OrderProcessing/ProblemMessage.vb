' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.Windows.Forms

Namespace LorlaVel.VSFramework.OrderProcessing
    Public NotInheritable Class ProblemMessage
        ''' <summary>A message box with the text and, a line each, the problems the service reported.</summary>
        Public Shared Function Show(ByVal owner As IWin32Window, ByVal problems As ProblemReport(), ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal caption As String, ByVal text As String) As DialogResult
            Dim lines = {text}.Concat(If(problems, {}).Select(Function(p) String.Format("Problem: {0} ({1})", p.Message, p.Number)))
            Return MessageBox.Show(owner, String.Join(Environment.NewLine, lines), caption, buttons, icon)
        End Function
    End Class
End Namespace
