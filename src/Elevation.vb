Imports System.Diagnostics
Imports System.IO


Public Class elevation

    ''' <summary>
    ''' Starts the named executable from this application's folder with the runas verb and blocks
    ''' until that process exits.
    ''' </summary>
    Public Shared Sub ElevatePrivileges(ByVal app As String, Optional ByRef frm As Form = Nothing)


        Dim info As New ProcessStartInfo()

        ' The runas verb is only honoured when the start goes through the shell.
        info.UseShellExecute = True
        info.WorkingDirectory = System.Environment.CurrentDirectory()

        Dim strExePath = Application.ExecutablePath
        Dim strPath = System.IO.Path.GetDirectoryName(strExePath)
        info.FileName = System.IO.Path.Combine(strPath, app)

        info.Verb = "runas"

        ' Show an error dialog on failure
        info.ErrorDialog = True
        ' When a form is given, the error dialog is parented to it.
        If frm IsNot Nothing Then info.ErrorDialogParentHandle = frm.Handle
        Try
            Dim p As Process = Process.Start(info)
            p.WaitForExit()
        Catch

            ' If the user declines the elevation prompt, Process.Start throws, and the failure is
            ' reported here.
            MessageBox.Show("Failed to gain administator privileges")

        End Try

    End Sub

End Class
