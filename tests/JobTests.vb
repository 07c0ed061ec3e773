Imports System.IO
Imports IxveVik

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test a job of the program, through its main form as its start joins it, against the
''' stand-ins of stubs/; then the branches that the jobs rest on.
''' </summary>
<Collection("program")>
Public Class JobTests
    ''' <summary>
    ''' Matches the folder that createTempPath builds (system temp path plus "IxveVik"), so each
    ''' application's subfolder, its downloads and its started.txt all sit beneath this root.
    ''' </summary>
    Private Shared ReadOnly tempRoot As String = Path.Combine(Path.GetTempPath(), "IxveVik")

    ''' <summary>
    ''' Gives the combo box entries as their ToString text in list order, so tests can compare the
    ''' whole ordered list, placeholder entry first, with one Assert.Equal.
    ''' </summary>
    Private Shared Function items(ByVal form As frmGARRERIAInstaller) As List(Of String)
        Dim names As New List(Of String)
        Ui.Run(Sub() names = form.cmbApplications.Items.Cast(Of Object).Select(Function(i) i.ToString).ToList)
        Return names
    End Function

    ''' <summary>
    ''' Chooses the application and clicks Run Selected Application; returns the modal windows shown.
    ''' </summary>
    Private Shared Function runApplication(ByVal form As frmGARRERIAInstaller, ByVal name As String, ByVal ParamArray replies() As Action(Of Form)) As List(Of String)
        ' FindStringExact gives -1 when no entry has exactly this text, so an unknown name leaves
        ' nothing selected before the click; the replies are passed on together with the action.
        Return Ui.Run(Sub()
                          form.cmbApplications.SelectedIndex = form.cmbApplications.FindStringExact(name)
                          form.cmdRunApplication.PerformClick()
                      End Sub, replies)
    End Function

    Private Shared Function started(ByVal subFolder As String) As String
        Return Path.Combine(tempRoot, subFolder, "started.txt")
    End Function

    ''' <summary>
    ''' Stopping running copies first matters because isRunning counts them and makes
    ''' runApplicationWebClient return False; deleting the folder recursively makes File.Exists fail
    ''' for every file, so the next run downloads all of them.
    ''' </summary>
    Private Shared Sub clear(ByVal subFolder As String)
        StandIns.StopClassroomApps()
        If Directory.Exists(Path.Combine(tempRoot, subFolder)) Then Directory.Delete(Path.Combine(tempRoot, subFolder), True)
    End Sub

    ''' <summary>
    ''' Runs the application, waits until the classroom-application stand-in has started, then ends it.
    ''' </summary>
    Private Shared Sub runUntilStarted(ByVal form As frmGARRERIAInstaller, ByVal name As String, ByVal subFolder As String)
        ' Deleting the old marker first means the wait below can only succeed on a file written by
        ' this start.
        If File.Exists(started(subFolder)) Then File.Delete(started(subFolder))
        runApplication(form, name)
        Assert.True(StandIns.WaitFor(Function() File.Exists(started(subFolder))))
        ' Ending the copy lets the next call pass isRunning, which otherwise shows its box and
        ' stops the run.
        StandIns.StopClassroomApps()
    End Sub

    <Fact>
    Public Sub StartFindsThePortalAndListsTheStudentApplications()
        ' With no moderator flags set, only the three student applications follow the placeholder;
        ' the moderator test shows two more once both flags are set.
        Dim form As frmGARRERIAInstaller = Ui.NewWindow()
        Assert.Equal("http://www.portal-one.example/", garreriaCommon.strGARRERIAPath)
        Assert.Equal({"Select the application to run", "Math Practice", "Word Quiz", "Exam Preparation"}, items(form))
        Assert.Equal("Configuration information received", form.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub StartFallsBackToTheSecondPortal()
        Dim root As String = Path.Combine(Path.GetTempPath(), "portal-two-only")
        Directory.CreateDirectory(Path.Combine(root, "www.portal-two.example"))
        File.Copy(Path.Combine(StandIns.Stubs, "www.portal-two.example", "index.htm"), Path.Combine(root, "www.portal-two.example", "index.htm"), True)
        Dim port As Integer = StandIns.FreePort()
        Dim output As New Text.StringBuilder
        Dim portalTwo As Process = StandIns.Launch("Portal", port & " """ & root & """", output)
        Try
            Ui.MainWindow()
            StandIns.WaitFor(Function() StandIns.Said(output, "proxy on"))
            ' The program reaches the portal through its system proxy, which Mono takes from
            ' http_proxy, so the next start-up goes to portalTwo.
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
            Ui.NewWindow()
            Assert.Equal("http://www.portal-two.example/", garreriaCommon.strGARRERIAPath)
        Finally
            portalTwo.Kill()
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & StandIns.PortalPort)
            Ui.NewWindow()
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingAnApplicationShowsItsDescriptionAndWhetherItNeedsACode()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        ' Index 0 is the placeholder, so 1 is Math Practice and 3 is Exam Preparation; only the
        ' latter's label gains the note that a code is required.
        Ui.Run(Sub() form.cmbApplications.SelectedIndex = 1)
        Assert.Equal("Number drills for the classroom." & Environment.NewLine & "Each drill is timed, and the results stay on this computer.", form.lblDescription.Text)
        Assert.Equal("Student Applications", form.Label1.Text)
        Ui.Run(Sub() form.cmbApplications.SelectedIndex = 3)
        Assert.Equal("Student Applications; Student Code Required to Run", form.Label1.Text)
    End Sub

    <Fact>
    Public Sub RunningAnApplicationDownloadsItsFilesAndStartsIt()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        clear("mathpractice")
        Dim labels As New List(Of String)
        ' Appends " (Stop)" when both the Stop button and the progress bar are visible, showing
        ' that runApplicationWebClient makes them visible before it sets the first file name.
        Dim record As EventHandler = Sub(s, e) labels.Add(form.lblFileName.Text & If(form.btnStop.Visible And form.ProgressBar1.Visible, " (Stop)", ""))
        AddHandler form.lblFileName.TextChanged, record
        Try
            ' No box means isRunning found no copy (n = 0) and neither a download nor
            ' Process.Start failed.
            Assert.Empty(runApplication(form, "Math Practice"))
            Assert.True(StandIns.WaitFor(Function() File.Exists(started("mathpractice"))))
            ' Process.Start got an empty authCode, so String.Join over no arguments wrote an empty
            ' file.
            Assert.Equal("", File.ReadAllText(started("mathpractice")))
            ' The order follows aList2: each .exe or file= line is added where it stands in the
            ' configuration, and i counts from 1, giving "File 1 of 3" to "File 3 of 3".
            Assert.Equal({"MathPractice.exe   File 1 of 3 (Stop)", "numbers.txt   File 2 of 3 (Stop)", "levels.txt   File 3 of 3 (Stop)"}, labels)
            Assert.Equal("easy" & vbLf & "medium" & vbLf & "hard" & vbLf, File.ReadAllText(Path.Combine(tempRoot, "mathpractice", "levels.txt")))
            ' btnStop is hidden after the loop on every path that reaches it, here on success.
            Assert.False(form.btnStop.Visible)
        Finally
            RemoveHandler form.lblFileName.TextChanged, record
            StandIns.StopClassroomApps()
        End Try
    End Sub

    <Fact>
    Public Sub AFileAlreadyThereIsReusedUnlessDownloadAgainIsTicked()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        Dim numbers As String = Path.Combine(tempRoot, "mathpractice", "numbers.txt")
        Try
            clear("mathpractice")
            runUntilStarted(form, "Math Practice", "mathpractice")
            ' With the box unticked and the file present, chkDownLoadAgain.Checked Or Not
            ' File.Exists(localFile) is False, so the second run keeps "kept".
            File.WriteAllText(numbers, "kept")
            runUntilStarted(form, "Math Practice", "mathpractice")
            Assert.Equal("kept", File.ReadAllText(numbers))
            Ui.Run(Sub() form.chkDownLoadAgain.Checked = True)
            runUntilStarted(form, "Math Practice", "mathpractice")
            Assert.Equal("1 2 3 4 5 6 7 8 9 10" & vbLf, File.ReadAllText(numbers))
        Finally
            ' Unticked again in Finally so that later runs on this form do not fetch every file
            ' again.
            Ui.Run(Sub() form.chkDownLoadAgain.Checked = False)
        End Try
    End Sub

    <Fact>
    Public Sub StopCancelsTheDownloadAndStartsNothing()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        clear("mathpractice")
        ' The click comes from inside the first lblFileName.Text assignment, ahead of the loop's
        ' boolStop check; the assertions show that the check then ends the loop before the first
        ' file is fetched.
        Dim clickStop As EventHandler = Sub(s, e) form.btnStop.PerformClick()
        AddHandler form.lblFileName.TextChanged, clickStop
        Try
            runApplication(form, "Math Practice")
        Finally
            RemoveHandler form.lblFileName.TextChanged, clickStop
        End Try
        ' "Download stopped" is set only on the boolStop branch, which returns before
        ' Process.Start.
        Assert.Equal("Download stopped", form.lblStatus.Text)
        Assert.False(File.Exists(Path.Combine(tempRoot, "mathpractice", "MathPractice.exe")))
        Assert.False(File.Exists(started("mathpractice")))
    End Sub

    <Fact>
    Public Sub AnApplicationAlreadyRunningIsNotStartedTwice()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        clear("wordquiz")
        Try
            runApplication(form, "Word Quiz")
            Assert.True(StandIns.WaitFor(Function() File.Exists(started("wordquiz"))))
            ' Removing the marker lets the later check tell whether a second copy wrote it.
            File.Delete(started("wordquiz"))
            Dim shown As List(Of String) = runApplication(form, "Word Quiz")
            ' isRunning counts the live copy by its process name, or through a mono-sgen process
            ' whose /proc cmdline names the .exe, shows exactly one box and ends the run before
            ' any download.
            Assert.Contains("WordQuiz.exe is already running", Assert.Single(shown))
            ' A fixed wait gives a second copy time to write its marker before its absence is
            ' checked.
            Threading.Thread.Sleep(1000)
            Assert.False(File.Exists(started("wordquiz")))
        Finally
            StandIns.StopClassroomApps()
        End Try
    End Sub

    <Fact>
    Public Sub AFailedDownloadIsReportedAndStartsNothing()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        clear("wordquiz")
        ' The returned ArrayList is the program's own list of lines for Word Quiz, so adding to it
        ' changes what runApplicationWebClient reads; Finally removes the line again.
        Dim lines As ArrayList = modGARRERIAFileNames.iniFile("Word Quiz")
        lines.Add("file=missing.txt")
        Try
            Assert.Contains("Unable to download : ", Assert.Single(runApplication(form, "Word Quiz")))
        Finally
            lines.Remove("file=missing.txt")
        End Try
        Assert.False(File.Exists(started("wordquiz")))
    End Sub

    <Fact>
    Public Sub AStudentCodeIsAskedForAfterTheSiteIsRefusedAndAWrongCodeRunsNothing()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        clear("examprep")
        Dim cancel As Action(Of Form) = Sub(f) CType(f, frmAuthenticate).btnCancel.PerformClick()
        Dim shown As List(Of String) = runApplication(form, "Exam Preparation", cancel)
        Assert.Contains("Enter your student code", Assert.Single(shown))
        Assert.Equal("IP Address not validated; authentication code will be required to run applications", form.lblStatus.Text)
        Assert.Equal("GARRERIA System Manager", form.Text)

        ' An empty entry gives only the dialog; "short" has five characters, so a refusal follows,
        ' since codes need at least seven.
        Assert.Single(runApplication(form, "Exam Preparation", Ui.Type("")))
        shown = runApplication(form, "Exam Preparation", Ui.Type("short"))
        Assert.Contains("the code must have at least 7 characters", shown.Last)
        ' authCode stays empty and no folder exists, because the run never reached
        ' runApplicationWebClient, whose subfolder line calls createTempPath.
        Ui.Run(Sub() Assert.Equal("", IxveVik.My.MyProject.Forms.frmAuthenticate.authCode))
        Assert.False(Directory.Exists(Path.Combine(tempRoot, "examprep")))

        ' Behind the check: what the program does with a code that it accepted.
        Dim tempPath As String = ""
        Try
            ' setControls comes first so that the module's stored label, button and progress bar
            ' are this form's, since runApplicationWebClient writes to them.
            Ui.Run(Sub()
                       modGARRERIAFileNames.setControls(form.lblStatus, form.chkDownLoadAgain, form.lblFileName, form.btnStop, form.ProgressBar1)
                       Assert.True(modGARRERIAFileNames.runApplicationWebClient("code-from-the-dialog", "Exam Preparation", False, False, tempPath))
                   End Sub)
            Assert.True(StandIns.WaitFor(Function() File.Exists(started("examprep"))))
            ' Process.Start passes authCode as the only argument, so the file holds exactly that
            ' code.
            Assert.Equal("code-from-the-dialog", File.ReadAllText(started("examprep")))
        Finally
            StandIns.StopClassroomApps()
        End Try

        ' Site validation with both address services out of reach goes on to this computer's own address.
        Dim unreachable As New Net.WebProxy("127.0.0.1", StandIns.FreePort())
        Dim systemProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' WebRequest.DefaultWebProxy is process-wide, so it is restored in Finally before later
        ' downloads use it.
        Net.WebRequest.DefaultWebProxy = unreachable
        Try
            Assert.Equal(garreriaCommon.getLocalIPAddress(), garreriaCommon.getExternalIPAddress(unreachable))
        Finally
            Net.WebRequest.DefaultWebProxy = systemProxy
        End Try
    End Sub

    <Fact>
    Public Sub AModeratorPasswordIsRefusedAndTheModeratorApplicationsFollowTheCheck()
        Dim form As frmGARRERIAInstaller = Ui.NewWindow()
        ' Checking the moderator button asks for the password; a wrong one is refused and the form
        ' goes back to student mode without the moderator entries.
        Dim shown As List(Of String) = Ui.Run(Sub() form.rdModerator.Checked = True, Ui.Type("not-a-moderator-password"))
        Assert.Contains("Enter the moderator password", shown.First)
        Assert.Contains("Unable to authenticate", shown.Last)
        Assert.True(form.rdStudent.Checked)
        Assert.NotEqual("Moderator Mode", form.Label1.Text)
        Assert.DoesNotContain("Moderator Tools", items(form))

        ' Behind the check: checkModeratorPassword has set the moderator (and osfts) flags.
        Ui.Run(Sub()
                   ' With both private flags set, a new configuration download adds Moderator
                   ' Tools and OSFTS Reports after the student entries.
                   Ui.SetField(form, "boolModerator", True)
                   Ui.SetField(form, "boolOSFTS", True)
                   Ui.CallPrivate(form, "downloadConfigurationData")
               End Sub)
        Assert.Equal({"Select the application to run", "Math Practice", "Word Quiz", "Exam Preparation", "Moderator Tools", "OSFTS Reports"}, items(form))
    End Sub

    <Fact>
    Public Sub AMessageReachesTheRTServer()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        ' RtServer prints one line for each complete frame and "connection closed" once Read
        ' returns 0, so these two lines in a row show one frame, numbered 1, followed by the
        ' client closing.
        Ui.Run(Sub() form.sendMessageToRTServer("hello from the System Manager", "sm_test"))
        Assert.True(StandIns.WaitFor(Function() StandIns.Said(StandIns.RtOutput, "header=sm_test packet=1 text=hello from the System Manager" & Environment.NewLine & "connection closed")))
    End Sub

    <Fact>
    Public Sub UseIEProxyIsSavedAndRestoredAndIEProxyIniForcesIt()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        Dim ini As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "IEProxy.ini")
        Try
            ' The first click turns the item off: myProxy is set and the saved IEProxy setting is
            ' False, which Reload reads back from storage.
            Ui.Run(AddressOf form.UseIEProxyToolStripMenuItem.PerformClick)
            Assert.False(form.UseIEProxyToolStripMenuItem.Checked)
            Assert.NotNull(modGARRERIAFileNames.myProxy)
            IxveVik.My.MySettings.Default.Reload()
            Assert.False(IxveVik.My.MySettings.Default.IEProxy)
            Dim restarted As frmGARRERIAInstaller = Ui.NewWindow()
            Assert.False(restarted.UseIEProxyToolStripMenuItem.Checked)

            ' An IEProxy.ini beside the executable, even an empty one, turns the item on despite
            ' the saved setting and leaves myProxy Nothing, so downloads use myWebProxy.
            File.WriteAllText(ini, "")
            restarted = Ui.NewWindow()
            Assert.True(restarted.UseIEProxyToolStripMenuItem.Checked)
            Assert.Null(modGARRERIAFileNames.myProxy)
        Finally
            File.Delete(ini)
            ' The second click turns the item back on, so the setting is saved True again and
            ' myWebProxy is set for later tests.
            Ui.Run(AddressOf form.UseIEProxyToolStripMenuItem.PerformClick)
        End Try
        IxveVik.My.MySettings.Default.Reload()
        Assert.True(IxveVik.My.MySettings.Default.IEProxy)
        Assert.NotNull(modGARRERIAFileNames.myWebProxy)
    End Sub

    <Fact>
    Public Sub TestDownloadsFetchTheTestFileOrShowTheError()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        Dim target As String = Path.Combine(tempRoot, "test", "garreriaOpay_12Aug2008.exe")
        For Each item As ToolStripMenuItem In {form.TestDownloadToolStripMenuItem, form.TestDownloadWithProxyToolStripMenuItem}
            If File.Exists(target) Then File.Delete(target)
            ' Each item shows one box, and the text after its first "|" names the file in
            ' tempRoot\test; deleting the file first proves that each item downloads it again.
            Assert.Equal("Download complete of " & Path.Combine(tempRoot, "test") & "\garreriaOpay_12Aug2008.exe", Assert.Single(Ui.Run(AddressOf item.PerformClick)).Split("|"c)(1).Trim)
            Assert.True(File.Exists(target))
        Next

        Dim userProxy As Action = AddressOf form.TestDownloadWithUserProxyToolStripMenuItem.PerformClick
        Assert.Single(Ui.Run(userProxy, Ui.Type("")))
        Assert.Contains("Download complete of ", Ui.Run(userProxy, Ui.Type("127.0.0.1:" & StandIns.PortalPort)).Last)
        Assert.Contains("Error: ", Ui.Run(userProxy, Ui.Type("127.0.0.1:" & StandIns.FreePort())).Last)
    End Sub

    <Fact>
    Public Sub ReloadReadsTheApplicationsAgain()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        Ui.Run(Sub()
                   ' Clearing the box first shows that the menu item refills it, placeholder
                   ' included.
                   form.cmbApplications.Items.Clear()
                   form.ReloadFileNamesToolStripMenuItem.PerformClick()
               End Sub)
        Assert.Equal({"Select the application to run", "Math Practice", "Word Quiz", "Exam Preparation"}, items(form))
    End Sub

    <Fact>
    Public Sub HelpShowsSupportTheConnectionLogAndAbout()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        Assert.Contains("support@helpdesk.example", Assert.Single(Ui.Run(AddressOf form.SupportRequestToolStripMenuItem.PerformClick)))
        Assert.Contains("Configuration data downloaded", Assert.Single(Ui.Run(AddressOf form.ConnectionLogToolStripMenuItem.PerformClick)))
        Dim about As String = Assert.Single(Ui.Run(AddressOf form.AboutToolStripMenuItem.PerformClick))
        Assert.Contains("Build Date: ", about)
        Assert.Contains("Configuration received from http://www.portal-one.example/", about)
        Assert.Contains("Temp Path: " & Path.Combine(tempRoot, "test"), about)

        ' About's build date is the program's own link time: the build is not deterministic.
        Dim program As String = GetType(frmGARRERIAInstaller).Assembly.Location
        Dim built As Date = garreriaCommon.RetrieveLinkerTimestamp(program)
        ' A day either side of the file's write time is accepted rather than an exact match.
        Assert.InRange(built, File.GetLastWriteTime(program).AddDays(-1), File.GetLastWriteTime(program).AddDays(1))
    End Sub

    <Fact>
    Public Sub BrowserItemsAndTheRequestCodeButtonRunWithoutFault()
        Dim form As frmGARRERIAInstaller = Ui.MainWindow()
        Dim request As Action(Of Form) = Sub(f) CType(f, frmAuthenticate).btnRequestCode.PerformClick()
        ' Clicks each browser and menu item in turn; the test passes when none of them throws.
        Ui.Run(Sub()
                   For Each item As ToolStripItem In {form.RequestStudentPasswordToolStripMenuItem, form.TipsForTheIxveVikToolStripMenuItem, form.GARRERIAHomePageToolStripMenuItem,
                                                      form.toolBtnLeftArrow, form.toolBtnRightArrow, form.toolBtnRefresh, form.toolBtnStop,
                                                      form.ToolStripMenuItem1, form.ToolStripMenuItem2, form.ToolStripMenuItem3}
                       item.PerformClick()
                   Next
               End Sub)
        clear("examprep")
        ' Request Code on the dialog ends the run with one window shown and no examprep folder
        ' created.
        Assert.Single(runApplication(form, "Exam Preparation", request))
        Assert.False(Directory.Exists(Path.Combine(tempRoot, "examprep")))
    End Sub

    <Fact>
    Public Sub ClosingTheMainWindowEndsTheProgram()
        StandIns.Start()
        Dim title As String = "GARRERIA System Manager"
        ' Windows with this title that are already open are noted, so Except picks out the new
        ' program's window.
        Dim others As List(Of IntPtr) = X11.Windows(title)
        ' The program runs as a separate mono process from its build output; with UseShellExecute
        ' off, Process.Start launches mono directly.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(StandIns.Stubs, "..", "src", "bin", "Debug", "net48", "IxveVik.exe") & """")
        info.UseShellExecute = False
        Dim program As Process = Process.Start(info)
        Try
            Dim window As IntPtr
            Assert.True(StandIns.WaitFor(Function()
                                             window = X11.Windows(title).Except(others).FirstOrDefault
                                             Return window <> IntPtr.Zero
                                         End Function))
            Threading.Thread.Sleep(2000)
            X11.Close(window)
            ' Closing the window must end the process within 20 seconds with exit code 0;
            ' otherwise Finally kills it so it does not outlive the test.
            Assert.True(program.WaitForExit(20000))
            Assert.Equal(0, program.ExitCode)
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub
End Class
