Imports System.Net
Imports System.Net.Sockets

Public Class clsClientSocket

    ' ===== Declare class level variables
    Private client As TcpClient
    Private data As Byte()
    ''' <summary>
    ''' Set on connect and on each good read. Cleared on a failed or zero-byte read, on a lost
    ''' connection and on disconnect. SendMessage and ReceiveMessage do nothing while it is False.
    ''' </summary>
    Private boolConnected As Boolean = False
    Private packetnumber As Integer = 0
    Private strDataReceived As String
    Private decoder As System.Text.Decoder
    Private msgQueue As Queue
    ''' <summary>
    ''' Lock object for strDataReceived.
    ''' </summary>
    Private dataReceivedLock As Object = New Object()
    Public boolVTSocket As Boolean = False             ' This is set so the code knows where errors are coming from

    Public Function getConnectedState() As Boolean
        If client Is Nothing Then
            Return False
        End If
        getConnectedState = client.Connected
    End Function

    Public Function socketConnected() As Boolean

        ' This function returns false if disconnected and true if connected.
        ' Here are different ways to determine the status of the connection.
        ' The logic here all came from the boolConnected flag, Client.Connected flag, and the discussion below.

        If client Is Nothing Then Return False
        If Not client.Connected Then Return False

        ' There is a socket property, client.client.connected, which is supposed to be used to determine
        ' if the client is connected.  BUT there is another issue which is discussed below. :
        ' client.client.connected does test for the network stream being connected, however there are two pieces to the puzzle.
        ' Both your application and the other end of the connection have corresponding sockets for all the actions. So if the
        ' other end of my application were to use a Socket object instead and close it, there is actually nothing to say my
        ' connection has to remain open. It is conceivable that the data received at their end would still reach them and
        ' they could even send back a reply. And even though I received the data, if I tried to send a reply to a closed socket,
        ' I should get an exception in the right circumstance.

        ' The only way to be 100% sure is to include in the data I send some recognizable signature that indicates a legitimate
        ' client. If my app works anything like this sample, I would send a handshake string immediately to the server on a
        ' successful connection and then if, during the course of communication subsequently, I get a connection closed exception
        ' or any other exception that seems to indicate unexpected closure of connection, only then can I be sure that things are
        ' not as they are supposed to be. But the disadvantages of using this approach:

        ' First, indication of connection loss will not be immediate. The SendTimeout/ReceiveTimeout will require some useful values.

        ' The most relevant value is SendBufferSize/ReceiveBufferSize . If one end is closed, the connection is broken,
        ' but if you can send some data, 100% reliable detection of closure doesn't happen until the buffer size is reached.
        ' Given a sufficient period of time if the client is silent and they just try and see if they can send, they will
        ' realise this because the TcpClient.Connected property becomes false. The only way to check for this is to make
        ' sure that you have data outbound to that client and that they haven't sent any messages to *TO* you in the
        ' timeout period indicated by TcpClient.ReceiveTimeout.

        ' I would create a timer function which will run and check the connections of clients by verifying the value of the
        ' TcpClient.Connected property and if this publicly accessible property returns false, you would log the client
        ' out as being disconnected.
        '
        ' NOTE THAT IT CONTINUES TO STATE TcpClient.Connected property, not the Socket.Connected property.

        ' Given the above suggestions, I will follow these suggestions and use the code presented below to check the status of the socket in my code.

        ' First, we know if client is nothing or client.connected is false, just return false.
        ' Next, if boolConnected (which is the replacement for checkConnectedOLD) is false, meaning we last detected a bad communication,
        ' we can just pass back the value of boolConnected of False with the assumption that the last attempted read/write
        ' with the server found a problem with the connection.

        ' Otherwise, verify is a client.Client.Poll says there is some sort of error with the socket, and return a false if it finds
        ' an error.  Poll returns true for error, connection close, or data.  It will return false only if there is no error.

        If Not boolConnected Then Return boolConnected

        ' The timeout is 100 microseconds. A readable socket with nothing available means the peer
        ' closed the connection; readable with data waiting is still live.
        If client.Client.Poll(100, SelectMode.SelectRead) Then
            If client.Available = 0 Then
                Return False
            Else
                Return True
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' RemoteEndPoint gives "address:port", not just the address. The client must exist, or this
    ''' throws.
    ''' </summary>
    Public Function remoteIP() As String
        ' Returns the remote IP address that we established on the connection attempt.
        If client.Client.RemoteEndPoint IsNot Nothing Then Return client.Client.RemoteEndPoint.ToString
        Return ""
    End Function

    ''' <summary>
    ''' Pulls the first complete frame out of the buffer, or returns "" if there is none. Text
    ''' before the messageStart marker is dropped along with the frame. For example, with messageStart
    ''' &amp; "ab" &amp; messageEnd &amp; "cd": start 1, end 4, result "ab", and "cd" stays buffered.
    ''' </summary>
    Private Function completeMessage() As String

        Dim intLen As Integer
        Dim intStartPos As Integer
        Dim intEndPos As Integer
        Dim strMessage As String = ""

        ' The buffer is shared with the read callback, so the search and the trim must run under
        ' the same lock.
        SyncLock dataReceivedLock

            If strDataReceived IsNot Nothing Then
                intLen = Len(strDataReceived)
                If intLen > 0 Then
                    intStartPos = InStr(strDataReceived, messageStart)
                    intEndPos = InStr(intStartPos + 1, strDataReceived, messageEnd)
                    ' InStr is 1-based and gives 0 when the marker is absent.
                    If intStartPos > 0 And intEndPos > intStartPos Then    '  A complete message was received
                        strMessage = Mid(strDataReceived, intStartPos + 1, intEndPos - intStartPos - 1)
                        If intEndPos = intLen Then
                            strDataReceived = ""
                        Else
                            Try
                                strDataReceived = Right(strDataReceived, intLen - intEndPos)
                            Catch ex As Exception
                                strDataReceived = ""
                            End Try
                        End If
                    End If
                End If
            End If

        End SyncLock

        Return strMessage

    End Function

    Public Function getLocalIPAddress() As String

        'Returns the current IP address

        Dim strHostname As String
        Dim strTemp As String
        Dim intElement As Integer

        ' This code gets the local machine's IP Address.

        strHostname = Dns.GetHostName()
        intElement = 0

