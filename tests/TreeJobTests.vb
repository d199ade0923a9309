Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 5: the item tree's editing jobs, driven through MainForm's own menu, keys, label
''' edit and drag and drop, read back from the tree and the database.</summary>
Public Class TreeJobTests

    ''' <summary>
    ''' Set by Open and shared with Link, Rows and Links: the connection string and each created
    ''' item's Number mapped to its ID.
    ''' </summary>
    Private cn As String
    Private ids As Dictionary(Of String, Integer)

    ''' <summary>A project with the categories Capability and BusinessProcess, the given Capability
    ''' items, and MainForm on it with every node expanded.</summary>
    Private Function Open(ByVal writePerm As Boolean, ByVal ParamArray numbers() As String) As MainForm
        cn = TestApp.OpenProject(writePerm, "Capability", "BusinessProcess")
        ids = TestApp.AddItems(cn, "Capability", numbers)
        Return Shown()
    End Function

    Private Shared Function Shown() As MainForm
        Dim f = TestApp.ShowMainForm()
        f.treeCapability.ExpandAll()
        Return f
    End Function

    ''' <summary>Makes item a child of parent too (a copy in the tree).</summary>
    Private Sub Link(ByVal parent As String, ByVal item As String)
        ' An Entity holding only the category and an ID refers to the existing record;
        ' SetComprisedBy adds a second parent link and keeps the old one, so the item appears
        ' twice in the tree.
        Dim e As New Entity(New Dictionary(Of String, Object) From {{"entityType", "Capability"}, {"ID", ids(item)}}, cn)
        e.SetComprisedBy(ids(parent))
    End Sub

    ''' <summary>A click on an item of the tree's context menu (Mono raises ItemClicked from the mouse only).</summary>
    Friend Shared Sub Click(ByVal item As ToolStripItem)
        ' OnItemClicked is protected, so it is invoked by reflection on the item's owning
        ' ToolStrip, which raises ItemClicked with this item as if the mouse had clicked it.
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item.Owner, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    Private Shared Function Clicking(ByVal answer As DialogResult, ByVal item As ToolStripItem, Optional ByVal handle As Action(Of Form) = Nothing) As List(Of String)
        Return Dialogs.Answering(answer, Sub() Click(item), handle)
    End Function

    Private Shared Sub PressCtrlN(ByVal t As TreeView)
        ' Raises the tree's KeyDown with Ctrl+N through the protected OnKeyDown, as a key press
        ' would.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {New KeyEventArgs(Keys.Control Or Keys.N)})
    End Sub

    ''' <summary>Types text into the open label box and presses Enter.</summary>
    Private Shared Function TypeLabel(ByVal t As TreeView, ByVal text As String) As List(Of String)
        ' The label box is the tree's only visible TextBox child; Single throws if no label edit
        ' is open.
        Dim box = t.Controls.OfType(Of TextBox).Single(Function(b) b.Visible)
        Return Dialogs.Answering(DialogResult.OK, Sub()
                                                      ' Writing "x" first makes the final assignment a
                                                      ' real change even when the wanted text equals what
                                                      ' the box holds, such as "" in a blank new label.
                                                      box.Text = "x"
                                                      box.Text = text
                                                      ' EndEdit(False) commits the label rather than
                                                      ' cancelling it, so the tree's label checks run
                                                      ' inside Answering and any error dialog is
                                                      ' collected.
                                                      t.SelectedNode.EndEdit(False)
                                                  End Sub)
    End Function

    ''' <summary>Drags drag over target and drops it there, keys as DragEventArgs.KeyState (8 Ctrl, 32 Alt).</summary>
    Friend Shared Function Drop(ByVal t As TreeView, ByVal drag As TreeNode, ByVal target As TreeNode, ByVal keys As Integer) As List(Of String)
        Dim data As New DataObject(drag)
        target.EnsureVisible()
        ' The point is 2 pixels in from the target's left edge at half its height, converted to
        ' screen coordinates because DragEventArgs carries screen positions.
        Dim p = t.PointToScreen(New Drawing.Point(target.Bounds.X + 2, target.Bounds.Y + target.Bounds.Height \ 2))
        Dim both = DragDropEffects.Move Or DragDropEffects.Copy
        ' Both Move and Copy are allowed and the effect starts as None, so the tree's DragOver
        ' handler alone decides the effect.
        Dim over As New DragEventArgs(data, keys, p.X, p.Y, both, DragDropEffects.None)
        Return Dialogs.Answering(DialogResult.OK, Sub()
                                                      GetType(Control).GetMethod("OnDragOver", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {over})
                                                      ' Drop runs only when DragOver accepted the drag,
                                                      ' and with the effect it chose, as with a real drag
                                                      ' that the target refuses.
                                                      If over.Effect <> DragDropEffects.None Then GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {New DragEventArgs(data, keys, p.X, p.Y, both, over.Effect)})
                                                  End Sub)
    End Function

    ''' <summary>Every node of the tree shown with the given text.</summary>
    Private Shared Function Nodes(ByVal f As MainForm, ByVal text As String) As List(Of TreeNode)
        Dim found As New List(Of TreeNode)
        ' Walks depth-first from the root, so every copy of an item linked under several parents
        ' is found.
        Dim walk As Action(Of TreeNode) = Sub(n)
                                              If n.Text = text Then found.Add(n)
                                              For Each c As TreeNode In n.Nodes
                                                  walk(c)
                                              Next
                                          End Sub
        walk(f.treeCapability.Nodes(0))
        Return found
    End Function

    Private Shared Function Node(ByVal f As MainForm, ByVal text As String) As TreeNode
        ' The first match in depth-first order, which with copies is the one nearest the top of
        ' the tree.
        Return Nodes(f, text).First()
    End Function

    Private Shared Function Children(ByVal n As TreeNode) As String()
        Return n.Nodes.Cast(Of TreeNode).Select(Function(c) c.Text).ToArray()
    End Function

    ''' <summary>The Capability rows as "Number: Name", in Number order.</summary>
    Private Function Rows() As String()
        ' Rows are ordered by the Number1 to Number3 columns, not by the Number text.
        Return New myDatabase(cn).SelectDb("Capability", "[Number], [Name]", "1 = 1", "[Number1], [Number2], [Number3]").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & ": " & CStr(r(1))).ToArray()
    End Function

    ''' <summary>The hierarchy links as "parent number>child number", sorted.</summary>
    Private Function Links() As String()
        Dim db As New myDatabase(cn)
        ' An ID to Number map turns each Links row's parent and child IDs into numbers; only links
        ' with a Capability parent are read.
        Dim num = db.SelectDb("Capability", "[ID], [Number]", "1 = 1", "[ID]").Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r(0)), Function(r) CStr(r(1)))
        Return Sorted(db.SelectDb("Links", "[ParentID], [ChildID]", "[ParentCategory] = 'Capability'", "[ID]").Rows.Cast(Of DataRow).Select(Function(r) num(CInt(r(0))) & ">" & num(CInt(r(1)))).ToArray())
    End Function

    Private Shared Function Sorted(ByVal ParamArray items() As String) As String()
        ' Ordinal order puts "." (46) before ">" (62), so "1.2>1.2.1" sorts before "1>1.1";
        ' expected and actual link lists are both sorted this way.
        Return items.OrderBy(Function(x) x, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub AddNodeAndCtrlNCreateANumberedItemLinkedToTheParent()
        Dim f = Open(True, "1", "2", "2.1", "2.2", "2.3", "2.3.1", "2.3.2")
        Try
            Dim t = f.treeCapability
            t.SelectedNode = Node(f, "2.3: Item 2.3")
            ' addNode adds a blank child under the selected node and opens its label for editing.
            Click(f.addNode)
            Assert.Equal("", t.SelectedNode.Text)
            Assert.True(t.SelectedNode.IsEditing)
            Assert.Empty(TypeLabel(t, "Power"))
            ' The new item takes the next number after the last child, 2.3.2, so 2.3.3; it is
            ' selected and the property page shows its category and name.
            Assert.Equal({"2.3.1: Item 2.3.1", "2.3.2: Item 2.3.2", "2.3.3: Power"}, Children(Node(f, "2.3: Item 2.3")))
            Assert.Same(Node(f, "2.3.3: Power"), t.SelectedNode)
            Assert.Equal("Capability", f.TabProperties.TabPages("propertyPage").Text)
            Assert.Equal("Power", f.SplitContainer2.Panel1.Controls("txtName").Text)
            Assert.Contains("2.3.3: Power", Rows())
            Assert.Contains("2.3>2.3.3", Links())

            ' This is the Capability category node, so the new item is top level and takes number
            ' 3 after 1 and 2.
            t.SelectedNode = t.Nodes(0).Nodes(0)
            Click(f.addNode)
            TypeLabel(t, "Top")
            Assert.Equal({"1: Item 1", "2: Item 2", "3: Top"}, Children(t.Nodes(0).Nodes(0)))
            Assert.Contains("3: Top", Rows())

            t.SelectedNode = Node(f, "2.1: Item 2.1")
            ' Ctrl+N adds a sibling, not a child: it is numbered 2.4, after 2.3, but placed right
            ' after the selected 2.1.
            PressCtrlN(t)
            TypeLabel(t, "Sibling")
            Assert.Equal({"2.1: Item 2.1", "2.4: Sibling", "2.2: Item 2.2", "2.3: Item 2.3"}, Children(Node(f, "2: Item 2")))
            Assert.Contains("2>2.4", Links())

            t.SelectedNode = Node(f, "1: Item 1")
            Click(f.addNode)
            ' A blank label is refused and creates no record: 10 rows = the 7 starting items +
            ' Power, Top and Sibling. The box stays open, so the next TypeLabel names the same new
            ' node, which becomes 1.1.
            Assert.Equal({"Invalid tree node label." & ChrW(13) & "The label cannot be blank"}, TypeLabel(t, ""))
            Assert.Equal(10, Rows().Length)
            TypeLabel(t, "Named")
            Assert.Equal({"1.1: Named"}, Children(Node(f, "1: Item 1")))

            ' With Show UID on the labels read "ID: Name", yet the numbers come from the records.
            f.ShowUIDToolStripMenuItem.PerformClick()
            ' With IDs on the labels, the numbers still come from the records: 2.3 already has
            ' 2.3.1 to 2.3.3, so Uid gets 2.3.4, and Ctrl+N on 2.3.1 adds under 2.3 as 2.3.5.
            t.SelectedNode = Node(f, ids("2.3") & ": Item 2.3")
            Click(f.addNode)
            TypeLabel(t, "Uid")
            t.SelectedNode = Node(f, ids("2.3.1") & ": Item 2.3.1")
            PressCtrlN(t)
            TypeLabel(t, "Key")
            Assert.Contains("2.3.4: Uid", Rows())
            Assert.Contains("2.3.5: Key", Rows())
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteNodeRemovesTheItemAndItsDescendantsOrOneCopy()
        Dim f = Open(True, "1", "2", "2.1", "2.2", "2.3", "2.3.1", "2.3.2")
        Link("1", "2.2")
        Try
            Dim t = f.treeCapability
            ' The second link to 2.2 was written behind the form, so the tree is reloaded and
            ' expanded to show the copy under 1.
            Click(f.refreshTreeCapability)
            t.ExpandAll()
            t.SelectedNode = Node(f, "2.3: Item 2.3")
            Assert.Equal({"Are you sure you want to delete this node? All copies of this node and all child nodes will also be deleted."}, Clicking(DialogResult.Cancel, f.deleteNode))
            Assert.Equal(7, Rows().Length)
            ' Deleting 2.3 also deletes its children 2.3.1 and 2.3.2, leaving 4 rows.
            Clicking(DialogResult.OK, f.deleteNode)
            Assert.Equal({"2.1: Item 2.1", "2.2: Item 2.2"}, Children(Node(f, "2: Item 2")))
            Assert.Equal({"1: Item 1", "2: Item 2", "2.1: Item 2.1", "2.2: Item 2.2"}, Rows())
            Assert.Equal(Sorted("1>2.2", "2>2.1", "2>2.2"), Links())

            ' An item with two parents: No unlinks only the selected copy.
            t.SelectedNode = Node(f, "1: Item 1").Nodes(0)
            ' Because the item has another parent, a different question is asked; No removes only
            ' the link from 1 and keeps the record.
            Assert.Equal({"This node has been copied to other locations. Do you want to delete all copies of this node?"}, Clicking(DialogResult.No, f.deleteNode))
            Assert.Empty(Node(f, "1: Item 1").Nodes)
            Assert.Equal({"2.1: Item 2.1", "2.2: Item 2.2"}, Children(Node(f, "2: Item 2")))
            Assert.Equal(Sorted("2>2.1", "2>2.2"), Links())
            Assert.Contains("2.2: Item 2.2", Rows())

            ' Yes, then OK, deletes the item and every copy.
            Link("1", "2.2")
            Click(f.refreshTreeCapability)
            t.ExpandAll()
            t.SelectedNode = Node(f, "2.2: Item 2.2")
            ' Yes is followed by a second dialog starting "All copies"; the handler closes that
            ' one with OK, so two texts come back and the item, every copy and its links are gone.
            Dim texts = Clicking(DialogResult.Yes, f.deleteNode, Sub(d)
                                                                     If Dialogs.TextOf(d).StartsWith("All copies") Then
                                                                         d.DialogResult = DialogResult.OK
                                                                         d.Hide()
                                                                     End If
                                                                 End Sub)
            Assert.Equal(2, texts.Count)
            Assert.Empty(Nodes(f, "2.2: Item 2.2"))
            Assert.Equal({"1: Item 1", "2: Item 2", "2.1: Item 2.1"}, Rows())
            Assert.Equal({"2>2.1"}, Links())

            ' A copy that is the first of its parent's children goes, and so does the copy under
            ' its next sibling.
            For Each added In TestApp.AddItems(cn, "Capability", "3", "3.1", "3.2")
                ' The new items' IDs are merged into ids so that Link can find them.
                ids(added.Key) = added.Value
            Next
            Link("3.2", "3.1")
            ' Item 3.1 now has three parents, 3, 3.2 and 2, so three nodes; the copy under 2 is
            ' selected.
            Link("2", "3.1")
            Click(f.refreshTreeCapability)
            t.ExpandAll()
            t.SelectedNode = Nodes(f, "3.1: Item 3.1").Single(Function(n) n.Parent.Text = "2: Item 2")
            Assert.Equal(3, Nodes(f, "3.1: Item 3.1").Count)
            Assert.Equal(2, Clicking(DialogResult.Yes, f.deleteNode, Sub(d)
                                                                         If Dialogs.TextOf(d).StartsWith("All copies") Then
                                                                             d.DialogResult = DialogResult.OK
                                                                             d.Hide()
                                                                         End If
                                                                     End Sub).Count)
            Assert.Empty(Nodes(f, "3.1: Item 3.1"))
            ' Every copy of 3.1 is gone from the tree and the database, and 3 keeps only 3.2.
            Assert.Equal({"3.2: Item 3.2"}, Children(Node(f, "3: Item 3")))
            Assert.Equal({"1: Item 1", "2: Item 2", "2.1: Item 2.1", "3: Item 3", "3.2: Item 3.2"}, Rows())
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub UnlinkNodeRemovesOnlyTheLinkToThisParent()
        Dim f = Open(True, "1", "1.1", "3", "3.1")
        Try
            f.treeCapability.SelectedNode = Node(f, "3.1: Item 3.1")
            ' Unlink asks nothing; the node leaves the tree, but all 4 records stay and only the
            ' link 3>3.1 is removed.
            Assert.Empty(Clicking(DialogResult.OK, f.unlinkNode))
            Assert.Empty(Nodes(f, "3.1: Item 3.1"))
            Assert.Equal({"1>1.1"}, Links())
            Assert.Equal(4, Rows().Length)
            Click(f.refreshTreeCapability)
            ' After a reload, 3.1, now without a parent, shows at top level next to 1 and 3.
            Assert.Equal({"1: Item 1", "3: Item 3", "3.1: Item 3.1"}, Children(f.treeCapability.Nodes(0).Nodes(0)))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub RenumberNodeNumbersTheChildrenInTreeOrder()
        Dim f = Open(True, "1", "2", "2.1", "2.5", "2.5.3", "2.9", "4", "4.2")
        Try
            Dim t = f.treeCapability
            f.ShowUIDToolStripMenuItem.PerformClick()
            ' Renumbering 4 turns its only child 4.2 into 4.1; the node is found by its ID label
            ' while Show UID is on.
            t.SelectedNode = Node(f, ids("4") & ": Item 4")
            Click(f.renumberNode)
            Assert.Contains("4.1: Item 4.2", Rows())
            f.ShowUIDToolStripMenuItem.PerformClick()
            t.SelectedNode = Node(f, "2: Item 2")
            ' Children of 2 are numbered in tree order with the gaps closed (2.1, 2.5, 2.9 become
            ' 2.1, 2.2, 2.3), and descendants follow, so 2.5.3 becomes 2.2.1.
            Click(f.renumberNode)
            Assert.Equal({"2.1: Item 2.1", "2.2: Item 2.5", "2.3: Item 2.9"}, Children(Node(f, "2: Item 2")))
            Assert.Equal({"2.2.1: Item 2.5.3"}, Children(Node(f, "2.2: Item 2.5")))
            t.SelectedNode = t.Nodes(0).Nodes(0)
            ' Renumbering from the category node closes the top-level gap: 4 becomes 3 and its
            ' child becomes 3.1.
            Click(f.renumberNode)
            Assert.Equal({"1: Item 1", "2: Item 2", "3: Item 4"}, Children(t.Nodes(0).Nodes(0)))
            Assert.Equal({"1: Item 1", "2: Item 2", "2.1: Item 2.1", "2.2: Item 2.5", "2.2.1: Item 2.5.3", "2.3: Item 2.9", "3: Item 4", "3.1: Item 4.2"}, Rows())
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DragAndDropMovesLinksCopiesAndRenumbers()
        Dim f = Open(True, "1", "1.1", "1.2", "2", "2.1", "2.2", "3")
        Try
            Dim t = f.treeCapability
            ' A plain drop moves 2.1 under 1, placed right after the target, and selects it; with
            ' autoNumber off it keeps the number 2.1.
            Drop(t, Node(f, "2.1: Item 2.1"), Node(f, "1.1: Item 1.1"), 0)
            Assert.Equal({"1.1: Item 1.1", "2.1: Item 2.1", "1.2: Item 1.2"}, Children(Node(f, "1: Item 1")))
            Assert.Equal({"2.2: Item 2.2"}, Children(Node(f, "2: Item 2")))
            Assert.Same(Node(f, "2.1: Item 2.1"), t.SelectedNode)
            Assert.Equal("2.1", f.SplitContainer2.Panel1.Controls("txtNumber").Text)
            Assert.Equal(Sorted("1>1.1", "1>1.2", "1>2.1", "2>2.2"), Links())

            ' Ctrl (8) copies: a link 2.2>3 is added and no link is removed.
            Drop(t, Node(f, "3: Item 3"), Node(f, "2.2: Item 2.2"), 8)
            Assert.Equal({"3: Item 3"}, Children(Node(f, "2.2: Item 2.2")))
            Assert.Equal(Sorted("1>1.1", "1>1.2", "1>2.1", "2.2>3", "2>2.2"), Links())

            f.prefs.autoNumber = True
            ' With autoNumber on, moving 2.2 after 1.1 renumbers 1's children in tree order, and
            ' the moved item's child 3 becomes 1.2.1.
            Drop(t, Node(f, "2.2: Item 2.2"), Node(f, "1.1: Item 1.1"), 0)
            Assert.Equal({"1.1: Item 1.1", "1.2: Item 2.2", "1.3: Item 2.1", "1.4: Item 1.2"}, Children(Node(f, "1: Item 1")))
            Assert.Equal({"1: Item 1", "1.1: Item 1.1", "1.2: Item 2.2", "1.2.1: Item 3", "1.3: Item 2.1", "1.4: Item 1.2", "2: Item 2"}, Rows())
            Assert.Equal(Sorted("1>1.1", "1>1.2", "1>1.3", "1>1.4", "1.2>1.2.1"), Links())

            ' Alt (32) links 1.3 under 1.2 after its child 1.2.1 while keeping it under 1, so it
            ' shows twice with its number unchanged.
            Drop(t, Node(f, "1.3: Item 2.1"), Node(f, "1.2.1: Item 3"), 32)
            Assert.Equal({"1.2.1: Item 3", "1.3: Item 2.1"}, Children(Node(f, "1.2: Item 2.2")))
            Assert.Equal(2, Nodes(f, "1.3: Item 2.1").Count)
            Assert.Contains("1.2>1.3", Links())

            ' The top node of another tree is no item of a category: it is refused, and nothing moves.
            Using other As New TreeView
                other.Nodes.Add("Other")
                ' A node from another TreeView is refused without any dialog.
                Assert.Empty(Drop(t, other.Nodes(0), Node(f, "1.2.1: Item 3"), 0))
            End Using
            Assert.Equal({"1.2.1: Item 3", "1.3: Item 2.1"}, Children(Node(f, "1.2: Item 2.2")))
            Assert.Empty(Nodes(f, "Other"))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub RefreshTreeReloadsAndShowUIDSwitchesTheLabels()
        Dim f = Open(True, "1", "1.1")
        Try
            Dim other As New Entity(New Dictionary(Of String, Object) From {{"entityType", "Capability"}, {"ID", ids("1.1")}}, cn)
            other.RefreshProperties()
            other.properties("Name") = "Renamed"
            ' The record is renamed behind the form and a BusinessProcess item is added, so only
            ' the reload can show either change.
            other.UpdateRecord(other.properties)
            TestApp.AddItems(cn, "BusinessProcess", "1")
            Click(f.refreshTreeCapability)
            f.treeCapability.ExpandAll()
            Assert.Equal({"1.1: Renamed"}, Children(Node(f, "1: Item 1")))
            ' The second category node is BusinessProcess, which now holds its new item.
            Assert.Equal({"1: Item 1"}, Children(f.treeCapability.Nodes(0).Nodes(1)))

            ' Show UID switches labels to "ID: Name" down the tree; clicking it again restores
            ' "Number: Name".
            f.ShowUIDToolStripMenuItem.PerformClick()
            Assert.Equal(ids("1") & ": Item 1", f.treeCapability.Nodes(0).Nodes(0).Nodes(0).Text)
            Assert.Equal(ids("1.1") & ": Renamed", f.treeCapability.Nodes(0).Nodes(0).Nodes(0).Nodes(0).Text)
            f.ShowUIDToolStripMenuItem.PerformClick()
            Assert.Equal({"1.1: Renamed"}, Children(Node(f, "1: Item 1")))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutWritePermissionTheTreeJobsChangeNothing()
        Dim f = Open(False, "1", "1.1", "2")
        Try
            Dim t = f.treeCapability
            Dim before = Rows(), links0 = Links()
            Dim one = Node(f, "1.1: Item 1.1")
            Dim texts As New List(Of String)
            ' Each menu job is clicked on the same selected node with OK ready for any dialog;
            ' without write permission none opens a dialog or changes the tree or the database.
            For Each item In {f.addNode, f.deleteNode, f.unlinkNode, f.renumberNode}
                t.SelectedNode = one
                texts.AddRange(Clicking(DialogResult.OK, item))
            Next
            t.SelectedNode = one
            PressCtrlN(t)
            ' Ctrl+N and a drop are refused the same way, so no dialog texts are collected.
            texts.AddRange(Drop(t, one, Node(f, "2: Item 2"), 0))
            Assert.Empty(texts)
            Assert.Equal({"1.1: Item 1.1"}, Children(Node(f, "1: Item 1")))
            Assert.Equal({"1: Item 1", "2: Item 2"}, Children(t.Nodes(0).Nodes(0)))
            Assert.Equal(before, Rows())
            Assert.Equal(links0, Links())
        Finally
            f.Dispose()
        End Try
    End Sub
End Class
