Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 7: an item's relationships and the choice tree on MainForm's property page
''' (LoadRelationshipControls, PopulateRelationshipControls, treeRel/treeChoice handlers).</summary>
Public Class RelationshipJobTests

    Private cn As String
    ''' <summary>
    ''' Number-to-ID dictionaries for the Function, System and DataItem items, used to link rows
    ''' directly.
    ''' </summary>
    Private fn, sy, di As Dictionary(Of String, Integer)

    ''' <summary>Function "Performs" / System "Performed By", Function Input and Output to DataItem,
    ''' a category Other without relationships; Function 1 performed by System 1 with input DataItem 1;
    ''' Function 2 alone.</summary>
    Private Function Open(ByVal writePerm As Boolean) As MainForm
        ' The categories sit in the main tree in this order, so SelectItem uses indexes 0 to 3.
        cn = TestApp.OpenProject(writePerm, "Function", "System", "DataItem", "Other")
        Dim s As New Schema(cn)
        s.AddRelationship("Function", "System", "Performs", "Performed By")
        s.AddRelationship("Function", "DataItem", "Input", "Input To")
        s.AddRelationship("Function", "DataItem", "Output", "Output From")
        ' Removes Other's relationship to itself, so Other has none and its page shows only the
        ' default node.
        s.DeleteRelationship("Other", "Other")
        fn = TestApp.AddItems(cn, "Function", "1", "2")
        sy = TestApp.AddItems(cn, "System", "1", "2")
        di = TestApp.AddItems(cn, "DataItem", "1", "2")
        TestApp.AddItems(cn, "Other", "1")
        ' || joins strings, so the descriptions become "sys 1", "sys 2" and "flow 1", "flow 2";
        ' the description boxes are checked against these.
        TestRows.Exec(cn, "UPDATE [System] SET [Description] = 'sys ' || [Number]")
        TestRows.Exec(cn, "UPDATE [DataItem] SET [Description] = 'flow ' || [Number]")
        ' Links in the database directly: source category and ID, relationship name, target
        ' category and ID.
        TestRows.Link(cn, "Function", fn("1"), "Performs", "System", sy("1"))
        TestRows.Link(cn, "Function", fn("1"), "Input", "DataItem", di("1"))
        Return TestApp.ShowMainForm()
    End Function

    ''' <summary>Selects item n of the category at index c in the main tree.</summary>
    Private Shared Sub SelectItem(ByVal f As MainForm, ByVal c As Integer, ByVal n As Integer)
        ' Nodes(0) is the root; c is the category index and n the item index under it.
        f.treeCapability.SelectedNode = f.treeCapability.Nodes(0).Nodes(c).Nodes(n)
    End Sub

    Private Shared Function Tree(ByVal f As MainForm, ByVal name As String) As TreeView
        ' The two trees are reached by reflection as non-public instance properties of MainForm.
        Return CType(GetType(MainForm).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), TreeView)
    End Function

    ''' <summary>The relationship node whose text starts with name.</summary>
    Private Shared Function Rel(ByVal f As MainForm, ByVal name As String) As TreeNode
        ' First returns the earliest node whose text starts with name, and throws when none does.
        Return Tree(f, "treeRel").Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith(name))
    End Function

    Private Shared Function Texts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    Private Shared Sub DoubleClick(ByVal t As TreeView)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {EventArgs.Empty})
    End Sub

    ''' <summary>Selects the relationship node, then choice n, and double-clicks the choice tree.</summary>
    Private Shared Sub LinkChoice(ByVal f As MainForm, ByVal relationship As String, ByVal n As Integer)
        ' Selecting a relationship node fills treeChoice with the target category's items under a
        ' single root node.
        Tree(f, "treeRel").SelectedNode = Rel(f, relationship)
        Dim choice = Tree(f, "treeChoice")
        choice.SelectedNode = choice.Nodes(0).Nodes(n)
        DoubleClick(choice)
    End Sub

    Private Function Links(ByVal relationship As String) As Integer
        ' Counts Links rows stored under this relationship name only.
        Return CInt(TestRows.Exec(cn, "SELECT COUNT(*) FROM [Links] WHERE [Relationship] = @r", "@r", relationship))
    End Function

    <Fact>
    Public Sub SelectingAnItemShowsItsRelationshipsAndTheChoices()
        Dim f = Open(True)
        Try
            SelectItem(f, 0, 0)
            Dim relTree = Tree(f, "treeRel")
            ' Each relationship node reads "Name [Target]", with the target category name split
            ' into words ("Data Item").
            Assert.Equal({"Comprises [Function]", "Comprised By [Function]", "Performs [System]", "Input [Data Item]", "Output [Data Item]"}, Texts(relTree.Nodes))
            ' A relationship node's children are the items linked through it.
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Performs").Nodes))
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Input").Nodes))

            relTree.SelectedNode = Rel(f, "Performs")
            Dim choice = Tree(f, "treeChoice")
            Assert.Equal("System", choice.Nodes(0).Text)
            Assert.Equal({"1: Item 1", "2: Item 2"}, Texts(choice.Nodes(0).Nodes))
            choice.SelectedNode = choice.Nodes(0).Nodes(1)
            ' Selecting a choice shows that item's description.
            Assert.Equal("sys 2", f.txtChoiceDescription.Text)

            relTree.SelectedNode = Rel(f, "Input").Nodes(0)
            ' Selecting a linked item shows its description in the relationship box, and the
            ' choice tree still shows the relationship's target category.
            Assert.Equal("flow 1", f.txtRelDescription.Text)
            Assert.Equal({"1: Item 1", "2: Item 2"}, Texts(Tree(f, "treeChoice").Nodes(0).Nodes))

            SelectItem(f, 3, 0)
            ' A category without relationships shows only a placeholder node.
            Assert.Equal({"Default Node"}, Texts(Tree(f, "treeRel").Nodes))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickingAChoiceLinksBothItems()
        Dim f = Open(True)
        Try
            SelectItem(f, 1, 1)
            SelectItem(f, 2, 1)
            ' Each item checked later is shown once before linking, so the checks below show pages
            ' that were reloaded, not loaded for the first time.
            SelectItem(f, 0, 1)
            SelectItem(f, 0, 0)
            ' Links Function 1 to System 2, DataItem 2 (as output) and Function 2, choosing index
            ' 1 each time.
            LinkChoice(f, "Performs", 1)
            LinkChoice(f, "Output", 1)
            LinkChoice(f, "Comprises", 1)
            Assert.Equal({"1: Item 1", "2: Item 2"}, Texts(Rel(f, "Performs").Nodes))
            Assert.Equal({"2: Item 2"}, Texts(Rel(f, "Output").Nodes))
            ' Performs counts 2: the link made in Open plus the new one.
            Assert.Equal({2, 1}, {Links("Performs"), Links("Output")})

            ' The reverse relationship on each linked item lists Function 1.
            SelectItem(f, 1, 1)
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Performed By").Nodes))
            SelectItem(f, 2, 1)
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Output From").Nodes))
            SelectItem(f, 0, 1)
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Comprised By").Nodes))
            SelectItem(f, 0, 0)
            Assert.Equal({"1: Item 1", "2: Item 2"}, Texts(Rel(f, "Performs").Nodes))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickingALinkedItemUnlinksBothItems()
        Dim f = Open(True)
        Try
            ' Adds the Comprises link in the database directly, before any page is shown.
            TestRows.Link(cn, "Function", fn("1"), "Comprises", "Function", fn("2"))
            SelectItem(f, 1, 0)
            SelectItem(f, 2, 0)
            SelectItem(f, 0, 1)
            SelectItem(f, 0, 0)
            For Each r In {"Performs", "Input", "Comprises"}
                Tree(f, "treeRel").SelectedNode = Rel(f, r).Nodes(0)
                ' Double-clicking a linked item in treeRel removes that link.
                DoubleClick(Tree(f, "treeRel"))
                Assert.Empty(Rel(f, r).Nodes)
            Next
            ' The rows are gone from the Links table as well as from the tree.
            Assert.Equal({0, 0}, {Links("Performs"), Links("Input")})

            SelectItem(f, 1, 0)
            Assert.Empty(Rel(f, "Performed By").Nodes)
            SelectItem(f, 2, 0)
            Assert.Empty(Rel(f, "Input To").Nodes)
            SelectItem(f, 0, 1)
            Assert.Empty(Rel(f, "Comprised By").Nodes)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutWritePermissionDoubleClicksChangeNothing()
        Dim f = Open(False)
        Try
            SelectItem(f, 0, 0)
            ' Tries one link and one unlink; the counts and tree texts must stay as Open left
            ' them.
            LinkChoice(f, "Performs", 1)
            Tree(f, "treeRel").SelectedNode = Rel(f, "Input").Nodes(0)
            DoubleClick(Tree(f, "treeRel"))
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Performs").Nodes))
            Assert.Equal({"1: Item 1"}, Texts(Rel(f, "Input").Nodes))
            Assert.Equal({1, 1}, {Links("Performs"), Links("Input")})
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
