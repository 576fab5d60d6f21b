' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the transport under the service clients.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace LorlaVel.VSFramework.Base.Services
    ''' <summary>
    ''' Each operation is an HTTP POST of its arguments, as one JSON object, to
    ''' {address}/{service}/{operation}. The answer is a JSON object holding "Result" and the ByRef
    ''' values by name; a request the service refuses comes back as HTTP 500 with {"Error": text}.
    ''' </summary>
    Public MustInherit Class ServiceClient
        Private ReadOnly _url As String
        Private ReadOnly _pending As New List(Of HttpWebRequest)

        Protected Sub New(ByVal address As String, ByVal service As String)
            _url = address.TrimEnd("/"c) & "/" & service & "/"
        End Sub

        ''' <summary>Runs the operation; an unreachable service throws WebException, a refused request ServiceFaultException.</summary>
        Protected Function Post(ByVal operation As String, ByVal args As Object) As JObject
            Dim request = DirectCast(WebRequest.Create(_url & operation), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json"
            SyncLock _pending
                _pending.Add(request)
            End SyncLock
            Try
                Dim body = Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(args))
                Using stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                Using response = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
                    Return JObject.Parse(reader.ReadToEnd())
                End Using
            Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
                Using reader As New StreamReader(ex.Response.GetResponseStream())
                    Throw New ServiceFaultException(JObject.Parse(reader.ReadToEnd()).Value(Of String)("Error"))
                End Using
            Finally
                SyncLock _pending
                    _pending.Remove(request)
                End SyncLock
            End Try
        End Function

        ''' <summary>
        ''' Runs the operation on a pool thread and hands (answer, error, cancelled) to completed on
        ''' the caller's synchronization context (the UI thread of a form), or on a pool thread.
        ''' </summary>
        Protected Sub PostAsync(ByVal operation As String, ByVal args As Object, ByVal completed As Action(Of JObject, Exception, Boolean))
            Dim context = If(SynchronizationContext.Current, New SynchronizationContext)
            ThreadPool.QueueUserWorkItem(
                Sub(state)
                    Dim answer As JObject = Nothing, failure As Exception = Nothing, cancelled = False
                    Try
                        answer = Post(operation, args)
                    Catch ex As WebException When ex.Status = WebExceptionStatus.RequestCanceled
                        cancelled = True
                    Catch ex As Exception
                        failure = ex
                    End Try
                    context.Post(Sub(s) completed(answer, failure, cancelled), Nothing)
                End Sub)
        End Sub

        ''' <summary>The named value of an answer, or the type's default when the answer has none.</summary>
        Friend Shared Function Value(Of T)(ByVal answer As JObject, ByVal name As String) As T
            Dim token = If(answer Is Nothing, Nothing, answer(name))
            If token Is Nothing OrElse token.Type = JTokenType.Null Then Return Nothing
            Return token.ToObject(Of T)()
        End Function

        ''' <summary>Stops the calls in progress; their Completed events report Cancelled.</summary>
        Public Sub Abort()
            SyncLock _pending
                For Each request In _pending
                    request.Abort()
                Next
            End SyncLock
        End Sub
    End Class

    ''' <summary>The service refused the request (unknown device key, bad arguments); Message says why.</summary>
    Public Class ServiceFaultException
        Inherits VSFApplicationException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

Namespace LorlaVel.VSFramework
    ''' <summary>An error to show the user as it is, not to retry: Message says what went wrong.</summary>
    Public Class VSFApplicationException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
