Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 6: an item's properties on MainForm's property page (LoadPropertyControls,
''' updateCurrentRecord, CreatePageProperties).</summary>
Public Class PropertyPageJobTests

    ''' <summary>
    ''' Project handle returned by TestApp.OpenProject; OpenItem sets it and Stored reads it, so
    ''' each test must call OpenItem before Stored.
    ''' </summary>
    Private cn As String
    ''' <summary>
    ''' Database ID of item "1", taken from the Number-to-ID dictionary that AddItems returns;
    ''' Stored filters on it and the page's lblUID must show it.
    ''' </summary>
    Private id As Integer

    ''' <summary>A Function category with a text, multi-line, drop-down, check box, calc and hidden
    ''' property; item 1 holds a value in each; MainForm shown with item 1 selected.</summary>
    Private Function OpenItem(ByVal writePerm As Boolean) As MainForm
        ' writePerm is passed straight to the project, and WithoutWritePermissionNothingIsSaved
        ' opens it with False to check that no edit is saved.
        cn = TestApp.OpenProject(writePerm, "Function")
        Dim s As New Schema(cn)
        ' Each name brings out a different kind of control in SelectingAnItemFillsThePage: a plain
        ' name gives a text box, a leading underscore a multi-line box whose label drops the
        ' underscore, cmb a combo box, chk a check box and calc a label; the _hide property is
        ' left off the page altogether.
        For Each p In {"ResponsibleParty", "_Notes", "cmbOwner", "chkApproved", "calcCost", "Cost_hide"}
            s.AddProperty("Function", p)
        Next
        ' Single throws unless exactly one drop-down list is named cmbOwner, so this also checks
        ' that adding the cmb property created its list.
        Dim owners = New DropDownList(cn).Single(Function(d) d.name = "cmbOwner")
        owners.AddItem("Alice")
        owners.AddItem("Bob")
        ' "1" is the item's Number; the dictionary maps it to the new row's ID.
        id = TestApp.AddItems(cn, "Function", "1")("1")
        ' Every value is written as text, including 'True' for the check box and '42' for the calc
        ' column, and these are the values the page is expected to show.
        TestRows.Exec(cn, "UPDATE [Function] SET [ResponsibleParty] = 'Ops', [_Notes] = 'n1', [cmbOwner] = 'Bob', [chkApproved] = 'True', [calcCost] = '42', [Cost_hide] = 'x' WHERE [ID] = @id", "@id", id)
        Dim f = TestApp.ShowMainForm()
        ' Selecting the node is what loads the property page; no explicit load call is made.
        f.treeCapability.SelectedNode = Item(f)
        Return f
    End Function

    Private Shared Function Item(ByVal f As MainForm) As TreeNode
        ' Root node, then the only category (Function), then its only item, so index 0 at each of
        ' the three levels.
        Return f.treeCapability.Nodes(0).Nodes(0).Nodes(0)
    End Function

    Private Shared Function Page(ByVal f As MainForm, ByVal name As String) As Control
        ' Looks up a direct child of Panel1 by its Name; the keyed indexer returns Nothing when no
        ' such control exists.
        Return f.SplitContainer2.Panel1.Controls(name)
    End Function

    Private Shared Sub Raise(ByVal c As Control, ByVal handler As String, ByVal e As EventArgs)
        ' Calls a protected On* method of Control through reflection, so key, leave and wheel
        ' events run their handlers without real input; Invoke dispatches to any override in the
        ' control's own class.
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Function Stored(ByVal column As String) As String
        ' The column name is joined into the SQL because identifiers cannot be parameters; it is
        ' only ever given fixed column names here.
        Return CStr(TestRows.Exec(cn, "SELECT [" & column & "] FROM [Function] WHERE [ID] = @id", "@id", id))
    End Function

    <Fact>
    Public Sub SelectingAnItemFillsThePage()
        Dim f = OpenItem(True)
        Try
            ' The page tab takes the category name while an item is selected and is blank once the
            ' category node is selected.
            Assert.Equal("Function", f.TabProperties.TabPages("propertyPage").Text)
            ' The control collection keeps the order in which controls were added, so this checks
            ' both the order of label/control pairs and that Cost_hide is missing while lblUID
            ' comes last.
            Dim shown = f.SplitContainer2.Panel1.Controls.Cast(Of Control).Select(Function(c) c.Name).ToList()
            Assert.Equal({"lblNumber", "txtNumber", "lblName", "txtName", "lblDescription", "txtDescription", "lblResponsibleParty", "txtResponsibleParty",
                          "lbl_Notes", "txt_Notes", "lblcmbOwner", "cmbOwner", "lblchkApproved", "chkApproved", "lblcalcCost", "calcCost", "lblUID"}, shown)
            ' The label splits the camel-case property name into words.
            Assert.Equal("Responsible Party", Page(f, "lblResponsibleParty").Text)
            Assert.Equal("Ops", Page(f, "txtResponsibleParty").Text)
            Assert.False(CType(Page(f, "txtResponsibleParty"), TextBox).Multiline)
            Assert.True(CType(Page(f, "txtDescription"), TextBox).Multiline)
            Assert.True(CType(Page(f, "txt_Notes"), TextBox).Multiline)
            Assert.Equal("Notes", Page(f, "lbl_Notes").Text.Trim())
            Dim owner = CType(Page(f, "cmbOwner"), ComboBox)
            ' The combo starts with an empty entry and then lists the drop-down's values in the
            ' order they were added, so a value can be cleared.
            Assert.Equal({"", "Alice", "Bob"}, owner.Items.Cast(Of String)())
            Assert.Equal("Bob", owner.SelectedItem)
            Assert.Equal("Owner", Page(f, "lblcmbOwner").Text)
            Assert.True(CType(Page(f, "chkApproved"), CheckBox).Checked)
            ' A calc property is shown read-only as a Label and is named without any prefix.
            Assert.IsType(Of Label)(Page(f, "calcCost"))
            Assert.Equal("42", Page(f, "calcCost").Text)
            Assert.Equal(CStr(id), Page(f, "lblUID").Text)

            ' Selecting the parent category replaces the item page with a category heading.
            f.treeCapability.SelectedNode = Item(f).Parent
            Assert.Equal("Function Category", Page(f, "lblCategory").Text)
            Assert.Equal("", f.TabProperties.TabPages("propertyPage").Text)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EnterOrLeavingSavesThePageAndDropDownAndCheckBoxSaveAtOnce()
        Dim f = OpenItem(True)
        Try
            Page(f, "txtName").Text = "Pump"
            Page(f, "txt_Notes").Text = "n2"
            ' ChrW(13) is Enter; pressing it in one box saves the whole page, including the notes
            ' box, which raised no event of its own.
            Raise(Page(f, "txtName"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            ' The tree node shows "Number: Name" and is refreshed after the save.
            Assert.Equal("1: Pump", Item(f).Text)
            Assert.Equal({"Pump", "n2"}, {Stored("Name"), Stored("_Notes")})

            Page(f, "txtResponsibleParty").Text = "Eng"
            ' Leaving a text box saves too, without Enter.
            Raise(Page(f, "txtResponsibleParty"), "OnLeave", EventArgs.Empty)
            Assert.Equal("Eng", Stored("ResponsibleParty"))

            ' Setting SelectedItem raises SelectedIndexChanged, which saves at once.
            CType(Page(f, "cmbOwner"), ComboBox).SelectedItem = "Alice"
            Assert.Equal("Alice", Stored("cmbOwner"))
            ' The page is reloaded after the save, so the combo found again by name must still
            ' show the new pick.
            Assert.Equal("Alice", CType(Page(f, "cmbOwner"), ComboBox).SelectedItem)
            CType(Page(f, "chkApproved"), CheckBox).Checked = False
            Assert.Equal("False", Stored("chkApproved"))
            ' Saving the page leaves the calc and hidden columns untouched.
            Assert.Equal({"42", "x"}, {Stored("calcCost"), Stored("Cost_hide")})
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BlankOrBadNumberIsRefusedWithAMessage()
        Dim f = OpenItem(True)
        Try
            Page(f, "txtNumber").Text = ""
            Page(f, "txtName").Text = "Pump"
            ' Answering runs the action, answers each message box with OK and returns the texts of
            ' the boxes shown.
            Dim seen = Dialogs.Answering(DialogResult.OK, Sub() Raise(Page(f, "txtNumber"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
            Assert.Equal({"The Number field cannot be blank"}, seen)
            ' The refused save stores nothing, not even the name edited beside the blank number.
            Assert.Equal({"1", "Item 1"}, {Stored("Number"), Stored("Name")})
            Assert.Equal("1: Item 1", Item(f).Text)

            ' Any other failure to save is shown too, so the edit is not lost unnoticed (issue 31).
            Page(f, "txtNumber").Text = "1.a"
            ' A number such as "1.a" passes the blank check but fails when saved, so only the
            ' fixed prefix of the message is asserted.
            seen = Dialogs.Answering(DialogResult.OK, Sub() Raise(Page(f, "txtNumber"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
            Assert.StartsWith("Error saving record: ", Assert.Single(seen))
            Assert.Equal({"1", "Item 1"}, {Stored("Number"), Stored("Name")})
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ReloadingThePageDisposesItsOldControlsAndAWheelLeavesTheNextPick()
        Dim f = OpenItem(True)
        Try
            ' A drop-down's change reloads the page; the controls it replaces are disposed (issue 31).
            Dim oldName = Page(f, "txtName")
            Dim oldOwner = Page(f, "cmbOwner")
            CType(oldOwner, ComboBox).SelectedItem = "Alice"
            Assert.Equal("Alice", Stored("cmbOwner"))
            ' The old controls are checked only after DoEvents has pumped queued messages, so
            ' their disposal may happen later than the reload itself.
            Application.DoEvents()
            Assert.True(oldName.IsDisposed)
            Assert.True(oldOwner.IsDisposed)

            ' A wheel turn that changes nothing does not swallow the next pick and its event (issue 31).
            Dim owner = CType(Page(f, "cmbOwner"), ComboBox)
            Dim picked = 0
            ' Counts SelectedIndexChanged events; the form's own handler still saves alongside
            ' this one.
            AddHandler owner.SelectedIndexChanged, Sub(a, b) picked += 1
            ' Delta -120 is one notch down at point (5, 5) with no button held.
            Raise(owner, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 5, 5, -120))
            Application.DoEvents()
            owner.SelectedItem = "Bob"
            Assert.Equal("Bob", Stored("cmbOwner"))
            ' Exactly one event: the wheel turn raised none, and the pick that followed still
            ' raised its own.
            Assert.Equal(1, picked)

            ' A pick with the keys in the open list reloads the page while the box still handles the
            ' key, so the box is disposed only once that key is handled (issue 41).
            owner = CType(Page(f, "cmbOwner"), ComboBox)
            ' With the list open, Up from Bob (index 2 of "", Alice, Bob) moves to Alice, and
            ' Enter picks it.
            owner.DroppedDown = True
            Raise(owner, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Raise(owner, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            ' The pick is already saved before any queued message is pumped.
            Assert.Equal("Alice", Stored("cmbOwner"))
            Application.DoEvents()
            ' The old box is disposed only after DoEvents, once its key has been handled.
            Assert.True(owner.IsDisposed)
            Assert.Equal("Alice", CType(Page(f, "cmbOwner"), ComboBox).SelectedItem)

            ' So does the category node's heading, which takes the page's place.
            Dim oldNumber = Page(f, "txtNumber")
            f.treeCapability.SelectedNode = Item(f).Parent
            Assert.NotNull(Page(f, "lblCategory"))
            ' Here the old control is disposed as soon as the node is selected, with no DoEvents
            ' in between.
            Assert.True(oldNumber.IsDisposed)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutWritePermissionNothingIsSaved()
        ' The project is opened read-only.
        Dim f = OpenItem(False)
        Try
            Page(f, "txtName").Text = "Pump"
            Raise(Page(f, "txtName"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            Raise(Page(f, "txtName"), "OnLeave", EventArgs.Empty)
            CType(Page(f, "cmbOwner"), ComboBox).SelectedItem = "Alice"
            CType(Page(f, "chkApproved"), CheckBox).Checked = False
            ' None of the edits reached the database: not the Enter or Leave on the text box, the
            ' combo pick or the check box.
            Assert.Equal({"Item 1", "Bob", "True"}, {Stored("Name"), Stored("cmbOwner"), Stored("chkApproved")})
            Assert.Equal("1: Item 1", Item(f).Text)
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
