' Handles diagram commands and drag-and-drop restructuring for the capability tree. The three show
' methods climb from a selected record node to its ancestor one level below the top node, then
' open a diagram form for it. The flow and interface diagrams first claim a DiagramLock, and show
' a message instead when the lock is already held. Drag-and-drop runs through ItemDrag, DragEnter,
' DragOver and DragDrop: DragOver checks the target and makes it the tree's SelectedNode, and
' DragDrop reads that selection as its target, updates parent links on the business objects,
' reshapes the tree and can renumber it through RenumberNodes. RenumberRecursive assigns dotted
' numbers down a subtree and saves them, and CreatePageProperties gathers the edit panel's values
' into a property dictionary.
Imports OCDb.BO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private WithEvents treeChoice As TreeView

    ''' <summary>
    ''' Gives outline numbers to the children of n, and depth first to all their descendants, saving
    ''' each through UpdateRecord and rewriting its text as "Number: Name". A child is matched to a
    ''' record when the record's ID equals the node's Tag, and only lists whose listType equals
    ''' entityType are searched. Example: with parentNumber "2" and three matched children, they
    ''' become 2.1, 2.2 and 2.3, and the first child of 2.2 becomes 2.2.1.
    ''' </summary>
    Private Sub RenumberRecursive(ByVal n As TreeNode, ByVal parentNumber As String, ByVal entityType As String)
        Try
            Dim number As Integer = 1
            Dim plusPoint As String
            Dim newNumber As String
            ' The string "Null" marks a top-level call, so children get plain numbers 1, 2, 3 with
            ' no prefix.
            If parentNumber = "Null" Then plusPoint = "" Else plusPoint = parentNumber & "."
            newNumber = plusPoint & CStr(number)
            ' number is declared outside this loop, so when several lists share the listType the
            ' numbering carries on across them instead of restarting.
            For i = 0 To capability.Count - 1
                If capability(i).listType = entityType Then
                    For Each p As TreeNode In n.Nodes
                        For j As Integer = 0 To capability(i).Count - 1
                            ' A child with no matching record uses up no number, so the next
                            ' matched child takes the number it would have had.
                            If capability(i)(j).properties("ID") = p.Tag Then
                                capability(i)(j).properties("Number") = newNumber
                                capability(i)(j).UpdateRecord(capability(i)(j).properties)
                                p.Text = capability(i)(j).properties("Number") & ": " _
                                & capability(i)(j).properties("Name")
                                ' Recursing before the counter advances numbers this child's whole
                                ' subtree under its own new number.
                                RenumberRecursive(p, newNumber, entityType)
                                number += 1
                                newNumber = plusPoint & CStr(number)
                                ' Exit For stops at the first record with this ID, so a child is
                                ' numbered at most once per list.
                                Exit For
                            End If
                        Next j
                    Next p
                End If
            Next i
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Opens the FFBD flow diagram for a record node. A numeric Tag marks a record and anything
    ''' else a heading. A top-level node is ignored with no message. The form receives the selected
    ''' node, its children, the Tag of its level-1 ancestor, the write permission and the lock.
    ''' </summary>
    Friend Sub showFlowDiagram(ByVal mySelectedNode As TreeNode)
        Dim root As TreeNode = mySelectedNode
        Try
            ' show a flow diagram of the currently selected node
            If IsNumeric(mySelectedNode.Tag) Then
                If root.Parent IsNot Nothing Then
                    ' find the capability ancestor
                    Do Until root.Parent.Parent Is Nothing
                        ' The climb stops once root.Parent is a top-level node, so root ends at
                        ' level 1. A node at level 3 climbs two steps, and a level-1 selection is
                        ' its own root.
                        root = root.Parent
                    Loop
                    Dim diagramType As String = "FFBD"
                    ' The Tag has passed IsNumeric above, which is what lets it be converted to an
                    ' Integer ID here.
                    Dim capabilityID As Integer = mySelectedNode.Tag
                    Dim cn As String = frmProjectSelect.projectName.cnString
                    ' The lock is keyed by diagram type, the level-1 ancestor's Tag and the
                    ' selected record's ID, and is checked against the current project's
                    ' connection string.
                    Dim diagramLock As New DiagramLock(diagramType, CType(root.Tag, String), _
                    capabilityID, cn)
                    If Not diagramLock.Locked Then
                        ' Locked is set to True before the form opens, and the same lock object is
                        ' then handed to the form.
                        diagramLock.Locked = True
                        Dim flowDiagramForm As New Diagram_FFBD(mySelectedNode, _
                        mySelectedNode.Nodes, CType(root.Tag, String), diagramType, _
                        writePerm, diagramLock)
                        With flowDiagramForm
                            .WindowState = FormWindowState.Normal
                            .Show()
                        End With
                    Else
                        ' When the lock is already held, no form opens and the message ends with
                        ' the value of the form's user field.
                        Dim msg As String = "The diagram is currently locked for editing by another " _
                        & "user: " & user
                        Dim title As String = "Diagram locked"
                        Dim style As MsgBoxStyle = MsgBoxStyle.OkOnly
                        MsgBox(msg, style, title)
                    End If
                End If
            Else
                MsgBox("You cannot show a diagram of a heading node.", _
                    MsgBoxStyle.Exclamation, "Diagram Error")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Opens a hierarchy diagram for a record node without taking any lock. It passes the level-1
    ''' ancestor's Tag and the depth from GetLevels.
    ''' </summary>
    Friend Sub showParentChildDiagram(ByVal mySelectedNode As TreeNode)
        Dim root As TreeNode = mySelectedNode
        Try
            If IsNumeric(mySelectedNode.Tag) Then
                If root.Parent IsNot Nothing Then
                    ' find capability ancestor
                    Do Until root.Parent.Parent Is Nothing
                        root = root.Parent
                    Loop
                    ' GetLevels reports the deepest absolute TreeView level below the selection,
                    ' not a depth relative to it. A node at level 2 whose deepest descendant sits
                    ' at level 4 gives 4, and a node with no children gives 0.
                    Dim levels As Integer = CInt(GetLevels(mySelectedNode.Nodes))
                    Dim parentChildDiagram As New Diagram_Hierarchy( _
                    mySelectedNode, CType(root.Tag, String), levels)
                    With parentChildDiagram
                        .WindowState = FormWindowState.Normal
                        .Show()
                    End With
                End If
            Else
                MsgBox("You cannot show a diagram of a heading node.", _
                    MsgBoxStyle.Exclamation, "Diagram Error")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the largest TreeNode.Level among nodes and all their descendants, or 0 for an empty
    ''' collection. The function declares no return type, so callers convert its result, as CInt
    ''' does above.
    ''' </summary>
    Private Function GetLevels(ByRef nodes As System.Windows.Forms.TreeNodeCollection)
        Dim levels As Integer = 0
        ' Iterate through nodes recursively, finding the deepest level.
        For Each node As TreeNode In nodes
            levels = Math.Max(levels, node.Level)
            ' The recursive call brings back the deepest level of each child's subtree, and
            ' Math.Max keeps the overall maximum.
            levels = Math.Max(levels, GetLevels(node.Nodes))
        Next
        Return levels
    End Function

    ''' <summary>
    ''' Follows the same climb and lock steps as showFlowDiagram, but takes an "Interface" lock and
    ''' opens the interface diagram with "Interfaces" as its type argument.
    ''' </summary>
    Friend Sub showInterfacesDiagram(ByVal mySelectedNode As TreeNode)
        Dim root As TreeNode = mySelectedNode
        Try
            If IsNumeric(mySelectedNode.Tag) Then
                If root.Parent IsNot Nothing Then
                    Do Until root.Parent.Parent Is Nothing
                        root = root.Parent
                    Loop
                    Dim diagramType As String = "Interface"
                    Dim capabilityID As Integer = mySelectedNode.Tag
                    Dim cn As String = frmProjectSelect.projectName.cnString
                    Dim diagramLock As New DiagramLock(diagramType, CType(root.Tag, String), _
                    capabilityID, cn)
                    If Not diagramLock.Locked Then
                        diagramLock.Locked = True
                        Dim interfaceFlowDiagramForm As New Diagram_Interface(mySelectedNode, _
                        mySelectedNode.Nodes, CType(root.Tag, String), _
                        "Interfaces", writePerm, diagramLock)
                        With interfaceFlowDiagramForm
                            .WindowState = FormWindowState.Normal
                            .Show()
                        End With
                    Else
                        Dim msg As String = "The diagram is currently locked for editing by another " _
                         & "user: " & user
                        Dim title As String = "Diagram locked"
                        Dim style As MsgBoxStyle = MsgBoxStyle.OkOnly
                        MsgBox(msg, style, title)
                    End If
                End If
            Else
                MsgBox("You cannot show a diagram of a heading node.", _
                    MsgBoxStyle.Exclamation, "Diagram Error")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The dragged node is selected before the drag starts and is itself the drag payload, offered
    ''' for either a move or a copy.
    ''' </summary>
    Public Sub treeCapability_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles treeCapability.ItemDrag
        treeCapability.SelectedNode = e.Item
        DoDragDrop(e.Item, DragDropEffects.Move Or DragDropEffects.Copy)
    End Sub

    Public Sub treeCapability_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeCapability.DragEnter
        ' Only a dragged TreeNode is accepted; any other data shows the no-drop cursor.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move Or DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Checks each position under the cursor and, when it is valid, selects and expands the node
    ''' there. DragDrop uses that selection as its target rather than looking up the drop point
    ''' again.
    ''' </summary>
    Public Sub treeCapability_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeCapability.DragOver
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            ' Retrieve TreeView control that sent the event.
            Dim senderTreeView As TreeView = sender
            ' Retrieve the client coordinates of the drop location.
            Dim targetPoint As Point = _
              senderTreeView.PointToClient(New Point(e.X, e.Y))
            ' Retrieve the node at the drop location.
            Dim targetNode As TreeNode = _
              senderTreeView.GetNodeAt(targetPoint)
            Dim dragNode As TreeNode = _
              CType(e.Data.GetData("System.Windows.Forms.TreeNode"), _
              TreeNode)
            ' Confirm that the node at the drop location is not 
            ' the dragged node and that target node is not a 
            ' descendant of the dragged node.
            e.Effect = DragDropEffects.Move Or DragDropEffects.Copy
            ' Walking up from the target refuses a drop onto the dragged node or any of its
            ' descendants, which would make a node its own ancestor.
            Dim parent As TreeNode = targetNode
            While parent IsNot Nothing
                If parent Is dragNode Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                parent = parent.Parent
            End While

            ' prevent a drag-drop on the capability root node
            If targetNode Is Nothing OrElse targetNode.Parent Is Nothing Then
                ' Top-level nodes and empty space in the tree are refused.
                e.Effect = DragDropEffects.None

            ElseIf targetNode.Parent.Parent Is Nothing Then
                ' Level-1 nodes are refused too, so an accepted target is always at level 2 or
                ' deeper.
                e.Effect = DragDropEffects.None

            Else
                ' prevent drag-drop if different capability trees involved
                Dim p As TreeNode = targetNode
                ' The climb continues while the parent's Tag is numeric, stopping at the highest
                ' record node. That node's parent is the first heading above the target, and its
                ' Tag names the target's category.
                While IsNumeric(p.Parent.Tag)
                    p = p.Parent
                End While
                Dim droppedCapability As String = CType(p.Parent.Tag, String)
                Dim q As TreeNode = dragNode
                ' The same climb for the dragged node, guarded so a node at the top of its tree
                ' does not fail.
                While q.Parent IsNot Nothing AndAlso IsNumeric(q.Parent.Tag)
                    q = q.Parent
                End While
                ' A node of no category (the top of its tree) matches none.
                Dim draggedCapability As String = CType(q.Parent?.Tag, String)
                ' A drop into a different heading is refused, so records only move or copy within
                ' the heading they belong to.
                If droppedCapability <> draggedCapability Then
                    e.Effect = DragDropEffects.None
                Else
                    ' This selection is the target DragDrop will act on.
                    senderTreeView.SelectedNode = targetNode
                    senderTreeView.SelectedNode.Expand()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a drop only with write permission. KeyState bit 32 is Alt and bit 8 is Ctrl. With
    ''' Alt the node is copied; otherwise it is moved. With Ctrl it becomes a child of the target;
    ''' otherwise it becomes the target's next sibling. When a record gets a new parent,
    ''' ComprisedByParent is called first with that parent's ID. If it returns False, the sub exits
    ''' without changing the tree.
    ''' </summary>
    Public Sub treeCapability_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles treeCapability.DragDrop
        If Me.writePerm Then
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
                Dim senderTreeView As TreeView = sender
                Dim dragNode As TreeNode = _
                 CType(e.Data.GetData("System.Windows.Forms.TreeNode"), _
                 TreeNode)
                ' Retrieve the node at the drop location.
                Dim targetNode As TreeNode = senderTreeView.SelectedNode
                ' A copy needs both Alt held and copying allowed by the drag source.
                If (e.KeyState And 32) = 32 And (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then

                    e.Effect = DragDropEffects.Copy
                    If targetNode IsNot Nothing Then
                        Try
                            If (e.KeyState And 8) = 8 Then   ' copy node when ctrl key pressed
                                If GetCurrentObject(dragNode).ComprisedByParent(CType(targetNode.Tag, Integer)) Then
                                    GetCurrentObject(targetNode).RefreshLinks()
                                    ' Clone copies the node with its whole subtree, and the
                                    ' original stays where it was.
                                    targetNode.Nodes.Add(CType(dragNode.Clone, TreeNode))
                                Else
                                    Exit Sub
                                End If
                            Else   ' copy node
                                Dim i As Integer = targetNode.Index
                                ' A copy dropped beside a node whose parent is a heading has no
                                ' record parent to link to, so nothing is inserted.
                                If IsNumeric(targetNode.Parent.Tag) Then
                                    If GetCurrentObject(dragNode).ComprisedByParent(CType(targetNode.Parent.Tag, Integer)) Then
                                        GetCurrentObject(targetNode.Parent).RefreshLinks()
                                        targetNode.Parent.Nodes.Insert(i + 1, CType(dragNode.Clone, TreeNode))
                                    Else
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox("Error copying node: " & ex.Message, _
                                MsgBoxStyle.Critical, "Drag-Drop Error")
                        End Try
                    End If
                    ' Runs after any copy attempt, including one that failed or inserted nothing,
                    ' but not after an Exit Sub above.
                    Me.thisDb.SetClassVersion(GetCurrentObject(dragNode).tablename)
                Else
                    e.Effect = DragDropEffects.Move
                    If targetNode Is Nothing Then
                        ' With no target, the dragged node is added at the tree's top level.
                        senderTreeView.Nodes.Add(dragNode)
                    Else
                        Try
                            Dim moved As TreeNode = CType(dragNode.Clone, TreeNode)
                            If (e.KeyState And 8) = 8 Then   ' add node to targetNode when ctrl key pressed
                                If GetCurrentObject(dragNode).ComprisedByParent(CType(targetNode.Tag, Integer)) Then
                                    targetNode.Nodes.Add(moved)
                                    ' The old parent link is deleted only when the old parent is a
                                    ' record, since a heading parent has none.
                                    If IsNumeric(dragNode.Parent.Tag) Then
                                        GetCurrentObject(dragNode).DeleteComprisedByParent(CType(dragNode.Parent.Tag, Integer))
                                        GetCurrentObject(dragNode.Parent).RefreshLinks()
                                    End If
                                    GetCurrentObject(targetNode).RefreshLinks()
                                Else
                                    Exit Sub
                                End If
                            Else   ' otherwise, insert below targetNode
                                Dim i As Integer = targetNode.Index
                                Dim usingTargetAsParent As Boolean = False
                                ' Under a record, the parent link changes only if that record
                                ' differs from the dragged node's current parent, or if the
                                ' dragged node had a heading as its parent. Example: dragging a
                                ' child of record 7 beside another child of 7 just reorders the
                                ' siblings and updates no links.
                                If IsNumeric(targetNode.Parent.Tag) Then
                                    If IsNumeric(dragNode.Parent.Tag) Then
                                        If targetNode.Parent.Tag <> _
                                        CType(dragNode.Parent.Tag, Integer) Then
                                            usingTargetAsParent = True
                                        End If
                                    Else
                                        usingTargetAsParent = True
                                    End If
                                    If usingTargetAsParent Then
                                        If GetCurrentObject(dragNode).ComprisedByParent(CType( _
                                        targetNode.Parent.Tag, Integer)) Then
                                            GetCurrentObject(targetNode.Parent).RefreshLinks()
                                            If IsNumeric(dragNode.Parent.Tag) Then
                                                GetCurrentObject(dragNode). _
                                                DeleteComprisedByParent(CType( _
                                                dragNode.Parent.Tag, Integer))
                                                GetCurrentObject(dragNode.Parent).RefreshLinks()
                                            End If
                                        Else
                                            Exit Sub
                                        End If
                                    End If
                                Else   ' remove parent node when dropped at parent level
                                    ' A drop beside a node whose parent is a heading detaches the
                                    ' dragged node from its old record parent and links it to
                                    ' nothing new.
                                    If IsNumeric(dragNode.Parent.Tag) Then
                                        GetCurrentObject(dragNode). _
                                        DeleteComprisedByParent(CType( _
                                        dragNode.Parent.Tag, Integer))
                                        GetCurrentObject(dragNode.Parent).RefreshLinks()
                                    End If
                                End If
                                ' i was read before any change, and the original is still in
                                ' place, so the clone lands directly after the target.
                                targetNode.Parent.Nodes.Insert(i + 1, moved)   ' insert below targetNode
                            End If
                            ' If the original sat above the target in the same collection,
                            ' removing it shifts both up by one, and the clone still follows the
                            ' target.
                            dragNode.Remove()
                            ' The clone now stands for the moved item: it is the node shown and
                            ' selected below.
                            dragNode = moved
                            ' With autonumbering on, RenumberNodes is given the target's parent,
                            ' which is the collection a sibling drop inserts into.
                            If prefs.autoNumber Then
                                RenumberNodes(targetNode.Parent)
                            End If
                        Catch ex As Exception
                            MsgBox("Error moving node: " & ex.Message, _
                                MsgBoxStyle.Critical, "Drag-Drop Error")
                        End Try
                    End If
                End If
                ' In the copy branch dragNode is still the original, so the source stays selected;
                ' after a move it is the clone in its new place.
                dragNode.EnsureVisible()
                senderTreeView.SelectedNode = dragNode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a property dictionary for the selected node's record from the controls placed
    ''' directly in the panel; controls inside nested containers there are not read. Text boxes are
    ''' keyed by name with "txt" removed, while combo and check boxes keep their full names.
    ''' Dictionary.Add throws on a duplicate key, so two controls giving the same key, or a text box
    ''' named txtentityType, make the call fail.
    ''' </summary>
    Private Function CreatePageProperties() As Dictionary(Of String, Object)
        Dim entityType As String = _
        GetCurrentObject(treeCapability.SelectedNode).properties("entityType")
        Dim properties As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        properties.Add("entityType", entityType)

        For Each ctrl As Control In SplitContainer2.Panel1.Controls
            If ctrl.Name.StartsWith("txt") Then
                properties.Add(ctrl.Name.Substring(3), ctrl.Text)
            ElseIf ctrl.Name.StartsWith("cmb") Then
                ' A combo box with no selection is stored as an empty string rather than Nothing.
                If CType(ctrl, ComboBox).SelectedValue Is Nothing Then
                    properties.Add(ctrl.Name, "")
                Else
                    properties.Add(ctrl.Name, CType(ctrl, ComboBox).SelectedValue)
                End If
            ElseIf ctrl.Name.StartsWith("chk") Then
                ' A check state is stored as the string "True" or "False".
                properties.Add(ctrl.Name, CStr(CType(ctrl, CheckBox).Checked))
            End If
        Next

        Return properties
    End Function
End Class
