' Builds and saves the property page and the relationship trees for the entity selected in
' treeCapability. LoadPropertyControls turns each shown property key into a label plus an editor
' chosen by the key's prefix. It then wires the editors so that changing a combo box or check box,
' pressing Enter, or leaving a field calls updateCurrentRecord. That method writes the page back
' through CreatePageProperties and UpdateRecord when writePerm is set. LoadRelationshipControls
' rebuilds treeRel with one top node per relationship plus an empty treeChoice, and
' PopulateRelationshipControls fills treeRel with related items. Selecting in treeRel fills
' treeChoice with the capability items of the matching child map and shows the selected item's
' description.
Imports OCDb.BO
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Linq

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region ' "Declarations"

#Region "Property Controls"

    ''' <summary>
    ''' Layout runs top to bottom with nextTop as a running cursor. Single-row editors advance it by
    ''' rowHeight + rowGap (40), while text boxes advance it by their own height + rowGap, so a
    ''' multiline box of height 150 moves the next row down 160. Editors start at leftOfTextBox = 5
    ''' + 200 + 20 = 225, beside the 200-wide labels.
    ''' </summary>
    Public Sub LoadPropertyControls(ByVal currentObject As BO.Entity)
        Dim rowGap = 10
        Dim ctlWidth = 200
        Dim ctlPad = 5
        Dim textBoxWidth = 500
        Dim rowHeight = 30
        Dim leftOfTextBox = ctlPad + ctlWidth + 20
        Dim nextTop = 5
        Dim lbl As Label = Nothing
        Dim txt As TextBox = Nothing
        Dim cmb As ComboBox = Nothing
        Dim chk As CheckBox = Nothing
        Dim calc As Label = Nothing
        Dim tabIdx As Integer = 0
        Dim labelText As String

        Try
            ' The old page's controls are disposed once detached, so their handles are freed. That
            ' waits until the current message has been handled, as a drop-down's own key handling
            ' may still be running when its choice reloads the page.
            Dim oldControls = SplitContainer2.Panel1.Controls.Cast(Of Control).ToArray()
            SplitContainer2.Panel1.Controls.Clear()
            BeginInvoke(New MethodInvoker(Sub()
                                              For Each oldControl As Control In oldControls
                                                  oldControl.Dispose()
                                              Next
                                          End Sub))
            ' Each key yields one label and at most one editor, and keys rejected by IsValid,
            ' including ID, get no row. The editor type comes from the key's prefix, checked in
            ' the order cmb, chk, calc, then a text box for anything else.
            For Each key As String In currentObject.properties.Keys

                If IsValid(key) = True Then
                    lbl = New Label
                    lbl.Name = "lbl" + key
                    lbl.Left = ctlPad
                    lbl.Width = ctlWidth
                    lbl.Top = nextTop
                    SplitContainer2.Panel1.Controls.Add(lbl)

                    ' COMBO BOX ****************************************
                    If key.Length >= 3 AndAlso key.Substring(0, 3) = "cmb" Then
                        ' Label text is the parts BreakUpper returns for the key without its
                        ' prefix, joined with single spaces; the same join is repeated in each
                        ' branch.
                        Dim parts = BreakUpper(key.Substring(3))
                        labelText = parts(0)
                        For i As Integer = 1 To parts.Length - 1
                            labelText = labelText + " " + parts(i)
                        Next
                        lbl.Text = labelText ' formats label text to readable format

                        ' The combo box keeps the full key as its name, so the cmb prefix later
                        ' picks its SelectedValueChanged handler. DropDownList limits it to the
                        ' items from schema.GetComboList(key), and the stored value is selected
                        ' only when it is not Nothing.
                        cmb = New NoWheelComboBox
                        cmb.Name = key
                        cmb.Location = New Point(leftOfTextBox, nextTop)

                        cmb.Height = rowHeight
                        cmb.DataSource = schema.GetComboList(key)
                        cmb.DropDownStyle = ComboBoxStyle.DropDownList
                        cmb.Width = 400
                        SplitContainer2.Panel1.Controls.Add(cmb)

                        If currentObject.properties(key) IsNot Nothing Then
                            cmb.SelectedItem = currentObject.properties(key)
                        End If

                        nextTop += rowHeight + rowGap

                        ' CHECKBOX **************************************
                    ElseIf key.Length >= 3 AndAlso key.Substring(0, 3) = "chk" Then
                        Dim parts = BreakUpper(key.Substring(3))
                        labelText = parts(0)
                        For i As Integer = 1 To parts.Length - 1
                            labelText = labelText + " " + parts(i)
                        Next
                        lbl.Text = labelText ' formats label text to readable format

                        ' Named with the full key so the chk prefix later selects the
                        ' CheckedChanged handler.
                        chk = New CheckBox
                        chk.Name = key
                        chk.Location = New Point(leftOfTextBox, nextTop)
                        SplitContainer2.Panel1.Controls.Add(chk)

                        ' Known bug in Visual Studio when using Checked value directly from XSD.
                        ' This is a workaround to address the bug.
                        ' DBNull is not evaluated as a string or boolean "value" but False or None ""
                        ' causes an exception when VB converts the value to boolean
                        If currentObject.properties(key) IsNot System.DBNull.Value Then
                            ' Only the exact strings "True" and "False" change the box; any other
                            ' stored value leaves it at its default unchecked state.
                            If currentObject.properties(key) = "True" Then
                                chk.Checked = True
                            End If
                            If currentObject.properties(key) = "False" Then
                                chk.Checked = False
                            End If
                        End If

                        nextTop += rowHeight + rowGap

                        ' CALC BOXES *******************************************
                    ElseIf key.Length >= 4 AndAlso key.Substring(0, 4) = "calc" Then
                        Dim parts = BreakUpper(key.Substring(4))
                        labelText = parts(0)
                        For i As Integer = 1 To parts.Length - 1
                            labelText = labelText + " " + parts(i)
                        Next
                        lbl.Text = labelText ' formats label text to readable format

                        ' A calc value is shown in a plain label, so it cannot be edited here;
                        ' DBNull shows as empty text.
                        calc = New Label
                        calc.Name = key
                        calc.Location = New Point(leftOfTextBox, nextTop)
                        calc.Height = rowHeight

                        If Convert.IsDBNull(currentObject.properties(key)) Then
                            calc.Text = ""
                        Else
                            calc.Text = currentObject.properties(key)
                        End If

                        SplitContainer2.Panel1.Controls.Add(calc)

                        nextTop += rowHeight + rowGap


                    Else
                        ' TEXT BOXES *************************************************
                        Dim parts = BreakUpper(key)
                        labelText = parts(0)
                        For i As Integer = 1 To parts.Length - 1
                            labelText = labelText + " " + parts(i)
                        Next

                        lbl.Text = labelText ' formats label text to readable format
                        ' A key starting with an underscore leaves a leading underscore on the
                        ' first part, which is stripped from the label here; the same underscore
                        ' makes the box multiline below.
                        If lbl.Text.Substring(0, 1) = "_" Then
                            lbl.Text = lbl.Text.Substring(1)
                        End If

                        txt = New TextBox
                        ' Text boxes are named txt plus the key, so character index 3 of the name
                        ' is the key's first character. For key "_Notes" the name is "txt_Notes",
                        ' and the check below makes it multiline.
                        txt.Name = "txt" + key

                        If Convert.IsDBNull(currentObject.properties(key)) Then
                            txt.Text = ""
                        Else
                            txt.Text = currentObject.properties(key)
                        End If

                        txt.Left = leftOfTextBox
                        txt.Width = textBoxWidth
                        txt.Height = rowHeight

                        ' Description and underscore-prefixed fields get a 150-high scrolling box,
                        ' which moves nextTop by 160 instead of 40.
                        If txt.Name = "txtDescription" Or txt.Name.Substring(3, 1) = "_" Then
                            txt.Multiline = True
                            txt.Height = 150
                            txt.Width = 500
                            txt.ScrollBars = ScrollBars.Vertical
                        End If
                        txt.Top = nextTop
                        ' Only text boxes get sequential tab indexes, in the order their keys are
                        ' enumerated.
                        txt.TabIndex = tabIdx
                        tabIdx = tabIdx + 1

                        SplitContainer2.Panel1.Controls.Add(txt)

                        nextTop = nextTop + txt.Height + rowGap

                    End If

                End If
            Next

            ' Handlers are attached only after every value is loaded, so setting SelectedItem,
            ' Checked or Text above does not trigger a save. Controls are sorted by the first
            ' three letters of their name, so labels and calc labels fall into the last branch and
            ' also save on Leave.
            For Each ctl As Control In SplitContainer2.Panel1.Controls

                If ctl.Name.Substring(0, 3) = "cmb" Then
                    AddHandler CType(ctl, ComboBox).SelectedValueChanged, AddressOf myCmb_SelectedValueChanged
                ElseIf ctl.Name.Substring(0, 3) = "chk" Then
                    AddHandler CType(ctl, CheckBox).CheckedChanged, AddressOf myChk_CheckedChanged
                Else
                    ' Leaving any such control saves the page; KeyPress additionally saves on
                    ' Enter.
                    AddHandler ctl.Leave, Sub(a, b) updateCurrentRecord()
                    AddHandler ctl.KeyPress, AddressOf myTxtBox_KeyPress
                End If

            Next

            ' This next part just adds the label for the UID since there is no textbox.
            ' In other tables this would be a textbox and get automatically added
            lbl = New Label
            ' ID is excluded by IsValid, so it appears only in this fixed-position label rather
            ' than as a row.
            lbl.Text = currentObject.properties("ID")
            lbl.Name = "lblUID"
            lbl.Left = 725
            lbl.Width = 50
            lbl.Top = 45
            SplitContainer2.Panel1.Controls.Add(lbl)

        Catch ex As Exception
            ' A failure partway through leaves the controls built so far on the panel and is
            ' reported in a message box instead of being rethrown.
            MsgBox("Error loading property controls: " + ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the page, then rebuilds it through refreshPropertyPage with the tag of the selected
    ''' capability node. This removes the combo box raising this event from the panel while its own
    ''' event is still running, which is why LoadPropertyControls defers disposal of old controls.
    ''' </summary>
    Private Sub myCmb_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        Try
            ' When a combo box is added to a dataset, it also adds a row with nothing in it, creating an infinite loop that keeps adding rows to the table.
            ' This stops a combo box event if nothing is in it.
            If Not (CType(sender, ComboBox).SelectedValue Is Nothing Or CType(sender, ComboBox).SelectedValue = "") Then

                updateCurrentRecord()

                'This stops the tree from chasing itself and causing some nasty cyclying-up events.
                refreshPropertyPage(treeCapability.SelectedNode.Tag)

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Every toggle of a property check box saves the whole page at once.
    ''' </summary>
    Private Sub myChk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            updateCurrentRecord()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Enter saves the page. On a single-line box the key is then marked handled so the Enter
    ''' character is not passed on; on a multiline box Handled is reset to False so Enter still
    ''' inserts a line break.
    ''' </summary>
    Private Sub myTxtBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Try
            If e.KeyChar = ControlChars.Cr Then
                updateCurrentRecord()
                e.Handled = True
                If CType(sender, TextBox).Multiline Then
                    e.Handled = False
                End If
            Else
                e.Handled = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The current and parent objects are looked up before the Try, so a failure there reaches the
    ''' caller instead of the message box. Nothing is saved when writePerm is not True or when no
    ''' object is tied to the selected node.
    ''' </summary>
    Private Sub updateCurrentRecord()
        Dim currentProps As Dictionary(Of String, Object) = Nothing
        Dim currentObject As BO.Entity = GetCurrentObject(treeCapability.SelectedNode)
        Dim parentObject As BO.Entity = GetCurrentObject(treeCapability.SelectedNode.Parent)

        Try
            If writePerm = True Then

                ' CreatePageProperties gathers the page's values into a dictionary, which
                ' UpdateRecord applies to the entity.
                currentProps = CreatePageProperties()

                If currentObject IsNot Nothing Then
                    currentObject.UpdateRecord(currentProps)

                    ' After a successful save the node text is refreshed in the same "Number:
                    ' Name" form used elsewhere, so a renamed item shows at once.
                    treeCapability.SelectedNode.Text = currentObject.properties("Number") & ": " & currentObject.properties("Name")
                End If
            End If
        Catch ex As Exception
            ' A blank Number gets its own message; any other failure shows the error's message.
            If currentProps IsNot Nothing AndAlso currentProps("Number") = "" Then
                MsgBox("The Number field cannot be blank", MsgBoxStyle.Critical, "Number Error")
            Else
                MsgBox("Error saving record: " + ex.Message, MsgBoxStyle.Critical, "Error")
            End If
        End Try
    End Sub


#End Region ' "property Controls"

#Region "Relationship Tree"

    ''' <summary>
    ''' treeRel and treeChoice are replaced with new TreeView instances rather than cleared. Because
    ''' the form's handlers use Handles clauses on these fields, assigning a new tree also moves
    ''' those handlers, such as treeRel_AfterSelect, onto it.
    ''' </summary>
    Public Sub LoadRelationshipControls(ByVal currentObject As BO.Entity)
        Dim tnode As TreeNode
        Dim parts() As String
        Dim childTable = ""
        Dim count As Integer

        Try
            pnlRel.Controls.Remove(treeRel)
            If treeRel IsNot Nothing Then treeRel.Dispose()
            treeRel = New TreeView()
            treeRel.ImageList = treeImageList
            treeRel.Dock = DockStyle.Fill
            treeRel.SendToBack()

            For Each key As String In currentObject.relationships.Keys
                tnode = New TreeNode
                tnode.ImageIndex = 0
                tnode.SelectedImageIndex = 1
                tnode.Tag = currentObject.relationships(key)

                tnode.Text = key
                count = 1
                ' Trailing digits are stripped from the displayed key one at a time. For key
                ' "HasChild12", count 1 removes "2" and count 2 removes "1", giving "HasChild".
                While key(key.Length - count) Like "#"
                    tnode.Text = key.Substring(0, key.Length - count)
                    count = count + 1
                End While

                ' The child table name is joined from the BreakUpper parts with spaces and the
                ' trailing space trimmed, so parts "Function" and "Item" give " [Function Item]"
                ' after the key text. childTable accumulates, so it is reset after each node.
                parts = BreakUpper(currentObject.GetChildTable(currentObject.relationships(key)))
                For i As Integer = 0 To parts.Length - 1
                    childTable = childTable + parts(i) + " "
                Next
                childTable = childTable.Substring(0, childTable.Length - 1)

                tnode.Text += " [" & childTable & "]"
                treeRel.Nodes.Add(tnode)
                childTable = ""
            Next

            ' When the entity has no relationships, a placeholder node keeps the tree non-empty,
            ' so PopulateRelationshipControls still finds Nodes(0).
            If treeRel.Nodes.Count = 0 Then
                tnode = New TreeNode
                tnode.ImageIndex = 0
                tnode.SelectedImageIndex = 1
                tnode.Text = "Default Node"
                treeRel.Nodes.Add(tnode)
            End If

            AddHandler treeRel.MouseHover, AddressOf treeRel_MouseHover

            pnlRel.Controls.Add(treeRel)
            pnlChoice.Controls.Remove(treeChoice)
            If treeChoice IsNot Nothing Then treeChoice.Dispose()
            treeChoice = New TreeView
            treeChoice.ImageList = treeImageList
            treeChoice.Dock = DockStyle.Fill
            treeChoice.SendToBack()
            AddHandler treeChoice.MouseHover, AddressOf treeChoice_MouseHover
            pnlChoice.Controls.Add(treeChoice)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Walks the top-level relationship nodes in their order, one per entry of GetRelationships,
    ''' and under each adds one child per record in rels for that node's tag. currentNode only
    ''' advances while a next sibling exists.
    ''' </summary>
    Private Sub PopulateRelationshipControls(ByVal currentObject As BO.Entity)

        ' This method will read an array for each relationship type.
        ' For example clicking on an FCI, the array for LE Has child will be
        ' read and for each child in the array a new child node created.
        ' The same will happen for LE Is Child of and for LE Elementtype

        Dim currentNode As TreeNode
        Dim childNode As TreeNode

        Try
            currentNode = treeRel.Nodes(0)

            For i As Integer = 0 To currentObject.GetRelationships.Count - 1

                For j As Integer = 0 To currentObject.rels(currentNode.Tag).Count - 1
                    childNode = New TreeNode
                    ' Children show "Number: Name" and carry the related record's ID as their tag,
                    ' which treeRel_AfterSelect later reads as rID.
                    childNode.Text = currentObject.rels(currentNode.Tag).Item(j).Item("Number") _
                        & ": " & currentObject.rels(currentNode.Tag).Item(j).Item("Name")
                    childNode.Tag = currentObject.rels(currentNode.Tag).Item(j).Item("ID")
                    childNode.ImageIndex = 2
                    childNode.SelectedImageIndex = 2
                    currentNode.Nodes.Add(childNode)

                Next

                If currentNode.NextNode IsNot Nothing Then
                    currentNode = currentNode.NextNode
                End If

            Next

            For i As Integer = 0 To treeRel.Nodes.Count - 1
                ' All branches are expanded so every related item is visible without clicking.
                treeRel.Nodes(i).ExpandAll()
            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub treeRel_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles treeRel.MouseHover


    End Sub

    Private Sub treeRel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles treeRel.MouseLeave


    End Sub

    Private Sub treeChoice_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles treeChoice.MouseHover

    End Sub

    Private Sub treeChoice_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles treeChoice.MouseLeave

    End Sub

    ''' <summary>
    ''' Decides which property keys get a row on the page. Keys longer than five characters that end
    ''' in "_hide" are dropped, so "Notes_hide" returns False while a key of exactly "_hide" passes.
    ''' The listed names are dropped on an exact match, and every other key is shown.
    ''' </summary>
    Private Function IsValid(ByVal key As String) As Boolean
        If key.Length > 5 Then
            If key.Substring(key.Length - 5, 5) = "_hide" Then
                Return False
            End If
        End If

        Select Case key
            Case "ID"
                Return False
            Case "Number1"
                Return False
            Case "Number2"
                Return False
            Case "Number3"
                Return False
            Case "Number4"
                Return False
            Case "Number5"
                Return False
            Case "Number6"
                Return False
            Case "Diagram"
                Return False
            Case "Diagram_FFBD"
                Return False
            Case "Diagram_Interfaces"
                Return False
            Case "entityType"
                Return False
            Case Else
                Return True
        End Select
    End Function

    Private Sub treeRel_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeRel.AfterSelect
        ' This method ie called when a relationship child node is selected.
        ' It determines the relationship and set the relationship tree to that relationship.

        txtChoiceDescription.Clear()
        txtRelDescription.Clear()

        Try
            ' Nothing is built when no entity is tied to the selected capability node, though the
            ' description boxes are still cleared.
            If GetCurrentObject(treeCapability.SelectedNode) IsNot Nothing Then
                Dim pType As String = GetCurrentObject(treeCapability.SelectedNode).properties("entityType")
                Dim i, j, rID As Integer
                Dim childMap As String
                Dim rType As String
                Dim currentNode As TreeNode = treeRel.SelectedNode

                If treeChoice.Nodes IsNot Nothing Then treeChoice.Nodes.Clear() ' This empties the tree

                ' **************BUILD THE RELATIONSHIP TREE************************************

                ' Walks up the relationship to the parent node, then finds the parent and gets its type for the child map
                ' Once the child map type is obtained it then walks thru the capabilities table to get a list of child properties
                If treeRel.SelectedNode.Parent IsNot Nothing Then
                    ' For a selected child item, its tag is the related record's ID and its
                    ' parent's tag is the relationship. GetChildMap with the entity type gives the
                    ' list type to search for that ID's description. Exit For leaves only the
                    ' inner loop, so later lists of the same type are still scanned.
                    rID = currentNode.Tag
                    rType = schema.GetChildMap(pType, currentNode.Parent.Tag)
                    For i = 0 To capability.Count - 1
                        If capability.Item(i) IsNot Nothing Then
                            If capability.Item(i).listType = rType Then
                                If capability.Item(i).Count > 0 Then
                                    For j = 0 To capability.Item(i).Count - 1
                                        If capability.Item(i)(j).properties("ID") = rID Then
                                            txtRelDescription.Text = capability.Item(i)(j).properties("Description")
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If

                ' The choice tree always describes the relationship, so a selected child is
                ' replaced by its parent node before the child map is looked up.
                If currentNode.Parent IsNot Nothing Then currentNode = currentNode.Parent

                childMap = schema.GetChildMap(pType, currentNode.Tag)

                ' treeChoice gets one root named after the child map, with every item of each
                ' capability list of that type beneath it, each tagged with its ID.
                treeChoice.Nodes.Add(childMap)
                For i = 0 To capability.Count - 1
                    If capability.Item(i) IsNot Nothing Then
                        If capability.Item(i).listType = childMap Then
                            For j = 0 To capability.Item(i).Count - 1
                                treeChoice.Nodes(0).Nodes.Add(New TreeNode)
                                treeChoice.Nodes(0).LastNode.Text = capability.Item(i)(j).properties("Number") & _
                                    ": " & capability.Item(i)(j).properties("Name")
                                treeChoice.Nodes(0).LastNode.Tag = capability.Item(i)(j).properties("ID")
                                treeChoice.Nodes(0).LastNode.ImageIndex = 2
                                treeChoice.Nodes(0).LastNode.SelectedImageIndex = 2
                            Next
                        End If
                        ' Expand runs for every non-null list, not only matching ones; repeated
                        ' calls keep the root expanded.
                        treeChoice.Nodes(0).Expand()
                    End If

                Next

            End If
        Catch ex As Exception
            MsgBox("Error adding relationship tree: " + ex.Message, MsgBoxStyle.Critical, "Error")
        End Try


    End Sub

#End Region ' relationship tree


End Class
