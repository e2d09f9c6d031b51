' Stand-in for the novel site that the program reads (www.biquge.com), which can't be reached here.
' A small HTTP server on this machine (127.0.0.1): it serves FOLDER's files by the request's path,
' whatever host the request names, so it also answers when it is used as the HTTP proxy
' (http_proxy=http://127.0.0.1:PORT). A directory gives its index.html.
' Usage: mono site.exe PORT FOLDER
Public Module Site
    Public Sub Main(args As String())
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(args(0)))
        server.Start()
        Do
            Dim client = server.AcceptTcpClient()
            ' One thread a connection, so a client that never sends its request holds up no other.
            Dim answer As New Threading.Thread(Sub() Serve(client, args(1))) With {.IsBackground = True}
            answer.Start()
        Loop
    End Sub

    Private Sub Serve(client As Net.Sockets.TcpClient, folder As String)
        Using stream = client.GetStream()
            Try
                Dim reader As New IO.StreamReader(stream, Text.Encoding.ASCII)
                ' The request line names the path, or the whole address when it comes as a proxy.
                Dim target = reader.ReadLine().Split(" "c)(1)
                Do Until reader.ReadLine() = ""
                Loop
                Dim path = IO.Path.Combine(folder, Uri.UnescapeDataString(New Uri(New Uri("http://site/"), target).AbsolutePath).TrimStart("/"c))
                If IO.Directory.Exists(path) Then path = IO.Path.Combine(path, "index.html")
                Dim found = IO.File.Exists(path)
                Dim body = If(found, IO.File.ReadAllBytes(path), New Byte() {})
                Dim head = Text.Encoding.ASCII.GetBytes(If(found, "HTTP/1.0 200 OK", "HTTP/1.0 404 Not Found") & vbCrLf &
                    "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            Catch ex As Exception
                ' A client that left early doesn't stop the server.
            End Try
        End Using
        client.Close()
    End Sub
End Module
