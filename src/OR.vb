' Lays out, moves and paints an OR or AND junction: parallel branches stacked vertically between a
' left and a right circle, each branch holding a linked list of picture items reached from its
' Head. The constructor, InsertSingleBranch and RemoveBranch place branch rows around the
' junction's centre line and use ShiftY to carry each branch's items along with it. Shift moves
' the whole construct and any nested OR construct sideways. Width, trueWidth and FixORLengths take
' their sizes from the widest branch, and Draw paints the circles, bars and stubs before drawing
' each branch and its items. OR_H reuses the branch storage but stacks branches at fixed rows and
' draws only the items, joined by vertical lines.
Imports System.Drawing

<Serializable()> Public Class ORConstruct
    Inherits PicElm
    ''' <summary>
    ''' Branches are ordered top to bottom; Draw reads element 0 as the top and the last element as
    ''' the bottom, so the array must hold at least one branch.
    ''' </summary>
    Public br() As Branch
    ''' <summary>
    ''' Radius of both junction circles; with square at 100 the left circle spans X1+10 to X1+30
    ''' across and Y1+40 to Y1+60 down.
    ''' </summary>
    Friend radius As Decimal = 10
    ''' <summary>
    ''' Only "OR" and "AND" get a label in Draw; any other value leaves the circles blank.
    ''' </summary>
    Friend mAndOR As String = "OR"

    Public Property andOR As String
        Get
            andOR = mAndOR
        End Get
        Set(ByVal value As String)
            mAndOR = value
        End Set
    End Property
    Public Overrides Property width As Integer
        Get
            Dim max_width As Integer = 0
            For i = 0 To br.Length - 1
                max_width = Math.Max(max_width, br(i).width)
            Next i
            ' The 80 reserves 40 pixels on each side for a circle and its stubs: Draw ends the
            ' stubs at X1+40 and X1+width-40, so a widest branch of 200 gives a width of 280,
            ' running from X1 to X1+280.
            Return max_width + 80
        End Get
        Set(value As Integer)
            'not allowed to do anything
            'we'd have to move up and down the underlying branches and
            'that gets complicated. It's easier to add a new branch.
        End Set
    End Property
    ''' <summary>
    ''' Widest branch measured by the branches' own trueWidth, without the 80 of side space;
    ''' FixORLengths pads the branches against this value.
    ''' </summary>
    Public ReadOnly Property trueWidth As Integer
        Get
            Dim max_width As Integer = 0
            For i = 0 To br.Length - 1
                max_width = Math.Max(max_width, br(i).trueWidth)
            Next i
            Return max_width
        End Get

    End Property
    Sub New(ByVal _branchID As Guid, ByVal numBranch As Integer, ByVal _x1 As Integer, ByVal _y1 As Integer, Optional ByVal _andOR As String = "OR")
        MyBase.New(_branchID)
        X1 = _x1
        Y1 = _y1
        picElmType = "OR"
        andOR = _andOR
        ' ReDim to numBranch-1 gives numBranch slots; numBranch of zero leaves an empty array,
        ' which Draw cannot handle.
        ReDim br(numBranch - 1)
        If numBranch Mod 2 = 0 Then 'even of branches
            ' Even count: rows are spaced square+20 apart and straddle the centre line
            ' Y1+square/2; with square 100 and two branches the rows start at Y1-60 and Y1+60,
            ' with their centres 60 above and below Y1+50.
            Dim pos As Integer = Y1 + CInt(square / 2) - CInt(numBranch / 2) * (square + 20) + 10
            For i = 0 To numBranch - 1
                br(i) = New Branch(X1, pos, False)
                ' Each branch records this construct's ID as its owner.
                br(i).branchID = ID
                pos = pos + (square + 20)
            Next i
        Else 'odd no of branches
            ' Odd count: the middle branch sits at Y1, so its centre line passes through the
            ' circle; three branches land at Y1-120, Y1 and Y1+120.
            Dim pos As Integer = Y1 - CInt(numBranch / 2 - 0.5) * (square + 20)
            For i = 0 To numBranch - 1
                br(i) = New Branch(X1, pos, False)
                br(i).branchID = ID
                pos = pos + (square + 20)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Deletes the branch with the given ID, which must be empty, then re-centres the remaining
    ''' rows.
    ''' </summary>
    Public Sub RemoveBranch(ByVal targetBranch As Guid)
        Try
            'Find the branch to remove.
            Dim i As Integer = 0
            For i = 0 To br.Length - 1
                If br(i).ID = targetBranch Then
                    'the branch must be empty in order to be deleted
                    If br(i).empty Then
                        ' Closes the gap by moving each later branch up one slot; the duplicated
                        ' last slot is dropped by the ReDim below.
                        For j = i + 1 To br.Length - 1
                            br(j - 1) = br(j)
                        Next

                        Exit For
                    Else
                        ' Thrown before the array is touched, so a non-empty branch leaves the
                        ' construct unchanged.
                        Throw New Exception("A branch must be empty before it can be deleted.")
                    End If

                End If
            Next i

            'Preserve the items in the array.
            ReDim Preserve br(br.Length - 2)
            ' arrange positions
            If br.Length Mod 2 = 0 Then 'even no of branches
                ' After a removal, rows are spaced by square alone, not by square+20 as in the
                ' constructor; two remaining branches go to Y1-50 and Y1+50.
                Dim pos As Integer = Y1 + CInt(square / 2) - CInt(br.Length / 2) * (square)
                Dim movement As Integer
                For i = 0 To br.Length - 1
                    ' find the movement
                    movement = pos - br(i).Y1
                    ' Setting a branch's Y1 does not move its items, so the same movement is
                    ' passed to ShiftY, which moves the items and any nested construct.
                    br(i).Y1 = pos
                    ShiftY(movement, br(i))
                    pos = pos + square
                Next i
            Else 'odd no of branches
                ' An odd count again centres the middle row on Y1; three branches go to Y1-100, Y1
                ' and Y1+100.
                Dim pos As Integer = Y1 - CInt(br.Length / 2 - 0.5) * (square)
                Dim movement As Integer

                For i = 0 To br.Length - 1
                    'find the movement
                    movement = pos - br(i).Y1
                    br(i).Y1 = pos
                    ShiftY(movement, br(i))

                    pos = pos + square
                Next i
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Appends one branch in a new bottom slot, pads the branch end lines through FixORLengths,
    ''' then re-stacks all rows with spacing square.
    ''' </summary>
    Public Sub InsertSingleBranch()

        ' ReDim Preserve to the old length adds exactly one slot and keeps the existing branches.
        ReDim Preserve br(br.Length)
        Dim numBranch As Integer = br.Length
        Dim pos As Integer
        Dim movement As Integer
        ' The starting Y1 comes from the Branch constructor; the layout loop below moves the
        ' branch by whatever offset its slot needs.
        br(br.Length - 1) = New Branch(X1, 1, False)
        ' The new branch is already in the array here, so its last item is padded to the widest
        ' branch along with the others.
        FixORLengths()
        br(br.Length - 1).branchID = ID
        If numBranch Mod 2 = 0 Then 'even of branches
            ' Same centring as RemoveBranch: four branches at square 100 go to Y1-150, Y1-50,
            ' Y1+50 and Y1+150.
            pos = Y1 + CInt(square / 2) - CInt(numBranch / 2) * (square)
            For i = 0 To numBranch - 1
                ' find the movement
                movement = pos - br(i).Y1
                br(i).Y1 = pos
                ShiftY(movement, br(i))
                pos = pos + square
            Next i
        Else
            pos = Y1 - CInt(numBranch / 2 - 0.5) * (square)
            For i = 0 To numBranch - 1
                'find the movement
                movement = pos - br(i).Y1
                br(i).Y1 = pos
                ShiftY(movement, br(i))

                pos = pos + square
            Next i
        End If

    End Sub
    ''' <summary>
    ''' Moves every item of the branch by dy, freeMovement items included. Only items typed "OR"
    ''' recurse, so an OR_H has just its own Y1 moved.
    ''' </summary>
    Sub ShiftY(ByVal dy As Integer, ByRef branch As Branch)
        ' shift the y values of the whole branch
        Dim item As EntityItem = branch.Head
        Try
            Do While Not item Is Nothing
                ' A nested construct's own Y1 moves here, while its branches and their items move
                ' in the loop below.
                item.Value.Y1 += dy
                If item.Value.picElmType = "OR" Then
                    Dim childOR As ORConstruct = CType(item.Value, ORConstruct)
                    'shift each of the underlying branches
                    For i = 0 To childOR.br.Length - 1
                        childOR.br(i).Y1 += dy
                        ShiftY(dy, childOR.br(i))
                    Next
                End If
                item = item.NextItem
            Loop
        Catch ex As Exception
            Throw New Exception("Error shifting OR Construct vertically: " & ex.Message)
        End Try
    End Sub
    Public Sub ShiftRight(ByVal _shift As Integer)
        Shift(_shift)
    End Sub
    Public Sub ShiftLeft(ByVal _shift As Integer)
        Shift(-_shift)
    End Sub
    ''' <summary>
    ''' Moves this construct, each branch and every attached item sideways; nested OR constructs
    ''' recurse through Shift, so their own X1 and their branches follow.
    ''' </summary>
    Sub Shift(ByVal shift As Integer)
        Dim item As EntityItem
        Me.X1 += shift

        Try
            For i = 0 To br.Length - 1
                br(i).X1 += shift
                item = br(i).Head
                Do While Not item Is Nothing
                    If item.Value.picElmType = "OR" Then
                        Dim childOR As ORConstruct = CType(item.Value, ORConstruct)
                        childOR.Shift(shift)
                    Else
                        ' eg line or other non branch items
                        If Not item.Value.freeMovement Then
                            ' Items flagged freeMovement keep their X position here, even though
                            ' ShiftY moves them vertically.
                            item.Value.X1 += shift
                        End If
                        ' will not need to shift line tags and texts
                    End If
                    item = item.NextItem
                Loop
            Next i
        Catch exc As Exception
            Throw New Exception("Error drawing OR: " & exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the left circle's bounding square counts as a hit; Rectangle.Contains excludes its
    ''' right and bottom edges, so with defaults x runs from X1+10 to X1+29 and y from Y1+40 to
    ''' Y1+59.
    ''' </summary>
    Public Overrides Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim c_rect As New Rectangle(X1 + 10, Y1 + square / 2 - radius, 2 * radius, 2 * radius)
        Return c_rect.Contains(x, y)
    End Function
    ''' <summary>
    ''' Largest item count over all branches, never less than 1.
    ''' </summary>
    Private Function GetMaxElmNum() As Integer
        GetMaxElmNum = 1
        For i = 0 To br.Length - 1
            GetMaxElmNum = Math.Max(GetMaxElmNum, br(i).count)
        Next i
    End Function
    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim pen As New Pen(ForeColor, LineWidth)
        Dim font_family As New FontFamily("Arial")
        Dim font_style As System.Drawing.FontStyle = FontStyle.Regular
        Dim font_size As Single = 7
        Dim myFont As New Font(font_family, font_size, font_style)
        Dim string_format As New StringFormat
        string_format.LineAlignment = StringAlignment.Center
        string_format.Alignment = StringAlignment.Center
        ' The bars run from the circle to the centre lines of the first and last branches, so this
        ' needs at least one branch; it sits outside the Try, so an empty array fails without the
        ' wrapped message.
        Dim topPoint As Integer = br(0).Y1 + square / 2
        Dim bottomPoint As Integer = br(br.Length - 1).Y1 + square / 2
        Dim x As Integer
        'branch vertical line
        Dim gr_elm_rect As New Rectangle(X1 + 10, Y1 + square / 2 - radius, 2 * radius, 2 * radius)
        Try
            ' Selection changes the pen colour before any line is drawn, so bars, stubs and
            ' circles all appear highlighted; the four handles sit at the left circle's top,
            ' bottom, left and right.
            If Me.IsSelected Then 'draw grabhandle
                pen.Color = Me.HighlightColor
                DrawGrabHandle(g, gr_elm_rect.X + gr_elm_rect.Width / 2, gr_elm_rect.Y)
                DrawGrabHandle(g, gr_elm_rect.X + gr_elm_rect.Width / 2, gr_elm_rect.Y + gr_elm_rect.Height)
                DrawGrabHandle(g, gr_elm_rect.X, gr_elm_rect.Y + gr_elm_rect.Height / 2)
                DrawGrabHandle(g, gr_elm_rect.X + gr_elm_rect.Width, gr_elm_rect.Y + gr_elm_rect.Height / 2)
            End If

            ' The left bar runs through the circle's centre, X1+30 with defaults, and is split
            ' above and below the circle.
            x = X1 + 10 + radius
            g.DrawLine(pen, x, Y1 + square / 2 - radius, x, topPoint)
            g.DrawLine(pen, x, Y1 + square / 2 + radius, x, bottomPoint)
            'send to the first element
            g.DrawLine(pen, X1, Y1 + square / 2, X1 + 10, Y1 + square / 2)

            'draw little connecting lines
            For i = 0 To br.Length - 1
                ' With an odd count, the middle branch's centre line is the circle's centre line,
                ' so its stub starts at the circle's right edge rather than at the bar; with three
                ' branches this is index 1.
                If br.Length Mod 2 = 0 Or (br.Length Mod 2 <> 0 And i <> br.Length / 2 - 0.5) Then
                    'left
                    g.DrawLine(pen, x, br(i).Y1 + CInt(square / 2), x + radius + 10, br(i).Y1 + CInt(square / 2))
                Else
                    'left
                    g.DrawLine(pen, x + radius, br(i).Y1 + CInt(square / 2), x + radius + 10, br(i).Y1 + CInt(square / 2))
                End If
            Next i
            g.DrawEllipse(pen, gr_elm_rect)
            If Me.andOR = "OR" Then
                ' text_brush builds a new brush on each access, so the Using block disposes the
                ' one taken here.
                Using textBrush As SolidBrush = Me.text_brush
                    g.DrawString("OR", myFont, textBrush, gr_elm_rect, string_format)
                End Using
            ElseIf andOR = "AND" Then
                Using textBrush As SolidBrush = Me.text_brush
                    g.DrawString("&", myFont, textBrush, gr_elm_rect, string_format)
                End Using
            End If

            'do the right hand side
            x = X1 + width - 20
            ' x is now X1+width-20, the centre of the right circle placed below, so this side
            ' mirrors the left and its stubs meet the branches at X1+width-40.
            g.DrawLine(pen, x, Y1 + square / 2 - radius, x, topPoint)
            g.DrawLine(pen, x, Y1 + square / 2 + radius, x, bottomPoint)
            'send to the first element
            g.DrawLine(pen, x + radius, CInt(Y1 + square / 2), x + radius + 10, CInt(Y1 + square / 2))

            'draw little connecting lines
            For i = 0 To br.Length - 1
                ' Same middle-branch exception as on the left, with the stub starting at the
                ' circle's left edge.
                If br.Length Mod 2 = 0 Or (br.Length Mod 2 <> 0 And i <> br.Length / 2 - 0.5) Then
                    g.DrawLine(pen, x, br(i).Y1 + CInt(square / 2), x - radius - 10, br(i).Y1 + CInt(square / 2))
                Else
                    g.DrawLine(pen, x - radius, br(i).Y1 + CInt(square / 2), x - radius - 10, br(i).Y1 + CInt(square / 2))
                End If
            Next i
            ' Reuses the left circle's rectangle and moves only X, so both circles share height
            ' and size.
            gr_elm_rect.X = X1 + width - 30
            g.DrawEllipse(pen, gr_elm_rect)
            Dim item As EntityItem
            For i = 0 To br.Length - 1
                ' Branches and their items are drawn after the junction lines, so they paint over
                ' them.
                br(i).Draw(g)
                item = br(i).Head
                Do While Not item Is Nothing
                    item.Value.Draw(g)
                    item = item.NextItem
                Loop
            Next i
            Me.fill_brush.Dispose()
        Catch exc As Exception
            Throw New Exception("Error drawing OR: " & exc.Message)
        Finally
            ' The Finally disposes these even when drawing fails and the error is rewrapped.
            pen.Dispose()
            myFont.Dispose()
            font_family.Dispose()
            string_format.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Pads branches to the widest branch by resizing each branch's last item, which is cast to
    ''' PicLine and so must be one.
    ''' </summary>
    Sub FixORLengths()

        Dim item As EntityItem
        ' When every branch is zero wide, the branches are padded to square instead.
        Dim owidth As Integer = trueWidth

        Try
            If owidth = 0 Then owidth = square
            For i = 0 To br.Length - 1
                ' owidth is the largest trueWidth, so every branch passes this test and is padded.
                If br(i).trueWidth <= owidth Then
                    item = br(i).Head
                    ' Walks to the last item; a branch with no Head fails here, and the error is
                    ' rewrapped below.
                    Do While Not item.NextItem Is Nothing
                        item = item.NextItem
                    Loop
                    ' A branch of one item holds only the line, so the line takes the whole width;
                    ' otherwise it takes the shortfall, e.g. owidth 300 and a branch trueWidth of
                    ' 200 give a line of 100.
                    If br(i).count = 1 Then
                        ' only need to change line width
                        CType(item.Value, PicLine).width = owidth ' so they're kind of on the grid
                    Else
                        ' now fix the sidebar lime for the rest of them
                        'the last element will of course be the side bar
                        'the width is the orgridlimit minus the other branches width
                        CType(item.Value, PicLine).width = owidth - br(i).trueWidth ' so they're kind of on the grid
                    End If
                End If

            Next i
        Catch ex As Exception
            Throw New Exception("Error fixing OR lengths: " & ex.Message)
        End Try

    End Sub
End Class
''' <summary>
''' Variant whose branches sit at fixed rows square apart, starting at Y1 0 with X1 0, and whose
''' Draw paints only the items, joined by vertical lines within each branch.
''' </summary>
Public Class OR_H
    Inherits ORConstruct
    Public Sub New(ByVal _branchID As Guid, ByVal numBranch As Integer)
        MyBase.New(_branchID, numBranch, 0, 0)
        X1 = 0
        Y1 = 0
        ' Set after the base constructor has written "OR"; the loop below then replaces the base
        ' layout.
        picElmType = "OR_H"
        ' arrange the branches so that their point is in line rather than the OR
        For i = 0 To numBranch - 1
            br(i).Y1 = Y1 + i * square
            br(i).X1 = 0
            ' Relies on each new Branch already holding a head item; the head's width is zeroed so
            ' it takes no space.
            br(i).Head.Value.width = 0
        Next
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim pen As New Pen(ForeColor, LineWidth)
        ' want to connect an element to its successor
        Dim item As EntityItem
        Try
            For i = 0 To br.Length - 1
                item = br(i).Head
                Do While item IsNot Nothing
                    ' Copies this construct's displayUID to every item before drawing it.
                    If displayUID Then
                        item.Value.displayUID = True
                    Else
                        item.Value.displayUID = False
                    End If
                    item.Value.Draw(g)
                    item = item.NextItem
                Loop
                'Draw little vertical lines between elmnts of ORs
                item = br(i).Head.NextItem
                ' A branch that holds only its head item has nothing to join.
                If item Is Nothing Then Continue For
                ' Runs start at the second item; each run of consecutive items sharing a parentID
                ' becomes one vertical line from its first item to its last, at the item's X1 plus
                ' half a square.
                Dim tx As Integer = item.Value.X1 + square / 2
                Dim ty As Integer = item.Value.Y1
                Dim bx As Integer = tx
                Dim by As Integer = ty
                Do While item.NextItem IsNot Nothing

                    item = item.NextItem
                    ' Every item after the head is cast to PicEntity_H; any other type raises an
                    ' error that is rewrapped below.
                    If CType(item.PrevItem.Value, PicEntity_H).parentID = CType(item.Value, PicEntity_H).parentID Then
                        bx = item.Value.X1 + square / 2
                        by = item.Value.Y1
                    Else
                        ' The parentID has changed, so the previous run is drawn and a new one
                        ' starts here; a run of one item gives a zero-length line. For A and B
                        ' under one parent followed by C under another, A to B is drawn, then C
                        ' alone.
                        g.DrawLine(pen, tx, ty, bx, by)
                        tx = item.Value.X1 + square / 2
                        ty = item.Value.Y1
                        bx = tx
                        by = ty
                    End If
                Loop
                ' The last run has no later change to close it, so it is drawn after the loop.
                g.DrawLine(pen, tx, ty, bx, by)
            Next i

        Catch exc As Exception
            Throw New Exception("Error drawing OR_H: " & exc.Message)
        Finally
            pen.Dispose()
        End Try
    End Sub


End Class
