Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Edit > Schema Editor: each tab's job through the editor's own controls, read back from the
''' form, the database and MainForm's tree and property page.</summary>
Public Class SchemaEditorJobTests

    ''' <summary>A project with Capability (one item) and Function, MainForm shown, and the editor
    ''' created as the Edit menu creates it (shown modeless so the test can drive it).</summary>
    Private Shared Function Open(ByRef cn As String) As SchemaEditor
        ' The two categories and the single Capability item exist before MainForm is shown, and
        ' the category test later expects exactly one item node under Capability after Refresh
        ' Tree; Function has no items.
        cn = TestApp.OpenProject(True, "Capability", "Function")
        TestApp.AddItems(cn, "Capability", "1")
        TestApp.ShowMainForm()
        Dim se As New SchemaEditor
        se.Show()
        Return se
    End Function

    ''' <summary>
    ''' Dialogs.Answering runs the action, answers the dialogs that open with the given result and
    ''' collects their texts; joining them with "/" gives one string to compare, and an empty string
    ''' means no dialog appeared.
    ''' </summary>
    Private Shared Function Click(ByVal b As Button, Optional ByVal answer As DialogResult = DialogResult.OK) As String
        Return String.Join("/", Dialogs.Answering(answer, Sub()
                                                          ' Moving focus to the button first lets the
                                                          ' previously focused control lose focus, as it would
                                                          ' on a real mouse click, before PerformClick raises
                                                          ' Click.
                                                          b.Focus()
                                                          b.PerformClick()
                                                      End Sub))
    End Function

    ''' <summary>
    ''' Each list row is read through its sub-items keyed by column name and formatted as "Category
    ''' Relationship Child", the same shape as DbRows, so the editor's list and the database can be
    ''' compared entry for entry.
    ''' </summary>
    Private Shared Function Rows(ByVal se As SchemaEditor) As List(Of String)
        Return se.lstSchemaList.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems("Category").Text & " " & i.SubItems("Relationship").Text & " " & i.SubItems("Child").Text).ToList()
    End Function

    Private Shared Function DbRows(ByVal cn As String) As List(Of String)
        ' A new Schema on the connection string, so the rows come from the database and not from
        ' any copy the open editor holds.
        Return New Schema(cn).dataSource.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Category")) & " " & CStr(r("Relationship")) & " " & CStr(r("Child"))).ToList()
    End Function

    ''' <summary>The tree's right-click Refresh Tree, as MainForm handles it.</summary>
    Private Shared Sub RefreshTree()
        ' The handler is private, so it is found by reflection and invoked with the Refresh Tree
        ' item as the clicked item; this runs MainForm's own reload path without the context menu
        ' being open.
        GetType(MainForm).GetMethod("mnuAddNode_ItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(Main.frm, {Main.frm.mnuAddNode, New ToolStripItemClickedEventArgs(Main.frm.refreshTreeCapability)})
    End Sub

    <Fact>
    Public Sub ViewSchemaIsRebuiltOnEntryAndDeleteRemovesBothDirections()
        Dim cn As String = Nothing
        Dim se = Open(cn)
        Try
            ' The relationship is written behind the open editor's back, so the View Schema list
            ' can only contain it if the tab reloads from the database when it is entered.
            Call New Schema(cn).AddRelationship("Capability", "Function", "Performs", "Performed By")
            ' Selecting another tab first makes the next selection of View Schema a real change of
            ' tab, so its entry code runs.
            se.TabControl1.SelectedTab = se.tabModifySchema
            se.TabControl1.SelectedTab = se.tabViewSchema
            Assert.Equal(DbRows(cn), Rows(se))
            ' The reverse direction is stored as its own row, with category and child swapped.
            Assert.Contains("Function Performed By Capability", Rows(se))

            ' With no row selected, Delete answers with an error dialog and removes nothing.
            se.lstSchemaList.SelectedItems.Clear()
            Assert.StartsWith("Error deleting relationship: ", Click(se.btnDeleteRelationship, DialogResult.Yes))
            se.lstSchemaList.Focus()
            se.lstSchemaList.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems("Relationship").Text = "Performs").Selected = True
            ' The prompt names the relationship and both categories; answering Yes deletes the
            ' selected row and its reverse.
            Assert.Equal("Are you sure you want to delete the 'Performs' relationship between " & vbCr & "'Capability' and 'Function'", Click(se.btnDeleteRelationship, DialogResult.Yes))
            ' Only the four Comprises/Comprised By rows remain, two for each category, in category
            ' then relationship order ("Comprised By" sorts before "Comprises").
            Dim left = {"Capability Comprised By Capability", "Capability Comprises Capability", "Function Comprised By Function", "Function Comprises Function"}
            Assert.Equal(left, Rows(se))
            Assert.Equal(left, DbRows(cn))
        Finally
            ' Main.frm is shared, so each test disposes both the editor and MainForm, even when an
            ' assertion fails.
            se.Dispose()
            Main.frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ModifySchemaAddsTypedAndPresetPairs()
        Dim cn As String = Nothing
        Dim se = Open(cn)
        Try
            se.TabControl1.SelectedTab = se.tabModifySchema
            se.cmbCategoryFwd.Focus()
            se.cmbCategoryFwd.SelectedItem = "Capability"
            ' Choosing category and child fills the reverse labels with the same two categories
            ' swapped.
            se.cmbChildFwd.SelectedItem = "Function"
            Assert.Equal({"Function", "Capability"}, {se.lblCategoryRev.Text, se.lblChildRev.Text})
            se.txtRelationshipFwd.Text = "Performs"
            se.txtRelationshipRev.Text = "Performed By"
            ' A typed pair with both directions filled is saved.
            Assert.Equal("Relationships added!", Click(se.btnAddRelationship))
            ' Each preset radio button fills both text boxes with its fixed pair; Input also
            ' disables the forward box.
            se.rbnOutput.Checked = True
            Assert.Equal({"Output", "Output From"}, {se.txtRelationshipFwd.Text, se.txtRelationshipRev.Text})
            se.rbnLink.Checked = True
            Assert.Equal({"Connected To", "Connects"}, {se.txtRelationshipFwd.Text, se.txtRelationshipRev.Text})
            se.rbnInput.Checked = True
            Assert.Equal({"Input", "Input To", "False"}, {se.txtRelationshipFwd.Text, se.txtRelationshipRev.Text, CStr(se.txtRelationshipFwd.Enabled)})
            Assert.Equal("Relationships added!", Click(se.btnAddRelationship))
            ' Filtering out the Comprises rows leaves the two added pairs, each stored in both
            ' directions, in sorted order.
            Assert.Equal({"Capability Input Function", "Capability Performs Function", "Function Input To Capability", "Function Performed By Capability"},
                         DbRows(cn).Where(Function(r) Not r.Contains("Compri")))

            ' Going back to General re-enables the forward box; a blank forward name is then
            ' refused by a dialog.
            se.rbnGeneral.Checked = True
            se.txtRelationshipFwd.Text = ""
            Assert.True(se.txtRelationshipFwd.Enabled)
            Assert.Equal("You must enter a forward and reverse relationship.", Click(se.btnAddRelationship))
            ' 8 rows = the 4 Comprises/Comprised By rows + 2 pairs × 2 directions, so the refused
            ' add wrote nothing.
            Assert.Equal(8, DbRows(cn).Count)
        Finally
            se.Dispose()
            Main.frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub PropertiesOfEachKindShowOnThePropertyPageAfterRefreshTree()
        Dim cn As String = Nothing
        Dim se = Open(cn)
        Try
            se.TabControl1.SelectedTab = se.tabModifyProperties
            se.cmbEntityList.SelectedItem = "Capability"
            ' Each entry pairs a property name with the radio button for its kind; an empty Click
            ' result means the add raised no dialog.
            For Each p In {({"Owner", se.rbnTextBox}), ({"Notes", se.rbnMultiline}), ({"Status", se.rbnComboBox}), ({"Done", se.rbnCheckBox}), ({"Gone", se.rbnTextBox})}
                se.txtNewProperty.Text = p(0)
                CType(p(1), RadioButton).Checked = True
                Assert.Equal("", Click(se.btnAddProperty))
            Next
            se.lstCurrentProperties.SelectedItem = "Gone"
            Assert.Equal("", Click(se.btnRemoveProperty))
            ' The stored names show the kind: a text box keeps the name, multiline gets a leading
            ' "_", combo box "cmb", check box "chk". Skip(10) passes over the ten standard columns
            ' every category gets.
            Dim added = {"Owner", "_Notes", "cmbStatus", "chkDone"}
            Assert.Equal(added, se.lstCurrentProperties.Items.Cast(Of String).Skip(10))
            Assert.Equal(added, New Schema(cn).GetProperties("Capability").Skip(10))
        Finally
            ' The editor is closed before Refresh Tree, while MainForm stays open for the second
            ' block.
            se.Dispose()
        End Try
        Try
            RefreshTree()
            Dim tree = Main.frm.treeCapability
            ' Nodes(0) is the root, its first child is the Capability category node, and that
            ' node's first child is item 1; selecting it fills the property page.
            tree.SelectedNode = tree.Nodes(0).Nodes(0).Nodes(0)
            Dim page = Main.frm.SplitContainer2.Panel1.Controls
            ' Control names are "txt" plus the property name for text boxes, so "_Notes" becomes
            ' "txt_Notes"; cmb and chk properties keep their names; the removed "Gone" has no
            ' control.
            Assert.IsType(Of TextBox)(page("txtOwner"))
            Assert.True(CType(page("txt_Notes"), TextBox).Multiline)
            Assert.IsAssignableFrom(Of ComboBox)(page("cmbStatus"))
            Assert.IsType(Of CheckBox)(page("chkDone"))
            Assert.False(page.ContainsKey("txtGone"))
        Finally
            Main.frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CategoriesAddDeleteAndRankGiveTheTreeItsCategoryNodes()
        Dim cn As String = Nothing
        Dim se = Open(cn)
        Try
            se.TabControl1.SelectedTab = se.tabAddElements
            ' A new category is appended after the existing ones; an empty result means no dialog.
            For Each c In {"Requirement", "Junk"}
                se.txtNewEntity.Text = c
                Assert.Equal("", Click(se.btnAddEntity))
            Next
            se.lstCurrentEntities.SelectedItem = "Junk"
            Assert.Equal("", Click(se.btnDeleteEntity))
            Assert.Equal({"Capability", "Function", "Requirement"}, se.lstCurrentEntities.Items.Cast(Of String))
            se.lstCurrentEntities.SelectedItem = "Requirement"
            ' Up moves Requirement from third to second and the selection follows it, giving
            ' Capability, Requirement, Function.
            Click(se.btnArrowUp)
            Assert.Equal("Requirement", se.lstCurrentEntities.SelectedItem)
            se.lstCurrentEntities.SelectedItem = "Capability"
            ' Down then moves Capability from first to second, giving Requirement, Capability,
            ' Function.
            Click(se.btnArrowDown)
            Assert.Equal("Capability", se.lstCurrentEntities.SelectedItem)
            Assert.Equal({"Requirement", "Capability", "Function"}, se.lstCurrentEntities.Items.Cast(Of String))
            Assert.Equal({"Requirement", "Capability", "Function"}, New Schema(cn).categories)
        Finally
            se.Dispose()
        End Try
        Try
            RefreshTree()
            ' The tree's category nodes follow the saved rank, and Capability, now second, still
            ' holds its one item.
            Assert.Equal({"Requirement", "Capability", "Function"}, Main.frm.treeCapability.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal(1, Main.frm.treeCapability.Nodes(0).Nodes(1).Nodes.Count)
        Finally
            Main.frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AnUnreachableDatabaseIsReportedOnEachTabAndTheTabsWorkOnceItIsBack()
        Dim cn As String = Nothing
        Dim se = Open(cn)
        Dim file = StandIn.StandInConnection.FileOf(cn)
        Try
            ' Moving the database file away makes every database call in the editor fail until it
            ' is moved back.
            IO.File.Move(file, file & ".away")
            Dim seen = Dialogs.Answering(DialogResult.OK, Sub()
                                                              se.TabControl1.SelectedTab = se.tabAddElements
                                                              se.TabControl1.SelectedTab = se.tabViewSchema
                                                          End Sub)
            ' Entering each of the two tabs produces exactly one error dialog, in the order the
            ' tabs were entered.
            Assert.Equal(2, seen.Count)
            Assert.StartsWith("Error getting schema categories: ", seen(0))
            Assert.StartsWith("Error adding schema: ", seen(1))
            IO.File.Move(file & ".away", file)
            ' With the file back, re-entering each tab reloads it without reopening the editor.
            se.TabControl1.SelectedTab = se.tabAddElements
            Assert.Equal({"Capability", "Function"}, se.lstCurrentEntities.Items.Cast(Of String))
            se.TabControl1.SelectedTab = se.tabViewSchema
            Assert.Equal(DbRows(cn), Rows(se))
        Finally
            ' Puts the file back when an assertion failed while it was moved away.
            If IO.File.Exists(file & ".away") Then IO.File.Move(file & ".away", file)
            se.Dispose()
            Main.frm.Dispose()
        End Try
    End Sub

End Class