TestNextAddress:

        ' An empty address list throws at index 0; nothing in this function catches it.
        strTemp = Dns.GetHostEntry(strHostname).AddressList(intElement).ToString

        If InStr(strTemp, ".") > 0 Then
            Dim strSplitArray() As String = Split(strTemp, ".")

            If IsArray(strSplitArray) Then
                ' Added 8-22-2012 to test if IP is valid IP4V address
                Dim i As Integer
                For i = LBound(strSplitArray) To UBound(strSplitArray)
                    If i = 0 Then
                        If IsNumeric(strSplitArray(i)) Then
                            If CInt(strSplitArray(i)) <= 0 Or CInt(strSplitArray(i)) > 255 Then Exit For
                        Else
                            Exit For
                        End If
                    Else    ' Test the remainder
                        If IsNumeric(strSplitArray(i)) Then
                            If CInt(strSplitArray(i)) < 0 Or CInt(strSplitArray(i)) > 255 Then Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next i

                ' The For counter reaches 4 only if all four parts passed and there were no more
                ' than four; an Exit For leaves it lower, and a fifth part pushes it past 4.
                If i = 4 Then Return strTemp

            End If
        End If

        If intElement < UBound(Dns.GetHostEntry(strHostname).AddressList) Then
            intElement = intElement + 1
            GoTo TestNextAddress
        End If

        Return ""

    End Function

    ' ======================  Messaging Functions  ===========================================

    Public Function checkConnectedOLD() As Boolean
        ' This is depreciated.  Calls should use the new routine socketConnected.
        checkConnectedOLD = boolConnected
    End Function

    Public Sub SendMessage(ByVal strHeader As String, ByVal strMessage As String, Optional boolVerbose As Boolean = True)

        ' Purpose: to send a message to the connected client.

        Dim cleartext As String
        Dim messageToSend() As Byte
        Dim stream As NetworkStream

        ' ===== If already know we've lost connection, just exit and let the user catch the error.
        If Not boolConnected Then Exit Sub        ' if not connected to network, do not send messages.

        ' ===== Better error trapping.  A client can disconnect and boolConnected will not have been reset yet.
        If Not client.Connected Then
            boolConnected = False
            Exit Sub
        End If

        ' Numbering starts at 1. It also advances when the write later fails and is never reset by
        ' connectToServer, so it keeps counting across reconnects.
        packetnumber = packetnumber + 1

        ' ===== Start bundle together the message to send
        cleartext = _
            messageStart & strHeader & messageDelimiter & _
            CStr(packetnumber) & messageDelimiter & _
            strMessage & messageDelimiter & messageEnd

        Try

            SyncLock client.GetStream()
                stream = client.GetStream()
            End SyncLock


            messageToSend = System.Text.Encoding.UTF8.GetBytes(cleartext)

            ' Write timeout is in milliseconds. A failed write does not clear boolConnected; it
            ' only shows a box when boolVerbose is set.
            stream.WriteTimeout = 100
            stream.Write(messageToSend, 0, messageToSend.Length)
            stream.Flush()
        Catch ex As Exception
            If boolVerbose = True Then
                MsgBox("Error sending message;  The error message is: " & ex.Message.ToString())
            End If
        End Try
    End Sub

    ' ===== Start subroutine ConnectToServer
    Public Function connectToServer(ByVal strIPAddress As String, ByVal portNumber As Integer, Optional ByVal strLoginString As String = "", Optional ByVal boolVerbose As Boolean = True) As String

        ' Purpose:  to connect to the currently selected server.
        Try
            If client IsNot Nothing Then
                Try
                    client.Close()
                    client = Nothing
                Catch exp As Exception
                End Try
            End If
            client = New TcpClient()
            client.Connect(strIPAddress, portNumber)
            client.ReceiveBufferSize = 32768
            client.SendBufferSize = 32768
            boolConnected = True

            ' VB array bounds are inclusive, so this allocates ReceiveBufferSize + 1 bytes
            ' (32769). Reads ask for only ReceiveBufferSize.
            data = New Byte(client.ReceiveBufferSize) {}
            decoder = System.Text.Encoding.UTF8.GetDecoder()

            ' SendMessage exits while boolConnected is False, so the flag must be set before the
            ' login is sent.
            If strLoginString <> "" Then SendMessage("login", strLoginString)
            ' The callback runs on a thread-pool thread, not the UI thread.
            client.GetStream().BeginRead(data, 0, client.ReceiveBufferSize, AddressOf ReceiveMessage, Nothing)
            connectToServer = ""
        Catch ex As Exception
            If boolVerbose = True Then
                connectToServer = "Connection error.  This occurs if you are behind a firewall, or the server is not currently allowing anyone to connect." _
                                & vbNewLine & "The detailed error message is: " & ex.Message.ToString()
                Exit Function
            End If
            ' With boolVerbose off, a failure returns "" just like success; use getConnectedState
            ' to tell them apart.
            connectToServer = ""
        End Try
    End Function
    ' ===== End subroutine ConnectToServer

    ' ===== Start subroutine disconnectFromServer
    Public Sub disConnectFromServer()

        ' Purpose: to disconnect from the current server
        '

        If client Is Nothing Then Exit Sub

        Try
            If client.Connected Then client.GetStream().Close()
            client.Close()
        Catch ex As Exception
            MsgBox("Error disconnecting from server.  The error message is: " & ex.Message)
        End Try

        ' Cleared even when the socket was already down, so a pending ReceiveMessage callback
        ' stops at its first check.
        boolConnected = False
    End Sub
    ' ===== End subroutine disconnectFromServer


    ' ===== Start function ReceiveMessage
    Private Sub ReceiveMessage(ByVal ar As IAsyncResult)
        '
        ' Purpose: to receive a message from the server and put it into our messaging queue,
        '          for processing by the main application routine.
        '

        ' ===== If already know we've lost connection, just exit and let the user catch the error.
        If Not boolConnected Then Exit Sub        ' if not connected to network, do not try and read messages from it.
        If Not client.Connected Then
            boolConnected = False
            Exit Sub
        End If

        ' ===== Do not try to read something if no stream available
        If Not client.GetStream().CanRead Then Exit Sub

        Dim numberOfBytesRead As Integer
        Dim receivedstring As String

        Try
            ' Each BeginRead must be matched by exactly one EndRead on the same stream. A
            ' zero-byte result means the peer closed gracefully.
            numberOfBytesRead = client.GetStream().EndRead(ar)
            If numberOfBytesRead < 1 Then
                boolConnected = False
                Exit Sub
            End If

            ' The decoder keeps the bytes of a character that the read cut in two for the next read.
            Dim chars(System.Text.Encoding.UTF8.GetMaxCharCount(numberOfBytesRead)) As Char
            receivedstring = New String(chars, 0, decoder.GetChars(data, 0, numberOfBytesRead, chars, 0))

            ' A successful read marks the link alive again, even after an earlier send found it
            ' down.
            boolConnected = True

            ' ==== Adds to the recieved data.  Each time we get more data we append those strings.
            SyncLock dataReceivedLock
                strDataReceived = strDataReceived & receivedstring
            End SyncLock

            ' ==== Queue up to receive more data after we add what we have already received to the data received string.
            client.GetStream().BeginRead(data, 0, client.ReceiveBufferSize, AddressOf ReceiveMessage, Nothing)
        Catch ex As Exception
            ' boolVTSocket suppresses this box so errors from this socket are not reported here.
            If boolReportClientError And Not boolVTSocket Then
                MsgBox("Error reading data from server.  You will have to logout and login again; the error message is: " & ex.Message)
            End If
            boolConnected = False
            Exit Sub
        End Try

        Dim strMessage As String

        ' ==== Creates a message when a complete message is received. So we could process two or
        '      three or four (depending on how fast the server is sending data) messages before we finally get them all.
