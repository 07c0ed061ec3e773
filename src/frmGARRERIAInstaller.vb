Imports System.IO
Imports System.Net

''' <summary>
''' Main window of the launcher. It finds the portal server, downloads the application list into the
''' shared iniFile, and works out whether this machine or user may run the listed applications.
''' Authentication can come from a DNS suffix, the external IP, a student code or a moderator
''' password. All four routes end by putting a value into frmAuthenticate.authCode, which is then
''' passed to the launched program.
''' </summary>
Public Class frmGARRERIAInstaller
    ''' <summary>
    ''' Set to True only by checkModeratorPassword and never cleared in this class. When True,
    ''' moderator-type sections are added to the application list, checkStudentCode skips the code
    ''' prompt, and the home-page menu items open the moderator page.
    ''' </summary>
    Dim boolModerator As Boolean = False
    ''' <summary>
    ''' Set together with boolModerator when the matching moderator line's fourth field names a
    ''' particular site. It adds osfts-type sections to the application list and also lets
    ''' checkStudentCode return True at once.
    ''' </summary>
    Dim boolOSFTS As Boolean = False
    ''' <summary>
    ''' Download folder for application files. createTempPath fills it in for the selected section's
    ''' subfolder. The test-download menu items also overwrite it with their "test" folder.
    ''' </summary>
    Dim strTempPath As String
    ''' <summary>
    ''' Empty until an entered code passes garreriaCommon.checkAuthenticationCode. After that,
    ''' checkStudentCode copies it into frmAuthenticate.authCode instead of asking again.
    ''' </summary>
    Dim studentCode As String
    ''' <summary>
    ''' Recreated on every checkLicensedIPAddress call, so it carries no state between queries.
    ''' </summary>
    Dim cWhois As garreriaWhois
    ''' <summary>
    ''' Cached text of modpwd.txt, shared by every authentication check. It is downloaded lazily by
    ''' whichever check runs first. While it is empty, each check tries the download again, and it
    ''' returns False if the download still yields nothing.
    ''' </summary>
    Dim strModPwd As String = ""
    ''' <summary>
    ''' Filled by getDNSSuffix with one lowercased, trimmed suffix per adapter. The array has one
    ''' extra trailing slot that stays Nothing.
    ''' </summary>
    Dim dnsSuffix() As String
    ''' <summary>
    ''' Number of adapters found by getDNSSuffix, and therefore the index of dnsSuffix's extra empty
    ''' slot. Zero means no adapters, and validateIP then skips the exact-match DNS check.
    ''' </summary>
    Dim nDNS As Integer
    ''' <summary>
    ''' Raw adapter suffixes from getDnsSuffixNew, kept in their original case.
    ''' checkDNSAuthenticatedNew lowercases them only when it compares.
    ''' </summary>
    Dim dnsNew() As String
    ''' <summary>
    ''' Holds the highest valid index of dnsNew (adapter count minus one), stored as text.
    ''' checkDNSAuthenticatedNew reads it back with CInt.
    ''' </summary>
    Dim nDNSNew As String
    ''' <summary>
    ''' Timestamped trace of the connection and authentication steps, appended to as they run. The
    ''' Connection Log menu item displays it.
    ''' </summary>
    Dim strConnLog As String
    ''' <summary>
    ''' External address, fetched once and then reused by checkIPAuthenticated and
    ''' checkLicensedIPAddress.
    ''' </summary>
    Dim IPAddress As String

    ''' <summary>
    ''' Downloads the configuration text in one piece and groups it into sections. A line containing
    ''' "name=" starts a new section keyed by grabIniElement of that line. Every following non-empty
    ''' line is collected until the next name line. It then rebuilds the application combo and
    ''' returns True. Any exception shows a message with the stage reached and returns False, so
    ''' downloadConfigurationData can fall back to readIniFileWebClient.
    ''' </summary>
    Private Function readIniFile(ByVal address As String) As Boolean
        ' Stage marker reported as "Error code" in the failure message. For example, error code 5
        ' means the failure happened while the lines were being grouped.
        Dim j As Integer
        Try
            j = 0
            ' The shared list is replaced before the download starts, so a failure from here on
            ' leaves it empty or partly filled.
            modGARRERIAFileNames.iniFile = New clsGARRERIAHashList
            Dim strApp As String = ""
            Dim aList As ArrayList = Nothing
            j = 1
            ' Lets pending window messages run before the blocking download, so the form can
            ' repaint.
            Application.DoEvents()
            j = 2
            Dim thisItem As comboBoxItems

            j = 3
            Dim strTemp As String = garreriaCommon.downloadText(address, myProxy, myWebProxy)
            j = 4
            ' Lines are split only at Environment.NewLine (CR LF on Windows). The WebClient
            ' variant splits at any line ending instead.
            Dim strAllLines() As String = Split(strTemp, Environment.NewLine)

            Dim i As Integer
            Dim iTot As Integer = strAllLines.GetUpperBound(0)
            j = 5
            For i = 0 To iTot
                If strAllLines(i).ToLower.Contains("name=") Then
                    ' The section built so far is stored only when the next name line appears. The
                    ' first name line finds strApp empty and stores nothing. If a name repeats,
                    ' the first section with that name is kept.
                    If strApp <> "" And aList IsNot Nothing Then
                        If Not iniFile.ContainsKey(strApp) Then
                            iniFile.add(strApp, aList)
                        End If
                    End If
                    strApp = modGARRERIAFileNames.grabIniElement(strAllLines(i))
                    aList = New ArrayList()
                Else
                    ' Content lines are added to the list begun by the latest name line, so the
                    ' file must open with a name= line. Before one is seen, aList is still Nothing
                    ' and the exception lands in the Catch with error code 5.
                    If strAllLines(i) <> "" Then
                        aList.Add(strAllLines(i))
                    End If
                End If
            Next
            j = 6
            ' The final section has no following name line to trigger its storage, so it is added
            ' here after the loop.
            If Not iniFile.ContainsKey(strApp) Then
                iniFile.add(strApp, aList)
            End If
            cmbApplications.Items.Clear()

            ' Placeholder entry at index 0. SelectedIndexChanged treats index 0 as no selection
            ' and disables the Run button.
            thisItem = New comboBoxItems
            thisItem.strItem = "Select the application to run"
            thisItem.itemData = -1
            cmbApplications.Items.Add(thisItem)
            j = 7
            ' Enumerating iniFile yields the section names, which become the combo texts.
            For Each strApp In iniFile
                thisItem = New comboBoxItems
                thisItem.strItem = strApp
                thisItem.itemData = 0
                ' The three type tests are independent, and each one that passes adds the same
                ' item object again. A section that passes both the student and moderator tests
                ' therefore appears twice once moderator mode is on.
                If modGARRERIAFileNames.searchIniItem(strApp, "student", "type", iniFile, False) <> "" Then
                    cmbApplications.Items.Add(thisItem)
                End If
                If modGARRERIAFileNames.searchIniItem(strApp, "moderator", "type", iniFile, False) <> "" And boolModerator = True Then
                    cmbApplications.Items.Add(thisItem)
                End If
                If modGARRERIAFileNames.searchIniItem(strApp, "osfts", "type", iniFile, False) <> "" And boolOSFTS = True Then
                    cmbApplications.Items.Add(thisItem)
                End If

            Next
            j = 8
            ' Selecting the placeholder raises SelectedIndexChanged, which leaves the Run button
            ' disabled until the user picks an application.
            If cmbApplications.Items.Count > 0 Then cmbApplications.SelectedIndex = 0

            Return (True)
        Catch ex As Exception
            ' The message shows the server root rather than the full address that was requested.
            MsgBox("Unable to read the configuration file from " & garreriaCommon.strGARRERIAPath & " Error code: " & j.ToString & " The technical error message is: " & ex.Message)
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Does the same parsing as readIniFile but reads through a WebClient stream line by line.
    ''' Because StreamReader.ReadLine is used, CR, LF and CR LF all end a line. On failure it shows
    ''' a message, browses to the server root and returns before touching the combo.
    ''' </summary>
    Private Sub readIniFileWebClient(ByVal address As String)
        'this is obsolete - readIniFile will do the same
        Dim webLocalClient As New WebClient
        iniFile = New clsGARRERIAHashList
        Dim strApp As String = ""
        Dim aList As ArrayList = Nothing
        Dim line As String
        Dim i As Integer = 0
        Try
            ' myProxy takes precedence whenever it is set. This is why enabling the system proxy
            ' elsewhere always clears myProxy.
            If modGARRERIAFileNames.myProxy IsNot Nothing Then
                webLocalClient.Proxy = modGARRERIAFileNames.myProxy
            ElseIf modGARRERIAFileNames.myWebProxy IsNot Nothing Then
                webLocalClient.Proxy = modGARRERIAFileNames.myWebProxy
            End If
            ' A failed request throws here, and the throw is reported as error code 0.
            Dim str = New IO.StreamReader(webLocalClient.OpenRead(address))
            i = 1
            line = str.ReadLine
            i = 2
            While line IsNot Nothing
                If line.ToLower.Contains("name=") Then
                    If strApp <> "" And aList IsNot Nothing Then
                        If Not iniFile.ContainsKey(strApp) Then
                            iniFile.add(strApp, aList)
                        End If

                    End If
                    strApp = modGARRERIAFileNames.grabIniElement(line)
                    aList = New ArrayList()
                Else
                    If line <> "" Then
                        aList.Add(line)
                    End If
                End If
                line = str.ReadLine()
            End While
            i = 3
            ' Stores the last section, which the loop cannot store because no name line follows
            ' it.
            If Not iniFile.ContainsKey(strApp) Then
                iniFile.add(strApp, aList)
            End If

            ' The reader is closed only when the whole stream was read without an exception.
            str.Close()
            i = 4
        Catch ex As Exception
            MsgBox("Error code: " & i.ToString & " Unable to download configuration information.  Please go to the GARRERIA Site to run your application", MsgBoxStyle.Information)
            WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath)
            Return

        End Try
        ' Rebuilds the list exactly as readIniFile does: placeholder first, then each section that
        ' passes a type test, possibly more than once.
        cmbApplications.Items.Clear()
        Dim thisItem = New comboBoxItems
        thisItem.strItem = "Select the application to run"
        thisItem.itemData = -1
        cmbApplications.Items.Add(thisItem)
        For Each strApp In iniFile
            thisItem = New comboBoxItems
            thisItem.strItem = strApp

            thisItem.itemData = 0
            If modGARRERIAFileNames.searchIniItem(strApp, "student", "type", iniFile, False) <> "" Then
                cmbApplications.Items.Add(thisItem)
            End If

            If modGARRERIAFileNames.searchIniItem(strApp, "moderator", "type", iniFile, False) <> "" And boolModerator = True Then
                cmbApplications.Items.Add(thisItem)
            End If
            If modGARRERIAFileNames.searchIniItem(strApp, "osfts", "type", iniFile, False) <> "" And boolOSFTS = True Then
                cmbApplications.Items.Add(thisItem)
            End If
        Next

        If cmbApplications.Items.Count > 0 Then cmbApplications.SelectedIndex = 0

    End Sub
    Private Sub downloadFileFTP(ByVal localFile As String, ByVal remoteFile As String)
        'the web path has to be turned into an ftp path without the public/modules part
        'so that the file is actually downloaded
        remoteFile = remoteFile.ToLower
        remoteFile = remoteFile.Replace("//", "/")
        remoteFile = remoteFile.Replace("http:/", "ftp://")
        remoteFile = remoteFile.Replace("public/modules/", "")
        Dim request As FtpWebRequest = WebRequest.Create(remoteFile)
        Dim varPwd As String
        varPwd = "<FTP_PASSWORD>"
        request.Credentials = New NetworkCredential("osdata", varPwd)
        request.Method = System.Net.WebRequestMethods.Ftp.DownloadFile
        If modGARRERIAFileNames.myProxy IsNot Nothing Then
            request.Proxy = modGARRERIAFileNames.myProxy
        ElseIf modGARRERIAFileNames.myWebProxy IsNot Nothing Then
            request.Proxy = modGARRERIAFileNames.myWebProxy
        End If
        ' A fresh control connection is used for each file, and binary mode copies executables
        ' byte for byte with no line-ending translation.
        request.KeepAlive = False
        request.UseBinary = True

        Using response As FtpWebResponse = request.GetResponse
            Using responseStream As Stream = response.GetResponseStream
                ' FileMode.Create overwrites any copy already in the temp folder, so every run
                ' fetches the files afresh.
                Using fs As New FileStream(localFile, FileMode.Create)
                    Dim buffer(2047) As Byte
                    Dim read As Integer = 0

                    ' Copies in 2 KB chunks. The final Read returns 0, writes nothing, and ends
                    ' the loop.
                    Do
                        read = responseStream.Read(buffer, 0, buffer.Length)
                        fs.Write(buffer, 0, read)
                    Loop Until read = 0

                    ' The Using blocks also dispose these objects; closing them more than once has
                    ' no further effect.
                    responseStream.Close()
                    fs.Flush()
                    fs.Close()

                End Using
                responseStream.Close()
            End Using
            response.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Loads the application list from the server located at startup. It uses the one-piece
    ''' download first and falls back to the streaming WebClient reader only when readIniFile
    ''' reports failure. By then readIniFile has already shown its error message.
    ''' </summary>
    Private Sub downloadConfigurationData()
        lblStatus.Text = "Obtaining configuration information from " & garreriaCommon.strGARRERIAPath
        lblStatus.Refresh()
        If readIniFile(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/ixveVik2009.txt") = False Then
            readIniFileWebClient(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/ixveVik2009.txt")
        End If
        ' This status text is set whichever reader ran and however it ended.
        lblStatus.Text = "Configuration information received"
    End Sub
    ''' <summary>
    ''' End stops the whole process at once, so frmMessage, frmAuthenticate and any download in
    ''' progress close with this window.
    ''' </summary>
    Private Sub frmGARRERIAInstaller_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        End

    End Sub

    ''' <summary>
    ''' Startup order matters. The proxy choice must be made before any download, and
    ''' setGARRERIAPathNew must set strGARRERIAPath before the browser page and configuration URLs
    ''' are built from it.
    ''' </summary>
    Private Sub frmGARRERIAInstaller_Load(sender As Object, e As EventArgs) Handles Me.Load
        lblFileName.Visible = False
        ProgressBar1.Visible = False
        btnStop.Visible = False


        ' Showing the form inside Load makes it visible before the blocking network calls below.
        ' Otherwise nothing would appear until Load finished.
        Me.Show()

        frmMessage.Show()
        frmMessage.Label1.Text = "Connecting to portal-one.example ..."
        frmMessage.Label1.Refresh()

        ' Starts from an explicit proxy that sends the logged-on user's default credentials.
        modGARRERIAFileNames.myProxy = Nothing
        modGARRERIAFileNames.myWebProxy = Nothing
        myProxy = New WebProxy
        myProxy.UseDefaultCredentials = True
        UseIEProxyToolStripMenuItem.Checked = False
        strConnLog = Now.ToString("HH:mm:ss:fff") & " Checking proxy servers" & Environment.NewLine
        ' When the saved IEProxy setting is on, the system proxy is used and myProxy is cleared.
        ' Downloads prefer myProxy when both are set.
        If My.Settings.IEProxy = True Then
            myWebProxy = WebRequest.GetSystemWebProxy()
            modGARRERIAFileNames.myProxy = Nothing
            UseIEProxyToolStripMenuItem.Checked = True
        Else
            myProxy = New WebProxy
            myProxy.UseDefaultCredentials = True
            UseIEProxyToolStripMenuItem.Checked = False
        End If

        ' Runs after the saved setting, so an IEProxy.ini file beside the executable turns on the
        ' system proxy even when the setting is off.
        checkIEOverride()
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Locating GARRERIA Server" & Environment.NewLine
        ' Does nothing when no network is available, leaving strGARRERIAPath at whatever value it
        ' already had.
        setGARRERIAPathNew(frmMessage)
        ' Suppresses script error dialogs from portal pages; it must be set before the first
        ' Navigate.
        WebBrowser1.ScriptErrorsSuppressed = True
        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/student_index2009.htm")
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Downloading configuration data" & Environment.NewLine
        downloadConfigurationData()
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Configuration data downloaded" & Environment.NewLine
        ' Only logged; terminal-server sessions follow the same path as any other.
        If SystemInformation.TerminalServerSession Then
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Running a terminal server session" & Environment.NewLine
        End If
        frmMessage.Hide()
    End Sub
    Private Sub checkIEOverride()
        ' this will automatically check to use the IE proxy server
        Dim ovAddress As String = Path.GetDirectoryName(Application.ExecutablePath)
        ' Ensures a trailing separator so the file name can be appended directly.
        If Not ovAddress.EndsWith("\") Then ovAddress = ovAddress & "\"

        ' Only the file's presence matters; its contents are never read.
        If File.Exists(ovAddress & "IEProxy.ini") = False Then Return
        myWebProxy = WebRequest.GetSystemWebProxy
        modGARRERIAFileNames.myProxy = Nothing
        UseIEProxyToolStripMenuItem.Checked = True
    End Sub
    ''' <summary>
    ''' Tries three checks, each running only if the earlier ones failed: exact DNS suffix match,
    ''' DNS suffix substring match, then external IP. An exception in any check counts as a failure.
    ''' On success it stores the fixed authorised value in frmAuthenticate.authCode, so
    ''' checkStudentCode returns True without prompting, and it adds the matched organisation to the
    ''' caption.
    ''' </summary>
    Private Sub validateIP()
        Dim boolTemp As Boolean = False

        lblStatus.Text = "Validating IP Address"
        lblStatus.Refresh()

        'changed 9 January 2013 because dns code was erroneous
        'now we check the dns program first
        Try
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining DNS information" & Environment.NewLine
            getDNSSuffix()
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtained DNS " & String.Join("/", dnsSuffix) & Environment.NewLine
            ' With nDNS at 0 there are no adapters to compare, so the list download is skipped as
            ' well.
            If nDNS > 0 Then
                boolTemp = checkDNSAuthenticated()
            End If
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " DNS authentication= " & boolTemp.ToString & Environment.NewLine
        Catch ex As Exception
            boolTemp = False
        End Try

        'do the new way wich gets dns using different method
        If boolTemp = False Then
            Try
                strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining DNS information II" & Environment.NewLine
                getDnsSuffixNew()
                strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtained DNS II " & String.Join("/", dnsNew) & Environment.NewLine
                ' nDNSNew holds the highest index, so a machine that reports exactly one adapter
                ' has the value 0 and skips this check.
                If nDNSNew > 0 Then
                    boolTemp = checkDNSAuthenticatedNew()
                End If
                strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " DNS authentication= " & boolTemp.ToString & Environment.NewLine
            Catch ex As Exception
                boolTemp = False
            End Try

        End If
        If boolTemp = False Then
            Try
                strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Validating IP Address" & Environment.NewLine
                boolTemp = checkIPAuthenticated()
                strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " IP authentication= " & boolTemp.ToString & Environment.NewLine
            Catch ex As Exception
                boolTemp = False
            End Try

        End If
        If boolTemp = True Then
            ' orgName is whatever the successful check stored. The IP substring fallback leaves it
            ' empty.
            Me.Text = "GARRERIA System Manager" & ".   " & orgName
            ' This is the same fixed value that checkStudentCode and checkModeratorPassword set,
            ' and checkStudentCode accepts any non-empty authCode without further checks.
            frmAuthenticate.authCode = StrDup(3, "q") & "TdMp"
            lblStatus.Text = "IP Address Validated"
            lblStatus.Refresh()
            Return
        Else
            Me.Text = "GARRERIA System Manager"
            lblStatus.Text = "IP Address not validated; authentication code will be required to run applications"
            lblStatus.Refresh()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the side panel for the chosen section. It enables Run for any real entry, warns
    ''' when a student code will be needed, browses to the section's url page unless automatic
    ''' browsing is turned off, and shows the description.
    ''' </summary>
    Private Sub cmbApplications_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbApplications.SelectedIndexChanged
        Dim strTemp As String

        If cmbApplications.SelectedIndex = 0 Then
            lblDescription.Text = "Select the application you want to run, then click Run Application.  Information about the applications is shown on the right."
            cmdRunApplication.Enabled = False
        Else
            cmdRunApplication.Enabled = True
        End If
        ' The combo's displayed text is the section key. The placeholder text is not a key, so for
        ' index 0 only the button state and help text change.
        If iniFile.ContainsKey(cmbApplications.Text) Then
            Dim imgName As String
            strTemp = modGARRERIAFileNames.searchIniItem(cmbApplications.Text, "subfolder", "subfolder", iniFile, False)

            imgName = modGARRERIAFileNames.searchIniItem(cmbApplications.Text, "image", "image", iniFile, False)
            Dim sTmp As String
            'now check to see if we need authcode
            Dim authCodeNeed As String = modGARRERIAFileNames.searchIniItem(cmbApplications.Text, "authcode", "authcode", iniFile, False)
            ' The warning appears only when the section's authcode value is exactly "yes" and
            ' nothing yet authorises the user: no student code, not a moderator, and no authCode.
            If authCodeNeed = "yes" And studentCode = "" And boolModerator = False And frmAuthenticate.authCode = "" Then
                Label1.BackColor = Color.DarkSlateGray
                ' Label1.Tag holds the base caption ("Moderator Mode" after a moderator login), so
                ' the warning is appended to it and can later be reset to it.
                Label1.Text = Label1.Tag & "; Student Code Required to Run"
                Label1.Refresh()

            Else
                Label1.BackColor = cmdRunApplication.BackColor
                Label1.Text = Label1.Tag

                Label1.Refresh()

            End If
            If DisableAutomaticBrowsingToolStripMenuItem.Checked = False Then

                ' The url value is relative to the module folder on the located server.
                sTmp = modGARRERIAFileNames.searchIniItem(cmbApplications.Text, "url", "url", iniFile, False)
                If sTmp <> "" Then
                    sTmp = garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/" & sTmp

                    WebBrowser1.Navigate(sTmp)
                End If
            End If
            lblDescription.Text = modGARRERIAFileNames.searchIniItem(cmbApplications.Text, "description", "description", iniFile, True)

        End If
    End Sub

    ''' <summary>
    ''' Matches the external IP against the password list. For each line with at least four
    ''' comma-separated fields, it compares the fourth field (trimmed, case-insensitive) with the
    ''' address; a match stores the third field as orgName. Example: for "a,b,Org,addr", Org is
    ''' stored when the address equals addr. If no line matches, the address appearing anywhere in
    ''' the text still authenticates, with orgName left empty.
    ''' </summary>
    Private Function checkIPAuthenticated() As Boolean
        ' this checks to see whether the IP address is in the list 
        Dim a As Integer

        If strModPwd = "" Then
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining GARRERIA authentication information" & Environment.NewLine
            strModPwd = garreriaCommon.downloadText(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/modpwd.txt", myProxy, myWebProxy)

            ' An empty download is not cached, so the next check tries the download again.
            If strModPwd = "" Then Return False
        End If
        ' The address is fetched once and reused by later calls and by checkLicensedIPAddress.
        If IPAddress = "" Then
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining IP address" & Environment.NewLine
            IPAddress = garreriaCommon.getExternalIPAddress(myProxy, myWebProxy)
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " External IP address=|" & IPAddress & "|" & Environment.NewLine
        End If
        If IPAddress.Length > 0 Then IPAddress = IPAddress.Trim
        Dim strAllLines() As String = Split(strModPwd, Environment.NewLine)
        'now go through this list and see if an item in the list contains the dns server
        Dim strTemp() As String
        For a = 0 To strAllLines.GetUpperBound(0)
            strTemp = strAllLines(a).Split(",")
            If strTemp.GetUpperBound(0) >= 3 Then
                If strTemp(3).ToLower.Trim = IPAddress.ToLower Then
                    orgName = strTemp(2)
                    Return (True)

                End If
            End If
        Next
        ' This fallback also accepts the address when it appears in other fields or in lines with
        ' fewer than four fields.
        If IPAddress <> "" AndAlso strModPwd.Contains(IPAddress) Then
            orgName = ""
            Return (True)
        End If
        Return (False)
    End Function
    ''' <summary>
    ''' Looser DNS check: a line matches when any adapter suffix contains the line's fourth field
    ''' (lowercased and trimmed) as a substring. For example, field "abc" matches suffix "x.abc".
    ''' The third field of the first matching line becomes orgName.
    ''' </summary>
    Private Function checkDNSAuthenticatedNew() As Boolean
        ' this checks to see whether the dnssuffix is in the list 
        Dim a As Integer
        ' This local shadows the nDNS field; it receives nDNSNew converted to a number.
        Dim nDNS As Integer
        ' Locates the server first if the list is requested before the server path is set.
        If garreriaCommon.strGARRERIAPath = "" Then setGARRERIAPathNew(frmMessage)
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining GARRERIA authentication information" & Environment.NewLine
        If strModPwd = "" Then strModPwd = garreriaCommon.downloadText(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/modpwd.txt", myProxy, myWebProxy)
        If strModPwd = "" Then Return (False)
        Dim strAllLines() As String = Split(strModPwd, Environment.NewLine)
        'now go through this list and see if an item in the list contains the dns server
        Dim strTemp() As String
        Dim b As Integer
        Dim iTot = strAllLines.GetUpperBound(0)
        For a = 0 To iTot
            strTemp = strAllLines(a).Split(",")
            If strTemp.GetUpperBound(0) >= 3 Then
                nDNS = CInt(nDNSNew)
                ' Loops from 0 through nDNSNew, the highest index, so every adapter is compared.
                For b = 0 To nDNS
                    If Not dnsNew(b) Is Nothing Then
                        If dnsNew(b).ToLower.Contains(strTemp(3).ToLower.Trim) = True Then
                            orgName = strTemp(2)
                            Return (True)
                        End If
                    End If

                Next
            End If
        Next
        Return (False)
    End Function
    ''' <summary>
    ''' Strict DNS check: a line matches only when its trimmed, lowercased fourth field equals an
    ''' adapter's suffix exactly. The third field of the first matching line becomes orgName.
    ''' </summary>
    Private Function checkDNSAuthenticated() As Boolean
        ' this checks to see whether the dnssuffix is in the list 
        Dim a As Integer
        If garreriaCommon.strGARRERIAPath = "" Then setGARRERIAPathNew(frmMessage)
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining GARRERIA authentication information" & Environment.NewLine
        If strModPwd = "" Then strModPwd = garreriaCommon.downloadText(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/modpwd.txt", myProxy, myWebProxy)
        If strModPwd = "" Then Return (False)
        Dim strAllLines() As String = Split(strModPwd, Environment.NewLine)
        'now go through this list and see if an item in the list contains the dns server
        Dim strTemp() As String
        Dim b As Integer
        Dim iTot = strAllLines.GetUpperBound(0)
        For a = 0 To iTot
            strTemp = strAllLines(a).Split(",")
            If strTemp.GetUpperBound(0) >= 3 Then
                Dim nDNS As Integer
                nDNS = Me.nDNS
                ' Loops from 0 through nDNS, which includes the extra trailing slot left Nothing
                ' by getDNSSuffix; the Nothing test skips it.
                For b = 0 To nDNS
                    If Not dnsSuffix(b) Is Nothing Then
                        ' Blank adapter suffixes were stored as a single space, and the field is
                        ' trimmed, so a blank field can never equal them.
                        If strTemp(3).ToLower.Trim = dnsSuffix(b).ToLower Then
                            orgName = strTemp(2)
                            Return (True)
                        End If
                    End If

                Next
            End If
        Next
        Return (False)
    End Function
    ''' <summary>
    ''' Passes the cached external address and the password list text to garreriaWhois.checkIP and
    ''' returns its verdict. strModPwd is passed as it stands, even if still empty because no
    ''' earlier check has loaded it.
    ''' </summary>
    Private Function checkLicensedIPAddress() As Boolean
        cWhois = New garreriaWhois
        If IPAddress = "" Then
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Obtaining IP address" & Environment.NewLine
            IPAddress = garreriaCommon.getExternalIPAddress(myProxy, myWebProxy)
            strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " External IP address=" & IPAddress & Environment.NewLine
        End If
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Peforming query" & Environment.NewLine
        Dim boolVal As Boolean = cWhois.checkIP(IPAddress, strModPwd)
        strConnLog = strConnLog & Now.ToString("HH:mm:ss:fff") & " Query completed" & Environment.NewLine
        Return (boolVal)
    End Function
    ''' <summary>
    ''' Picks the server root. The first portal is accepted only if its home page contains
    ''' "Classroom Portal". Failing that, the second portal is accepted on any non-empty reply.
    ''' Otherwise the path falls back to the first portal. Exceptions are swallowed so the next
    ''' option is still tried. Each chosen path ends with "/", which is why callers append
    ''' "public/modules/..." directly.
    ''' </summary>
    Private Sub setGARRERIAPathNew(frmMsg As frmMessage)
        ' With no network, the path is left unchanged and the message form is never shown.
        If My.Computer.Network.IsAvailable = True Then
            frmMsg.Show()
            Try
                frmMsg.Label1.Text = "Connecting to portal-one.example ..."
                frmMsg.Label1.Refresh()
                Dim strTemp As String = garreriaCommon.downloadText("http://www.portal-one.example", myProxy, myWebProxy)
                If strTemp <> "" Then

                    If strTemp.Contains("Classroom Portal") Then
                        garreriaCommon.strGARRERIAPath = "http://www.portal-one.example/"

                        frmMsg.Hide()
                        Return

                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                frmMsg.Label1.Text = "Unable to connect to portal-one.example, connecting to portal-two.example ..."
                frmMsg.Label1.Refresh()
                If garreriaCommon.downloadText("http://www.portal-two.example", myProxy, myWebProxy) <> "" Then
                    garreriaCommon.strGARRERIAPath = "http://www.portal-two.example/"
                    frmMsg.Hide()
                    Return
                End If
            Catch ex As Exception

            End Try
            frmMsg.Hide()
            garreriaCommon.strGARRERIAPath = "http://www.portal-one.example/"


        End If
    End Sub
    ''' <summary>
    ''' Decides whether the selected application may start. Moderators, osfts users and anyone whose
    ''' authCode is already non-empty pass at once. Sections without authcode "yes" also pass.
    ''' Otherwise it tries validateIP, then prompts for a code. The entry is accepted as a student
    ''' code, then as a moderator password, before being rejected. Both run paths call this first.
    ''' </summary>
    Private Function checkStudentCode() As Boolean
        If boolModerator = True Or boolOSFTS = True Or frmAuthenticate.authCode <> "" Then Return (True)

        Dim authCodeNeed As String = modGARRERIAFileNames.searchIniItem(cmbApplications.Text, "authcode", "authcode", iniFile, False)
        If authCodeNeed = "yes" And studentCode = "" And boolModerator = False Then
            ' An authorised network or address fills authCode, so users on a recognised network
            ' never see the prompt.
            validateIP()
            If frmAuthenticate.authCode <> "" Then Return (True)
            frmAuthenticate.btnRequestCode.Enabled = True
            frmAuthenticate.Label1.Text = "Enter your student code you received from GARRERIA.  If you do not have a code, you can request one by clicking the button above or from the Help menu.  If you have a moderator password, then please enter it here."
            frmAuthenticate.TextBox1.Text = ""

            frmAuthenticate.TextBox1.Focus()
            frmAuthenticate.ShowDialog(Me)
            ' After the dialog closes, an empty authCode means no entry, and nothing is
            ' remembered.
            If frmAuthenticate.authCode = "" Then
                studentCode = ""
                Return (False)
            End If
            Dim aCodeString As String = garreriaCommon.checkAuthenticationCode(frmAuthenticate.authCode)
            If aCodeString = "" Then  'if this is the case, then we have a valid code
                studentCode = frmAuthenticate.authCode
                Return (True)
            End If
            'this is not a code, so first check to see if it is the moderator pwd
            If checkModeratorPassword(frmAuthenticate.authCode) = True Then
                frmAuthenticate.authCode = StrDup(3, "q") & "TdMp"
                Return (True)

            End If


            MsgBox(aCodeString)
            ' Clearing authCode makes the next attempt prompt again rather than reuse the rejected
            ' entry.
            frmAuthenticate.authCode = ""


            studentCode = ""
            Return (False)
        ElseIf authCodeNeed = "yes" And studentCode <> "" Then
            ' Copies the remembered code into authCode, which the launched program receives as its
            ' argument.
            frmAuthenticate.authCode = studentCode
            Return (True)
        Else
            Return (True)
        End If

    End Function

    ''' <summary>
    ''' Runs the selected section through FTP. It reads the section's lines: a subfolder line sets
    ''' the folder and temp path, a .exe line names the program, and file= lines add extra files. It
    ''' then downloads every listed file into the temp path and starts the program with authCode as
    ''' its command line.
    ''' </summary>
    Private Sub runApplicationFTP()
        If checkStudentCode() = False Then Return

        Dim msg As String
        Dim i As Integer
        Dim aList As ArrayList
        Dim subFolder As String = ""
        Dim execFullName As String = ""
        Dim aList2 As ArrayList = New ArrayList
        Dim nextFile As String

        aList = iniFile.Item(cmbApplications.Text)
        If aList Is Nothing Then Return

        For i = 0 To aList.Count - 1
            msg = aList(i)
            ' Tests are checked in this order, so a line containing "subfolder" is never treated
            ' as a program or file even if it also contains ".exe".
            If msg.ToLower.Contains("subfolder") Then
                subFolder = modGARRERIAFileNames.grabIniElement(msg)
                modGARRERIAFileNames.createTempPath(subFolder, strTempPath)
            ElseIf msg.ToLower.Contains(".exe") Then
                ' When several .exe lines exist, all are downloaded but only the last one is
                ' launched.
                execFullName = modGARRERIAFileNames.grabIniElement(msg)
                aList2.Add(execFullName)

                ' Any non-zero result from isRunning abandons the run before anything is
                ' downloaded.
                If isRunning(execFullName, boolModerator, boolOSFTS) <> 0 Then

                    Return

                End If
            ElseIf msg.ToLower.Contains("file=") Then

                aList2.Add(modGARRERIAFileNames.grabIniElement(msg))
            End If

        Next

        ' Both a file list and a program are required; otherwise the user is asked to choose
        ' again.
        If aList2.Count > 0 And execFullName <> "" Then

            modGARRERIAFileNames.boolStop = False
            modGARRERIAFileNames.boolExeDownloaded = False
            lblFileName.Visible = True
            ProgressBar1.Visible = True
            btnStop.Visible = True

            btnStop.Focus()
            Dim app As String
            Dim localFile As String
            Dim remoteFile As String
            i = 0
            'it appears that lots of problems cause this part to get hung up
            'when a military proxy server is used and it is not authenticating

            If modGARRERIAFileNames.boolStop = False Then
                For Each nextFile In aList2
                    i = i + 1
                    lblStatus.Text = "Downloading file .. " & nextFile
                    lblStatus.Refresh()
                    app = System.IO.Path.GetFileName(nextFile)

                    ' Only the file name is kept, so entries with subfolders are flattened. For
                    ' example, "bin/app.exe" becomes strTempPath & "\app.exe".
                    localFile = "\" & app
                    localFile = strTempPath & localFile.Replace("\\", "\")
                    remoteFile = "/public/modules/" & subFolder & "/" & nextFile

                    remoteFile = garreriaCommon.strGARRERIAPath & remoteFile.Replace("//", "/")
                    ' Only the label's Tag is updated here; the visible text is not changed in
                    ' this method.
                    lblFileName.Tag = "File " & i & " of " & aList2.Count.ToString
                    lblFileName.Refresh()
                    Try
                        downloadFileFTP(localFile, remoteFile)

                    Catch ex As Exception
                        MsgBox("Unable to download : " & localFile & ".  If the program does not launch, please go to www.portal-two.example or www.portal-one.example", MsgBoxStyle.Information)
                        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath)
                        ' A failed file is skipped and the rest continue. The program starts only
                        ' if its own file was fetched.
                        Continue For
                    End Try
                    If nextFile = execFullName Then modGARRERIAFileNames.boolExeDownloaded = True
                Next

                lblStatus.Text = "Executing application.."
                If modGARRERIAFileNames.boolExeDownloaded = True Then
                    Try
                        ' The program is started from the temp folder with authCode as its only
                        ' argument.
                        System.Diagnostics.Process.Start(strTempPath & "\" & IO.Path.GetFileName(execFullName), frmAuthenticate.authCode)
                    Catch ew As System.Net.WebException
                        MsgBox("Unable to run the application.  Please try again, or go to www.portal-two.example or www.portal-one.example", MsgBoxStyle.Information)
                        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath)
                    Catch ex As Exception
                        MsgBox("Unable to run the application.  Please try again, or go to www.portal-two.example or www.portal-one.example", MsgBoxStyle.Information)
                        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath)
                    End Try

                Else
                    MsgBox("Unable to run the application.  Please try again, or go to www.portal-two.example or www.portal-one.example", MsgBoxStyle.Information)
                End If
            End If

        Else
            ' Reached when the section has no program line or no files, or when the placeholder is
            ' selected.
            MsgBox("Please select one of the " & cmbApplications.Text.Replace(".", ""), MsgBoxStyle.OkOnly)


        End If
        ' Progress controls are hidden again whichever way the run ended, except after the early
        ' returns above.
        lblFileName.Visible = False
        ProgressBar1.Visible = False
        btnStop.Visible = False

        lblStatus.Text = ""
    End Sub
    ''' <summary>
    ''' Run button handler. After checkStudentCode, the launch is handed to runApplicationWebClient,
    ''' with the status and progress controls registered through setControls so that code can update
    ''' them. The window is minimised only when it reports success.
    ''' </summary>
    Private Sub cmdRunApplication_Click(sender As Object, e As EventArgs) Handles cmdRunApplication.Click

        If checkStudentCode() = False Then Return

        modGARRERIAFileNames.setControls(lblStatus, chkDownLoadAgain, lblFileName, btnStop, ProgressBar1)
        If runApplicationWebClient(frmAuthenticate.authCode, cmbApplications.Text, boolModerator, boolOSFTS, strTempPath) = True Then
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    Private Sub frmGARRERIAInstaller_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
    End Sub

    Private Sub frmGARRERIAInstaller_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim msg As String = Application.ProductName & Environment.NewLine & "(C) " & Now.Year.ToString & " " & Application.CompanyName
        msg = msg & Environment.NewLine & "Build Date: " & garreriaCommon.RetrieveLinkerTimestamp(Application.ExecutablePath).ToString("yyyy/MM/dd HH:mm:ss")
        msg = msg & Environment.NewLine & "Version: " & Application.ProductVersion
        msg = msg & Environment.NewLine & "Configuration received from " & garreriaCommon.strGARRERIAPath & Environment.NewLine

        msg = msg & Environment.NewLine & "This computer program is protected by copyright law and international treaties. Any reproduction or unauthorized distribution of this program or any portion of it is strictly prohibited"
        ' A local variable shadows the field, so opening About does not change the download
        ' folder.
        Dim strTempPath As String = String.Empty
        createTempPath("test", strTempPath)
        msg = msg & Environment.NewLine & "Temp Path: " & strTempPath
        MsgBox(msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Application.ProductName)
    End Sub

    Private Sub DownloadConfigurationInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadConfigurationInformationToolStripMenuItem.Click
        getModeratorInfo()
    End Sub

    ''' <summary>
    ''' Asks for a moderator password. If it is accepted, boolModerator is now True, so the
    ''' application list is reloaded and moderator sections appear. It then browses to the moderator
    ''' page, marks Label1 (Text and Tag) as moderator mode, and notifies the real-time server. The
    ''' request-code button is disabled only while the dialog is open.
    ''' </summary>
    Private Sub getModeratorInfo()

        ' Clearing authCode first means an empty value after the dialog can only mean nothing was
        ' entered.
        frmAuthenticate.authCode = ""
        frmAuthenticate.TextBox1.Text = ""
        frmAuthenticate.StartPosition = FormStartPosition.CenterParent
        frmAuthenticate.btnRequestCode.Enabled = False
        frmAuthenticate.Label1.Text = "Enter the moderator password you received from GARRERIA.  If you do not have a code, you should contact GARRERIA or send a Support Request from the Help menu."
        frmAuthenticate.ShowDialog(Me)
        Me.Focus()
        cmbApplications.Focus()
        frmAuthenticate.btnRequestCode.Enabled = True
        If frmAuthenticate.authCode = "" Then Return
        Dim authCode = frmAuthenticate.authCode
        ' checkModeratorPassword may already have shown its own message before this one appears.
        If checkModeratorPassword(authCode) = False Then
            MsgBox("Unable to authenticate.  Please enter either a valid moderator password.")
            frmAuthenticate.authCode = ""
            Return

        End If
        downloadConfigurationData()
        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/moderator_index.htm")

        Label1.Text = "Moderator Mode"
        ' The Tag keeps the base caption that SelectedIndexChanged restores or extends.
        Label1.Tag = Label1.Text
        Label1.BackColor = Color.DarkSlateGray

        ' Sends the password followed by the module's messageDelimiter, with the header
        ' "sm_moderator".
        sendMessageToRTServer(authCode & messageDelimiter & " ", "sm_moderator")
    End Sub
    ''' <summary>
    ''' Best-effort notification; every failure is swallowed. It downloads the client list and
    ''' requires the marker "RTCLIENTINIT". Starting from the second line, it takes the server from
    ''' the first line that has at least four '#'-separated fields. It then sends one message on
    ''' port 23566 and disconnects. Example: the line "a#srv#c#d" selects "srv".
    ''' </summary>
    Public Sub sendMessageToRTServer(ByVal msg As String, ByVal header As String)
        Try
            Dim strData As String = garreriaCommon.downloadText(garreriaCommon.strGARRERIAPath & "public/modules/garreriaRT/rtClientv4.txt", modGARRERIAFileNames.myProxy, modGARRERIAFileNames.myWebProxy)

            If strData.Contains("RTCLIENTINIT") Then
                Dim strLines() As String = Split(strData, Environment.NewLine)
                Dim i As Integer
                Dim nTot As Integer = UBound(strLines)
                Dim server As String = ""
                Dim strTemp() As String
                If nTot > 1 Then
                    For i = 1 To nTot
                        strTemp = Split(strLines(i), "#")

                        If UBound(strTemp) >= 3 Then
                            server = strTemp(1)

                            If server <> "" Then Exit For
                        End If
                    Next
                    If server <> "" Then
                        modClientSocket.connectToServer(server, 23566, msg, header, False)
                        modClientSocket.disConnectFromServer()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Accepts modPwd when some list line with at least three comma-separated fields has exactly
    ''' that text in its second field. On a match it sets the fixed authorised authCode and
    ''' boolModerator. It also sets boolOSFTS when the fourth field names a particular site, and
    ''' shows the fifth field as a message if it is not empty.
    ''' </summary>
    Public Function checkModeratorPassword(ByVal modPwd As String) As Boolean

        ' msg is always non-empty, so the If below always runs; it is also the text shown when the
        ' list cannot be loaded.
        Dim msg As String = "not true"

        If msg <> "" Then
            If strModPwd = "" Then
                strModPwd = garreriaCommon.downloadText(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/modpwd.txt", modGARRERIAFileNames.myProxy, modGARRERIAFileNames.myWebProxy)
            End If

            If strModPwd = "" Then
                MsgBox(msg, MsgBoxStyle.OkOnly)
                Return (False)
            End If
            ' A quick pre-check on the whole text: if the password appears nowhere, the user is
            ' told and the line scan is skipped.
            If strModPwd.Contains(modPwd) = False Then
                MsgBox("Unable to authenticate.  Please enter either a valid moderator password", MsgBoxStyle.OkOnly)
                Return (False)
            End If

            Dim strAllLines() As String = Split(strModPwd, Environment.NewLine)


            Dim j, k, m As Integer
            Dim strTemp() As String

            k = strAllLines.GetUpperBound(0)


            For j = 0 To k
                strTemp = Split(strAllLines(j), ",")
                m = strTemp.GetUpperBound(0)

                ' m is the highest field index, so m > 1 means at least three fields. The fourth
                ' and fifth fields are read only when they exist.
                If m > 1 Then

                    If modPwd = strTemp(1) Then
                        frmAuthenticate.authCode = StrDup(3, "q") & "TdMp"
                        boolModerator = True
                        If m >= 3 AndAlso strTemp(3).ToLower.Contains("homesite.example") Then boolOSFTS = True
                        If m >= 4 Then
                            If strTemp(4) <> "" Then
                                MessageBox.Show(strTemp(4), "GARRERIA Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                        Return (True)


                    End If
                End If

            Next

            ' The text contained the password, but not as an exact second field on any line, so no
            ' message is shown.
            Return (False)
        End If
        Return (False)

    End Function

    Private Sub TipsForTheIxveVikToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TipsForTheIxveVikToolStripMenuItem.Click
        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/usertip.htm")
    End Sub

    ''' <summary>
    ''' The home page depends on whether a moderator password has been accepted this session.
    ''' </summary>
    Private Sub GARRERIAHomePageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GARRERIAHomePageToolStripMenuItem.Click
        If boolModerator = False Then
            WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/student_index2009.htm")
        Else
            WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/moderator_index.htm")
        End If
    End Sub

    Private Sub SupportRequestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SupportRequestToolStripMenuItem.Click
        Dim msg As String = "Please send an email to support@helpdesk.example for help"
        MsgBox(msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Application.ProductName)
    End Sub

    Private Sub toolBtnLeftArrow_Click(sender As Object, e As EventArgs) Handles toolBtnLeftArrow.Click
        WebBrowser1.GoBack()
    End Sub

    Private Sub toolBtnRightArrow_Click(sender As Object, e As EventArgs) Handles toolBtnRightArrow.Click
        WebBrowser1.GoForward()
    End Sub

    Private Sub toolBtnRefresh_Click(sender As Object, e As EventArgs) Handles toolBtnRefresh.Click
        WebBrowser1.Refresh()
    End Sub

    Private Sub toolBtnStop_Click(sender As Object, e As EventArgs) Handles toolBtnStop.Click
        WebBrowser1.Stop()

    End Sub

    ''' <summary>
    ''' Fixed external site, independent of the located server path.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        WebBrowser1.Navigate("http://www.homesite.example")
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/usertip.htm")
    End Sub

    ''' <summary>
    ''' Same choice of page as the home-page menu item.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        If boolModerator = False Then
            WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/student_index2009.htm")
        Else
            WebBrowser1.Navigate(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/moderator_index.htm")

        End If
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        ' Raises the shared stop flag; runApplicationFTP clears it again before each run.
        boolStop = True
    End Sub

    Private Sub RequestStudentPasswordToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RequestStudentPasswordToolStripMenuItem.Click
        requestCode()
    End Sub

    ''' <summary>
    ''' Fixed address on the first portal, used even when the second portal was selected.
    ''' </summary>
    Sub requestCode()
        WebBrowser1.Navigate("http://www.portal-one.example/public/modules/ixvevik/webpage/studentcode.htm")
    End Sub

    ''' <summary>
    ''' Diagnostic download using WebClient's default proxy behaviour. It overwrites the shared
    ''' strTempPath with the "test" folder.
    ''' </summary>
    Private Sub TestDownloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestDownloadToolStripMenuItem.Click
        Dim webLocalClient As New WebClient
        createTempPath("test", strTempPath)
        If Not strTempPath.EndsWith("\") Then strTempPath = strTempPath & "\"
        Dim strDestination As String = strTempPath & "garreriaOpay_12Aug2008.exe"
        Try
            webLocalClient.DownloadFile(New Uri("http://www.portal-one.example/public/modules/modsystemmanager/garreriaOpay_12Aug2008.exe"), strDestination)

            MsgBox("Download complete of " & strDestination)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same test, but with the system proxy set explicitly. The success message appears only when
    ''' the download did not throw.
    ''' </summary>
    Private Sub TestDownloadWithProxyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestDownloadWithProxyToolStripMenuItem.Click
        Dim webLocalClient As New WebClient
        webLocalClient.Proxy = WebRequest.GetSystemWebProxy
        createTempPath("test", strTempPath)
        If Not strTempPath.EndsWith("\") Then strTempPath = strTempPath & "\"
        Dim strDestination As String = strTempPath & "garreriaOpay_12Aug2008.exe"
        Try

            webLocalClient.DownloadFile(New Uri("http://www.portal-one.example/public/modules/modsystemmanager/garreriaOpay_12Aug2008.exe"), strDestination)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
            Return
        End Try

        MsgBox("Download complete of " & strDestination)

    End Sub
    ''' <summary>
    ''' Same test through a proxy address typed by the user. Local addresses bypass that proxy, and
    ''' the logged-on user's credentials are sent. Cancelling or leaving the box empty does nothing.
    ''' </summary>
    Private Sub TestDownloadWithUserProxyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestDownloadWithUserProxyToolStripMenuItem.Click
        Dim webLocalClient As New WebClient
        Dim strProxy As String = InputBox("Please enter the IP address of the proxy server")
        If strProxy = "" Then Return
        Dim strDestination As String
        Try
            ' An invalid address makes the constructor throw, and the Catch reports it like any
            ' download error.
            Dim iProxy = New WebProxy(strProxy, True)
            iProxy.Credentials = CredentialCache.DefaultCredentials

            webLocalClient.Proxy = iProxy
            createTempPath("test", strTempPath)
            If Not strTempPath.EndsWith("\") Then strTempPath = strTempPath & "\"
            strDestination = strTempPath & "garreriaOpay_12Aug2008.exe"
            webLocalClient.DownloadFile(New Uri("http://www.portal-one.example/public/modules/modsystemmanager/garreriaOpay_12Aug2008.exe"), strDestination)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
            Return
        End Try
        MsgBox("Download complete of " & strDestination)

    End Sub

    ''' <summary>
    ''' Choosing moderator mode opens the password dialog at once. On success the student option is
    ''' disabled, since moderator mode cannot be left this session. On failure the student option is
    ''' checked again.
    ''' </summary>
    Private Sub rdModerator_CheckedChanged(sender As Object, e As EventArgs) Handles rdModerator.CheckedChanged
        If rdModerator.Checked = True Then
            getModeratorInfo()
            If boolModerator = True Then
                rdStudent.Enabled = False
            Else
                rdStudent.Checked = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Toggles between the system proxy and an explicit default-credential proxy, based on the
    ''' menu's state before the click, and saves the choice for the next start. Each branch clears
    ''' the other proxy, because downloads use myProxy whenever it is set.
    ''' </summary>
    Private Sub UseIEProxyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UseIEProxyToolStripMenuItem.Click
        If UseIEProxyToolStripMenuItem.Checked = False Then

            My.Settings.IEProxy = True
            My.Settings.Save()

            myWebProxy = WebRequest.GetSystemWebProxy
            modGARRERIAFileNames.myProxy = Nothing
            UseIEProxyToolStripMenuItem.Checked = True
        Else
            My.Settings.IEProxy = False
            My.Settings.Save()
            modGARRERIAFileNames.myProxy = New WebProxy
            modGARRERIAFileNames.myProxy.UseDefaultCredentials = True
            myWebProxy = Nothing
            UseIEProxyToolStripMenuItem.Checked = False


        End If
    End Sub

    ''' <summary>
    ''' Records each adapter's DNS suffix, lowercased and trimmed, for checkDNSAuthenticated.
    ''' </summary>
    Private Sub getDNSSuffix()
        ' Declare an IPGlobalProperties object . 
        Dim computerProperties As System.Net.NetworkInformation.IPGlobalProperties = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties()
        Dim nics As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()

        If nics Is Nothing OrElse nics.Length < 1 Then
            nDNS = 0
        Else

            nDNS = nics.Count
            ' ReDim with nDNS allocates nDNS + 1 slots, so the last slot stays Nothing; the
            ' checking loop skips it.
            ReDim dnsSuffix(nDNS)
            Dim i As Integer = 0

            For Each adapter As System.Net.NetworkInformation.NetworkInterface In nics

                dnsSuffix(i) = adapter.GetIPProperties.DnsSuffix.ToLower.Trim
                If dnsSuffix(i) Is Nothing Then dnsSuffix(i) = " "
                ' Blank suffixes become a single space, which can never equal a trimmed list
                ' field, so adapters without a suffix never match.
                If dnsSuffix(i) = "" Then dnsSuffix(i) = " "
                i = i + 1

            Next
        End If
    End Sub
    ''' <summary>
    ''' Records raw adapter suffixes for checkDNSAuthenticatedNew. nDNSNew is set to the highest
    ''' index, not the count.
    ''' </summary>
    Private Sub getDnsSuffixNew()
        Dim nics As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        nDNSNew = nics.Count - 1
        ReDim dnsNew(nDNSNew)
        Dim i As Integer = 0

        For Each adapter As System.Net.NetworkInformation.NetworkInterface In nics
            Dim properties As System.Net.NetworkInformation.IPInterfaceProperties = adapter.GetIPProperties()
            dnsNew(i) = properties.DnsSuffix
            i = i + 1
        Next

    End Sub

    Private Sub ConnectionLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConnectionLogToolStripMenuItem.Click
        ' Mono leaves a form that was shown and hidden before unusable as a dialog, so the log gets
        ' a window of its own.
        Dim frmLog As New frmMessage
        ' The accumulated log text is shown as the label's text.
        frmLog.Label1.Text = strConnLog
        frmLog.ShowDialog()
    End Sub

    Private Sub ReloadFileNamesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReloadFileNamesToolStripMenuItem.Click
        ' Reloads the list through the streaming reader directly, without trying readIniFile
        ' first.
        readIniFileWebClient(garreriaCommon.strGARRERIAPath & "public/modules/ixveVik/ixveVik2009.txt")
    End Sub

End Class
