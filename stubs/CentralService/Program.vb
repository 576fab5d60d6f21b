' Stand-in for the maker's central service, written for this repository (see README, "Stand-ins"):
' one HTTP server on the loopback address that answers the connector's service clients.
Imports System.IO
Imports System.Net
Imports LorlaVel.VSFramework.Base.Services
Imports Newtonsoft.Json.Linq

Namespace CentralService
    ''' <summary>
    ''' CentralService.exe port [seed file]: serves http://127.0.0.1:port/ until stopped. The data
    ''' comes from the seed file (default: CentralService.seed.json beside the program) and lives in memory.
    ''' Each request is a POST of a JSON object to /Service/Operation (see Service.Answer).
    ''' </summary>
    Public Module Program
        Function Main(ByVal args As String()) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: CentralService.exe port [seed file]")
                Return 2
            End If
            Dim seed = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CentralService.seed.json"))
            Dim service As New Service(ServiceData.Load(seed))
            Dim listener As New HttpListener
            listener.Prefixes.Add("http://127.0.0.1:" & CInt(args(0)) & "/")
            listener.Start()
            Console.WriteLine("CentralService listening on http://127.0.0.1:{0}/ with {1}", CInt(args(0)), seed)
            Do
                Dim context = listener.GetContext()
                Dim status = 200, answer As JObject
                Try
                    Using reader As New StreamReader(context.Request.InputStream)
                        Dim body = reader.ReadToEnd()
                        answer = service.Answer(context.Request.Url.AbsolutePath.Trim("/"c), If(body = "", New JObject, JObject.Parse(body)))
                    End Using
                Catch ex As Exception
                    status = 500
                    answer = New JObject From {{"Error", ex.Message}}
                End Try
                Dim bytes = Text.Encoding.UTF8.GetBytes(answer.ToString())
                context.Response.StatusCode = status
                context.Response.ContentType = "application/json"
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                context.Response.Close()
            Loop
        End Function
    End Module
End Namespace
