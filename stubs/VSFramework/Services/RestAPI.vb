' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.Net.Http
Imports System.Threading
Imports System.Threading.Tasks
Imports Newtonsoft.Json

Namespace LorlaVel.VSFramework.Base.Services
    ''' <summary>The loyalty REST API (resources like api/v4/{loginDomain}/{accessKey}/calculator).</summary>
    Public NotInheritable Class RestAPI
        Private Shared ReadOnly _http As New HttpClient

        ''' <summary>
        ''' POSTs body as JSON to baseUrl/resource, {loginDomain} and {accessKey} filled in, with the
        ''' given headers and query values (either may be Nothing), and reads the answer as
        ''' TResponse. An answer other than 2xx throws HttpRequestException; a cancelled token ends
        ''' the call in OperationCanceledException.
        ''' </summary>
        Public Shared Async Function PostAsync(Of TRequest, TResponse)(ByVal baseUrl As String, ByVal loginDomain As String, ByVal accessKey As String, ByVal resource As String, ByVal body As TRequest,
                                                                       ByVal headers As IDictionary(Of String, String), ByVal query As IDictionary(Of String, String), ByVal token As CancellationToken) As Task(Of TResponse)
            Dim url = baseUrl.TrimEnd("/"c) & "/" & resource.Replace("{loginDomain}", Uri.EscapeDataString(loginDomain)).Replace("{accessKey}", Uri.EscapeDataString(accessKey))
            If query IsNot Nothing AndAlso query.Count > 0 Then url &= "?" & String.Join("&", query.Select(Function(q) Uri.EscapeDataString(q.Key) & "=" & Uri.EscapeDataString(q.Value)))
            Using request As New HttpRequestMessage(HttpMethod.Post, url)
                request.Content = New StringContent(JsonConvert.SerializeObject(body), Text.Encoding.UTF8, "application/json")
                If headers IsNot Nothing Then
                    For Each header In headers
                        request.Headers.Add(header.Key, header.Value)
                    Next
                End If
                Using response = Await _http.SendAsync(request, token)
                    response.EnsureSuccessStatusCode()
                    Return JsonConvert.DeserializeObject(Of TResponse)(Await response.Content.ReadAsStringAsync())
                End Using
            End Using
        End Function
    End Class
End Namespace
