Imports OCDb.BO
Imports System.IO
Imports System.Reflection


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Double-clicking an item in treeChoice links it to the entity selected in treeCapability, for
    ''' users with write permission. The link is stored in the database, recorded on both entities
    ''' in memory, and shown as a node under the relationship group selected in treeRel. Nothing
    ''' happens unless both a capability node and a treeRel node are selected.
    ''' </summary>
    Private Sub treeChoice_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeChoice.DoubleClick
        Try
            If writePerm = True Then
                If Not GetCurrentObject(treeCapability.SelectedNode) Is Nothing Then

                    Dim newNodeType, newNodeParent As String
                    Dim newNodeID As Integer
                    Dim obj As OCDb.BO.Entity = GetCurrentObject(treeCapability.SelectedNode)

                    ' The group name comes from the Tag of the top-level treeRel node. If a child
                    ' of a group is selected, its parent's Tag is used. For example, picking any
                    ' item under the "Input" group gives newNodeParent = "Input".
                    If Not treeRel.SelectedNode Is Nothing Then
                        If treeRel.SelectedNode.Parent Is Nothing Then
                            newNodeParent = treeRel.SelectedNode.Tag
                        Else
                            newNodeParent = treeRel.SelectedNode.Parent.Tag
                        End If
                        ' The type comes from the text of the first root node in treeChoice. The
                        ' ID comes from the Tag of the chosen node.
                        newNodeType = treeChoice.Nodes.Item(0).Text
                        newNodeID = treeChoice.SelectedNode.Tag
                        ' The link is filed under the group name when the chosen item has the same
                        ' table as the current entity, or when the group is Input or Output. In
                        ' every other case it is filed under the chosen item's type.
                        If newNodeType = obj.tableName Or newNodeParent = "Input" Or newNodeParent = "Output" Then
                            obj.CreateLink(newNodeParent, newNodeID)
                        Else
                            obj.CreateLink(newNodeType, newNodeID)
                        End If

                        ' Every item in the matching capability list whose ID equals the new ID
                        ' gets the reverse relationship, so the in-memory objects agree with the
                        ' new link. For Input/Output both sides are keyed by the group name.
                        ' Otherwise each side is keyed by the other side's table or type.
                        For i As Integer = 0 To (capability.Count - 1)
                            If capability(i).listtype = newNodeType Then
                                For j As Integer = 0 To (capability(i).Count - 1)
                                    If (capability(i)(j).properties("ID") = newNodeID) Then
                                        If newNodeParent = "Input" Or newNodeParent = "Output" Then
                                            capability(i)(j).UpdateRelationship(newNodeParent, obj.properties)
                                            obj.UpdateRelationship(newNodeParent, capability(i)(j).properties)
                                        Else
                                            capability(i)(j).UpdateRelationship(obj.tableName, obj.properties)
                                            obj.UpdateRelationship(newNodeType, capability(i)(j).properties)
                                        End If
                                    End If
                                Next j
                            End If
                        Next

                        ' Image index 2 gives the new node the same icon as other relationship
                        ' entries.
                        Dim newRelNode As New TreeNode
                        newRelNode.Tag = newNodeID
                        newRelNode.Text = treeChoice.SelectedNode.Text
                        newRelNode.ImageIndex = 2
                        newRelNode.SelectedImageIndex = 2

                        ' The node goes under the group node itself, or under the group that
                        ' contains the selected child. Either way it lands beside the existing
                        ' links of that group.
                        If treeRel.SelectedNode.Parent Is Nothing Then
                            treeRel.SelectedNode.Nodes.Add(newRelNode)
                        Else
                            treeRel.SelectedNode.Parent.Nodes.Add(newRelNode)
                        End If
                        treeRel.SelectedNode.Expand()
                    End If
                End If
            End If
        Catch ex As Exception
            ' A failure partway through can leave the database link made without the in-memory
            ' update or tree node. The user is only shown the message.
            MsgBox("Error adding new relationship: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Shows the description of the item chosen in treeChoice. The item is found by matching its
    ''' parent node's text to a capability list type and its Tag to an entity ID. The box is cleared
    ''' first, so it stays empty when no match is found or no treeRel node is selected.
    ''' </summary>
    Private Sub treeChoice_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles treeChoice.AfterSelect
        Dim listType As String
        Dim choiceID As Integer

        txtChoiceDescription.Clear()

        Try
            If Not treeRel.SelectedNode Is Nothing Then
                ' Root nodes have no parent and are category headers, so selecting one leaves the
                ' description blank.
                If Not treeChoice.SelectedNode.Parent Is Nothing Then
                    listType = treeChoice.SelectedNode.Parent.Text
                    choiceID = treeChoice.SelectedNode.Tag 'the ID of the object the user is selecting

                    For iList As Integer = 0 To (capability.Count - 1)
                        If Not capability.Item(iList) Is Nothing Then
                            If (capability.Item(iList).listType = listType) Then
                                If (capability.Item(iList).Count > 0) Then
                                    For iChild As Integer = 0 To (capability.Item(iList).Count - 1)
                                        If capability.Item(iList)(iChild).properties("ID") = choiceID Then
                                            txtChoiceDescription.Text = capability.Item(iList)(iChild).properties("Description")
                                            ' This leaves only the inner loop. The outer loop
                                            ' keeps checking the other lists, which matters only
                                            ' if two lists share the same type name.
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a relationship entry in treeRel deletes that link from the database, from
    ''' both in-memory entities and from the tree. Top-level group nodes have no parent and are
    ''' ignored, so a whole group cannot be removed this way.
    ''' </summary>
    Private Sub treeRel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeRel.DoubleClick
        Try
            If writePerm = True Then
                If Not GetCurrentObject(treeCapability.SelectedNode) Is Nothing Then
                    Dim parentType As String = ""
                    Dim relationId As Integer
                    Dim obj As OCDb.BO.Entity = GetCurrentObject(treeCapability.SelectedNode)
                    Dim list As String = ""

                    If Not treeRel.SelectedNode.Parent Is Nothing Then
                        parentType = treeRel.SelectedNode.Parent.Tag
                        relationId = treeRel.SelectedNode.Tag

                        ' The schema maps the current entity type and the group name to the list
                        ' name. That name is used for the database delete and to find the
                        ' in-memory list holding the linked entity.
                        list = schema.GetChildMap(obj.properties("entityType"), parentType)

                        obj.DeleteLink(parentType, relationId, list)
                        For i As Integer = 0 To (capability.Count - 1)
                            If capability.Item(i).listType = list Then
                                For j As Integer = 0 To (capability.Item(i).Count - 1)
                                    If (capability.Item(i)(j).properties("ID") = relationId) Then
                                        ' Each matching entity drops its link back to the current
                                        ' entity, and the current entity drops its link to it. The
                                        ' two sides stay consistent.
                                        capability.Item(i)(j).RemoveRelationship(parentType, obj.properties("ID"))
                                        obj.RemoveRelationship(parentType, relationId)
                                    End If
                                Next
                            End If
                        Next

                        treeRel.SelectedNode.Remove()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error removing relationship: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

#Region " Menu "

    ''' <summary>
    ''' On SQL Server projects, FormClosing cancels this first close until the poll thread has
    ''' stopped.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub NetworkExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetworkExitToolStripMenuItem.Click
        ' Setting the flag first makes FormClosing let the close go through at once, without
        ' waiting for the poll thread.
        safeToCloseMainForm = True
        Me.Close()
    End Sub

    Private Sub OCDbPreferencesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OCDbPreferencesToolStripMenuItem.Click
        ' The dialog is modal, so the preferences are finished with before Close runs.
        Dim form As New PreferencesForm(prefs)
        form.ShowDialog()
        form.Close()
    End Sub

    Private Sub SchemaEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchemaEditorToolStripMenuItem.Click
        Dim newform As New SchemaEditor
        newform.ShowDialog()
        newform.Close()
    End Sub

    Private Sub DropDownListsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropDownListsToolStripMenuItem.Click

        ' The drop-down editor is modeless, so the main form stays usable while it is open.
        Dim newForm As New DropDownEditor()
        newForm.Show()

    End Sub

    ''' <summary>
    ''' Relabels the capability tree after the Show UID item is toggled. The walk starts at the
    ''' children of the first root node. Errors from the recursion come back here to be shown.
    ''' </summary>
    Private Sub ShowUIDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowUIDToolStripMenuItem.Click
        Try
            'iterate thru all nodes in hierarchy... 
            For Each nd As TreeNode In treeCapability.Nodes(0).Nodes
                RecursiveRelabelNodes(nd)
            Next
        Catch ex As Exception
            MsgBox("Error showing UID: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' The walk is depth-first, and each child's subtree is relabeled before the child itself.
    ''' Nodes directly under a top-level node are skipped because they are not entities. Every other
    ''' node is relabeled from the entity GetCurrentObject returns for it.
    ''' </summary>
    Private Sub RecursiveRelabelNodes(ByRef parent As TreeNode)
        Dim obj As OCDb.BO.Entity
        Try
            For Each nd As TreeNode In parent.Nodes
                RecursiveRelabelNodes(nd)
                If Not nd.Parent.Parent Is Nothing Then
                    obj = GetCurrentObject(nd)
                    ' When checked, the label shows the database ID; otherwise it shows the entity
                    ' number. For example, ID 42 named Pump becomes "42: Pump".
                    If ShowUIDToolStripMenuItem.CheckState = CheckState.Checked Then
                        'relabel this nd with UID and name
                        nd.Text = obj.properties("ID") & ": " & obj.properties("Name")
                    Else
                        'relabel this nd with VerifNum and name
                        nd.Text = obj.properties("Number") & ": " & obj.properties("Name")
                    End If
                End If
            Next
        Catch ex As Exception
            ' The exception goes back to ShowUIDToolStripMenuItem_Click, which shows the message.
            Throw ex
        End Try
    End Sub

#End Region

#Region " Help "

    ''' <summary>
    ''' Opens the help file on its search tab with an empty keyword.
    ''' </summary>
    Private Sub SearchHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.Find, "")
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click
        Help.ShowHelpIndex(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' The About dialog is given the license object to display.
        Dim aboutDialog As New About(license)
        aboutDialog.ShowDialog()
    End Sub

    Private Sub RegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem.Click
        Try
            ' Runs register.exe with raised privileges. A failure, such as a refused elevation,
            ' lands in the handler, which hints at missing administrator rights.
            elevation.ElevatePrivileges("register.exe", Me)
        Catch ex As Exception
            MsgBox("Error starting register.exe. Do you have Administrator permissions?: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

#End Region

#Region " Baseline "

    Private Sub CreateBaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateBaToolStripMenuItem.Click
        ' Baseline creation is modal. The review and allocated-baseline forms below open modeless.
        Dim frmbc As New frmBaselineCreate
        frmbc.ShowDialog()
    End Sub

    Private Sub ReviewBaselineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReviewBaselineToolStripMenuItem.Click
        Dim newForm As New frmBaselineReview
        newForm.Show()
    End Sub

    Private Sub CreateAllocatedBaselineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateAllocatedBaselineToolStripMenuItem.Click
        Dim newForm As New frmBaselineCreateAllocated
        newForm.Show()
    End Sub

#End Region

#Region " Search "

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            Call search()
        Catch ex As Exception
            MsgBox("Error running search: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Pressing Enter in the search box runs the search. Marking the key handled stops the text box
    ''' from processing the Enter character itself. Any other key is passed through unchanged.
    ''' </summary>
    Private Sub txtSearchTerm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchTerm.KeyPress
        Try
            If e.KeyChar = ControlChars.Cr Then
                Call search()
                e.Handled = True
            Else
                e.Handled = False
            End If
        Catch ex As Exception
            MsgBox("Error running search: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Searches every schema category for the term and merges the hits into one table, with a
    ''' Category column naming where each row came from. The table is then bound to dgvSearch. An
    ''' empty result shows a single "No Results Found" column.
    ''' </summary>
    Private Sub search()
        Dim dtList As DataTable, dtSearch As New DataTable
        Dim noResults As New DataTable

        ' These column names are passed to SearchDb for each category, with "Number" as the last
        ' argument.
        Dim aColumnsToInclude As String = "ID, " & "Number, " & "Name, " & "Description "

        Try

            noResults.Columns.Add(New DataColumn("NoResults"))

            Try

                For Each category As String In schema.categories
                    'store query results in dtList 
                    dtList = thisDb.SearchDb(category, txtSearchTerm.Text, aColumnsToInclude, "Number")

                    'for each query results, add the Category of item
                    If dtList.Rows.Count > 0 Then
                        ' The Category column is added only to non-empty results, after the
                        ' query's own columns. Empty categories add no rows and no columns to
                        ' dtSearch.
                        dtList.Columns.Add("Category")
                        For i As Integer = 0 To (dtList.Rows.Count - 1)
                            dtList.Rows(i)("Category") = category
                        Next
                        'now merge these query results into dtSearch
                        dtSearch.Merge(dtList)
                    End If

                Next

                ' OK! We should have a table dataset of search results with a 
                ' column incorporated to tell what type of object it is. 

                ' do magic grid stuff here to populate the search results grid
                ' using dtSearch as the datasource
                If dtSearch.Rows.Count > 0 Then

                    ' The grid is unbound and its columns cleared before new ones are defined.
                    ' This stops columns from an earlier search being left behind.
                    dgvSearch.DataSource = Nothing
                    dgvSearch.Columns.Clear()

                    ' Category is the last column of dtSearch but is shown first. Grid column 0
                    ' binds to Category, and each table column i before it goes to grid column i +
                    ' 1. With ID, Number, Name, Description and Category, the grid shows Category,
                    ' ID, Number, Name, Description.
                    dgvSearch.ColumnCount = dtSearch.Columns.Count

                    dgvSearch.Columns(0).Name = "Category"
                    dgvSearch.Columns(0).DataPropertyName = "Category"

                    For i As Integer = 0 To dtSearch.Columns.Count - 2
                        dgvSearch.Columns(i + 1).Name = dtSearch.Columns(i).ToString
                        dgvSearch.Columns(i + 1).DataPropertyName = dtSearch.Columns(i).ToString

                    Next

                    With dgvSearch
                        .DataSource = dtSearch

                        ' make all columns appear the same size in view
                        For cols As Integer = 0 To dgvSearch.Columns.Count - 1
                            .Columns(cols).Resizable = System.Windows.Forms.DataGridViewTriState.True
                            .Columns(cols).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
                            .Columns(cols).ReadOnly = True
                        Next
                    End With

                Else

                    ' noResults has one column and no rows, so only its header shows the message.
                    dgvSearch.DataSource = noResults
                    dgvSearch.Columns(0).HeaderText = "No Results Found"
                    dgvSearch.Columns.Item(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If

            Catch ex As Exception
                ' Query and grid errors are shown here as a "Search Error". The outer handler only
                ' rethrows to the caller, which shows its own message.
                MsgBox(ex.Message, , "Search Error")
            End Try

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region " SQL "

    ''' <summary>
    ''' The categories are bound on the first drop-down. Once a DataSource is set, later drop-downs
    ''' keep it.
    ''' </summary>
    Private Sub cmbCategory_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCategory.DropDown
        If cmbCategory.DataSource Is Nothing Then
            'load the data into the combo
            Try
                cmbCategory.DataSource = schema.categories
            Catch ex As Exception
                MsgBox("Error Unable to get categories: " & ex.Message, MsgBoxStyle.Critical, "Error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the field list with the chosen category's properties and resets the SQL preview to
    ''' select all columns. If the properties cannot be read, the message joins the text of the
    ''' exception and each inner exception. The preview is updated even then.
    ''' </summary>
    Private Sub cmbCategory_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCategory.SelectedValueChanged
        Dim ex2 As Exception = Nothing
        Dim tempMessage As String = Nothing
        'This controls the "SELECT  FROM " part of the SQL text.

        'The fields (lstFields) list is selected along with the categories.
        Try
            'Set the DataSource of the lstFields to the properties of the chosen category.
            lstFields.DataSource = schema.GetProperties(cmbCategory.SelectedItem)
        Catch ex As Exception
            ex2 = ex
            Do While Not ex2 Is Nothing
                tempMessage += ex2.Message
                ex2 = ex2.InnerException
            Loop
            MsgBox("Error getting properties for this category: " & tempMessage, MsgBoxStyle.Critical)
        End Try
        lblSQL.Text = ("SELECT * FROM " & cmbCategory.SelectedValue)
    End Sub

    Private Sub lstFields_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.SelectedValueChanged
        ' With no field selected the preview uses "*". Otherwise the selected fields are joined
        ' with commas, for example "SELECT Name, Number FROM " plus the category.
        Dim selected As String = If(lstFields.SelectedItems.Count = 0, "*", lstFields.SelectedItems.Item(0))
        For i As Integer = 1 To lstFields.SelectedItems.Count - 1
            selected = selected & (", " & lstFields.SelectedItems.Item(i))
        Next
        lblSQL.Text = ("SELECT " & selected & " FROM " & cmbCategory.SelectedValue)
    End Sub

    ''' <summary>
    ''' The preview adds " WHERE " and the criteria text on every change, even when the text is
    ''' empty. The query actually run is built separately in btnSQL_Click.
    ''' </summary>
    Private Sub txtCriteria_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCriteria.TextChanged
        Dim selected As String = If(lstFields.SelectedItems.Count = 0, "*", lstFields.SelectedItems.Item(0))
        For i As Integer = 1 To lstFields.SelectedItems.Count - 1
            selected = selected & (", " & lstFields.SelectedItems.Item(i))
        Next
        lblSQL.Text = ("SELECT " & selected & " FROM " & cmbCategory.SelectedValue & " WHERE " & txtCriteria.Text)
    End Sub

    ''' <summary>
    ''' Runs the query built from the chosen category, fields, criteria and sort order, using a new
    ''' database object on the current project's connection string. The result is shown in dgvSQL.
    ''' </summary>
    Private Sub btnSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQL.Click
        Dim tblSQL As DataTable
        Dim db As New myDatabase(Main.frmProjectSelect.projectName.cnString)
        Dim selectClause, category, criteriaClause, orderClause As String
        ' If the criteria box is empty, "1=1" matches every row. If the order box is empty, rows
        ' are sorted by the six number parts.
        criteriaClause = "1=1"
        orderClause = "Number1, Number2, Number3, Number4, Number5, Number6"

        Try
            If cmbCategory.SelectedValue Is Nothing Then
                MsgBox("You must select a category.", MsgBoxStyle.Information, "SQL Error")
            ElseIf lstFields.SelectedValue Is Nothing Then
                MsgBox("You must select at least one field.", MsgBoxStyle.Information, "SQL Error")
            Else
                category = cmbCategory.SelectedValue
                ' Each field name is wrapped in square brackets, so names with spaces or reserved
                ' words still work. This differs from the unbracketed preview.
                selectClause = ("[" & lstFields.SelectedItems.Item(0) & "]")
                For i As Integer = 1 To lstFields.SelectedItems.Count - 1
                    selectClause = selectClause & (", [" & lstFields.SelectedItems.Item(i) & "]")
                Next
                If txtCriteria.Text <> "" Then
                    criteriaClause = txtCriteria.Text
                End If
                If txtOrderBy.Text <> "" Then
                    orderClause = txtOrderBy.Text
                End If

                ' now take this and run the query!

                Try
                    tblSQL = db.SelectDb(category, selectClause, criteriaClause, orderClause)
                    With dgvSQL
                        .DataSource = tblSQL
                        ' make all columns appear the same size in view
                        For cols As Integer = 0 To dgvSQL.Columns.Count - 1
                            .Columns(cols).Resizable = System.Windows.Forms.DataGridViewTriState.True
                            .Columns(cols).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
                            .Columns(cols).ReadOnly = True
                        Next
                    End With
                Catch sqlex As Exception
                    ' Errors from the query itself are reported as syntax problems. The outer
                    ' handler catches failures outside the query.
                    MsgBox("Error: " & "Check your SQL syntax: " & sqlex.Message, MsgBoxStyle.Exclamation, "SQL Error")
                End Try
            End If
        Catch ex As Exception
            MsgBox("Error running SQL query: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    Private Sub btnExcelSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExcelSearch.Click
        ' The export wraps dgvSearch as it is now, so the file holds the current search results.
        Dim objExcel As New ExcelExport(dgvSearch)

        Try
            If Me.dlgSaveExcel.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                objExcel.SaveAs(dlgSaveExcel.FileName)
            Else
                objExcel.HideAlerts()
            End If
        Catch ex As Exception
            MsgBox("Error saving Excel file: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
            ' Release runs on every path: save, cancel or error.
            objExcel.Release()
        End Try

    End Sub


#End Region

End Class
