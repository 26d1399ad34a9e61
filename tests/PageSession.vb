Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Net.WebSockets
Imports System.Text
Imports System.Text.Json
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>The program, started once through Startup.Main on a free loopback port.</summary>
Public NotInheritable Class Server
    Public Shared ReadOnly Http As New HttpClient()
    ''' <summary>
    ''' Shared fields initialize in order on first use of Server. Http therefore exists before Start
    ''' runs, and the program starts only once per test process.
    ''' </summary>
    Public Shared ReadOnly Address As String = Start()

    Private Shared Function Start() As String
        ' Port 0 makes the operating system pick a free port; the probe is then stopped so that
        ' the program can bind that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim address = $"http://127.0.0.1:{CType(probe.LocalEndpoint, IPEndPoint).Port}"
        probe.Stop()
        ' Running Main on a background thread keeps it from blocking Start and from holding the
        ' test process open.
        Dim host As New Thread(Sub() Startup.Main({"--urls", address})) With {.IsBackground = True}
        host.Start()
        ' Polls every 100 ms for up to 100 attempts. Any HTTP answer, even a 404, ends the wait,
        ' since only a failed connection throws from Wait.
        For attempt = 1 To 100
            Try
                Http.GetAsync(address & "/favicon.ico").Wait()
                Return address
            Catch ex As AggregateException
                Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException("the program did not start")
    End Function
End Class

''' <summary>One load of the page, seen as the page's script sees it: the session's WebSocket, the
''' updates of its controls and the widget calls on it.</summary>
Public NotInheritable Class PageSession
    Implements IDisposable

    Private ReadOnly _socket As New ClientWebSocket()
    Public Property Page As JsonElement

    Public Sub New()
        Dim html = Server.Http.GetStringAsync(Server.Address & "/").Result
        ' The session id is read from the script line that the server writes into the page.
        Dim id = Regex.Match(html, "wisejSession = ""(\w+)""").Groups(1).Value
        _socket.ConnectAsync(New Uri(Server.Address.Replace("http", "ws") & "/wisej?s=" & id), CancellationToken.None).Wait()
        ' Consumes the first update, which the server pushes once this socket is attached, so Page
        ' is already set when the constructor returns.
        Receive()
    End Sub

    ''' <summary>The next message; an update of the controls becomes Page.</summary>
    Public Function Receive() As JsonElement
        ' Fragments are appended into one buffer of (1 << 20) + 1 bytes. The 5000 ms timeout
        ' covers the whole message, and a cancelled read surfaces as an exception from Result.
        Dim buffer(1 << 20) As Byte, count = 0
        Using timeout As New CancellationTokenSource(5000)
            Do
                Dim result = _socket.ReceiveAsync(New ArraySegment(Of Byte)(buffer, count, buffer.Length - count), timeout.Token).Result
                count += result.Count
                If result.EndOfMessage Then Exit Do
            Loop
        End Using
        Dim message = JsonDocument.Parse(New ReadOnlyMemory(Of Byte)(buffer, 0, count)).RootElement
        If message.GetProperty("t").GetString() = "u" Then Page = message.GetProperty("p")
        Return message
    End Function

    Public Sub Send(message As Object)
        _socket.SendAsync(Encoding.UTF8.GetBytes(JsonSerializer.Serialize(message)), WebSocketMessageType.Text, True, CancellationToken.None).Wait()
    End Sub

    ''' <summary>Reads on to the next widget call, answers it and returns its function's name.</summary>
    Public Function NextCall(Optional answer As Object = Nothing) As String
        Do
            Dim message = Receive()
            If message.GetProperty("t").GetString() = "c" Then
                ' The reply carries the call's number back. An answer of Nothing is sent as JSON
                ' null, which Session.Value turns back into Nothing.
                Send(New With {.t = "r", .n = message.GetProperty("n").GetInt32(), .v = answer})
                Return message.GetProperty("f").GetString()
            End If
        Loop
    End Function

    ''' <summary>The next count calls, past the fallback's pings.</summary>
    Public Function Calls(count As Integer) As String()
        ' The endless range is read lazily: each element answers the next call, pings are dropped,
        ' and Take stops after count calls. For example, six calls with one ping among them read
        ' seven.
        Return Enumerable.Range(0, Integer.MaxValue).Select(Function(i) NextCall()).Where(Function(f) f <> "getApiVersion").Take(count).ToArray()
    End Function

    Public Shared Function Controls(parent As JsonElement) As IEnumerable(Of JsonElement)
        Return {parent}.Concat(parent.GetProperty("c").EnumerateArray().SelectMany(AddressOf Controls))
    End Function

    Public Function Find(name As String) As JsonElement
        Return Controls(Page).Single(Function(c) c.GetProperty("n").GetString() = name)
    End Function

    Public Function Overlays() As JsonElement()
        ' Only direct children of panPicRoom count. A program class derived from Widget reports
        ' its nearest stub class's kind, "widget".
        Return Find("panPicRoom").GetProperty("c").EnumerateArray().Where(Function(c) c.GetProperty("k").GetString() = "widget").ToArray()
    End Function

    Public Sub Click(name As String)
        ' An event without "y" is raised as Click, while Fire adds "y" so that Widget.Fire raises
        ' WidgetEvent instead.
        Send(New With {.t = "e", .i = Find(name).GetProperty("i").GetInt32()})
    End Sub

    Public Sub Fire(widget As JsonElement, type As String)
        Send(New With {.t = "e", .i = widget.GetProperty("i").GetInt32(), .y = type})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _socket.Dispose()
    End Sub
End Class
