Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend capability As New ArrayList   '--array list of instantiated Capability objects presented in this window
    Friend pollThread As Timer    '--tied to pollTimer method
    Dim upg As New OCDb.BO.Upgrade(frmProjectSelect.projectName.cnString)
    Dim writePerm As System.Boolean = frmProjectSelect.projectName.writePerm
    Dim closePollThread As Boolean = False
    Dim safeToCloseMainForm As Boolean = True
    Dim thisDb As New OCDb.BO.myDatabase(frmProjectSelect.projectName.cnString)
    Friend prefs As OCDb.BO.Preferences
    Dim schema As OCDb.BO.Schema

    Sub New(ByVal _license As String)
        '---initialize the form
        InitializeComponent()
        license = _license
        ' Any value other than "permanent" is shown as the number of trial days left.
        If license = "permanent" Then
            Me.Text = "Capability Architect "
            Me.RegisterToolStripMenuItem.Visible = False
        Else
            Me.Text = "Capability Architect " & "Trial License: Expires in " & license & " days."
        End If
        Try
            '-check to see if we need to update
            If upg.PollingUpgradeRequired Then
                upg.PollingUpgradeExecute()
            End If
            upg.LoginTableUpgradeExecute()
            ' The upgrade object is used only once, at startup.
            upg = Nothing

            ' The user name is set only for SQL Server. For Access, user stays Nothing and is
            ' passed to Preferences as is.
            If frmProjectSelect.projectName.dbType = "SQLServer" Then
                '--get the username
                If frmProjectSelect.rbnWindowsLogin.Checked Then
                    user = Environment.UserName
                ElseIf frmProjectSelect.rbnSqlLogin.Checked Then
                    user = frmProjectSelect.projectName.login
                End If
                thisDb.AddUserName(user)
            End If

            '-load preferences
            prefs = New OCDb.BO.Preferences(frmProjectSelect.projectName.cnString, user)
            schema = New OCDb.BO.Schema(frmProjectSelect.projectName.cnString)
        Catch ex As Exception
            MsgBox("The application cannot proceed. " & ex.Message, MsgBoxStyle.Critical, "Database Error")
            End
        End Try
        '-check to see if Access and diagram path is set in Preferences - if not, set to same
        If prefs.diagramPath = "" Then
            If frmProjectSelect.projectName.dbType = "Access" Then
                Dim databaseFile As String = frmProjectSelect.projectName.DBName
                ' For Access, diagrams default to the folder holding the database file, e.g.
                ' "C:\Data\org.mdb" gives "C:\Data".
                prefs.diagramPath = IO.Path.GetDirectoryName(databaseFile)
            ElseIf frmProjectSelect.projectName.dbType = "SQLServer" Then
                MsgBox("Please select a folder in which to store your diagrams for this project.", MsgBoxStyle.Information, "Diagram Folder")
                Dim frmPrefs As New PreferencesForm(prefs)
                frmPrefs.ShowDialog()
                frmPrefs.Close()
            End If
        End If
        '-check it it exists, and if it doesn't try to create it
        If Not IO.Directory.Exists(prefs.diagramPath) Then
            Try
                IO.Directory.CreateDirectory(prefs.diagramPath)
            Catch ex As Exception
                MsgBox("Could not create the directory specified in Edit | Preferences | Diagrams." & _
                "  Please check that the directory is valid.", MsgBoxStyle.OkOnly, "Directory Error")
                Dim frmPrefs As New PreferencesForm(prefs)
                frmPrefs.ShowDialog()
                frmPrefs.Close()
            End Try
        End If

        ' This replaces the licence title set above with the database name.
        Me.Text = "Capability Architect" & ":  " & frmProjectSelect.projectName.DBName
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Cursor = Cursors.WaitCursor
        '--refresh the treeview
        Try
            CapabilityLoad()
            refreshTree()
            Me.Cursor = Cursors.Default
            HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TableOfContents)
            ' Mono hands the viewer a relative help file name as it is; .NET finds it beside the program.
            HelpProvider1.HelpNamespace = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, HelpProvider1.HelpNamespace)
        Catch ex As Exception
            MsgBox("Error loading data: " & ex.Message, MsgBoxStyle.Critical)
        End Try

        '-start polling, if set in database
        If frmProjectSelect.projectName.dbType = "SQLServer" Then
            If prefs.polling Then
                PollStart()
            End If
        End If

    End Sub

    Friend Sub PollStart()
        '--creates a polling thread, with interval in seconds

        pollThread = New System.Threading.Timer(AddressOf PollTimer, Nothing, prefs.pollingInterval * 1000, prefs.pollingInterval * 1000)
    End Sub

    Friend Sub PollTimer(ByVal state As Object)
        '--polling method - raised by thread
        '--thread is stopped while this is running
        '--compares onscreen data with database
        Dim listTypes As New List(Of String)

        Try
            '-stop polling
            safeToCloseMainForm = False
            ' The timer is disabled for the length of this run so that a slow database check
            ' cannot overlap the next tick. Both exits below restart it.
            pollThread.Change(Timeout.Infinite, Timeout.Infinite)
            inPoll = True

            Dim entry As Object
            For Each entry In capability
                listTypes.Add(entry.listType)
            Next

            ' Types are copied first because the loop below replaces entries in capability, and a
            ' For Each over an ArrayList that changes while being enumerated throws.
            For Each listType As String In listTypes
                Dim pos As Integer
                For pos = 0 To capability.Count - 1
                    '--get the list model for this allocation
                    If capability(pos).listType = listType Then
                        If Not capability(pos).version = thisDb.GetClassVersion(listType) Then
                            '--if there is a difference in versions then replace the list
                            Dim listE As New OCDb.BO.ListEntity(listType, frmProjectSelect.projectName.cnString, True)
                            ' Any other code that locks capability is held off until the swap is
                            ' complete.
                            SyncLock capability
                                ' Appending before removing keeps index pos on the old entry. The
                                ' fresh list goes to the end of capability, so the order of
                                ' entries changes after each replacement.
                                capability.Add(listE)
                                capability.RemoveAt(pos)
                            End SyncLock

                            ' Tree nodes may be read and changed only on the form's thread, so this thread
                            ' waits there while the tree is brought in line with the new list.
                            Me.Invoke(New MethodInvoker(Sub()
                                Dim node As TreeNode
                                ' The type nodes are the direct children of the root node, and each
                                ' Tag holds the listType.
                                For Each node In treeCapability.Nodes(0).Nodes
                                    If node.Tag = listType Then  '-allocation type node
                                        Dim count As Integer
                                        For count = 0 To listE.Count - 1

                                            '--check to see if this element is already in the tree
                                            Dim nodeCheckResult As Boolean = False
                                            Dim arrParents As List(Of String()) = listE(count).GetParents
                                            Dim n2 As TreeNode
                                            For Each n2 In node.Nodes
                                                NodeCheck(n2, listE(count).properties, nodeCheckResult, node, arrParents)
                                            Next

                                            ' A node is built only when no existing node under this
                                            ' type matched the element.
                                            If nodeCheckResult = False Then
                                                Dim elementNode As New TreeNode
                                                elementNode.ContextMenuStrip = Me.mnuAddNode
                                                ' The node text shows the Number, or the ID while Show
                                                ' UID is checked. The Tag is always the ID.
                                                If ShowUIDToolStripMenuItem.CheckState = CheckState.Unchecked Then
                                                    elementNode.Text = listE(count).properties("Number") & ": " & listE(count).properties("Name")
                                                Else
                                                    elementNode.Text = CStr(listE(count).properties("ID")) & ": " & listE(count).properties("Name")
                                                End If
                                                elementNode.Tag = listE(count).properties("ID")
                                                '--use the number when checking for level in the tree:
                                                Dim strNumber As String = listE(count).properties("Number")

                                                elementNode.ImageIndex = 2
                                                elementNode.SelectedImageIndex = 2
                                                If strNumber.Contains(".") Then
                                                    ' The parent number is every dotted part but the
                                                    ' last, e.g. "1.2.3" gives "1.2" and the node is
                                                    ' placed under "1.2". Numbers without a dot
                                                    ' go straight under the type node.
                                                    Dim arrNumbers() As String = Split(strNumber, ".")
                                                    Dim parentNumber As String = ""
                                                    Dim count2 As Integer
                                                    For count2 = 0 To arrNumbers.Length - 2
                                                        parentNumber = parentNumber & arrNumbers(count2) & "."
                                                    Next
                                                    parentNumber = parentNumber.Substring(0, parentNumber.Length - 1)

                                                    AddNewNode(node, parentNumber, elementNode)
                                                Else
                                                    AddNodes(node, elementNode)
                                                End If
                                            End If

                                        Next

                                        '--delete logic:  traverse the tree nodes to see whether the allocations still exist
                                        Dim n3 As TreeNode
                                        ' The tree is checked against the new list, and nodes whose
                                        ' elements are no longer in it are removed.
                                        For Each n3 In New ArrayList(node.Nodes)
                                            RemoveNode(n3, listE)
                                        Next

                                        ' One type node is handled for each type, so the search stops
                                        ' at the first match.
                                        Exit For
                                    End If
                                Next
                            End Sub))

                        End If

                    End If
                Next
            Next
            inPoll = False

            ' A close requested during this run is carried out here, and the timer is not
            ' restarted.
            If closePollThread Then
                CloseMainForm()
            Else
                pollThread.Change(prefs.pollingInterval * 1000, prefs.pollingInterval * 1000)  '--change from timeout
                safeToCloseMainForm = True
            End If


        Catch ex As Exception
            MsgBox("Error polling database: " & ex.Message, MsgBoxStyle.Critical)
            ' After an error the timer is restarted, so polling carries on at the usual interval.
            pollThread.Change(prefs.pollingInterval * 1000, prefs.pollingInterval * 1000)  '--change from timeout
            safeToCloseMainForm = True
        End Try
    End Sub

End Class
