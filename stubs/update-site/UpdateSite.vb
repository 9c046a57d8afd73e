' Stand-in for the program's download site (http://downloads.example), which can't be had here.
' A small HTTP server on 127.0.0.1 only: a GET, also in the form a proxy receives
' ("GET http://downloads.example/uneml.latest HTTP/1.1"), is answered with the file named by the
' last segment of the request path, read from FOLDER, or with 404 when that file is absent.
' Start: dotnet update-site.dll FOLDER PORT; it runs until it is stopped. The program reaches it
' through http_proxy=http://127.0.0.1:PORT.
Module UpdateSite
    Sub Main(args As String())
        Dim folder As String = args(0)
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(1)))
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & args(1))
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Try
                    Dim reader As New StreamReader(stream)
                    Dim request() As String = If(reader.ReadLine(), "").Split(" "c)
                    Do While Not String.IsNullOrEmpty(reader.ReadLine())
                    Loop
                    Dim body As Byte() = Nothing
                    If request.Length >= 2 AndAlso request(0) = "GET" Then
                        Dim target As String = request(1).Split("?"c)(0)
                        Dim fileName As String = Path.Combine(folder, target.Substring(target.LastIndexOf("/"c) + 1))
                        If File.Exists(fileName) Then body = File.ReadAllBytes(fileName)
                    End If
                    Dim status As String = If(body Is Nothing, "404 Not Found", "200 OK")
                    body = If(body, Text.Encoding.ASCII.GetBytes(status))
                    stream.Write(Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf &
                        "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf))
                    stream.Write(body)
                Catch ex As IOException
                    Console.Error.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub
End Module
