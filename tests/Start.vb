Imports System.IO
Imports NUnit.Framework

''' <summary>Runs the programs in out/ as a user runs them, against a registry of the tests' own.</summary>
<SetUpFixture>
Public Class Start
    Public Shared ReadOnly OutDir As String = Path.GetDirectoryName(GetType(Start).Assembly.Location)

    <OneTimeSetUp>
    Public Sub UseOwnRegistry()
        Dim registry = Path.Combine(Path.GetTempPath(), "lorlavel-test-registry")
        If Directory.Exists(registry) Then Directory.Delete(registry, True)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry)
    End Sub

    ''' <summary>Runs one of the programs under Mono and returns what it printed; fails on a non-zero exit.</summary>
    Public Shared Function Run(ByVal program As String, ByVal ParamArray args As String()) As String
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(OutDir, program) & """ " & String.Join(" ", args))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using p = Process.Start(info)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.That(p.ExitCode, [Is].EqualTo(0), program & " failed: " & out & err.Result)
            Return out
        End Using
    End Function
End Class