Loop1:
        ' One read can carry several frames, so drain them all. A partial frame stays in
        ' strDataReceived until later reads complete it.
        strMessage = completeMessage()
        If strMessage = "" Then Exit Sub
        ' msgQueue is Nothing until initializeMessagequeue runs, so that must be called before
        ' connectToServer or this throws on the callback thread.
        msgQueue.Enqueue(strMessage)
        GoTo Loop1

    End Sub
    ' ===== End subroutine ReceiveMessage

    ' ===== Start subroutine initializeMessageQueue
    Public Sub initializeMessagequeue()

        ' Purpose: to initialize the variable msgQueue, used to hold incoming data.
        '
        msgQueue = Queue.Synchronized(New Queue())

    End Sub
    ' ===== End subroutine initializeMessageQueue

    Public Function msgCount() As Integer

        ' Purpose: to return how many messages are in the message queue.
        '
        If msgQueue Is Nothing Then
            msgCount = 0
        Else
            msgCount = msgQueue.Count
        End If

    End Function

    ''' <summary>
    ''' Dequeue throws on an empty queue; check msgCount first.
    ''' </summary>
    Public Function getMessage() As String

        ' Purpose: to return the top message from msgQueue in a FIFO basis.
        '
        getMessage = msgQueue.Dequeue()

    End Function
    ' ===== End function getMessage

    Public Function getLastMessage() As String

        ' Purpose: to return the last message from msgQueue.
        '
        Dim i As Integer = msgQueue.Count
        ' All earlier queued messages are discarded; only the newest is returned.
        If i = 0 Then Return ""
        getLastMessage = ""
        Do While msgQueue.Count > 0
            ' Get rid of all messages in the queue and return the last message in the queue
            getLastMessage = msgQueue.Dequeue()
        Loop

    End Function

End Class
