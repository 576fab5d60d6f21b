Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.RMSHooks
Imports LorlaVel.VSFramework.Base.Services
Imports LorlaVel.VSFramework.ReferenceEntityMgmt
Imports NUnit.Framework

''' <summary>
''' Starts the central service stand-in with its seed file, as the README does, and writes the
''' connector's settings (a settings folder of this run's own) to point at it with the seed's first
''' register. Port and folder are this run's own, so that runs side by side do not meet.
''' </summary>
<SetUpFixture>
Public Class CentralServiceStart
    ''' <summary>
    ''' Shared so that ServiceTests can point the settings back at the server after changing the
    ''' address.
    ''' </summary>
    Public Shared Port As Integer
    Private _server As Process

    <OneTimeSetUp>
    Public Sub StartServer()
        ' A settings folder keyed by this process id keeps parallel runs from sharing settings.
        Environment.SetEnvironmentVariable("LORLAVEL_SETTINGS", Path.Combine(Path.GetTempPath(), "lorlavel-test-settings-" & Process.GetCurrentProcess().Id))
        ' Binding port 0 lets the system pick a free port, which is read and then released for the
        ' server to take.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Port = DirectCast(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim settings As New ConnectorSettings
        settings.SetValue("DeviceKey", "HARBOR-STORE12-REG1")
        settings.SetValue("ServiceAddress", "http://127.0.0.1:" & Port & "/")
        settings.SetValue("LoyaltyCustomUrl", "http://127.0.0.1:" & Port & "/")
        settings.SetValue("LoginDomain", "harbor")
        settings.SetValue("DeviceAccessKey", "HARBOR-ACCESS-1")
        settings.Save()
        ' The executable's path is quoted so a folder with spaces stays one argument.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Start.OutDir, "CentralService.exe") & """ " & Port)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        _server = Process.Start(info)
        ' Blocks until the server prints its first line, so no test calls it before it serves.
        _server.StandardOutput.ReadLine() ' "listening ..." once it serves
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        ' Kill does not wait, so WaitForExit keeps the process from outliving the run.
        _server.Kill()
        _server.WaitForExit()
    End Sub
End Class

Public Class ServiceTests
    <Test>
    Public Sub StoreIdAndStatesComeFromTheService()
        ' The store id comes from the service for the configured device key, which is why it is
        ' 12.
        Assert.That(HookUtils.StoreId, [Is].EqualTo(12))
        Assert.That(HookUtils.StateList.Select(Function(s) s.Code), [Is].EqualTo({"CA", "OR", "WA"}))
    End Sub

    <Test>
    Public Sub AnUnreachableServiceFailsTheCall()
        ' Nothing listens on port 1, so the call fails to connect; Finally restores the address so
        ' later tests reach the server.
        ConnectorSettings.Current.SetValue("ServiceAddress", "http://127.0.0.1:1/")
        Try
            Assert.Throws(Of WebException)(Sub() HookUtils.GetReferenceWebService().GetAllCountries(ConnectorSettings.Current.DeviceKey, Country.Entities.Country_DefaultView))
        Finally
            ConnectorSettings.Current.SetValue("ServiceAddress", "http://127.0.0.1:" & CentralServiceStart.Port & "/")
        End Try
    End Sub

    <Test>
    Public Sub AnUnknownDeviceKeyIsRefused()
        ' The service refuses a key it does not know and names that key in its fault message.
        Dim ex = Assert.Throws(Of ServiceFaultException)(Sub() HookUtils.GetReferenceWebService().GetAllStates("NO-SUCH-KEY", State.Entities.State_DefaultView))
        Assert.That(ex.Message, Does.Contain("NO-SUCH-KEY"))
    End Sub

    <Test>
    Public Sub CancelledRestPostEndsInOperationCanceled()
        ' A bare listener that never answers, so the post stays pending until it is cancelled.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Using cancel As New CancellationTokenSource
            Dim url = "http://127.0.0.1:" & DirectCast(listener.LocalEndpoint, IPEndPoint).Port & "/"
            Dim post = RestAPI.PostAsync(Of Object, Object)(url, "harbor", "KEY1", "api/v4/{loginDomain}/{accessKey}/calculator", New With {.Total = 5}, Nothing, Nothing, cancel.Token)
            Using client = listener.AcceptTcpClient(), reader As New StreamReader(client.GetStream())
                ' The request line shows that the {loginDomain} and {accessKey} placeholders were
                ' filled in from the arguments.
                Assert.That(reader.ReadLine(), [Is].EqualTo("POST /api/v4/harbor/KEY1/calculator HTTP/1.1"))
                ' Cancelling only after the request has arrived tests cancellation of a post that
                ' is waiting for a reply.
                cancel.Cancel()
                ' CatchAsync also accepts derived exceptions such as TaskCanceledException.
                Assert.CatchAsync(Of OperationCanceledException)(Function() post)
            End Using
        End Using
        listener.Stop()
    End Sub
End Class
