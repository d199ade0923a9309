Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.Win32

''' <summary>
''' Network licence: asks the licence server for a seat and gives it back. The server is named by
''' the value "License Server" ("host:port") beside "License Type" under
''' HKLM\SOFTWARE\MIROVIA\Capability Architect. One line per request over TCP:
''' "ACQUIRE machine user" is answered "GRANTED id" or "REFUSED"; "RELEASE id" returns the seat.
''' </summary>
Public Class ActiveLockClient
    Private seat As String

    ''' <summary>True only when the server grants a seat; False on refusal or any error.</summary>
    Public Function Acquire() As Boolean
        Try
            Dim reply = Ask("ACQUIRE " & Environment.MachineName & " " & Environment.UserName)
            If reply IsNot Nothing AndAlso reply.StartsWith("GRANTED ") Then
                seat = reply.Substring(8)
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

    ''' <summary>Returns the seat, if one is held.</summary>
    Public Sub Release()
        If seat Is Nothing Then Exit Sub
        Try
            Ask("RELEASE " & seat)
        Catch
        End Try
        seat = Nothing
    End Sub

    Private Function Ask(ByVal request As String) As String
        Dim server As String = Registry.LocalMachine.OpenSubKey("SOFTWARE\MIROVIA\Capability Architect").GetValue("License Server")
        Dim colon = server.LastIndexOf(":"c)
        Using client As New TcpClient(server.Substring(0, colon), CInt(server.Substring(colon + 1)))
            client.ReceiveTimeout = 10000
            Dim stream = client.GetStream()
            Dim writer As New StreamWriter(stream) With {.NewLine = vbLf, .AutoFlush = True}
            writer.WriteLine(request)
            Return New StreamReader(stream).ReadLine()
        End Using
    End Function
End Class
