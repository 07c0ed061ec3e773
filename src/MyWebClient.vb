' Extends WebClient so each request it creates gets the timeout in timeOutMilliSec, applied in
' GetWebRequest before the request is returned.
Imports System.Net

Public Class MyWebClient
    Inherits System.Net.WebClient

    Public timeOutMilliSec As Integer = 1000

    Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
        Dim request As WebRequest = MyBase.GetWebRequest(address)

        request.Timeout = timeOutMilliSec

        Return request
    End Function
End Class
