' Stand-in for the maker's update server, which cannot be had. It serves ProductVersions.xml to
' HTTP GET requests whose path ends in /products/ProductVersions.xml, on 127.0.0.1 at the given
' port, and answers 404 to anything else. zenleVik reaches it as its proxy (http_proxy), so the
' request line holds the full address.
'
' UpdateServer <port> [ProductVersions.xml]
Imports System.Net
Imports System.Net.Sockets

Module UpdateServer

    Sub Main(ByVal args() As String)
        Dim Port As Integer = CInt(args(0))
        Dim XmlFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppContext.BaseDirectory, "ProductVersions.xml"))
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("Serving " & XmlFile & " on 127.0.0.1:" & Port)
        While True
            Using Client As TcpClient = Listener.AcceptTcpClient(), Stream As NetworkStream = Client.GetStream()
                Dim Reader As New IO.StreamReader(Stream)
                Dim Request() As String = (Reader.ReadLine() & "").Split(" "c)
                ' The headers are read up to the blank line and not used.
                While Reader.ReadLine() <> ""
                End While
                Dim Found As Boolean = Request.Length > 1 AndAlso Request(0) = "GET" AndAlso Request(1).EndsWith("/products/ProductVersions.xml")
                Dim Body() As Byte = If(Found, IO.File.ReadAllBytes(XmlFile), Text.Encoding.ASCII.GetBytes("Not Found"))
                Dim Head() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & If(Found, "200 OK", "404 Not Found") & vbCrLf &
                                                                   "Content-Type: text/xml" & vbCrLf &
                                                                   "Content-Length: " & Body.Length & vbCrLf &
                                                                   "Connection: close" & vbCrLf & vbCrLf)
                Stream.Write(Head, 0, Head.Length)
                Stream.Write(Body, 0, Body.Length)
                Console.WriteLine(String.Join(" ", Request) & " -> " & If(Found, "200", "404"))
            End Using
        End While
    End Sub

End Module
