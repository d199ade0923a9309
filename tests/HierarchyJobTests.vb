Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 11: an item's hierarchy diagram, opened from the tree menu "Show Hierarchy".</summary>
Public Class HierarchyJobTests

    ''' <summary>System item 1 with a branch six levels deep (1.1 … 1.1.1.1.1.1) and 1.2 with child 1.2.1,
    ''' beside item 2 with the leaf 2.1 and 2.2, whose children 2.2.1 and 2.2.2 have a child each, and item 3
    ''' with the leaf 3.1 and 3.2, whose only child is 3.2.1; MainForm shown; Show Hierarchy on item 1.
    ''' Returns the diagram.</summary>
    Private Shared Function Open(ByRef f As MainForm) As Diagram_Hierarchy
        TestApp.OpenProject(True, "System")
        TestApp.AddItems(Main.frmProjectSelect.projectName.cnString, "System", "1", "1.1", "1.1.1", "1.1.1.1", "1.1.1.1.1", "1.1.1.1.1.1", "1.2", "1.2.1",
                         "2", "2.1", "2.2", "2.2.1", "2.2.1.1", "2.2.2", "2.2.2.1", "3", "3.1", "3.2", "3.2.1")
        f = TestApp.ShowMainForm()
        Dim system = f.treeCapability.Nodes(0).Nodes(0)
        f.treeCapability.SelectedNode = system
        Assert.Equal({"You cannot show a diagram of a heading node."}, InterfaceJobTests.TreeMenu(f.showHierarchyDiagram))
        Return Show(f, "1")
    End Function

    ''' <summary>Show Hierarchy on the top item with the given number; returns its new diagram.</summary>
    Private Shared Function Show(ByVal f As MainForm, ByVal number As String) As Diagram_Hierarchy
        Dim before = Application.OpenForms.OfType(Of Diagram_Hierarchy).ToList()
        f.treeCapability.SelectedNode = f.treeCapability.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).First(Function(t) t.Text = number & ": Item " & number)
        Assert.Empty(InterfaceJobTests.TreeMenu(f.showHierarchyDiagram))
        Return Application.OpenForms.OfType(Of Diagram_Hierarchy).Single(Function(x) Not before.Contains(x))
    End Function

    Private Shared Function Pic(ByVal d As Diagram_Hierarchy) As Picture_Hierarchy
        Return CType(GetType(Diagram_Hierarchy).GetField("mPicture", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Picture_Hierarchy)
    End Function

    ''' <summary>The boxes level by level as "Number: Name", with "+" after a box that draws a line down
    ''' (or as shown by the given function).</summary>
    Private Shared Function Rows(ByVal d As Diagram_Hierarchy, Optional ByVal shown As Func(Of PicEntity_H, String) = Nothing) As String()
        Dim levels = CType(Pic(d).elements.Head.NextItem.Value, OR_H)
        Return levels.br.Select(Function(br)
                                    Dim boxes As New List(Of String)
                                    Dim e = br.Head
                                    Do While e IsNot Nothing
                                        Dim h = TryCast(e.Value, PicEntity_H)
                                        If h IsNot Nothing Then boxes.Add(If(shown Is Nothing, h.number & ":" & h.name & If(h.hasChildren, "+", ""), shown(h)))
                                        e = e.NextItem
                                    Loop
                                    Return String.Join(" | ", boxes)
                                End Function).ToArray()
    End Function

    <Fact>
    Public Sub ShowHierarchyDrawsTheTreeBelowTheItemToItsDeepestLevel()
        Dim f As MainForm = Nothing
        Try
            Dim d = Open(f)
            Assert.Equal("1: Item 1", d.Label1.Text)
            Assert.Equal({"1: Item 1+", "1.1: Item 1.1+ | 1.2: Item 1.2+", "1.1.1: Item 1.1.1+ | 1.2.1: Item 1.2.1",
                          "1.1.1.1: Item 1.1.1.1+", "1.1.1.1.1: Item 1.1.1.1.1+", "1.1.1.1.1.1: Item 1.1.1.1.1.1"}, Rows(d))
            Dim first = CType(Pic(d).elements.Head.NextItem.Value, OR_H).br(0).Head.NextItem.Value
            Dim second = CType(Pic(d).elements.Head.NextItem.Value, OR_H).br(1).Head.NextItem
            Assert.Equal((second.Value.X1 + second.NextItem.Value.X1) \ 2, first.X1)

            ' 2.2 overlaps the leaf 2.1 and is shifted right with all below it, each box once
            d = Show(f, "2")
            Assert.Equal({"50", "0 | 100", "50 | 150", "50 | 150"}, Rows(d, Function(h) CStr(h.X1)))

            ' 3.2, centred at 0 over its only child, is shifted right of the leaf 3.1 too (issue 42)
            d = Show(f, "3")
            Assert.Equal({"50", "0 | 100", "100"}, Rows(d, Function(h) CStr(h.X1)))
        Finally
            InterfaceJobTests.Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub LevelsRedrawAndViewMenuShowsUidZoomsAndMousePosition()
        Dim f As MainForm = Nothing
        Try
            Dim d = Open(f)
            Assert.All(d.numLevels.DropDownItems.Cast(Of ToolStripItem), Sub(t) Assert.True(t.Enabled))
            d.Level2.PerformClick()
            Assert.Equal({"1: Item 1+", "1.1: Item 1.1 | 1.2: Item 1.2"}, Rows(d))
            d.Level6.PerformClick()
            Assert.Equal(6, Rows(d).Length)
            d.ShowUIDToolStripMenuItem.PerformClick()
            Assert.True(Pic(d).showUID)
            InterfaceJobTests.Keys(d, Keys.Z Or Keys.Control)
            Assert.Equal(1.25F, d.viewMatrix.Elements(0))
            InterfaceJobTests.Mouse(d.Panel1, "OnMouseWheel", 0, 0, -120)
            Assert.Equal(1.0F, d.viewMatrix.Elements(0))
            d.ShowMousePositionToolStripMenuItem.PerformClick()
            InterfaceJobTests.Mouse(d.picCanvas, "OnMouseMove", 12, 34)
            Assert.True(d.lblMouse.Visible)
            Assert.Equal("X: 12   Y: 34", d.lblMouse.Text)
        Finally
            InterfaceJobTests.Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub CopyExportAndClosingGiveThePicture()
        Dim f As MainForm = Nothing
        Try
            Dim d = Open(f)
            Clipboard.Clear()
            d.CopyToClipboardToolStripMenuItem.PerformClick()
            Assert.True(Clipboard.ContainsImage())
            Dim export = Path.Combine(Main.frm.prefs.diagramPath, "export.jpg")
            Assert.Equal({"Save As"}, Dialogs.Answering(DialogResult.OK, Sub() d.ExportAsToolStripMenuItem.PerformClick(), InterfaceJobTests.SaveAs(export)))
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() d.Close()))
            d.Dispose()
            For Each file In {export, Path.Combine(Main.frm.prefs.diagramPath, "SystemHierarchyFig1.jpg")}
                Using img = Image.FromFile(file)
                    Assert.True(img.Height > 1000)
                End Using
            Next

            d = Show(f, "2")   ' closed after its item was deleted: the hint, no crash
            Assert.Single(InterfaceJobTests.TreeMenu(f.deleteNode))
            Assert.Equal({"Error saving diagram images." & vbCrLf & "Check in 'Edit | Preferences' that you are saving the diagrams to a writeable directory."},
                         Dialogs.Answering(DialogResult.OK, Sub() d.Close()))
            d.Dispose()
        Finally
            InterfaceJobTests.Done(f)
        End Try
    End Sub

End Class
