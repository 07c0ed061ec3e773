' Stand-in for the GARRERIA portal's web servers (www.portal-one.example, www.portal-two.example)
' and for the services that tell a caller its own address (checkip.dyndns.org, icanhazip.com).
' It is an HTTP proxy on 127.0.0.1: the program reaches it as its system proxy (http_proxy), so each
' request names the full address. Files are served from the folder of the host under the folder
' given, names matched with case aside as the portal's server does; what is absent gets 404.
' Usage: Portal.exe port folder
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Portal
    Private root As String

    Sub Main(ByVal args() As String)
        root = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Portal stand-in: proxy on 127.0.0.1:" & args(0) & ", serving " & root)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim address As New Uri(reader.ReadLine().Split(" "c)(1))
                Do While reader.ReadLine() <> ""
                Loop
                Dim body() As Byte = answer(address, CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString)
                Dim status As String = If(body Is Nothing, "404 Not Found", "200 OK")
                If body Is Nothing Then body = Encoding.ASCII.GetBytes(status)
                Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
                Console.WriteLine(status & "  " & address.ToString)
            End Using
        Catch ex As Exception
            Console.WriteLine("Request failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The body for address, or Nothing when the portal has no such file.
    ''' </summary>
    Private Function answer(ByVal address As Uri, ByVal callerIP As String) As Byte()
        Select Case address.Host.ToLower
            Case "checkip.dyndns.org"
                Return Encoding.ASCII.GetBytes("<html><head><title>Current IP Check</title></head><body>Current IP Address: " & callerIP & "</body></html>")
            Case "icanhazip.com"
                Return Encoding.ASCII.GetBytes(callerIP & vbLf)
        End Select

        Dim found As String = Path.Combine(root, address.Host.ToLower)
        For Each part As String In Uri.UnescapeDataString(address.AbsolutePath).Split("/"c).Where(Function(p) p <> "")
            If Not Directory.Exists(found) Then Return Nothing
            found = Directory.GetFileSystemEntries(found).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Return Nothing
        Next
        If Directory.Exists(found) Then found = Path.Combine(found, "index.htm")
        If Not File.Exists(found) Then Return Nothing
        Return File.ReadAllBytes(found)
    End Function
End Module
