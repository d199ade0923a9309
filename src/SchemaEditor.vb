''' <summary>
''' Edits a project's schema through one Schema object, built from the selected project's connection
''' string and shared by four tabs. The view tab rebuilds that object and lists its relationships.
''' The modify tab adds forward and reverse relationship pairs between categories. The properties
''' tab adds and removes named properties per category, and the elements tab adds, deletes and
''' reorders categories. Every change goes through the shared schema field, and each list is rebound
''' from it afterwards, so the screen shows what the schema reports after the change. Each handler
''' catches its own errors and shows them in a message box, with inner exception messages appended.
''' </summary>
Public Class SchemaEditor
    ''' <summary>
    ''' The field initializer runs before the constructor body, so the schema is already loaded when
    ''' New fills the grid.
    ''' </summary>
    Dim schema As New OCDb.BO.Schema(frmProjectSelect.projectName.cnString)
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Call PopulateSchemaGrid()

    End Sub

    Private Sub tabViewSchema_Enter(sender As Object, e As EventArgs) Handles tabViewSchema.Enter
        ' Rebuilt on every entry to this tab so the grid reflects changes made on the other tabs.
        ' Mono raises Enter again when focus moves inside the page; the page holds the focus then, so skip.
        If tabViewSchema.ContainsFocus Then Exit Sub
        ' If the rebuild throws, the schema in use before it is put back, so the other tabs still work.
        Dim oldSchema = schema
        schema = Nothing
        Try
            schema = New OCDb.BO.Schema(frmProjectSelect.projectName.cnString)
            Call PopulateSchemaGrid()
        Catch ex As Exception
            schema = oldSchema
            'Error loading schema
            Dim myMessage As String = Nothing
            ' Walks the exception chain from outermost to innermost, appending each message with
            ' no separator; e.g. outer "Load failed." with inner "Timeout." gives "Load
            ' failed.Timeout.". myMessage starts as Nothing, which &= treats as an empty string.
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding schema: " & myMessage, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the relationship list from scratch from schema.dataSource, one row per data row.
    ''' Clearing both items and columns first lets it be called again from the constructor, the view
    ''' tab and after a delete without stacking duplicate columns.
    ''' </summary>
    Private Sub PopulateSchemaGrid()
        'Create the schema list
        lstSchemaList.View = View.Details
        lstSchemaList.GridLines = True
        lstSchemaList.FullRowSelect = True
        lstSchemaList.HideSelection = False
        lstSchemaList.MultiSelect = False
        With lstSchemaList
            .Items.Clear()
            .Columns.Clear()
            .Columns.Add("ID")
            .Columns.Add("Category")
            .Columns.Add("Relationship")
            .Columns.Add("Child")
        End With

        With schema.dataSource
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                Dim myLstViewItem As New ListViewItem
                ' The ID becomes the item text, so it fills the first column.
                myLstViewItem.Text = .Rows(i)("ID")
                Dim lv As New ListViewItem.ListViewSubItem
                ' Each sub-item is named after its column so DeleteRelationship can fetch it by
                ' key rather than by position.
                lv.Name = "Category"
                lv.Text = .Rows(i)("Category")
                myLstViewItem.SubItems.Add(lv)
                Dim lv2 As New ListViewItem.ListViewSubItem
                lv2.Name = "Relationship"
                lv2.Text = .Rows(i)("Relationship")
                myLstViewItem.SubItems.Add(lv2)
                Dim lv3 As New ListViewItem.ListViewSubItem
                lv3.Name = "Child"
                lv3.Text = .Rows(i)("Child")
                myLstViewItem.SubItems.Add(lv3)
                lstSchemaList.Items.Add(myLstViewItem)
                myLstViewItem = Nothing
            Next
        End With

        lstSchemaList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        ' Setting the width to 0 after auto-resizing hides the ID column while keeping the value
        ' in each item; done in the other order, the auto-resize would widen it again.
        lstSchemaList.Columns(0).Width = 0
    End Sub

    Private Sub btnDeleteRelationship_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteRelationship.Click
        Try
            ' Exceptions rethrown by DeleteRelationship land here, such as the one from reading
            ' SelectedItems(0) when no row is selected.
            Call DeleteRelationship()
        Catch ex As Exception
            'Error deleting relationship
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error deleting relationship: " & myMessage, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub lstSchemaList_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lstSchemaList.MouseDoubleClick
        'Delete the selected relationship
        Try
            ' Double-clicking a row takes the same path as the delete button, including the
            ' confirmation prompt.
            Call DeleteRelationship()
        Catch ex As Exception
            'Error deleting relationship
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error deleting relationship: " & myMessage, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub DeleteRelationship()
        Try
            Dim strRelationship As String
            ' With no selected row, SelectedItems(0) throws, and the outer Catch passes that on to
            ' the calling handler. The lookups use the sub-item names set in PopulateSchemaGrid.
            strRelationship = lstSchemaList.SelectedItems(0).SubItems.Item("Relationship").Text

            If MessageBox.Show("Are you sure you want to delete the '" & strRelationship & "' relationship between " & vbCr _
                                & "'" & lstSchemaList.SelectedItems(0).SubItems.Item("Category").Text & "' and '" & lstSchemaList.SelectedItems(0).SubItems.Item("Child").Text & "'", "Warning!", _
                                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Try
                    ' Only the category and child are passed to identify the relationship. The
                    ' grid is rebuilt only if the delete succeeds, and errors from the delete are
                    ' reported here rather than rethrown.
                    schema.DeleteRelationship(lstSchemaList.SelectedItems(0).SubItems.Item("Category").Text, lstSchemaList.SelectedItems(0).SubItems.Item("Child").Text)
                    Call PopulateSchemaGrid()
                Catch ex As Exception
                    'Error deleting relationship
                    Dim myMessage As String = Nothing
                    Do Until ex Is Nothing
                        myMessage &= ex.Message
                        ex = ex.InnerException
                    Loop
                    MsgBox("Error deleting relationship: " & myMessage, MsgBoxStyle.Critical)
                End Try
            End If
        Catch ex As Exception
            'Error deleting relationship
            Throw ex
        End Try
    End Sub

    Private Sub tabModifySchema_Enter(sender As Object, e As EventArgs) Handles tabModifySchema.Enter
        ' Same guard as the view tab, against Enter being raised again while focus stays inside
        ' the page.
        If tabModifySchema.ContainsFocus Then Exit Sub
        Try
            cmbCategoryFwd.DataSource = schema.categories
            cmbChildFwd.DataSource = schema.categories
            ' The reverse side swaps the roles: with category "A" and child "B" chosen forward,
            ' the reverse reads category "B" and child "A". The labels start in that state here,
            ' and the two SelectedValueChanged handlers keep them in step.
            lblCategoryRev.Text = cmbChildFwd.SelectedItem
            lblChildRev.Text = cmbCategoryFwd.SelectedItem
        Catch ex As Exception
            MsgBox("Schema error: " & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Schema Error")
        End Try
    End Sub

    Private Sub cmbCategoryFwd_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCategoryFwd.SelectedValueChanged
        lblChildRev.Text = cmbCategoryFwd.SelectedItem
    End Sub

    Private Sub cmbChildFwd_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbChildFwd.SelectedValueChanged
        lblCategoryRev.Text = cmbChildFwd.SelectedItem
    End Sub

    Private Sub rbnInput_CheckedChanged(sender As Object, e As EventArgs) Handles rbnInput.CheckedChanged
        ' The handler runs on both check and uncheck, and only the newly checked button acts. Each
        ' preset fills both the forward and reverse names and locks the boxes, so the pair stays
        ' matched.
        If rbnInput.Checked Then
            txtRelationshipFwd.Text = "Input"
            txtRelationshipFwd.Enabled = False
            txtRelationshipRev.Text = "Input To"
            txtRelationshipRev.Enabled = False
        End If
    End Sub

    Private Sub rbnOutput_CheckedChanged(sender As Object, e As EventArgs) Handles rbnOutput.CheckedChanged
        If rbnOutput.Checked Then
            txtRelationshipFwd.Text = "Output"
            txtRelationshipFwd.Enabled = False
            txtRelationshipRev.Text = "Output From"
            txtRelationshipRev.Enabled = False
        End If
    End Sub

    Private Sub rbnLink_CheckedChanged(sender As Object, e As EventArgs) Handles rbnLink.CheckedChanged
        If rbnLink.Checked Then
            txtRelationshipFwd.Text = "Connected To"
            txtRelationshipFwd.Enabled = False
            txtRelationshipRev.Text = "Connects"
            txtRelationshipRev.Enabled = False
        End If
    End Sub

    Private Sub rbnGeneral_CheckedChanged(sender As Object, e As EventArgs) Handles rbnGeneral.CheckedChanged
        ' General only unlocks the boxes. The text of the last preset, e.g. "Input" and "Input
        ' To", stays until the user edits it.
        If rbnGeneral.Checked Then
            txtRelationshipFwd.Enabled = True
            txtRelationshipRev.Enabled = True
        End If
    End Sub

    Private Sub btnAddRelationship_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddRelationship.Click
        ' Both names are required because AddRelationship receives the forward and reverse names
        ' together. The view grid is not refreshed here; it is rebuilt when its tab is entered.
        If txtRelationshipFwd.Text <> "" And txtRelationshipRev.Text <> "" Then
            Try
                schema.AddRelationship(cmbCategoryFwd.SelectedItem, cmbChildFwd.SelectedItem, txtRelationshipFwd.Text, txtRelationshipRev.Text)
                MsgBox("Relationships added!", MsgBoxStyle.Information, "Schema Editor")
            Catch ex As Exception
                'Error adding relationship
                Dim myMessage As String = Nothing
                Do Until ex Is Nothing
                    myMessage &= ex.Message
                    ex = ex.InnerException
                Loop
                MsgBox("Error adding relationship: " & myMessage, MsgBoxStyle.Critical)
            End Try
        Else
            MsgBox("You must enter a forward and reverse relationship.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub tabModifyProperties_Enter(sender As Object, e As EventArgs) Handles tabModifyProperties.Enter
        Try
            ' The property list itself is filled by cmbEntityList_SelectedValueChanged when the
            ' combo's selection changes.
            cmbEntityList.DataSource = schema.categories

        Catch ex As Exception
            'Error getting schema categories
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error getting schema categories: " & myMessage, MsgBoxStyle.Critical)

        End Try
    End Sub

    Private Sub cmbEntityList_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbEntityList.SelectedValueChanged
        Try
            lstCurrentProperties.DataSource = schema.GetProperties(cmbEntityList.SelectedItem)

        Catch ex As Exception
            'Error getting properties
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error getting properties for this entity: " & myMessage, MsgBoxStyle.Critical)

        End Try
    End Sub

    Private Sub btnAddProperty_Click(sender As Object, e As EventArgs) Handles btnAddProperty.Click
        Dim myPropertyName As String = Nothing
        ' The prefix records the control type in the property name: none for a text box, "_" for
        ' multiline, "cmb" for a combo box and "chk" for a check box; e.g. "Notes" with Multiline
        ' becomes "_Notes". GoTo skips the later checks once one button matches. If no button is
        ' checked, the name stays Nothing.
        If rbnTextBox.Checked Then myPropertyName = txtNewProperty.Text : GoTo gotIt
        If rbnMultiline.Checked Then myPropertyName = "_" & txtNewProperty.Text : GoTo gotIt
        If rbnComboBox.Checked Then myPropertyName = "cmb" & txtNewProperty.Text : GoTo gotIt
        If rbnCheckBox.Checked Then myPropertyName = "chk" & txtNewProperty.Text
gotIt:
        Try
            schema.AddProperty(cmbEntityList.SelectedItem, myPropertyName)
            ' Rebinding after the add shows the list as the schema now holds it.
            lstCurrentProperties.DataSource = schema.GetProperties(cmbEntityList.SelectedItem)
        Catch ex As Exception
            'Error adding property
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding new properties: " & myMessage, MsgBoxStyle.Critical)

        End Try
    End Sub

    Private Sub btnRemoveProperty_Click(sender As Object, e As EventArgs) Handles btnRemoveProperty.Click
        Try
            ' Removes the property selected in the list from the category selected in the combo,
            ' then reloads that category's properties.
            schema.RemoveProperty(cmbEntityList.SelectedItem, lstCurrentProperties.SelectedItem)
            lstCurrentProperties.DataSource = schema.GetProperties(cmbEntityList.SelectedItem)
        Catch ex As Exception
            'Error removing property
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error removing properties: " & myMessage, MsgBoxStyle.Critical)

        End Try
    End Sub

    Private Sub tabAddElements_Enter(sender As Object, e As EventArgs) Handles tabAddElements.Enter
        Try
            ' The entities listed here are the schema's categories, the same list the other tabs
            ' bind to.
            lstCurrentEntities.DataSource = schema.categories
        Catch ex As Exception
            'Error getting schema categories
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error getting schema categories: " & myMessage, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnAddEntity_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddEntity.Click
        ' An empty name is ignored without a message.
        If txtNewEntity.Text <> "" Then
            Try
                schema.AddNewEntity(txtNewEntity.Text)
                ' Refresh reloads the schema before categories is read again, so the new entity
                ' appears in the list.
                schema.Refresh()
                lstCurrentEntities.DataSource = schema.categories
            Catch ex As Exception
                'Error creating Entity
                Dim myMessage As String = Nothing
                Do Until ex Is Nothing
                    myMessage &= ex.Message
                    ex = ex.InnerException
                Loop
                MsgBox("Error creating Entity: " & myMessage, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub btnDeleteEntity_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteEntity.Click
        Try
            schema.DeleteEntity(lstCurrentEntities.SelectedItem)
            ' Same refresh-then-rebind order as adding an entity.
            schema.Refresh()
            lstCurrentEntities.DataSource = schema.categories
        Catch ex As Exception
            'Error deleting Entity
            Dim myMessage As String = Nothing
            Do Until ex Is Nothing
                myMessage &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error creating Entity: " & myMessage, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnArrowUp_Click(sender As Object, e As EventArgs) Handles btnArrowUp.Click
        ' Index 0 is already at the top and -1 means no selection, so neither case moves anything.
        If lstCurrentEntities.SelectedIndex > 0 Then
            Dim myIndex = lstCurrentEntities.SelectedIndex
            Try
                schema.ReduceRank(lstCurrentEntities.SelectedItem)
                lstCurrentEntities.DataSource = schema.categories
                ' After rebinding, the selection is set one place up so the moved item stays
                ' selected; e.g. an item at index 3 ends at index 2. Unlike adding or deleting an
                ' entity, no Refresh is called before categories is read.
                lstCurrentEntities.SelectedIndex = myIndex - 1
            Catch ex As Exception
                Dim myMessage As String = Nothing
                Do Until ex Is Nothing
                    myMessage &= ex.Message
                    ex = ex.InnerException
                Loop
                MsgBox("Error changing rank order: " & myMessage, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub btnArrowDown_Click(sender As Object, e As EventArgs) Handles btnArrowDown.Click
        ' The last item cannot move further down, and a missing selection (index -1) cannot move.
        If lstCurrentEntities.SelectedIndex > -1 And lstCurrentEntities.SelectedIndex < lstCurrentEntities.Items.Count - 1 Then
            Dim myIndex = lstCurrentEntities.SelectedIndex
            Try
                schema.IncreaseRank(lstCurrentEntities.SelectedItem)
                lstCurrentEntities.DataSource = schema.categories
                ' Mirrors the up arrow; e.g. with 5 items, index 4 is blocked by the guard, and an
                ' item at index 2 ends at index 3 and stays selected.
                lstCurrentEntities.SelectedIndex = myIndex + 1
            Catch ex As Exception
                Dim myMessage As String = Nothing
                Do Until ex Is Nothing
                    myMessage &= ex.Message
                    ex = ex.InnerException
                Loop
                MsgBox("Error increasing rank order: " & myMessage, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub
End Class
