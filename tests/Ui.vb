Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the tests' window work on one thread with a message loop, as the program does, and answers
''' the modal windows (message boxes, input boxes, the code dialog) that a step opens, so that no
''' test waits on a window that nobody closes.
''' </summary>
Friend Module Ui
    Private host As Form
    Private answers As New Queue(Of Action(Of Form))
    Private shown As New List(Of String)
    Private mainForm As IxveVik.frmGARRERIAInstaller

    Private Sub startThread()
        If host IsNot Nothing Then Return
        Dim ready As New ManualResetEvent(False)
        Dim loopThread As New Thread(Sub()
                                         host = New Form
                                         host.CreateControl()
                                         Dim h As IntPtr = host.Handle
                                         Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                                         AddHandler timer.Tick, AddressOf answerModal
                                         timer.Start()
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
        loopThread.SetApartmentState(ApartmentState.STA)
        loopThread.IsBackground = True
        loopThread.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>
    ''' Runs work on the window thread; each modal window it opens gets the next answer, or is
    ''' closed when none is left. Returns the text of each modal window, in order.
    ''' </summary>
    Public Function Run(ByVal work As Action, ByVal ParamArray replies() As Action(Of Form)) As List(Of String)
        startThread()
        Dim failure As Exception = Nothing
        host.Invoke(New MethodInvoker(Sub()
                                          answers = New Queue(Of Action(Of Form))(replies)
                                          shown = New List(Of String)
                                          Try
                                              work()
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Return shown
    End Function

    Private Sub answerModal(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.Visible AndAlso f.Modal Then
                shown.Add(describe(f))
                If answers.Count > 0 Then answers.Dequeue()(f) Else f.Close()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' A modal window's title, the texts of its controls and, for a message box, its message.
    ''' </summary>
    Private Function describe(ByVal f As Form) As String
        Dim texts As New List(Of String) From {f.Text}
        Dim message As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If message IsNot Nothing Then texts.Add(CStr(message.GetValue(f)))
        For Each c As Control In f.Controls
            texts.Add(c.Text)
        Next
        Return String.Join(" | ", texts)
    End Function

    ''' <summary>
    ''' The program's main form as its start leaves it: the default instance, shown against the
    ''' stand-ins with the system proxy chosen.
    ''' </summary>
    Public Function MainWindow() As IxveVik.frmGARRERIAInstaller
        If mainForm Is Nothing Then
            StandIns.Start()
            Run(Sub()
                    mainForm = IxveVik.My.MyProject.Forms.frmGARRERIAInstaller
                    mainForm.Show()
                    ' The stand-ins are reached through the system proxy, as Options > Use IE Proxy sets.
                    If Not mainForm.UseIEProxyToolStripMenuItem.Checked Then mainForm.UseIEProxyToolStripMenuItem.PerformClick()
                End Sub)
        End If
        Return mainForm
    End Function

    ''' <summary>
    ''' A second main form, started and hidden, for the steps that change what the window holds
    ''' or that need another start.
    ''' </summary>
    Public Function NewWindow() As IxveVik.frmGARRERIAInstaller
        StandIns.Start()
        Dim f As IxveVik.frmGARRERIAInstaller = Nothing
        Run(Sub()
                f = New IxveVik.frmGARRERIAInstaller
                f.Show()
                f.Hide()
            End Sub)
        Return f
    End Function

    ''' <summary>
    ''' Answers a dialog (the code dialog, an input box) with text, then OK.
    ''' </summary>
    Public Function Type(ByVal text As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of TextBox).First.Text = text
                   f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Sets a private field of the main form, or calls a private method, as the program does
    ''' behind its licence checks.
    ''' </summary>
    Public Sub SetField(ByVal form As IxveVik.frmGARRERIAInstaller, ByVal name As String, ByVal value As Object)
        GetType(IxveVik.frmGARRERIAInstaller).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, value)
    End Sub

    Public Sub CallPrivate(ByVal form As IxveVik.frmGARRERIAInstaller, ByVal name As String)
        GetType(IxveVik.frmGARRERIAInstaller).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
    End Sub
End Module
