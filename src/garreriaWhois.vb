Imports System.Net.Sockets

Public Class garreriaWhois
    Private Const whoisServer As String = "whois.arin.net"

    ''' <summary>
    ''' Asks the whois server who holds ipAddress and returns True when the answer names one of
    ''' the organisations of strModPwd (third comma field of a line).
    ''' </summary>
    Public Function checkIP(ByVal ipAddress As String, ByVal strModPwd As String) As Boolean
        Dim strAnswer As String
        Try
            Using client As New TcpClient(whoisServer, 43)
                Dim query() As Byte = System.Text.Encoding.ASCII.GetBytes(ipAddress & vbCrLf)
                client.GetStream().Write(query, 0, query.Length)
                Using reader As New IO.StreamReader(client.GetStream())
                    strAnswer = reader.ReadToEnd().ToLower
                End Using
            End Using
        Catch ex As Exception
            Return (False)
        End Try

        Dim strTemp() As String
        For Each strLine As String In Split(strModPwd, Environment.NewLine)
            strTemp = strLine.Split(",")
            If strTemp.GetUpperBound(0) >= 2 AndAlso strTemp(2).Trim <> "" Then
                If strAnswer.Contains(strTemp(2).Trim.ToLower) Then Return (True)
            End If
        Next
        Return (False)
    End Function
End Class
