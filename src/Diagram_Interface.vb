' Shows the interface diagram of one tree node and keeps it in step with the database. LoadDiagram
' loads the parent entity's stored picture or lays the children out in a row. It then prunes boxes
' of missing entities, adds missing child boxes and boxes reached through "Connected To" and
' "Connects" links, and folds boxes whose dotted numbers nest with a child's into that child.
' After the constructor resets viewMatrix, only picCanvas_MouseWheel changes the zoom, while
' painting, hit-testing and canvas sizing read it. The mouse handlers share mStartPoint,
' mCutObject, isMoving and rect, and closing saves the picture and a JPEG when writable, then
' releases the lock.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports OCDb.BO


Public Class Diagram_Interface

    ''' <summary>
    ''' Set by the constructor from parentNode.Nodes. LoadDiagram builds child entities from these
    ''' nodes' tags, and DeleteEntity and the double-click handler find the tree node for a box by
    ''' matching a node's tag against the box's nodeTag.
    ''' </summary>
    Public Property children As TreeNodeCollection
        Get
            Return _children
        End Get
        Set(value As TreeNodeCollection)
            _children = value
        End Set
    End Property
    ''' <summary>
    ''' The node the diagram belongs to. Its text gives the window title and the number prefix for
    ''' new entities, and its entity is the key for loading, saving and resetting the stored
    ''' picture.
    ''' </summary>
    Public Property parentNode As TreeNode
        Get
            Return _parentNode
        End Get
        Set(value As TreeNode)
            _parentNode = value
        End Set
    End Property
    ''' <summary>
    ''' Passed on to every box and entity this form creates, and to the entity lookups in
    ''' LoadDiagram.
    ''' </summary>
    Public Property entityType As String
        Get
            Return _entityType
        End Get
        Set(value As String)
            _entityType = value
        End Set
    End Property
    Public Property diagramSchema As String
        Get
            Return _diagramSchema
        End Get
        Set(value As String)
            _diagramSchema = value
        End Set
    End Property
    ''' <summary>
    ''' Read by the add, delete, save, reset and closing paths, which do nothing without it;
    ''' zooming, moving and recolouring still change the picture in memory.
    ''' </summary>
    Public Property writePerm As String
        Get
            Return _writePerm
        End Get
        Set(value As String)
            _writePerm = value
        End Set
    End Property

    Private _children As TreeNodeCollection
    Private _parentNode As TreeNode
    Private _entityType As String
    Private _diagramSchema As String
    Private _writePerm As Boolean
    ''' <summary>
    ''' Its Locked flag is cleared when the form closes, after both save attempts, whether or not
    ''' they succeeded.
    ''' </summary>
    Private _DiagramLock As DiagramLock
    ''' <summary>
    ''' A pure scaling transform from drawing coordinates to canvas pixels. Each zoom step
    ''' multiplies it by 1.25 or 0.8, so Elements(0) is the current scale.
    ''' </summary>
    Private viewMatrix As New Matrix
    ''' <summary>
    ''' The picture model being shown, replaced each time LoadDiagram runs. ResizeCanvas is the only
    ''' method that tests it for Nothing.
    ''' </summary>
    Private mPicture As Picture_Interface
    ''' <summary>
    ''' In drawing coordinates when MouseDown hit an element, in raw canvas pixels when it starts a
    ''' pan; MouseMove reads it only in the pan case.
    ''' </summary>
    Private mStartPoint As Point
    ''' <summary>
    ''' Pointer position in drawing coordinates during an element drag and at its drop.
    ''' </summary>
    Private mCurrentPoint As Point
    ''' <summary>
    ''' Goes true on the first left-button move while an element is held, and back to false on every
    ''' MouseUp; Paint draws the outline only while it is true.
    ''' </summary>
    Dim isMoving As Boolean = False
    ''' <summary>
    ''' The element grabbed by the last left MouseDown. Nothing makes a left drag pan the panel
    ''' instead of moving an element.
    ''' </summary>
    Private mCutObject As EntityItem
    ''' <summary>
    ''' Drag outline as left, top, width, height in the coordinates TransformPoint returns;
    ''' OutlineDataRect fills indices 0 to 3, which Paint reads.
    ''' </summary>
    Private rect(4) As Integer

    ''' <summary>
    ''' A failure in LoadDiagram is shown in a message box rather than thrown, so the form is still
    ''' created with whatever mPicture holds at that point.
    ''' </summary>
    Public Sub New(ByRef parentNode As TreeNode, ByRef childrenNodes As TreeNodeCollection, ByVal entityType As String, ByVal diagramType As String, ByVal writePerms As Boolean, ByVal diagramLock As DiagramLock)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _children = parentNode.Nodes
        _parentNode = parentNode
        _entityType = entityType
        _diagramSchema = diagramType
        _writePerm = writePerms
        _DiagramLock = diagramLock

        ' Starts at scale 1, so drawing and pixel coordinates coincide until the first zoom step.
        viewMatrix.Reset()
        Me.Text = parentNode.Text
        ' Initial size only. ResizeCanvas inside LoadDiagram then fits the canvas to the drawing,
        ' and the checks after it keep the canvas at least as large as the panel.
        picCanvas.Size = Panel1.Size

        Try
            LoadDiagram()

        Catch ex As Exception
            ' Joins the messages of the exception and each inner exception with no separator; the
            ' other handlers report errors the same way.
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error loading diagram: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds mPicture in a fixed order. It chooses or creates the picture, collects the child
    ''' entities and the entities they connect to, and prunes stale boxes. It then rebuilds
    ''' connections, adds missing boxes, merges nested numbers and sizes the canvas. It is called
    ''' from the constructor, Refresh, Reset and both show toggles.
    ''' </summary>
    Private Sub LoadDiagram()

        ' Advances by each new box's square while a new picture is laid out; boxes added later in
        ' this method are placed at the value reached there, without advancing it.
        Dim xCoord As Integer = 0
        ' Every box this method places shares this y, so a freshly built diagram is one horizontal
        ' row across the middle of the canvas; the division result is rounded to an Integer.
        Dim yCoord As Integer = picCanvas.Height / 2
        Dim newEntity As PicEntity
        Dim parent As Entity
        Dim childEntity As Entity
        Dim drawForConnectedTo As Entity
        Dim childConnectedTo As List(Of Entity)
        Dim drawingEntities As New List(Of Entity)
        Dim drawingConnectedTo As New List(Of Entity)
        Dim drawingConnects As Entity
        Dim childConnector As List(Of Entity)
        Dim entityReference As New Dictionary(Of String, Object)
        Dim elementExists As Boolean = False

        Label1.Text = parentNode.Text


        ' ****Check for diagram for Parent Entity****
        Try

            ' ****Get Reference to the Parent Entity from the Database****
            parent = Main.frm.GetCurrentObject(parentNode)

            If parent.hasDiagram("Interfaces") Then
                mPicture = Picture_Interface.LoadPictureBinary(parent, "Interfaces")
            Else
                mPicture = New Picture_Interface(Me.Height, Me.Width, entityType, "Interfaces")
                If children.Count > 0 Then
                    For Each child As TreeNode In children
                        ' With three children and a square of 100, the boxes start at x 0, 100 and
                        ' 200. The node's text becomes the label, and its tag becomes the nodeTag
                        ' that later steps match against database IDs.
                        newEntity = New PicEntity(mPicture.firstBranch, xCoord, yCoord, entityType, child.Text, CStr(child.Tag), "Interfaces")
                        mPicture.Add(newEntity)
                        xCoord += newEntity.square
                    Next
                End If
            End If

            ' A snapshot taken before pruning; the loops below take a fresh one after the
            ' deletions and after each added box.
            Dim picElmList = mPicture.GetEntityList()

            ' ****Get references to all the Parent object's children****
            For Each child As TreeNode In children
                ' The dictionary is reused for every child, so the Clear below is needed;
                ' otherwise a second Add of "ID" would throw on the duplicate key.
                entityReference.Add("ID", child.Tag)
                entityReference.Add("entityType", entityType)
                ' Each child is rebuilt from the database by ID and type over the selected
                ' project's connection, so the names and numbers set on the boxes below come from
                ' the database, not the tree text.
                childEntity = New Entity(entityReference, Main.frmProjectSelect.projectName.cnString)

                ' ****Load Entity properties from the DB****'
                childEntity.RefreshProperties()

                'Add this child entity to list of drawable graphical objects
                drawingEntities.Add(childEntity)
                childEntity = Nothing
                entityReference.Clear()
            Next

            ' Two hops. Each child's "Connected To" entities are intermediate entities, and their
            ' "Connects" entities are the far ends. A far end that is itself a child is left out,
            ' as it is already drawn.
            For Each drawn As Entity In drawingEntities

                ' ****Get the list of objects that drawn connects to****
                childConnectedTo = drawn.GetChildren("Connected To", False)

                For Each connectedInterface As Entity In childConnectedTo
                    ' ****Get the list of objects that these connects to
                    ' ****Assuming that 'Connected To' does NOT need to connect to 'Connects To
                    childConnector = connectedInterface.GetChildren("Connects", False)

                    For Each drawingConnects In childConnector
                        If Not drawingEntities.Contains(drawingConnects) Then
                            drawingConnectedTo.Add(drawingConnects)
                        End If
                    Next
                    childConnector.Clear()
                Next

                childConnectedTo.Clear()

            Next

            ' ****Now, we need to loop through all the drawing objects
            ' ****and get a reference to their children which comprise them
            ' ****If we find a reference, we add the entities unique to Interfaces
            For Each itm As Entity In drawingEntities
                ' Also collects far ends reached from the parts each child comprises, together
                ' with those parts. drawingConnectedTo is passed as the reference list, so
                ' entities already in it are not returned again.
                drawingConnectedTo.AddRange(GetPassThroughObjects(itm, itm.properties("Number"), drawingConnectedTo))
            Next

            ' ****Test to see if the Interface Entity is in the database****
            For Each itm As EntityItem In picElmList
                ' ****Find out if the Entity refers to a Database Entity****
                For Each drawForConnectedTo In drawingEntities
                    ' A picture element survives only if its nodeTag equals the ID of a child or
                    ' of a collected far end. On a match, its name and number are refreshed from
                    ' the database; elements matching neither list are deleted below.
                    If CType(itm.Value, PicEntity).nodeTag = drawForConnectedTo.properties("ID") Then
                        elementExists = True
                        itm.Value.name = CType(drawForConnectedTo.properties("Name"), String)
                        itm.Value.number = CType(drawForConnectedTo.properties("Number"), String)
                        Exit For
                    End If
                Next
                For Each drawForConnectedTo In drawingConnectedTo
                    If CType(itm.Value, PicEntity).nodeTag = drawForConnectedTo.properties("ID") Then
                        elementExists = True
                        itm.Value.name = CType(drawForConnectedTo.properties("Name"), String)
                        itm.Value.number = CType(drawForConnectedTo.properties("Number"), String)
                        Exit For
                    End If
                Next
                If Not elementExists Then
                    mPicture.Delete(itm)
                End If
                ' Reset for the next element; without it, one match would keep every later
                ' element.
                elementExists = False
            Next


            ' ****Rebuild the connections between the entities on the diagram****
            mPicture.connections.Clear()
            ' Taken after pruning, so connections are rebuilt only for elements that survived.
            picElmList = mPicture.GetEntityList()
            For Each itm As EntityItem In picElmList
                mPicture.PopulateConnections(itm.Value)
            Next


            ' ****Check that all the entities in the database are actually on the diagram;if not,add them****'
            For Each drawForConnectedTo In drawingEntities
                ' Adds a box for each child entity that has no element yet, labelled "Number:
                ' Name" and placed at the shared xCoord and yCoord. The list is refreshed after
                ' each addition, so the next check sees the new box.
                For Each itm As EntityItem In picElmList
                    If CType(itm.Value, PicEntity).nodeTag = drawForConnectedTo.properties("ID") Then
                        elementExists = True
                        Exit For
                    End If
                Next
                If Not elementExists Then
                    newEntity = New PicEntity(mPicture.elements.branchID, xCoord, yCoord, entityType, CStr(drawForConnectedTo.properties("Number") & ": " & drawForConnectedTo.properties("Name")), CType(drawForConnectedTo.properties("ID"), String), "Interfaces")
                    mPicture.Add(newEntity)
                    picElmList = mPicture.GetEntityList()
                End If
                elementExists = False
            Next

            ' ****Add the connected entities that are missing from the diagram****
            For Each drawForConnectedTo In drawingConnectedTo
                ' The same check for the far-end entities, whose new boxes are filled white.
                For Each itm As EntityItem In picElmList
                    If CType(itm.Value, PicEntity).nodeTag = drawForConnectedTo.properties("ID") Then
                        elementExists = True
                        Exit For
                    End If
                Next
                If Not elementExists Then
                    newEntity = New PicEntity(mPicture.firstBranch, xCoord, yCoord, entityType, CStr(drawForConnectedTo.properties("Number") & ": " & drawForConnectedTo.properties("Name")), CType(drawForConnectedTo.properties("ID"), String), "Interfaces")
                    newEntity.FillColor = Color.White
                    mPicture.Add(newEntity)
                    picElmList = mPicture.GetEntityList()
                End If
                elementExists = False
            Next


            ' Merges far ends whose dotted numbers are ancestors or descendants of a child's
            ' number into that child's box.
            Dim sameNum As Boolean = False
            Dim numberCmpr1() As String
            Dim numberCmpr2() As String
            Dim childBox As PicEntity
            Dim connectedBox As PicEntity
            ' Each far end is compared with every child segment by segment over the shorter
            ' number. sameNum stays true only when all those segments match and the lengths
            ' differ.
            For Each drawForConnects As Entity In drawingConnectedTo

                numberCmpr1 = Split(CType(drawForConnects.properties("Number"), String), ".")

                'Draw all ancestors not same as todrawu as invisible
                '(who were introduced only to take care of connectable relationship chain useful for Navigating upwards)
                For Each drawn As Entity In drawingEntities

                    numberCmpr2 = Split(CType(drawn.properties("Number"), String), ".")
                    sameNum = True

                    'Check if the two numbers are DIFFERent...This is important 
                    'for connectable relationships of same number(likely from same entity/same revision
                    If numberCmpr1.Length > numberCmpr2.Length Then
                        ' Example: far end "1.2.3" against child "1.2" compares "1" with "1" and
                        ' "2" with "2", so sameNum stays true. Against child "1.4" the second
                        ' segment differs, and it becomes false.
                        For iii As Integer = 0 To numberCmpr2.Length - 1
                            If numberCmpr2(iii) <> numberCmpr1(iii) Then
                                sameNum = False
                            End If
                        Next iii

                    ElseIf numberCmpr1.Length < numberCmpr2.Length Then
                        For iii As Integer = 0 To numberCmpr1.Length - 1
                            If numberCmpr1(iii) <> numberCmpr2(iii) Then
                                sameNum = False
                            End If
                        Next iii

                    Else
                        ' Numbers of equal length never merge, even when identical, so such a far
                        ' end keeps its own box here.
                        sameNum = False

                    End If

                    If sameNum Then
                        ' Looks up the child's box by its numeric ID. The connection endpoints
                        ' that referred to the far end are moved onto it before the far end's box
                        ' is deleted, so those lines now end at the child.
                        childBox = mPicture.GetEntity(CInt(drawn.properties("ID")))

                        'First change Connector to the parents who would be actually on diagram
                        'otherwise they would remain marked undefined...please see RepairUndefinedRelations 
                        'in the subsequent steps
                        For Each con As PicConnection In mPicture.connections
                            If con.con.endpoint1 IsNot Nothing AndAlso con.con.endpoint1.nodeTag = drawForConnects.properties("ID") Then
                                con.con.endpoint1 = childBox
                            End If
                            If con.con.endpoint2 IsNot Nothing AndAlso con.con.endpoint2.nodeTag = drawForConnects.properties("ID") Then
                                con.con.endpoint2 = childBox
                            End If
                        Next
                        ' The far end may have no box left, for example when an earlier matching
                        ' child already removed it; the test skips the delete then.
                        connectedBox = mPicture.GetEntity(CInt(drawForConnects.properties("ID")))
                        If connectedBox IsNot Nothing Then
                            mPicture.Delete(New EntityItem(connectedBox))
                        End If
                    End If
                    numberCmpr2 = Nothing
                Next
                numberCmpr1 = Nothing
            Next

            ' Runs once all connections have their final endpoints.
            mPicture.ChkDoubleLines()
            ' Brings the menu tick in line with the flag held by the loaded picture.
            ShowUIDToolStripMenuItem.Checked = mPicture.showUID
            ' The two checks below then grow the canvas to at least the panel's size in each
            ' direction, the same rule Diagram_Interface_Resize applies.
            Call ResizeCanvas()

            If picCanvas.ClientSize.Height < Panel1.Height Then
                picCanvas.ClientSize = New Size(picCanvas.ClientSize.Width, Panel1.Height)
            End If
            If picCanvas.ClientSize.Width < Panel1.Width Then
                picCanvas.ClientSize = New Size(Panel1.Width, picCanvas.ClientSize.Height)
            End If

        Catch e As System.Exception
            ' Rethrown to the caller, whose handler turns it into a message box.
            Throw e

        End Try

    End Sub

    ''' <summary>
    ''' Works depth first over "Comprises" and collects from every part below ent. Unless ent
    ''' carries startNum itself, it then follows ent's "Connected To" and "Connects" links. A target
    ''' that is neither within nor above startNum's numbering is returned with the entity it was
    ''' reached from, skipping any already in refLst or this call's list. Example: with startNum
    ''' "1.2", part "1.2.1" linked to "3.4" returns "3.4" and "1.2.1".
    ''' </summary>
    Private Function GetPassThroughObjects(ByVal ent As Entity, ByVal startNum As String, ByVal refLst As List(Of Entity)) As List(Of Entity)

        Dim parts As List(Of Entity)
        Dim addList As New List(Of Entity)
        Dim startChildren As List(Of Entity)
        Dim linksChildren As List(Of Entity)

        Try
            'Descend recursively into children
            parts = ent.GetChildren("Comprises", False)
            ' An entity with no parts ends the descent here.
            If parts.Count > 0 Then
                For Each itm As Entity In parts
                    addList.AddRange(GetPassThroughObjects(itm, startNum, refLst))
                Next
            End If

            ' The top call passes the child itself with its own number, so its direct links,
            ' already gathered in LoadDiagram's first pass, are skipped; any part that has the
            ' same number is skipped too.
            If Not ent.properties("Number") = startNum Then
                startChildren = ent.GetChildren("Connected To", False)
                For Each connectedInterface As Entity In startChildren
                    linksChildren = connectedInterface.GetChildren("Connects", False)
                    For Each connectedEntity As Entity In linksChildren
                        ' The prefix test is made on whole segments. With startNum "1.2", the
                        ' targets "1.2.5", "1" and "1.2" are skipped, but "1.23" is not.
                        If (connectedEntity.properties("Number") & ".").StartsWith(startNum & ".") Or (startNum & ".").StartsWith(connectedEntity.properties("Number") & ".") Then
                            'Skip
                        Else
                            ' Both tests run for every target, so a part linked to several outside
                            ' targets is still added once.
                            If Not refLst.Contains(connectedEntity) And Not addList.Contains(connectedEntity) Then
                                addList.Add(connectedEntity)
                            End If
                            If Not refLst.Contains(ent) And Not addList.Contains(ent) Then
                                addList.Add(ent)
                            End If
                        End If
                    Next
                    linksChildren.Clear()
                Next
                startChildren.Clear()
            End If

            Return addList

        Catch ex As System.Exception
            Throw ex

        End Try

    End Function

    Private Sub picCanvas_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picCanvas.Paint

        Try

            ' The picture draws itself through viewMatrix. The drag outline is drawn on top only while a
            ' move is in progress.
            mPicture.Draw(e.Graphics, viewMatrix)

            ' rect is filled by OutlineDataRect from MouseMove and drawn on the Graphics after the
            ' picture.
            If isMoving Then
                Using pen1 As New Pen(Brushes.Black)
                    e.Graphics.DrawRectangle(pen1, New Rectangle(rect(0), rect(1), rect(2), rect(3)))
                End Using
            End If


        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error drawing picture: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub InterfaceDiagram_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim parent As Entity = Nothing

        'Save the diagram to the database
        Try
            parent = Main.frm.GetCurrentObject(parentNode)
            ' The wheel handler resizes a selected entity instead of zooming, so nothing is left
            ' selected for the zoom steps below, not even an element lying at the origin.
            mPicture.SelectObjectAt(0, 0)
            ' Both the element's own IsSelected flag and the picture's reference are cleared.
            If mPicture.SelectedElement IsNot Nothing Then mPicture.SelectedElement.Value.IsSelected = False : mPicture.SelectedElement = Nothing
            If writePerm Then
                ' Hiding the form first keeps the zoomed canvas below off the screen.
                Me.Visible = False
                Call ResizeCanvas() 'Make sure the canvas size is correct before capture image in case window is being displayed.
                ' Delta 120 selects the zoom-in case of the wheel handler, which reads only Delta.
                Dim arg As New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, 120)
                ' Four zoom steps make the view up to 1.25^4 ≈ 2.44 times larger, within the 3.4
                ' limit. Only viewMatrix and the canvas change, not the element coordinates held in
                ' mPicture, so the enlargement affects the captured JPEG.
                For ij As Integer = 0 To 3
                    Call picCanvas_MouseWheel(sender, arg)
                Next
                ' The stored picture is keyed by the parent entity and the "Interfaces" name, the
                ' same pair LoadDiagram checks with hasDiagram.
                mPicture.SavePictureBinary(parent, "Interfaces")
            End If
        Catch
            MessageBox.Show("Error saving diagram to database.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            If writePerm Then
                Using img As Bitmap = GetControlImage(picCanvas)
                    ' The file goes to the diagram folder from preferences and is named from the
                    ' table name, picture type, "Fig" and the parent's number. With values T, P
                    ' and 1.2 that is TPFig1.2.jpg.
                    img.Save(IO.Path.Combine(Main.frm.prefs.diagramPath, parent.tablename + mPicture.pictureType + "Fig" & parent.properties("Number") & ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            End If
        Catch
            MessageBox.Show("Error saving diagram images." & vbCrLf & "Check in 'Edit | Preferences' that you are saving the diagrams to a writeable directory.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            ' Runs whatever the outcome of the saves above, and any error here is ignored.
            _DiagramLock.Locked = False

        Catch Ex As Exception
            'Do Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Renders the control into a new bitmap of the control's full size; the caller owns the
    ''' returned bitmap.
    ''' </summary>
    Private Function GetControlImage(ByVal ctl As Control) As Bitmap

        Dim objBmp As Bitmap = New Bitmap(ctl.Width, ctl.Height)

        Try

            ctl.DrawToBitmap(objBmp, New Rectangle(0, 0, ctl.Width, ctl.Height))
            Return objBmp

        Catch ex As System.Exception

            Throw ex

        End Try

    End Function


    Private Sub ExportAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportAsToolStripMenuItem.Click

        Try

            If SaveImageFileDialog.ShowDialog() = DialogResult.OK Then
                Dim argIn As New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, 120)
                Dim argOut As New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, -120)
                Dim steps As Integer = 0
                ' The view is zoomed in for a larger bitmap and then zoomed back out by the steps
                ' the wheel handler took, also when the save fails. Nothing is left selected, as
                ' the wheel would resize a selected entity instead of zooming.
                If mPicture.SelectedElement IsNot Nothing Then mPicture.SelectedElement.Value.IsSelected = False : mPicture.SelectedElement = Nothing
                For ij As Integer = 0 To 3
                    ' A step is counted only if the scale really changed, because the wheel
                    ' handler refuses steps past its limits. From 2.44, the first two steps reach
                    ' 3.05 and 3.81 and the last two are refused, so steps is 2 and two zoom-outs
                    ' follow.
                    Dim scale As Single = viewMatrix.Elements(0)
                    Call picCanvas_MouseWheel(sender, argIn)
                    If viewMatrix.Elements(0) <> scale Then steps += 1
                Next
                Try
                    Using img As Bitmap = GetControlImage(picCanvas)
                        img.Save(SaveImageFileDialog.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                    End Using
                Finally
                    ' Runs after the save even when the save throws, undoing the counted steps at
                    ' 0.8 each; the scale returns to its earlier value up to floating-point
                    ' rounding.
                    For ij As Integer = 1 To steps
                        Call picCanvas_MouseWheel(sender, argOut)
                    Next
                End Try
            End If

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error exporting picture: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub AddNewEntityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewEntityToolStripMenuItem.Click

        Try
            If writePerm Then
                AddNewEntity()
            End If
        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding object: " & errStr, MsgBoxStyle.Critical)
        End Try


    End Sub

    ''' <summary>
    ''' Asks the user for a new child entity and creates it in the database through the main form.
    ''' It then adds the entity's box to the picture and its node to the tree.
    ''' </summary>
    Private Sub AddNewEntity()

        Dim entityReference As New Dictionary(Of String, Object)
        Dim createDialog As New CreateNewEntity
        Dim strNumbers() As String
        Dim curItem As PicEntity
        Dim parentNo As String
        Dim childNo As String

        Try

            ' The parent's number is the node text before the first colon. With text "1.2:
            ' Example" and GetNextNumber returning "4", the new number is "1.2.4".
            strNumbers = parentNode.Text.Split(":"c)
            parentNo = strNumbers(0)
            childNo = mPicture.GetNextNumber()
            entityReference.Add("Number", parentNo & "." & childNo)
            entityReference.Add("entityType", entityType)
            ' The label built below reads Name from this dictionary, so on OK the dialog has added
            ' it next to the prefilled Number and type.
            If createDialog.ShowDialog(entityReference) = Windows.Forms.DialogResult.OK Then
                ' The ID is stored in the dictionary before the box is built, which takes it as
                ' its nodeTag.
                entityReference.Add("ID", Main.frm.CreateListItemFromDiagram(entityReference, CType(parentNode.Tag, String)))
                If entityReference("ID") = 0 Then Exit Sub ' creation failed and was reported
                ' New boxes start at the drawing origin in the first branch and are labelled
                ' "Number:Name".
                curItem = New PicEntity(mPicture.firstBranch, 0, 0, entityType, CStr(entityReference("Number") & ":" & entityReference("Name")), CType(entityReference("ID"), String), "Interfaces")
                mPicture.Add(curItem)
                picCanvas.Invalidate()
                Call Main.frm.AddNodeFromDiagram(parentNode, entityReference)
            End If

        Catch ex As System.Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error adding object: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub DeleteEntityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteEntityToolStripMenuItem.Click

        Try
            If writePerm Then
                DeleteEntity()
            End If
        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error deleting object: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub DeleteEntity()

        Try
            If mPicture.SelectedElement IsNot Nothing Then
                ' Only entity boxes reach the database: the tree node whose tag matches the box is
                ' handed to the main form's delete.
                If mPicture.SelectedElement.Value.picElmType = "Entity" Then
                    For Each itm As TreeNode In children
                        If itm.Tag = CType(mPicture.SelectedElement.Value, PicEntity).nodeTag Then
                            Main.frm.DeleteEntity(itm)
                            'Call RemovePictureElement from diagram....
                            If Not children.Contains(itm) Then Call mPicture.Delete(mPicture.SelectedElement) ' kept after Cancel
                            Exit For
                        End If
                    Next
                ElseIf mPicture.SelectedElement.Value.picElmType = "OR" Then
                    Call mPicture.Delete(mPicture.SelectedElement)
                ElseIf mPicture.SelectedElement.Value.picElmType = "Line" And mPicture.SelectedElement.NextItem IsNot Nothing Then
                    ' "OR" elements are removed outright, and lines only when their item has a
                    ' NextItem; other element types are left as they are.
                    Call mPicture.Delete(mPicture.SelectedElement)
                End If
                picCanvas.Invalidate()
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub SaveTheDiagramNowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTheDiagramNowToolStripMenuItem.Click

        Try
            If writePerm Then
                SaveDiagram()
            End If
        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error saving diagram: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub SaveDiagram()

        Dim ent As Entity

        Try
            If writePerm Then
                ent = Main.frm.GetCurrentObject(parentNode)
                ' The picture's selection is dropped before saving; the element's own IsSelected
                ' flag is not changed here.
                mPicture.SelectedElement = Nothing
                mPicture.SavePictureBinary(ent, "Interfaces")
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    Private Sub RefreshDiagramToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshDiagramToolStripMenuItem.Click

        Try
            ' Saving first keeps moves and colour changes, because LoadDiagram rebuilds from the
            ' stored picture. SaveDiagram does nothing without write permission, and the reload
            ' then starts from the last stored picture.
            Call SaveDiagram()
            mPicture = Nothing
            Call LoadDiagram()
            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error refreshing diagram: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ResetDiagramToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetDiagramToolStripMenuItem.Click

        Dim ent As Entity

        Try

            If writePerm Then

                If MsgBox("Warning! This will revert the diagram to the initial linear sequence.  " + _
                          "Are you sure you wish to proceed?", MsgBoxStyle.OkCancel, "Reset Diagram") = MsgBoxResult.Ok Then
                    ent = Main.frm.GetCurrentObject(parentNode)
                    ' With the stored picture gone, LoadDiagram below takes its new-picture branch
                    ' and lays the children out in one row again.
                    mPicture.RemovePictureBinary(ent, "Interfaces")
                    mPicture = Nothing
                    LoadDiagram()
                    picCanvas.Invalidate()
                End If
            End If

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error resetting diagram: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub picCanvas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseDown

        Try
            lblMouse.Text = "X: " + CStr(e.X) + "   Y: " + CStr(e.Y)

            ' The right button gets no handling here.
            If e.Button = Windows.Forms.MouseButtons.Right Then
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                ' Hit-testing works in drawing coordinates, so the pixel position is first mapped
                ' back through the inverse of viewMatrix.
                mStartPoint = TransformPoint(e.X, e.Y)
                mPicture.SelectObjectAt(mStartPoint.X, mStartPoint.Y)
                If mPicture.SelectedElement IsNot Nothing Then
                    ' The wait cursor stays until MouseUp restores the default.
                    mCutObject = mPicture.SelectedElement
                    Me.Cursor = Cursors.WaitCursor
                Else
                    ' Panning works in raw canvas pixels, so the untransformed position replaces
                    ' the transformed one. An element from an earlier click without a drag is
                    ' dropped, so the drag pans instead of moving it.
                    mCutObject = Nothing
                    mStartPoint = New Point(e.X, e.Y)
                End If
            End If
            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse down: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub OutlineDataRect(ByVal curX As Integer, ByVal curY As Integer, ByVal width As Integer, ByVal height As Integer)

        Try
            rect(0) = curX
            rect(1) = curY

            rect(2) = width
            rect(3) = height

            picCanvas.Invalidate()

        Catch ex As System.Exception
            Throw ex
        End Try

    End Sub

    Private Sub picCanvas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseMove

        Try
            lblMouse.Text = "X: " + CStr(e.X) + "   Y: " + CStr(e.Y)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The outline is centred on the pointer with the element's rectangle size. At
                ' pointer (300, 200) with width 120 and height 60, it starts at (240, 170).
                If mCutObject IsNot Nothing Then

                    isMoving = True

                    mCurrentPoint = TransformPoint(e.X, e.Y)

                    Dim rectWidth As Integer = mCutObject.Value.rectangleWidth
                    Dim rectHeight As Integer = mCutObject.Value.rectangleHeight

                    OutlineDataRect(CInt(mCurrentPoint.X - (rectWidth / 2)), CInt(mCurrentPoint.Y - (rectHeight / 2)), mCutObject.Value.rectangleWidth, mCutObject.Value.rectangleHeight)

                Else
                    Dim dx As Integer
                    Dim dy As Integer

                    ' AutoScrollPosition reads back negative offsets but takes positive ones, so
                    ' subtracting it adds dx to the current scroll. With the panel scrolled 50
                    ' across and dx 10, the new offset is 60.
                    dx = mStartPoint.X - e.X
                    dy = mStartPoint.Y - e.Y

                    Panel1.AutoScrollPosition = New Point(dx - Panel1.AutoScrollPosition.X, dy - Panel1.AutoScrollPosition.Y)

                End If

            End If
        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse move: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub picCanvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseUp

        Try
            lblMouse.Text = "X: " + CStr(e.X) + "   Y: " + CStr(e.Y)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Only a real drag moves the element. A click without movement leaves it selected,
                ' which lets the wheel handler resize it.
                If isMoving Then
                    mCurrentPoint = TransformPoint(e.X, e.Y)

                    ' The drop centres the element's square on the pointer: pointer (300, 200)
                    ' with square 100 gives X1 250 and Y1 150.
                    mCutObject.Value.X1 = CInt(mCurrentPoint.X - (mCutObject.Value.square / 2))
                    mCutObject.Value.Y1 = CInt(mCurrentPoint.Y - (mCutObject.Value.square / 2))

                    mCutObject.Value.IsSelected = False

                    mCutObject = Nothing
                    mPicture.SelectedElement = Nothing
                End If
            End If
            ' Cleared for every button, so Paint stops drawing the outline after any release.
            isMoving = False

            Me.Cursor = Cursors.Default

            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse up: " & errStr, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Converts a canvas pixel position to drawing coordinates by inverting a copy of viewMatrix, leaving viewMatrix
    ''' itself unchanged. At scale 1.25, pixel (250, 125) maps to (200, 100). If inversion fails,
    ''' (0, 0) is returned.
    ''' </summary>
    Private Function TransformPoint(ByVal Xpt As Integer, ByVal Ypt As Integer) As Point

        'Point to be transformed
        Dim mpt(0) As Point
        mpt(0) = New Point(Xpt, Ypt)
        'Copy the Transformation Matrix
        Dim inverseMatrix As Matrix = viewMatrix.Clone
        Dim ptNew As Point

        Try
            'Invert the copied matrix
            inverseMatrix.Invert()
            'Apply the inverted transform to the points contained in the data array
            'The result is contained in the array named mpt passed as the reference 
            'parameter 
            inverseMatrix.TransformPoints(mpt)

            ptNew = New Point(mpt(0).X, mpt(0).Y)


        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error transforming point: " & errStr, MsgBoxStyle.Critical)
        End Try
        ' The copy is disposed after the try, whether or not inversion succeeded.
        inverseMatrix.Dispose()

        Return ptNew

    End Function

    ''' <summary>
    ''' Handles Panel1's wheel and is also called with constructed events by the zoom menu items,
    ''' key shortcuts, export and closing. With an entity selected it resizes that entity, and with
    ''' nothing selected it zooms. With another element type selected it only repaints.
    ''' </summary>
    Private Sub picCanvas_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseWheel

        Dim scale As Decimal = 0
        Dim resizeStep As Decimal = 0.05D
        Dim eWidth As Integer
        Dim eHeight As Integer
        Dim eSquare As Integer

        Try
            If mPicture.SelectedElement IsNot Nothing Then
                If mPicture.SelectedElement.Value.picElmType = "Entity" Then
                    ' Each step is 5% of the current size, rounded; width 200, height 100 and
                    ' square 100 change by 10, 5 and 5.
                    eWidth = CInt(mPicture.SelectedElement.Value.rectangleWidth * resizeStep)
                    eHeight = CInt(mPicture.SelectedElement.Value.rectangleHeight * resizeStep)
                    eSquare = CInt(mPicture.SelectedElement.Value.square * resizeStep)

                    If e.Delta < 0 Then
                        eWidth = -eWidth
                        eHeight = -eHeight
                        eSquare = -eSquare
                    End If

                    mPicture.SelectedElement.Value.rectangleWidth += eWidth
                    mPicture.SelectedElement.Value.rectangleHeight += eHeight
                    mPicture.SelectedElement.Value.square += eSquare
                    ' Shifting X1 and Y1 by half the square change keeps the square centred.
                    ' CInt(5 / 2) rounds 2.5 to 2, so the shift is 2 units.
                    mPicture.SelectedElement.Value.X1 -= CInt(eSquare / 2)
                    mPicture.SelectedElement.Value.Y1 -= CInt(eSquare / 2)
                End If
            Else
                ' viewMatrix.Elements(0) is the horizontal scale of the view matrix. Between 0.3 and 3.4
                ' both directions are allowed, below 0.3 only zooming in, above 3.4 only zooming
                ' out. Starting from 1.0, five zoom-ins give 3.05, a sixth gives 3.81, and a
                ' seventh is refused.
                If (viewMatrix.Elements(0) > 0.3 And viewMatrix.Elements(0) < 3.4) Or (viewMatrix.Elements(0) < 0.3 And e.Delta > 0) Or (viewMatrix.Elements(0) > 3.4 And e.Delta < 0) Then

                    ' A positive delta zooms in by 1.25, and any other delta, zero included, zooms
                    ' out by 0.8. A scale of exactly 0.3 or 3.4 fails every test above, so no step
                    ' is taken from there.
                    If e.Delta > 0 Then
                        scale = 1.25D
                    Else
                        scale = 0.8D
                    End If

                    ' Appending the scale enlarges everything already in viewMatrix. Paint and
                    ' TransformPoint both read viewMatrix, so drawing and hit-testing stay in step.
                    viewMatrix.Scale(CSng(scale), CSng(scale), MatrixOrder.Append)
                    ' picCanvas.Scale multiplies the control's size and location by the same
                    ' factor, so the canvas grows with the view; the location is then pinned back
                    ' to the panel's origin.
                    picCanvas.Scale(New SizeF(CSng(scale), CSng(scale)))
                    picCanvas.Location = New Point(0, 0)
                End If
            End If

            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse wheel: " & errStr, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Fits the canvas to the drawing. The picture's extreme points come back in pt, the picture is
    ''' shifted by pt(0) and pt(1), and the canvas is sized from the far corner. The size assignment
    ''' is the last step, so a failure before it leaves the canvas size unchanged and only shows a
    ''' notice.
    ''' </summary>
    Private Sub ResizeCanvas()

        Dim pt(5) As Integer
        Dim farCorner As PointF()

        Try

            ' mPicture is Nothing when a reload fails after Refresh or Reset has cleared it.
            If mPicture IsNot Nothing Then

                mPicture.GetExtremePoints(pt, mPicture.elements)
                mPicture.ShiftX(pt(0))
                mPicture.ShiftY(pt(1))
                picCanvas.Invalidate()
                ' The far corner is computed in drawing units and passed through viewMatrix, so the canvas
                ' size follows the zoom. For example, a corner at (800, 600) at scale 1.25 gives a
                ' 1000 x 750 canvas.
                farCorner = New PointF() {New PointF(CSng(pt(2) + pt(4) - pt(0)), CSng(pt(3) + pt(5) - pt(1)))}
                viewMatrix.TransformPoints(farCorner)
                picCanvas.Size = New Size(CInt(farCorner(0).X), CInt(farCorner(0).Y))

            End If
        Catch ex As Exception
            MsgBox("Error resizing the canvas. Try refreshing the diagram.", MsgBoxStyle.Information, "Canvas Error")
        End Try
    End Sub

    Private Sub picCanvas_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCanvas.MouseEnter

        ' Wheel events are handled on Panel1, so the panel takes the focus as soon as the pointer
        ' enters the canvas.
        Panel1.Select()

    End Sub

    Private Sub SelectFillColourToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFillColour.Click

        Dim res As DialogResult

        Try
            If mPicture.SelectedElement IsNot Nothing Then
                ' The context menu is closed before the modal colour dialog opens.
                ContextMenuStrip1.Hide()
                res = dlgFillColor.ShowDialog()
                If res = Windows.Forms.DialogResult.OK Then
                    mPicture.SelectedElement.Value.FillColor = dlgFillColor.Color

                    picCanvas.Invalidate()
                End If
            Else
                MsgBox("You must select an element in order to change a colour.", MsgBoxStyle.Exclamation, "Selection error")
            End If

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error selecting fill colour: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub SelectTextColourToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectTextColour.Click

        Dim res As DialogResult

        Try
            If mPicture.SelectedElement IsNot Nothing Then
                ContextMenuStrip1.Hide()
                ' The same colour dialog serves fill and text colour, so it opens on whichever
                ' colour was chosen last.
                res = dlgFillColor.ShowDialog()
                If res = Windows.Forms.DialogResult.OK Then
                    mPicture.SelectedElement.Value.text_colour = dlgFillColor.Color

                    picCanvas.Invalidate()
                End If
            Else
                MsgBox("You must select an element in order to change a colour.", MsgBoxStyle.Exclamation, "Selection error")
            End If

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error selecting text colour: " & errStr, MsgBoxStyle.Critical)
        End Try


    End Sub

    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click

        Try
            ' Fits the canvas to the drawing before capture; the resize handler afterwards
            ' restores the panel-size minimum.
            ResizeCanvas()
            Clipboard.SetImage(GetControlImage(picCanvas))
            Call Diagram_Interface_Resize(sender, e)

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error copying to clipboard: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ShowUIDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowUIDToolStripMenuItem.Click

        Try
            ' The flag lives in the picture, which LoadDiagram reads back into the menu tick; only
            ' a repaint is needed to show the change.
            mPicture.showUID = Not mPicture.showUID

            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error showing UID: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ShowInterfacesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowInterfacesToolStripMenuItem.Click

        Try
            If ShowInterfacesToolStripMenuItem.Checked Then
                mPicture.showInterfaces = True
            Else
                mPicture.showInterfaces = False
            End If
            ' Saving before the reload puts the new flag into the stored picture that LoadDiagram
            ' reads; the diagram is rebuilt, not only repainted.
            Call SaveDiagram()
            Call LoadDiagram()
            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error showing Interfaces: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ShowLinksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLinksToolStripMenuItem.Click

        Try
            If ShowLinksToolStripMenuItem.Checked Then
                mPicture.showLinks = True
            Else
                mPicture.showLinks = False
            End If
            Call SaveDiagram()
            Call LoadDiagram()
            picCanvas.Invalidate()

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error showing Links: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ZoomInToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInToolStripMenuItem.Click

        Dim arg As New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, 120)

        Try
            Call picCanvas_MouseWheel(sender, arg)

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming in: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOutToolStripMenuItem.Click

        Dim arg As New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, -120)

        Try
            Call picCanvas_MouseWheel(sender, arg)

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming out: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub Diagram_Interface_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim arg As MouseEventArgs

        Try

            ' Ctrl+Z zooms in and Ctrl+A zooms out through the wheel handler, so with an entity
            ' selected they resize it instead.
            If e.KeyCode = Keys.Z AndAlso e.Control Then
                arg = New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, 120)
                Call picCanvas_MouseWheel(sender, arg)
            ElseIf e.KeyCode = Keys.A AndAlso e.Control Then
                arg = New MouseEventArgs(MouseButtons.Middle, 0, 0, 0, -120)
                Call picCanvas_MouseWheel(sender, arg)
            End If
            ' Marked handled for every key, not only the two shortcuts.
            e.Handled = True

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error with zoom key shortcut: " & errStr, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub picCanvas_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picCanvas.MouseDoubleClick

        Dim tempPt As Point = TransformPoint(e.X, e.Y)
        Dim nodeTag As String

        Try
            'NavigateToObject
            mPicture.SelectObjectAt(tempPt.X, tempPt.Y)
            If mPicture.SelectedElement IsNot Nothing Then
                If mPicture.SelectedElement.Value.picElmType = "Entity" Then
                    nodeTag = CType(mPicture.SelectedElement.Value, PicEntity).nodeTag
                    ' Only a box whose nodeTag matches one of this node's children navigates; any
                    ' other box does nothing.
                    For Each itm As TreeNode In children
                        If itm.Tag = nodeTag Then
                            ' Opens the interface diagram of the chosen child, one level further
                            ' down.
                            Main.frm.showInterfacesDiagram(itm)
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Dim errStr As String = Nothing
            Do Until ex Is Nothing
                errStr += ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse double click: " & errStr, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub

    Private Sub ShowMousePositionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowMousePositionToolStripMenuItem.Click

        ' Brought to the front so the canvas does not cover it.
        lblMouse.Visible = Not lblMouse.Visible
        lblMouse.BringToFront()

    End Sub

    Private Sub Diagram_Interface_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The canvas may be larger than the panel, which then scrolls, but after this it is never
        ' smaller in either direction.
        If picCanvas.ClientSize.Height < Panel1.Height Then
            picCanvas.ClientSize = New Size(picCanvas.ClientSize.Width, Panel1.Height)
        End If

        If picCanvas.ClientSize.Width < Panel1.Width Then
            picCanvas.ClientSize = New Size(Panel1.Width, picCanvas.ClientSize.Height)
        End If

    End Sub

    Private Sub Diagram_Interface_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Applies the same minimum once when the form first loads.
        Call Diagram_Interface_Resize(sender, e)

    End Sub
End Class
