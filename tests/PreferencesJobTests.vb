Imports System.IO
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Edit > Preferences, the diagram folder on first open, and polling for other clients' changes.</summary>
Public Class PreferencesJobTests

    ''' <summary>The tree under the first category as "number: name" lines, indented two spaces a level.</summary>
    Private Shared Function Tree(ByVal frm As MainForm) As String()
        Dim lines As New List(Of String)
        ' Depth-first walk: each node's line is followed by its children's lines, indented two
        ' more spaces.
        Dim walk As Action(Of TreeNodeCollection, String) = Sub(nodes, indent)
                                                                For Each n As TreeNode In nodes
                                                                    lines.Add(indent & n.Text)
                                                                    walk(n.Nodes, indent & "  ")
                                                                Next
                                                            End Sub
        walk(frm.treeCapability.Nodes(0).Nodes(0).Nodes, "")
        Return lines.ToArray()
    End Function

    Private Shared Function Item(ByVal cn As String, ByVal id As Integer) As Entity
        Dim e As New Entity(New Dictionary(Of String, Object) From {{"entityType", "Capability"}, {"ID", id}}, cn)
        ' The record is loaded before it is returned, so the UpdateRecord, Delete and parent calls
        ' act on the current row.
        e.RefreshProperties()
        Return e
    End Function

    ''' <summary>A SQL Server project with items 1, 1.1, 1.2, 2, 3 and polling saved on, MainForm shown on it.</summary>
    Private Shared Function PollingProject(ByVal interval As Integer, ByRef ids As Dictionary(Of String, Integer)) As String
        Dim cn = TestApp.OpenProject(True, "Capability")
        ids = TestApp.AddItems(cn, "Capability", "1", "1.1", "1.2", "2", "3")
        ' Tests that call PollTimer themselves pass 1800. The test that waits for the timer to
        ' fire passes 1.
        With New Preferences(cn, Environment.UserName)
            .polling = True
            .pollingInterval = interval
        End With
        Return cn
    End Function

    ''' <summary>MainForm's safeToCloseMainForm: False while a poll runs.</summary>
    Friend Shared ReadOnly SafeToClose As Reflection.FieldInfo = GetType(MainForm).GetField("safeToCloseMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    Friend Shared Sub CloseForm(ByVal frm As MainForm)
        ' As closing asks: a poll that runs (or starts) now ends without restarting the timer, and is
        ' let end (it works on this thread through Invoke) before the form goes.
        GetType(MainForm).GetField("closePollThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, True)
        ' Disposing the poll timer stops new runs from being scheduled.
        If frm.pollThread IsNot Nothing Then frm.pollThread.Dispose()
        Pump(200)
        ' The wait keeps pumping messages, because a running poll reaches the tree through Invoke
        ' onto this thread. It stops after 10 s, or earlier once the poll has ended or the form is
        ' gone.
        Pump(10000, Function() frm.IsDisposed OrElse CBool(SafeToClose.GetValue(frm)))
        frm.Dispose()
    End Sub

    Friend Shared Sub Pump(ByVal milliseconds As Integer, Optional ByVal until As Func(Of Boolean) = Nothing)
        Dim watch = Stopwatch.StartNew()
        ' Messages are pumped in 20 ms rounds so Invoke calls and form timers can run. It stops at
        ' the time limit or once until returns True; with no until it always runs the full time.
        Do While watch.ElapsedMilliseconds < milliseconds AndAlso (until Is Nothing OrElse Not until())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub PreferencesShowsTheSavedValuesAndTheNextOpenHasTheChanges()
        Dim cn = TestApp.OpenProject(True, "Capability")
        Dim folder = New Preferences(cn, Environment.UserName).diagramPath
        Dim picked = Path.Combine(folder, "picked")
        Directory.CreateDirectory(picked)
        Dim frm = TestApp.ShowMainForm()
        Try
            Dim shown As String = Nothing
            Dim texts = Dialogs.Answering(DialogResult.OK, Sub() frm.OCDbPreferencesToolStripMenuItem.PerformClick(),
                                          Sub(f)
                                              Dim p = CType(f, PreferencesForm)
                                              ' Captures the dialog's first values as one string.
                                              ' For a SQL Server project the polling box is
                                              ' expected to be enabled, with defaults
                                              ' Architecture, off, off and 30.
                                              shown = String.Join("|", p.txtDiagrams.Text, p.txtArchitecture.Text, p.chkAutonumber.Checked, p.chkPolling.Checked, p.chkPolling.Enabled, p.numPollInterval.Value)
                                              p.txtArchitecture.Text = "Systems"
                                              p.chkAutonumber.Checked = True
                                              p.numPollInterval.Value = 1800
                                              p.chkPolling.Checked = True
                                              p.OK_Button.PerformClick()
                                          End Sub)
            Assert.Equal({"Preferences"}, texts)
            Assert.Equal(folder & "|Architecture|False|False|True|30", shown)
            ' Checking polling and pressing OK must create the poll timer.
            Assert.NotNull(frm.pollThread)

            ' Browse puts the chosen folder in the box; OK keeps it.
            Using p As New PreferencesForm(frm.prefs)
                p.Show()
                ' The folder dialog's path is set beforehand, so answering Browse with OK puts
                ' that path into the box.
                p.dlgFolder.SelectedPath = picked
                Assert.Equal({"Browse For Folder"}, Dialogs.Answering(DialogResult.OK, Sub() p.btnBrowse.PerformClick()))
                Assert.Equal(picked, p.txtDiagrams.Text)
                p.OK_Button.PerformClick()
            End Using
        Finally
            CloseForm(frm)
        End Try

        ' A fresh MainForm reads the saved preferences: the category heading shows the new
        ' architecture name, and all four values stored.
        frm = TestApp.ShowMainForm()
        Try
            Assert.Equal("Systems", frm.treeCapability.Nodes(0).Text)
            Assert.Equal({picked, "True", "True", "1800"}, {frm.prefs.diagramPath, CStr(frm.prefs.autoNumber), CStr(frm.prefs.polling), CStr(frm.prefs.pollingInterval)})
            Assert.NotNull(frm.pollThread)
        Finally
            CloseForm(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AccessProjectTakesTheFolderOfItsFileAndHasNoPolling()
        ' Splitting the connection string on "Data Source=" leaves the Access file path.
        Dim file = TestDb.NewAccessProject().Split({"Data Source="}, StringSplitOptions.None)(1)
        ' The project-select form is driven as a user would pick an Access file.
        Main.frmProjectSelect = New ProjectSelect
        Main.frmProjectSelect.Show()
        Main.frmProjectSelect.rbnAccess.Checked = True
        Main.frmProjectSelect.txtAccessPath.Text = file
        Main.frmProjectSelect.btnOK.PerformClick()
        Main.frmProjectSelect.Hide()
        Dim frm = TestApp.ShowMainForm()
        Try
            Assert.Equal(Path.GetDirectoryName(file), frm.prefs.diagramPath)
            ' A fresh Preferences with no user name reports the same folder, the one holding the
            ' database file.
            Assert.Equal(Path.GetDirectoryName(file), New Preferences(Main.frmProjectSelect.projectName.cnString, Nothing).diagramPath)
            Assert.Equal("Capability Architect:  " & file, frm.Text)
            Dim enabled As String = Nothing
            Dialogs.Answering(DialogResult.Cancel, Sub() frm.OCDbPreferencesToolStripMenuItem.PerformClick(),
                              Sub(f) enabled = CType(f, PreferencesForm).chkPolling.Enabled & "|" & CType(f, PreferencesForm).numPollInterval.Enabled)
            ' For an Access project both polling controls are expected to be disabled.
            Assert.Equal("False|False", enabled)
        Finally
            CloseForm(frm)
            Main.frmProjectSelect.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SqlServerProjectWithoutFolderAsksForOne()
        Dim cn = TestApp.OpenProject(True, "Capability")
        Dim prefs As New Preferences(cn, Environment.UserName)
        Dim folder = Path.Combine(prefs.diagramPath, "asked")
        ' With the folder blanked, opening the project is expected to ask for one.
        prefs.diagramPath = ""
        Dim frm As MainForm = Nothing
        Dim texts = Dialogs.Answering(DialogResult.OK, Sub() frm = TestApp.ShowMainForm(),
                                      Sub(f)
                                          ' The prompt before the dialog is simply answered OK.
                                          ' Only the preferences dialog gets a folder typed in.
                                          Dim p = TryCast(f, PreferencesForm)
                                          If p Is Nothing Then Return
                                          p.txtDiagrams.Text = folder
                                          p.OK_Button.PerformClick()
                                      End Sub)
        CloseForm(frm)
        Assert.Equal({"Please select a folder in which to store your diagrams for this project.", "Preferences"}, texts)
        ' The chosen folder is created and saved.
        Assert.True(Directory.Exists(folder))
        Assert.Equal(folder, New Preferences(cn, Environment.UserName).diagramPath)

        ' A folder that cannot be created (its parent is a file) is reported, then the dialog opens.
        prefs.diagramPath = Path.Combine(Path.GetTempFileName(), "diagrams")
        ' Both the error box and the preferences dialog are answered with Cancel.
        texts = Dialogs.Answering(DialogResult.Cancel, Sub() frm = TestApp.ShowMainForm())
        CloseForm(frm)
        Assert.Equal({"Could not create the directory specified in Edit | Preferences | Diagrams.  Please check that the directory is valid.", "Preferences"}, texts)
    End Sub

    <Fact>
    Public Sub PollShowsAnotherClientsChangesInTheTree()
        Dim ids As Dictionary(Of String, Integer) = Nothing
        Dim cn = PollingProject(1800, ids)
        Dim frm = TestApp.ShowMainForm()
        Try
            frm.treeCapability.SelectedNode = frm.treeCapability.Nodes(0).Nodes(0)
            ' Another client: new items and a new child, a rename, a renumber, a delete, a second parent.
            Dim added = TestApp.AddItems(cn, "Capability", "4", "5")
            Dim child As New Entity(New Dictionary(Of String, Object) From {{"entityType", "Capability"}, {"Number", "1.3"}, {"Name", "Item 1.3"}, {"Description", ""}}, cn)
            child.CreateRecord()
            child.SetComprisedBy(ids("1"))
            Item(cn, ids("2")).UpdateRecord(New Dictionary(Of String, Object) From {{"Number", "2"}, {"Name", "Renamed"}})
            Item(cn, ids("1.2")).UpdateRecord(New Dictionary(Of String, Object) From {{"Number", "1.4"}, {"Name", "Item 1.2"}})
            Item(cn, ids("3")).Delete()
            Item(cn, ids("1.1")).SetComprisedBy(ids("2"))
            ' PollTimer is called directly on this thread, so the changes land at once. 1.1 shows
            ' under both parents, 1.2 is listed under its new number 1.4, 3 is gone, and 4 and 5
            ' are added.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() frm.PollTimer(Nothing)))
            Assert.Equal({"1: Item 1", "  1.1: Item 1.1", "  1.3: Item 1.3", "  1.4: Item 1.2", "2: Renamed", "  1.1: Item 1.1", "4: Item 4", "5: Item 5"}, Tree(frm))

            ' Unlinked from one of its parents, the item leaves that place only.
            Item(cn, ids("1.1")).DeleteComprisedByParent(ids("1"))
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() frm.PollTimer(Nothing)))
            Assert.Equal({"1: Item 1", "  1.3: Item 1.3", "  1.4: Item 1.2", "2: Renamed", "  1.1: Item 1.1", "4: Item 4", "5: Item 5"}, Tree(frm))

            ' Nothing selected: a top item numbered 10 shows, and neighbours deleted together all leave.
            frm.treeCapability.SelectedNode = Nothing
            TestApp.AddItems(cn, "Capability", "10")
            For Each gone In {added("4"), added("5"), CInt(child.properties("ID")), ids("1.2")}
                Item(cn, gone).Delete()
            Next
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() frm.PollTimer(Nothing)))
            ' Top items are ordered by number value, not text: 10 comes after 2, whereas text
            ' order would put "10" before "2".
            Assert.Equal({"1: Item 1", "2: Renamed", "  1.1: Item 1.1", "10: Item 10"}, Tree(frm))
        Finally
            CloseForm(frm)
        End Try
    End Sub

    <Fact>
    Public Sub PollWithShowUIDOnPutsEachItemUnderItsParent()
        Dim ids As Dictionary(Of String, Integer) = Nothing
        Dim cn = PollingProject(1800, ids)
        Dim frm = TestApp.ShowMainForm()
        Try
            ' With UIDs shown, nodes are labelled with database IDs, so the expected lines are
            ' built from ids.
            frm.ShowUIDToolStripMenuItem.PerformClick()
            ' Another client: a rename, a new child of 1, and 1.2 moved under 2 as 2.1.
            Item(cn, ids("2")).UpdateRecord(New Dictionary(Of String, Object) From {{"Number", "2"}, {"Name", "Renamed"}})
            Dim child As New Entity(New Dictionary(Of String, Object) From {{"entityType", "Capability"}, {"Number", "1.3"}, {"Name", "Item 1.3"}, {"Description", ""}}, cn)
            child.CreateRecord()
            child.SetComprisedBy(ids("1"))
            ' Renumbering, unlinking from 1 and linking to 2 should leave 1.2 only under 2, still
            ' labelled by its ID.
            Item(cn, ids("1.2")).UpdateRecord(New Dictionary(Of String, Object) From {{"Number", "2.1"}, {"Name", "Item 1.2"}})
            Item(cn, ids("1.2")).DeleteComprisedByParent(ids("1"))
            Item(cn, ids("1.2")).SetComprisedBy(ids("2"))
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() frm.PollTimer(Nothing)))
            Assert.Equal({ids("1") & ": Item 1", "  " & ids("1.1") & ": Item 1.1", "  " & CInt(child.properties("ID")) & ": Item 1.3",
                          ids("2") & ": Renamed", "  " & ids("1.2") & ": Item 1.2", ids("3") & ": Item 3"}, Tree(frm))
        Finally
            CloseForm(frm)
        End Try
    End Sub

    <Fact>
    Public Sub PollOnTheTimersThreadChangesTheTreeOnlyOnTheFormsThread()
        Dim ids As Dictionary(Of String, Integer) = Nothing
        Dim cn = PollingProject(1800, ids)
        Dim frm = TestApp.ShowMainForm()
        Try
            frm.treeCapability.ExpandAll()
            Dim t = frm.treeCapability
            ' The timer's thread polls at once; it waits for this thread at its tree change.
            Dim pollOnTimer = Sub()
                                  ' The timer is rearmed to fire once at once on a pool thread.
                                  ' The loop waits up to 10 s for safeToClose to go False (the
                                  ' poll has started). The extra 1.5 s lets the poll reach the
                                  ' tree change, where it waits on this thread.
                                  frm.pollThread.Change(0, Threading.Timeout.Infinite)
                                  Dim watch = Stopwatch.StartNew()
                                  Do While CBool(SafeToClose.GetValue(frm)) AndAlso watch.ElapsedMilliseconds < 10000
                                      Threading.Thread.Sleep(10)
                                  Loop
                                  Threading.Thread.Sleep(1500)
                              End Sub
            ' Another client swaps the numbers of 1 and 2 while this user drags 2 below 3, as the
            ' timer's thread polls: the poll must see the tree as the drag left it.
            For Each renumber In {({"1", "2"}), ({"1.1", "2.1"}), ({"1.2", "2.2"}), ({"2", "1"})}
                Item(cn, ids(renumber(0))).UpdateRecord(New Dictionary(Of String, Object) From {{"Number", renumber(1)}, {"Name", "Item " & renumber(0)}})
            Next
            pollOnTimer()
            Dim items = t.Nodes(0).Nodes(0).Nodes
            Assert.Empty(TreeJobTests.Drop(t, items(1), items(2), 0))
            ' Pumping lets the waiting poll's Invoke run, and the loop stops once the poll reports
            ' it has finished.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() Pump(5000, Function() CBool(SafeToClose.GetValue(frm)))))
            Assert.Equal({"1: Item 2", "2: Item 1", "  2.1: Item 1.1", "  2.2: Item 1.2", "3: Item 3"}, Tree(frm))

            ' Refresh Tree while a poll waits to change the tree lets the poll end, then rebuilds.
            Item(cn, ids("3")).UpdateRecord(New Dictionary(Of String, Object) From {{"Number", "3"}, {"Name", "Renamed"}})
            pollOnTimer()
            Dim hung = False
            ' If Refresh Tree hangs for 10 s, the watchdog marks the hang and forces safeToClose
            ' True to free whatever is waiting on it.
            Dim watchdog As New Threading.Timer(Sub()
                                                    hung = True
                                                    SafeToClose.SetValue(frm, True)
                                                End Sub, Nothing, 10000, Threading.Timeout.Infinite)
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() TreeJobTests.Click(frm.refreshTreeCapability)))
            watchdog.Dispose()
            Assert.False(hung)
            Assert.Equal({"1: Item 2", "2: Item 1", "  2.1: Item 1.1", "  2.2: Item 1.2", "3: Renamed"}, Tree(frm))
        Finally
            CloseForm(frm)
        End Try
    End Sub

    <Fact>
    Public Sub PollingTurnedOffStopsAndTurnedOnResumes()
        Dim ids As Dictionary(Of String, Integer) = Nothing
        ' An interval of 1 lets the timer fire within the Pump waits below.
        Dim cn = PollingProject(1, ids)
        Dim frm = TestApp.ShowMainForm()
        Try
            frm.treeCapability.SelectedNode = frm.treeCapability.Nodes(0).Nodes(0).Nodes(0)
            ' No OK is pressed. Changing the box alone is expected to stop or resume polling and
            ' to save the setting, as the saved-preference check shows.
            Dim polling = Sub(onOff As Boolean)
                              Using p As New PreferencesForm(frm.prefs)
                                  p.Show()
                                  p.chkPolling.Checked = onOff
                              End Using
                          End Sub
            Dim shows = Function(text As String) Tree(frm).Contains(text)
            TestApp.AddItems(cn, "Capability", "4")
            ' Waits up to 3 s for a timer-driven poll to show item 4.
            Pump(3000, Function() shows("4: Item 4"))
            Assert.True(shows("4: Item 4"))
            ' The run that showed it restarts the timer as it ends: turning polling off waits for that.
            Pump(3000, Function() CBool(SafeToClose.GetValue(frm)))

            polling(False)
            TestApp.AddItems(cn, "Capability", "5")
            ' During 2.5 s with polling off, item 5 must not appear.
            Pump(2500)
            Assert.False(shows("5: Item 5"))
            Assert.False(New Preferences(cn, Environment.UserName).polling)

            polling(True)
            ' Turning polling back on should let a poll show item 5 within 3 s.
            Pump(3000, Function() shows("5: Item 5"))
            Assert.True(shows("5: Item 5"))
        Finally
            CloseForm(frm)
        End Try
    End Sub

End Class
