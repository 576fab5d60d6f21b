' Stand-in for the maker's admin tool, which is not in this repository, written for this repository:
' it does that tool's part for this program, opening the RMS configuration dialog as the older
' version's HookAdmin.ShowConfigUI does, and nothing more. It is not the real program.
Imports System.Windows.Forms
Imports LorlaVel.RMSHooks

Namespace AdminTool
    Public Module Program
        ''' <summary>Opens the RMS configuration dialog; exits with 0 when it was closed with OK.</summary>
        <STAThread>
        Function Main() As Integer
            Using dialog As New RMSConfig()
                Return If(dialog.ShowDialog() = DialogResult.OK, 0, 1)
            End Using
        End Function
    End Module
End Namespace
