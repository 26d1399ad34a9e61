' Stand-in for Wisej.Core, which the package registry here does not serve; no Wisej rebuild. Each
' load of "/" is a new session that runs the startup method of Default.json; the page's script
' (wisej.js) draws the session's controls and talks to the session over a WebSocket on "/wisej".
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net.WebSockets
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.Json
Imports System.Threading
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.AspNetCore.Http
Imports Microsoft.Extensions.DependencyInjection
Imports Wisej.Web

Namespace Wisej.Core

    Public Module WisejExtensions

        Private ReadOnly Sessions As New ConcurrentDictionary(Of String, Session)

        <Extension>
        Public Function UseWisej(app As IApplicationBuilder) As IApplicationBuilder
            Dim root = app.ApplicationServices.GetRequiredService(Of IWebHostEnvironment)().WebRootPath
            ' Only the startup entry of Default.json is read here, while Wisej also applies the
            ' file's other settings. The page title, for one, comes from that file in Wisej but is
            ' the fixed text OverlayTest in this stub.
            Dim startup = JsonDocument.Parse(File.ReadAllText(Path.Combine(root, "Default.json"))).RootElement.GetProperty("startup").GetString()
            Dim parts = startup.Split(","c)
            Dim dot = parts(0).LastIndexOf("."c)
            Dim method = Type.GetType(parts(0).Substring(0, dot) & "," & parts(1), True).GetMethod(parts(0).Substring(dot + 1))
            Dim script As String
            Using reader As New StreamReader(GetType(Session).Assembly.GetManifestResourceStream("wisej.js"))
                script = reader.ReadToEnd()
            End Using

            app.UseWebSockets()
            app.Use(
            Async Function(context As HttpContext, [next] As Func(Of Task)) As Task
                Dim session As Session = Nothing
                If context.Request.Path.Value = "/" Then
                    session = New Session()
                    Sessions(session.Id) = session
                    session.Post(Sub() method.Invoke(Nothing, Nothing))
                    context.Response.ContentType = "text/html; charset=utf-8"
                    Await context.Response.WriteAsync(
                        "<!DOCTYPE html><html><head><meta charset=""utf-8""><title>OverlayTest</title></head><body>" &
                        $"<script>var wisejSession = ""{session.Id}"";{vbLf}{script}</script></body></html>")
                ElseIf context.Request.Path.Value = "/wisej" AndAlso context.WebSockets.IsWebSocketRequest AndAlso
                    Sessions.TryGetValue(context.Request.Query("s").ToString(), session) Then
                    Await session.Serve(Await context.WebSockets.AcceptWebSocketAsync())
                    Sessions.TryRemove(session.Id, Nothing)
                Else
                    Await [next]()
                End If
            End Function)
            Return app
        End Function

    End Module

    ''' <summary>One browser page: its controls, its events (run one at a time, in order) and its
    ''' widget calls.</summary>
    Friend Class Session

        <ThreadStatic> Private Shared _current As Session

        Friend ReadOnly Id As String = Guid.NewGuid().ToString("N")
        Friend Property MainPage As Page
        ''' <summary>The browser has gone away; the session's timers stop.</summary>
        Friend Property Ended As Boolean

        Private _tail As Task = Task.CompletedTask
        Private _socket As WebSocket
        Private _sent As String
        Private _index As New Dictionary(Of Integer, Control)
        Private _lastCall As Integer
        Private ReadOnly _answers As New ConcurrentDictionary(Of Integer, TaskCompletionSource(Of Object))

        Friend Shared ReadOnly Property Current As Session
            Get
                Return _current
            End Get
        End Property

        ''' <summary>Queues the action behind the session's other events; the browser then gets what it
        ''' changed.</summary>
        Friend Sub Post(action As Action)
            SyncLock Me
                _tail = _tail.ContinueWith(
                    Sub(previous)
                        _current = Me
                        Try
                            action()
                            Push()
                        Catch ex As Exception
                            Console.Error.WriteLine(ex)
                        Finally
                            _current = Nothing
                        End Try
                    End Sub, TaskScheduler.Default)
            End SyncLock
        End Sub

        ''' <summary>Sends the page's controls when they differ from those the browser has.</summary>
        Private Sub Push()
            If MainPage Is Nothing OrElse _socket Is Nothing Then Return
            Dim index As New Dictionary(Of Integer, Control)
            Dim json = JsonSerializer.Serialize(New Dictionary(Of String, Object) From {{"t", "u"}, {"p", MainPage.Describe(index)}})
            _index = index
            If json = _sent Then Return
            _sent = json
            Send(json)
        End Sub

        Private Sub Send(json As String)
            Try
                _socket.SendAsync(Encoding.UTF8.GetBytes(json), WebSocketMessageType.Text, True, CancellationToken.None).Wait()
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
        End Sub

        Friend Function [Call](widget As Integer, name As String, args As Object()) As Object
            If _socket Is Nothing Then Return Nothing
            Push()
            Dim n = Interlocked.Increment(_lastCall)
            Dim answer As New TaskCompletionSource(Of Object)
            _answers(n) = answer
            Send(JsonSerializer.Serialize(New Dictionary(Of String, Object) From {{"t", "c"}, {"n", n}, {"i", widget}, {"f", name}, {"a", args}}))
            Dim answered = answer.Task.Wait(1000)
            _answers.TryRemove(n, Nothing)
            Return If(answered, answer.Task.Result, Nothing)
        End Function

        ''' <summary>Reads the browser's messages until it goes away: answers to calls, and events.</summary>
        Friend Async Function Serve(socket As WebSocket) As Task
            Post(Sub() _socket = socket)
            Dim buffer(65535) As Byte
            Try
                Do
                    Dim message As New MemoryStream()
                    Dim result As WebSocketReceiveResult
                    Do
                        result = Await socket.ReceiveAsync(New ArraySegment(Of Byte)(buffer), CancellationToken.None)
                        message.Write(buffer, 0, result.Count)
                    Loop Until result.EndOfMessage
                    If result.MessageType = WebSocketMessageType.Close Then Exit Do
                    Dim m = JsonDocument.Parse(message.ToArray()).RootElement
                    Dim answer As TaskCompletionSource(Of Object) = Nothing
                    If m.GetProperty("t").GetString() = "r" Then
                        If _answers.TryRemove(m.GetProperty("n").GetInt32(), answer) Then answer.TrySetResult(Value(m, "v"))
                    Else
                        Post(Sub()
                                 Dim target As Control = Nothing
                                 If _index.TryGetValue(m.GetProperty("i").GetInt32(), target) Then target.Fire(m)
                             End Sub)
                    End If
                Loop
            Catch ex As WebSocketException
            Finally
                Ended = True
            End Try
        End Function

        ''' <summary>A browser value as String, Double, Boolean or Nothing (other JSON as its text).</summary>
        Friend Shared Function Value(message As JsonElement, name As String) As Object
            Dim v As JsonElement
            If Not message.TryGetProperty(name, v) Then Return Nothing
            Select Case v.ValueKind
                Case JsonValueKind.String : Return v.GetString()
                Case JsonValueKind.Number : Return v.GetDouble()
                Case JsonValueKind.True, JsonValueKind.False : Return v.GetBoolean()
                Case JsonValueKind.Null : Return Nothing
                Case Else : Return v.GetRawText()
            End Select
        End Function

    End Class

End Namespace
