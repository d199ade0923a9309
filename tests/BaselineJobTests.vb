Imports System.IO
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 14: Tools > Create Baseline, Create Allocated Baseline and Review Baseline.</summary>
Public Class BaselineJobTests

    ''' <summary>
    ''' Default sort for Read, across the numeric parts of an item's Number, so rows come back in
    ''' outline order such as "1", "1.1", "2" rather than in string order.
    ''' </summary>
    Private Const Order As String = "Number1, Number2, Number3, Number4, Number5, Number6"

    ''' <summary>Requirement 1, 1.1, 2 and Function 1, 2; Requirement 1 is linked to Functions 1
    ''' and 2, and Function 1 (from its end) to Requirement 2. Returns Requirement Number -> ID.</summary>
    Private Function Setup(ByRef cn As String) As Dictionary(Of String, Integer)
        ' cn is passed ByRef so that the caller receives the new project's connection string along
        ' with the Number-to-ID map that Setup returns.
        cn = TestApp.OpenProject(True, "Requirement", "Function")
        ' The forward name "Satisfied By" runs Requirement to Function, and "Satisfies" is the
        ' same link read from the Function end.
        Call New Schema(cn).AddRelationship("Requirement", "Function", "Satisfied By", "Satisfies")
        ' AddItems returns Number -> ID, so req("1") is the database ID of Requirement "1"; the
        ' items are named "Item 1", "Item 1.1" and so on, as the assertions below expect.
        Dim req = TestApp.AddItems(cn, "Requirement", "1", "1.1", "2")
        Dim fn = TestApp.AddItems(cn, "Function", "1", "2")
        Dim r1 As New Entity(New Dictionary(Of String, Object) From {{"ID", CStr(req("1"))}, {"entityType", "Requirement"}}, cn)
        ' Function 2 is linked before Function 1. The allocated-baseline read sorts by ChildNumber
        ' as well, so that expectation does not depend on link order.
        r1.CreateLink("Function", fn("2"))
        r1.CreateLink("Function", fn("1"))
        ' This link is created from the Function's end. The allocated baseline still lists it as
        ' Requirement 2 with child 1 ("2|1").
        Call New Entity(New Dictionary(Of String, Object) From {{"ID", CStr(fn("1"))}, {"entityType", "Function"}}, cn).CreateLink("Requirement", req("2"))
        Return req
    End Function

    ''' <summary>
    ''' Each row becomes its values joined by "|". Convert.ToString turns DBNull into "", so a
    ''' parent with no child reads "1.1|". The criteria "1=1" selects every row.
    ''' </summary>
    Private Function Read(ByVal cn As String, ByVal table As String, ByVal fields As String, Optional ByVal orderBy As String = Order) As String()
        Return New myDatabase(cn).SelectDb(table, fields, "1=1", orderBy).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v)))).ToArray()
    End Function

    ''' <summary>The form that a Tools menu item opens (not modal).</summary>
    Private Function Opened(Of T As Form)(ByVal item As ToolStripMenuItem) As T
        ' The form opens without a modal loop, so PerformClick returns. Single then throws unless
        ' exactly one form of type T is open, which is why every test disposes its forms.
        item.PerformClick()
        Return Application.OpenForms.OfType(Of T).Single()
    End Function

    <Fact>
    Public Sub CreateBaselineFromToolsMenuStoresTheCategory()
        Dim cn As String = Nothing
        Setup(cn)
        Dim frm = TestApp.ShowMainForm()
        Try
            Dim enabledBefore, enabledAfter As Boolean, label As String = Nothing
            ' The handler runs while the modal create dialog is up. It reads the name box's state,
            ' fills in the fields and clicks OK itself; Answering only applies the OK answer if
            ' the dialog is still visible.
            Dim seen = Dialogs.Answering(DialogResult.OK, Sub() frm.CreateBaToolStripMenuItem.PerformClick(),
                                         Sub(f)
                                             Dim create = CType(f, frmBaselineCreate)
                                             ' The name box stays disabled until a category has
                                             ' been picked.
                                             enabledBefore = create.txtBaselineName.Enabled
                                             QueryJobTests.Choose(create.cmbCategory, "Requirement")
                                             enabledAfter = create.txtBaselineName.Enabled
                                             create.txtBaselineName.Text = "first cut"
                                             ' Switching the category after typing the name
                                             ' rebuilds the label: "Baseline_" & category & "_" &
                                             ' name, with the space turned into "_". "first cut"
                                             ' under Function gives "Baseline_Function_first_cut".
                                             QueryJobTests.Choose(create.cmbCategory, "Function")
                                             label = create.lblBaselineName.Text
                                             create.OK_Button.PerformClick()
                                         End Sub)
            ' Only the create dialog itself was seen; creating the table raised no message box.
            Assert.Single(seen)
            Assert.False(enabledBefore)
            Assert.True(enabledAfter)
            Assert.Equal("Baseline_Function_first_cut", label)
            ' The label's text is the new table's name, and that table holds the Function rows as
            ' they were at creation.
            Assert.Equal({"1|1|Item 1", "2|2|Item 2"}, Read(cn, label, "ID, Number, Name"))

            ' The same name again: the database's message, and the dialog still closes.
            Using again As New frmBaselineCreate
                again.Show()
                QueryJobTests.Choose(again.cmbCategory, "Function")
                again.txtBaselineName.Text = "first cut"
                seen = Dialogs.Answering(DialogResult.OK, Sub() again.OK_Button.PerformClick())
                ' The database's error text reaches the user as one message box, and the dialog
                ' still reports OK rather than staying open.
                Assert.Contains("already exists", Assert.Single(seen))
                Assert.Equal(DialogResult.OK, again.DialogResult)
            End Using
        Finally
            ' The main form is disposed even when an assertion fails, so a leftover form cannot
            ' break a later Single lookup over Application.OpenForms.
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CreateAllocatedBaselineStoresParentsWithLinkedChildren()
        Dim cn As String = Nothing
        Setup(cn)
        Using main = TestApp.ShowMainForm(), form = Opened(Of frmBaselineCreateAllocated)(main.CreateAllocatedBaselineToolStripMenuItem)
            ' With only the parent category chosen, the name box stays disabled; it is enabled
            ' once the child category is chosen too.
            QueryJobTests.Choose(form.cmbParentCategory, "Function")
            Assert.False(form.txtBaselineName.Enabled)
            QueryJobTests.Choose(form.cmbChildCategory, "Requirement")
            Assert.True(form.txtBaselineName.Enabled)
            form.txtBaselineName.Text = "v 1"
            QueryJobTests.Choose(form.cmbParentCategory, "Requirement")
            ' The label is "Baseline_Allocated_" & parent & "_" & child & "_" & name. Parent and
            ' child may be the same category, and "v 1" becomes "v_1".
            Assert.Equal("Baseline_Allocated_Requirement_Requirement_v_1", form.lblBaselineName.Text)
            QueryJobTests.Choose(form.cmbChildCategory, "Function")
            Assert.Equal("Baseline_Allocated_Requirement_Function_v_1", form.lblBaselineName.Text)
            ' OK raises no message box and hides the form; the Using block then disposes it.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() form.OK_Button.PerformClick()))
            Assert.False(form.Visible)
        End Using
        ' There is one row per parent-child pair: Requirement 1 appears once for each linked
        ' Function, Requirement 1.1 has no link and gets an empty child, and Requirement 2 comes
        ' from the link made at the Function end. ChildNumber breaks ties within a parent.
        Assert.Equal({"1|1", "1|2", "1.1|", "2|1"}, Read(cn, "Baseline_Allocated_Requirement_Function_v_1", "ParentNumber, ChildNumber", Order & ", ChildNumber"))
    End Sub

    <Fact>
    Public Sub ReviewBaselineQueriesTheSnapshotAndExports()
        Dim cn As String = Nothing
        Dim req = Setup(cn)
        ' Both snapshots are taken through myDatabase before the live data changes, so the review
        ' can show the old values.
        Call New myDatabase(cn).Copy("Requirement", "Baseline_Requirement_v1")
        Call New myDatabase(cn).GetAllocatedBaseline("Requirement", "Function", "Baseline_Allocated_Requirement_Function_v1")
        ' Changed after the snapshot.
        Dim item As New Entity(New Dictionary(Of String, Object) From {{"ID", CStr(req("2"))}, {"entityType", "Requirement"}}, cn)
        item.RefreshProperties()
        Dim changed As New Dictionary(Of String, Object)(item.properties)
        changed("Name") = "Changed"
        item.UpdateRecord(changed)
        ' The live table now has "Changed", while the baseline queried below still shows "Item 2".
        Assert.Equal({"Item 1", "Item 1.1", "Changed"}, Read(cn, "Requirement", "Name"))

        Using main = TestApp.ShowMainForm(), form = Opened(Of frmBaselineReview)(main.ReviewBaselineToolStripMenuItem)
            ' Running the query before any baseline is chosen gives this message and nothing else.
            Assert.Equal({"You must select a category."}, Dialogs.Answering(DialogResult.OK, Sub() form.btnSQL.PerformClick()))
            QueryJobTests.Choose(form.cmbBaseline, "Baseline_Requirement_v1")
            ' The list offers only the two baseline tables, not the live categories.
            Assert.Equal({"Baseline_Allocated_Requirement_Function_v1", "Baseline_Requirement_v1"}, form.cmbBaseline.Items.Cast(Of String))
            ' The field list shows every column of the chosen baseline, including Number1 to
            ' Number6; ID is selected by default, as the preview test shows.
            Assert.Equal({"ID", "Number", "Name", "Description", "Number1", "Number2", "Number3", "Number4", "Number5", "Number6"}, form.lstFields.Items.Cast(Of String))
            form.lstFields.ClearSelected()
            Assert.Equal({"You must select at least one field."}, Dialogs.Answering(DialogResult.OK, Sub() form.btnSQL.PerformClick()))

            ' Setting SelectedItem twice leaves both fields selected, since the query below
            ' returns both columns.
            form.lstFields.SelectedItem = "Number"
            form.lstFields.SelectedItem = "Name"
            form.btnSQL.PerformClick()
            Assert.Equal({"1|Item 1", "1.1|Item 1.1", "2|Item 2"}, QueryJobTests.Rows(form.dgvBaseline))

            form.txtCriteria.Text = "Number <> '1'"
            form.txtOrderBy.Text = "Number DESC"
            ' The preview carries the WHERE clause but not the ORDER BY text, yet the run below is
            ' in descending Number order, so the ordering is applied when the query runs.
            Assert.Equal("SELECT Number, Name FROM Baseline_Requirement_v1 WHERE Number <> '1'", form.lblQuery.Text)
            form.btnSQL.PerformClick()
            Assert.Equal({"2|Item 2", "1.1|Item 1.1"}, QueryJobTests.Rows(form.dgvBaseline))
            Dim file = Path.Combine(Path.GetTempPath(), "ocdb-export", "ocdb-baseline-export.xlsx")
            ' The export is expected to write a header line and then the grid's rows in their
            ' shown order, tab-separated.
            Assert.Equal({"Number" & vbTab & "Name", "2" & vbTab & "Item 2", "1.1" & vbTab & "Item 1.1"}, QueryJobTests.Export(form.btnExcelSQL, file, DialogResult.OK))
            ' Cancelling the save dialog is expected to leave no file to read back.
            Assert.Null(QueryJobTests.Export(form.btnExcelSQL, file, DialogResult.Cancel))

            form.txtCriteria.Text = "Number <>"
            ' Incomplete criteria lead to a message box rather than an exception escaping the
            ' click.
            Assert.StartsWith("Error: Check your SQL syntax", Assert.Single(Dialogs.Answering(DialogResult.OK, Sub() form.btnSQL.PerformClick())))
        End Using
    End Sub

    <Fact>
    Public Sub ReviewBaselinePreviewsTheQueryWithNoFieldSelected()
        Dim cn As String = Nothing
        Setup(cn)
        Call New myDatabase(cn).Copy("Requirement", "Baseline_Requirement_v1")
        Call New myDatabase(cn).Copy("Function", "Baseline_Function_v1")
        ' The project's database file is found from the connection string so that it can be moved
        ' away later.
        Dim file = StandIn.StandInConnection.FileOf(cn)
        Using main = TestApp.ShowMainForm(), form = Opened(Of frmBaselineReview)(main.ReviewBaselineToolStripMenuItem)
            Try
                form.txtCriteria.Text = "Number <> '1'"
                ' With no baseline chosen, both the field list and the table name are empty in the
                ' preview, but the criteria still appear.
                Assert.Equal("SELECT  FROM  WHERE Number <> '1'", form.lblQuery.Text)
                QueryJobTests.Choose(form.cmbBaseline, "Baseline_Requirement_v1")
                ' Choosing a baseline selects ID by default, and the preview then shows no WHERE
                ' clause.
                Assert.Equal("SELECT ID FROM Baseline_Requirement_v1", form.lblQuery.Text)
                form.lstFields.ClearSelected()
                ' With no field selected the preview keeps an empty field list between SELECT and
                ' FROM.
                Assert.Equal("SELECT  FROM Baseline_Requirement_v1", form.lblQuery.Text)

                ' The database is out of reach when the other baseline is picked.
                IO.File.Move(file, file & ".away")
                ' Changing the selection fires the form's handler, which fails to read the moved
                ' database and reports it in one message box.
                Dim seen = Dialogs.Answering(DialogResult.OK, Sub() form.cmbBaseline.SelectedItem = "Baseline_Function_v1")
                Assert.StartsWith("Error getting properties for this category: ", Assert.Single(seen))
                ' Even after the failure the preview switches to the newly picked table.
                Assert.Equal("SELECT  FROM Baseline_Function_v1", form.lblQuery.Text)
            Finally
                ' The file is moved back only if the move happened, so the project is restored
                ' even when an assertion fails.
                If IO.File.Exists(file & ".away") Then IO.File.Move(file & ".away", file)
            End Try
        End Using
    End Sub
End Class
