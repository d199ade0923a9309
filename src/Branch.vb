''' <summary>
''' Holds a horizontal chain of diagram elements as a doubly linked list of EntityItem nodes running
''' from Head to Tail. It keeps their X1 positions packed so each node starts where the previous one
''' ends. Add, InsertAt and Delete edit the chain and re-shift the nodes after the point of change,
''' while FixDrag re-packs the whole chain after elements have been moved. A node whose picElmType
''' is "OR" holds an ORConstruct whose br array is itself made of Branch objects, so the shifting,
''' selection and extent methods recurse through them. Each node added or inserted takes this
''' branch's ID as its branchID, and count tracks the node total.
''' </summary>
<Serializable()>
Public Class Branch
    Inherits PicElm
    ''' <summary>
    ''' First node of the chain; it is Nothing when the chain has no nodes, as after the
    ''' parameterless constructor or after deleting the last node.
    ''' </summary>
    Private mHead As EntityItem
    Public Property Head() As EntityItem
        Get
            Return mHead
        End Get
        Set(ByVal Value As EntityItem)
            mHead = Value
        End Set
    End Property
    ''' <summary>
    ''' Last node; Add appends after it, and Delete moves it back one node when the tail itself is
    ''' removed.
    ''' </summary>
    Private mTail As EntityItem
    Public Property Tail() As EntityItem
        Get
            Return mTail
        End Get
        Set(ByVal Value As EntityItem)
            mTail = Value
        End Set
    End Property
    ''' <summary>
    ''' Sums the widths of all nodes, so the branch length always follows its contents; assignments
    ''' are ignored. Widths 40, 80 and 40 give 160.
    ''' </summary>
    Public Overrides Property width() As Integer
        Get
            Dim phead As EntityItem = Head
            Dim total As Integer = 0
            While Not phead Is Nothing
                total += phead.Value.width
                phead = phead.NextItem
            End While
            Return total
        End Get
        Set(ByVal Value As Integer)
            'do nothing here.
        End Set
    End Property
    ''' <summary>
    ''' The same sum without the tail node's width: widths 40, 80 and 40 give 120. The loop reads
    ''' Head.NextItem first, so the chain must hold at least one node.
    ''' </summary>
    Public ReadOnly Property trueWidth() As Integer
        Get
            Dim phead As EntityItem = Head
            Dim total As Integer = 0
            While Not phead.NextItem Is Nothing
                total += phead.Value.width
                phead = phead.NextItem
            End While

            Return total
        End Get
    End Property
    Private mAnnotation As String = ""
    Public Property annotation() As String
        Get
            Return mAnnotation
        End Get
        Set(ByVal Value As String)
            mAnnotation = Value
        End Set
    End Property
    ''' <summary>
    ''' True when every node is a "Line", and also when the chain has no nodes; a single node of any
    ''' other type makes it False.
    ''' </summary>
    Public ReadOnly Property empty() As Boolean
        Get
            Dim phead As EntityItem = Head
            While Not phead Is Nothing
                If phead.Value.picElmType = "Line" Then
                    phead = phead.NextItem
                Else
                    Return False
                End If
            End While
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Node total, raised by Add and InsertAt and lowered by Delete; InsertAt checks it to spot a
    ''' branch holding only its starting line.
    ''' </summary>
    Public count As Integer = 0
    Sub New()
    End Sub
    ''' <summary>
    ''' Positions the branch, then adds one starting node at X1, Y1: a PicFiller when _filler is
    ''' True, else a PicLine. Both carry this branch's ID, so a branch built this way starts with
    ''' exactly one node.
    ''' </summary>
    Sub New(ByVal _x1 As Integer, ByVal _y1 As Integer, Optional ByVal _filler As Boolean = False)
        X1 = _x1
        Y1 = _y1
        picElmType = "Branch"
        If _filler Then
            Me.Add(New PicFiller(ID, X1, Y1))
        Else
            Me.Add(New PicLine(ID, X1, Y1))    'add an empty line to create a new branch
        End If
    End Sub
    ''' <summary>
    ''' Appends ent at the tail and lays it out. The first node takes the branch's X1, and each
    ''' later one starts at the previous node's X1 plus its width. Every node takes the branch's Y1.
    ''' After a node at X 100 with width 40, the new node gets X1 140.
    ''' </summary>
    Public Sub Add(ByVal ent As PicElm)
        Dim item As New EntityItem(ent)
        Try
            item.Value.branchID = ID
            ' Head is set only when the chain is empty, so for the first node Head and Tail end up
            ' as the same item, which the layout check below relies on.
            If Head Is Nothing Then
                Head = item
            End If
            If Tail Is Nothing Then
                Tail = item
            Else
                Tail.NextItem = item
                item.PrevItem = Tail
                Tail = item
            End If
            count += 1
            'the first entity starts at the head of the branch, the others follow the previous one
            If Tail Is Head Then
                Tail.Value.X1 = X1
            Else
                Tail.Value.X1 = Tail.PrevItem.Value.X1 + Tail.PrevItem.Value.width
            End If
            Tail.Value.Y1 = Y1
        Catch ex As Exception
            Throw New Exception("Error adding entity to a branch: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the node whose Value is the same object as index.Value, matched by reference and not
    ''' by node. By default it then slides every later node left by the removed width. With widths
    ''' 40, 80 and 40 at X 0, 40 and 120, deleting the middle node moves the last one to 40.
    ''' </summary>
    Public Sub Delete(ByRef index As EntityItem, Optional ByVal adjust As Boolean = True)
        Dim phead As EntityItem = mHead
        Try
            ' If no node matches, the walk runs past the tail, and reading phead.Value on Nothing
            ' throws; the catch turns that into the "no matching index" message.
            While phead.Value IsNot index.Value
                phead = phead.NextItem
            End While
            Dim removedWidth As Integer = phead.Value.width
            ' A single-node chain is emptied outright, and with phead set to Nothing there is
            ' nothing left to shift.
            If mHead.Value Is mTail.Value Then
                mHead = Nothing
                mTail = Nothing
                phead = Nothing

            Else
                ' Removing the head: the second node becomes Head, its back link is cleared, and
                ' the shift starts from it.
                If phead.Value Is mHead.Value Then
                    mHead = mHead.NextItem
                    mHead.PrevItem.NextItem = Nothing
                    mHead.PrevItem = Nothing
                    phead = mHead
                ElseIf phead.Value Is mTail.Value Then
                    ' Removing the tail: no node follows it, so phead is cleared and no shifting
                    ' happens.
                    mTail = mTail.PrevItem
                    mTail.NextItem = Nothing
                    phead.PrevItem = Nothing
                    phead = Nothing
                Else
                    ' Middle node: its neighbours are joined around it, its own links are cleared,
                    ' and phead moves to the following node so the shift starts there.
                    phead.PrevItem.NextItem = phead.NextItem
                    phead.NextItem.PrevItem = phead.PrevItem
                    phead.PrevItem = Nothing
                    Dim newphead As EntityItem = phead
                    phead = phead.NextItem
                    newphead.NextItem = Nothing
                    newphead = Nothing
                End If
            End If
            count -= 1
            ' OR nodes are moved through ShiftLeft so their sub-branches move with them; other
            ' nodes only have X1 lowered.
            If adjust Then
                While Not phead Is Nothing
                    If phead.Value.picElmType = "OR" Then
                        CType(phead.Value, ORConstruct).ShiftLeft(removedWidth)
                    Else
                        phead.Value.X1 -= removedWidth
                    End If
                    phead = phead.NextItem
                End While
            End If
        Catch ex As Exception
            ' Every exception in the block, including ones thrown while shifting, is reported with
            ' this same message.
            Throw New Exception("When deleting an EntityItem no matching index was found in the list.")
        End Try
    End Sub
    ''' <summary>
    ''' Puts item directly before index and pushes index and every later node right by item's width.
    ''' With index at X 100 and item 40 wide, item gets X1 100 and index moves to 140.
    ''' </summary>
    Public Sub InsertAt(ByVal index As EntityItem, ByVal item As EntityItem)
        Dim pIndex As EntityItem = index
        Dim offSet As Integer = item.Value.width
        Dim yShift As Integer = 0
        item.Value.branchID = ID
        ' This applies only when the branch holds a single node and that node is a Line; the line
        ' keeps its place in the chain but no longer adds to width.
        If count = 1 And pIndex.Value.picElmType = "Line" Then
            'reset the line (it's a placeholder)
            CType(pIndex.Value, PicLine).width = 0
        End If
        pIndex.Value.IsSelected = False
        Try
            ' Inserting before Head makes item the new Head; Tail is not changed because item
            ' always goes before an existing node.
            If pIndex Is Head Then
                item.NextItem = pIndex
                pIndex.PrevItem = item
                Head = item
            Else
                pIndex.PrevItem.NextItem = item
                item.PrevItem = pIndex.PrevItem
                pIndex.PrevItem = item
                item.NextItem = pIndex
            End If
            count += 1
            item.Value.X1 = pIndex.Value.X1
            ' yShift is the vertical distance item moves to reach index's row; InsertOR moves an
            ' OR's sub-branches by the same amount so they keep their place relative to it.
            yShift = pIndex.Value.Y1 - item.Value.Y1
            item.Value.Y1 = pIndex.Value.Y1
            If item.Value.picElmType = "OR" Then
                Me.InsertOR(item, yShift)
            End If
            ' The loop starts at index itself, so index and every node after it move right; nodes
            ' with freeMovement keep their X1.
            While Not pIndex Is Nothing
                If pIndex.Value.picElmType = "OR" Then
                    CType(pIndex.Value, ORConstruct).ShiftRight(offSet)
                Else
                    If Not pIndex.Value.freeMovement Then pIndex.Value.X1 += offSet
                End If
                pIndex = pIndex.NextItem
            End While
        Catch ex As Exception
            ' A Nothing index, or an index other than Head that has no PrevItem, throws inside the
            ' block and is reported with this message.
            Throw New Exception("When inserting an EntityItem no matching index was found in the list.")
        End Try
    End Sub
    ''' <summary>
    ''' Re-packs the chain from the head, moving every later node so it starts at the previous
    ''' node's X1 plus width; changeX is negative when a node sits too far right. A node at 150
    ''' after one at X 100 with width 40 gets changeX -10 and ends at 140. Head keeps its own
    ''' position.
    ''' </summary>
    Public Sub FixDrag()
        Try
            ' Reading Head.NextItem needs a non-empty chain; an empty one throws and is reported
            ' as a drag error.
            If Head.NextItem IsNot Nothing Then
                Dim phead As EntityItem = Head.NextItem
                Dim changeX As Integer = 0
                While phead IsNot Nothing
                    ' changeX is measured from the previous node as already corrected in this
                    ' pass. A freeMovement node keeps its X1, and the node after it is measured
                    ' from where that node stayed.
                    changeX = phead.PrevItem.Value.X1 + phead.PrevItem.Value.width - phead.Value.X1
                    If phead.Value.picElmType = "OR" Then
                        CType(phead.Value, ORConstruct).ShiftRight(changeX)
                    Else
                        If Not phead.Value.freeMovement Then phead.Value.X1 += changeX
                    End If
                    phead = phead.NextItem
                End While
            End If
        Catch ex As Exception
            Throw New Exception("Error fixing drag: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Lays out a newly inserted OR's sub-branches at its new place. Each sub-branch starts at the
    ''' OR's X1 with its first node 40 to the right, later nodes step by square, and every Y1 moves
    ''' by yShift. With the OR at X 200, a sub-branch's first node goes to 240 and the next to 240
    ''' plus square. Nested ORs get the same treatment recursively.
    ''' </summary>
    Private Sub InsertOR(ByVal item As EntityItem, ByVal yShift As Integer)
        Dim orElm As ORConstruct = CType(item.Value, ORConstruct)
        Try
            Dim i As Integer
            Dim pIndex As EntityItem
            For i = 0 To orElm.br.Length - 1
                orElm.br(i).X1 = item.Value.X1
                orElm.br(i).Y1 += yShift
                ' Each sub-branch needs at least one node; a Nothing Head throws and is reported
                ' as an OR insertion error.
                pIndex = orElm.br(i).Head
                pIndex.Value.X1 = item.Value.X1 + 40
                pIndex.Value.Y1 += yShift
                If pIndex.Value.picElmType = "OR" Then
                    Me.InsertOR(pIndex, yShift)
                End If
                pIndex = pIndex.NextItem
                While Not pIndex Is Nothing
                    ' Spacing here is a fixed square per node, not the previous node's width as in
                    ' Add.
                    pIndex.Value.X1 = pIndex.PrevItem.Value.X1 + square
                    pIndex.Value.Y1 += yShift
                    If pIndex.Value.picElmType = "OR" Then
                        Me.InsertOR(pIndex, yShift)
                    End If
                    pIndex = pIndex.NextItem
                End While
            Next
        Catch ex As Exception
            Throw New Exception("Error inserting OR branch: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Hit test on the branch line itself. x must lie strictly between X1 and X1 plus width, and y
    ''' must be less than 3 pixels from the line at Y1 plus half of square, so y from that line
    ''' minus 2 to plus 2 counts.
    ''' </summary>
    Public Overrides Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim res As Boolean = False
        Dim offSet As Integer = 3
        If x > X1 And x < X1 + width And Math.Abs(y - (Y1 + CInt(square / 2))) < offSet Then res = True
        Return res
    End Function
    ''' <summary>
    ''' Only the annotation text is drawn here, in 8 point Arial, 30 to the right of X1 with its top
    ''' 20 above the branch line; the nodes are not drawn by this method.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        'draw the annotation
        Dim fFamily As FontFamily = New FontFamily("Arial")
        Dim font As Font = New Font(fFamily, 8, FontStyle.Regular)
        ' The Using block disposes the brush obtained from text_brush once the text is drawn.
        Using textBrush As SolidBrush = text_brush
            g.DrawString(annotation, font, textBrush, X1 + 30, Y1 + CInt(square / 2) - 20)
        End Using
        font.Dispose()
        fFamily.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the element under (x, y), setting or clearing IsSelected on each visited node, and
    ''' returns its node or Nothing. Once anything is selected, later Entity nodes are not tested,
    ''' but a later OR or Line hit replaces the result. For an OR that is not hit itself, a hit on a
    ''' sub-branch line selects that sub-branch and returns the OR node. A node hit inside a
    ''' sub-branch takes precedence over that.
    ''' </summary>
    Function SelectObjectAt(ByVal x As Integer, ByVal y As Integer) As EntityItem
        Dim pHead As EntityItem = mHead
        Dim selectedItem As EntityItem = Nothing
        Dim selectedItemOR As EntityItem = Nothing
        Dim selectedOR As ORConstruct = Nothing
        Dim i As Integer
        Try
            While Not pHead Is Nothing
                If pHead.Value.picElmType = "Entity" Or pHead.Value.picElmType = "Entity_H" Then
                    ' Once anything is selected, later Entity nodes are only deselected, not
                    ' tested.
                    If selectedItem Is Nothing Then
                        If pHead.Value.IsAt(x, y) Then
                            pHead.Value.IsSelected = True
                            selectedItem = pHead
                        Else
                            pHead.Value.IsSelected = False
                        End If
                    Else
                        pHead.Value.IsSelected = False
                    End If
                ElseIf pHead.Value.picElmType = "OR" Or pHead.Value.picElmType = "OR_H" Then
                    If pHead.Value.IsAt(x, y) Then
                        pHead.Value.IsSelected = True
                        selectedItem = pHead
                    Else
                        pHead.Value.IsSelected = False
                    End If

                    ' Sub-branch lines are tested only when the OR itself was not hit; selecting
                    ' one leaves the OR's own IsSelected False, so the nested search below still
                    ' runs.
                    If Not pHead.Value.IsSelected Then
                        ' OR_H nodes are cast to ORConstruct as well, so they must be ORConstruct
                        ' instances.
                        selectedOR = CType(pHead.Value, ORConstruct)
                        For i = 0 To selectedOR.br.Length - 1
                            If selectedOR.br(i).IsAt(x, y) Then
                                selectedOR.br(i).IsSelected = True
                                selectedItem = pHead
                            Else
                                selectedOR.br(i).IsSelected = False
                            End If
                        Next
                    End If

                    If Not pHead.Value.IsSelected Then
                        For i = 0 To selectedOR.br.Length - 1
                            ' Each sub-branch search also clears selection on that sub-branch's
                            ' own nodes; the last sub-branch that returns a node sets the result.
                            selectedItemOR = selectedOR.br(i).SelectObjectAt(x, y)
                            If selectedItemOR IsNot Nothing Then
                                selectedItem = selectedItemOR
                            End If
                        Next
                    End If
                ElseIf pHead.Value.picElmType = "Line" Then
                    If pHead.Value.IsAt(x, y) Then
                        pHead.Value.IsSelected = True
                        selectedItem = pHead
                    Else
                        pHead.Value.IsSelected = False
                    End If
                End If
                pHead = pHead.NextItem
            End While
            Return selectedItem
        Catch ex As Exception
            Throw New Exception("Error selecting object: " & ex.Message)
        End Try
    End Function
    Public Sub ShiftUp(ByVal pixels As Integer)
        Shift(-pixels)
    End Sub
    Public Sub ShiftDown(ByVal pixels As Integer)
        Shift(pixels)
    End Sub
    ''' <summary>
    ''' Moves this branch and every node down by pixels, or up when pixels is negative. The OR
    ''' node's own Y1 moves too, and the method recurses into each OR's sub-branches so nested
    ''' content moves with it.
    ''' </summary>
    Public Sub Shift(ByVal pixels As Integer)
        Dim pHead As EntityItem = Head
        Try
            Y1 += pixels
            While Not pHead Is Nothing
                pHead.Value.Y1 += pixels
                If pHead.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = CType(pHead.Value, ORConstruct)
                    Dim i As Integer
                    For i = 0 To orElm.br.Length - 1
                        orElm.br(i).Shift(pixels)
                    Next
                End If
                pHead = pHead.NextItem
            End While
        Catch ex As Exception
            Throw New Exception("Error shifting object: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Every node gets Y1 = newPt, and each OR sub-branch keeps its offset from this branch. Branch
    ''' at 100, sub-branch at 160 and newPt 200 give nShift -60, which moves the sub-branch to 260.
    ''' oldY is read before Y1 changes.
    ''' </summary>
    Public Sub ShiftTo(ByVal newPt As Integer)
        Dim pHead As EntityItem = Head
        Try
            Dim nShift As Integer = 0
            Dim oldY As Integer = Y1
            Y1 = newPt
            While Not pHead Is Nothing
                If pHead.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = CType(pHead.Value, ORConstruct)
                    Dim i As Integer
                    For i = 0 To orElm.br.Length - 1
                        nShift = oldY - orElm.br(i).Y1
                        orElm.br(i).ShiftTo(newPt - nShift)
                    Next
                End If
                pHead.Value.Y1 = newPt
                pHead = pHead.NextItem
            End While
        Catch ex As Exception
            Throw New Exception("Error shifting object: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Vertical span of the branch's content, including nested OR sub-branches. The 10000 and
    ''' -10000 seeds assume all Y1 values lie between them. When no node counts, for example with
    ''' only zero-width lines, the result is -10000 - 10000 = -20000.
    ''' </summary>
    Public Function GetBranchHeight() As Integer
        Dim topPt As Integer = GetTopPoint(10000)
        Dim bottomPt As Integer = GetBottomPoint(-10000)
        Return (bottomPt - topPt)
    End Function
    ''' <summary>
    ''' Returns the smaller of topPoint and the smallest Y1 found. Non-Line nodes and Line nodes
    ''' with nonzero width count, while an OR counts through its sub-branches and not through its
    ''' own Y1. The running minimum is passed down into each sub-branch.
    ''' </summary>
    Public Function GetTopPoint(ByVal topPoint As Integer) As Integer
        Dim pHead As EntityItem = Head
        Try
            While Not pHead Is Nothing
                If pHead.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = CType(pHead.Value, ORConstruct)
                    Dim i As Integer
                    For i = 0 To orElm.br.Length - 1
                        topPoint = Math.Min(topPoint, orElm.br(i).GetTopPoint(topPoint))
                    Next
                ElseIf pHead.Value.picElmType <> "Line" Then
                    topPoint = Math.Min(topPoint, pHead.Value.Y1)
                ElseIf pHead.Value.picElmType = "Line" And pHead.Value.width <> 0 Then
                    topPoint = Math.Min(topPoint, pHead.Value.Y1)
                End If
                pHead = pHead.NextItem
            End While
            Return topPoint
        Catch ex As Exception
            Throw New Exception("Error getting top point: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Smallest Y1 among this branch and all nested OR sub-branches, using the branches' own Y1 and
    ''' not their nodes'; a branch with no ORs returns its own Y1.
    ''' </summary>
    Public Function GetTopBranch() As Integer
        Dim topPt As Integer = Y1
        Dim pHead As EntityItem = Head
        Try
            While Not pHead Is Nothing
                If pHead.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = CType(pHead.Value, ORConstruct)
                    Dim i As Integer
                    For i = 0 To orElm.br.Length - 1
                        topPt = Math.Min(topPt, orElm.br(i).GetTopBranch)
                    Next
                End If
                pHead = pHead.NextItem
            End While
            Return topPt
        Catch ex As Exception
            Throw New Exception("Error getting top branch: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Mirror of GetTopBranch: the largest Y1 among this branch and all nested OR sub-branches.
    ''' </summary>
    Public Function GetBottomBranch() As Integer
        Dim bottomPt As Integer = Y1
        Dim pHead As EntityItem = Head
        Try
            While Not pHead Is Nothing
                If pHead.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = CType(pHead.Value, ORConstruct)
                    Dim i As Integer
                    For i = 0 To orElm.br.Length - 1
                        bottomPt = Math.Max(bottomPt, orElm.br(i).GetBottomBranch)
                    Next
                End If
                pHead = pHead.NextItem
            End While
            Return bottomPt
        Catch ex As Exception
            Throw New Exception("Error getting bottom branch: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Mirror of GetTopPoint with the same rules for which nodes count, keeping the largest Y1
    ''' instead.
    ''' </summary>
    Public Function GetBottomPoint(ByVal bottomPoint As Integer) As Integer
        Dim pHead As EntityItem = Head
        Try
            While Not pHead Is Nothing
                If pHead.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = CType(pHead.Value, ORConstruct)
                    Dim i As Integer
                    For i = 0 To orElm.br.Length - 1
                        bottomPoint = Math.Max(bottomPoint, orElm.br(i).GetBottomPoint(bottomPoint))
                    Next
                ElseIf pHead.Value.picElmType <> "Line" Then
                    bottomPoint = Math.Max(bottomPoint, pHead.Value.Y1)
                ElseIf pHead.Value.picElmType = "Line" And pHead.Value.width <> 0 Then
                    bottomPoint = Math.Max(bottomPoint, pHead.Value.Y1)
                End If
                pHead = pHead.NextItem
            End While
            Return bottomPoint
        Catch ex As Exception
            Throw New Exception("Error getting bottom point: " & ex.Message)
        End Try
    End Function
End Class
