Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports IxveVik

''' <summary>
''' The rules that the jobs rest on: the configuration lines, the student code's refusals and the
''' framing of the messages to and from a server.
''' </summary>
<Collection("program")>
Public Class RuleTests

    ''' <summary>
    ''' The expected results show grabIniElement keeping the text after the first "=" only, with the
    ''' outer spaces and the trailing carriage return removed, so "description= a=b " gives "a=b".
    ''' </summary>
    <Fact>
    Public Sub ConfigurationLinesAreFoundByKeyAndText()
        Assert.Equal("mathpractice.htm", modGARRERIAFileNames.grabIniElement("url=mathpractice.htm" & vbCr))
        Assert.Equal("a=b", modGARRERIAFileNames.grabIniElement("description= a=b "))

        ' The main form is started before iniFile is read, so the lookups below run against the
        ' list as that start leaves it.
        Ui.MainWindow()
        Dim ini As clsGARRERIAHashList = modGARRERIAFileNames.iniFile
        ' By these results, the application name, the line and the element are matched without
        ' regard to case, and a line whose value differs from the one asked for gives an empty
        ' string.
        Assert.Equal("student", modGARRERIAFileNames.searchIniItem("Math Practice", "STUDENT", "Type", ini, False))
        Assert.Equal("", modGARRERIAFileNames.searchIniItem("Math Practice", "moderator", "type", ini, False))
        ' A line that exists but holds no element of the name asked for also gives an empty
        ' string.
        Assert.Equal("", modGARRERIAFileNames.searchIniItem("Math Practice", "student", "description", ini, False))
        Assert.Equal("mathpractice.htm", modGARRERIAFileNames.searchIniItem("Math Practice", "url", "url", ini, False))
        Assert.Equal("Number drills for the classroom.", modGARRERIAFileNames.searchIniItem("Math Practice", "description", "description", ini, False))
        ' With the last argument True, the description's further lines are joined to the first
        ' with Environment.NewLine; with False only the first line comes back.
        Assert.Equal("Number drills for the classroom." & Environment.NewLine & "Each drill is timed, and the results stay on this computer.",
                     modGARRERIAFileNames.searchIniItem("Math Practice", "description", "description", ini, True))
        Assert.Equal("yes", modGARRERIAFileNames.searchIniItem("Exam Preparation", "authcode", "authcode", ini, False))
        ' An application without an authcode line answers with an empty string, as an unknown
        ' application does below.
        Assert.Equal("", modGARRERIAFileNames.searchIniItem("Word Quiz", "authcode", "authcode", ini, False))
        Assert.Equal("", modGARRERIAFileNames.searchIniItem("No Such Application", "student", "type", ini, False))
    End Sub

    ''' <summary>
    ''' Each refusal is checked only by its opening words: "abcdef" has 6 characters, one below the
    ''' minimum the first message names.
    ''' </summary>
    <Fact>
    Public Sub WrongStudentCodesAreRefusedWithTheirFault()
        Assert.StartsWith("Invalid code; the code must have at least 7 characters", garreriaCommon.checkAuthenticationCode("abcdef"))
        Assert.StartsWith("Invalid code.  Please contact GARRERIA", garreriaCommon.checkAuthenticationCode("abccdefg"))
        Assert.StartsWith("You have entered an invalid code; note that the code is case sensitive", garreriaCommon.checkAuthenticationCode("ab!#$%cd"))
        ' The program's own code of an old year, long expired.
        Assert.StartsWith("The code has expired.", garreriaCommon.checkAuthenticationCode(garreriaCommon.generateCode(9)))
    End Sub

    <Fact>
    Public Sub TheClientSocketFramesWhatItSendsAndSplitsWhatItReceives()
        ' Port 0 lets the system choose a free port, which is then read back from LocalEndpoint
        ' for the connect.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim socket As New clsClientSocket
        socket.initializeMessagequeue()
        ' An empty string from connectToServer means the connection was made.
        Assert.Equal("", socket.connectToServer("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port))
        Using peer As TcpClient = listener.AcceptTcpClient()
            Dim stream As NetworkStream = peer.GetStream()
            socket.SendMessage("sm_test", "hello")
            Dim buffer(255) As Byte
            ' One Read of up to 256 bytes is expected to take in the whole of the short frame.
            Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
            ' A sent frame opens with Chr(29) and closes with Chr(30); the name, "1" and the text
            ' are each followed by Chr(28).
            Assert.Equal(Chr(29) & "sm_test" & Chr(28) & "1" & Chr(28) & "hello" & Chr(28) & Chr(30), Encoding.UTF8.GetString(buffer, 0, n))

            ' Two frames and the start of a third in one read; the third completes later.
            Dim reply() As Byte = Encoding.UTF8.GetBytes(Chr(29) & "one" & Chr(30) & Chr(29) & "two" & Chr(30) & Chr(29) & "thr")
            stream.Write(reply, 0, reply.Length)
            ' msgCount counts whole frames only; the unfinished "thr" stays held until its end
            ' marker arrives. WaitFor polls because the frames come in on the socket's own time.
            Assert.True(StandIns.WaitFor(Function() socket.msgCount() = 2))
            Assert.Equal("one", socket.getMessage())
            Assert.Equal("two", socket.getMessage())
            reply = Encoding.UTF8.GetBytes("ee" & Chr(30))
            stream.Write(reply, 0, reply.Length)
            Assert.True(StandIns.WaitFor(Function() socket.msgCount() = 1))
            ' The held "thr" and the later "ee" are joined into one message once Chr(30) completes
            ' it.
            Assert.Equal("three", socket.getMessage())
        End Using
        socket.disConnectFromServer()
        listener.Stop()
    End Sub

    <Fact>
    Public Sub ConnectingWhereNoServerListensReportsTheError()
        ' FreePort hands back a port it has just released, so nothing listens there and the
        ' connect fails with a message starting "Connection error.".
        Assert.StartsWith("Connection error.", modClientSocket.connectToServer("127.0.0.1", StandIns.FreePort(), "hello", "sm_test", True))
        modClientSocket.disConnectFromServer()
    End Sub
End Class
