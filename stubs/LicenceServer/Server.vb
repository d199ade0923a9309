' Stand-in for the network licence server, which can't be had here. It always refuses:
' every request line (see src/ActiveLockClient.vb) is answered "REFUSED".
' Usage: mono LicenceServer.exe <host> <port>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Module Server
    Sub Main(ByVal args() As String)
        Dim listener As New TcpListener(IPAddress.Parse(args(0)), CInt(args(1)))
        listener.Start()
        Do
            Using client = listener.AcceptTcpClient()
                Dim stream = client.GetStream()
                If New StreamReader(stream).ReadLine() IsNot Nothing Then
                    Dim writer As New StreamWriter(stream) With {.NewLine = vbLf, .AutoFlush = True}
                    writer.WriteLine("REFUSED")
                End If
            End Using
        Loop
    End Sub
End Module
