' Shows a diagram of a tree node and its descendants, which a Picture_Hierarchy draws onto
' picCanvas inside the scrolling Panel1. The constructor works out how many depth levels may be
' chosen, builds the picture and loads it. The Level menu items rebuild the picture at a new depth
' through ResetLevel. viewMatrix holds the zoom that painting, hit-testing (TransformPoint) and
' canvas sizing (ResizeCanvas) share, and every zoom path goes through picCanvas_MouseWheel. Copy,
' export and closing all render the canvas with GetControlImage, and closing also writes a JPEG to
' the preferences' diagram folder.
Imports System.IO
Imports System.Drawing.Drawing2D
Public Class Diagram_Hierarchy
    Friend _children As TreeNodeCollection
    Friend _parentNode As TreeNode
    Friend _entityType As String
    ''' <summary>
    ''' Starts as the identity, and in this form it only receives Reset and Scale, so Elements(0) is
    ''' the current zoom factor, which the wheel limits and the export step count read.
    ''' </summary>
    Friend viewMatrix As New Drawing2D.Matrix()
    ''' <summary>
    ''' Depth passed to AddHierarchy. The constructor derives it from the node's depth, and
    ''' ResetLevel sets it directly from the Level menu.
    ''' </summary>
    Private _levels As Integer

    Public Property parentNode() As TreeNode
        Get
            Return _parentNode
        End Get
        Set(ByVal value As TreeNode)
            _parentNode = value
        End Set
    End Property

    Public Property entityType() As String
        Get
            Return _entityType
        End Get
        Set(ByVal value As String)
            _entityType = value
        End Set
    End Property

    Public Property children() As TreeNodeCollection
        Get
            Return _children
        End Get
        Set(ByVal value As TreeNodeCollection)
            _children = value
        End Set
    End Property

    Public Property levels() As Integer
        Get
            Return _levels
        End Get
        Set(value As Integer)
            _levels = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by ResetLevel. It stays Nothing if the constructor's Picture_Hierarchy call throws.
    ''' </summary>
    Private mPicture As Picture_Hierarchy
    ''' <summary>
    ''' Client point of the last non-right press on the canvas, used by picCanvas_MouseMove as the
    ''' drag anchor.
    ''' </summary>
    Private mStartPoint As Point
    Public Sub New(ByRef parentNode As TreeNode, entityType As String, maxLevels As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        ' The node's own Nodes collection is held, not a copy, so LoadDiagram sees children added
        ' to the node later.
        _children = parentNode.Nodes
        _parentNode = parentNode
        _entityType = entityType
        ' TreeNode.Level is zero for a root. With maxLevels 4, a root gives 5 and a node at Level
        ' 1 gives 4, so deeper nodes are offered fewer levels.
        _levels = maxLevels - parentNode.Level + 1
        ' Every item is disabled first, and then Level1 up to _levels are enabled. A value outside
        ' 1 to 6 matches no case, so every item stays disabled.
        For Each item In numLevels.DropDownItems
            item.Enabled = False
        Next
        Select Case _levels
            Case 1
                numLevels.DropDownItems("Level1").Enabled = True
            Case 2
                numLevels.DropDownItems("Level1").Enabled = True
                numLevels.DropDownItems("Level2").Enabled = True
            Case 3
                numLevels.DropDownItems("Level1").Enabled = True
                numLevels.DropDownItems("Level2").Enabled = True
                numLevels.DropDownItems("Level3").Enabled = True
            Case 4
                numLevels.DropDownItems("Level1").Enabled = True
                numLevels.DropDownItems("Level2").Enabled = True
                numLevels.DropDownItems("Level3").Enabled = True
                numLevels.DropDownItems("Level4").Enabled = True
            Case 5
                numLevels.DropDownItems("Level1").Enabled = True
                numLevels.DropDownItems("Level2").Enabled = True
                numLevels.DropDownItems("Level3").Enabled = True
                numLevels.DropDownItems("Level4").Enabled = True
                numLevels.DropDownItems("Level5").Enabled = True
            Case 6
                numLevels.DropDownItems("Level1").Enabled = True
                numLevels.DropDownItems("Level2").Enabled = True
                numLevels.DropDownItems("Level3").Enabled = True
                numLevels.DropDownItems("Level4").Enabled = True
                numLevels.DropDownItems("Level5").Enabled = True
                numLevels.DropDownItems("Level6").Enabled = True
        End Select
        Me.Text = parentNode.Text
        ' Sets zoom to 1 before the first sizing in LoadDiagram, so the canvas starts at the
        ' picture's own size.
        viewMatrix.Reset()
        Try
            mPicture = New Picture_Hierarchy(500, 500, entityType, "Hierarchy")
            LoadDiagram()
            picCanvas.Invalidate()
        Catch ex As Exception
            ' Joins the messages of the exception and each inner exception, outermost first, with
            ' no separator. The other handlers below repeat this pattern.
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error loading picture: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Errors are rethrown to the caller, which is the constructor or ResetLevel, and that caller
    ''' reports them.
    ''' </summary>
    Private Sub LoadDiagram()
        '********************************************************************************************************
        ' Purpose:  Build the hierarchy diagram of the item and its descendants

        '********************************************************************************************************
        Try
            Label1.Text = parentNode.Text
            'If the item has children, then create the hierarchy
            If children.Count > 0 Then
                ' A node without children gets no hierarchy added, and the picture is drawn as
                ' Picture_Hierarchy constructed it.
                mPicture.AddHierarchy(parentNode, levels)
            End If
            ShowUIDToolStripMenuItem.Checked = mPicture.showUID
            ' Sets the canvas to the zoomed picture size first, so the two lines below can only
            ' grow it to fill Panel1.
            ResizeCanvas()
            'If the canvas is smaller than the panel, force canvas to panel size
            If picCanvas.ClientSize.Height < Panel1.Height Then picCanvas.ClientSize = New System.Drawing.Size(picCanvas.ClientSize.Width, Panel1.Height)
            If picCanvas.ClientSize.Width < Panel1.Width Then picCanvas.ClientSize = New System.Drawing.Size(Panel1.Width, picCanvas.ClientSize.Height)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' ResizeCanvas shrinks the canvas to the zoomed picture, so the copied image has no
    ''' panel-filling margin. The Resize handler then grows the canvas back to fill the panel.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        Try
            ResizeCanvas()
            Clipboard.SetImage(GetControlImage(picCanvas))
            Diagram_Hierarchy_Resize(sender, e)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error copying to clipboard: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Renders the whole control at its full size, including the parts scrolled out of Panel1's
    ''' view. The caller receives the bitmap.
    ''' </summary>
    Private Function GetControlImage(ByVal ctl As Control) As Bitmap
        Dim bm As Bitmap
        bm = New Bitmap(ctl.Width, ctl.Height)

        Try
            ctl.DrawToBitmap(bm, New Rectangle(0, 0, ctl.Width, ctl.Height))
        Catch ex As System.Exception
            Throw ex
        End Try

        Return bm
    End Function

    Private Sub ExportAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportAsToolStripMenuItem.Click
        Try
            If SaveImageFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' picCanvas_MouseWheel reads only Delta from its arguments, so a positive delta
                ' means zoom in and a negative one means zoom out, whatever the button.
                Dim zoomInArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, 120)
                Dim zoomOutArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, -120)
                Dim steps As Integer = 0
                ' Four steps of 1.25 enlarge the export to about 2.44 times the current zoom. The
                ' steps of 0.8 below undo those that picCanvas_MouseWheel took (one refused at its
                ' limit is not counted), also when the save fails, so the starting zoom returns.
                For i = 0 To 3
                    Dim zoom As Single = viewMatrix.Elements(0)
                    picCanvas_MouseWheel(sender, zoomInArgs)
                    If viewMatrix.Elements(0) <> zoom Then steps += 1
                Next
                Try
                    Using bm As Bitmap = GetControlImage(picCanvas)
                        ' Saved as JPEG whatever extension the dialog returned.
                        bm.Save(SaveImageFileDialog.FileName, Imaging.ImageFormat.Jpeg)
                    End Using
                Finally
                    For i = 1 To steps
                        picCanvas_MouseWheel(sender, zoomOutArgs)
                    Next
                End Try
            End If
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error exporting picture: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ShowUIDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowUIDToolStripMenuItem.Click
        mPicture.showUID = Not mPicture.showUID
        picCanvas.Invalidate()
    End Sub

    Private Sub ShowMousePositionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowMousePositionToolStripMenuItem.Click
        lblMouse.Visible = Not lblMouse.Visible
        lblMouse.BringToFront()
    End Sub

    ''' <summary>
    ''' A right press does nothing. Any other press converts the canvas point to picture coordinates
    ''' for selection and stores the raw point as the drag anchor.
    ''' </summary>
    Private Sub picCanvas_MouseDown(sender As Object, e As MouseEventArgs) Handles picCanvas.MouseDown
        Dim pt As Point
        Try
            If e.Button = MouseButtons.Right Then
            Else
                pt = TransformPoint(e.X, e.Y)
                mPicture.SelectObjectAt(pt.X, pt.Y)
                mStartPoint = New Point(e.X, e.Y)
                picCanvas.Invalidate()
            End If
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse down: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub picCanvas_MouseMove(sender As Object, e As MouseEventArgs) Handles picCanvas.MouseMove
        Dim deltaX As Integer
        Dim deltaY As Integer
        Try

            lblMouse.Text = "X: " & e.X & "   Y: " & e.Y
            ' Dragging with the left button scrolls the panel by how far the mouse is from the
            ' anchor.
            If e.Button = MouseButtons.Left Then
                deltaX = mStartPoint.X - e.X
                deltaY = mStartPoint.Y - e.Y
                ' AutoScrollPosition is read back as negative offsets but is set with positive
                ' ones, so subtracting the read value adds the current offset. With an offset of
                ' 100 (read as -100) and a delta of 30, the new position is 130.
                Panel1.AutoScrollPosition = New Point(deltaX - Panel1.AutoScrollPosition.X, deltaY - Panel1.AutoScrollPosition.Y)
            End If
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse move: " & msg, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Handles Panel1's wheel, which Panel1 receives once picCanvas_MouseEnter has given it focus.
    ''' The zoom menu items, keyboard shortcuts, export and closing all call it with made-up
    ''' arguments.
    ''' </summary>
    Private Sub picCanvas_MouseWheel(sender As Object, e As MouseEventArgs) Handles Panel1.MouseWheel
        Dim Zoom As Decimal = Nothing
        Try
            ' Inside 0.3 to 3.4 both directions are allowed. Below 0.3 only zooming in is allowed,
            ' and above 3.4 only zooming out. From zoom 1, five steps in reach about 3.05, the
            ' sixth reaches about 3.81, and the next step in is refused. An exact 0.3 or 3.4
            ' matches no branch.
            If ((viewMatrix.Elements(0) > 0.3) And (viewMatrix.Elements(0) < 3.4)) Or
               ((viewMatrix.Elements(0) < 0.3) And (e.Delta > 0)) Or
               ((viewMatrix.Elements(0) > 3.4) And (e.Delta < 0)) Then
                If e.Delta > 0 Then
                    Zoom = 1.25
                Else
                    Zoom = 0.8
                End If
                ' Scales the drawing transform and the canvas control by the same factor, so the
                ' control's size keeps matching the drawn picture.
                viewMatrix.Scale(Zoom, Zoom, MatrixOrder.Append)
                picCanvas.Scale(New SizeF(Zoom, Zoom))
                ' Control.Scale also scales the control's location, so the location is set back to
                ' the origin.
                picCanvas.Location = New Point(0, 0)
                picCanvas.Invalidate()
            End If
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error mouse wheel: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Undoes the zoom to map a canvas client point to picture coordinates. At zoom 2, the point
    ''' (200, 100) becomes (100, 50).
    ''' </summary>
    Private Function TransformPoint(Xpt As Integer, Ypt As Integer) As Point
        Dim pt(0) As Point
        ' Inverting a clone leaves viewMatrix unchanged. If the transform fails, the
        ' message is shown and (0, 0) is returned.
        Dim inverseMatrix As Matrix = viewMatrix.Clone
        pt(0) = New Point(Xpt, Ypt)
        Try
            inverseMatrix.Invert()
            inverseMatrix.TransformPoints(pt)
            TransformPoint = New Point(pt(0).X, pt(0).Y)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error tranforming point: " & msg, MsgBoxStyle.Critical)
        End Try
        inverseMatrix.Dispose()

    End Function

    Private Sub picCanvas_Paint(sender As Object, e As PaintEventArgs) Handles picCanvas.Paint
        Try
            ' The picture draws itself through viewMatrix, so painting, hit-testing and canvas
            ' sizing share one transform.
            mPicture.Draw(e.Graphics, viewMatrix)
        Catch ex As System.Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error drawing picture: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the canvas unchanged when no picture exists, and rethrows failures to its caller.
    ''' </summary>
    Private Sub ResizeCanvas()
        Dim Pt(0) As System.Drawing.PointF
        Try
            If mPicture IsNot Nothing Then
                Pt(0) = New PointF(mPicture.size.width, mPicture.size.height)
                ' In this form viewMatrix only receives Reset and Scale, so mapping the picture's far
                ' corner gives the canvas size at the current zoom. A 1000 x 600 picture at zoom
                ' 1.25 gives a 1250 x 750 canvas.
                viewMatrix.TransformPoints(Pt)
                ' The mapped float corner is converted to whole pixels for the control size.
                picCanvas.Size = New Size(Pt(0).X, Pt(0).Y)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub picCanvas_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCanvas.MouseEnter
        ' Gives the panel focus as the mouse enters, so wheel events reach Panel1 without a click.
        Panel1.Select()
    End Sub

    Private Sub HierarchyForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim item As OCDb.BO.Entity
        Try
            ' A failed lookup (the item has left the tree) or a picture that failed to build also
            ' ends in the hint below.
            item = Main.frm.GetCurrentObject(parentNode)
            ' Picks at the picture origin before capture, so the saved image reflects the
            ' selection there and not the user's last click.
            mPicture.SelectObjectAt(0, 0)
            ResizeCanvas()
            ' Hiding the form first keeps the following zoom steps and the capture from showing on
            ' screen.
            Me.Visible = False
            Dim zoomInArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, 120)
            ' Four steps in, each refused past the zoom limit. From zoom 1 the saved image is
            ' about 2.44 times the picture size, and because the form is closing the zoom is not
            ' undone.
            For i = 0 To 3
                picCanvas_MouseWheel(sender, zoomInArgs)
            Next
            Using bm As Bitmap = GetControlImage(picCanvas)
                ' The file name is the entity's table name, then the picture type, then "Fig",
                ' then the entity's Number property. A lookup or save failure is caught below, and
                ' the form still closes.
                bm.Save(Path.Combine(Main.frm.prefs.diagramPath, item.tablename & mPicture.pictureType & "Fig" & item.properties("Number") & ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        Catch ex As Exception
            MessageBox.Show("Error saving diagram images." & vbCrLf &
                        "Check in 'Edit | Preferences' that you are saving the diagrams to a writeable directory.", "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Each Level item passes its own number to ResetLevel and reports failures itself, because
    ''' ResetLevel rethrows.
    ''' </summary>
    Private Sub Level1_Click(sender As Object, e As EventArgs) Handles Level1.Click
        Try
            ResetLevel(1)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error setting level: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub Level2_Click(sender As Object, e As EventArgs) Handles Level2.Click
        Try
            ResetLevel(2)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error setting level: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub Level3_Click(sender As Object, e As EventArgs) Handles Level3.Click
        Try
            ResetLevel(3)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error setting level: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub Level4_Click(sender As Object, e As EventArgs) Handles Level4.Click
        Try
            ResetLevel(4)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error setting level: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub Level5_Click(sender As Object, e As EventArgs) Handles Level5.Click
        'rebuild diagram 5 levels
        Try
            ResetLevel(5)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error setting level: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Level6_Click(sender As Object, e As EventArgs) Handles Level6.Click
        Try
            ResetLevel(6)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error setting level: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh picture at the chosen depth. The zoom held in viewMatrix is kept, and the Show UID
    ''' check is set again from the new picture in LoadDiagram.
    ''' </summary>
    Private Sub ResetLevel(level As Integer)
        Try
            ' Set before LoadDiagram, which passes levels to AddHierarchy.
            _levels = level
            mPicture = Nothing
            ' The old picture is discarded, and a new one is built with the same size, entity type
            ' and picture type as in the constructor.
            mPicture = New Picture_Hierarchy(500, 500, entityType, "Hierarchy")
            LoadDiagram()
            picCanvas.Invalidate()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ZoomInToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomInToolStripMenuItem.Click
        ' Same made-up step as Ctrl+Z, limited in the same way as the wheel.
        Dim zoomInArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, 120)
        Try
            picCanvas_MouseWheel(sender, zoomInArgs)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming in: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomOutToolStripMenuItem.Click
        Dim zoomOutArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, -120)
        Try
            picCanvas_MouseWheel(sender, zoomOutArgs)
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming out: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Diagram_Hierarchy_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Ctrl+Z zooms in and Ctrl+A zooms out through the wheel handler.
            If e.KeyCode = Keys.Z AndAlso e.Control Then
                Dim zoomInArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, 120)
                picCanvas_MouseWheel(sender, zoomInArgs)
            ElseIf e.KeyCode = Keys.A AndAlso e.Control Then
                Dim zoomOutArgs As New MouseEventArgs(MouseButtons.Middle, Nothing, Nothing, Nothing, -120)
                picCanvas_MouseWheel(sender, zoomOutArgs)
            End If
            ' Marked handled for every key, whether or not it was a shortcut.
            e.Handled = True
        Catch ex As Exception
            Dim msg As String = Nothing
            Do While Not ex Is Nothing
                msg &= ex.Message
                ex = ex.InnerException
            Loop
            MsgBox("Error zooming key shortcut: " & msg, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Diagram_Hierarchy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills the panel with the canvas on first display.
        Diagram_Hierarchy_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Only grows the canvas to the panel's size and never shrinks it. Shrinking happens only in
    ''' ResizeCanvas.
    ''' </summary>
    Private Sub Diagram_Hierarchy_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        'If the canvas is smaller than the panel, force canvas to panel size
        If picCanvas.ClientSize.Height < Panel1.Height Then picCanvas.ClientSize = New System.Drawing.Size(picCanvas.ClientSize.Width, Panel1.Height)
        If picCanvas.ClientSize.Width < Panel1.Width Then picCanvas.ClientSize = New System.Drawing.Size(Panel1.Width, picCanvas.ClientSize.Height)
    End Sub
End Class
