Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the stand-ins of stubs/ once for all tests: the portal (an HTTP proxy, made the system
''' proxy through http_proxy) and the RT server, whose output the tests read.
''' </summary>
Friend Module StandIns
    ''' <summary>
    ''' Resolved once, when the module is first used.
    ''' </summary>
    Public ReadOnly Stubs As String = findStubs()
    Public PortalPort As Integer
    ''' <summary>
    ''' Lines are appended from the processes' output events on other threads, so every append and
    ''' every Said takes a lock on the builder.
    ''' </summary>
    Public ReadOnly PortalOutput As New Text.StringBuilder
    Public ReadOnly RtOutput As New Text.StringBuilder
    ''' <summary>
    ''' Makes Start do its work once however many tests call it.
    ''' </summary>
    Private started As Boolean
    Private running() As Process = {}

    Private Function findStubs() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(folder, "stubs"))
            ' BaseDirectory ends in a separator; without TrimEnd, GetDirectoryName of "/a/b/"
            ' would give "/a/b" and the first step would not climb. If no folder up to the root
            ' holds "stubs", GetDirectoryName returns Nothing and Path.Combine throws.
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(folder, "stubs")
    End Function

    Public Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub Start()
        If started Then Return
        started = True
        PortalPort = FreePort()
        ' The portal is given its port and the quoted stubs path.
        Dim portal As Process = Launch("Portal", PortalPort & " """ & Stubs & """", PortalOutput)
        Dim rt As Process = Launch("RtServer", "", RtOutput)
        running = {portal, rt}
        ' Sets the system proxy for this process to the portal; no_proxy is removed so that no
        ' host bypasses it.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & PortalPort)
        Environment.SetEnvironmentVariable("no_proxy", Nothing)
        ' Both texts are searched for on each poll, since And does not short-circuit.
        WaitFor(Function() Said(PortalOutput, "proxy on") And Said(RtOutput, "listening"))
    End Sub

    Public Sub [Stop]()
        For Each p As Process In running
            p.Kill()
        Next
        StopClassroomApps()
    End Sub

    ''' <summary>
    ''' Ends the classroom-application stand-ins that the program started from its temp folder.
    ''' </summary>
    Public Sub StopClassroomApps()
        For Each p As Process In Process.GetProcessesByName("mono-sgen")
            ' Reads the command line from /proc, so this works only on Linux; only mono processes
            ' run from the IxveVik temp folder match.
            If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(Path.Combine(Path.GetTempPath(), "IxveVik")) Then
                p.Kill()
                p.WaitForExit(5000)
            End If
        Next
    End Sub

    Public Function Launch(ByVal name As String, ByVal arguments As String, ByVal output As Text.StringBuilder) As Process
        ' The path is quoted so that spaces in it stay one argument.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Stubs, name, "bin", "Debug", "net48", name & ".exe") & """ " & arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim p As Process = Process.Start(info)
        ' The handler is added before BeginOutputReadLine so that no line is missed; at the end of
        ' output e.Data is Nothing and only a line break is appended.
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             SyncLock output
                                                 output.AppendLine(e.Data)
                                             End SyncLock
                                         End Sub
        p.BeginOutputReadLine()
        Return p
    End Function

    Public Function Said(ByVal output As Text.StringBuilder, ByVal text As String) As Boolean
        SyncLock output
            Return output.ToString.Contains(text)
        End SyncLock
    End Function

    ''' <summary>
    ''' Waits up to 20 seconds for condition.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(20)
        ' The condition is tested before the deadline, so one that holds at the last poll still
        ' counts; polls come every 100 ms.
        Do Until condition()
            If Now > deadline Then Return False
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function
End Module

''' <summary>
''' Stops the stand-ins when the tests, all of one collection, have run.
''' </summary>
<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramCollection), IDisposable

    ''' <summary>
    ''' Runs once, after every test in the "program" collection has finished.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        StandIns.Stop()
    End Sub
End Class
