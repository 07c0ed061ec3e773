Module modClientSocket
    ''' <summary>
    ''' When set, clsClientSocket.ReceiveMessage shows read errors in a box.
    ''' </summary>
    Public boolReportClientError As Boolean = False
    Private clientSocket As New clsClientSocket

    ''' <summary>
    ''' Connects the module's socket to server:port and, once connected, sends one message under
    ''' header. Returns the text of clsClientSocket.connectToServer ("" when all went well).
    ''' </summary>
    Public Function connectToServer(ByVal server As String, ByVal port As Integer, ByVal message As String, ByVal header As String, ByVal boolVerbose As Boolean) As String
        clientSocket.initializeMessagequeue()
        Dim strResult As String = clientSocket.connectToServer(server, port, "", boolVerbose)
        If clientSocket.getConnectedState() Then clientSocket.SendMessage(header, message, boolVerbose)
        Return strResult
    End Function

    Public Sub disConnectFromServer()
        clientSocket.disConnectFromServer()
    End Sub
End Module
