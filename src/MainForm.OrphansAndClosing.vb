Imports System.Math
Imports OCDb.BO
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Reporting "
#Region " SQL "
    Private Sub btnExcelSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelSQL.Click
        ' The export object is created before the dialog, so Release is also called when the user
        ' cancels or the save fails. HideAlerts runs first on cancel.
        Dim excelx As New ExcelExport(dgvSQL)
        Try
            If dlgSaveExcel.ShowDialog = DialogResult.OK Then
                excelx.SaveAs(dlgSaveExcel.FileName)
            Else
                excelx.HideAlerts()
            End If
        Catch ex As Exception
            MsgBox("Error saving Excel file: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
            excelx.Release()
        End Try
    End Sub
#End Region

#Region " Orphan "
    Private Sub cmbParent_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParent.DropDown
        ' The categories are bound once, on the first drop-down. Later drop-downs keep the
        ' existing binding.
        If cmbParent.DataSource IsNot Nothing Then Exit Sub
        Try
            cmbParent.DataSource = schema.categories
        Catch ex As Exception
            MsgBox("Error getting categories: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    Private Sub cmbParent_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParent.SelectedValueChanged
        Dim checkSource As Dictionary(Of String, String)
        Dim children1 As List(Of String) = New List(Of String)
        Dim children2 As List(Of String) = New List(Of String)
        Dim children3 As List(Of String) = New List(Of String)
        Dim children4 As List(Of String) = New List(Of String)

        Try
            ' Throws if the selected category has no entry in relations, and the message box
            ' reports it. In that case the child lists are left as they were.
            checkSource = schema.relations.Item(CStr(cmbParent.SelectedValue))
            ' Children 2 to 4 start with a blank entry, so they are optional. Child 1 has no blank
            ' and always gets a real relation.
            children2.Add("")
            children3.Add("")
            children4.Add("")

            For Each thisKey As String In checkSource.Keys
                children1.Add(checkSource(thisKey))
                children2.Add(checkSource(thisKey))
                children3.Add(checkSource(thisKey))
                children4.Add(checkSource(thisKey))
            Next

            ' Each combo gets its own list. Binding one list to several combos would make them
            ' share a CurrencyManager and move their selections together.
            cmbChild1.DataSource = children1
            cmbChild2.DataSource = children2
            cmbChild3.DataSource = children3
            cmbChild4.DataSource = children4

        Catch ex As Exception
            MsgBox("Error adding relationships: " & ex.Message, MsgBoxStyle.Critical, "Error")
            Exit Sub
        End Try

    End Sub

    Private Sub btnOrphans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrphans.Click
        Dim orphanResults As DataTable
        Dim child2 As String = ""
        Dim child3 As String = ""
        Dim child4 As String = ""

        Try
            If cmbParent.SelectedValue Is Nothing Then
                MsgBox("You must select a category.", MsgBoxStyle.Information, "SQL Error")
                Exit Sub
            End If

            ' An empty or missing selection is passed to the query as "".
            child2 = CStr(IIf(cmbChild2.SelectedValue = Nothing, "", cmbChild2.SelectedValue))
            child3 = CStr(IIf(cmbChild3.SelectedValue = Nothing, "", cmbChild3.SelectedValue))
            child4 = CStr(IIf(cmbChild4.SelectedValue = Nothing, "", cmbChild4.SelectedValue))

            Try
                ' The radio button only decides the last argument of orphanQuery.
                If radShowOrphansOnly.Checked = True Then
                    orphanResults = thisDb.orphanQuery(CStr(cmbParent.SelectedValue), CType(cmbChild1.SelectedValue, String), child2, child3, child4, True)
                Else
                    orphanResults = thisDb.orphanQuery(CStr(cmbParent.SelectedValue), CType(cmbChild1.SelectedValue, String), child2, child3, child4, False)
                End If
                With dgvOrphans
                    ' When the query returns Nothing the grid keeps its previous results.
                    If orphanResults IsNot Nothing Then .DataSource = orphanResults
                    For i As Integer = 0 To dgvOrphans.Columns.Count - 1
                        .Columns(i).Resizable = DataGridViewTriState.True
                        .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        .Columns(i).ReadOnly = True
                    Next
                End With

            Catch ex As Exception
                MsgBox("Error: Unable to complete orphan query: " & ex.Message, MsgBoxStyle.Exclamation, "Database Error")
                ' Query failures get their own "Database Error" message. The outer handler only
                ' reports failures outside the query.
                GoTo endFunction
            End Try
endFunction:
        Catch ex As Exception
            MsgBox("Error running orphan query: " & ex.Message, MsgBoxStyle.Critical, "Error")

        End Try
    End Sub

    Private Sub btnExcelOrphans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelOrphans.Click
        Dim excelx As New ExcelExport(dgvOrphans)
        Try
            If dlgSaveExcel.ShowDialog = DialogResult.OK Then
                excelx.SaveAs(dlgSaveExcel.FileName)
            Else
                excelx.HideAlerts()
            End If
        Catch ex As Exception
            MsgBox("Error saving Excel file: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally
            excelx.Release()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only SQL Server projects run the poll thread. The first close attempt is cancelled and only
    ''' asks the thread to stop. Once the thread calls CloseMainForm, safeToCloseMainForm is True
    ''' and the repeated close goes through.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Main.frmProjectSelect.projectName.dbType = "SQLServer" Then
            closePollThread = True

            If Not safeToCloseMainForm Then
                'wait for poll thread to exit
                e.Cancel = True
                Me.Cursor = Cursors.WaitCursor
            End If
        End If
    End Sub

    Public Class NoWheelComboBox
        Inherits ComboBox

        Private _selectedIndex As Integer = 0
        Private _onMouseWheel As Boolean = False

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)

            _onMouseWheel = True
            _selectedIndex = Me.SelectedIndex

            ' Passing the event on with Delta 0 lets the base handle the wheel message without
            ' scrolling the selection.
            Dim mEvent As New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, Delta:=0)
            MyBase.OnMouseWheel(mEvent)
            ' The flag is cleared once this wheel message is handled, so a turn that changed
            ' nothing does not revert the next selection.
            BeginInvoke(New MethodInvoker(Sub() _onMouseWheel = False))

        End Sub

        ''' <summary>
        ''' A selection change caused by the wheel is reverted and not raised. Setting SelectedIndex
        ''' re-enters this method while the flag is still True, so the inner call does not raise the
        ''' event either.
        ''' </summary>
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)

            If _onMouseWheel Then
                If Me.SelectedIndex <> _selectedIndex Then
                    Me.SelectedIndex = _selectedIndex
                End If
                _onMouseWheel = False
            Else
                MyBase.OnSelectedIndexChanged(e)
            End If

        End Sub

    End Class

#Region " Multithreaded Methods "
    Delegate Sub CloseMainFormDelegate()
    ''' <summary>
    ''' Called from the poll thread. Invoke moves the flag change and Close onto the UI thread,
    ''' because form members may only be touched there.
    ''' </summary>
    Private Sub CloseMainForm()
        If Me.InvokeRequired = True Then
            Me.Invoke(New CloseMainFormDelegate(AddressOf CloseMainForm))
        Else
            safeToCloseMainForm = True
            Me.Close()
        End If
    End Sub

    Private Delegate Sub AddNodesDelegate(ByVal topNode As TreeNode, ByVal newNode As TreeNode)

    Private Delegate Sub RemoveNodesDelegate(ByVal topNode As TreeNode)

    Private Delegate Sub MoveNodeDelegate(ByRef childNode As TreeNode, ByRef newparentNode As TreeNode)

    Private Delegate Sub AddNewNodeDelegate(topNode As TreeNode, parentNumber As String, newNode As TreeNode)
    Private Delegate Sub InsertNodeDelegate(ByRef topNode As TreeNode, ByRef newNode As TreeNode, ByVal position As Integer)
    Private Delegate Sub RemoveNodeDelegate(ByRef parentNode As TreeNode, ByRef cls As ListEntity)
    Private Delegate Sub UpdateNodeDelegate(ByVal thisNode As TreeNode, ByVal properties As Dictionary(Of String, Object), ByVal topNode As TreeNode, ByVal parents As List(Of String()))
    Private Delegate Sub ChangeNodeIconDelegate(thisNode As TreeNode)

#End Region
#End Region

End Class

<Serializable> Public Class PicFiller
    Inherits PicLine

    ''' <summary>
    ''' IsAt always returns False, so a filler can never be picked by a click.
    ''' </summary>
    Sub New(ByVal _branchID As Guid, ByVal _x1 As Integer, ByVal _y1 As Integer)
        MyBase.New(_branchID, _x1, _y1)
    End Sub

    Public Overrides Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return False
    End Function
End Class

<Serializable> Public Class Connection
    Public ID As Int32
    Public name As String
    Public endpoint1, endpoint2 As PicEntity
    Public isInterface As Boolean = False

    Sub New()

    End Sub

    Sub New(_id As Int32, ByRef _endpoint1 As PicEntity, _endpoint2 As PicEntity)
        ID = _id
        endpoint1 = _endpoint1
        endpoint2 = _endpoint2
    End Sub

    ''' <summary>
    ''' An endpointNumber other than 1 or 2 leaves both endpoints unset.
    ''' </summary>
    Sub New(_id As Int32, _name As String, ByRef _endpoint As PicEntity, endpointNumber As Integer, _isInterface As Boolean)
        ID = _id
        name = _name

        isInterface = _isInterface

        Try
            If endpointNumber = 1 Then
                endpoint1 = _endpoint
            ElseIf endpointNumber = 2 Then
                endpoint2 = _endpoint
            End If
        Catch ex As Exception
            Throw New Exception("Connection endpoint numbers can only be 1 or 2.")
        End Try

    End Sub

End Class

<Serializable()> Public Class LoopConstruct
    Inherits ORConstruct

    Public Sub New(ByVal _branchID As Guid, ByVal _x1 As Integer, ByVal _y1 As Integer)
        MyBase.New(_branchID, 2, _x1, _y1, "OR")
        X1 = _x1
        Y1 = _y1
        ' Marked "OR" so GetTopPoint treats a loop like any other OR construct and recurses into
        ' its branches.
        picElmType = "OR"
        tag = "LOOP"

        ' Branch(1) {} creates two branches. br(0) sits half a square above the loop's Y1, and
        ' br(1) is the branch drawn inside the loop.
        br = New Branch(1) {}
        br(0) = New Branch(X1, Y1 - Convert.ToInt32(square / 2), True)
        br(0).branchID = ID
        br(1) = New Branch(X1, Y1, False)
        br(1).branchID = ID
    End Sub

    Private Function GetBranchHeight(ByRef br As Branch) As Integer
        Dim topPoint As Integer
        ' Starting value for Min. An empty branch returns 10000 unchanged.
        topPoint = 10000
        topPoint = GetTopPoint(br, topPoint)
        Return topPoint
    End Function

    Public Function GetTopPoint(ByRef br As Branch, ByVal topPoint As Integer) As Integer
        ' Smaller Y is higher on screen, so Min keeps the topmost point. Nested OR constructs,
        ' including loops, are searched through each of their branches.
        Dim entity As EntityItem
        entity = br.Head
        Dim orSub As ORConstruct

        Try
            Do Until entity Is Nothing
                If entity.Value.picElmType = "OR" Then
                    orSub = entity.Value
                    For i As Integer = 0 To orSub.br.Length - 1
                        topPoint = Min(topPoint, GetTopPoint(orSub.br(i), topPoint))
                    Next
                ElseIf entity.Value.picElmType <> "Line" Then
                    topPoint = Min(topPoint, entity.Value.Y1)
                ElseIf entity.Value.picElmType = "Line" And entity.Value.width <> 0 Then
                    topPoint = Min(topPoint, entity.Value.Y1)
                End If
                entity = entity.NextItem
            Loop
            Return topPoint
        Catch ex As Exception
            Throw New Exception("Error getting top point: " & ex.Message)
        End Try
    End Function

    Public Overrides Sub Draw(g As Graphics)
        Dim thisPen As New Pen(ForeColor, LineWidth)
        Dim thisFontFamily As New FontFamily("Arial")
        Dim thisFontStyle As FontStyle = FontStyle.Regular
        Dim thisFontSize As Single = 7 '8
        Dim thisFont As New Font(thisFontFamily, thisFontSize, thisFontStyle)
        Dim thisStringFormat As New StringFormat()
        Dim topHeight As Integer
        Dim entity As EntityItem
        Dim thisCenter As Integer
        Dim thisRect As Rectangle

        thisStringFormat.LineAlignment = StringAlignment.Center
        thisStringFormat.Alignment = StringAlignment.Center

        Try
            ' Both vertical sides of the loop run from the circles up to the topmost element of
            ' br(1). The joining line is drawn at that height.
            topHeight = GetBranchHeight(br(1))

            thisRect = New Rectangle(New Point(X1 + 10, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius)), New Size(Convert.ToInt32(radius * 2), Convert.ToInt32(radius * 2)))

            If IsSelected = True Then
                thisPen.Color = HighlightColor
                DrawGrabHandle(g, CInt(thisRect.X + thisRect.Width / 2), thisRect.Y)
                DrawGrabHandle(g, CInt(thisRect.X + thisRect.Width / 2), thisRect.Y + thisRect.Height)
                DrawGrabHandle(g, thisRect.X, CInt(thisRect.Y + thisRect.Height / 2))
                DrawGrabHandle(g, thisRect.X + thisRect.Width, CInt(thisRect.Y + thisRect.Height / 2))
            End If

            '-- DRAW LEFT SIDE OF LOOP
            thisCenter = X1 + 10 + radius
            'left loop vertical line
            g.DrawLine(thisPen, thisCenter, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius), thisCenter, topHeight)
            'left loop arrow
            g.DrawLine(thisPen, thisCenter, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius), thisCenter - 5, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius) - 5)
            g.DrawLine(thisPen, thisCenter, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius), thisCenter + 5, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius) - 5)
            'left loop lead in
            g.DrawLine(thisPen, X1, Y1 + Convert.ToInt32(square / 2), X1 + 10, Y1 + Convert.ToInt32(square / 2))
            'left loop(bottom)
            g.DrawLine(thisPen, CSng(thisCenter + radius), (br(1).Y1 + Convert.ToInt32(square / 2)), CSng(thisCenter + radius + 10), (br(1).Y1 + Convert.ToInt32(square / 2)))
            'left loop connection
            g.DrawEllipse(thisPen, thisRect)

            '-- DRAW RIGHT SIDE OF LOOP
            thisCenter = X1 + width - 20
            'right loop vertical
            g.DrawLine(thisPen, thisCenter, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius), thisCenter, topHeight)
            'right loop arrow
            g.DrawLine(thisPen, CSng(thisCenter + radius), Y1 + Convert.ToInt32(square / 2), CSng(thisCenter + radius + 10), Y1 + Convert.ToInt32(square / 2))
            'right loop lead out
            g.DrawLine(thisPen, CSng(thisCenter - radius), (br(1).Y1 + Convert.ToInt32(square / 2)), CSng(thisCenter - radius - 10), (br(1).Y1 + Convert.ToInt32(square / 2)))
            ' Moves the same circle to the right side. Its width, height and Y are reused from the
            ' left circle.
            thisRect.X = X1 + width - 30
            'right loop connection
            g.DrawEllipse(thisPen, thisRect)

            'draw line to connect loops
            g.DrawLine(thisPen, CSng(X1 + 10 + radius), topHeight, CSng(X1 + width - 20), topHeight)

            ' Only br(1) and its entities are drawn here. br(0) is not drawn by this method.
            br(1).Draw(g)
            entity = br(1).Head
            Do Until entity Is Nothing
                entity.Value.Draw(g)
                entity = entity.NextItem
            Loop

        Catch ex As Exception
            Throw New Exception("Error drawing Loop: " & ex.Message)
        Finally
            thisPen.Dispose()
            thisFont.Dispose()
            thisFontFamily.Dispose()
            thisStringFormat.Dispose()
        End Try
    End Sub
End Class

<Serializable()> Public Class PicConnection
    Inherits PicElm
    Public con As Connection
    Public sequence As Integer = 0 'used for staggering connections between entities 

    ''' <summary>
    ''' Always reports 0, and assigned values are discarded.
    ''' </summary>
    Public Overrides Property width As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal _branchID As Guid, ByVal _connection As Connection)
        MyBase.New(_branchID)
        con = _connection
        picElmType = "Connection"
    End Sub

    Public Overrides Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' x and y are the position of the mouse when clicked.
        ' See if the point is in the rectangle.

        Return x > Me.X1 And x < Me.X1 + Me.width And _
               y > Me.Y1 + Convert.ToInt32(square / 2) - 20 And y < Me.Y1 + Convert.ToInt32(square / 2) + 20

    End Function

    Public Overrides Sub Draw(g As Graphics)
        Dim thisColor As Color = Color.Blue
        Dim myPen As New Pen(ForeColor, LineWidth)
        Dim interfacePen As New Pen(thisColor, LineWidth)
        Dim thisFontFamily As New FontFamily("Arial")
        Dim thisFontStyle As FontStyle = FontStyle.Regular
        Dim thisFontSize As Single = 7 '8
        Dim thisFont As New Font(thisFontFamily, thisFontSize, thisFontStyle)
        Dim thisSizeF As SizeF = g.MeasureString(con.name, thisFont)

        Try
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' A connection with only one endpoint set is not drawn at all.
            If con.endpoint1 IsNot Nothing And con.endpoint2 IsNot Nothing Then
                Dim point1, point2 As Point
                Dim center As PointF
                Dim angle As Double, radians As Double
                Dim cosTheta As Integer, sinTheta As Integer
                Dim cosTheta1 As Integer, sinTheta1 As Integer
                Const WD2 As Integer = 5

                ' Each line runs between the centres of the two endpoint squares.
                point1.X = con.endpoint1.X1 + Convert.ToInt32(con.endpoint1.square / 2)
                point1.Y = con.endpoint1.Y1 + Convert.ToInt32(con.endpoint1.square / 2)
                point2.X = con.endpoint2.X1 + Convert.ToInt32(con.endpoint2.square / 2)
                point2.Y = con.endpoint2.Y1 + Convert.ToInt32(con.endpoint2.square / 2)

                ' Atan2 gives -180..180 degrees measured from point1 toward point2. It is used
                ' both to rotate the stagger offset and to tilt the label.
                angle = Math.Atan2(point2.Y - point1.Y, point2.X - point1.X) * 180.0 / Math.PI

                'get original coords
                Dim p1 As Point, p2 As Point
                p1.X = point1.X
                ' Staggers parallel connections between the same pair of entities. The offset is
                ' (sequence + sequence Mod 2) * WD2 with a sign of (-1)^sequence, so sequence 0,
                ' 1, 2, 3, 4 gives 0, -10, +10, -20, +20: pairs of lines step outward on alternate
                ' sides.
                p1.Y = point1.Y + ((Me.sequence + Me.sequence Mod 2) * WD2) * ((-1) ^ Me.sequence)
                p2.X = point2.X
                p2.Y = point2.Y + ((Me.sequence + Me.sequence Mod 2) * WD2) * ((-1) ^ Me.sequence)
                radians = angle * Math.PI / 180.0
                ' Rotates the vertical offset (0, dy) by the line's angle so the shift is
                ' perpendicular to the line. For a vertical line (90 degrees) with dy = -10, the
                ' result is x + 10, y + 0. The results are stored as Integer, so the shift is
                ' rounded to whole pixels.
                cosTheta = (p1.X - point1.X) * Math.Cos(radians) - (p1.Y - point1.Y) * Math.Sin(radians)
                sinTheta = (p1.X - point1.X) * Math.Sin(radians) + (p1.Y - point1.Y) * Math.Cos(radians)
                cosTheta1 = (p2.X - point2.X) * Math.Cos(radians) - (p2.Y - point2.Y) * Math.Sin(radians)
                sinTheta1 = (p2.X - point2.X) * Math.Sin(radians) + (p2.Y - point2.Y) * Math.Cos(radians)
                'get new coords
                p1.X = point1.X + cosTheta
                p1.Y = point1.Y + sinTheta
                p2.X = point2.X + cosTheta1
                p2.Y = point2.Y + sinTheta1

                center = New PointF((p1.X + p2.X) / 2.0F, (p1.Y + p2.Y) / 2.0F)
                If con.isInterface = True Then
                    g.DrawLine(interfacePen, p1.X, p1.Y, p2.X, p2.Y)
                Else 'Just draw line
                    g.DrawLine(myPen, p1.X, p1.Y, p2.X, p2.Y)
                End If

                ' Rotate to make the label follow the line.
                g.TranslateTransform(center.X, center.Y)
                ' Angles beyond +/-90 are turned by a further 180 degrees so the label never reads
                ' upside down along the line.
                If Math.Abs(angle) <= 90 Then
                    g.RotateTransform(CSng(angle))
                Else
                    g.RotateTransform(CSng(180 + angle))
                End If
                ' Draw the label.
                g.DrawString(con.name, thisFont, text_brush, -thisSizeF.Width / 2.0F, 0.0F)
                ' Undo the transformations.
                If Math.Abs(angle) <= 90 Then
                    g.RotateTransform(CSng(-angle))
                Else
                    g.RotateTransform(CSng(-(180 + angle)))
                End If
                g.TranslateTransform(-center.X, -center.Y)
            End If

        Catch ex As Exception
            Throw New Exception("Error drawing PicConnection: " & ex.Message)
        Finally
            myPen.Dispose()
            interfacePen.Dispose()
            thisFont.Dispose()
        End Try
    End Sub

End Class
