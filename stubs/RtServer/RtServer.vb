' Stand-in for the GARRERIA RT server: listens on port 23566 and prints the header, packet number
' and text of each frame (Chr(29) header Chr(28) number Chr(28) text Chr(28) Chr(30)) that a client
' sends.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module RtServer
    Sub Main()
        Dim listener As New TcpListener(IPAddress.Loopback, 23566)
        listener.Start()
        Console.WriteLine("RT server stand-in: listening on 127.0.0.1:23566")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() readFrames(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub readFrames(ByVal client As TcpClient)
        Dim buffer(4095) As Byte
        Dim received As String = ""
        Dim n, frameStart, frameEnd As Integer
        Using client
            Do
                n = client.GetStream().Read(buffer, 0, buffer.Length)
                If n = 0 Then Exit Do
                received = received & Encoding.UTF8.GetString(buffer, 0, n)
                Do
                    frameStart = received.IndexOf(Chr(29))
                    If frameStart < 0 Then Exit Do
                    frameEnd = received.IndexOf(Chr(30), frameStart)
                    If frameEnd < 0 Then Exit Do
                    Dim fields() As String = received.Substring(frameStart + 1, frameEnd - frameStart - 1).Split(Chr(28))
                    If fields.Length >= 3 Then
                        Console.WriteLine("header=" & fields(0) & " packet=" & fields(1) & " text=" & String.Join("|", fields, 2, fields.Length - 3))
                    End If
                    received = received.Substring(frameEnd + 1)
                Loop
            Loop
        End Using
        Console.WriteLine("connection closed")
    End Sub
End Module
