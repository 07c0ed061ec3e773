Imports System.IO
Imports Microsoft.Win32
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net
''' <summary>
''' Shared helpers for the application: number formats and message delimiters, proxy-aware web
''' downloads with a system-proxy retry, culture-aware number parsing, grid and control setup,
''' colour helpers for pie charts, and expiry checks for access and session codes.
''' </summary>
Module garreriaCommon
    ''' <summary>
    ''' Custom .NET numeric format strings: the "#" placeholders group thousands with the culture's
    ''' separator, and the trailing "0"s force exactly four, two or zero decimal places, so 1234.5
    ''' becomes "1,234.5000", "1,234.50" or "1,235".
    ''' </summary>
    Public Const strFourDecimal As String = "###,###,###,##0.0000"
    Public Const strTwoDecimal As String = "###,###,###,##0.00"
    Public Const strZeroDecimal As String = "###,###,###,##0"
    ''' <summary>
    ''' Chr(28) through Chr(31) are the ASCII file, group, record and unit separator control
    ''' characters, which are unlikely to appear in ordinary text and so can frame messages and
    ''' quoted fields.
    ''' </summary>
    Public Const messageDelimiter As String = Chr(28)
    Public Const messageStart As String = Chr(29)
    Public Const messageEnd As String = Chr(30)
    Public Const quoteDelimiter As String = Chr(31)
    Public Const fontDelimiter As String = "|"
    Public serverCultureName As String
    ''' <summary>
    ''' When this is set, myToDouble, myToLong, myToSingle and myToInteger parse with this culture;
    ''' when it is Nothing they fall back to VB's IsNumeric and CDbl, CLng, CSng or CInt under the
    ''' current culture.
    ''' </summary>
    Public serverCultureInfo As Globalization.CultureInfo
    Public Const boolRespectCulture As Boolean = True
    ''' <summary>
    ''' Base site address ending in "/"; setGARRERIAPath assigns it.
    ''' </summary>
    Public strGARRERIAPath As String

#Region "Interne"

    ''' <summary>
    ''' Ten three-character groups filled by initializeCodes; checkAuthenticationCode treats the
    ''' index of the group that contains a character as that character's decimal digit.
    ''' </summary>
    Dim strNum(9) As String
#End Region
    ''' <summary>
    ''' An empty result, whether from an error or an empty page, triggers one retry through the
    ''' system proxy with no explicit WebProxy. The parameters are ByVal, so the caller's proxy
    ''' variables are not changed.
    ''' </summary>
    Public Function GetPage(pageUrl As String, myProxy As System.Net.WebProxy, myWebProxy As System.Net.IWebProxy) As String
        Dim strOutput As String
        strOutput = GetPageA(pageUrl, myProxy, myWebProxy)
        If strOutput = "" Then
            myProxy = Nothing
            myWebProxy = WebRequest.GetSystemWebProxy
            strOutput = GetPageA(pageUrl, myProxy, myWebProxy)
        End If
        GetPage = strOutput
    End Function
    ''' <summary>
    ''' Proxy precedence is the explicit WebProxy, then the IWebProxy, then a new WebProxy using the
    ''' default credentials. Any exception is swallowed and yields "", which is the failure signal
    ''' GetPage checks.
    ''' </summary>
    Private Function GetPageA(pageUrl As String, Optional myProxy As System.Net.WebProxy = Nothing, Optional myWebProxy As System.Net.IWebProxy = Nothing) As String
        Dim strWeb As String = ""

        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(pageUrl), HttpWebRequest)
            If myProxy IsNot Nothing Then
                request.Proxy = myProxy
            ElseIf myWebProxy IsNot Nothing Then
                request.Proxy = myWebProxy
            Else
                myProxy = New Net.WebProxy
                myProxy.UseDefaultCredentials = True
                request.Proxy = myProxy
            End If
            Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            Using reader As New StreamReader(response.GetResponseStream())
                strWeb = reader.ReadToEnd()
            End Using
        Catch ex As Exception

        End Try
        GetPageA = strWeb

    End Function
    ''' <summary>
    ''' Null-safe ToString: Nothing gives "" instead of a NullReferenceException, so callers can
    ''' compare the result directly.
    ''' </summary>
    Public Function myToString(ByVal xData As Object) As String
        If xData Is Nothing Then
            Return ""
        Else
            Return xData.ToString
        End If
    End Function
    ''' <summary>
    ''' Does a reverse DNS lookup on the IPv4 address from getLocalIPAddress; any lookup failure
    ''' gives "".
    ''' </summary>
    Public Function getHostName() As String
        Dim strOutput As String
        Try
            strOutput = System.Net.Dns.GetHostEntry(getLocalIPAddress()).HostName
        Catch
            strOutput = ""
        End Try
        getHostName = strOutput
    End Function
    Public Function getDomainName() As String
        Dim xProps As System.Net.NetworkInformation.IPGlobalProperties
        xProps = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties
        getDomainName = xProps.DomainName
    End Function
    ''' <summary>
    ''' Measures each item's text in the combo's font and sets the width to the widest measurement
    ''' plus 25 pixels. A null combo or an empty item list leaves the width unchanged.
    ''' </summary>
    Public Sub autoSizeComboBox(ByVal cmb As ComboBox)
        If cmb Is Nothing Then Exit Sub
        If cmb.Items.Count = 0 Then Exit Sub
        Dim itemCount As Integer
        Dim maxWidth As Integer
        Dim width As Integer
        itemCount = cmb.Items.Count
        maxWidth = 0
        Dim objGraphics As Graphics = cmb.CreateGraphics()
        For i As Integer = 0 To itemCount - 1
            width =
                CType(objGraphics.MeasureString(CStr(cmb.Items(i)), cmb.Font).Width,
                      Integer)
            If width > maxWidth Then
                maxWidth = width
            End If
        Next i
        objGraphics.Dispose()
        cmb.Width = maxWidth + 25

    End Sub
    ''' <summary>
    ''' Returns the length of the longest common subsequence of the two strings' characters, where
    ''' matches need not be contiguous. length(i, j) holds the answer for the first i characters of
    ''' the longer string and the first j of the shorter. For example, "ABCB" and "BDCAB" give 3 (B,
    ''' C, B). An empty input gives 0. Only the length is returned; the direction table is filled
    ''' but not read here.
    ''' </summary>
    Public Function LCS(str1 As String, str2 As String) As Single
        Dim i, j As Integer
        Dim lenShort, lenLong As Integer
        Dim shortString, longString As String()
        Dim len1, len2 As Integer
        len1 = str1.Length
        len2 = str2.Length
        lenShort = Math.Min(len1, len2)
        lenLong = Math.Max(len1, len2)
        ' Each string is copied into an array of one-character strings. Row and column 0 of the
        ' tables stay 0 as the base case, which is why the loops start at 1.
        ReDim shortString(lenLong)
        ReDim longString(lenLong)
        Dim length(lenLong, lenLong) As Integer
        Dim direction(lenLong, lenLong) As Integer
        If len1 > len2 Then
            For i = 0 To len1 - 1
                longString(i) = str1.Chars(i)
            Next
            For i = 0 To len2 - 1
                shortString(i) = str2.Chars(i)
            Next
        Else

            For i = 0 To len2 - 1
                longString(i) = str2.Chars(i)
            Next
            For i = 0 To len1 - 1
                shortString(i) = str1.Chars(i)
            Next
        End If

        For i = 1 To lenLong
            For j = 1 To lenShort
                If longString(i - 1) = shortString(j - 1) Then
                    length(i, j) = length(i - 1, j - 1) + 1
                    direction(i, j) = 1 'Go Diagonal
                Else
                    ' On a tie the value from the previous row (direction 2) wins over the
                    ' previous column (direction 3).
                    If (length(i - 1, j) >= length(i, j - 1)) Then
                        length(i, j) = length(i - 1, j)
                        direction(i, j) = 2
                    Else
                        length(i, j) = length(i, j - 1)
                        direction(i, j) = 3
                    End If
                End If
            Next
        Next
        LCS = length(lenLong, lenShort)
    End Function
    ''' <summary>
    ''' The first GetClipboardContent call only checks that there is a selection. Content is taken
    ''' again after the copy mode is set, so the copied text includes the header row.
    ''' </summary>
    Public Sub grdCopySelection(DataGridView1 As DataGridView)
        Dim d As DataObject = DataGridView1.GetClipboardContent
        If d IsNot Nothing Then
            DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            Clipboard.Clear()
            Clipboard.SetDataObject(DataGridView1.GetClipboardContent())
        End If
    End Sub
    ''' <summary>
    ''' Same as grdCopySelection, but it selects every cell first, so the user's current selection
    ''' is replaced.
    ''' </summary>
    Public Sub grdCopyAll(DataGridView1 As DataGridView)
        DataGridView1.SelectAll()
        Dim d As DataObject = DataGridView1.GetClipboardContent
        If d IsNot Nothing Then
            DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            Clipboard.Clear()
            Clipboard.SetDataObject(DataGridView1.GetClipboardContent())
        End If
    End Sub

    ''' <summary>
    ''' Refresh repaints the label immediately, so the new text and colours show even while a long
    ''' operation holds the UI thread.
    ''' </summary>
    Public Sub setlabeltext(lbl As Label, strText As String, backColor As Color, foreColor As Color)
        lbl.Text = strText
        lbl.BackColor = backColor
        lbl.ForeColor = foreColor
        lbl.Refresh()
    End Sub
    ''' <summary>
    ''' On failure it retries once through the system default proxy, mirroring GetPage. It returns
    ''' True only if one of the two attempts completed.
    ''' </summary>
    Public Function downLoadFile(strAddress As String, saveName As String, Optional proxy As Net.WebProxy = Nothing, Optional myWebProxy As IWebProxy = Nothing) As Boolean
        Dim boolOK As Boolean
        boolOK = downLoadFileA(strAddress, saveName, proxy, myWebProxy)
        If Not boolOK Then
            ' Get the system default proxy based on your web.config or proxy server on your computer 
            proxy = Nothing
            myWebProxy = WebRequest.GetSystemWebProxy
            boolOK = downLoadFileA(strAddress, saveName, proxy, myWebProxy)
        End If

        downLoadFile = boolOK
    End Function
    Private Function downLoadFileA(strAddress As String, saveName As String, Optional proxy As Net.WebProxy = Nothing, Optional myWebProxy As IWebProxy = Nothing) As Boolean
        Dim wc As New Net.WebClient
        ' With no network connection it returns False at once, without touching the proxy settings
        ' or the target file.
        If My.Computer.Network.IsAvailable = False Then
            Return False
        End If
        Try
            ' With neither proxy given, a WebProxy with default credentials is used; otherwise the
            ' explicit WebProxy takes priority over the IWebProxy.
            If proxy Is Nothing And myWebProxy Is Nothing Then
                Dim wp As New Net.WebProxy
                wp.UseDefaultCredentials = True
                wc.Proxy = wp
            ElseIf proxy IsNot Nothing Then
                wc.Proxy = proxy
            ElseIf myWebProxy IsNot Nothing Then
                wc.Proxy = myWebProxy
            End If

            wc.DownloadFile(strAddress, saveName)
            wc.Dispose()
            downLoadFileA = True
        Catch ex As Exception
            wc.Dispose()
            downLoadFileA = False
        End Try

    End Function
    ''' <summary>
    ''' Returns the body as text. An empty result is retried once through the system proxy, so a
    ''' genuinely empty page also costs a second request.
    ''' </summary>
    Public Function downloadText(strAddress As String, myProxy As WebProxy, myWebProxy As IWebProxy) As String
        Dim strPage As String
        strPage = downloadTextFileA(strAddress, myProxy, myWebProxy)
        If strPage = "" Then
            myProxy = Nothing
            myWebProxy = WebRequest.GetSystemWebProxy
            strPage = downloadTextFileA(strAddress, myProxy, myWebProxy)
        End If
        downloadText = strPage
    End Function
    Private Function downloadTextFileA(strAddress As String, Optional myProxy As WebProxy = Nothing, Optional myWebProxy As IWebProxy = Nothing) As String
        Dim wc As New MyWebClient
        ' A two-second timeout keeps an unreachable host from blocking the caller for long. This
        ' matters because setGARRERIAPath can make up to four such calls in a row.
        wc.timeOutMilliSec = 2000
        Try
            If myProxy IsNot Nothing Then
                wc.Proxy = myProxy
            ElseIf myWebProxy IsNot Nothing Then
                wc.Proxy = myWebProxy
            Else
                myProxy = New WebProxy
                myProxy.UseDefaultCredentials = True
                wc.Proxy = myProxy
            End If
            ' The bytes are always decoded as UTF-8, whatever charset the server declares.
            Dim output As String = System.Text.Encoding.UTF8.GetString(wc.DownloadData(strAddress))
            wc.Dispose()
            downloadTextFileA = output
        Catch ex As Exception
            wc.Dispose()
            downloadTextFileA = ""
        End Try

    End Function
    ''' <summary>
    ''' Navigates to the text typed in the combo and adds it to the combo's list if it is not
    ''' already there. An empty text does nothing, and any navigation error is swallowed.
    ''' </summary>
    Public Sub navigateBrowser(wBrowser As WebBrowser, toolCmbURL As ToolStripComboBox)
        Dim strURL As String
        strURL = toolCmbURL.Text
        If strURL = "" Then Exit Sub
        Try
            wBrowser.Navigate(strURL)
            Dim i As Integer
            For i = 0 To toolCmbURL.Items.Count - 1
                If toolCmbURL.Items(i).ToString = strURL Then Exit For
            Next
            ' When no item matches, the For loop finishes with i equal to Items.Count; an Exit For
            ' on a match leaves i smaller, so only new URLs are added.
            If i = toolCmbURL.Items.Count Then toolCmbURL.Items.Add(strURL)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Parsing with NumberStyles.Any accepts thousands separators, currency symbols, exponents and
    ''' parentheses for negatives in serverCultureInfo's format. For a culture that uses "," as the
    ''' decimal mark, "1.234,5" gives 1234.5. Nothing or unparseable input gives 0, so 0 cannot be
    ''' told apart from a failure.
    ''' </summary>
    Public Function myToDouble(ByVal xData As Object) As Double
        If xData Is Nothing Then
            myToDouble = 0.0#
            Exit Function
        End If
        If serverCultureInfo IsNot Nothing Then
            Dim xNumber As Double
            If Double.TryParse(xData, Globalization.NumberStyles.Any, serverCultureInfo, xNumber) Then
                myToDouble = xNumber
            Else
                myToDouble = 0.0#
            End If
        Else
            If IsNumeric(xData) Then
                myToDouble = CDbl(xData)
            Else
                myToDouble = 0.0#
            End If
        End If
    End Function
    ''' <summary>
    ''' On the culture path a decimal point is allowed only when the fraction is zero: "12.0" gives
    ''' 12, but "12.5" fails and gives 0. On the fallback path CLng rounds half to even, so "12.5"
    ''' gives 12 and "13.5" gives 14.
    ''' </summary>
    Public Function myToLong(ByVal xData As Object) As Long
        If xData Is Nothing Then
            myToLong = 0
            Exit Function
        End If
        If serverCultureInfo IsNot Nothing Then
            Dim xNumber As Long
            If Long.TryParse(xData, Globalization.NumberStyles.Any, serverCultureInfo, xNumber) Then
                myToLong = xNumber
            Else
                myToLong = 0
            End If
        Else
            If IsNumeric(xData) Then
                myToLong = CLng(xData)
            Else
                myToLong = 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rules as myToDouble, parsed at Single precision.
    ''' </summary>
    Public Function myToSingle(ByVal xData As Object) As Single
        If xData Is Nothing Then
            myToSingle = 0.0!
            Exit Function
        End If
        If serverCultureInfo IsNot Nothing Then
            Dim xNumber As Single
            If Single.TryParse(xData, Globalization.NumberStyles.Any, serverCultureInfo, xNumber) Then
                myToSingle = xNumber
            Else
                myToSingle = 0.0!
            End If
        Else
            If IsNumeric(xData) Then
                myToSingle = CSng(xData)
            Else
                myToSingle = 0.0!
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rules as myToLong for Integer. On the culture path, a value outside the Integer range
    ''' makes TryParse fail and returns 0.
    ''' </summary>
    Public Function myToInteger(ByVal xData As Object) As Integer
        If xData Is Nothing Then
            myToInteger = 0
            Exit Function
        End If
        If serverCultureInfo IsNot Nothing Then
            Dim xNumber As Integer
            If Integer.TryParse(xData, Globalization.NumberStyles.Any, serverCultureInfo, xNumber) Then
                myToInteger = xNumber
            Else
                myToInteger = 0
            End If
        Else
            If IsNumeric(xData) Then
                myToInteger = CInt(xData)
            Else
                myToInteger = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Only "no" in any letter case maps to "no"; everything else, including Nothing and "", maps
    ''' to "yes".
    ''' </summary>
    Public Function setNoYes(ByVal xData As Object) As String
        If myToString(xData).ToLower = "no" Then
            setNoYes = "no"
        Else
            setNoYes = "yes"
        End If
    End Function
    ''' <summary>
    ''' Boolean form of setNoYes: only "no" in any case gives False, and Nothing or "" gives True.
    ''' </summary>
    Public Function setTrueFalse(ByVal xData As Object) As Boolean
        If myToString(xData).ToLower = "no" Then
            setTrueFalse = False
        Else
            setTrueFalse = True
        End If
    End Function
    ''' <summary>
    ''' Reads the first 2048 bytes of a PE executable. The Int32 at offset 60 is the position of the
    ''' PE header, and the Int32 8 bytes past it is the link time in seconds since the Unix epoch. A
    ''' PE header beyond the buffer makes BitConverter throw.
    ''' </summary>
    Public Function RetrieveLinkerTimestamp(ByVal filePath As String) As DateTime
        Const c_PeHeaderOffset As Integer = 60
        Const c_LinkerTimestampOffset As Integer = 8
        Dim b As Byte() = New Byte(2047) {}
        Dim s As Stream = Nothing
        Try
            s = New FileStream(filePath, FileMode.Open, FileAccess.Read)
            s.Read(b, 0, 2048)
        Finally
            If s IsNot Nothing Then s.Close()
        End Try
        Dim i As Integer = BitConverter.ToInt32(b, c_PeHeaderOffset)
        Dim SecondsSince1970 As Integer = BitConverter.ToInt32(b, i + c_LinkerTimestampOffset)
        Dim dt As New DateTime(1970, 1, 1, 0, 0, 0)
        dt = dt.AddSeconds(SecondsSince1970)
        ' Converts the UTC link time to local time by adding only the whole-hour part of the
        ' current UTC offset.
        dt = dt.AddHours(TimeZone.CurrentTimeZone.GetUtcOffset(dt).Hours)
        Return dt
    End Function
    ''' <summary>
    ''' Sets the grid up for read-only display: no adding, deleting, editing or row resizing,
    ''' centred unwrapped cells, and columns and rows sized to the displayed cells. The caller
    ''' chooses whether row headers show.
    ''' </summary>
    Public Sub initializeDataGridView(DataGrid1 As DataGridView, boolRowHeaders As Boolean)
        With DataGrid1
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .ReadOnly = True
            .AllowUserToDeleteRows = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .BackgroundColor = System.Drawing.Color.LightYellow
            .RowHeadersVisible = boolRowHeaders
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            .ScrollBars = ScrollBars.Both
            .RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowsDefaultCellStyle.WrapMode = DataGridViewTriState.False
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders)
        End With
    End Sub
    ''' <summary>
    ''' Probes the primary site and then the secondary site with downloadText, using the myProxy and
    ''' myWebProxy values. The first non-empty response sets strGARRERIAPath; if both fail it falls
    ''' back to the primary address. Without a network it returns before showing the form and leaves
    ''' the path as it was.
    ''' </summary>
    Public Sub setGARRERIAPath(frmMsg As frmMessage)
        If Not My.Computer.Network.IsAvailable Then Exit Sub
        frmMsg.Show()
        Try
            frmMsg.Label1.Text = "Connecting to primary.example ..."
            frmMsg.Label1.Refresh()
            If downloadText("http://www.primary.example", myProxy, myWebProxy) <> "" Then
                strGARRERIAPath = "http://www.primary.example/"
                frmMsg.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            frmMsg.Label1.Text = "Unable to connect to primary.example, connecting to secondary.example ..."
            frmMsg.Label1.Refresh()
            If downloadText("http://www.secondary.example", myProxy, myWebProxy) <> "" Then
                strGARRERIAPath = "http://www.secondary.example/"
                frmMsg.Hide()
                Exit Sub
            End If
        Catch
        End Try
        frmMsg.Hide()
        strGARRERIAPath = "http://www.primary.example/"

    End Sub
    ''' <summary>
    ''' Splits off a token: it returns the text before the first occurrence of zChr and removes that
    ''' text and the delimiter from zTxt, which is ByRef. For example, with zTxt "a,b,c" and zChr
    ''' ",", it returns "a" and leaves zTxt as "b,c". If zChr is not found, it returns the whole
    ''' text and leaves zTxt unchanged.
    ''' </summary>
    Public Function StripToChar(ByRef zTxt As String, ByVal zChr As String) As String
        Dim sRet As String
        Dim zLen As Integer
        Dim zPtr As Integer
        zLen = Len(zChr)
        zPtr = InStr(zTxt, zChr)
        If zPtr = 0 Then
            sRet = zTxt
        ElseIf zPtr = 1 Then
            sRet = ""
            zTxt = Mid$(zTxt, zLen + 1)
        Else
            sRet = Left$(zTxt, zPtr - 1)
            ' When the delimiter ends the text, as in "ab,", nothing remains after it, so zTxt
            ' becomes "".
            If (zPtr + zLen - 1) >= Len(zTxt) Then
                zTxt = ""
            Else
                zTxt = Right$(zTxt, Len(zTxt) - (zPtr + zLen - 1))
            End If
        End If
        StripToChar = sRet
    End Function
    ''' <summary>
    ''' If Date.Parse throws, the function value is never assigned and the caller gets the default
    ''' Date value with no error.
    ''' </summary>
    Public Function myCDate(strDate As String, cInfo As Globalization.CultureInfo) As Date
        Try
            myCDate = Date.Parse(strDate, cInfo)
        Catch ex As Exception

        End Try
    End Function
    Public Function myIsDate(strDate As String, cInfo As Globalization.CultureInfo) As Boolean
        Try
            Dim dtParsed As Date
            ' TryParse does not throw on bad text, so any format the culture cannot read simply
            ' returns False.
            If Date.TryParse(strDate, cInfo, Globalization.DateTimeStyles.None, dtParsed) Then
                myIsDate = True
            Else
                myIsDate = False
            End If
        Catch ex As Exception
            myIsDate = False
        End Try
    End Function
    ''' <summary>
    ''' Palette used by getPieColor; it is built on first use and grows as higher indices are
    ''' requested.
    ''' </summary>
    Private pieColors As ArrayList
    ''' <summary>
    ''' Adds 26 named colours (Yellow appears twice), then appends the complement of each one,
    ''' giving 52 entries with the complements starting at index 26.
    ''' </summary>
    Public Sub setPieColors()
        pieColors = New ArrayList()
        pieColors.Add(Color.BlueViolet)
        pieColors.Add(Color.LawnGreen)
        pieColors.Add(Color.LightBlue)
        pieColors.Add(Color.Yellow)
        pieColors.Add(Color.DeepPink)
        pieColors.Add(Color.Cyan)
        pieColors.Add(Color.MediumOrchid)
        pieColors.Add(Color.MediumSlateBlue)
        pieColors.Add(Color.Gold)
        pieColors.Add(Color.Crimson)
        pieColors.Add(Color.Coral)
        pieColors.Add(Color.SeaGreen)
        pieColors.Add(Color.IndianRed)
        pieColors.Add(Color.Olive)
        pieColors.Add(Color.Magenta)
        pieColors.Add(Color.Orange)
        pieColors.Add(Color.Teal)
        pieColors.Add(Color.MediumSeaGreen)
        pieColors.Add(Color.Tomato)
        pieColors.Add(Color.RoyalBlue)
        pieColors.Add(Color.OrangeRed)
        pieColors.Add(Color.Sienna)
        pieColors.Add(Color.Yellow)
        pieColors.Add(Color.MediumVioletRed)
        pieColors.Add(Color.LightSeaGreen)
        pieColors.Add(Color.Salmon)
        Dim pieColors2 As New ArrayList
        For Each clr0 As Color In pieColors
            pieColors2.Add(getComplementaryColor(clr0))
        Next
        For Each CLR As Color In pieColors2
            pieColors.Add(CLR)
        Next
        pieColors2 = Nothing

    End Sub
    ''' <summary>
    ''' Adds d to each channel. A channel that would pass 255 becomes 255: with R = 250 and d = 10,
    ''' R becomes 255. The result is fully opaque, so the input's alpha is dropped.
    ''' </summary>
    Public Function getLightColor(c As Color, d As Byte) As Color
        Dim intRed As Byte = 255
        Dim intGreen As Byte = 255
        Dim intBlue As Byte = 255
        If CInt(c.R) + d <= 255 Then
            intRed = c.R + d
        End If
        If CInt(c.G) + d <= 255 Then intGreen = c.G + d
        If CInt(c.B) + d <= 255 Then
            intBlue = c.B + d
        End If

        getLightColor = Color.FromArgb(intRed, intGreen, intBlue)
    End Function
    ''' <summary>
    ''' Subtracts d from each channel, and a channel not greater than d becomes 0: with G = 8 and d
    ''' = 10, G becomes 0. The result is opaque.
    ''' </summary>
    Public Function getDarkColor(c As Color, d As Byte) As Color
        Dim intRed As Byte = 0
        Dim intGreen As Byte = 0
        Dim intBlue As Byte = 0
        If c.R > d Then intRed = c.R - d
        If c.G > d Then intGreen = c.G - d
        If c.B > d Then intBlue = c.B - d

        getDarkColor = Color.FromArgb(intRed, intGreen, intBlue)
    End Function
    ''' <summary>
    ''' Inverts each channel, so (255, 0, 0) red becomes (0, 255, 255) cyan. The result is opaque.
    ''' </summary>
    Public Function getComplementaryColor(clr As Color) As Color
        Dim r As Byte = clr.R
        Dim g As Byte = clr.G
        Dim b As Byte = clr.B
        getComplementaryColor = Color.FromArgb(255 - r, 255 - g, 255 - b)
    End Function

    ''' <summary>
    ''' Returns the colour at index iColor and grows the palette when needed. It first appends
    ''' KnownColor values not already present, then an RGB grid in steps of 5. Contains relies on
    ''' Color equality, which treats a named colour and an ARGB-built colour with the same channels
    ''' as different.
    ''' </summary>
    Public Function getPieColor(iColor As Integer) As Color
        If pieColors Is Nothing Then setPieColors()

        If iColor > pieColors.Count - 1 Then
            For Each kc As KnownColor In [Enum].GetValues(GetType(KnownColor))
                Dim clr As Color = Color.FromKnownColor(kc)
                If Not pieColors.Contains(clr) Then pieColors.Add(clr)
                If pieColors.Count - 1 >= iColor Then Exit For
            Next
        End If

        If iColor > pieColors.Count - 1 Then
            For ir As Integer = 0 To 255 Step (5)
                For ig As Integer = 0 To 255 Step (5)
                    For ib As Integer = 0 To 255 Step (5)
                        Dim clr As Color = Color.FromArgb(255, ir, ig, ib)
                        If Not pieColors.Contains(clr) Then
                            pieColors.Add(clr)
                            If pieColors.Count - 1 >= iColor Then Exit For
                        End If
                    Next
                Next
            Next
        End If
        getPieColor = pieColors(iColor)
    End Function

    ''' <summary>
    ''' Fills the lookup table that checkAuthenticationCode reads; it is rerun on each check, so the
    ''' table is always populated before use.
    ''' </summary>
    Public Sub initializeCodes()
        'GARRERIA
        strNum(0) = "hM2"
        strNum(1) = "AqD"
        strNum(2) = "bTN"
        strNum(3) = "9rx"
        strNum(4) = "a4Q"
        strNum(5) = "wmy"
        strNum(6) = "d6Z"
        strNum(7) = "7pH"
        strNum(8) = "gY8"
        strNum(9) = "3cX"

    End Sub
    ''' <summary>
    ''' Maps a value from 9 to 30 to a fixed four-character fragment wrapped as "BV" &amp; fragment
    ''' &amp; "L", a seven-character string. Any other value gives "". The length matches
    ''' checkAuthenticationCode's minimum of seven characters, and the fragment sits at indices 2 to
    ''' 5.
    ''' </summary>
    Public Function generateCode(iYear As Integer) As String
        Dim strReturn As String
        strReturn = ""
        Select Case iYear
            Case 9
                strReturn = "2Zhc"
            Case 10
                strReturn = "MdAh"
            Case 11
                strReturn = "M6DA"
            Case 12
                strReturn = "2dAT"
            Case 13
                strReturn = "hdD9"
            Case 14
                strReturn = "Mdq4"
            Case 15
                strReturn = "MdAy"

            Case 16
                strReturn = "26qZ"

            Case 17
                strReturn = "26q7"

            Case 18
                strReturn = "2ZAg"
            Case 19
                strReturn = "2ZDc"
            Case 20
                strReturn = "Mdbh"

            Case 21
                strReturn = "2Zbq"

            Case 22
                strReturn = "MdTb"

            Case 23
                strReturn = "M6Nx"

            Case 24
                strReturn = "2dba"

            Case 25
                strReturn = "hdTy"

            Case 26
                strReturn = "MdNZ"

            Case 27
                strReturn = "26bH"

            Case 28
                strReturn = "2ZTg"
            Case 29
                strReturn = "Mdb3"
            Case 30
                strReturn = "M69h"

        End Select
        If strReturn <> "" Then strReturn = "BV" & strReturn & "L"
        generateCode = strReturn
    End Function

    ''' <summary>
    ''' Returns "" when the code is valid, otherwise a message for the user. The four characters at
    ''' indices 2 to 5 must be pairwise distinct, and each must appear in one of the strNum groups.
    ''' The group indices form four digits: month tens and units, then year tens and units added to
    ''' 2000.
    ''' </summary>
    Public Function checkAuthenticationCode(strText As String) As String
        Dim i As Integer, j As Integer
        Dim posMonth1, posMonth2, postYear1, postYear2 As Integer
        Dim iMonth, iYear As Integer

        If strText.Length < 7 Then Return "Invalid code; the code must have at least 7 characters"

        ' put the strNum first
        initializeCodes()

        ' Each pair is compared in both orders, and the i <> j guard skips a character being
        ' compared with itself.
        For i = 2 To 5
            For j = 2 To 5
                If i <> j Then If strText.Substring(i, 1) = strText.Substring(j, 1) Then Return "Invalid code.  Please contact GARRERIA to obtain a valid code.  You can also request a code from the Help menu of the GARRERIA System Manager"
            Next
        Next

        posMonth1 = -1
        posMonth2 = -1
        postYear1 = -1
        postYear2 = -1

        ' If a character occurs in more than one group, the highest group index wins, because
        ' later iterations overwrite earlier ones. String.Contains is case-sensitive, which is why
        ' the error message mentions case.
        For i = 0 To 9
            If strNum(i).Contains(strText.Substring(2 + 0, 1)) Then posMonth1 = i
            If strNum(i).Contains(strText.Substring(2 + 1, 1)) Then posMonth2 = i
            If strNum(i).Contains(strText.Substring(2 + 2, 1)) Then postYear1 = i
            If strNum(i).Contains(strText.Substring(2 + 3, 1)) Then postYear2 = i

        Next

        If posMonth1 < 0 Or posMonth2 < 0 Then Return "You have entered an invalid code; note that the code is case sensitive.  Please contact GARRERIA to obtain a valid code.  You can also request a code from the Help menu of the GARRERIA System Manager"
        If postYear1 < 0 Or postYear2 < 0 Then Return "You have entered an invalid code; note that the code is case sensitive.  You can also request a code from the Help menu of the GARRERIA System Manager"
        ' If the four characters fall in groups 0, 6, 2 and 9, the month is 6 and the year is 2000
        ' + 29.
        iMonth = posMonth1 * 10 + posMonth2
        iYear = 2000 + postYear1 * 10 + postYear2
        ' The code stays valid through the whole of its encoded month; it expires only once the
        ' current year is later, or the year matches and the current month is later.
        If iYear < Now.Year Then Return "The code has expired.  Please contact GARRERIA to obtain a valid code.  You can also request a new code from the Help menu of the GARRERIA System Manager"
        If iYear = Now.Year And iMonth < Now.Month Then Return "The code has expired.  Please contact GARRERIA to obtain a valid code.  You can also request a new code from the Help menu of the GARRERIA System Manager"
        Return ""
    End Function
    ''' <summary>
    ''' Reads the "Start Page" value from the current user's Internet Explorer settings. A missing
    ''' key, a missing or empty value, or any registry error returns the fallback address.
    ''' </summary>
    Public Function IEHomePage() As String
        Try
            Dim RegistryKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\Main")
            If RegistryKey Is Nothing Then
                Return "http://www.home.example"
            End If

            Dim s As String = CStr(RegistryKey.GetValue("Start Page"))

            If (s <> "") Then
                Return s
            End If

        Catch

        End Try

        Return "http://www.home.example"
    End Function
    ''' <summary>
    ''' Draws the text onto a new bitmap the size of the picture box and assigns it as the Image. A
    ''' new Bitmap starts transparent, so only the text is drawn and the previous image is replaced,
    ''' not added to.
    ''' </summary>
    Public Sub drawText(pBox As PictureBox, strDraw As String, brsh As Brush, fnt As Font, x As Single, y As Single)
        Dim myBitmap = New Bitmap(pBox.Width, pBox.Height)
        Dim myGraphics = Graphics.FromImage(myBitmap)
        myGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        myGraphics.DrawString(strDraw, fnt, brsh, x, y)
        pBox.Image = myBitmap
        myGraphics.Dispose()
    End Sub
    Private Function getMonth(xstr As String) As Integer
        If Len(xstr) >= 7 Then
            ' The month digits are read from positions 2 then 1 (1-based), reversed: "34xxxxx"
            ' gives "43".
            Dim strMonth As String = Mid(xstr, 2, 1) + Mid(xstr, 1, 1)
            If IsNumeric(strMonth) Then
                getMonth = Val(strMonth)
            Else
                getMonth = 0
            End If
        Else
        End If
    End Function
    Private Function getYear(xstr As String) As Integer
        If Len(xstr) >= 7 Then
            ' The year digits are read from positions 6 then 4: "1234567" gives "64".
            Dim strYear As String = Mid(xstr, 6, 1) + Mid(xstr, 4, 1)
            If IsNumeric(strYear) Then
                getYear = Val(strYear)
            Else
                getYear = 0
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Treats the code as valid through the end of its encoded month, using the same expiry rule as
    ''' checkAuthenticationCode. A code that yields year 0 or month 0 is read as year 2000 or month
    ''' 0, and so compares as expired or early.
    ''' </summary>
    Public Function checkSessionCode(xstr As String) As Boolean
        Dim iMonth As Integer = getMonth(xstr)
        Dim iYear As Integer = 2000 + getYear(xstr)
        If Year(Now) > iYear Then Return False
        If Year(Now) = iYear And Month(Now) > iMonth Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Each character is 65 + floor(26 × [0, 1)), which gives codes 65 to 90, the letters A to Z. A
    ''' new clock-seeded Random per call means calls made in quick succession can return the same
    ''' string.
    ''' </summary>
    Public Function RandomString(size As Integer) As String
        Dim builder As StringBuilder = New StringBuilder
        Dim random As Random = New Random()
        Dim ch As Char
        Dim i As Integer

        For i = 0 To size - 1
            ch = Convert.ToChar(Convert.ToInt32(Math.Floor(26 * random.NextDouble() + 65)))
            builder.Append(ch)
        Next i
        Return builder.ToString
    End Function
    ''' <summary>
    ''' The pattern is compiled on every call, and an invalid pattern throws ArgumentException. The
    ''' replacement text honours $-substitutions such as $1.
    ''' </summary>
    Public Function RegExpReplace(Str As String, strPattern As String, strReplacement As String) As String
        Dim xRegEx As New Regex(strPattern)
        Return xRegEx.Replace(Str, strReplacement)
    End Function
    ''' <summary>
    ''' Takes the response text after its first ":", trims it and cuts it at the next "&lt;", giving
    ''' the address text between the label and the closing markup. The address needs more than seven
    ''' characters after the colon and must contain a "."; otherwise, or on any error, it returns
    ''' "".
    ''' </summary>
    Private Function IPdynDNS(wc As WebClient) As String
        Dim IP As String
        Try
            Dim Response As String = System.Text.Encoding.ASCII.GetString(wc.DownloadData("http://checkip.dyndns.org/"))
            If Response.Contains(":") _
            AndAlso Response.Length > Response.IndexOf(":") + 7 Then
                IP = Response.Substring(Response.IndexOf(":") + 1).Trim

                If IP.Contains("<") Then
                    IP = IP.Substring(0, IP.IndexOf("<"))
                End If
                If Not IP.Contains(".") Then
                    IP = ""
                End If
            Else
                IP = ""
            End If
        Catch ex As Exception
            IP = ""
        End Try
        Return IP

    End Function
    ''' <summary>
    ''' Returns the trimmed body of the echo service's response, or "" on any error.
    ''' </summary>
    Private Function IPWhatsMyIP(wc As WebClient) As String
        Try
            Dim request As Net.HttpWebRequest = DirectCast(WebRequest.Create("http://icanhazip.com/"), HttpWebRequest)
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Using sr As New IO.StreamReader(response.GetResponseStream)
                    Dim strIP As String = sr.ReadToEnd.Trim
                    Return strIP
                End Using
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Chooses the first IP echo service by weekday parity. Weekday counts Sunday as 1 by default,
    ''' so Monday, Wednesday and Friday start with IPdynDNS. Either service's failure falls through
    ''' to the other, then to the local IPv4 address.
    ''' </summary>
    Public Function getExternalIPAddress(Optional proxy As Net.WebProxy = Nothing, Optional myWebProxy As IWebProxy = Nothing) As String
        Dim strOutput As String = ""

        Dim wc As WebClient = New WebClient()
        If proxy Is Nothing And myWebProxy Is Nothing Then
            Dim wp As New Net.WebProxy
            wp.UseDefaultCredentials = True
            wc.Proxy = wp
        ElseIf proxy IsNot Nothing Then
            wc.Proxy = proxy
        ElseIf myWebProxy IsNot Nothing Then
            wc.Proxy = myWebProxy
        End If
        If Weekday(Now) Mod 2 = 0 Then
            strOutput = IPdynDNS(wc)
            If strOutput = "" Then
                strOutput = IPWhatsMyIP(wc)
            End If
        Else
            strOutput = IPWhatsMyIP(wc)
            If strOutput = "" Then
                strOutput = IPdynDNS(wc)
            End If
        End If
        If strOutput = "" Then strOutput = getLocalIPAddress()
        wc.Dispose()
        wc = Nothing
        Return strOutput
    End Function
    ''' <summary>
    ''' Walks the host's DNS address list in order and returns the first entry that looks like a
    ''' dotted IPv4 address, with a first part from 1 to 255 and other parts from 0 to 255. It
    ''' returns "" when no entry qualifies.
    ''' </summary>
    Public Function getLocalIPAddress() As String
        Dim StrServerName As String, ip As String, pos As Integer
        StrServerName = System.Net.Dns.GetHostName
        Do
            ip = System.Net.Dns.GetHostEntry(StrServerName).AddressList(pos).ToString
            'IPv4 see http://en.wikipedia.org/wiki/IPv4
            If InStr(ip, ".") > 0 Then
                Dim arrParts() As String = Split(ip, ".")
                If IsArray(arrParts) Then
                    Dim c As Integer
                    For c = LBound(arrParts, 1) To UBound(arrParts, 1)
                        If c = 0 AndAlso IsNumeric(arrParts(c)) Then
                            If CInt(arrParts(c)) <= 0 Or CInt(arrParts(c)) > 255 Then
                                Exit For
                            End If
                        ElseIf IsNumeric(arrParts(c)) Then
                            If CInt(arrParts(c)) < 0 Or CInt(arrParts(c)) > 255 Then
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    ' c reaches 4 only when the For loop ran through all four parts without Exit
                    ' For; a rejected part leaves c lower.
                    If c = 4 Then
                        Return ip
                    End If
                End If
            End If
            ' Stops after the last index of the address list; otherwise it moves to the next
            ' address.
            If pos < UBound(System.Net.Dns.GetHostEntry(StrServerName).AddressList) Then
                pos = pos + 1
            Else
                Exit Do
            End If

        Loop
        Return ""
    End Function

End Module
