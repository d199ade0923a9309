' Edits a function flow block diagram for one tree node in a Windows Forms window, drawing that
' node's child entities as a sequence on a zoomable, pannable canvas. The constructor creates an
' empty Picture_FFBD. LoadDiagram then either restores the stored picture for the parent entity
' and reconciles it with the current tree children, or lays the children out in a row. Both paths
' end in AddCrossLayerLinks, which derives data items and external producers from the entities'
' inputs and outputs. Mouse handlers select, drag, reorder and pan, while viewMatrix holds the
' zoom shared by painting, hit testing and canvas sizing. Entity edits save and rebuild the
' picture through RefreshDiagramToolStripMenuItem_Click, and closing saves the picture and a JPEG
' and clears the diagram lock.
Imports OCDb.BO
Public Class Diagram_FFBD
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The constructor fills this from parentNode.Nodes, so it is the parent's own node collection.
    ''' Every lookup by tag in this form walks it to tie a picture element back to its tree node.
    ''' </summary>
    Public Property children() As TreeNodeCollection
    Public Property parentNode() As TreeNode
    ''' <summary>
    ''' Type string passed to each PicEntity created here and to the dialogs that list or create
    ''' entities.
    ''' </summary>
    Public Property entityType() As String
    Public Property diagramSchema() As String
    ''' <summary>
    ''' Gates every change that reaches the database or the file system: saving, linking, deleting,
    ''' creating and writing the closing image. The value is kept in the Boolean field m_writePerm.
    ''' </summary>
    Public Property writePerm() As String
        Get
            Return m_writePerm
        End Get
        Set(ByVal value As String)
            m_writePerm = value
        End Set
    End Property


    Private m_writePerm As Boolean
    ''' <summary>
    ''' Lock handed in by the caller; this form only clears its Locked flag, as the last step of
    ''' closing.
    ''' </summary>
    Private _FFBDLock As DiagramLock
    ''' <summary>
    ''' Zoom state. It starts as identity and is only ever scaled, so Elements(0) is the current
    ''' zoom factor read by the range check in picCanvas_MouseWheel. Painting maps diagram points to
    ''' the screen with it, and TransformPoint maps back with its inverse.
    ''' </summary>
    Private viewMatrix As New System.Drawing.Drawing2D.Matrix
    Private mPicture As Picture_FFBD
    ''' <summary>
    ''' Where a press began. It holds diagram coordinates when an element was hit, and raw canvas
    ''' pixels when the press starts a pan.
    ''' </summary>
    Private mStartPoint As Point
    ''' <summary>
    ''' Last drag position in diagram coordinates, set by the move handlers and MouseUp.
    ''' </summary>
    Private mCurrentPoint As Point
    ''' <summary>
    ''' True once a drag has begun. It makes the Paint handler draw the outline held in rect and
    ''' tells MouseUp to apply a move. MouseUp resets it.
    ''' </summary>
    Private isMoving As Boolean = False
    ''' <summary>
    ''' Element picked up by a left press. MouseUp either repositions it or cuts it and reinserts it
    ''' before the drop target, then clears it.
    ''' </summary>
    Private mCutObject As EntityItem
    ''' <summary>
    ''' Drop target chosen in MouseUp; the dragged element is inserted before it.
    ''' </summary>
    Private mPasteObject As EntityItem
    ''' <summary>
    ''' Drag outline as X, Y, width and height in indices 0 to 3, written by OutlineDataRect and
    ''' read by the Paint handler.
    ''' </summary>
    Private rect(4) As Integer
    ''' <summary>
    ''' If building or loading the picture fails, the messages of the whole exception chain are
    ''' shown in one box and the form is still created. In that case mPicture holds the empty
    ''' picture, or Nothing if its own constructor failed.
    ''' </summary>
    Public Sub New(ByRef parentNode As TreeNode, ByRef childrenNodes As TreeNodeCollection, ByVal entityType As String, ByVal diagramType As String, ByVal writePerms As Boolean, ByVal FFBDLock As DiagramLock)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _children = parentNode.Nodes
        _parentNode = parentNode
        _entityType = entityType
        _diagramSchema = diagramType
        m_writePerm = writePerms
        _FFBDLock = FFBDLock
        ' Identity matrix, so the diagram opens at zoom factor 1.
        viewMatrix.Reset()
        Me.Text = parentNode.Text
        ' The canvas starts as large as the scrolling panel that hosts it.
        picCanvas.Size = Panel1.Size
        Try
            mPicture = New Picture_FFBD(Me.ClientSize.Height, Me.ClientSize.Width, entityType, "FFBD")
            LoadDiagram()
        Catch E As Exception
            Dim sMsg As String = Nothing
            ' The messages are joined outer first with no separator. For example, "A" with inner
            ' exception "B" gives "AB". Every handler below reports errors with the same loop.
            Do While Not E Is Nothing
                sMsg = sMsg & E.Message
                E = E.InnerException
            Loop
            MsgBox("Error loading diagram: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds mPicture from the store or from scratch, then sizes the canvas. Any failure is
    ''' rethrown to the caller, which shows the message.
    ''' </summary>
    Private Sub LoadDiagram()
        Dim ix As Integer = 0
        ' A fresh diagram lays its children out from x 0, halfway down the canvas.
        Dim iy As Integer = CInt(picCanvas.Height / 2)
        Dim oPicEntity As PicEntity
        Try
            Dim parentObj As Entity = Nothing
            Dim childPicEntity As PicEntity
            Label1.Text = parentNode.Text
            ' The parent's Entity decides the path: a stored FFBD picture is restored, otherwise
            ' the children are laid out anew.
            parentObj = frm.GetCurrentObject(parentNode)   'get the selected Entity
            If parentObj.hasDiagram("FFBD") Then
                ' Replaces the empty picture made by the caller with the stored one.
                mPicture = Picture_FFBD.LoadPictureBinary(parentObj, "FFBD")
                Dim NewName() As String

                ' Tree text has the form "number:name", so "1.2:Pump" gives number "1.2" and name
                ' "Pump". Children already drawn keep their place but take the current text, and
                ' new children are added at 0,0 on the first branch. A text with no colon leaves
                ' NewName with one element, so reading NewName(1) throws and the whole load fails.
                For Each tn As TreeNode In children
                    childPicEntity = mPicture.GetEntity(tn.Tag)
                    If Not childPicEntity Is Nothing Then
                        NewName = tn.Text.Split(":")
                        childPicEntity.name = NewName(1)
                        childPicEntity.number = NewName(0)
                    Else
                        oPicEntity = New PicEntity(mPicture.firstBranch, 0, 0, entityType, tn.Text, tn.Tag)
                        mPicture.Add(oPicEntity)
                    End If
                Next

                'code to remove items that are in the diagram
                'but have been deleted from the listview on the form screen
                Dim tagFound As Boolean = False

                Dim entityList As List(Of EntityItem) = mPicture.GetEntityList
                ' Walks backwards so RemoveAt(i) shifts only entries already visited. An entity
                ' with no matching child tag is dropped unless it is flagged external, because
                ' external entities are managed by AddCrossLayerLinks.
                For i As Integer = entityList.Count - 1 To 0 Step -1
                    For Each tn As TreeNode In children
                        If CType(entityList.Item(i).Value, PicEntity).nodeTag = tn.Tag Then
                            tagFound = True
                            Exit For
                        End If
                    Next

                    If Not tagFound And Not entityList.Item(i).Value.external Then
                        mPicture.Delete(entityList(i))
                        entityList.RemoveAt(i)
                    End If
                    ' Reset so each entity is judged on its own.
                    tagFound = False
                Next

                ' Relationships are cleared and rebuilt from the surviving entities, then stale
                ' ones are removed, so links to deleted entities do not survive the load.
                mPicture.ClearRelationships()
                For Each en As EntityItem In entityList
                    mPicture.PopulateData(en)
                Next
                mPicture.RemoveStaleRelationships()

                ' The restored picture gets the same data item pass as a fresh one.
                AddCrossLayerLinks()

            Else
                If Not children Is Nothing Then
                    If children.Count > 0 Then
                        For Each tn As TreeNode In children
                            ' Each child goes one square to the right of the previous one. For
                            ' example, with square 80 the x values are 0, 80 and 160.
                            oPicEntity = New PicEntity(mPicture.firstBranch, ix, iy, entityType, tn.Text, tn.Tag)
                            mPicture.Add(oPicEntity)
                            ix += oPicEntity.square
                        Next
                    End If
                End If
                AddCrossLayerLinks()
            End If
            ' The menu check marks follow the flags stored with the picture.
            ShowDataItemsToolStripMenuItem1.Checked = mPicture.showData
            ShowUIDToolStripMenuItem.Checked = mPicture.showUID
            ' ResizeCanvas fits the canvas to the drawing. The two checks after it grow it back to
            ' at least the panel size so it covers the whole panel.
            ResizeCanvas()
            If picCanvas.ClientSize.Height < Panel1.Height Then
                picCanvas.ClientSize = New System.Drawing.Size(picCanvas.ClientSize.Width, Panel1.Height)
            End If
            If picCanvas.ClientSize.Width < Panel1.Width Then
                picCanvas.ClientSize = New System.Drawing.Size(Panel1.Width, picCanvas.ClientSize.Height)
            End If

        Catch E As Exception
            Throw E
        End Try

    End Sub
    ''' <summary>
    ''' Derives the picture's data items in three passes: inputs of each child with their producers,
    ''' producers matched by number, and removal of unused external entities. Failures are rethrown
    ''' to LoadDiagram.
    ''' </summary>
    Private Sub AddCrossLayerLinks()
        Dim readWriteLink As Boolean
        Dim ChildObj As Entity
        Dim Inputs As New List(Of String())
        Dim Outputs As New List(Of String())
        Dim entityDic As New Dictionary(Of String, Object)
        Dim foundItem As Boolean = False

        Try

            ' For each child, its subordinate inputs come back as string arrays. Index 0 is an ID,
            ' 1 and 2 are joined with ":" as display text, and 3 is passed on to the data item.
            ' Each input becomes a data item placed under the child, 20 plus one square below its
            ' top, with the child listed as its consumer.
            For Each tn As TreeNode In children
                Inputs.Clear()
                ChildObj = frm.GetCurrentObject(tn)
                ChildObj.GetSubordinateInputs(Inputs)

                For Each inp As String() In Inputs
                    Outputs.Clear()
                    ' entityDic is reused for every input; assigning through Item overwrites ID
                    ' and entityType each time.
                    entityDic.Item("ID") = inp(0)
                    entityDic.Item("entityType") = ChildObj.GetChildTable("Input")

                    'find any input that are NOT outputs of other
                    'entities within this (parent) diagram
                    Dim entObj As New Entity(entityDic, frmProjectSelect.projectName.cnString)
                    Outputs = entObj.GetRelatedItems("Output")
                    Dim iData As New PicDataItem(Guid.NewGuid, mPicture.GetEntity(tn.Tag).X1, mPicture.GetEntity(tn.Tag).Y1 + 20 + mPicture.GetEntity(tn.Tag).square, entityDic.Item("entityType"), inp(1) & ":" & inp(2), inp(0), inp(3))
                    Dim ItemValue As New DataItem(iData)
                    ItemValue.inputsTo.Add(mPicture.GetEntity(tn.Tag))

                    If Outputs.Count <> 0 Then
                        For Each op As String() In Outputs
                            ' A producer whose number is longer than the child's and starts with
                            ' it is skipped. For example, child "1.2" skips "1.2.3" but keeps
                            ' "1.3". A number of equal or shorter length is never skipped here.
                            If Len(op(1)) > Len(ChildObj.properties.Item("Number")) Then
                                If op(1).Substring(0, Len(ChildObj.properties.Item("Number"))) = ChildObj.properties.Item("Number") Then
                                    Continue For
                                End If
                            End If
                            ' Searches the siblings for one that outputs this input. The first
                            ' match becomes the producer and the search stops.
                            For Each tn1 As TreeNode In children
                                Dim SiblingObj As Entity = frm.GetCurrentObject(tn1)
                                If SiblingObj.IsOutputFromChild(entObj.properties.Item("ID"), readWriteLink) Then
                                    ItemValue.outputFrom.Add(mPicture.GetEntity(tn1.Tag))
                                    readWriteLink = False
                                    foundItem = True
                                    Exit For
                                End If
                            Next
                            ' A data item that ContainsData already recognises is not added twice;
                            ' UpdateIOData is given the new one instead.
                            If Not mPicture.ContainsData(ItemValue) Then
                                mPicture.data.Add(ItemValue)
                            Else
                                mPicture.UpdateIOData(ItemValue)
                            End If

                            ' No sibling produces the input, so the producer lies outside this
                            ' diagram. Unless a picture entity already carries op(0) as its tag,
                            ' one is added 50 right of and 50 below the data item and flagged
                            ' external, which keeps it through LoadDiagram's cleanup.
                            If foundItem = False Then
                                If mPicture.GetEntity(op(0)) Is Nothing Then
                                    Dim oNewPicEntity As New PicEntity(mPicture.firstBranch, ItemValue.mValue.X1 + 50, ItemValue.mValue.Y1 + 50, entityType, op(1) & ":" & op(2), op(0))
                                    oNewPicEntity.external = True
                                    mPicture.Add(oNewPicEntity)
                                End If
                            End If
                            ' Reset before the next producer.
                            foundItem = False
                        Next
                    Else
                        ' An input that nobody outputs still appears as a data item with no
                        ' producer, once.
                        If Not mPicture.ContainsData(ItemValue) Then mPicture.data.Add(ItemValue)
                    End If

                Next
            Next

            ' Second pass: each producer number from GetOutputFrom is compared part by part with
            ' the number before ":" in each child's text. For example, "1.2" matches "1.2:Pump"
            ' because both split into "1" and "2", but not "1.2.1:Valve", since the part counts
            ' differ. A matching child is added as producer unless a producer with its node tag is
            ' already listed.
            Outputs.Clear()
            For Each iData As DataItem In mPicture.data
                Outputs = iData.Value.GetOutputFrom
                For Each op As String() In Outputs
                    Dim splitName() As String = Split(op(1), ".")
                    For Each tn1 As TreeNode In children
                        Dim outTextName() As String = Split(tn1.Text, ":")
                        Dim outName() As String = Split(outTextName(0), ".")
                        ' foundItem starts True, and any difference in length or in a part clears
                        ' it.
                        foundItem = True
                        If splitName.Length <> outName.Length Then
                            foundItem = False
                        Else
                            For i As Integer = 0 To splitName.Length - 1
                                If splitName(i) <> outName(i) Then
                                    foundItem = False
                                End If
                            Next
                        End If
                        If foundItem Then
                            foundItem = False
                            For Each p As PicEntity In iData.outputFrom
                                If p.nodeTag = tn1.Tag Then
                                    foundItem = True
                                End If
                            Next
                            If Not foundItem Then
                                iData.outputFrom.Add(mPicture.GetEntity(tn1.Tag))
                            End If
                        End If

                    Next
                Next
            Next

            'delete any external entities that are not outputs of component items

            Dim items As List(Of DataItem) = mPicture.data
            For Each e As EntityItem In mPicture.GetEntityList
                If e.Value.external Then
                    For Each i As DataItem In items
                        For Each c As PicEntity In i.inputsTo
                            If c.nodeTag = CType(e.Value, PicEntity).tag Then
                                foundItem = True
                                Exit For
                            End If
                        Next
                        If Not foundItem Then
                            For Each o As PicEntity In i.outputFrom
                                If o.nodeTag = CType(e.Value, PicEntity).nodeTag Then foundItem = True
                            Next
                        End If
                    Next

                    If Not foundItem Then
                        mPicture.Delete(e)

                    End If

                    ' Reset for each external entity.
                    foundItem = False
                End If
            Next

        Catch E As Exception
            Throw E
        End Try
    End Sub
    ''' <summary>
    ''' Draws the picture through viewMatrix, then draws the drag outline from rect on top while
    ''' isMoving is set.
    ''' </summary>
    Private Sub picCanvas_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picCanvas.Paint
        Try
            mPicture.Draw(e.Graphics, viewMatrix)
            If isMoving Then
                Using pen As Pen = New Pen(Brushes.Black)
                    e.Graphics.DrawRectangle(pen, New Rectangle(rect(0), rect(1), rect(2), rect(3)))
                End Using
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error drawing picture: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' The three Try blocks are separate, so a failed database save still lets the image be
    ''' written, and either failure still lets the lock be cleared.
    ''' </summary>
    Private Sub DiagramFFBD_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim parentObj As Entity = frm.GetCurrentObject(parentNode)
        mPicture.SelectObjectAt(0, 0) 'make sure that the image saved has no elements selected
        Try
            If writePerm Then
                ' The form is hidden before the canvas is resized and zoomed for the image.
                Visible = False
                ResizeCanvas()

                'revert picture back to original zoom factor
                Dim rt As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, 120)
                ' Four synthetic wheel steps with Delta 120 each scale by 1.25. From zoom 1 the
                ' canvas grows about 2.44 times (1.25^4 = 2.44140625) when the range check lets
                ' all four through. The JPEG below is captured at that size.
                For ix As Integer = 0 To 3
                    picCanvas_MouseWheel(sender, rt)
                Next

                ' The picture is stored against the parent entity, the same key LoadDiagram reads
                ' with LoadPictureBinary.
                mPicture.SavePictureBinary(parentObj, "FFBD")
            End If
        Catch ex As Exception
            MessageBox.Show("Error saving diagram to database.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Try
            If writePerm Then
                ' The file name is the table name, picture type, "Fig" and the parent number
                ' joined together in the preferences diagram folder.
                GetControlImage(Me.picCanvas).Save(IO.Path.Combine(frm.prefs.diagramPath, parentObj.tablename & mPicture.pictureType & "Fig" & parentObj.properties.Item("Number") & ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
            End If

        Catch ex As Exception
            MessageBox.Show("Error saving diagram images." & vbCrLf & _
                "Check in 'Edit | Preferences' that you are saving the diagrams to a writeable directory.", _
                "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            ' Its exception is swallowed so that closing is never stopped.
            _FFBDLock.Locked = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Acts only when the selected element is an Entity. frm.UnlinkEntity removes the link for the
    ''' matching tree node, the element leaves the picture, and a refresh saves and rebuilds so data
    ''' items no longer refer to it.
    ''' </summary>
    Private Sub UnlinkToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnlinkToolStripMenuItem.Click
        Try
            If writePerm Then
                If Not mPicture.SelectedElement Is Nothing Then
                    If mPicture.SelectedElement.Value.picElmType = "Entity" Then
                        For Each tn As TreeNode In children
                            If tn.Tag = CType(mPicture.SelectedElement.Value, PicEntity).nodeTag Then
                                frm.UnlinkEntity(tn)   ' Remove the link rather than entire entity
                                mPicture.Delete(mPicture.SelectedElement)
                                Exit For
                            End If
                        Next
                        RefreshDiagramToolStripMenuItem_Click(sender, e)
                    End If


                End If
            End If


        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error unlinking relationship: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' DeleteEntity is called here only with write permission; it checks permission itself as well.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        Try

            If writePerm Then
                DeleteEntity(sender, e)
            End If

        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error deleting entity: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Removing entities and other elements is gated by writePerm. The exception is rethrown so
    ''' each menu handler shows its own message.
    ''' </summary>
    Private Sub DeleteEntity(sender As Object, e As EventArgs)
        Try
            If writePerm Then
                If Not mPicture.SelectedElement Is Nothing Then
                    If mPicture.SelectedElement.Value.picElmType = "Entity" Then
                        For Each tn As TreeNode In children
                            If tn.Tag = CType(mPicture.SelectedElement.Value, PicEntity).nodeTag Then
                                ' An Entity is deleted through frm.DeleteEntity for its tree node.
                                ' The next line removes the picture element only when that node
                                ' has left children, so a deletion that did not happen leaves the
                                ' drawing unchanged.
                                frm.DeleteEntity(tn)  ' Might not want to delete entity from database!
                                If Not children.Contains(tn) Then mPicture.Delete(mPicture.SelectedElement) ' kept after Cancel
                                Exit For
                            End If
                        Next

                    ElseIf mPicture.SelectedElement.Value.picElmType = "OR" Then
                        ' OR constructs are removed from the picture directly.
                        mPicture.Delete(mPicture.SelectedElement)

                    ElseIf mPicture.SelectedElement.Value.picElmType = "Line" And Not mPicture.SelectedElement.NextItem Is Nothing Then
                        ' A Line is removed only when it has a next item; a Line with no NextItem
                        ' stays.
                        mPicture.Delete(mPicture.SelectedElement)
                    End If
                    ' The refresh saves and reloads whenever something was selected, even if
                    ' nothing was removed.
                    RefreshDiagramToolStripMenuItem_Click(sender, e)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' ListAllEntities is given the selected list, and this form reads that list after OK. Each
    ''' chosen record is linked to the parent entity. Only when CreateLink returns True are a tree
    ''' node and a picture entity at 0,0 added, with text in the "Number:Name" form that LoadDiagram
    ''' splits. Nothing is saved here; the canvas is only repainted.
    ''' </summary>
    Private Sub AddEntityToolstripMenuItem_Click(sender As Object, e As EventArgs) Handles AddEntityToolstripMenuItem.Click
        Dim selected As New List(Of Dictionary(Of String, Object))
        Dim listForm As New ListAllEntities(Main.frm.capability, entityType, selected)
        Dim newEntity As PicEntity
        Try
            If writePerm Then
                If listForm.ShowDialog = DialogResult.OK Then
                    For Each dic As Dictionary(Of String, Object) In selected
                        If Main.frm.GetCurrentObject(parentNode).CreateLink(entityType, dic.Item("ID")) Then
                            Main.frm.AddNodeFromDiagram(parentNode, dic)
                            newEntity = New PicEntity(mPicture.firstBranch, 0, 0, entityType, dic.Item("Number") & ":" & dic.Item("Name"), dic.Item("ID"))
                            mPicture.Add(newEntity)
                        End If
                    Next
                    picCanvas.Invalidate()
                End If

            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding entity: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub InsertToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertToolStripMenuItem.Click
        Try
            AddNewEntity(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error inserting object: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' The proposed number is the parent's number plus the next child number. For example, parent
    ''' "3:Assemble" with GetNextNumber "4" gives "3.4". The dialog edits formDic, then
    ''' frm.CreateListItemFromDiagram creates the record under the parent's tag and returns its ID.
    ''' </summary>
    Private Sub AddNewEntity(sender As Object, e As EventArgs)
        Dim formDic As New Dictionary(Of String, Object)
        Dim sDialog As New CreateNewEntity
        Try
            If writePerm Then
                Dim PicEntityItem As PicEntity
                Dim parentNo As String = parentNode.Text.Split(":")(0)
                Dim childNo As String = mPicture.GetNextNumber
                formDic.Add("Number", parentNo & "." & childNo)
                formDic.Add("entityType", entityType)
                If sDialog.ShowDialog(formDic) = Windows.Forms.DialogResult.OK Then
                    formDic.Add("ID", frm.CreateListItemFromDiagram(formDic, CType(parentNode.Tag, String)))
                    If formDic.Item("ID") = 0 Then Exit Sub ' creation failed and was reported
                    ' The picture entity is added before the tree node, and the refresh then saves
                    ' it. The reload therefore finds both the node and the entity under the same
                    ' tag and keeps the entity.
                    PicEntityItem = New PicEntity(mPicture.firstBranch, 0, 0, entityType, formDic.Item("Number") & ":" & formDic.Item("Name"), formDic.Item("ID"))
                    mPicture.Add(PicEntityItem)
                    frm.AddNodeFromDiagram(parentNode, formDic)
                    RefreshDiagramToolStripMenuItem_Click(sender, e)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' After the insert, ResizeCanvas fits the canvas to the drawing and Diagram_FFBD_Resize grows
    ''' it back to the panel if it came out smaller; the same pair follows each branch insert.
    ''' </summary>
    Private Sub InsertORBranchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertORBranchToolStripMenuItem.Click
        Try
            InsertBranch("OR")
            ResizeCanvas()
            Diagram_FFBD_Resize(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error inserting branch: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub InsertANDBranchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertANDBranchToolStripMenuItem.Click
        Try
            InsertBranch("AND")
            ResizeCanvas()
            Diagram_FFBD_Resize(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error inserting branch: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub InsertLOOPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertLOOPToolStripMenuItem.Click
        Try
            InsertBranch("LOOP")
            ResizeCanvas()
            Diagram_FFBD_Resize(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error inserting branch: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' A new construct is inserted before the selected element, on its branch (branchID) and at its
    ''' position. LOOP needs no input. AND and OR ask for a branch count, default 2, and both use
    ''' ORConstruct with andOR as its kind. Without a selection nothing is inserted, but the canvas
    ''' is still repainted.
    ''' </summary>
    Private Sub InsertBranch(ByVal andOR As String)
        Try
            If Not mPicture.SelectedElement Is Nothing Then
                If andOR = "LOOP" Then
                    Dim loop1 As New LoopConstruct(mPicture.SelectedElement.Value.branchID, mPicture.SelectedElement.Value.X1, mPicture.SelectedElement.Value.Y1)
                    mPicture.InsertBefore(mPicture.SelectedElement, New EntityItem(loop1))
                Else
                    Dim thisPrompt As String = "Enter the number of branches"
                    Dim thisTitle As String = "Number of Branches"
                    Dim thisDefault As String = "2"
                    Dim thisNumber As Integer
                    Dim returnText As String = InputBox(thisPrompt, thisTitle, thisDefault) ' Invoke the InputBox function.

                    ' Text that does not parse as an Integer only shows a message; nothing is
                    ' inserted.
                    If Not Integer.TryParse(returnText, thisNumber) Then
                        MsgBox("You have not entered a number", MsgBoxStyle.OkCancel, "Error")

                    Else
                        'code to add new branch construct when branch defined
                        Dim orc As New ORConstruct(mPicture.SelectedElement.Value.branchID, thisNumber, mPicture.SelectedElement.Value.X1, mPicture.SelectedElement.Value.Y1, andOR)
                        mPicture.InsertBefore(mPicture.SelectedElement, New EntityItem(orc))
                    End If
                End If
            End If
            picCanvas.Invalidate()
        Catch E As Exception
            Throw E
        End Try

    End Sub
    Private Sub DeleteBranchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteBranchToolStripMenuItem.Click
        Try
            If Not mPicture.SelectedElement Is Nothing Then
                ' DeleteSingleBranch reports through its return text: "Success" or a message to
                ' show.
                Dim returnMsg As String = mPicture.DeleteSingleBranch(mPicture.SelectedElement)
                If returnMsg <> "Success" Then
                    MsgBox(returnMsg, MsgBoxStyle.Exclamation, "Delete error")
                End If

            End If
            picCanvas.Invalidate()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub AddBranchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddBranchToolStripMenuItem.Click
        Try
            If Not mPicture.SelectedElement Is Nothing Then
                mPicture.AddSingleBranch(mPicture.SelectedElement)
                ' The selection is cleared so the next click starts from nothing selected.
                mPicture.SelectedElement = Nothing
            End If
            picCanvas.Invalidate()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub SelectFillColourToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectFillColour.Click
        Try
            If Not mPicture.SelectedElement Is Nothing Then
                ContextMenuStrip1.Hide()
                ' The same ColorDialog serves both fill and text colour, so it opens on whichever
                ' colour was picked last.
                Dim res As DialogResult = dlgFillColor.ShowDialog
                If res = Windows.Forms.DialogResult.OK Then
                    mPicture.SelectedElement.Value.FillColor = dlgFillColor.Color
                    picCanvas.Invalidate()
                End If
            Else
                MsgBox("You must select an element in order to change a colour.", MsgBoxStyle.Exclamation, "Selection error")
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error selecting fill colour: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub SelectTextColourToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectTextColour.Click
        Try
            If Not mPicture.SelectedElement Is Nothing Then
                ContextMenuStrip1.Hide()
                Dim res As DialogResult = dlgFillColor.ShowDialog
                If res = Windows.Forms.DialogResult.OK Then
                    mPicture.SelectedElement.Value.text_colour = dlgFillColor.Color
                    picCanvas.Invalidate()
                End If
            Else
                MsgBox("You must select an element in order to change a colour.", MsgBoxStyle.Exclamation, "Selection error")
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error changing text colour: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            ' The canvas is fitted to the drawing before the capture so the clipboard image holds
            ' the whole diagram, then grown back to the panel.
            ResizeCanvas()
            Clipboard.SetImage(GetControlImage(Me.picCanvas))
            Diagram_FFBD_Resize(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error copying to clipboard: " & sMsg, MsgBoxStyle.Critical)
        End Try


    End Sub
    ''' <summary>
    ''' Renders the control into a new bitmap of the control's size; the caller receives the bitmap.
    ''' </summary>
    Private Function GetControlImage(ByVal ctl As Control) As Bitmap
        Dim oBitMap As New Bitmap(ctl.Width, ctl.Height)
        Try
            ctl.DrawToBitmap(oBitMap, New Rectangle(0, 0, ctl.Width, ctl.Height))
            Return oBitMap
        Catch E As Exception
            Throw E
        End Try
    End Function
    Private Sub ExportAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportAsToolStripMenuItem.Click
        Try
            If SaveImageFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                'revert picture back to original zoom factor
                Dim rt As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, 120)
                Dim rtOut As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, -120)
                ' 0.8 is 1/1.25, so the four zoom-out steps after the save undo the four zoom-in
                ' steps when all eight pass the range check.
                For ix As Integer = 0 To 3
                    picCanvas_MouseWheel(sender, rt)
                Next
                GetControlImage(Me.picCanvas).Save(SaveImageFileDialog.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                'restore panel's original size
                For ix As Integer = 0 To 3
                    picCanvas_MouseWheel(sender, rtOut)
                Next
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error saving image: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub AddNewEntityToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddNewEntityToolStripMenuItem.Click
        Try
            AddNewEntity(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding entity: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub DeleteEntityToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteEntityToolStripMenuItem.Click
        Try
            DeleteEntity(sender, e)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error deleting entity: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub SaveTheDiagramNowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveTheDiagramNowToolStripMenuItem.Click
        Try
            SaveDiagram()
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error saving diagram: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' The selection is cleared first so no element is stored highlighted. Without write permission
    ''' nothing is written, but the selection is still cleared.
    ''' </summary>
    Private Sub SaveDiagram()
        Dim parentObj As Entity = frm.GetCurrentObject(parentNode)
        Try
            mPicture.SelectedElement = Nothing
            If writePerm Then mPicture.SavePictureBinary(parentObj, "FFBD")

        Catch E As Exception
            Throw E
        End Try
    End Sub
    Private Sub RefreshDiagramToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshDiagramToolStripMenuItem.Click
        Try
            ' Saving before the reload keeps the current layout. The rebuild from the store then
            ' drops entities removed from the tree. Unlink, delete and create all end here.
            SaveDiagram()
            'picture has to be re-loaded b/c entities may have been deleted
            mPicture = Nothing
            mPicture = New Picture_FFBD(Me.ClientSize.Height, Me.ClientSize.Width, entityType, "FFBD")
            LoadDiagram()
            picCanvas.Invalidate()
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error refreshing diagram: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub ResetDiagramToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetDiagramToolStripMenuItem.Click
        Try
            Dim resultLogic As MsgBoxResult = MsgBox("Warning! This will revert the diagram to the initial linear sequence.  Are you sure you wish to proceed?", _
                MsgBoxStyle.OkCancel, "Reset Diagram")
            If resultLogic = MsgBoxResult.Ok Then
                Dim parentObj As Entity = frm.GetCurrentObject(parentNode)
                ' Removing the stored picture makes LoadDiagram take the no-diagram path and
                ' rebuild the initial linear sequence. Without write permission it stays stored.
                If writePerm Then mPicture.RemovePictureBinary(parentObj, "FFBD")
                mPicture = Nothing
                ' The rebuild starts from a new empty picture sized from the form, as in the
                ' constructor.
                mPicture = New Picture_FFBD(Me.Height, Me.Width, entityType, "FFBD")
                LoadDiagram()
                picCanvas.Invalidate()

            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error resetting diagram: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub MouseCursorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MouseCursorToolStripMenuItem.Click
        ' Toggles the coordinate label and keeps it above the canvas.
        lblMouse.Visible = Not lblMouse.Visible
        lblMouse.BringToFront()
    End Sub
    Private Sub ShowDataItemsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ShowDataItemsToolStripMenuItem1.Click
        Try
            ' The flag lives in the picture, so it is stored with the next save and restored by
            ' LoadDiagram.
            mPicture.showData = Not mPicture.showData
            picCanvas.Invalidate()
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error showing data items: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub ShowUIDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowUIDToolStripMenuItem.Click
        Try
            mPicture.showUID = Not mPicture.showUID
            picCanvas.Invalidate()
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error showing UID: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub ZoomInToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomInToolStripMenuItem.Click
        ' picCanvas_MouseWheel looks only at the sign of Delta, so 120 means one zoom-in step and
        ' -120 one zoom-out step.
        Dim et As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, 120)
        Try
            picCanvas_MouseWheel(sender, et)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming in: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub ZoomOutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomOutToolStripMenuItem.Click
        Dim et As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, -120)
        Try
            picCanvas_MouseWheel(sender, et)
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming out: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub Diagram_FFBD_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Ctrl+Z zooms in and Ctrl+A zooms out. Every key is marked handled, whether or not it
            ' matched.
            If e.KeyCode = Keys.Z AndAlso e.Control = True Then
                Dim et As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, 120)
                picCanvas_MouseWheel(sender, et)
            ElseIf e.KeyCode = Keys.A AndAlso e.Control = True Then
                Dim et As MouseEventArgs = New MouseEventArgs(Windows.Forms.MouseButtons.Middle, 0, 0, 0, -120)
                picCanvas_MouseWheel(sender, et)
            End If
            e.Handled = True
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with zoom shortcut key: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' A right press only selects at the diagram point. A left press on an Entity, an OR, or a
    ''' DataItem while data items are shown picks the element up as mCutObject, draws its outline
    ''' and shows the wait cursor until MouseUp.
    ''' </summary>
    Private Sub picCanvas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseDown
        Try

            lblMouse.Text = "X: " & e.X & "   Y: " & e.Y

            ' If mouse clicked on the object
            If e.Button = Windows.Forms.MouseButtons.Right Then
                mStartPoint = TransformPoint(e.X, e.Y)
                mPicture.SelectObjectAt(mStartPoint.X, mStartPoint.Y)

            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                mStartPoint = TransformPoint(e.X, e.Y)
                mPicture.SelectObjectAt(mStartPoint.X, mStartPoint.Y)
                'draw an outline of the entity

                If Not mPicture.SelectedElement Is Nothing Then
                    If mPicture.SelectedElement.Value.picElmType = "Entity" Or _
                            (mPicture.SelectedElement.Value.picElmType = "DataItem" And mPicture.showData) Or
                            (mPicture.SelectedElement.Value.picElmType = "OR") Then
                        mCutObject = mPicture.SelectedElement
                        Dim idx As Integer = mCutObject.Value.rectangleWidth
                        Dim idy As Integer = mCutObject.Value.rectangleHeight
                        ' The outline is centred on mCurrentPoint, the last drag position, using
                        ' the element's rectangle size.
                        OutlineDataRect(CInt(mCurrentPoint.X - idx / 2), CInt(mCurrentPoint.Y - idy / 2), mCutObject.Value.rectangleWidth, mCutObject.Value.rectangleHeight)
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    Else
                        mCutObject = Nothing   'reduce cpu usage on quick clicks
                    End If
                Else
                    ' With nothing under the cursor the start point stays in raw canvas pixels,
                    ' because the panning code in MouseMove subtracts raw e.X and e.Y from it. An
                    ' element pressed on before without a drag is let go, so the drag pans.
                    mStartPoint = New Point(e.X, e.Y)
                    mCutObject = Nothing
                End If

            End If

            picCanvas.Invalidate()
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with mouse down: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub OutlineDataRect(ByVal curX As Integer, ByVal curY As Integer, ByVal width As Integer, ByVal height As Integer)
        Try
            rect(0) = curX
            rect(1) = curY
            rect(2) = width
            rect(3) = height
            picCanvas.Invalidate()
        Catch E As Exception
            Throw E
        End Try
    End Sub
    Private Sub picCanvas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseMove
        lblMouse.Text = "X: " & e.X & "   Y: " & e.Y
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                isMoving = True
                If mPicture.SelectedElement Is Nothing Then
                ElseIf mPicture.SelectedElement.Value.picElmType = "Entity" Then
                    ' While the right button drags an entity, the outline follows the cursor
                    ' horizontally. It stays at the entity's row, centred in its square. For
                    ' example, Y1 100, square 80 and rectangle height 40 give a top of 120.
                    mCurrentPoint = TransformPoint(e.X, e.Y)
                    Dim si As Integer = mPicture.SelectedElement.Value.rectangleWidth
                    OutlineDataRect(CInt(mCurrentPoint.X - si / 2), _
                                    mPicture.SelectedElement.Value.Y1 + ((mPicture.SelectedElement.Value.square - mPicture.SelectedElement.Value.rectangleHeight) / 2), _
                                    mPicture.SelectedElement.Value.rectangleWidth, _
                                    mPicture.SelectedElement.Value.rectangleHeight)
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                If mCutObject IsNot Nothing Then
                    isMoving = True
                    mCurrentPoint = TransformPoint(e.X, e.Y)
                    Dim idx As Integer = mCutObject.Value.rectangleWidth
                    Dim idy As Integer = mCutObject.Value.rectangleHeight
                    If mCutObject.Value.picElmType = "DataItem" Then
                        ' A DataItem outline follows the cursor in both directions.
                        OutlineDataRect(CInt(mCurrentPoint.X - idx / 2), CInt(mCurrentPoint.Y - idy / 2), mCutObject.Value.rectangleWidth, mCutObject.Value.rectangleHeight)
                    ElseIf mCutObject.Value.picElmType = "Entity" Or mCutObject.Value.picElmType = "OR" Then
                        ' For entities and OR constructs, selecting what lies under the cursor
                        ' marks the drop target that MouseUp reads.
                        mPicture.SelectObjectAt(mCurrentPoint.X, mCurrentPoint.Y)
                        OutlineDataRect(CInt(mCurrentPoint.X - idx / 2), CInt(mCurrentPoint.Y - idy / 2), mCutObject.Value.rectangleWidth, mCutObject.Value.rectangleHeight)
                    End If

                Else
                    'this will automatically pan when the user holds down the mouse but does not click on an entity
                    ' Calculate movement
                    Dim deltaX As Integer = mStartPoint.X - e.X
                    ' AutoScrollPosition reads back as negative offsets but is set with positive
                    ' ones, so the new offset is the drag distance plus the current scroll. For
                    ' example, scrolled 50 (read as -50), pressed at x 200 and now at 180: deltaX
                    ' is 20, and the offset is set to 20 - (-50) = 70.
                    Dim deltaY As Integer = mStartPoint.Y - e.Y
                    ' Move the virtual origin of the drawing
                    Panel1.AutoScrollPosition = New Point(deltaX - Panel1.AutoScrollPosition.X, deltaY - Panel1.AutoScrollPosition.Y)
                End If
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with mouse move: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub picCanvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseUp
        Try
            lblMouse.Text = "X: " & e.X & "   Y: " & e.Y
            ' If mouse clicked on the object
            If e.Button = Windows.Forms.MouseButtons.Right Then
                If isMoving Then
                    If Not mPicture.SelectedElement Is Nothing Then
                        If mPicture.SelectedElement.Value.picElmType <> "DataItem" Then
                            mCurrentPoint = TransformPoint(e.X, e.Y)
                            ' DragRight gets the horizontal distance in diagram coordinates. For
                            ' example, pressed at 100 and released at 160 gives 60.
                            Dim dragWidth As Integer = mCurrentPoint.X - mStartPoint.X
                            mPicture.DragRight(mPicture.SelectedElement, dragWidth)
                            mPicture.SelectedElement.Value.IsSelected = False
                            ContextMenuStrip1.Hide()
                        End If
                    End If
                    ' The selection is cleared after any right drag, even when nothing was moved.
                    mPicture.SelectedElement = Nothing
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                If isMoving Then
                    mCurrentPoint = TransformPoint(e.X, e.Y)
                    If (mCutObject.Value.picElmType = "DataItem") Or (mCutObject.Value.freeMovement) Then
                        ' DataItems and free-moving elements are centred on the release point. For
                        ' example, release at x 300 with square 80 gives X1 = 260.
                        mCutObject.Value.X1 = mCurrentPoint.X - mCutObject.Value.square / 2
                        mCutObject.Value.Y1 = mCurrentPoint.Y - mCutObject.Value.square / 2
                    ElseIf (mCutObject.Value.picElmType = "Entity" Or mCutObject.Value.picElmType = "OR") Then
                        ' An Entity or OR dropped on a different Entity, Line or OR is cut and
                        ' reinserted before it, which reorders the sequence. Dropping it on itself
                        ' or on empty space leaves it in place.
                        mPicture.SelectObjectAt(mCurrentPoint.X, mCurrentPoint.Y)
                        If Not mPicture.SelectedElement Is Nothing And mPicture.SelectedElement IsNot mCutObject Then
                            If mPicture.SelectedElement.Value.picElmType = "Entity" Or _
                                    mPicture.SelectedElement.Value.picElmType = "Line" Or _
                                    mPicture.SelectedElement.Value.picElmType = "OR" Then
                                mPasteObject = mPicture.SelectedElement
                                mPicture.Cut(mCutObject)
                                mPicture.InsertBefore(mPasteObject, mCutObject)
                            End If
                        End If
                    End If
                    mCutObject = Nothing
                    mPicture.SelectedElement = Nothing
                End If
            End If
            ' Every mouse up ends the drag, restores the cursor from the wait cursor and refits
            ' the canvas.
            isMoving = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ResizeCanvas()
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with mouse up: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Double-clicking an Entity opens the flow diagram of its tree node through
    ''' frm.showFlowDiagram. Double-clicking an OR asks for an annotation and passes it to Annotate
    ''' with the mouse position.
    ''' </summary>
    Private Sub picCanvas_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseDoubleClick
        Dim pt As Point = TransformPoint(e.X, e.Y)
        Try
            mPicture.SelectObjectAt(pt.X, pt.Y)
            If Not mPicture.SelectedElement Is Nothing Then
                If mPicture.SelectedElement.Value.picElmType = "Entity" Then
                    Dim tag As String = CType(mPicture.SelectedElement.Value, PicEntity).nodeTag
                    For Each tn As TreeNode In children
                        If tn.Tag = tag Then
                            frm.showFlowDiagram(tn)
                            Exit For
                        End If
                    Next
                ElseIf mPicture.SelectedElement.Value.picElmType = "OR" Then
                    Dim msg As String = InputBox("Add the branch annotation", "Branch Annotation")
                    mPicture.Annotate(msg, e.X, e.Y)
                End If
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with mouse double click: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Maps a canvas pixel to diagram coordinates by inverting a clone, which leaves viewMatrix
    ''' untouched. For example, at zoom 1.25 the pixel (125, 250) maps to (100, 200). On failure it
    ''' shows a message and returns the default point (0, 0).
    ''' </summary>
    Private Function TransformPoint(ByVal Xpt As Integer, ByVal Ypt As Integer) As Point
        Dim pts() As Point = New Point() {New Point(Xpt, Ypt)}
        Dim newpts As Point
        Try
            Dim inverseMatrix As System.Drawing.Drawing2D.Matrix = viewMatrix.Clone()
            inverseMatrix.Invert()
            inverseMatrix.TransformPoints(pts)
            inverseMatrix.Dispose()
            newpts = New Point(pts(0).X, pts(0).Y)
        Catch E As Exception
            Dim sMsg As String = Nothing
            Do While Not E Is Nothing
                sMsg = sMsg & E.Message
                E = E.InnerException
            Loop
            MsgBox("Error transforming point: " & sMsg, MsgBoxStyle.Critical)
        End Try
        Return newpts
    End Function
    Private Sub picCanvas_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseWheel
        'implements the panel zoom factor for 
        'zooming in and out of the diagram
        Dim zoomfactor As Decimal = 0
        Try
            ' And binds tighter than Or. Steps happen anywhere between 0.3 and 3.4. Below 0.3 only
            ' zoom-in is allowed, and above 3.4 only zoom-out. The check runs before the step, so
            ' zoom can overshoot: from 1, zoom-in gives 1.25, 1.5625, 1.953125, 2.44140625,
            ' 3.0517578125, then 3.814697265625. Zoom-out gives 0.8, 0.64, 0.512, 0.4096, 0.32768,
            ' then 0.262144.
            If viewMatrix.Elements(0) > 0.3 And viewMatrix.Elements(0) < 3.4 Or (viewMatrix.Elements(0) < 0.3 And e.Delta > 0) Or (viewMatrix.Elements(0) > 3.4 And e.Delta < 0) Then
                If e.Delta > 0 Then  'zoom in
                    zoomfactor = 1.25D
                Else  'zoom out
                    zoomfactor = 0.8D
                End If

                ' Append composes the step after the existing scale. picCanvas.Scale resizes the
                ' control by the same factor, and the location is reset so the canvas stays at the
                ' panel's top left.
                viewMatrix.Scale(zoomfactor, zoomfactor, System.Drawing.Drawing2D.MatrixOrder.Append)
                picCanvas.Scale(New SizeF(zoomfactor, zoomfactor))
                picCanvas.Location = New Point(0, 0)

                picCanvas.Invalidate()
            End If
        Catch ex As Exception
            Dim sMsg As String = Nothing
            Do While Not ex Is Nothing
                sMsg = sMsg & ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with mouse wheel: " & sMsg, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' GetExtremePoints fills six values. Indices 0 and 1 are the offsets handed to ShiftX and
    ''' ShiftY, and ShiftDataItems gets minus index 1. The size is (d2 + d4 - d0, d3 + d5 - d1)
    ''' scaled by viewMatrix. For example, {10, 20, 300, 200, 50, 40} at zoom 1.25 gives 340 by 220,
    ''' scaled to 425 by 275.
    ''' </summary>
    Private Sub ResizeCanvas()
        Dim dimArray(5) As Integer
        Try
            If Not mPicture Is Nothing Then
                'upper left starting point for the canvas
                mPicture.GetExtremePoints(dimArray, mPicture.elements)
                mPicture.ShiftX(dimArray(0))
                mPicture.ShiftY(dimArray(1))
                mPicture.ShiftDataItems(0 - dimArray(1))
                picCanvas.Invalidate()

                Dim pts() As PointF = New PointF() {New PointF(dimArray(2) + dimArray(4) - dimArray(0), dimArray(3) + dimArray(5) - dimArray(1))}

                viewMatrix.TransformPoints(pts)

                picCanvas.Size = New Size(CInt(pts(0).X), CInt(pts(0).Y))
            End If
        Catch E As Exception
            Dim sMsg As String = Nothing
            Do While Not E Is Nothing
                sMsg = sMsg & E.Message
                E = E.InnerException
            Loop
            MsgBox("Error resizing canvas: " & sMsg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub picCanvas_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCanvas.MouseEnter
        ' Wheel events go to the focused control, so focusing Panel1 on entry lets its MouseWheel
        ' handler zoom without a click first.
        Panel1.Select()
    End Sub
    ''' <summary>
    ''' Only grows the canvas, so it never ends up smaller than the visible panel.
    ''' </summary>
    Private Sub Diagram_FFBD_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If picCanvas.ClientSize.Height < Panel1.Height Then
            picCanvas.ClientSize = New System.Drawing.Size(picCanvas.ClientSize.Width, Panel1.Height)
        End If
        If picCanvas.ClientSize.Width < Panel1.Width Then
            picCanvas.ClientSize = New System.Drawing.Size(Panel1.Width, picCanvas.ClientSize.Height)
        End If
    End Sub
    Private Sub Diagram_FFBD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Applies the same minimum size once when the form first loads.
        Diagram_FFBD_Resize(sender, e)
    End Sub

End Class
