Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports OCDb.App

Public Class LicenceTests
    <Fact>
    Public Sub DesktopLicenceIsRefusedByTheLicenceLibrary()
        ' ActiveLockInit shows the library's "no valid license" error in a MsgBox; a timer on this
        ' thread (it ticks in the dialog's message loop) closes every open form.
        Dim closed As New List(Of String)
        ' A Windows Forms timer ticks on this thread only while a message loop runs, such as the
        ' library's modal message box loop.
        Dim closer As New Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    ' The open forms are copied first, since closing a form
                                    ' changes Application.OpenForms.
                                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                        closed.Add(f.Text)
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim lock As ActiveLock3_6NET._IActiveLock = Nothing
        Dim sink As ActiveLock3_6NET.ActiveLockEventNotifier = Nothing
        Try
            Assert.Equal("No license", Activelock.ActiveLockInit(lock, sink))
        Finally
            closer.Dispose()
        End Try
        ' Exactly one form is expected to have been closed across all ticks.
        Assert.Single(closed)
    End Sub

    <Fact>
    Public Sub NetworkSeatIsRefusedByTheLicenceServer()
        ' Port 0 lets the system choose a free port. The listener is stopped at once so the server
        ' can bind that port.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim server = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe") & """ 127.0.0.1 " & port) With {.UseShellExecute = False})
        ' The old registry value is kept so the Finally block can restore it, or delete the value
        ' if there was none.
        Dim key = Registry.LocalMachine.CreateSubKey("SOFTWARE\MIROVIA\Capability Architect")
        Dim before = key.GetValue("License Server")
        Try
            key.SetValue("License Server", "127.0.0.1:" & port)
            Dim listening = False
            ' The test tries to connect up to 50 times, 100 ms apart (about five seconds), until
            ' the server accepts a connection.
            For i = 1 To 50
                Try
                    Using New TcpClient("127.0.0.1", port)
                    End Using
                    listening = True
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Assert.True(listening)
            Dim client As New ActiveLockClient
            ' The client should be refused a seat, yet Release is still called.
            Assert.False(client.Acquire())
            client.Release()
        Finally
            If before Is Nothing Then key.DeleteValue("License Server", False) Else key.SetValue("License Server", before)
            key.Close()
            server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ExcelExportSavesHeadersAndCells()
        Dim grid As New DataGridView
        grid.Columns.Add("Number", "Number")
        grid.Columns.Add("Name", "Name")
        grid.Rows.Add("1.2", "Pump")
        Dim file = IO.Path.GetTempFileName()
        Try
            Dim export As New ExcelExport(grid)
            export.SaveAs(file)
            export.Release()
            ' The export is expected to write tab-separated lines with the header row first.
            Assert.Equal({"Number" & vbTab & "Name", "1.2" & vbTab & "Pump"}, IO.File.ReadAllLines(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
