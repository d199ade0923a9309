' Program entry point that checks for a license before opening the application. It reads the
' license type from the LocalMachine registry. "Network" acquires a license through
' ActiveLockClient and releases it once the main form closes, while "Desktop" gets a license
' string from ActiveLockInit. On success the project selection dialog runs first, and only an OK
' result starts MainForm with the license string. frmProjectSelect stays public so other code,
' such as PicDataItem, can read the chosen project's connection string.
Imports Microsoft.Win32

Module Main
    Public frmProjectSelect As New ProjectSelect
    Public frm As MainForm
    Private MyActiveLock As ActiveLock3_6NET._IActiveLock
    Private WithEvents ActiveLockEventSink As ActiveLock3_6NET.ActiveLockEventNotifier
    Private clientRequest As New ActiveLockClient
    Private validLicense As String = "No license"
    <STAThread()>
    Public Sub main()
        Try
            ' Any other license type value falls through, and the program ends without a message.
            ' A missing key makes OpenSubKey return Nothing and the GetValue call throw, which the
            ' catch below reports.
            If Registry.LocalMachine.OpenSubKey("SOFTWARE\MIROVIA\Capability Architect").GetValue("License Type") = "Network" Then
                If clientRequest.Acquire Then
                    validLicense = "permanent"
                    If frmProjectSelect.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        frm = New MainForm(validLicense)
                        Windows.Forms.Application.Run(frm)
                    End If
                    clientRequest.Release()

                Else
                    MsgBox("Unable to acquire a valid license.  Contact your administrator.", vbCritical, "Capability Architect - License Error")
                End If
            ElseIf Registry.LocalMachine.OpenSubKey("SOFTWARE\MIROVIA\Capability Architect").GetValue("License Type") = "Desktop" Then
                validLicense = ActiveLockInit(MyActiveLock, ActiveLockEventSink)
                If validLicense <> "No license" Then

                    If frmProjectSelect.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        frm = New MainForm(validLicense)
                        Windows.Forms.Application.Run(frm)
                    End If
                Else
                    MsgBox("Unable to acquire a valid license.  Run Register.exe to obtain a license.", vbCritical, "Capability Architect - License Error")
                    Dim cmdPrompt2 As String = "register.exe"
                    elevation.ElevatePrivileges(cmdPrompt2, Nothing)
                End If
            End If
        Catch ex As Exception
            MsgBox("Critical Error. The application cannot proceed. This may be due to a licensing anomaly.", vbCritical, "Critical Error")
        End Try
    End Sub
End Module
