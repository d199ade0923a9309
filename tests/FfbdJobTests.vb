Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>An item's functional flow diagram, opened from the tree menu "Show FFBD" as a user does.</summary>
Public Class FfbdJobTests
    ''' <summary>
    ''' Binding flags for reaching the forms' non-public instance members by reflection, so tests
    ''' can call event handlers and read private fields directly, as WinForms would when raising
    ''' those events.
    ''' </summary>
    Private Const Hidden = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Function 1 with children 1.1-1.3 (made out of order), Function 2, and data items:
    ''' 3 into 1.1; 1 out of 1.1 into 1.2; 2 out of 1.2 into 1.3. MainForm shown, item 1 selected.</summary>
    Private Class Project
        ''' <summary>
        ''' cn is the project connection returned by TestApp.OpenProject; f and d map an item's
        ''' number to its database ID for Functions and DataItems; mf is the shown main form and one
        ''' is the tree node of Function 1.
        ''' </summary>
        Public cn As String, f, d As Dictionary(Of String, Integer), mf As MainForm, one As TreeNode
    End Class

    Private Shared Function Open(ByVal writePerm As Boolean) As Project
        Dim p As New Project With {.cn = TestApp.OpenProject(writePerm, "Function", "DataItem")}
        Dim schema As New Schema(p.cn)
        schema.AddRelationship("Function", "DataItem", "Input", "Input To")
        schema.AddRelationship("Function", "DataItem", "Output", "Output From")
        ' The children are added as 1.2, 1.1, 1.3, so a diagram that comes out as 1.1, 1.2, 1.3
        ' was sorted by number rather than by creation order.
        p.f = TestApp.AddItems(p.cn, "Function", "1", "1.2", "1.1", "1.3", "2")
        p.d = TestApp.AddItems(p.cn, "DataItem", "1", "2", "3")
        ' Each triple is {function number, relationship, data item number}; for example {"1.1",
        ' "Input", "3"} links Function 1.1 to DataItem 3 through the forward name "Input".
        For Each l In {({"1.1", "Input", "3"}), ({"1.1", "Output", "1"}), ({"1.2", "Input", "1"}), ({"1.2", "Output", "2"}), ({"1.3", "Input", "2"})}
            Item(p, l(0)).CreateLink(l(1), p.d(l(2)))
        Next
        p.mf = TestApp.ShowMainForm()
        ' Nodes(0).Nodes(0) reaches the heading whose children are the items; Single throws unless
        ' exactly one node reads "1: Item 1", and the selection made next is the node that the
        ' tree menu acts on.
        p.one = p.mf.treeCapability.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "1: Item 1")
        p.mf.treeCapability.SelectedNode = p.one
        Return p
    End Function

    Private Shared Sub Close(ByVal p As Project)
        ' ToList copies the open forms first, because disposing a form removes it from
        ' Application.OpenForms during the loop.
        For Each dg In Application.OpenForms.OfType(Of Diagram_FFBD).ToList()
            dg.Dispose()
        Next
        p.mf.Dispose()
    End Sub

    Private Shared Function Item(ByVal p As Project, ByVal number As String) As Entity
        ' Only the ID and entityType are supplied, which is enough for the link, diagram and
        ' relation calls made here; a number missing from p.f throws KeyNotFoundException, which
        ' is why 1.2.1 is built separately in its own test.
        Return New Entity(New Dictionary(Of String, Object) From {{"ID", p.f(number)}, {"entityType", "Function"}}, p.cn)
    End Function

    ''' <summary>A tree menu item clicked on the selected node; returns the dialogs it showed.</summary>
    Private Shared Function TreeMenu(ByVal p As Project, ByVal menuItem As ToolStripItem, Optional ByVal answer As DialogResult = DialogResult.OK) As List(Of String)
        ' The private handler is called as the tree's context menu would call it, with the clicked
        ' item in the event args; Dialogs.Answering replies to each dialog with answer and returns
        ' the texts of the dialogs that were shown.
        Return Dialogs.Answering(answer, Sub() GetType(MainForm).GetMethod("mnuAddNode_ItemClicked", Hidden).Invoke(p.mf, {p.mf.mnuAddNode, New ToolStripItemClickedEventArgs(menuItem)}))
    End Function

    Private Shared Function ShowFfbd(ByVal p As Project) As Diagram_FFBD
        ' Showing must raise no dialog, and afterwards exactly one FFBD form may be open, since
        ' Single throws otherwise.
        Assert.Empty(TreeMenu(p, p.mf.showFFBDDiagram))
        Return Application.OpenForms.OfType(Of Diagram_FFBD).Single()
    End Function

    Private Shared Function Pic(ByVal dg As Diagram_FFBD) As Picture_FFBD
        ' mPicture is the form's drawing model, which holds the elements, data and display flags
        ' that the asserts read.
        Return GetType(Diagram_FFBD).GetField("mPicture", Hidden).GetValue(dg)
    End Function

    ''' <summary>The elements of a branch in order: an entity's number, else its type (and tag).</summary>
    Private Shared Function Elements(ByVal br As Branch) As List(Of String)
        Dim list As New List(Of String)
        ' Walks the branch's linked list from Head through NextItem until it reaches Nothing.
        Dim e = br.Head
        Do Until e Is Nothing
            ' The entity number is trimmed before use; other elements join their type and tag with
            ' no separator, and a plain OR is written as "OR" in the expectations.
            If e.Value.picElmType = "Entity" Then list.Add(e.Value.number.Trim()) Else list.Add(e.Value.picElmType & e.Value.tag)
            e = e.NextItem
        Loop
        Return list
    End Function

    ''' <summary>The data items shown, in number order, as "number:producers>consumers".</summary>
    Private Shared Function DataFlows(ByVal dg As Diagram_FFBD) As List(Of String)
        ' Producers come from outputFrom and consumers from inputsTo; for example, data item 3 has
        ' no producer and feeds 1.1, so it reads "3:>1.1".
        Return Pic(dg).data.OrderBy(Function(x) x.mValue.number).Select(Function(x) x.mValue.number.Trim() & ":" &
                   String.Join(",", x.outputFrom.Select(Function(e) e.number)) & ">" & String.Join(",", x.inputsTo.Select(Function(e) e.number))).ToList()
    End Function

    ''' <summary>Presses (and for a drag moves and releases) the mouse on the canvas, as picCanvas gets it.</summary>
    Private Shared Sub Mouse(ByVal dg As Diagram_FFBD, ByVal button As MouseButtons, ByVal at As PicElm, Optional ByVal dropOn As PicElm = Nothing)
        ' An entity's box and a line's middle lie 50 right and down of X1, Y1; an OR's circle 20 right.
        Dim raise = Sub(ev As String, el As PicElm) GetType(Diagram_FFBD).GetMethod("picCanvas_" & ev, Hidden).Invoke(dg, {dg.picCanvas, New MouseEventArgs(button, 1, el.X1 + If(TypeOf el Is ORConstruct, 20, 50), el.Y1 + 50, 0)})
        ' A right press on its own sets the element that the canvas menu items then act on, so the
        ' tests press before each PerformClick.
        raise("MouseDown", at)
        ' With dropOn, the press is followed by a move and a release at dropOn's point, which
        ' makes a drag; without it, no MouseUp is raised.
        If dropOn IsNot Nothing Then
            raise("MouseMove", dropOn)
            raise("MouseUp", dropOn)
        End If
    End Sub

    ''' <summary>Raises one canvas mouse event (MouseDown, MouseMove or MouseUp) at x, y.</summary>
    Private Shared Sub Canvas(ByVal dg As Diagram_FFBD, ByVal ev As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' Uses raw coordinates, for points that no element covers, such as empty canvas.
        GetType(Diagram_FFBD).GetMethod("picCanvas_" & ev, Hidden).Invoke(dg, {dg.picCanvas, New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ''' <summary>A shape of a kind that the program does not have; counts the ones made from stored bytes.</summary>
    <Serializable>
    Public Class OtherShape
        Inherits PicEntity
        ''' <summary>
        ''' A shared counter that a test resets to 0 before a load, so any nonzero value shows that
        ''' the loader built an instance.
        ''' </summary>
        Public Shared Made As Integer
        Public Sub New(ByVal branchID As Guid, ByVal nodeTag As Integer)
            ' Placed at 0, 0 on the given branch, with nodeTag used as the entity ID the shape
            ' stands for.
            MyBase.New(branchID, 0, 0, "Function", "9:Other", nodeTag)
        End Sub
        ''' <summary>
        ''' Runs after the serializer rebuilds an instance from stored bytes, so objects made
        ''' through the constructor are not counted.
        ''' </summary>
        <Runtime.Serialization.OnDeserialized>
        Private Sub Counted(ByVal context As Runtime.Serialization.StreamingContext)
            Made += 1
        End Sub
    End Class

    <Fact>
    Public Sub ShowFfbdDrawsTheChildrenInNumberOrderForOneUserAtATime()
        Dim p = Open(True)
        Try
            ' The parent of item 1 is a heading node, which the menu refuses with a message and no
            ' form.
            p.mf.treeCapability.SelectedNode = p.one.Parent
            Assert.Equal({"You cannot show a diagram of a heading node."}, TreeMenu(p, p.mf.showFFBDDiagram))
            p.mf.treeCapability.SelectedNode = p.one
            Dim dg = ShowFfbd(p)
            Assert.Equal("1: Item 1", dg.Text)
            ' The children follow in number order, and the branch ends with a trailing Line
            ' element.
            Assert.Equal({"1.1", "1.2", "1.3", "Line"}, Elements(Pic(dg).elements))
            ' Number order is also left-to-right order on the canvas.
            Assert.True(Pic(dg).GetEntity(p.f("1.1")).X1 < Pic(dg).GetEntity(p.f("1.2")).X1)
            ' An open diagram holds a lock stored in the database under diagram kind, entity type
            ' and ID, so a second show is refused and no second form opens.
            Assert.True(New DiagramLock("FFBD", "Function", p.f("1"), p.cn).Locked)
            Assert.StartsWith("The diagram is currently locked for editing", TreeMenu(p, p.mf.showFFBDDiagram).Single())
            Assert.Single(Application.OpenForms.OfType(Of Diagram_FFBD))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingSavesTheDiagramAndItsPictureInTheDiagramFolderAndFreesTheLock()
        Dim p = Open(True)
        Try
            Dim dg = ShowFfbd(p)
            ' Dragging 1.3 onto 1.1 puts 1.3 in front of 1.1.
            Mouse(dg, MouseButtons.Left, Pic(dg).GetEntity(p.f("1.3")), Pic(dg).GetEntity(p.f("1.1")))
            Assert.Equal({"1.3", "1.1", "1.2", "Line"}, Elements(Pic(dg).elements))
            Dim export = Path.Combine(p.mf.prefs.diagramPath, "export.jpg")
            ' The export path is set beforehand; the answer callback clicks Save in the Save As
            ' form, so the file is written there.
            dg.SaveImageFileDialog.FileName = export
            Assert.Equal({"Save As"}, Dialogs.Answering(DialogResult.OK, Sub() dg.ExportAsToolStripMenuItem.PerformClick(),
                                                         Sub(f) f.Controls.OfType(Of Button).Single(Function(b) b.Text = "Save").PerformClick()))
            Assert.True(File.Exists(export))
            ' Copying to the clipboard shows no dialog.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.CopyToolStripMenuItem.PerformClick()))

            ' Closing with write permission saves without asking; it writes the picture file,
            ' frees the lock and stores the diagram.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.Close()))
            Using img = Image.FromFile(Path.Combine(p.mf.prefs.diagramPath, "FunctionFFBDFig1.jpg"))
                ' Checking the size only confirms that a real drawing was written rather than an
                ' empty image.
                Assert.True(img.Width > 300 AndAlso img.Height > 100)
            End Using
            Assert.False(New DiagramLock("FFBD", "Function", p.f("1"), p.cn).Locked)
            Assert.True(Item(p, "1").hasDiagram("FFBD"))

            dg = ShowFfbd(p)
            ' A reopened diagram keeps the stored order instead of being rebuilt in number order.
            Assert.Equal({"1.3", "1.1", "1.2", "Line"}, Elements(Pic(dg).elements))
            ' Dispose skips the form's close path, so the lock stays until the tree menu's unlock
            ' item clears it.
            dg.Dispose()   ' left locked, as after a crash
            Assert.Equal({"Diagram has been unlocked."}, TreeMenu(p, p.mf.unlockFFBD))
            Assert.False(New DiagramLock("FFBD", "Function", p.f("1"), p.cn).Locked)
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub StoredDiagramsLoadWithTheirConstructsAndDataButNoOtherKindsOfObject()
        Dim p = Open(True)
        Try
            Dim dg = ShowFfbd(p)
            ' Each right press picks the element that the next insert acts on; AND asks for a
            ' branch count through one dialog, while LOOP asks for nothing.
            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.2")))
            Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() dg.InsertANDBranchToolStripMenuItem.PerformClick()))
            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.1")))
            dg.InsertLOOPToolStripMenuItem.PerformClick()
            ' The colour is set on the dialog beforehand, because answering OK keeps whatever
            ' colour it holds.
            dg.dlgFillColor.Color = Color.Red
            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.3")))
            Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() dg.SelectFillColour.PerformClick()))
            dg.ShowDataItemsToolStripMenuItem1.PerformClick()
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.Close()))

            dg = ShowFfbd(p)
            Dim picture = Pic(dg)
            ' The loop sits before 1.1 and the AND before 1.2; an AND is listed as "OR", and only
            ' andOR tells it apart.
            Assert.Equal({"ORLOOP", "1.1", "OR", "1.2", "1.3", "Line"}, Elements(picture.elements))
            Assert.Equal("AND", CType(picture.elements.Head.NextItem.NextItem.Value, ORConstruct).andOR)
            Assert.Equal(Color.Red.ToArgb(), picture.GetEntity(p.f("1.3")).FillColor.ToArgb())
            Assert.True(picture.showData)
            ' Three data items: each stored link shows its data item once.
            Assert.Equal(3, picture.data.Count)
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.Close()))

            ' A stored diagram that holds a shape of a kind the program does not have is refused
            ' before any such shape is made.
            Dim altered As New Picture_FFBD(100, 100, "Function", "FFBD")
            ' The stored diagram of item 1 is overwritten with a picture that holds a shape of a
            ' type that no diagram uses.
            altered.Add(New OtherShape(altered.firstBranch, p.f("1.1")))
            altered.SavePictureBinary(Item(p, "1"), "FFBD")
            OtherShape.Made = 0
            ' No answers the refusal dialogs; the first returned text is the refusal, which names
            ' the type's full name.
            Dim shown = TreeMenu(p, p.mf.showFFBDDiagram, DialogResult.No)
            ' Zero shows that the type was rejected while reading the stream, before any instance
            ' was rebuilt.
            Assert.Equal(0, OtherShape.Made)
            Assert.StartsWith("The stored diagram holds a type that no diagram has: " & GetType(OtherShape).FullName, shown.First())
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub LeftDragMovesWhatWasPressedOnWithAllItHoldsAndPansFromEmptyCanvas()
        Dim p = Open(True)
        Try
            Dim dg = ShowFfbd(p)
            Dim picture = Pic(dg)
            Dim e11 = picture.GetEntity(p.f("1.1")), e13 = picture.GetEntity(p.f("1.3"))
            ' A click on 1.3, then a drag from the empty canvas below it onto 1.1: a pan, no move.
            Canvas(dg, "MouseDown", MouseButtons.Left, e13.X1 + 50, e13.Y1 + 50)
            ' The click selects 1.3, so the next press checks that a selection does not turn a
            ' press on empty canvas into a move.
            Canvas(dg, "MouseUp", MouseButtons.Left, e13.X1 + 50, e13.Y1 + 50)
            ' Y1 + 95 lies below 1.3's box (its middle is at Y1 + 50), so the press lands on empty
            ' canvas and the drag pans.
            Canvas(dg, "MouseDown", MouseButtons.Left, e13.X1 + 50, e13.Y1 + 95)
            Canvas(dg, "MouseMove", MouseButtons.Left, e11.X1 + 50, e11.Y1 + 50)
            Canvas(dg, "MouseUp", MouseButtons.Left, e11.X1 + 50, e11.Y1 + 50)
            Assert.Equal({"1.1", "1.2", "1.3", "Line"}, Elements(picture.elements))

            ' An OR whose lower branch starts with a nested OR before 1.1, dragged into the upper
            ' branch of another OR, takes 1.1 along on its branch.
            Dim insertOr = Sub(at As PicElm)
                               Mouse(dg, MouseButtons.Right, at)
                               Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() dg.InsertORBranchToolStripMenuItem.PerformClick()))
                           End Sub
            ' The OR inserted before 1.1 becomes the head of the top-level list.
            insertOr(e11)
            Dim outer = CType(picture.elements.Head.Value, ORConstruct)
            ' Dropping 1.1 on the head of the outer OR's second branch, which is that branch's
            ' Line, moves 1.1 into the branch.
            Mouse(dg, MouseButtons.Left, e11, outer.br(1).Head.Value)
            ' The nested OR goes in front of 1.1 inside that branch, so it becomes the branch head
            ' read next.
            insertOr(e11)
            Dim nested = outer.br(1).Head.Value
            insertOr(e13)
            ' The top level is now outer, 1.2, this OR, 1.3, so the third element is the new OR.
            Dim other = CType(picture.elements.Head.NextItem.NextItem.Value, ORConstruct)
            ' Dropping outer onto the Line heading other's first branch moves the whole construct
            ' there.
            Mouse(dg, MouseButtons.Left, outer, other.br(0).Head.Value)
            Assert.Equal({"1.2", "OR", "1.3", "Line"}, Elements(picture.elements))
            Assert.Equal({"OR", "Line"}, Elements(other.br(0)))
            Assert.Equal({"OR", "1.1", "Line"}, Elements(outer.br(1)))
            ' 1.1 moved along with its branch and stays on the same row as the nested OR.
            Assert.Equal(nested.Y1, e11.Y1)
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub DataItemsLinkAnOutputOfAChildsOwnPartToThatChild()
        Dim p = Open(True)
        Try
            ' 1.2.1, a part of 1.2, outputs data item 4, which 1.3 takes in after data item 2.
            Dim part As New Entity(New Dictionary(Of String, Object) From {{"ID", TestApp.AddItems(p.cn, "Function", "1.2.1")("1.2.1")}, {"entityType", "Function"}}, p.cn)
            part.SetComprisedBy(p.f("1.2"))
            Dim four = TestApp.AddItems(p.cn, "DataItem", "4")("4")
            part.CreateLink("Output", four)
            Item(p, "1.3").CreateLink("Input", four)
            Dim dg = ShowFfbd(p)
            dg.ShowDataItemsToolStripMenuItem1.PerformClick()
            ' Data item 4 is shown as an output of 1.2, the child drawn on the diagram, and 1.2.1
            ' does not appear; the list stays in number order.
            Assert.Equal({"1:1.1>1.2", "2:1.2>1.3", "3:>1.1", "4:1.2>1.3"}, DataFlows(dg))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub CanvasMenuAddsCreatesUnlinksAndDeletesItemsInTreeAndDatabase()
        Dim p = Open(True)
        Try
            Dim dg = ShowFfbd(p)
            Dim children = Function() p.one.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()
            Dim linked = Function() Item(p, "1").GetRelatedItems("Comprises").Select(Function(r) r(1)).ToList()

            ' The answer callback selects the existing "2: Item 2" in the list and confirms, which
            ' adds it as a child of item 1.
            Assert.Equal({"Add Function"}, Dialogs.Answering(DialogResult.OK, Sub() dg.AddEntityToolstripMenuItem.PerformClick(),
                Sub(f)
                    Dim l = CType(f, ListAllEntities)
                    l.lstEntities.SelectedIndex = l.lstEntities.Items.IndexOf("2: Item 2")
                    l.btnOK.PerformClick()
                End Sub))
            Dim proposed As String = Nothing
            ' The callback records the number proposed for the new item before creating it; 1.4
            ' follows the highest child number, 1.3.
            Assert.Equal({"Create New Entity"}, Dialogs.Answering(DialogResult.OK, Sub() dg.InsertToolStripMenuItem.PerformClick(),
                Sub(f)
                    Dim c = CType(f, CreateNewEntity)
                    proposed = c.txtNumber.Text
                    c.txtName.Text = "New step"
                    c.btnCreate.PerformClick()
                End Sub))
            Assert.Equal("1.4", proposed)
            Assert.Equal({"Create New Entity", "Error creating new item from diagram: The Number field cannot be blank."}, Dialogs.Answering(DialogResult.OK, Sub() dg.InsertToolStripMenuItem.PerformClick(),
                Sub(f) If TypeOf f Is CreateNewEntity Then CType(f, CreateNewEntity).txtNumber.Text = "" : CType(f, CreateNewEntity).btnCreate.PerformClick()))
            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.2")))
            ' Cancelling the delete confirmation leaves 1.2 in the tree, the database and the
            ' diagram.
            Assert.Single(Dialogs.Answering(DialogResult.Cancel, Sub() dg.DeleteToolStripMenuItem.PerformClick()))   ' the box stays where it was
            Assert.Equal({"1.1: Item 1.1", "1.2: Item 1.2", "1.3: Item 1.3", "2: Item 2", "1.4: New step"}, children())
            Assert.Equal({"1.1", "1.2", "1.3", "1.4", "2"}, linked())
            ' Added items are appended in the order they were added, ahead of the trailing Line,
            ' not sorted.
            Assert.Equal({"1.1", "1.2", "1.3", "2", "1.4", "Line"}, Elements(Pic(dg).elements))

            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("2")))
            ' Unlink shows no dialog; it takes 2 off the diagram, the tree and the comprises links
            ' but keeps the item in the database.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.UnlinkToolStripMenuItem.PerformClick()))
            ' The tree node's Tag holds the database ID of the item just created.
            Dim newID = CInt(p.one.LastNode.Tag)
            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(newID))
            Assert.Equal({"Are you sure you want to delete this node? All copies of this node and all child nodes will also be deleted."},
                         Dialogs.Answering(DialogResult.OK, Sub() dg.DeleteToolStripMenuItem.PerformClick()))
            Assert.Equal({"1.1: Item 1.1", "1.2: Item 1.2", "1.3: Item 1.3"}, children())
            Assert.Equal({"1.1", "1.2", "1.3"}, linked())
            Assert.Equal({"1.1", "1.2", "1.3", "Line"}, Elements(Pic(dg).elements))
            ' Both IDs are queried so the result shows which row is left: only the unlinked item.
            Dim kept = New myDatabase(p.cn).SelectDb("Function", "[ID]", "[ID] IN (" & p.f("2") & ", " & newID & ")", "[ID]")
            Assert.Equal({p.f("2")}, kept.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))   ' the unlinked item stays, the deleted one goes
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub CanvasMenuInsertsBranchConstructsAndColours()
        Dim p = Open(True)
        Try
            Dim dg = ShowFfbd(p)
            Dim picture = Pic(dg)
            Mouse(dg, MouseButtons.Right, picture.GetEntity(p.f("1.2")))
            ' OK keeps the default branch count; the AND below gets 3 through the dialog's text
            ' box.
            Assert.Equal({"Number of Branches"}, Dialogs.Answering(DialogResult.OK, Sub() dg.InsertORBranchToolStripMenuItem.PerformClick()))
            Mouse(dg, MouseButtons.Right, picture.GetEntity(p.f("1.3")))
            Assert.Equal({"Number of Branches"}, Dialogs.Answering(DialogResult.OK, Sub() dg.InsertANDBranchToolStripMenuItem.PerformClick(),
                                                                   Sub(f) f.Controls.OfType(Of TextBox).Single().Text = "3"))
            Mouse(dg, MouseButtons.Right, picture.GetEntity(p.f("1.1")))
            dg.InsertLOOPToolStripMenuItem.PerformClick()
            Assert.Equal({"ORLOOP", "1.1", "OR", "1.2", "OR", "1.3", "Line"}, Elements(picture.elements))
            ' The third node (after the loop and 1.1) is the OR inserted before 1.2; the fifth is
            ' the AND before 1.3.
            Dim orItem = picture.elements.Head.NextItem.NextItem
            Dim andOr = CType(picture.elements.Head.NextItem.NextItem.NextItem.NextItem.Value, ORConstruct)
            Assert.Equal({"OR", "AND"}, {CType(orItem.Value, ORConstruct).andOR, andOr.andOR})
            Assert.Equal(3, andOr.br.Length)

            ' The press lands on the OR's circle, 20 right of X1, which targets the construct
            ' itself, and AddBranch adds a third branch without a dialog.
            Mouse(dg, MouseButtons.Right, orItem.Value)
            dg.AddBranchToolStripMenuItem.PerformClick()
            Dim branches = CType(orItem.Value, ORConstruct).br
            Assert.Equal(3, branches.Length)
            ' A press on a branch's first element, here its Line, picks that branch for deletion.
            Mouse(dg, MouseButtons.Right, branches(2).Head.Value)
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.DeleteBranchToolStripMenuItem.PerformClick()))
            Assert.Equal(2, CType(orItem.Value, ORConstruct).br.Length)
            Mouse(dg, MouseButtons.Right, CType(orItem.Value, ORConstruct).br(0).Head.Value)
            ' A two-branch OR refuses to lose another branch and shows a message instead.
            Assert.StartsWith("If you only require one branch", Dialogs.Answering(DialogResult.OK, Sub() dg.DeleteBranchToolStripMenuItem.PerformClick()).Single())

            dg.dlgFillColor.Color = Color.Red
            Mouse(dg, MouseButtons.Right, picture.GetEntity(p.f("1.1")))
            Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() dg.SelectFillColour.PerformClick()))
            ' Fill and text colour both come from dlgFillColor, so it is reset between the two
            ' menu items.
            dg.dlgFillColor.Color = Color.Yellow
            Mouse(dg, MouseButtons.Right, picture.GetEntity(p.f("1.1")))
            Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() dg.SelectTextColour.PerformClick()))
            Assert.Equal({Color.Red.ToArgb(), Color.Yellow.ToArgb()}, {picture.GetEntity(p.f("1.1")).FillColor.ToArgb(), picture.GetEntity(p.f("1.1")).text_colour.ToArgb()})
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub DiagramMenuShowsDataZoomsSavesAndResets()
        Dim p = Open(True)
        Try
            Dim dg = ShowFfbd(p)
            dg.ShowDataItemsToolStripMenuItem1.PerformClick()
            dg.ShowUIDToolStripMenuItem.PerformClick()
            ' The canvas menu toggles and the Diagram menu's check mark stay in step.
            Assert.True(Pic(dg).showData AndAlso Pic(dg).showUID AndAlso dg.ShowDataItemsToolStripMenuItem1.Checked)
            Dim flows = Function() DataFlows(dg)
            Assert.Equal({"1:1.1>1.2", "2:1.2>1.3", "3:>1.1"}, flows())
            dg.RefreshDiagramToolStripMenuItem.PerformClick()
            dg.RefreshDiagramToolStripMenuItem.PerformClick()
            ' Each refresh rebuilds the data flows without duplicating them.
            Assert.Equal({"1:1.1>1.2", "2:1.2>1.3", "3:>1.1"}, flows())   ' the refreshes add no copies

            ' Element 0 of the view matrix is the horizontal scale, so it reads the zoom factor.
            Dim zoom = Function() CType(GetType(Diagram_FFBD).GetField("viewMatrix", Hidden).GetValue(dg), Drawing2D.Matrix).Elements(0)
            Dim width = dg.picCanvas.Width
            dg.ZoomInToolStripMenuItem.PerformClick()
            ' One zoom-in step scales by 1.25, and the canvas grows to match.
            Assert.Equal(1.25F, zoom())
            Assert.True(dg.picCanvas.Width > width)
            ' Ctrl+A resets the zoom to 1.0.
            GetType(Diagram_FFBD).GetMethod("Diagram_FFBD_KeyDown", Hidden).Invoke(dg, {dg, New KeyEventArgs(Keys.Control Or Keys.A)})
            Assert.Equal(1.0F, zoom())
            ' A wheel delta of 120, one notch, zooms in one step; Panel1 is passed as the sender.
            GetType(Diagram_FFBD).GetMethod("picCanvas_MouseWheel", Hidden).Invoke(dg, {dg.Panel1, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120)})
            Assert.Equal(1.25F, zoom())
            dg.MouseCursorToolStripMenuItem.PerformClick()
            Assert.True(dg.lblMouse.Visible)

            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.2")))
            dg.InsertLOOPToolStripMenuItem.PerformClick()
            ' Saving now stores the diagram without closing the form.
            dg.SaveTheDiagramNowToolStripMenuItem.PerformClick()
            Assert.True(Item(p, "1").hasDiagram("FFBD"))
            ' The reset warning is answered OK; the diagram returns to number order and the stored
            ' diagram is removed.
            Assert.Equal({"Warning! This will revert the diagram to the initial linear sequence.  Are you sure you wish to proceed?"},
                         Dialogs.Answering(DialogResult.OK, Sub() dg.ResetDiagramToolStripMenuItem.PerformClick()))
            Assert.Equal({"1.1", "1.2", "1.3", "Line"}, Elements(Pic(dg).elements))
            Assert.False(Item(p, "1").hasDiagram("FFBD"))
        Finally
            Close(p)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutWritePermissionNothingIsSaved()
        Dim p = Open(False)
        Try
            Dim earlier As New Picture_FFBD(100, 100, "Function", "FFBD")
            ' The save is done through the model, so it works without write permission and gives
            ' the stored bytes that must stay unchanged.
            earlier.SavePictureBinary(Item(p, "1"), "FFBD")   ' a diagram saved before
            Dim saved = Function()
                            Dim ms As New MemoryStream
                            ' Reads the stored diagram bytes into memory so the before and after
                            ' copies can be compared.
                            Item(p, "1").GetDiagram(New BinaryWriter(ms), "FFBD")
                            Return ms.ToArray()
                        End Function
            Dim before = saved()
            Dim dg = ShowFfbd(p)
            Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.1")))
            ' The loop changes only the diagram in memory, which nothing may then save.
            dg.InsertLOOPToolStripMenuItem.PerformClick()
            For Each menuItem In {dg.AddEntityToolstripMenuItem, dg.InsertToolStripMenuItem, dg.UnlinkToolStripMenuItem, dg.DeleteToolStripMenuItem,
                                  dg.SaveTheDiagramNowToolStripMenuItem, dg.RefreshDiagramToolStripMenuItem}
                Mouse(dg, MouseButtons.Right, Pic(dg).GetEntity(p.f("1.1")))
                Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() menuItem.PerformClick()))
            Next
            Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() dg.ResetDiagramToolStripMenuItem.PerformClick()))
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() dg.Close()))
            Assert.Equal(before, saved())
            ' No picture file is written on close.
            Assert.Empty(Directory.GetFiles(p.mf.prefs.diagramPath))
            Assert.Equal(3, Item(p, "1").GetRelatedItems("Comprises").Count)
            Assert.Equal(3, p.one.Nodes.Count)
            ' Closing frees the lock even without write permission.
            Assert.False(New DiagramLock("FFBD", "Function", p.f("1"), p.cn).Locked)
        Finally
            Close(p)
        End Try
    End Sub

End Class
