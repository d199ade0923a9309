' Builds and maintains the capability tree: a root node with one child per schema category, and
' under each category its top items with their related items nested recursively from the in-memory
' capability lists. CapabilityLoad fills capability in schema.categories order, and refreshTree
' relies on that order by pairing capability(i) with the i-th category node that
' InitialiseTreeNodes creates. NodeCheck and UpdateNode find a node by the ID in its Tag and then
' rename it, move it or clone it under extra parents. RemoveNode prunes nodes whose records no
' longer claim that parent. Each helper that changes the tree re-runs itself through Invoke when
' called off the UI thread, and FindNode locates nodes by their dotted Number.
Imports OCDb.BO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Xml.Serialization
Imports System.ComponentModel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Data

    Private WithEvents treeRel As TreeView

    ''' <summary>
    ''' Depth-first search for the node whose Tag equals properties("ID"), checking descendants
    ''' before parentNode itself. found is ByRef and shared by every level of the recursion, so once
    ''' a match is updated the loops above it stop too.
    ''' </summary>
    Private Sub NodeCheck(ByVal parentNode As TreeNode, ByVal properties As Dictionary(Of String, Object), ByRef found As Boolean, ByVal topNode As TreeNode, ByVal parents As List(Of String()))
        Dim childNode As TreeNode
        For Each childNode In parentNode.Nodes
            NodeCheck(childNode, properties, found, topNode, parents)
            'Loop fix - if the node is found, stop searching
            If found Then
                Exit For   'leave this level of the loop
            End If
        Next

        ' Tag and the ID are Objects, so this = is a late-bound comparison; an integer ID can
        ' match a Tag holding the same digits as a string.
        If parentNode.Tag = properties.Item("ID") Then
            found = True
            UpdateNode(parentNode, properties, topNode, parents)
        End If
    End Sub

    ''' <summary>
    ''' Applies a changed record to its node. With more than one parent entry it adds a clone under
    ''' each parent node that lacks one. Otherwise it compares the number and name shown in the
    ''' label with properties, then moves the node or rewrites its text.
    ''' </summary>
    Private Sub UpdateNode(ByVal thisNode As TreeNode, ByVal properties As Dictionary(Of String, Object), ByVal topnode As TreeNode, ByVal parents As List(Of String()))
        Dim textParts() As String
        Dim numberParts() As String
        Dim newParentNumber As String = ""
        Dim parentNode As TreeNode = Nothing
        Dim oldParentNode As TreeNode = Nothing
        Dim found As Boolean = False
        ' Tree nodes may only be touched on the UI thread, so a call from another thread re-enters
        ' this method through Invoke with the same arguments.
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateNodeDelegate(AddressOf UpdateNode), New Object() {thisNode, properties, topnode, parents})
        Else

            'PATCH FIX - if the node belongs to more than one parent we need to add a treenode for each link, (except the first one)
            If CStr(thisNode.Tag) = CStr(treeCapability.SelectedNode?.Tag) Then
                ' The relationship tree reflects the selected node, so when the changed node is
                ' selected its lower tree is rebuilt from the current object.
                treeRel.Nodes(0).Nodes.Clear()
                PopulateRelationshipControls(GetCurrentObject(thisNode))
            End If

            If parents.Count > 1 Then 'Connects to another node

                Dim strParent() As String
                Dim parentObjectNode As TreeNode

                For Each strParent In parents

                    ' strParent(0) is matched by FindNode against the dotted Number shown in a
                    ' label, not against an ID.
                    parentObjectNode = FindNode(topnode, strParent(0))

                    found = False
                    'Now loop through all of the nodes below parentObjectNode and check if thisNode is already there
                    For Each childNode As TreeNode In parentObjectNode.Nodes
                        If childNode.Tag = thisNode.Tag Then
                            found = True
                            Exit For
                        End If
                    Next

                    If Not found Then 'This is a node that needs to be created.
                        ' TreeNode.Clone also copies the subtree, so the extra link shows the same
                        ' children as the original node.
                        Dim newNode As TreeNode = thisNode.Clone()
                        AddNodes(parentObjectNode, newNode)

                        'register this node in the relationship control
                        If CStr(parentObjectNode.Tag) = CStr(treeCapability.SelectedNode?.Tag) Then
                            treeRel.Nodes(0).Nodes.Clear()
                            PopulateRelationshipControls(GetCurrentObject(parentObjectNode))
                        End If
                    End If
                Next

            Else  'Doesnt have any parents
                ' textParts(0) is the label's number or ID and textParts(1) the name, because
                ' labels are built as "prefix: Name".
                textParts = Split(thisNode.Text, ":")
                ' With Show UID on the label shows the ID, so the number the node stands for is its
                ' parent record's number and the last part of the new one: it differs only when the
                ' item has moved to another parent.
                If ShowUIDToolStripMenuItem.CheckState = CheckState.Checked Then
                    ' A category parent has a non-numeric Tag and gives an empty prefix, so a top
                    ' item under a category compares only the last segment, for example "4"
                    ' against Number "4".
                    textParts(0) = If(IsNumeric(thisNode.Parent.Tag), GetCurrentObject(thisNode.Parent)?.properties("Number") & ".", "") & Split(properties.Item("Number"), ".").Last()
                End If
                ' A changed number means a new parent or position. The node is cloned into place
                ' and the old node removed, rather than renumbered where it is.
                If textParts(0) <> CStr(properties.Item("Number")) Then 'Number has been changed
                    'need to move the node/s
                    numberParts = Split(properties.Item("Number"), ".")
                    If numberParts.Count > 1 Then
                        ' Rebuilds the parent number from every segment but the last: "4.1.3"
                        ' gives "4.1." and then "4.1" once the trailing dot is cut, which FindNode
                        ' then looks up.
                        Dim iparentNodeCount As Integer = numberParts.Count - 2
                        For i As Integer = 0 To iparentNodeCount
                            newParentNumber &= numberParts(i) & "."
                        Next
                        newParentNumber = newParentNumber.Substring(0, newParentNumber.Length - 1)
                        parentNode = FindNode(topnode, newParentNumber)
                    ElseIf numberParts.Count = 1 Then
                        ' A single-segment number such as "5" belongs directly under topnode.
                        parentNode = topnode
                    End If

                    Dim newNode As TreeNode = thisNode.Clone
                    ' The last segment is used as the child index: "4.1.3" inserts at index 3, and
                    ' InsertNode clamps it to the current child count.
                    Dim position As Integer = CInt(numberParts(numberParts.Count - 1))
                    If ShowUIDToolStripMenuItem.CheckState = CheckState.Unchecked Then
                        newNode.Text = properties.Item("Number") & ": " & properties.Item("Name")
                    Else
                        newNode.Text = properties.Item("ID") & ": " & properties.Item("Name")
                    End If

                    ' The clone is inserted before the original is removed, so the subtree copied
                    ' by Clone is never lost between the two steps.
                    InsertNode(parentNode, newNode, position)

                    ' The old parent is captured before RemoveNodes detaches thisNode, because
                    ' Parent is no longer set after Remove.
                    oldParentNode = thisNode.Parent
                    RemoveNodes(thisNode)
                    'register this node in the relationship control
                    If CStr(parentNode.Tag) = CStr(treeCapability.SelectedNode?.Tag) Then
                        treeRel.Nodes(0).Nodes.Clear()
                        PopulateRelationshipControls(GetCurrentObject(parentNode))
                    ElseIf CStr(oldParentNode.Tag) = CStr(treeCapability.SelectedNode?.Tag) Then
                        treeRel.Nodes(0).Nodes.Clear()
                        PopulateRelationshipControls(GetCurrentObject(oldParentNode))
                    End If

                ElseIf Trim(textParts(1)) <> CStr(properties.Item("Name")) Then 'name has been changed
                    If ShowUIDToolStripMenuItem.CheckState = CheckState.Unchecked Then
                        thisNode.Text = properties.Item("Number") & ": " & properties.Item("Name")
                    Else
                        thisNode.Text = properties.Item("ID") & ": " & properties.Item("Name")
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies childNode and its whole subtree under newparentNode one node at a time, keeping text,
    ''' tag and icons and setting the standard context menu. The source nodes are left in place.
    ''' </summary>
    Private Sub MoveNode(ByRef childNode As TreeNode, ByRef newparentNode As TreeNode)
        If Me.InvokeRequired Then
            Me.Invoke(New MoveNodeDelegate(AddressOf MoveNode), New Object() {childNode, newparentNode})
        Else
            Dim newNode As New TreeNode
            newNode.ContextMenuStrip = mnuAddNode
            newNode.Text = childNode.Text
            newNode.Tag = childNode.Tag
            newNode.ImageIndex = childNode.ImageIndex
            newNode.SelectedImageIndex = childNode.SelectedImageIndex
            ' The copy is attached before its children are copied, so each recursive call adds
            ' into a node that is already in the tree.
            AddNodes(newparentNode, newNode)
            Dim oldChildnode As TreeNode
            For Each oldChildnode In childNode.Nodes
                MoveNode(oldChildnode, newNode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Detaches the node and its subtree from its tree on the UI thread.
    ''' </summary>
    Private Sub RemoveNodes(ByVal topNode As TreeNode)
        If Me.InvokeRequired Then
            Me.Invoke(New RemoveNodesDelegate(AddressOf RemoveNodes), New Object() {topNode})
        Else
            topNode.Remove()
        End If
    End Sub

    ''' <summary>
    ''' Appends newNode as the last child of topNode on the UI thread.
    ''' </summary>
    Private Sub AddNodes(ByVal topNode As TreeNode, ByVal newNode As TreeNode)
        If Me.InvokeRequired Then
            Me.Invoke(New AddNodesDelegate(AddressOf AddNodes), New Object() {topNode, newNode})
        Else

            topNode.Nodes.Add(newNode)

        End If
    End Sub

    ''' <summary>
    ''' Inserts newNode at the given child index on the UI thread.
    ''' </summary>
    Private Sub InsertNode(ByRef topNode As TreeNode, ByRef newNode As TreeNode, ByVal position As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New InsertNodeDelegate(AddressOf InsertNode), New Object() {topNode, newNode, position})
        Else

            ' Example: position 5 with 3 children inserts at index 3, that is, at the end.
            topNode.Nodes.Insert(Math.Min(position, topNode.Nodes.Count), newNode)   ' Mono's Insert throws past the end

        End If
    End Sub

    ''' <summary>
    ''' Places newNode under the node whose number is parentNumber, searching the subtree of
    ''' topNode. When no node matches, newNode goes directly under topNode.
    ''' </summary>
    Private Sub AddNewNode(ByVal topNode As TreeNode, ByVal parentNumber As String, ByVal newNode As TreeNode)
        If Me.InvokeRequired Then
            Me.Invoke(New AddNewNodeDelegate(AddressOf AddNewNode), New Object() {topNode, parentNumber, newNode})
        Else
            Dim parentNode As TreeNode = FindNode(topNode, parentNumber)
            If parentNode IsNot Nothing Then
                parentNode.Nodes.Add(newNode)
                ' A parent that gains a child switches to the folder icons, 0 when not selected
                ' and 1 when selected.
                parentNode.ImageIndex = 0
                parentNode.SelectedImageIndex = 1
            Else
                topNode.Nodes.Add(newNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the deepest-first match: descendants are searched before topNode itself, so a child
    ''' with the same number wins over its ancestor.
    ''' </summary>
    Private Function FindNode(ByRef topNode As TreeNode, ByVal parentNum As String) As TreeNode
        Dim node As TreeNode = Nothing
        Dim textParts() As String

        ' The first descendant match ends the loop, so with duplicate numbers the earliest branch
        ' in child order is returned.
        For Each childnode As TreeNode In topNode.Nodes
            node = FindNode(childnode, parentNum)
            If node IsNot Nothing Then Exit For
        Next
        If node Is Nothing Then
            ' The match is on the Number: the text before the first colon, or the record's Number
            ' when ShowUID is checked and the text shows the ID. Descendants are searched first, and
            ' Nothing is returned when no node matches.
            textParts = Split(topNode.Text, ":")
            ' Only record nodes have numeric Tags; category nodes keep their label text, which
            ' never contains a colon.
            If ShowUIDToolStripMenuItem.CheckState = CheckState.Checked AndAlso IsNumeric(topNode.Tag) Then textParts(0) = CStr(GetCurrentObject(topNode)?.properties("Number"))
            If textParts(0) = parentNum Then
                node = topNode
            End If
        End If
        Return node

    End Function

    ''' <summary>
    ''' Sets the leaf icon (2) on a node with no children. A node that still has children keeps its
    ''' current icon.
    ''' </summary>
    Private Sub ChangeNodeIcon(ByVal thisNode As TreeNode)
        If Me.InvokeRequired Then
            Me.Invoke(New ChangeNodeIconDelegate(AddressOf ChangeNodeIcon), New Object() {thisNode})
        Else
            'reset the image icon.
            If thisNode.Nodes.Count = 0 Then
                thisNode.ImageIndex = 2
                thisNode.SelectedImageIndex = 2
            End If
        End If

    End Sub

    ''' <summary>
    ''' Post-order pass that removes each node in the subtree, children first, unless its record is
    ''' found in entities and either has no parent entries or lists this node's parent Tag as the
    ''' third element of one of them.
    ''' </summary>
    Private Sub RemoveNode(ByRef thisNode As TreeNode, ByRef entities As ListEntity)
        Dim group As New List(Of String())
        Dim iCompPos As Integer = 0
        Dim keepNode As Boolean = False

        If Me.InvokeRequired Then
            Me.Invoke(New RemoveNodeDelegate(AddressOf RemoveNode), New Object() {thisNode, entities})
        Else

            ' The children are copied into an ArrayList first because the recursive calls remove
            ' items from thisNode.Nodes, and changing a collection while enumerating it throws.
            For Each node As TreeNode In New ArrayList(thisNode.Nodes)
                RemoveNode(node, entities)
            Next

            ' A node whose ID is absent from entities keeps keepNode False and is removed.
            For i As Integer = 0 To entities.Count - 1
                If entities.Item(i).properties.Item("ID") = thisNode.Tag Then
                    keepNode = True
                    iCompPos = i

                    If keepNode Then
                        group = entities.Item(iCompPos).GetParents()
                        ' A record with no parent entries is kept wherever it sits, for example as
                        ' a top item under its category node.
                        If group.Count > 0 Then
                            keepNode = False
                            For Each gr As String() In group
                                If gr(2) = thisNode.Parent.Tag Then
                                    keepNode = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    Exit For
                End If
            Next

            ' A node whose label is being edited is left in place even when it no longer belongs.
            If Not keepNode And Not thisNode.IsEditing Then
                Dim oldParent As TreeNode = thisNode.Parent
                oldParent.Nodes.Remove(thisNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a new root titled prefs.architectureHeading with one child per schema category, in
    ''' schema.categories order. The Tag holds the raw category name and the text is the name split
    ''' into words. If building the children fails, a message is shown and the root is still added
    ''' with the categories made so far.
    ''' </summary>
    Private Sub InitialiseTreeNodes()
        Dim childNode As TreeNode
        Dim topNode As New TreeNode(prefs.architectureHeading)

        Try
            For Each item As String In schema.categories
                childNode = New TreeNode
                childNode.Tag = item
                ' Example: "BusinessProcess" gives {"Business","Process"}, which is joined as
                ' "Business Process".
                Dim brokenitem() As String = BreakUpper(item)
                Dim parsedItem As String = brokenitem(0)
                For i As Integer = 1 To brokenitem.Length - 1
                    parsedItem &= " " & brokenitem(i)
                Next
                childNode.Text = parsedItem
                childNode.ContextMenuStrip = mnuAddNode
                topNode.Nodes.Add(childNode)
            Next
        Catch ex As Exception
            MsgBox("Error initialising tree nodes: " & ex.Message, MsgBoxStyle.Critical)
        End Try

        'initialise TreeView
        treeCapability.Name = "treeCapability"
        treeCapability.AllowDrop = True
        treeCapability.Dock = DockStyle.Fill
        treeCapability.HideSelection = False
        ' These defaults give nodes without their own image the folder icons; leaf nodes override
        ' them with icon 2.
        treeCapability.ImageIndex = 0
        treeCapability.ImageList = treeImageList
        treeCapability.Location = New System.Drawing.Point(0, 0)
        treeCapability.SelectedImageIndex = 1
        treeCapability.Size = New System.Drawing.Size(172, 925)
        treeCapability.TabIndex = 0

        treeCapability.Nodes.Add(topNode)

    End Sub

    ''' <summary>
    ''' Splits a string before each ASCII capital letter except the first character. For example,
    ''' "ABC" gives {"A","B","C"} and "myItem" gives {"my","Item"}. An empty input returns one empty
    ''' part, and lowercase or non-ASCII letters never start a part.
    ''' </summary>
    Public Function BreakUpper(ByVal sInput As String) As String()
        Dim parts(0) As String
        parts(0) = ""
        Dim partIndex As Integer = 0

        For n = 0 To sInput.Length - 1
            Dim c As String = sInput.Substring(n, 1)
            If "ABCDEFGHIJKLMNOPQRSTUVWXYZ".Contains(c) And n > 0 Then
                partIndex += 1
                ReDim Preserve parts(partIndex)
            End If
            parts(partIndex) &= c
        Next
        Return parts
    End Function

    Private Sub CapabilityLoad() 'used at the start of the program when loadingform.vb is called
        ' Loads one ListEntity per category from the project's connection string into capability.
        ' A loading form shows progress while this runs.
        Dim numOfCategories As Integer = schema.categories.Count
        Dim loopCount As Integer = 0
        Dim load As New LoadingForm
        Try

            load.Visible = True
            For Each item As String In schema.categories
                load.lblLoad.Text = "Loading " & item & " data"
                load.lblLoad.Refresh()
                loopCount += 1
                ' Percent done after each category. With 3 categories this gives 33, 67 and 100,
                ' since CInt rounds 66.67 to 67.
                load.pbrLoad.Value = CInt(100 * loopCount / numOfCategories)

                capability.Add(New ListEntity(item, frmProjectSelect.projectName.cnString, False))
            Next

            load.Dispose()

        Catch ex As Exception
            ' If a load fails, the later categories are not loaded and capability keeps the lists
            ' added so far.
            load.Dispose()
            MsgBox("Error loading capability: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from capability. It waits for safeToCloseMainForm, recreates the
    ''' category nodes and then adds each list's top items, with their related subtrees, under the
    ''' category at the same index.
    ''' </summary>
    Private Sub refreshTree()
        Dim topNodeCount, topNodecount2 As Integer
        Dim topNode As TreeNode
        Dim loopCount As Integer = 0
        Dim numOfCategories As Integer = schema.categories.Count


        Dim load As New LoadingForm
        Try
            load.Visible = True
            Me.Cursor = Cursors.WaitCursor

            ' This waits, polling every half second, until safeToCloseMainForm is True before the
            ' tree is cleared and rebuilt. A running poll changes the tree on this thread, so its
            ' calls are let through meanwhile.
            While safeToCloseMainForm = False
                Application.DoEvents()
                Thread.Sleep(500)
            End While

            'Clear the tree view and repopulate from top node.
            treeCapability.Nodes.Clear()
            InitialiseTreeNodes()

            For topNodeCount = 0 To capability.Count - 1

                ' This index pairing holds only while capability is in the same order as
                ' schema.categories and has no more entries than it.
                topNode = treeCapability.Nodes(0).Nodes(topNodeCount)
                load.lblLoad.Text = "Creating tree: adding " & topNode.Tag & " nodes"
                load.lblLoad.Refresh()

                loopCount += 1
                load.pbrLoad.Value = CInt(100 * loopCount / numOfCategories)

                'check we have a capability to work with
                If Not capability.Item(topNodeCount).Count = 0 Then

                    'loop through each item in the capability array
                    For topNodecount2 = 0 To capability.Item(topNodeCount).Count - 1

                        'Populate the tree by starting with the objects with "Subdivided by" properties
                        ' Only top items start a branch. Every other item is reached through
                        ' AddChildNodes from its top item.
                        If capability.Item(topNodeCount)(topNodecount2).IsTopNode Then
                            ' The node's label uses Number or ID according to Show UID, and its
                            ' Tag always holds the ID.
                            Dim entityItem As Entity = capability.Item(topNodeCount)(topNodecount2)
                            Dim childNode As New TreeNode
                            If ShowUIDToolStripMenuItem.CheckState = CheckState.Unchecked Then
                                childNode.Text = entityItem.properties.Item("Number") & ": " & entityItem.properties.Item("Name")
                            Else
                                childNode.Text = entityItem.properties.Item("ID") & ": " & entityItem.properties.Item("Name")
                            End If
                            childNode.Tag = entityItem.properties.Item("ID")
                            'add context menu back in
                            childNode.ContextMenuStrip = mnuAddNode
                            topNode.Nodes.Add(childNode)

                            'This populates the childnodes of the top nodes.
                            AddChildNodes(childNode, entityItem, capability.Item(topNodeCount))

                            'change the image icon if the node still has no children 
                            If childNode.Nodes.Count = 0 Then
                                childNode.ImageIndex = 2
                                childNode.SelectedImageIndex = 2
                            End If

                        End If
                    Next
                End If
            Next
            ' The loading form is disposed and the cursor reset on both the success and the error
            ' path.
            load.Dispose()
            Me.Cursor = Cursors.Default
            treeCapability.Nodes(0).Expand()

        Catch ex As Exception
            load.Dispose()
            Me.Cursor = Cursors.Default
            MsgBox("Error refreshing tree: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Adds under parentNode one node for each related item of parentObject, recursing into any
    ''' item found in entities. Each related item is a string array: element 0 is used as the Tag
    ''' and matched against ID, element 1 is shown as the number and element 2 as the name.
    ''' </summary>
    Private Sub AddChildNodes(ByRef parentNode As TreeNode, ByRef parentObject As Entity, ByRef entities As List(Of Entity))
        Dim childNode As TreeNode
        Dim relatedItems As List(Of String()), item As String()

        Dim childobject As Entity = Nothing

        Try
            relatedItems = parentObject.GetRelatedItems(parentObject.tablename)

            If Not relatedItems Is Nothing Then

                For Each item In relatedItems
                    childNode = New TreeNode
                    childNode.ContextMenuStrip = mnuAddNode

                    ' create and add new child node
                    If ShowUIDToolStripMenuItem.CheckState = CheckState.Unchecked Then 'show number
                        childNode.Text = item(1) & ": " & item(2)
                    Else 'show ID
                        childNode.Text = item(0) & ": " & item(2)
                    End If
                    childNode.Tag = item(0)

                    'find the object that corresponds to this.
                    childobject = Nothing
                    ' There is no Exit For, so if two entries share an ID the last one is used.
                    For i As Integer = 0 To entities.Count - 1
                        If entities.Item(i).properties.Item("ID") = item(0) Then
                            childobject = entities.Item(i)
                        End If
                    Next

                    ' The item's whole subtree is built before the node is added, so the icon
                    ' choice below sees its final child count. The structure below an item must
                    ' have no cycles, because each related item is expanded again here. An item
                    ' missing from the list (added since it was loaded) gets no subtree.
                    If childobject IsNot Nothing Then AddChildNodes(childNode, childobject, entities)

                    'regardless of the sub children count
                    'set the image according to whether the class node has subnode entities.
                    If childNode.Nodes.Count = 0 Then
                        childNode.ImageIndex = 2
                        childNode.SelectedImageIndex = 2
                    Else
                        childNode.ImageIndex = 0
                        childNode.SelectedImageIndex = 1
                    End If

                    'now add the childNode to its parent.
                    parentNode.Nodes.Add(childNode)
                    childNode = Nothing

                Next
            End If


        Catch ex As Exception
            MsgBox("Error creating child nodes: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Creates and stores a new record, adds it to the capability list whose listType matches
    ''' properties("entityType"), and links it to a parent. Returns the new ID, or 0 after showing a
    ''' message on failure.
    ''' </summary>
    Public Function CreateListItemFromDiagram(ByVal properties As Dictionary(Of String, Object), Optional ByVal parentTag As String = "Null") As Integer
        Dim record As New Entity(properties, frmProjectSelect.projectName.cnString)
        Dim meID As Integer

        Try
            ' CreateRecord supplies the new ID. It is written into properties after the add and
            ' sort, and the list holds the same record object.
            meID = record.CreateRecord()

            For i = 0 To capability.Count - 1
                If capability.Item(i).listType = properties.Item("entityType") Then
                    capability.Item(i).Add(record)
                    capability.Item(i).sort(Entity.sortByNumber)
                    Exit For
                End If
            Next

            record.properties.Item("ID") = meID

            ' "Null" is a sentinel string meaning no parent was passed; the selected tree node is
            ' used instead, and only if its Tag is a numeric ID.
            If Not parentTag = "Null" Then
                record.SetComprisedBy(parentTag)
            Else
                If IsNumeric(treeCapability.SelectedNode?.Tag) Then
                    record.SetComprisedBy(treeCapability.SelectedNode.Tag)
                End If
            End If

            CreateListItemFromDiagram = meID

        Catch ex As Exception
            MsgBox("Error creating new item from diagram: " & ex.Message, MsgBoxStyle.Critical)
            CreateListItemFromDiagram = 0
        End Try
    End Function

    ''' <summary>
    ''' Like CreateListItemFromDiagram, but it also refreshes the record's properties, always takes
    ''' the parent from the selected node's parent, and bumps the list's version.
    ''' </summary>
    Public Function CreateListItem(ByVal properties As Dictionary(Of String, Object)) As Integer
        Dim i As Integer
        Dim record As New Entity(properties, frmProjectSelect.projectName.cnString)

        Try

            Dim meID As Integer = record.CreateRecord()
            record.properties.Item("ID") = meID

            record.RefreshProperties()

            ' This needs a selected node that has a parent. Otherwise the dereference throws, and
            ' the Catch shows the message and returns 0.
            If IsNumeric(treeCapability.SelectedNode.Parent.Tag) Then
                record.SetComprisedBy(CInt(treeCapability.SelectedNode.Parent.Tag))
            End If

            For i = 0 To capability.Count - 1
                If capability.Item(i).listType = properties.Item("entityType") Then
                    capability.Item(i).Add(record)
                    capability.Item(i).sort(Entity.sortByNumber)
                    capability.Item(i).IncrementVersion()
                    Exit For
                End If
            Next

            CreateListItem = meID

        Catch ex As Exception
            MsgBox("Error creating new item from diagram: " & ex.Message, MsgBoxStyle.Critical)
            CreateListItem = 0
        End Try
    End Function

    ''' <summary>
    ''' A right click also selects the node under the pointer, so context-menu actions that read
    ''' SelectedNode act on that node. Clicking empty space selects Nothing.
    ''' </summary>
    Private Sub treeCapability_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeCapability.MouseDown
        treeCapability.Focus()
        Dim node As TreeNode = treeCapability.GetNodeAt(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            treeCapability.SelectedNode = node
        End If
    End Sub

End Class
