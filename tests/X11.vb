Imports System.Runtime.InteropServices

''' <summary>
''' Lists the top-level windows of the X display that bear a title and asks one to close, as a
''' window manager's close button does (WM_DELETE_WINDOW).
''' </summary>
Friend Module X11
    <DllImport("libX11.so.6")> Private Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XDefaultRootWindow(ByVal display As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XQueryTree(ByVal display As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XFetchName(ByVal display As IntPtr, ByVal w As IntPtr, ByRef name As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XInternAtom(ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Function XSendEvent(ByVal display As IntPtr, ByVal w As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByVal xevent() As Long) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Function XFlush(ByVal display As IntPtr) As Integer
    End Function

    Private ReadOnly display As IntPtr = XOpenDisplay(IntPtr.Zero)

    Public Function Windows(ByVal title As String) As List(Of IntPtr)
        Dim root, parent, children As IntPtr
        Dim count As Integer
        Dim found As New List(Of IntPtr)
        XQueryTree(display, XDefaultRootWindow(display), root, parent, children, count)
        For i As Integer = 0 To count - 1
            Dim w As IntPtr = Marshal.ReadIntPtr(children, i * IntPtr.Size)
            Dim name As IntPtr
            If XFetchName(display, w, name) <> 0 AndAlso Marshal.PtrToStringAnsi(name) = title Then found.Add(w)
        Next
        Return found
    End Function

    Public Sub Close(ByVal w As IntPtr)
        ' An XClientMessageEvent laid out in the longs of an XEvent: type ClientMessage (33),
        ' serial, send_event, display, window, message_type, format 32, then the data.
        Dim xevent(23) As Long
        xevent(0) = 33
        xevent(2) = 1
        xevent(3) = display.ToInt64
        xevent(4) = w.ToInt64
        xevent(5) = XInternAtom(display, "WM_PROTOCOLS", False).ToInt64
        xevent(6) = 32
        xevent(7) = XInternAtom(display, "WM_DELETE_WINDOW", False).ToInt64
        XSendEvent(display, w, False, IntPtr.Zero, xevent)
        XFlush(display)
    End Sub
End Module
