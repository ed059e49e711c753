' Stand-in for the board's servers (menu.2ch.net's board list, each board server's clock, and any
' page put under its root), which can't be reached from here. A small HTTP server on 127.0.0.1,
' reached as a proxy through the standard http_proxy setting, so the program's URLs stay as they are.
'   mono boardserver.exe PORT ROOT [HOST=SECONDS ...]
' GET http://HOST/PATH answers ROOT/HOST/PATH (a PATH ending in / means index.html), a host's root
' with an empty page when there is no file, else 404. Every answer's Date header is this machine's
' clock shifted by the seconds given for that host (a server behind or ahead of the PC).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Module BoardServer
    Private root As String
    Private ReadOnly shifts As New Dictionary(Of String, Integer)

    Sub Main(ByVal args As String())
        root = args(1)
        For Each shift In args.Skip(2)
            Dim parts = shift.Split("="c)
            shifts(parts(0)) = Integer.Parse(parts(1))
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(client))
        Loop
    End Sub

    Private Sub Answer(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
            Dim target As String = reader.ReadLine().Split(" "c)(1)
            Dim host As String = ""
            Dim line As String = reader.ReadLine()
            Do While Not String.IsNullOrEmpty(line)
                If line.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = line.Substring(5).Trim().Split(":"c)(0)
                line = reader.ReadLine()
            Loop
            Dim path As String = target
            If target.StartsWith("http://") Then
                Dim url As New Uri(target)
                host = url.Host
                path = url.AbsolutePath
            End If
            If path.EndsWith("/") Then path &= "index.html"
            Dim file As String = IO.Path.Combine(root, host, Uri.UnescapeDataString(path.TrimStart("/"c)))

            Dim status As String = "404 Not Found"
            Dim body() As Byte = {}
            If IO.File.Exists(file) Then
                status = "200 OK"
                body = IO.File.ReadAllBytes(file)
            ElseIf path = "/index.html" Then
                status = "200 OK"
            End If
            Dim shift As Integer = 0
            shifts.TryGetValue(host, shift)
            Dim head As String = "HTTP/1.1 " & status & vbCrLf &
                "Date: " & Date.UtcNow.AddSeconds(shift).ToString("r") & vbCrLf &
                "Content-Type: text/html" & vbCrLf &
                "Content-Length: " & body.Length & vbCrLf &
                "Connection: close" & vbCrLf & vbCrLf
            Dim headBytes() As Byte = Text.Encoding.ASCII.GetBytes(head)
            stream.Write(headBytes, 0, headBytes.Length)
            stream.Write(body, 0, body.Length)
        End Using
    End Sub
End Module
