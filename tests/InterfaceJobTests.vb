Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 10: an item's interface diagram, opened from the tree menu "Show Interfaces".</summary>
Public Class InterfaceJobTests

    ''' <summary>
    ''' Reflection flags for the protected or private instance members these tests reach:
    ''' ToolStrip.OnItemClicked, the controls' mouse and key handlers, and the diagram's mPicture
    ''' and viewMatrix fields.
    ''' </summary>
    Private Const NP = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>System 1 with children 1.1, 1.2 (child 1.2.1), 1.3, and outside items 2, 3, joined to the
    ''' Interface category by the schema editor's interface preset. Interface 1 joins 1.1 and 1.2 (flagged
    ''' as an interface), 2 joins 1.2 and item 2, 3 joins grandchild 1.2.1 and item 3. MainForm is shown
    ''' with item 1 selected.</summary>
    Private Shared Function Project(ByVal writePerm As Boolean, ByRef f As MainForm) As Dictionary(Of String, Integer)
        ' The writePerm argument is passed on to the project, so the read-only test can build the
        ' same items and links and then expect that nothing is saved.
        Dim cn = TestApp.OpenProject(writePerm, "System", "Interface")
        ' The links made below join System items to Interface items, so the two categories are
        ' related first.
        Call New Schema(cn).AddRelationship("System", "Interface", "Connected To", "Connects")
        ' AddItems maps each number to its new database ID; sys and ifc are keyed by number so
        ' later steps can find rows, tree nodes and boxes by number.
        Dim sys = TestApp.AddItems(cn, "System", "1", "1.1", "1.2", "1.2.1", "1.3", "2", "3")
        Dim ifc = TestApp.AddItems(cn, "Interface", "1", "2", "3")
        ' Each pair is (system number, interface number), and each interface gets two system ends.
        ' Interface 3 starts at the grandchild 1.2.1, which has no box of its own, so the drawing
        ' is expected to show that line as 1.2-3.
        For Each l In {({"1.1", "1"}), ({"1.2", "1"}), ({"1.2", "2"}), ({"2", "2"}), ({"1.2.1", "3"}), ({"3", "3"})}
            ' Each link is made from the System side by an Entity that holds only the item's ID
            ' and category.
            Call New Entity(New Dictionary(Of String, Object) From {{"ID", sys(l(0))}, {"entityType", "System"}}, cn).CreateLink("Interface", ifc(l(1)))
        Next
        ' Only interface 1's links are flagged. This is the line the first test checks for
        ' isInterface and the line that the Show Interfaces toggle later hides.
        TestRows.Exec(cn, "UPDATE [Links] SET [IsInterface] = 1 WHERE [ChildCategory] = 'Interface' AND [ChildID] = @i", "@i", ifc("1"))
        f = TestApp.ShowMainForm()
        ' The selected node is the item whose diagram Show Interfaces opens.
        f.treeCapability.SelectedNode = ItemNode(f, "1")
        Return sys
    End Function

    ''' <summary>Disposes MainForm and any diagram a failed test left open.</summary>
    Friend Shared Sub Done(ByVal f As Form)
        ' The diagrams are copied to a list first, because disposing a form removes it from
        ' Application.OpenForms while that collection is being enumerated.
        For Each d In Application.OpenForms.OfType(Of Form).Where(Function(x) TypeOf x Is Diagram_Interface OrElse TypeOf x Is Diagram_Hierarchy).ToList()
            d.Dispose()
        Next
        f.Dispose()
    End Sub

    Private Shared Function ItemNode(ByVal f As MainForm, ByVal number As String) As TreeNode
        Dim catNode = f.treeCapability.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(t) CStr(t.Tag) = "System")
        Dim n = catNode
        ' The walk goes down one level per number segment: for "1.2.1" it looks for "1:", then
        ' "1.2:", then "1.2.1:". The trailing colon keeps "1.2" from matching "1.23: …". First
        ' throws if any level is missing.
        For i = 1 To number.Split("."c).Length
            Dim prefix = String.Join(".", number.Split("."c).Take(i)) & ":"
            n = n.Nodes.Cast(Of TreeNode).First(Function(t) t.Text.StartsWith(prefix))
        Next
        Return n
    End Function

    ''' <summary>Clicks an item of the tree's context menu (raises the menu's ItemClicked); returns the dialogs' texts.</summary>
    Friend Shared Function TreeMenu(ByVal item As ToolStripItem) As List(Of String)
        ' The protected OnItemClicked of the item's owner is invoked, so the menu's ItemClicked
        ' handlers run as for a real click without the context menu being shown. Every dialog they
        ' raise is answered with OK.
        Return Dialogs.Answering(DialogResult.OK, Sub() GetType(ToolStrip).GetMethod("OnItemClicked", NP).Invoke(item.Owner, {New ToolStripItemClickedEventArgs(item)}))
    End Function

    ''' <summary>Fills a save-file dialog with a file name and presses its Save button.</summary>
    Friend Shared Function SaveAs(ByVal file As String) As Action(Of Form)
        ' The file-name box and the Save button sit inside nested containers, so the dialog's
        ' whole control tree is walked before either is looked up.
        Return Sub(fm)
                   Dim all As New List(Of Control)
                   Dim walk As Action(Of Control) = Sub(c)
                                                        all.Add(c)
                                                        For Each k As Control In c.Controls : walk(k) : Next
                                                    End Sub
                   walk(fm)
                   ' The exact-type test skips ComboBox subclasses, and the DropDown style skips
                   ' read-only lists. This leaves the editable file-name box, whose text is typed
                   ' before Save is pressed.
                   all.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   all.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
               End Sub
    End Function

    Friend Shared Sub Mouse(ByVal c As Control, ByVal handler As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal delta As Integer = 0)
        ' The handler is looked up by name and by its single MouseEventArgs parameter. A zero
        ' delta gives a left-button event with one click. A nonzero delta gives a wheel event with
        ' no button: -120 is one notch, which the tests use to zoom from 1.25 back to 1.0.
        c.GetType().GetMethod(handler, NP, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(c, {New MouseEventArgs(If(delta = 0, MouseButtons.Left, MouseButtons.None), 1, x, y, delta)})
    End Sub

    Friend Shared Sub Keys(ByVal f As Form, ByVal k As System.Windows.Forms.Keys)
        ' OnKeyDown is declared on Control, but reflection's Invoke dispatches virtually, so the
        ' form's own key handling runs. The tests send Ctrl+Z and expect a zoom to 1.25.
        GetType(Control).GetMethod("OnKeyDown", NP).Invoke(f, {New KeyEventArgs(k)})
    End Sub

    Private Shared Function Pic(ByVal d As Diagram_Interface) As Picture_Interface
        Return CType(GetType(Diagram_Interface).GetField("mPicture", NP).GetValue(d), Picture_Interface)
    End Function

    Private Shared Function Box(ByVal d As Diagram_Interface, ByVal id As Integer) As PicEntity
        ' Boxes are found by database ID. The delete test relies on a removed item giving Nothing
        ' here.
        Return Pic(d).GetEntity(id)
    End Function

    ''' <summary>The boxes as "Number Fill" and the lines as "name: a-b" (ends in Number order).</summary>
    Private Shared Function Drawn(ByVal d As Diagram_Interface) As String()
        ' Each box becomes its trimmed number and fill colour name, e.g. "1.1 AntiqueWhite" for a
        ' child of the item and "2 White" for an item outside it.
        Dim boxes = Pic(d).GetEntityList().Select(Function(e) CType(e.Value, PicEntity)).Select(Function(e) e.number.Trim() & " " & e.FillColor.Name)
        ' Connections missing either end are left out. The two end numbers are sorted so the text
        ' does not depend on which end is first, e.g. "Item 2: 1.2-2".
        Dim lines = Pic(d).connections.Where(Function(c) c.con.endpoint1 IsNot Nothing AndAlso c.con.endpoint2 IsNot Nothing) _
            .Select(Function(c) c.con.name & ": " & String.Join("-", {c.con.endpoint1.number, c.con.endpoint2.number}.OrderBy(Function(n) n)))
        ' Boxes and lines are each sorted as text so the comparison ignores drawing order. As
        ' text, "1.23" sorts before "1.3".
        Return boxes.OrderBy(Function(s) s).Concat(lines.OrderBy(Function(s) s)).ToArray()
    End Function

    Private Shared Function Open(ByVal f As MainForm) As Diagram_Interface
        ' Show Interfaces must raise no dialog, and Single then demands exactly one open interface
        ' diagram.
        Assert.Empty(TreeMenu(f.showConnectionsDiagram))
        Return Application.OpenForms.OfType(Of Diagram_Interface).Single()
    End Function

    Private Shared Function Locks() As Integer
        ' Counts interface-diagram lock rows: an open diagram is expected to hold one, and closing
        ' or unlocking it to remove it.
        Return CInt(TestRows.Exec(Main.frmProjectSelect.projectName.cnString, "SELECT COUNT(*) FROM [DiagramLocks] WHERE [DiagramType] = 'Interface'"))
    End Function

    Private Shared Function Stored(ByVal id As Integer) As Boolean
        ' True only when the item's Diagram_Interfaces column holds a byte array. Any other
        ' result, such as a database null after a reset or before any save, gives False.
        Return TypeOf TestRows.Exec(Main.frmProjectSelect.projectName.cnString, "SELECT [Diagram_Interfaces] FROM [System] WHERE [ID] = @i", "@i", id) Is Byte()
    End Function

    Private Shared Function Picture() As String
        ' The picture that closing the diagram writes into the preferences' diagram folder.
        Return Path.Combine(Main.frm.prefs.diagramPath, "SystemInterfacesFig1.jpg")
    End Function

    <Fact>
    Public Sub ShowInterfacesDrawsTheChildrenTheirInterfacesAndTheItemsOutside()
        Dim f As MainForm = Nothing
        Dim sys = Project(True, f)
        Try
            Dim cn = Main.frmProjectSelect.projectName.cnString
            ' 1.23 is a top item whose number starts like 1.2's. Its expected White fill shows it
            ' is still drawn as an item outside 1, reached through interface 4 from 1.2.1.
            sys.Add("1.23", TestApp.AddItems(cn, "System", "1.23")("1.23"))   ' a top item outside 1, joined to 1.2.1 by interface 4
            Dim ifc = TestApp.AddItems(cn, "Interface", "4")
            For Each n In {"1.2.1", "1.23"}
                Call New Entity(New Dictionary(Of String, Object) From {{"ID", sys(n)}, {"entityType", "System"}}, cn).CreateLink("Interface", ifc("4"))
            Next
            Dim d = Open(f)
            ' Children of the item are AntiqueWhite and items outside are White. The grandchild
            ' 1.2.1 has no box, and its lines to 3 and 1.23 are drawn from 1.2.
            Assert.Equal({"1.1 AntiqueWhite", "1.2 AntiqueWhite", "1.23 White", "1.3 AntiqueWhite", "2 White", "3 White",
                          "Item 1: 1.1-1.2", "Item 2: 1.2-2", "Item 3: 1.2-3", "Item 4: 1.2-1.23"}, Drawn(d))
            Assert.True(Pic(d).connections.Single(Function(c) c.con.name = "Item 1").con.isInterface)
            Assert.Equal(1, Locks())
            ' While the first diagram is open it holds the lock, so a second Show Interfaces on
            ' the same item is refused with the current user's name.
            Assert.Equal({"The diagram is currently locked for editing by another user: " & Environment.UserName}, TreeMenu(f.showConnectionsDiagram))
            ' The category heading node itself is refused as a diagram subject.
            f.treeCapability.SelectedNode = f.treeCapability.Nodes(0).Nodes(0)
            Assert.Equal({"You cannot show a diagram of a heading node."}, TreeMenu(f.showConnectionsDiagram))
            d.Close()
            d.Dispose()
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub EntityMenuAddsAndDeletesChildItems()
        Dim f As MainForm = Nothing
        Dim sys = Project(True, f)
        Try
            Dim d = Open(f)
            Dim seen = Dialogs.Answering(DialogResult.OK, Sub() d.AddNewEntityToolStripMenuItem.PerformClick(),
                                         Sub(fm)
                                             Dim c = CType(fm, CreateNewEntity)
                                             ' The create dialog is expected to propose 1.4, the
                                             ' number after the last child, 1.3.
                                             Assert.Equal("1.4", c.txtNumber.Text)
                                             c.txtName.Text = "Pump"
                                             c.btnCreate.PerformClick()
                                         End Sub)
            Assert.Equal({"Create New Entity"}, seen)
            Dim node = ItemNode(f, "1.4")
            Assert.Equal("1.4: Pump", node.Text)
            Dim child = New Entity(New Dictionary(Of String, Object) From {{"ID", node.Tag}, {"entityType", "System"}}, Main.frmProjectSelect.projectName.cnString)
            child.RefreshProperties()
            ' With the field at index 1 left out, the new item's single parent entry should hold
            ' item 1's number and ID.
            Assert.Equal({"1", sys("1").ToString()}, child.GetParents().Single().Where(Function(s, i) i <> 1))
            Assert.Equal("Pump", Box(d, CInt(node.Tag)).name)

            Dim before = Drawn(d)
            Assert.Equal({"Create New Entity", "Error creating new item from diagram: The Number field cannot be blank."}, Dialogs.Answering(DialogResult.OK, Sub() d.AddNewEntityToolStripMenuItem.PerformClick(),
                Sub(fm) If TypeOf fm Is CreateNewEntity Then CType(fm, CreateNewEntity).txtNumber.Text = "" : CType(fm, CreateNewEntity).btnCreate.PerformClick()))
            Dim b = Box(d, sys("1.3"))
            ' Pressing 40 units inside the box's top-left corner selects 1.3, so the Entity menu
            ' acts on it.
            Mouse(d.picCanvas, "OnMouseDown", b.X1 + 40, b.Y1 + 40)
            ' Cancelling the confirmation deletes nothing, which the next check on the drawing
            ' confirms.
            Assert.Single(Dialogs.Answering(DialogResult.Cancel, Sub() d.DeleteEntityToolStripMenuItem.PerformClick()))
            Assert.Equal(before, Drawn(d))   ' no box for the failed create, and the cancelled one stays
            Assert.Equal({"Are you sure you want to delete this node? All copies of this node and all child nodes will also be deleted."},
                         Dialogs.Answering(DialogResult.OK, Sub() d.DeleteEntityToolStripMenuItem.PerformClick()))
            ' The mouse-up ends the press that selected 1.3. After it the box, the database row
            ' and the tree node must all be gone.
            Mouse(d.picCanvas, "OnMouseUp", b.X1 + 40, b.Y1 + 40)
            Assert.Null(Box(d, sys("1.3")))
            Assert.Equal(0, CInt(TestRows.Exec(Main.frmProjectSelect.projectName.cnString, "SELECT COUNT(*) FROM [System] WHERE [ID] = @i", "@i", sys("1.3"))))
            Assert.Equal({"1.1", "1.2", "1.4"}, ItemNode(f, "1").Nodes.Cast(Of TreeNode).Select(Function(t) t.Text.Split(":"c)(0)))
            d.Close()
            d.Dispose()
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub DiagramMenuSavesRedrawsZoomsAndColoursAndBoxesDrag()
        Dim f As MainForm = Nothing
        Dim sys = Project(True, f)
        Try
            Dim d = Open(f)
            Dim b = Box(d, sys("1.3"))
            Mouse(d.picCanvas, "OnMouseDown", b.X1 + 40, b.Y1 + 40)
            Mouse(d.picCanvas, "OnMouseMove", b.X1 + 60, b.Y1 + 200)
            Mouse(d.picCanvas, "OnMouseUp", b.X1 + 60, b.Y1 + 200)
            ' b is the live box object, so its corner read after the drag is the new position. A
            ' reset later puts it back at (200, 0).
            Dim moved = New Point(b.X1, b.Y1)
            Assert.Equal(New Point(210, 150), moved)
            Dim c = Box(d, sys("1.2"))
            Dim at = New Point(c.X1, c.Y1)
            ' A press and release without movement must not move the box, and a drag that starts
            ' on empty canvas pans the view without changing any box's coordinates.
            Mouse(d.picCanvas, "OnMouseDown", c.X1 + 40, c.Y1 + 40)   ' a click without a drag
            Mouse(d.picCanvas, "OnMouseUp", c.X1 + 40, c.Y1 + 40)
            Mouse(d.picCanvas, "OnMouseDown", 700, 500)               ' then a drag on empty canvas pans
            Mouse(d.picCanvas, "OnMouseMove", 650, 450)
            Mouse(d.picCanvas, "OnMouseUp", 650, 450)
            Assert.Equal(at, New Point(c.X1, c.Y1))
            d.SaveTheDiagramNowToolStripMenuItem.PerformClick()
            Assert.True(Stored(sys("1")))
            ' Refresh reloads the saved layout, so the dragged position of 1.3 must survive it.
            d.RefreshDiagramToolStripMenuItem.PerformClick()
            Assert.Equal(moved, New Point(Box(d, sys("1.3")).X1, Box(d, sys("1.3")).Y1))

            ' Turning the interfaces option off hides only the lines flagged as interfaces.
            ' Turning links off hides every connection. Turning both back on restores all three.
            d.ShowInterfacesToolStripMenuItem.PerformClick()
            Assert.DoesNotContain("Item 1: 1.1-1.2", Drawn(d))
            Assert.Contains("Item 2: 1.2-2", Drawn(d))
            d.ShowLinksToolStripMenuItem.PerformClick()
            Assert.Empty(Pic(d).connections)
            d.ShowInterfacesToolStripMenuItem.PerformClick()
            d.ShowLinksToolStripMenuItem.PerformClick()
            Assert.Equal(3, Pic(d).connections.Count)
            d.ShowUIDToolStripMenuItem.PerformClick()
            Assert.True(Pic(d).showUID)

            ' Element 0 of the view matrix is its horizontal scale, which the zoom changes.
            Dim scale = Function() CType(GetType(Diagram_Interface).GetField("viewMatrix", NP).GetValue(d), Drawing2D.Matrix).Elements(0)
            Keys(d, System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Control)
            Assert.Equal(1.25F, scale())
            Mouse(d.Panel1, "OnMouseWheel", 0, 0, -120)
            Assert.Equal(1.0F, scale())
            d.ShowMousePositionToolStripMenuItem.PerformClick()
            Mouse(d.picCanvas, "OnMouseMove", 12, 34)
            Assert.True(d.lblMouse.Visible)
            Assert.Equal("X: 12   Y: 34", d.lblMouse.Text)

            b = Box(d, sys("1.1"))
            Mouse(d.picCanvas, "OnMouseDown", b.X1 + 40, b.Y1 + 40)
            ' Both colour items are answered through the same dlgFillColor dialog. The colour set
            ' on it is what OK returns and what is applied to the selected box.
            Dialogs.Answering(DialogResult.OK, Sub() d.SelectFillColour.PerformClick(), Sub(fm) d.dlgFillColor.Color = Color.LightGreen)
            Dialogs.Answering(DialogResult.OK, Sub() d.SelectTextColour.PerformClick(), Sub(fm) d.dlgFillColor.Color = Color.Red)
            ' The button stays down while both colours are applied to 1.1, and is released only
            ' afterwards.
            Mouse(d.picCanvas, "OnMouseUp", b.X1 + 40, b.Y1 + 40)
            Assert.Equal({Color.LightGreen, Color.Red}, {b.FillColor, b.text_colour})

            ' Reset asks once, clears the stored layout and puts 1.3 back at its default corner.
            Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() d.ResetDiagramToolStripMenuItem.PerformClick()))
            Assert.False(Stored(sys("1")))
            Assert.Equal(New Point(200, 0), New Point(Box(d, sys("1.3")).X1, Box(d, sys("1.3")).Y1))
            d.Close()
            d.Dispose()
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingSavesTheDiagramAndItsPictureAndReleasesTheLock()
        Dim f As MainForm = Nothing
        Dim sys = Project(True, f)
        Try
            Dim d = Open(f)
            Dim b = Box(d, sys("1.3"))
            Mouse(d.picCanvas, "OnMouseDown", b.X1 + 40, b.Y1 + 40)
            Mouse(d.picCanvas, "OnMouseMove", b.X1 + 60, b.Y1 + 200)
            Mouse(d.picCanvas, "OnMouseUp", b.X1 + 60, b.Y1 + 200)
            Dim a = Box(d, sys("1.1"))
            Dim size = New Size(a.rectangleWidth, a.rectangleHeight)
            ' The click leaves 1.1 selected. The copy and export that follow must not change its
            ' box size, as the later size check shows.
            Mouse(d.picCanvas, "OnMouseDown", a.X1 + 40, a.Y1 + 40)   ' 1.1 stays selected
            Mouse(d.picCanvas, "OnMouseUp", a.X1 + 40, a.Y1 + 40)
            Clipboard.Clear()
            d.CopyToolStripMenuItem.PerformClick()
            Assert.True(Clipboard.ContainsImage())
            Dim export = Path.Combine(Main.frm.prefs.diagramPath, "export.jpg")
            Assert.Equal({"Save As"}, Dialogs.Answering(DialogResult.OK, Sub() d.ExportAsToolStripMenuItem.PerformClick(), SaveAs(export)))
            Using img = Image.FromFile(export)
                Assert.True(img.Width > 400)
            End Using
            Assert.Equal(size, New Size(a.rectangleWidth, a.rectangleHeight))
            ' 1.1 is dragged to (10, 10). corner records where its top-left actually ended up,
            ' which the reopened layout depends on.
            Mouse(d.picCanvas, "OnMouseDown", a.X1 + 40, a.Y1 + 40)   ' 1.1 dropped on the origin
            Mouse(d.picCanvas, "OnMouseMove", 10, 10)
            Mouse(d.picCanvas, "OnMouseUp", 10, 10)
            Dim corner = New Point(a.X1, a.Y1)

            ' With write permission, closing raises no dialog. It saves the layout, writes the
            ' picture and releases the lock.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() d.Close()))
            d.Dispose()
            Assert.Equal(0, Locks())
            Assert.True(Stored(sys("1")))
            Using img = Image.FromFile(Picture())
                Assert.True(img.Width > 400)
            End Using
            d = Open(f)
            ' After reopening, 1.3 is expected at its dragged corner minus 1.1's corner; for
            ' instance, a corner of (0, -10) would put it at (210, 160).
            Assert.Equal(New Point(210 - corner.X, 150 - corner.Y), New Point(Box(d, sys("1.3")).X1, Box(d, sys("1.3")).Y1))
            Assert.Equal(size, New Size(Box(d, sys("1.1")).rectangleWidth, Box(d, sys("1.1")).rectangleHeight))
            ' Unlocking from the tree removes the lock while this diagram is still open, so a
            ' second Show Interfaces succeeds and two diagrams are open.
            Assert.Equal({"Diagram has been unlocked."}, TreeMenu(f.unlockInterface))
            Assert.Equal(0, Locks())
            Assert.Empty(TreeMenu(f.showConnectionsDiagram))
            Assert.Equal(2, Application.OpenForms.OfType(Of Diagram_Interface).Count())
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutWritePermissionNothingIsSaved()
        Dim f As MainForm = Nothing
        Dim sys = Project(False, f)
        Try
            Dim d = Open(f)
            Dim b = Box(d, sys("1.3"))
            Mouse(d.picCanvas, "OnMouseDown", b.X1 + 40, b.Y1 + 40)
            Mouse(d.picCanvas, "OnMouseMove", b.X1 + 60, b.Y1 + 200)
            Mouse(d.picCanvas, "OnMouseUp", b.X1 + 60, b.Y1 + 200)
            ' Without write permission, none of save, add, reset or close raises a dialog.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub()
                                                                 d.SaveTheDiagramNowToolStripMenuItem.PerformClick()
                                                                 d.AddNewEntityToolStripMenuItem.PerformClick()
                                                                 d.ResetDiagramToolStripMenuItem.PerformClick()
                                                                 d.Close()
                                                             End Sub))
            d.Dispose()
            Assert.False(Stored(sys("1")))
            Assert.False(File.Exists(Picture()))
            ' Seven System rows are the seven made by Project, so Add New Entity created nothing.
            Assert.Equal(7, CInt(TestRows.Exec(Main.frmProjectSelect.projectName.cnString, "SELECT COUNT(*) FROM [System]")))
            Assert.Equal(0, Locks())
        Finally
            Done(f)
        End Try
    End Sub

End Class
