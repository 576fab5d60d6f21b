' Stand-in for the RMS Store Operations POS and its install, written for this repository: it does
' the host's part that the hooks rely on and no more. It is not the real program.
Imports System.IO
Imports Microsoft.Win32

Namespace POS
    Public Module Program
        Public Const HooksKey As String = "Software\Microsoft\Retail Management System\Store Operations\Hooks"

        Function Main(ByVal args As String()) As Integer
            If args.Length = 0 Then
                Console.Error.WriteLine("usage: POS install | POS run <sale file> [<status HTML file>]")
                Return 2
            End If
            Select Case args(0)
                Case "install"
                    Install()
                Case "run"
                    ' The status window's HTML goes beside the sale file unless a path is given.
                    Dim statusFile = If(args.Length > 2, args(2), Path.ChangeExtension(args(1), ".status.html"))
                    Call New SaleRunner(Console.Out).RunLines(File.ReadAllLines(args(1)), statusFile)
                Case Else
                    Console.Error.WriteLine("unknown command: " & args(0))
                    Return 2
            End Select
            Return 0
        End Function

        ''' <summary>What an RMS install creates for this program: the hook list, empty.</summary>
        Sub Install()
            Dim key = Registry.LocalMachine.CreateSubKey(HooksKey)
            If key.GetValue("Count") Is Nothing Then key.SetValue("Count", "0")
            Console.WriteLine("HKLM\" & HooksKey & " Count=" & CStr(key.GetValue("Count")))
        End Sub
    End Module
End Namespace
