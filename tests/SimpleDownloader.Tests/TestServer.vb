''' <summary>
''' Serves the test's own bytes on 127.0.0.1. Paths ending in .bin give Data, from the start of a
''' "bytes=N-" range when one is asked for; other paths give 404. A request for stall.bin without
''' a range sends a third of Data, then waits until the server is disposed. whole.bin ignores ranges;
''' chunked.bin is sent with no length.
''' </summary>
Friend Class TestServer
    Implements IDisposable

    Public ReadOnly Data As Byte() = Enumerable.Range(0, 300 * 1024).Select(Function(i) CByte(i Mod 251)).ToArray()
    Public ReadOnly Ranges As New List(Of String)
    Public ReadOnly Port As Integer
    Private ReadOnly listener As New HttpListener
    Private ReadOnly release As New ManualResetEvent(False)

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        listener.Start()
        Call New Thread(AddressOf Accept) With {.IsBackground = True}.Start()
    End Sub

    Public Function Url(name As String) As String
        Return "http://127.0.0.1:" & Port & "/" & name
    End Function

    Private Sub Accept()
        Try
            Do
                Dim context = listener.GetContext()
                Call New Thread(Sub() Serve(context)) With {.IsBackground = True}.Start()
            Loop
        Catch
        End Try
    End Sub

    Private Sub Serve(context As HttpListenerContext)
        Dim response = context.Response
        Try
            If Not context.Request.Url.AbsolutePath.EndsWith(".bin") Then
                response.StatusCode = 404
                Return
            End If
            Dim range = If(context.Request.Url.AbsolutePath = "/whole.bin", Nothing, context.Request.Headers("Range"))
            Dim start = 0
            If range IsNot Nothing Then
                SyncLock Ranges
                    Ranges.Add(range)
                End SyncLock
                start = CInt(range.Substring("bytes=".Length).TrimEnd("-"c))
                response.StatusCode = 206
            End If
            If context.Request.Url.AbsolutePath = "/chunked.bin" Then response.SendChunked = True Else response.ContentLength64 = Data.Length - start
            Dim first = Data.Length - start
            If range Is Nothing AndAlso context.Request.Url.AbsolutePath = "/stall.bin" Then first = Data.Length \ 3
            response.OutputStream.Write(Data, start, first)
            response.OutputStream.Flush()
            If start + first < Data.Length Then
                release.WaitOne(60000)
                response.OutputStream.Write(Data, start + first, Data.Length - start - first)
            End If
        Catch
        Finally
            Try
                response.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        release.Set()
        listener.Close()
    End Sub
End Class
