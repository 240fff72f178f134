''' <summary>
''' A stand-in for the generator's update site, for tests and manual runs only. It serves the files
''' of a folder over HTTP on 127.0.0.1, by the path of the request, also when the request is sent
''' to it as a proxy (an absolute URL in the request line), so the generator reaches it with
''' http_proxy=http://127.0.0.1:PORT. Usage: mono UpdateSite.exe PORT FOLDER (PORT 0 takes a free
''' port); its first output line tells its address, then one line for each request.
''' </summary>
Module Program

    Sub Main(args As String())
        Dim folder As String = Path.GetFullPath(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Update site stand-in: http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port & " serves " & folder)
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), folder)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Answers one request, origin-form ("GET /rmxg.txt HTTP/1.1") or absolute-form ("GET
    ''' http://host/rmxg.txt HTTP/1.1"), with 200 and the file of that path in the folder, or 404.
    ''' The connection is closed after the answer; Mono reads that from Proxy-Connection when the
    ''' request went through a proxy.
    ''' </summary>
    Private Sub Serve(stream As NetworkStream, folder As String)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim requestLine As String = reader.ReadLine()
        Do While reader.ReadLine() <> ""
        Loop
        Dim target As New Uri(New Uri("http://localhost/"), requestLine.Split(" "c)(1))
        Dim file As String = Path.Combine(folder, Uri.UnescapeDataString(target.AbsolutePath).TrimStart("/"c))
        Dim found As Boolean = IO.File.Exists(file)
        Dim body As Byte() = If(found, IO.File.ReadAllBytes(file), Encoding.ASCII.GetBytes("Not found"))
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & If(found, "200 OK", "404 Not Found") & vbCrLf &
                                                     "Content-Type: text/plain" & vbCrLf &
                                                     "Content-Length: " & body.Length & vbCrLf &
                                                     "Connection: close" & vbCrLf & "Proxy-Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
        Console.WriteLine(requestLine & " -> " & If(found, "200", "404"))
    End Sub

End Module
