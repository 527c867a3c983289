' Stand-in for the program's update host (http://updates.example/aifp/), for tries and tests here.
' A plain HTTP server on 127.0.0.1 only: it answers GET by the request's path (also when asked
' as a proxy, "GET http://updates.example/aifp/x HTTP/1.1") with the file of that path under a
' root folder, or 404. Point the program at it with http_proxy=http://127.0.0.1:<port>.
'   mono UpdateServer.exe <port> <root folder> [seconds to run, default 600]
' Root folders here: same/ (answers version 1.6.00: nothing offered) and newer/ (1.7.00 and its
' archive: offered and downloaded).
Public Module UpdateServer
    ''' <summary>Requests answered so far (read by tests waiting for the program's request).</summary>
    Public nServed As Integer

    Public Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: UpdateServer.exe <port> <root folder> [seconds]")
            Return 2
        End If
        Dim nSeconds As Integer = 600
        If args.Length > 2 Then nSeconds = CInt(args(2))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("UpdateServer: 127.0.0.1:" & args(0) & " serving " & Path.GetFullPath(args(1)) & " for " & nSeconds & " s")
        Serve(listener, args(1), nSeconds)
        Return 0
    End Function

    ''' <summary>Answers requests on a started listener until the time is up, then stops it.</summary>
    Public Sub Serve(ByVal listener As TcpListener, ByVal sRoot As String, ByVal nSeconds As Integer)
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(nSeconds)
        Try
            While DateTime.Now < dtEnd
                If listener.Pending() Then
                    Using client As TcpClient = listener.AcceptTcpClient()
                        Answer(client, sRoot)
                    End Using
                Else
                    Thread.Sleep(20)
                End If
            End While
        Finally
            listener.Stop()
        End Try
    End Sub

    Private Sub Answer(ByVal client As TcpClient, ByVal sRoot As String)
        client.ReceiveTimeout = 5000
        Dim ns As NetworkStream = client.GetStream()
        Dim reader As New StreamReader(ns, Encoding.ASCII)
        Dim sRequest As String = reader.ReadLine()
        Dim sLine As String = sRequest
        While sLine IsNot Nothing AndAlso sLine <> ""
            sLine = reader.ReadLine()
        End While
        If sRequest Is Nothing Then Exit Sub

        Dim aParts() As String = sRequest.Split(" "c)
        Dim sPath As String = If(aParts.Length > 1, aParts(1), "/")
        If sPath.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then sPath = New Uri(sPath).AbsolutePath
        sPath = Uri.UnescapeDataString(sPath)
        Dim sFile As String = Path.Combine(Path.GetFullPath(sRoot), sPath.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
        Dim bOk As Boolean = aParts(0) = "GET" AndAlso Not sPath.Contains("..") AndAlso File.Exists(sFile)
        Dim body() As Byte = If(bOk, File.ReadAllBytes(sFile), Encoding.ASCII.GetBytes("Not found"))
        Dim head() As Byte = Encoding.ASCII.GetBytes(If(bOk, "HTTP/1.0 200 OK", "HTTP/1.0 404 Not Found") & vbCrLf & _
            "Content-Type: application/octet-stream" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & _
            "Connection: close" & vbCrLf & vbCrLf)
        ns.Write(head, 0, head.Length)
        ns.Write(body, 0, body.Length)
        ns.Flush()
        Interlocked.Increment(nServed)
        Console.WriteLine(sRequest & " -> " & If(bOk, "200", "404"))
    End Sub

End Module
