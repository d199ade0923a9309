Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports OCDb.App

''' <summary>Issue 8: the Search, SQL Query and Orphans tabs of MainForm and their Excel buttons.</summary>
Public Class QueryJobTests

    ''' <summary>
    ''' Per-instance path inside a folder of its own under the temp directory; Export creates the
    ''' folder and deletes the file before and after each use.
    ''' </summary>
    Private ReadOnly xls As String = Path.Combine(Path.GetTempPath(), "ocdb-export", "ocdb-query-export.xlsx")

    ''' <summary>Requirement 1, 1.1, 2 and Function 1, 2; Requirement 1 is linked to Function 2.</summary>
    Private Function Setup() As MainForm
        ' Opened with write permission and the two categories used by every test here.
        Dim cn = TestApp.OpenProject(True, "Requirement", "Function")
        ' Gives the forward name and the reverse name of the Requirement-to-Function relationship.
        Call New Schema(cn).AddRelationship("Requirement", "Function", "Satisfied By", "Satisfies")
        ' The Requirements get IDs 1, 2 and 3 in this order, as the search rows show (1.1 has ID
        ' 2).
        Dim req = TestApp.AddItems(cn, "Requirement", "1", "1.1", "2")
        Dim fn = TestApp.AddItems(cn, "Function", "1", "2")
        ' The entity is built from a dictionary holding its ID as a string and its category; Call
        ' is needed to use a method on a new object without keeping it.
        Call New Entity(New Dictionary(Of String, Object) From {{"ID", CStr(req("1"))}, {"entityType", "Requirement"}}, cn).CreateLink("Function", fn("2"))
        Return TestApp.ShowMainForm()
    End Function

    Friend Shared Sub Choose(ByVal combo As ComboBox, ByVal item As String)
        ' Raising OnDropDown first lets any handler that fills the list when it drops down run, so
        ' the item is in the list before SelectedItem is set.
        GetType(ComboBox).GetMethod("OnDropDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(combo, {EventArgs.Empty})
        combo.SelectedItem = item
    End Sub

    Friend Shared Function Rows(ByVal grid As DataGridView) As String()
        ' Skips the grid's empty new-row placeholder and joins each row's cell values with "|";
        ' Convert.ToString turns Nothing and DBNull into "", which gives the trailing "|" for an
        ' empty description.
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))).ToArray()
    End Function

    ''' <summary>Clicks an Excel button and answers its save dialog with the file (OK) or Cancel;
    ''' returns the file's lines, Nothing when no file was written.</summary>
    Friend Shared Function Export(ByVal button As Button, ByVal file As String, ByVal answer As DialogResult) As String()
        ' Mono's file dialog opens in the last folder saved to and lists it on a thread that fails
        ' when the dialog has closed first, so exports go to a folder of their own, kept small.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        ' Deletes any earlier file so that one left over from a previous export is not mistaken
        ' for a new one.
        IO.File.Delete(file)
        Dim seen = Dialogs.Answering(answer, Sub() button.PerformClick(),
                                     Sub(dialog)
                                         ' For Cancel the callback does nothing, so Answering
                                         ' closes the dialog with Cancel and no file is written.
                                         If answer <> DialogResult.OK Then Exit Sub
                                         ' Mono's file dialog takes a name only through its own box and Save button.
                                         dialog.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                         dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                     End Sub)
        ' Exactly one dialog was shown, and its title was "Save As".
        Assert.Equal({"Save As"}, seen)
        Try
            ' The lines are read before the Finally block deletes the file.
            Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), Nothing)
        Finally
            IO.File.Delete(file)
        End Try
    End Function

    <Fact>
    Public Sub SearchListsMatchesOfAllCategoriesAndExports()
        Dim frm = Setup()
        Try
            frm.TabProperties.SelectedTab = frm.tabSearch
            frm.txtSearchTerm.Text = "1"
            ' An empty result means no message box was shown during the search.
            Assert.Empty(Dialogs.Answering(DialogResult.OK, Sub() frm.btnSearch.PerformClick()))
            ' Only rows whose Number or Name contains "1" are listed, in category order;
            ' Requirement 2 and Function 2 are left out.
            Dim shown = {"Requirement|1|1|Item 1|", "Requirement|2|1.1|Item 1.1|", "Function|1|1|Item 1|"}
            Assert.Equal(shown, Rows(frm.dgvSearch))
            Assert.Equal({"Category", "ID", "Number", "Name", "Description"}, frm.dgvSearch.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
            ' The export is a header line followed by the same rows as the grid, separated by
            ' tabs.
            Assert.Equal({"Category" & vbTab & "ID" & vbTab & "Number" & vbTab & "Name" & vbTab & "Description"}.Concat(shown.Select(Function(r) r.Replace("|", vbTab))),
                         Export(frm.btnExcelSearch, xls, DialogResult.OK))
            ' Cancelling the dialog writes no file, so Export returns Nothing.
            Assert.Null(Export(frm.btnExcelSearch, xls, DialogResult.Cancel))

            ' Enter in the term box searches too; the match ignores case.
            frm.txtSearchTerm.Text = "ITEM 2"
            ' ControlChars.Cr is the Enter key.
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.txtSearchTerm, {New KeyPressEventArgs(ControlChars.Cr)})
            ' "ITEM 2" matches "Item 2" in both categories because case is ignored.
            Assert.Equal({"Requirement|3|2|Item 2|", "Function|2|2|Item 2|"}, Rows(frm.dgvSearch))

            frm.txtSearchTerm.Text = "zzz"
            frm.btnSearch.PerformClick()
            Assert.Empty(Rows(frm.dgvSearch))
            ' With no match the grid is empty and the message appears in the first column's
            ' header.
            Assert.Equal("No Results Found", frm.dgvSearch.Columns(0).HeaderText)
            ' A match after no match labels the first column Category again (issue 22).
            frm.txtSearchTerm.Text = "2"
            frm.btnSearch.PerformClick()
            Assert.Equal("Category" & vbTab & "ID" & vbTab & "Number" & vbTab & "Name" & vbTab & "Description", Export(frm.btnExcelSearch, xls, DialogResult.OK)(0))
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SqlQueryShowsChosenFieldsAndExports()
        Dim frm = Setup()
        Try
            frm.TabProperties.SelectedTab = frm.tabSQL
            ' Running the query with no category chosen only shows a message.
            Assert.Equal({"You must select a category."}, Dialogs.Answering(DialogResult.OK, Sub() frm.btnSQL.PerformClick()))
            Choose(frm.cmbCategory, "Requirement")
            ' The fixed columns come first, then the six level columns Number1 to Number6.
            Assert.Equal({"ID", "Number", "Name", "Description", "Number1", "Number2", "Number3", "Number4", "Number5", "Number6"}, frm.lstFields.Items.Cast(Of String))
            ' Choosing a category alone fills the label with a SELECT * query.
            Assert.Equal("SELECT * FROM Requirement", frm.lblSQL.Text)
            ' With no field selected the label and the criteria box show "*" (issue 31: they threw).
            frm.lstFields.ClearSelected()
            Assert.Equal("SELECT * FROM Requirement", frm.lblSQL.Text)
            frm.txtCriteria.Text = "Number = '2'"
            ' The criteria are added to the label as a WHERE clause as soon as they are typed.
            Assert.Equal("SELECT * FROM Requirement WHERE Number = '2'", frm.lblSQL.Text)
            frm.txtCriteria.Text = ""
            ' With the criteria cleared and no field selected, running the query is refused.
            Assert.Equal({"You must select at least one field."}, Dialogs.Answering(DialogResult.OK, Sub() frm.btnSQL.PerformClick()))

            ' Empty WHERE and ORDER BY: every row, in Number1..Number6 order.
            frm.lstFields.SelectedItem = "Number"
            ' Setting SelectedItem a second time adds to the selection rather than replacing it,
            ' as the two-column label shows.
            frm.lstFields.SelectedItem = "Name"
            Assert.Equal("SELECT Number, Name FROM Requirement", frm.lblSQL.Text)
            frm.btnSQL.PerformClick()
            Assert.Equal({"1|Item 1", "1.1|Item 1.1", "2|Item 2"}, Rows(frm.dgvSQL))

            frm.txtCriteria.Text = "Number <> '1'"
            frm.txtOrderBy.Text = "Number DESC"
            ' The label leaves out ORDER BY, yet the next run returns rows in descending Number
            ' order.
            Assert.Equal("SELECT Number, Name FROM Requirement WHERE Number <> '1'", frm.lblSQL.Text)
            frm.btnSQL.PerformClick()
            Assert.Equal({"2|Item 2", "1.1|Item 1.1"}, Rows(frm.dgvSQL))
            ' The export header holds only the selected columns.
            Assert.Equal({"Number" & vbTab & "Name", "2" & vbTab & "Item 2", "1.1" & vbTab & "Item 1.1"}, Export(frm.btnExcelSQL, xls, DialogResult.OK))

            frm.txtCriteria.Text = "Number <>"
            Dim seen = Dialogs.Answering(DialogResult.OK, Sub() frm.btnSQL.PerformClick())
            ' A query that will not parse only shows a message and leaves the earlier results in
            ' the grid.
            Assert.StartsWith("Error: Check your SQL syntax", Assert.Single(seen))
            Assert.Equal({"2|Item 2", "1.1|Item 1.1"}, Rows(frm.dgvSQL))
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub OrphansListsUnlinkedOrAllParentsAndExports()
        Dim frm = Setup()
        Try
            ' TabPage1 is the Orphans tab.
            frm.TabProperties.SelectedTab = frm.TabPage1
            Choose(frm.cmbParent, "Requirement")
            ' The child list is filled only after a parent is chosen.
            Assert.Contains("Function", frm.cmbChild1.Items.Cast(Of String))
            Choose(frm.cmbChild1, "Function")
            frm.btnOrphans.PerformClick()
            ' In the default mode only Requirements with no linked Function are listed;
            ' Requirement 1 (ID 1), linked to Function 2, is left out.
            Assert.Equal({"2|1.1|Item 1.1", "3|2|Item 2"}, Rows(frm.dgvOrphans))

            frm.radShowAll.Checked = True
            frm.btnOrphans.PerformClick()
            ' Show All lists every parent and adds a Children count: 1 for Requirement 1, 0 for
            ' the others.
            Assert.Equal({"1|1|Item 1|1", "2|1.1|Item 1.1|0", "3|2|Item 2|0"}, Rows(frm.dgvOrphans))
            Assert.Equal({"ID" & vbTab & "Number" & vbTab & "Name" & vbTab & "Children", "1" & vbTab & "1" & vbTab & "Item 1" & vbTab & "1",
                          "2" & vbTab & "1.1" & vbTab & "Item 1.1" & vbTab & "0", "3" & vbTab & "2" & vbTab & "Item 2" & vbTab & "0"},
                         Export(frm.btnExcelOrphans, xls, DialogResult.OK))
        Finally
            frm.Dispose()
        End Try
    End Sub
End Class
