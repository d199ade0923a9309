Imports System.IO
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Help > About, Help > Contents, Tools > Register, File > Exit and File > Network exit.</summary>
Public Class HelpExitJobTests

    <Fact>
    Public Sub AboutShowsTheLicenceVersionCopyrightAndLogo()
        TestApp.OpenProject(True)
        Dim frm = TestApp.ShowMainForm()
        Try
            Dim shown As String() = Nothing
            Dim texts = Dialogs.Answering(DialogResult.Cancel, Sub() frm.AboutToolStripMenuItem.PerformClick(),
                                          Sub(f)
                                              ' The form is read inside the callback while it
                                              ' still exists; Button1 closes it, so Visible is
                                              ' recorded as "False".
                                              Dim a = CType(f, About)
                                              Dim logo = a.PictureBox1.Image IsNot Nothing
                                              a.Button1.PerformClick()
                                              shown = {a.lblVersion.Text, a.txtVersion.Text, a.txtCopyright.Text, CStr(logo), CStr(a.Visible)}
                                          End Sub)
            Assert.Equal({"About Capability Architect"}, texts)
            ' The expected version is taken from the assembly that holds About, so the test
            ' follows the build's version.
            Dim version = GetType(About).Assembly.GetName().Version.ToString()
            Dim nl = Environment.NewLine
            Assert.Equal({"This copy is licensed.", "Capability Architect " & nl & " by Contoso " & nl & " Version " & version, "© 2012", "True", "False"}, shown)
        Finally
            ' CloseForm from the preferences tests tears down the main form.
            PreferencesJobTests.CloseForm(frm)
        End Try
        ' With this argument instead of the main form's licence, the version label starts with
        ' "Trial version".
        Using trial As New About("14")
            Assert.StartsWith("Trial version", trial.lblVersion.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ContentsHandsTheHelpFileBesideTheProgramToTheViewer()
        Dim log = Path.GetTempFileName()
        Dim viewer = Path.GetTempFileName()
        ' A shell script stands in for the help viewer and writes its first argument to the log
        ' file; chmod makes it executable.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > '" & log & "'" & vbLf)
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        Dim before = Environment.GetEnvironmentVariable("MONO_HELP_VIEWER")
        ' The viewer is picked up from MONO_HELP_VIEWER; the earlier value is restored in Finally.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        TestApp.OpenProject(True)
        Dim frm = TestApp.ShowMainForm()
        Try
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() frm.ContentsToolStripMenuItem.PerformClick()))
            Dim watch = Stopwatch.StartNew()
            ' The viewer runs as a separate process, so the test waits up to 5 seconds for the log
            ' to fill.
            Do While New FileInfo(log).Length = 0 AndAlso watch.ElapsedMilliseconds < 5000
                Threading.Thread.Sleep(50)
            Loop
            Dim help = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CAHelp.chm")
            Assert.Equal(help, File.ReadAllText(log).Trim())
            Assert.True(File.Exists(help))
        Finally
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", before)
            PreferencesJobTests.CloseForm(frm)
        End Try
    End Sub

    <Fact>
    Public Sub RegisterOnATrialLicenceEndsAtElevationsOwnMessage()
        TestApp.OpenProject(True)
        Using permanent As New MainForm("permanent")
            ' With a permanent licence the Register item is not available.
            Assert.False(permanent.RegisterToolStripMenuItem.Available)
        End Using
        Main.frm = New MainForm("14")
        Dim frm = Main.frm
        frm.Show()
        Try
            Assert.True(frm.RegisterToolStripMenuItem.Available)
            ' Elevation fails here, so the click ends at that message and the main form stays
            ' shown.
            Assert.Equal({"Failed to gain administator privileges"}, Dialogs.Answering(DialogResult.OK, Sub() frm.RegisterToolStripMenuItem.PerformClick()))
            Assert.True(frm.Visible)
        Finally
            PreferencesJobTests.CloseForm(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ExitWaitsForARunningPollAndNetworkExitDoesNot()
        Dim cn = TestApp.OpenProject(True, "Capability")
        TestApp.AddItems(cn, "Capability", "1", "2")
        ' Polling every 2 is turned on for the current user, so the shown form starts polling.
        With New Preferences(cn, Environment.UserName)
            .polling = True
            .pollingInterval = 2
        End With
        Dim safe = PreferencesJobTests.SafeToClose
        Dim frm = TestApp.ShowMainForm()
        Try
            frm.treeCapability.SelectedNode = frm.treeCapability.Nodes(0).Nodes(0).Nodes(0)
            ' Adding item 3 after the form is shown gives the next poll a tree change to apply.
            TestApp.AddItems(cn, "Capability", "3")
            ' The poll runs on the timer's thread; at its first tree change it waits for this thread.
            Dim watch = Stopwatch.StartNew()
            ' Waits until SafeToClose is false, meaning a poll is running.
            Do While CBool(safe.GetValue(frm)) AndAlso watch.ElapsedMilliseconds < 10000
                Threading.Thread.Sleep(10)
            Loop
            ' Exit during a poll must not dispose the form at once; Pump processes messages for up
            ' to 5 seconds until the poll lets it close.
            frm.ExitToolStripMenuItem.PerformClick()
            Assert.False(frm.IsDisposed)
            PreferencesJobTests.Pump(5000, Function() frm.IsDisposed)
            Assert.True(frm.IsDisposed)
        Finally
            PreferencesJobTests.CloseForm(frm)
        End Try

        With New Preferences(cn, Environment.UserName)
            .polling = False
        End With
        frm = TestApp.ShowMainForm()
        Try
            ' The flag is set by hand to look like a running poll; Network exit disposes the form
            ' immediately all the same.
            safe.SetValue(frm, False)  ' as while a poll runs
            frm.NetworkExitToolStripMenuItem.PerformClick()
            Assert.True(frm.IsDisposed)
        Finally
            PreferencesJobTests.CloseForm(frm)
        End Try
    End Sub

End Class
