' Manages the capability tree on the main form. Selecting a node shows either a category heading
' or the record's property page. A new node starts blank, and finishing its label edit creates the
' stored list item. The context menu routes add, delete, unlink, renumber, refresh, diagram and
' unlock commands. Below the root, category nodes carry an entity type name in Tag and record
' nodes beneath them carry a record ID. GetCurrentObject ties these together by climbing to the
' category node for the list type and then searching capability for the ID, and most changes
' finish by calling thisDb.SetClassVersion for the entity type.
Imports OCDb.BO
Imports System.ComponentModel
Imports system.text.regularexpressions
Imports system.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "User Interface"
    ''' <summary>
    ''' Chooses what to show from the node's depth: category heading, a resumed label edit, or the
    ''' property page.
    ''' </summary>
    Private Sub treeCapability_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeCapability.AfterSelect
        ' A node with no parent is the root, a node whose parent is the root is a category node,
        ' and anything deeper is a record node.
        If e.Node.Parent Is Nothing Then
            Try
                DisplayCategoryName(treeCapability.SelectedNode.Tag)
            Catch ex As Exception
                MsgBox("Error displaying category name: " + ex.Message, vbCritical)
            End Try
        ElseIf e.Node.Parent.Parent Is Nothing Then
            DisplayCategoryName(treeCapability.SelectedNode.Tag)
        Else
            ' An empty label marks a node that was just inserted and not yet named, so editing
            ' resumes and AfterLabelEdit later creates its record.
            If treeCapability.SelectedNode.Text = "" Then
                treeCapability.LabelEdit = True
                treeCapability.SelectedNode.BeginEdit()
            Else
                Try
                    ' refreshPropertyPage finds the entity through the selected node itself, which
                    ' is why it must still exist in the loaded lists.
                    refreshPropertyPage(treeCapability.SelectedNode.Tag)
                Catch ex As Exception
                    MsgBox("Unable to access the current object. You may be trying to access a stale copy of an object that has been deleted. Refresh the tree to remove all stale copies: " + ex.Message, MsgBoxStyle.Critical)
                End Try
            End If
        End If
        ' Runs after every branch, so no relationship description from the previously selected
        ' node stays visible.
        txtRelDescription.Clear()
    End Sub

    ''' <summary>
    ''' Replaces everything in the top panel with one large heading made from the selected node's
    ''' text, and blanks the property tab's title.
    ''' </summary>
    Private Sub DisplayCategoryName(ByVal categoryName As String)
        Try
            ' The old page's controls are disposed once detached, so their handles are freed.
            Dim oldControls = SplitContainer2.Panel1.Controls.Cast(Of Control).ToArray()
            ' Clear only detaches the controls, which is why the copy taken above is used to
            ' dispose them.
            SplitContainer2.Panel1.Controls.Clear()
            For Each oldControl As Control In oldControls
                oldControl.Dispose()
            Next
            Dim labels() As String, catLabel As String, lbl As Label
            Dim I As Integer
            lbl = New Label
            ' labels(0) is read without a check, so BreakUpper must return at least one part. If
            ' it returns "Functional" and "Area", the heading reads "Functional Area Category".
            labels = BreakUpper(treeCapability.SelectedNode.Text)
            catLabel = labels(0)
            For I = 1 To labels.Length - 1
                catLabel = catLabel & " " & labels(I)
            Next
            lbl.Name = "lblCategory"
            lbl.Text = catLabel & " Category"
            lbl.Font = New Drawing.Font("Microsoft Sans Serif", 20, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
            lbl.Dock = DockStyle.Top
            lbl.Height = 50
            lbl.Left = ((SplitContainer2.Panel1.Width / 2) - (lbl.Width / 2))
            SplitContainer2.Panel1.Controls.Add(lbl)

            ' A blank tab title shows that no record is selected while a category is shown.
            TabProperties.TabPages.Item("propertyPage").Text = ""
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Turns the typed label of a new blank node into a stored list item, then shows the node as
    ''' "Number: Name" from the stored record. e.Label is Nothing when the edit ends without a new
    ''' text, and then nothing is done.
    ''' </summary>
    Private Sub treeCapability_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles treeCapability.AfterLabelEdit
        Dim objProps As New Dictionary(Of String, Object)
        Dim objID As Integer
        Dim categoryNode As TreeNode
        categoryNode = treeCapability.SelectedNode
        Dim newEntity As Object
        Try
            If Not e.Label Is Nothing Then
                If e.Label.Length > 0 Then
                    ' Climbs to the category node, whose Tag is the entity type; the edited node
                    ' must sit below a category.
                    Do Until categoryNode.Parent.Parent Is Nothing
                        categoryNode = categoryNode.Parent
                    Loop
                    objProps.Add("entityType", categoryNode.Tag)
                    ' Record labels read "Number: Name", so a parent label without a colon is a
                    ' category node and the new item is a top-level record.
                    Dim plist() As String = Split(treeCapability.SelectedNode.Parent.Text, ":")
                    Dim nodeNumber As String
                    If plist.Length = 1 Then
                        ' The first child gets "1"; otherwise the child count is used, not the
                        ' node's position, so a node inserted as the fourth child of a category
                        ' gets "4" wherever it sits.
                        If treeCapability.SelectedNode.PrevNode Is Nothing Then
                            nodeNumber = "1"
                        Else
                            nodeNumber = treeCapability.SelectedNode.Parent.Nodes.Count
                        End If
                    Else
                        ' The number is built from the parent record's number (its label shows the ID
                        ' with Show UID on) and the child count, which already includes this new node.
                        ' For a parent "2.3: Power" whose third child this is, the number is "2.3.3".
                        nodeNumber = GetCurrentObject(treeCapability.SelectedNode.Parent).properties("Number") & "." & treeCapability.SelectedNode.Parent.Nodes.Count
                    End If
                    objProps.Add("Number", nodeNumber)
                    objProps.Add("Name", e.Label)
                    objProps.Add("Description", "")
                    ' The returned ID goes into Tag, which is what GetCurrentObject and the other
                    ' commands use to find the record.
                    objID = CreateListItem(objProps)
                    treeCapability.SelectedNode.Tag = objID
                    treeCapability.SelectedNode.Parent.ImageIndex = 0
                    newEntity = GetCurrentObject(treeCapability.SelectedNode)
                    ' Cancelling keeps the tree from applying the typed text over the "Number:
                    ' Name" label set on the next line.
                    e.CancelEdit = True
                    e.Node.Text = newEntity.properties("Number") & ": " & newEntity.properties("Name")
                    e.Node.EndEdit(False)
                    Try
                        refreshPropertyPage(treeCapability.SelectedNode.Tag)
                    Catch ex As Exception
                        MsgBox("Unable to access the current object. You may be trying to access a stale copy of an object that has been deleted. Refresh the tree to remove all stale copies: " + ex.Message, MsgBoxStyle.Critical)
                    End Try

                Else
                    ' A blank name is refused, and editing restarts on the same node.
                    e.CancelEdit = True
                    MessageBox.Show("Invalid tree node label." & ControlChars.Cr & "The label cannot be blank", "Node Label Edit")
                    e.Node.BeginEdit()
                End If
                ' Turning label editing off again stops other nodes from being renamed by
                ' clicking.
                treeCapability.LabelEdit = False

            End If
        Catch ex As Exception
            ' On failure the unsaved blank node is removed, so no untagged node stays in the tree.
            MsgBox("Unable to create tree node: " + ex.Message, vbInformation, "Tree Error")
            e.CancelEdit = True
            e.Node.Remove()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the entity whose ID matches the node's Tag from the list of the node's category
    ''' type, or Nothing when none matches. The node must have a parent, as the climb reads
    ''' tn.Parent.Parent.
    ''' </summary>
    Public Function GetCurrentObject(ByVal node As TreeNode) As Entity
        Dim FoundEntity As Entity = Nothing
        Dim tn As TreeNode
        Dim node_id As Integer = 0
        Dim item As Integer
        Dim subItem As Integer
        Dim listType As String

        'set id = 0 add child to the root node
        'set id to the node tag if adding a child to a capability group label
        'otherwise get the parent node tag
        ' this must be done as the 1st step in the method to assign it in case listtype (below)
        ' does not return a value and stop execution before the id value is assigned
        If Not node.Parent Is Nothing Then
            If Not node.Parent.Parent Is Nothing Then
                ' Only record nodes use their Tag as ID; root and category nodes search with ID 0.
                node_id = CInt(node.Tag)
            End If
        End If
        tn = node
        Do Until tn.Parent.Parent Is Nothing
            tn = tn.Parent
        Loop
        listType = tn.Tag
        Try
            ' Every list of the matching type is scanned; Exit For leaves only the inner loop, so
            ' if several lists share the type a match in a later list replaces an earlier one.
            For item = 0 To capability.Count - 1
                If Not capability.Item(item) Is Nothing Then
                    If capability.Item(item).listType = listType Then
                        If capability.Item(item).Count > 0 Then
                            ' Holding the list's lock during the scan keeps code that locks the
                            ' same list from changing it mid-search.
                            SyncLock (capability.Item(item))

                                For subItem = 0 To capability.Item(item).Count - 1
                                    If capability.Item(item).item(subItem).properties("ID") = node_id Then
                                        FoundEntity = CType(capability.Item(item).item(subItem), Entity)
                                        Exit For
                                    End If
                                Next
                            End SyncLock
                        End If
                    End If
                End If
            Next
            Return FoundEntity
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Finds the selected node's entity, titles the property tab with its entity type split into
    ''' words, then loads property controls, loads relationship controls and fills the relationship
    ''' controls, in that order.
    ''' </summary>
    Private Sub refreshPropertyPage(ByVal ID As Integer)
        Dim labels() As String, catLabel As String, item As Integer, currentEntity As Entity

        Try
            ' The lookup uses the selected node, not the ID argument; if it returns Nothing,
            ' reading properties throws and the error message is shown.
            currentEntity = GetCurrentObject(treeCapability.SelectedNode)
            labels = BreakUpper(currentEntity.properties("entityType"))
            catLabel = labels(0)
            For item = 1 To labels.Length - 1
                catLabel = catLabel & " " & labels(item)
            Next
            TabProperties.TabPages.Item("propertyPage").Text = catLabel
            LoadPropertyControls(currentEntity)
            LoadRelationshipControls(currentEntity)
            PopulateRelationshipControls(currentEntity)
        Catch ex As Exception
            MsgBox("Error refreshing properties: " + ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+N inserts a blank sibling directly after the selected node and opens it for naming.
    ''' </summary>
    Private Sub treeCapability_KeyDown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles treeCapability.KeyDown
        Try
            ' Modifiers must equal Control exactly, so Ctrl+Shift+N does nothing. As with the menu's
            ' Add Node, nothing is added without write permission.
            If e.KeyCode = Keys.N AndAlso e.Modifiers = Keys.Control AndAlso writePerm Then
                ' The root has no parent, so Ctrl+N on it does nothing.
                If Not treeCapability.SelectedNode.Parent Is Nothing Then
                    treeCapability.SelectedNode.Parent.Nodes.Insert(treeCapability.SelectedNode.Index + 1, New TreeNode())
                    ' The selected node is still the old one here, so Index + 1 points at the node
                    ' just inserted.
                    treeCapability.SelectedNode = treeCapability.SelectedNode.Parent.Nodes(treeCapability.SelectedNode.Index + 1)
                    ' The new node gets the same image and context menu as the record nodes made
                    ' by Add Node and AddNodeFromDiagram.
                    treeCapability.SelectedNode.ImageIndex = 2
                    treeCapability.SelectedNode.SelectedImageIndex = 2
                    treeCapability.SelectedNode.ContextMenuStrip = mnuAddNode
                    treeCapability.LabelEdit = True
                    If Not treeCapability.SelectedNode.IsEditing Then
                        treeCapability.SelectedNode.BeginEdit()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error creating new node.", vbExclamation + vbOKOnly, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name; add, delete, renumber and unlink require writePerm,
    ''' while refresh, diagram and unlock commands do not check it.
    ''' </summary>
    Private Sub mnuAddNode_ItemClicked(sender As Object, e As Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuAddNode.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                Case "addNode"
                    If writePerm = True Then

                        If Not treeCapability.SelectedNode.Parent Is Nothing Then
                            ' Add Node creates a child of the selected node rather than a sibling,
                            ' appended as its last node.
                            treeCapability.SelectedNode.Nodes.Add(New TreeNode())
                            treeCapability.SelectedNode = treeCapability.SelectedNode.LastNode
                            treeCapability.SelectedNode.ImageIndex = 2
                            treeCapability.SelectedNode.SelectedImageIndex = 2
                            treeCapability.SelectedNode.ContextMenuStrip = mnuAddNode
                            treeCapability.LabelEdit = True
                            If Not treeCapability.SelectedNode.IsEditing Then
                                treeCapability.SelectedNode.BeginEdit()
                            End If
                        Else
                            MessageBox.Show("No tree node selected or selected node is a root node." & ControlChars.Cr & "Editing of root nodes is not allowed.", "Invalid selection")
                        End If
                    End If
                Case "deleteNode"
                    If writePerm = True Then
                        If Not treeCapability.SelectedNode.Parent Is Nothing Then
                            DeleteEntity(treeCapability.SelectedNode)
                        Else
                            MsgBox("You cannot delete the top level node.", vbExclamation, "Delete Error")
                        End If
                    End If
                Case "renumberNode"
                    If writePerm = True Then
                        RenumberNodes(treeCapability.SelectedNode)
                    End If
                Case "unlinkNode"
                    If writePerm = True Then
                        UnlinkEntity(treeCapability.SelectedNode)
                    End If
                Case "refreshTreeCapability"
                    Me.Cursor = Cursors.WaitCursor
                    Dim frmIndex As Integer
                    ' Counts down because closing a form removes it from OpenForms; index 0 is
                    ' left open.
                    For frmIndex = Windows.Forms.Application.OpenForms.Count - 1 To 1 Step -1
                        Windows.Forms.Application.OpenForms(frmIndex).Close()
                    Next frmIndex
                    ' The cached lists are emptied before reloading, so the rebuilt tree holds no
                    ' stale copies of deleted records.
                    capability.Clear()
                    schema.Refresh()
                    CapabilityLoad()
                    refreshTree()
                    Me.Cursor = Cursors.Default
                Case "showFFBDDiagram"
                    showFlowDiagram(treeCapability.SelectedNode)
                Case "showHierarchyDiagram"
                    showParentChildDiagram(treeCapability.SelectedNode)
                Case "showConnectionsDiagram"
                    showInterfacesDiagram(treeCapability.SelectedNode)
                Case "unlockFFBD"
                    unlockDiagram("FFBD", treeCapability.SelectedNode)
                Case "unlockInterface"
                    unlockDiagram("Interface", treeCapability.SelectedNode)
            End Select

        Catch ex As Exception
            MsgBox("Error in right-click menu:" & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub
#End Region
#Region "Object Node Manipulation"
    ''' <summary>
    ''' Climbs from the node while Tag is numeric, reaching the first ancestor (or the node itself)
    ''' with a non-numeric Tag, the category node, and passes its type with the node's ID to
    ''' thisDb.UnlockDiagram.
    ''' </summary>
    Private Sub unlockDiagram(ByVal DiagramType As String, ByRef currentNode As TreeNode)
        Dim parent As TreeNode, unlocked As Boolean
        parent = currentNode
        Do
            If IsNumeric(parent.Tag) Then
                parent = parent.Parent
            Else
                Exit Do
            End If
        Loop
        unlocked = thisDb.UnlockDiagram(DiagramType, currentNode.Tag, parent.Tag)
        If unlocked = True Then
            MsgBox("Diagram has been unlocked.", vbInformation, "Diagram Unlocked")
        Else
            MsgBox("Failed to unlock diagram.", vbInformation, "Diagram Unlocked")
        End If
    End Sub

    ''' <summary>
    ''' Adds a record node for a record made in a diagram; properties must hold "Number", "Name" and
    ''' "ID".
    ''' </summary>
    Friend Sub AddNodeFromDiagram(ByRef parentNode As TreeNode, ByVal properties As Dictionary(Of String, Object))
        parentNode.Nodes.Add(New TreeNode())
        parentNode.LastNode.ImageIndex = 2
        parentNode.LastNode.SelectedImageIndex = 2
        parentNode.LastNode.ContextMenuStrip = mnuAddNode
        parentNode.LastNode.Text = properties("Number") & ": " & properties("Name")
        parentNode.LastNode.Tag = properties("ID")
        treeCapability.SelectedNode = parentNode.LastNode
        updateCurrentRecord()
        ' Selecting the parent and then the new node again makes AfterSelect run once more after
        ' updateCurrentRecord, so the property page shows the new node.
        treeCapability.SelectedNode = parentNode
        treeCapability.SelectedNode = parentNode.LastNode
    End Sub

    ''' <summary>
    ''' Removes only this occurrence of the record: the link to a parent record is deleted and the
    ''' node leaves the tree, while the record itself stays.
    ''' </summary>
    Friend Sub UnlinkEntity(ByVal node As TreeNode)
        Dim currentEntity As Entity
        ' Looked up before the node is removed, because GetCurrentObject needs the node's
        ' ancestors to find the category.
        currentEntity = GetCurrentObject(node)
        Try
            ' A non-numeric parent Tag is a category node, with no parent record to unlink from.
            If IsNumeric(node.Parent.Tag) Then
                currentEntity.DeleteComprisedByParent(CInt(node.Parent.Tag))
            End If
            node.Remove()
            thisDb.SetClassVersion(currentEntity.properties("entityType"))
        Catch ex As Exception
            MsgBox("Error unlinking entity:" & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Offers three outcomes: delete the subtree, also remove every copy elsewhere in the category,
    ''' or (No on copied nodes) just unlink this occurrence. Cancel does nothing, though
    ''' SetClassVersion still runs.
    ''' </summary>
    Friend Sub DeleteEntity(ByRef mySelectedNode As TreeNode)
        Dim OK As Integer, OKtoALL As Integer

        Dim currentEntity As Entity
        ' Fetched first because DeleteRecursive removes both the node and its list item.
        currentEntity = GetCurrentObject(mySelectedNode)
        Try
            If Not currentEntity.isCopied Then
                ' DefaultButton2 makes Cancel the default, so pressing Enter does not delete.
                OK = MsgBox("Are you sure you want to delete this node? All copies of this node and all child nodes will also be deleted.", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "Delete Node")
                If OK = vbOK Then
                    DeleteRecursive(mySelectedNode)
                End If
            Else
                OKtoALL = MsgBox("This node has been copied to other locations. Do you want to delete all copies of this node?", MsgBoxStyle.YesNoCancel, "Delete Node")
                If OKtoALL = MsgBoxResult.Yes Then
                    OK = MsgBox("All copies of this node and all child nodes will be deleted.", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "Delete Node")
                    If OK = vbOK Then
                        DeleteRecursive(mySelectedNode)
                        'delete all clones
                        For Each cNode As TreeNode In treeCapability.Nodes(0).Nodes
                            If cNode.Tag = currentEntity.properties("entityType") Then
                                ' we have a capabilities category node now - may also have other types
                                For Each tn As TreeNode In New ArrayList(cNode.Nodes)
                                    DeleteClones(tn, currentEntity.properties("ID"))
                                Next
                                Exit For
                            End If
                        Next
                    End If
                ElseIf OKtoALL = MsgBoxResult.No Then
                    UnlinkEntity(mySelectedNode)
                End If
            End If
            thisDb.SetClassVersion(currentEntity.tablename)
        Catch ex As Exception
            MsgBox("Error deleting nodes.", vbExclamation + vbOKOnly, "Delete Error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes from the tree every node in the subtree whose Tag equals ID; the record itself was
    ''' already deleted by DeleteRecursive.
    ''' </summary>
    Private Sub DeleteClones(ByVal thisNode As TreeNode, ByVal ID As Integer)
        Try
            ' Children are visited before this node is checked, so matches anywhere in the subtree
            ' are reached. A copy of the collection is walked, as a match removes itself from it.
            For Each tn As TreeNode In New ArrayList(thisNode.Nodes)
                DeleteClones(tn, ID)
            Next
            If thisNode.Tag = ID Then
                thisNode.Remove()
            End If
        Catch ex As Exception
            MsgBox("Error deleting cloned nodes.", vbExclamation + vbOKOnly, "Delete Error")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes a subtree bottom-up: each child is deleted first, then the node's record is deleted,
    ''' dropped from its list and removed from the tree.
    ''' </summary>
    Private Sub DeleteRecursive(ByRef n As TreeNode)
        Dim thisNode As TreeNode
        Dim CatIndex, SubIndex As Integer
        Dim entType As String

        entType = GetCurrentObject(n).properties("entityType")
        Try
            ' Each call takes the current first child and normally removes it, so the loop works
            ' through the children from first to last until none remain.
            Do Until n.Nodes.Count = 0
                thisNode = n.FirstNode
                DeleteRecursive(thisNode)
            Loop
            ' Only record nodes are deleted; the root and category nodes are kept.
            If Not n.Parent Is Nothing Then
                If Not n.Parent.Parent Is Nothing Then
                    For CatIndex = 0 To capability.Count - 1
                        If capability.Item(CatIndex).listType = entType Then
                            For SubIndex = 0 To capability.Item(CatIndex).Count - 1
                                If capability.Item(CatIndex).Item(SubIndex).properties("ID") = n.Tag Then
                                    capability.Item(CatIndex).Item(SubIndex).Delete()
                                    capability.Item(CatIndex).RemoveAt(SubIndex)
                                    n.Remove()
                                    ' Stops the scan right after RemoveAt, since the removal
                                    ' shifts later items and the loop's upper bound was fixed at
                                    ' its start.
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Lets RenumberNodes call itself again on the UI thread.
    ''' </summary>
    Delegate Sub RenumberNodesDelegate(ByVal mySelectedNode As TreeNode)
    ''' <summary>
    ''' Renumbers a node's subtree through RenumberRecursive, re-sorts the matching lists by number
    ''' and records the class version; the root is ignored.
    ''' </summary>
    Private Sub RenumberNodes(ByVal mySelectedNode As TreeNode)

        If Me.InvokeRequired Then
            ' Invoke blocks until the UI thread has finished the renumbering.
            Me.Invoke(New RenumberNodesDelegate(AddressOf RenumberNodes), mySelectedNode)
        Else
            Dim entityCat As String, catIndex As Integer
            Try
                If Not mySelectedNode.Parent Is Nothing Then
                    If Not mySelectedNode.Parent.Parent Is Nothing Then
                        entityCat = GetCurrentObject(mySelectedNode).properties("entityType")
                        ' The prefix is the record's number, not the label's text before the colon
                        ' (the ID with Show UID on); for "2.3: Power" it is "2.3".
                        RenumberRecursive(mySelectedNode, GetCurrentObject(mySelectedNode).properties("Number"), entityCat)
                    Else
                        ' A category node passes the string "Null" as the number prefix and its
                        ' own Tag as the type.
                        entityCat = mySelectedNode.Tag
                        RenumberRecursive(mySelectedNode, "Null", entityCat)
                    End If

                    For catIndex = 0 To capability.Count - 1
                        If capability.Item(catIndex).listType = entityCat Then
                            ' Sorting afterwards makes each list's order follow the new numbers.
                            capability.Item(catIndex).sort(Entity.sortByNumber)
                        End If
                    Next
                    thisDb.SetClassVersion(entityCat)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End If

    End Sub
#End Region
End Class
