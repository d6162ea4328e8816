Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks

''' <summary>
''' Answers one HTTP request on 127.0.0.1 with a fixed status and body, and keeps what it received.
''' </summary>
Friend NotInheritable Class LocalListener
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _served As Task
    Public ReadOnly Url As String
    Public Method, RawUrl, Body As String

    Public Sub New(status As Integer, reply As String)
        ' Binding port 0 lets the system choose a free port; the probe is stopped only to free
        ' that port for HttpListener.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' HttpListener prefixes must end with a slash.
        _listener.Prefixes.Add(Url & "/")
        _listener.Start()
        ' Serve runs on a pool thread, so the constructor returns while GetContext waits for the
        ' request.
        _served = Task.Run(Sub() Serve(status, reply))
    End Sub

    Private Sub Serve(status As Integer, reply As String)
        ' Only one request is taken; a second one gets no reply from this class.
        Dim context As HttpListenerContext = _listener.GetContext()
        Method = context.Request.HttpMethod
        RawUrl = context.Request.RawUrl
        Using reader As New StreamReader(context.Request.InputStream, Text.Encoding.UTF8)
            Body = reader.ReadToEnd()
        End Using
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(reply)
        context.Response.StatusCode = status
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    ''' <summary>Waits until the request has been answered.</summary>
    Public Sub WaitServed()
        ' Fails the test if Serve has not finished within five seconds.
        Assert.True(_served.Wait(5000), "no request reached the listener")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the listener also ends a GetContext that is still waiting.
        _listener.Close()
    End Sub
End Class
