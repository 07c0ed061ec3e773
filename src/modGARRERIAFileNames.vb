Imports System.IO
Imports System.Net

Module modGARRERIAFileNames
    ''' <summary>
    ''' Application name -> ArrayList of its lines in the portal's configuration file.
    ''' </summary>
    Public iniFile As clsGARRERIAHashList
    ''' <summary>
    ''' The proxy that every download uses: myProxy when it is set (the direct proxy), else
    ''' myWebProxy (the system proxy).
    ''' </summary>
    Public myProxy As WebProxy
    Public myWebProxy As IWebProxy
    ''' <summary>
    ''' Organisation found by the site validation, shown in the title.
    ''' </summary>
    Public orgName As String = ""
    Public boolStop As Boolean = False
    Public boolExeDownloaded As Boolean = False

    Private lblStatus As Label
    Private chkDownLoadAgain As CheckBox
    Private lblFileName As Label
    Private btnStop As Button
    Private ProgressBar1 As ProgressBar

    ''' <summary>
    ''' The value after the first "=", trimmed, since the portal's lines may end in a carriage return.
    ''' </summary>
    Public Function grabIniElement(ByVal strLine As String) As String
        Dim i As Integer = strLine.IndexOf("=")
        If i < 0 Then Return ""
        Return strLine.Substring(i + 1).Trim
    End Function

    ''' <summary>
    ''' Among the lines of strApp whose key (before "=") is strKey, those that hold strText, case
    ''' aside: the value of the first, or with boolAll the values of all of them, one a line.
    ''' </summary>
    Public Function searchIniItem(ByVal strApp As String, ByVal strText As String, ByVal strKey As String, ByVal iniFile As clsGARRERIAHashList, ByVal boolAll As Boolean) As String
        Dim strFound As String = ""
        If iniFile Is Nothing OrElse Not iniFile.containsKey(strApp) Then Return ""

        For Each strLine As String In iniFile.item(strApp)
            Dim i As Integer = strLine.IndexOf("=")
            If i > 0 AndAlso strLine.Substring(0, i).Trim.ToLower = strKey.ToLower AndAlso strLine.ToLower.Contains(strText.ToLower) Then
                If boolAll = False Then Return grabIniElement(strLine)
                If strFound <> "" Then strFound = strFound & Environment.NewLine
                strFound = strFound & grabIniElement(strLine)
            End If
        Next
        Return strFound
    End Function

    Public Sub createTempPath(ByVal subFolder As String, ByRef strTempPath As String)
        strTempPath = Path.Combine(Path.GetTempPath(), "IxveVik", subFolder)
        Directory.CreateDirectory(strTempPath)
    End Sub

    ''' <summary>
    ''' Keeps the main form's controls for runApplicationWebClient.
    ''' </summary>
    Public Sub setControls(ByVal lblStatus As Label, ByVal chkDownLoadAgain As CheckBox, ByVal lblFileName As Label, ByVal btnStop As Button, ByVal ProgressBar1 As ProgressBar)
        modGARRERIAFileNames.lblStatus = lblStatus
        modGARRERIAFileNames.chkDownLoadAgain = chkDownLoadAgain
        modGARRERIAFileNames.lblFileName = lblFileName
        modGARRERIAFileNames.btnStop = btnStop
        modGARRERIAFileNames.ProgressBar1 = ProgressBar1
    End Sub

    ''' <summary>
    ''' Returns how many copies of the application run; when it runs, the user is told so that no
    ''' other copy is started.
    ''' </summary>
    Public Function isRunning(ByVal execFullName As String, ByVal boolModerator As Boolean, ByVal boolOSFTS As Boolean) As Integer
        Dim n As Integer = Process.GetProcessesByName(Path.GetFileNameWithoutExtension(execFullName)).Length
        ' Under Mono a managed program runs in the runtime's own process, whose command line names it.
        For Each p As Process In Process.GetProcessesByName("mono-sgen")
            Try
                If File.ReadAllText("/proc/" & p.Id & "/cmdline").ToLower.Contains(Path.GetFileName(execFullName).ToLower) Then n = n + 1
            Catch ex As Exception
            End Try
        Next
        If n > 0 Then MsgBox(Path.GetFileName(execFullName) & " is already running.  Please use the copy that is running, or close it before running the application again.", MsgBoxStyle.Information)
        Return n
    End Function

    ''' <summary>
    ''' Downloads the files of appName (subfolder, the .exe line, file= lines) into strTempPath and
    ''' starts the .exe with authCode as its argument. False when it was stopped or failed.
    ''' </summary>
    Public Function runApplicationWebClient(ByVal authCode As String, ByVal appName As String, ByVal boolModerator As Boolean, ByVal boolOSFTS As Boolean, ByRef strTempPath As String) As Boolean
        Dim aList As ArrayList = iniFile.item(appName)
        Dim aList2 As New ArrayList
        Dim subFolder As String = ""
        Dim execFullName As String = ""
        Dim localFile As String
        Dim boolFailed As Boolean = False

        If aList Is Nothing Then Return (False)

        For Each msg As String In aList
            If msg.ToLower.Contains("subfolder") Then
                subFolder = grabIniElement(msg)
                createTempPath(subFolder, strTempPath)
            ElseIf msg.ToLower.Contains(".exe") Then
                execFullName = grabIniElement(msg)
                aList2.Add(execFullName)
                If isRunning(execFullName, boolModerator, boolOSFTS) <> 0 Then Return (False)
            ElseIf msg.ToLower.Contains("file=") Then
                aList2.Add(grabIniElement(msg))
            End If
        Next

        If aList2.Count = 0 Or execFullName = "" Then
            MsgBox("Please select one of the " & appName.Replace(".", ""), MsgBoxStyle.OkOnly)
            Return (False)
        End If

        boolStop = False
        lblFileName.Visible = True
        ProgressBar1.Visible = True
        btnStop.Visible = True
        btnStop.Focus()

        Dim wc As New WebClient
        If myProxy IsNot Nothing Then
            wc.Proxy = myProxy
        ElseIf myWebProxy IsNot Nothing Then
            wc.Proxy = myWebProxy
        End If

        Dim i As Integer = 0
        For Each nextFile As String In aList2
            i = i + 1
            localFile = Path.Combine(strTempPath, Path.GetFileName(nextFile))
            lblStatus.Text = "Downloading file .. " & nextFile
            lblFileName.Text = Path.GetFileName(nextFile) & "   File " & i & " of " & aList2.Count.ToString
            ProgressBar1.Value = 0
            Application.DoEvents()
            If boolStop Then Exit For

            If chkDownLoadAgain.Checked Or Not File.Exists(localFile) Then
                Try
                    downloadFileWebClient(wc, strGARRERIAPath & ("public/modules/" & subFolder & "/" & nextFile).Replace("//", "/"), localFile)
                Catch ex As Exception
                    If File.Exists(localFile) Then File.Delete(localFile)
                    MsgBox("Unable to download : " & localFile & ".  If the program does not launch, please go to www.portal-two.example or www.portal-one.example", MsgBoxStyle.Information)
                    boolFailed = True
                    Exit For
                End Try
            End If
        Next
        wc.Dispose()

        lblFileName.Visible = False
        ProgressBar1.Visible = False
        btnStop.Visible = False
        If boolStop Then
            lblStatus.Text = "Download stopped"
            Return (False)
        End If
        If boolFailed Then
            lblStatus.Text = ""
            Return (False)
        End If

        lblStatus.Text = "Executing application.."
        lblStatus.Refresh()
        Try
            Process.Start(Path.Combine(strTempPath, Path.GetFileName(execFullName)), authCode)
        Catch ex As Exception
            MsgBox("Unable to run the application.  Please try again, or go to www.portal-two.example or www.portal-one.example", MsgBoxStyle.Information)
            lblStatus.Text = ""
            Return (False)
        End Try
        lblStatus.Text = ""
        Return (True)
    End Function

    ''' <summary>
    ''' Copies remoteFile to localFile, showing the progress, until it ends or Stop is clicked; a
    ''' file that Stop cut short is removed.
    ''' </summary>
    Private Sub downloadFileWebClient(ByVal wc As WebClient, ByVal remoteFile As String, ByVal localFile As String)
        Dim buffer(8191) As Byte
        Dim read As Integer
        Dim length As Long = 0
        Dim total As Long = 0

        Using responseStream As Stream = wc.OpenRead(remoteFile)
            Long.TryParse(wc.ResponseHeaders("Content-Length"), length)
            Using fs As New FileStream(localFile, FileMode.Create)
                Do
                    read = responseStream.Read(buffer, 0, buffer.Length)
                    fs.Write(buffer, 0, read)
                    total = total + read
                    If length > 0 Then ProgressBar1.Value = CInt(Math.Min(100, total * 100 \ length))
                    Application.DoEvents()
                Loop Until read = 0 Or boolStop
            End Using
        End Using
        If boolStop Then File.Delete(localFile)
    End Sub
End Module
