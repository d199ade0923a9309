Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Marked Serializable because LoadPictureBinary rebuilds whole instances with BinaryFormatter, so
''' every field type stored in this class must be serializable as well.
''' </summary>
<Serializable()>
Public Class Picture_FFBD
    Inherits Picture_Base

    ''' <summary>
    ''' Picture-level DataItems, matched by the nodeTag of each item's mValue. PopulateData merges
    ''' into this list and RemoveStaleRelationships prunes it. Draw, SelectObjectAt,
    ''' GetExtremePoints, ShiftX and ShiftDataItems only look at it while showData is True.
    ''' </summary>
    Public data As List(Of DataItem)
    ''' <summary>
    ''' While False, the data list is neither drawn, hit-tested, counted in the extents nor shifted,
    ''' and Draw also hides entities whose external flag is set.
    ''' </summary>
    Public showData As Boolean

    ''' <summary>
    ''' Starts with no data and showData off.
    ''' </summary>
    Public Sub New(_height As Integer, _width As Integer, _entityType As String, _pictureType As String)
        data = New List(Of DataItem)
        showData = False

        height = _height
        width = _width
        entityType = _entityType
        pictureType = _pictureType

        ' The root branch starts at (20,20). Its branchID is set to its own ID, which is the value
        ' AdjustORLengths and FixDrag reach through FindBranch when they stop climbing.
        elements = New Branch(20, 20, False)
        elements.branchID = elements.ID
        ' AdjustLayoutX places each element at the previous element's X1 plus its width. A
        ' zero-width head therefore puts the next element at the same X as the head.
        elements.Head.Value.width = 0

    End Sub

    ''' <summary>
    ''' New items go just before the tail of the root branch when nothing is selected. Otherwise
    ''' they go before the tail of the branch that holds the selected element, so they end up last
    ''' in that branch. PopulateData casts the value to PicEntity, so a non-entity element fails at
    ''' that step and the error is rewrapped.
    ''' </summary>
    Public Overrides Sub Add(_picElm As PicElm)
        Dim item As New EntityItem(_picElm)
        Try
            If SelectedElement Is Nothing Then
                InsertBefore(elements.Tail, item)
            Else
                Dim br As Branch = FindBranch(SelectedElement.Value, elements)
                InsertBefore(br.Tail, item)
            End If
            ' Runs after insertion, so the element is already in the tree when its inputs and
            ' outputs are merged into the picture-level list.
            PopulateData(item)
        Catch ex As Exception
            Throw New Exception("Error adding FFBD entity: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For each DataItem the entity reports, an existing item with the same nodeTag takes the
    ''' incoming name, number and trigger. A new item is appended only when no nodeTag matches. The
    ''' inner loop does not stop at the first match, so every list item sharing that nodeTag is
    ''' updated.
    ''' </summary>
    Public Sub PopulateData(ent As EntityItem)
        Try
            ' Pull data from the entity into the picture-level data list. Search for objects with matching nodetags first so they don't get duplicated
            Dim InputsAndOutputs As List(Of DataItem) = DirectCast(ent.Value, PicEntity).GetRelatedDataItems
            For Each dat As DataItem In InputsAndOutputs
                Dim matched As Boolean = False
                For Each picLevelData As DataItem In data
                    If picLevelData.mValue.nodeTag = dat.mValue.nodeTag Then
                        ' we have a match - this bit of data is already in the list. Do a deeper check making sure that more than just the nodetag matches
                        If picLevelData.mValue.name <> dat.mValue.name Then picLevelData.mValue.name = dat.mValue.name
                        If picLevelData.mValue.number <> dat.mValue.number Then picLevelData.mValue.number = dat.mValue.number
                        If picLevelData.mValue.trigger <> dat.mValue.trigger Then picLevelData.mValue.trigger = dat.mValue.trigger
                        ' Only a single-entry inputsTo or outputFrom is merged. For example, an
                        ' existing item with inputsTo [A] and an incoming [B] becomes [A, B]. An
                        ' incoming [B, C] adds nothing, because its Count is 2.
                        If dat.inputsTo.Count = 1 Then
                            If picLevelData.inputsTo.Contains(dat.inputsTo(0)) = False Then
                                picLevelData.inputsTo.Add(dat.inputsTo(0))
                            End If
                        End If
                        If dat.outputFrom.Count = 1 Then
                            If picLevelData.outputFrom.Contains(dat.outputFrom(0)) = False Then
                                picLevelData.outputFrom.Add(dat.outputFrom(0))
                            End If
                        End If
                        ' Records the match so the outer loop does not also append the incoming
                        ' item as a duplicate.
                        matched = True
                    End If
                Next
                If Not matched Then
                    ' this is a new DataItem - add it to the list
                    data.Add(dat)
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Error populating data items: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps every DataItem but empties both relationship lists. If RemoveStaleRelationships runs
    ''' straight afterwards, every item has zero inputs and zero outputs, so the data list ends up
    ''' empty.
    ''' </summary>
    Public Sub ClearRelationships()
        Try
            For Each item As DataItem In data
                item.inputsTo.Clear()
                item.outputFrom.Clear()
            Next
        Catch ex As Exception
            Throw New Exception("Error clearing relationships: " & ex.Message)
        End Try
    End Sub

    Public Sub RemoveStaleRelationships()
        Try
            ' At the picture/diagram data level, remove any relationship data for entities that don't exist in the relationship list any more
            Dim j As Integer = data.Count - 1
            For i As Integer = j To 0 Step -1
                ' An item survives when it has at least one input or at least one output. Both
                ' counts are always evaluated because And does not short-circuit.
                If data(i).inputsTo.Count = 0 And data(i).outputFrom.Count = 0 Then
                    data.RemoveAt(i)
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Error removing stale relationships: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at the first item whose Value.nodeTag equals the target's, and False for an
    ''' empty list. The ByRef target is only read.
    ''' </summary>
    Public Function ContainsData(ByRef target As DataItem) As Boolean
        For Each item As DataItem In data
            If item.Value.nodeTag = target.Value.nodeTag Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unlike PopulateData, this merges every entry of the target's inputsTo and outputFrom, not
    ''' just single-entry lists. It leaves name, number and trigger untouched, and it never appends
    ''' a target whose nodeTag is absent.
    ''' </summary>
    Public Sub UpdateIOData(ByRef target As DataItem)
        'For each DataItem, find the one in the list that matches and 
        For Each item As DataItem In data
            If item.mValue.nodeTag = target.mValue.nodeTag Then
                For i As Integer = 0 To target.inputsTo.Count - 1
                    If Not item.inputsTo.Contains(target.inputsTo(i)) Then
                        item.inputsTo.Add(target.inputsTo(i))
                    End If
                Next
                For i As Integer = 0 To target.outputFrom.Count - 1
                    If Not item.outputFrom.Contains(target.outputFrom(i)) Then
                        item.outputFrom.Add(target.outputFrom(i))
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns "Success" unchanged when the target sits in the root branch, because then nothing is
    ''' removed. For a nested branch, the owning construct is searched for under each top-level "OR"
    ''' element of the root. After removal the remaining branches are re-levelled and the tree is
    ''' moved vertically by GetCoords' coords(1).
    ''' </summary>
    Public Function DeleteSingleBranch(target As EntityItem) As String
        Dim br As Branch = FindBranch(target.Value, elements)
        Dim brORelm As ORConstruct = Nothing
        Dim ent As EntityItem = Nothing
        Dim msg As String = "Success"
        If br IsNot elements Then
            ' get the parent AndOrLoop/GoTo construct
            ent = elements.Head
            While ent IsNot Nothing
                If ent.Value.picElmType = "OR" Then
                    brORelm = FindOR(DirectCast(ent.Value, ORConstruct), br)
                    If brORelm IsNot Nothing Then
                        Exit While
                    End If
                End If
                ent = ent.NextItem
            End While
            ' A two-branch construct would keep only one branch, so the method refuses and returns
            ' guidance text instead of removing anything.
            If brORelm.br.Length = 2 Then
                msg = "If you only require one branch, then you should delete this AND/OR construct completely. Move the entities to another part fo the diagram and then right-click the AND/OR circle and select 'Delete entity'."
            Else
                ' Remove the branch
                brORelm.RemoveBranch(br.ID)
                ' adjust branche's heights
                For i As Integer = 0 To brORelm.br.Length - 1
                    br = brORelm.br(i)
                    StretchY(brORelm, br.ID)
                    ContractY(brORelm, br.ID)
                Next
                ' shift the picture up if it needs to be shifted up
                Dim coords(5) As Integer
                GetCoords(coords)
                ' Moves the whole element tree by the negative of coords(1). If coords(1) is the
                ' smallest Y, as GetExtremePoints computes it, the topmost element lands at Y 0.
                Shift(-coords(1), elements)
            End If
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Only elements typed "OR" are accepted, and anything else raises an exception with a
    ''' user-facing message. A new branch is appended to the construct, then the same re-levelling
    ''' and vertical normalisation as DeleteSingleBranch runs, and finally the construct is
    ''' deselected.
    ''' </summary>
    Public Sub AddSingleBranch(target As EntityItem)
        If target.Value.picElmType = "OR" Then
            Dim orElm As ORConstruct = DirectCast(target.Value, ORConstruct)
            ' Insert a branch at the end of the construct
            orElm.InsertSingleBranch()
            ' adjust branche's heights
            For i As Integer = 0 To orElm.br.Length - 1
                Dim br As Branch = orElm.br(i)
                StretchY(orElm, br.ID)
                ContractY(orElm, br.ID)
            Next
            ' shift the picture up if it needs to be shifted up
            Dim coords(5) As Integer
            GetCoords(coords)
            Shift(-coords(1), elements)
            orElm.IsSelected = False
        Else
            Throw New Exception("You must select an AND/OR item.")
        End If
    End Sub

    ''' <summary>
    ''' The branch height is captured before deletion so it can be compared afterwards. The owning
    ''' construct is looked up only when the branch is nested, by scanning the root's top-level "OR"
    ''' elements with FindOR.
    ''' </summary>
    Public Overrides Sub Cut(ByRef target As EntityItem)
        ' Every time something controlled by independent branches gets cut (AND/OR parallelism), then cut and then check
        ' if all of the branches are still level or if they need to be adjusted up/down
        Dim br As Branch = FindBranch(target.Value, elements)
        Dim ent As EntityItem = Nothing
        Dim brORelm As ORConstruct = Nothing
        ' Must be read before br.Delete, since the deletion can shrink the branch.
        Dim OriginalBranchHeight As Integer = GetBranchHeight(br)
        Try
            br.Delete(target, True)
            If br IsNot elements Then
                ' we have to find the ORConstruct that is holding this branch autoadjust the branch heights
                ent = elements.Head
                While ent IsNot Nothing
                    If ent.Value.picElmType = "OR" Then
                        brORelm = FindOR(DirectCast(ent.Value, ORConstruct), br)
                        If brORelm IsNot Nothing Then
                            Exit While
                        End If
                    End If
                    ent = ent.NextItem
                End While
                ' if the entity being cut is an OR - remove the ORbranch in the parent and adjust the other branches
                If target.Value.picElmType = "OR" Then
                    ' retraction is done automatically by the Cut in Branch.Delete. If everything else is an OR too
                    ' then all of the other branches should be pushed up to this point
                    ' Adjust the other branches so that they are all level
                    If GetBranchHeight(br) < OriginalBranchHeight Then
                        ContractY(brORelm, br.ID)
                    End If
                End If
                ' Runs for every nested cut, whatever the element type, so the construct and the
                ' constructs above it get matching branch lengths again.
                AdjustORLengths(brORelm)
            End If
        Catch ex As Exception
            Throw New Exception("Error cutting entity: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The index element decides the branch, and the new item is placed ahead of it. Add passes the
    ''' tail, so the tail stays last. The vertical shift at the end is applied to both the element
    ''' tree and the data items, which keeps data positioned relative to the diagram.
    ''' </summary>
    Public Sub InsertBefore(index As EntityItem, item As EntityItem)
        Dim br As Branch, ent As EntityItem = Nothing, brORelm As ORConstruct = Nothing
        Try
            br = FindBranch(index.Value, elements)
            ' Captured before InsertAt so the code can tell whether inserting a construct made
            ' this branch taller.
            Dim OriginalBranchHeight As Integer = br.GetBranchHeight()
            'stretch the width of the ORconstruct, since adding an entity is going to change it
            br.InsertAt(index, item)
            If br IsNot elements Then
                ' Adjust branche's lengths so that they are all same
                AdjustORLengths(GetOR(elements, br.branchID))
                ' if the entity being inserted is an OR - add the ORbranch and adjust the other branches
                If item.Value.picElmType = "OR" Then
                    ' stretch the branches so that they are all level
                    If OriginalBranchHeight < br.GetBranchHeight Then
                        brORelm = GetOR(elements, br.branchID)
                        StretchY(brORelm, br.ID)
                    End If
                End If
            End If
            Dim coords(5) As Integer
            GetCoords(coords)
            Shift(-coords(1), elements)
            ' ShiftDataItems moves the data only while showData is True, so hidden data keeps its
            ' old Y.
            ShiftDataItems(-coords(1))
        Catch ex As Exception
            Throw New Exception("Error inserting entity: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A positive dragWidth widens the Line just before index. If there is no Line there, a new
    ''' PicLine of that width is inserted at the index element's branch and position. A negative
    ''' drag can only shrink an existing Line, and its width is clamped at 0. For example, width 10
    ''' and drag -25 gives -15, which is reset to 0 while dragWidth becomes -10.
    ''' </summary>
    Public Sub DragRight(index As EntityItem, dragWidth As Integer)
        Try
            If index.PrevItem IsNot Nothing Then
                If index.PrevItem.Value.picElmType = "Line" Then
                    index.PrevItem.Value.width += dragWidth
                    If index.PrevItem.Value.width < 0 Then
                        dragWidth += Math.Abs(index.PrevItem.Value.width)
                        index.PrevItem.Value.width = 0
                    End If
                Else
                    ' A negative or zero drag with no preceding Line changes nothing.
                    If dragWidth > 0 Then
                        With index.Value
                            Dim itm As New EntityItem(New PicLine(.branchID, .X1, .Y1))
                            itm.Value.width = dragWidth
                            InsertBefore(index, itm)
                        End With
                    End If
                End If
            Else
                If dragWidth > 0 Then
                    With index.Value
                        Dim itm As New EntityItem(New PicLine(.branchID, .X1, .Y1))
                        itm.Value.width = dragWidth
                        InsertBefore(index, itm)
                    End With
                End If
            End If
            Dim br As Branch = FindBranch(index.Value, elements)
            If br IsNot elements Then
                AdjustORLengths(GetOR(elements, br.branchID))
            End If
            ' adjust branch lengths so they all move out by the same amount
            FixDrag(br)
        Catch ex As Exception
            Throw New Exception("Error dragging right: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the branch's own FixDrag, then recurses on the branch holding the construct that owns
    ''' this branch. The recursion returns True once the root is reached, so the Do loop body runs
    ''' at most once per level.
    ''' </summary>
    Private Function FixDrag(br As Branch) As Boolean

        Dim completedCheck As Boolean = False

        Try
            br.FixDrag()
            If br Is elements Then
                completedCheck = True
            End If
            Do Until completedCheck
                Dim brORelm As ORConstruct = GetOR(elements, br.branchID)
                Dim parentBranch As Branch = FindBranch(brORelm, elements)
                completedCheck = FixDrag(parentBranch)
            Loop
            Return completedCheck
        Catch ex As Exception
            Throw New Exception("Error fixing drag: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Adds dy to every element's Y1. For each construct it also moves every branch's Y1 and
    ''' recurses into that branch, so an entire nested subtree moves together. Data items are not
    ''' moved here.
    ''' </summary>
    Public Overrides Sub Shift(dy As Integer, ByRef br As Branch)

        ' This sub will also redraw FFBD constructs in their corrected positions, but it won't shift the picture on the canvas if it needs to be shifted up
        ' since the constructs always start at (0,0)

        Dim ent As EntityItem = br.Head
        Try
            While ent IsNot Nothing
                ent.Value.Y1 += dy
                With ent.Value
                    If .picElmType = "OR" Then
                        With DirectCast(ent.Value, ORConstruct)
                            For i As Integer = 0 To .br.Length - 1
                                .br(i).Y1 += dy
                                Shift(dy, .br(i))
                            Next
                        End With
                    End If
                End With
                ent = ent.NextItem
            End While
        Catch ex As Exception
            Throw New Exception("Error shifting picture: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the data items only while they are shown. Callers pass the same dy they gave to Shift.
    ''' </summary>
    Public Sub ShiftDataItems(dy As Integer)
        If showData Then
            For Each dat As DataItem In data
                dat.Value.Y1 += dy
            Next
        End If
    End Sub

    ''' <summary>
    ''' Skipped for constructs tagged "LOOP". For others, the middle branch at index Length\2 stays
    ''' put and gaps are checked outward from it. With 4 branches the pairs are (2,1), (1,0) and
    ''' (2,3). With 2 branches only (1,0) is checked. The branchID argument is not read by the
    ''' levelling.
    ''' </summary>
    Public Sub ContractY(parentORelm As ORConstruct, branchID As Guid)
        Try
            ' ensure that all of the branches are no longer than the square size
            If parentORelm.tag <> "LOOP" Then
                Dim j, h, topBranchHeight, bottomBranchHeight As Integer
                For j = parentORelm.br.Length \ 2 To 1 Step -1
                    topBranchHeight = parentORelm.br(j).GetTopBranch
                    bottomBranchHeight = parentORelm.br(j - 1).GetBottomBranch
                    h = topBranchHeight - bottomBranchHeight
                    ' Example: square 60 and gap 90 makes br(j-1).ShiftDown(30), so the gap
                    ' shrinks to the square size.
                    If h > parentORelm.square Then
                        parentORelm.br(j - 1).ShiftDown(h - parentORelm.square)
                    End If
                Next
                For j = parentORelm.br.Length \ 2 To parentORelm.br.Length - 2
                    bottomBranchHeight = parentORelm.br(j).GetBottomBranch
                    topBranchHeight = parentORelm.br(j + 1).GetTopBranch
                    h = topBranchHeight - bottomBranchHeight
                    If h > parentORelm.square Then
                        parentORelm.br(j + 1).ShiftUp(h - parentORelm.square)
                    End If
                Next
            End If
            ' continue on up the chain - find the $parent$ ORelm of the branch that was passed as a parameter
            Dim parentBranch As Branch = FindBranch(parentORelm, elements)
            Dim parentOR As ORConstruct = GetOR(elements, parentBranch.branchID)
            If parentOR IsNot Nothing Then
                ContractY(parentOR, parentBranch.ID)
            End If
        Catch ex As Exception
            Throw New Exception("Error contracting height: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ContractY with the opposite test, leaving "LOOP" constructs unlevelled and still
    ''' climbing to parent constructs. A gap at most square is widened to exactly square.
    ''' </summary>
    Public Sub StretchY(parentORelm As ORConstruct, branchID As Guid)
        Try
            ' ensure that all of the branches are as big as the square size
            If parentORelm.tag <> "LOOP" Then
                Dim j, h, topBranchHeight, bottomBranchHeight As Integer
                For j = parentORelm.br.Length \ 2 To 1 Step -1
                    topBranchHeight = parentORelm.br(j).GetTopBranch
                    bottomBranchHeight = parentORelm.br(j - 1).GetBottomBranch
                    h = topBranchHeight - bottomBranchHeight
                    ' Example: square 60 and gap 40 makes br(j-1).ShiftUp(20). A gap of exactly 60
                    ' calls ShiftUp(0).
                    If h <= parentORelm.square Then
                        parentORelm.br(j - 1).ShiftUp(parentORelm.square - h)
                    End If
                Next
                For j = parentORelm.br.Length \ 2 To parentORelm.br.Length - 2
                    bottomBranchHeight = parentORelm.br(j).GetBottomBranch
                    topBranchHeight = parentORelm.br(j + 1).GetTopBranch
                    h = topBranchHeight - bottomBranchHeight
                    If h <= parentORelm.square Then
                        parentORelm.br(j + 1).ShiftDown(parentORelm.square - h)
                    End If
                Next
            End If
            ' continue on up the chain - find the $parent$ ORelm of the branch that was passed as a parameter
            Dim parentBranch As Branch = FindBranch(parentORelm, elements)
            Dim parentOR As ORConstruct = GetOR(elements, parentBranch.branchID)
            If parentOR IsNot Nothing Then
                StretchY(parentOR, parentBranch.ID)
            End If
        Catch ex As Exception
            Throw New Exception("Error stretching height: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Searches depth-first from br, descending only into elements typed "OR". It returns the
    ''' construct whose ID equals parentOR_ID, or Nothing when none matches.
    ''' </summary>
    Public Function GetOR(br As Branch, parentOR_ID As Guid) As ORConstruct
        Dim ent As EntityItem = br.Head
        Dim ord As ORConstruct = Nothing
        Try
            Do Until ent Is Nothing
                If ent.Value.picElmType = "OR" Then
                    Dim orElm As ORConstruct = DirectCast(ent.Value, ORConstruct)
                    If orElm.ID = parentOR_ID Then
                        ord = orElm
                    Else
                        For i As Integer = 0 To orElm.br.Length - 1
                            ord = GetOR(orElm.br(i), parentOR_ID)
                            If ord IsNot Nothing Then
                                Exit For
                            End If
                        Next
                    End If
                End If
                If ord IsNot Nothing Then
                    Exit Do
                End If
                ent = ent.NextItem
            Loop
            Return ord
        Catch ex As Exception
            Throw New Exception("Error finding OR: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Calls FixORLengths on this construct, then walks to the construct owning the branch that
    ''' holds it. The climb continues until a construct sits directly in the root branch. A
    ''' construct already in the root ends the work after its own call.
    ''' </summary>
    Public Function AdjustORLengths(ORelm As ORConstruct) As Boolean

        ' Since drawing $up$ the chain from this point will fix the branch start and end points (start: same start as OR, end: immediately after other entities,
        ' and will automatically push the entities after the OR out, only the ORelm needs to be adjusted.

        Dim brORelm As ORConstruct
        Dim completedCheck As Boolean = False

        Try
            ORelm.FixORLengths()
            If FindBranch(ORelm, elements) Is elements Then
                completedCheck = True
            End If
            Do Until completedCheck
                Dim br As Branch = FindBranch(ORelm, elements)
                brORelm = GetOR(elements, br.branchID)
                ORelm = brORelm
                completedCheck = AdjustORLengths(ORelm)
            Loop
            Return completedCheck
        Catch ex As Exception
            Throw New Exception("Error adjusting OR lengths: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the first branch, searched depth-first through nested constructs, that contains an
    ''' element with the same branchID as index. It returns Nothing when no element matches.
    ''' </summary>
    Public Overrides Function FindBranch(index As PicElm, br As Branch) As Branch
        Dim ent As EntityItem = br.Head
        Dim b As Branch = Nothing
        Try
            Do Until ent Is Nothing
                If ent.Value.branchID = index.branchID Then
                    b = br
                ElseIf ent.Value.picElmType = "OR" Then
                    With DirectCast(ent.Value, ORConstruct)
                        For i As Integer = 0 To .br.Length - 1
                            b = FindBranch(index, .br(i))
                            If b IsNot Nothing Then
                                Exit For
                            End If
                        Next
                    End With
                End If
                If b IsNot Nothing Then
                    Exit Do
                End If
                ent = ent.NextItem
            Loop
            Return b
        Catch ex As Exception
            Throw New Exception("Error finding branch: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns orElm itself when its ID equals br.branchID. Otherwise it scans elements typed "OR"
    ''' or "LOOP" inside each of its branches, recursing until a construct with that ID is found,
    ''' and returns Nothing if none is.
    ''' </summary>
    Private Function FindOR(orElm As ORConstruct, br As Branch) As ORConstruct
        Dim parentOR As ORConstruct = Nothing, ent As EntityItem = Nothing
        Try
            If orElm.ID = br.branchID Then
                parentOR = orElm
            Else
                For i As Integer = 0 To orElm.br.Length - 1
                    ent = orElm.br(i).Head
                    While ent IsNot Nothing
                        If ent.Value.picElmType = "OR" Or ent.Value.picElmType = "LOOP" Then
                            If ent.Value.ID = br.branchID Then
                                parentOR = DirectCast(ent.Value, ORConstruct)
                            Else
                                parentOR = FindOR(DirectCast(ent.Value, ORConstruct), br)
                                If parentOR IsNot Nothing Then
                                    Exit For
                                End If
                            End If
                        End If
                        If parentOR IsNot Nothing Then
                            Exit While
                        End If
                        ent = ent.NextItem
                    End While
                Next
            End If
            Return parentOR
        Catch ex As Exception
            Throw New Exception("Error finding OR: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Data links and data names are drawn first, and then the top-level elements are drawn. Pen
    ''' colour, pen width and the square used to find centres all come from the root's head element.
    ''' </summary>
    Public Overrides Sub Draw(g As Graphics, viewMatrix As Drawing2D.Matrix)

        ' detailed design diagram drawing engine only draws ffbd - since it contains the actions and their states
        Dim ent As EntityItem = elements.Head
        Dim cx1, cy1, X2, Y2 As Integer
        Dim p1, p2 As Point

        Dim square As Decimal = elements.Head.Value.square
        Dim myPen As New Pen(elements.Head.Value.ForeColor, elements.Head.Value.LineWidth)

        Try

            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            ' Appends viewMatrix to the Graphics' existing transform, so everything drawn
            ' afterwards uses the combined view.
            g.MultiplyTransform(viewMatrix, Drawing2D.MatrixOrder.Append)

            If showData Then
                For Each dat As DataItem In data
                    ' Lines join centres, for example X1 10 and square 40 give centre X 30.
                    ' Decimal halves are rounded on assignment to Integer.
                    cx1 = dat.mValue.X1 + (square / 2)
                    cy1 = dat.mValue.Y1 + (square / 2)
                    p1 = New Point(cx1, cy1)
                    For Each inputEnt As PicEntity In dat.inputsTo
                        X2 = inputEnt.X1 + (square / 2)
                        Y2 = inputEnt.Y1 + (square / 2)
                        p2 = New Point(X2, Y2)
                        g.DrawLine(myPen, cx1, cy1, X2, Y2)
                        ' For inputs the arrow points from the data centre toward the entity
                        ' centre. For outputs the points are reversed so the arrow points at the
                        ' data.
                        Using arrow As Drawing2D.GraphicsPath = GetArrowPath(p2, p1, "Input", dat.mValue.trigger)
                            g.FillPath(Brushes.Black, arrow)
                        End Using
                    Next
                    p2 = New Point(cx1, cy1)
                    For Each outputEnt As PicEntity In dat.outputFrom
                        X2 = outputEnt.X1 + (square / 2)
                        Y2 = outputEnt.Y1 + (square / 2)
                        p1 = New Point(X2, Y2)
                        g.DrawLine(myPen, cx1, cy1, X2, Y2)
                        Using arrow As Drawing2D.GraphicsPath = GetArrowPath(p2, p1, "Output", dat.mValue.trigger)
                            g.FillPath(Brushes.Black, arrow)
                        End Using
                    Next
                Next
                ' only want to draw the data name below any associations from input-side
                For Each dat As DataItem In data
                    dat.mValue.Draw(g)
                Next
            End If

            If pictureType = "FFBD" Then
                AdjustLayoutX(elements)
            End If

            While ent IsNot Nothing
                If showUID Then
                    ent.Value.displayUID = True
                Else
                    ent.Value.displayUID = False
                End If
                ' External entities stay hidden unless data display is on.
                If showData = False And ent.Value.external = True Then

                Else
                    ent.Value.Draw(g)
                End If
                ent = ent.NextItem
            End While

        Catch ex As Exception
            Throw New Exception("Error drawing Picture_FFBD: " & ex.Message)
        Finally
            myPen.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Returns an arrowhead whose tip sits tipDistance pixels short of Pnt1 along the line toward
    ''' Pnt2, rotated to point at Pnt1. Coincident points make length 0, and the Decimal division
    ''' then throws, which is rewrapped.
    ''' </summary>
    Private Function GetArrowPath(Pnt1 As Point, Pnt2 As Point, arrowType As String, trigger As Boolean) As Drawing2D.GraphicsPath
        Dim dX As Decimal, dY As Decimal, length As Decimal, cX As Decimal, angle As Decimal
        Dim myMatrix As New System.Drawing.Drawing2D.Matrix, cP As New Point(0, 0)
        Dim arrowPath As New Drawing2D.GraphicsPath
        Dim triangle() As Point = New Point(4) {}
        Dim tipDistance As Integer

        Try

            ' Matrix myMatrix
            ' Point cp = Collision Point
            ' GraphicsPath arrowPath = the picture of the arrow

            If arrowType = "Input" Then
                ' Input arrows stop 51 px and output arrows 37 px from Pnt1. Any other arrowType
                ' leaves 0, which puts the tip at Pnt1.
                tipDistance = 51
            ElseIf arrowType = "Output" Then
                tipDistance = 37
            End If

            ' Find length of line linking nodes
            dX = Pnt1.X - Pnt2.X
            dY = Pnt1.Y - Pnt2.Y
            length = CDec(((dX ^ 2) + (dY ^ 2)) ^ 0.5)

            ' Find the point of collision with objects' perimeter - cP
            cP.X = CInt(Pnt1.X - (tipDistance * dX) / length)
            cP.Y = CInt(Pnt1.Y - (tipDistance * dY) / length)

            ' Find angle to rotate arrow - angle
            cX = dX / length
            ' Example: Pnt1 (100,0) and Pnt2 (0,0) give cX 1 and acos 0. Pnt2.Y is not below cP.Y,
            ' so the angle is 90. The upward-pointing triangle at (49,0) then turns to point
            ' right, toward Pnt1.
            If Pnt2.Y < cP.Y Then
                angle = CDec(90 + Math.Acos(CDbl(cX)) * 180 / Math.PI)
            Else
                angle = CDec(90 - Math.Acos(CDbl(cX)) * 180 / Math.PI)
            End If

            ' Setup the GraphicsPath to the unrotated triangle
            triangle(0) = New Point(cP.X, cP.Y)
            triangle(1) = New Point(cP.X - 3, cP.Y + 5)
            triangle(2) = New Point(cP.X, cP.Y + 3)
            triangle(3) = New Point(cP.X + 3, cP.Y + 5)
            triangle(4) = New Point(cP)
            arrowPath.AddPolygon(triangle)
            ' Rotate the GraphicsPath around the collision point
            myMatrix.RotateAt(CSng(angle), cP)
            arrowPath.Transform(myMatrix)
            ' A trigger input gets a second arrowhead 5 px further back along the line, giving a
            ' double arrow.
            If trigger And arrowType = "Input" Then
                Dim cP2 As New Point(0, 0)
                Dim arrowPath2 As New Drawing2D.GraphicsPath
                cP2.X = CInt(Pnt1.X - ((tipDistance + 5) * dX) / length)
                cP2.Y = CInt(Pnt1.Y - ((tipDistance + 5) * dY) / length)
                triangle(0) = New Point(cP2.X, cP2.Y)
                triangle(1) = New Point(cP2.X - 3, cP2.Y + 5)
                triangle(2) = New Point(cP2.X, cP2.Y + 3)
                triangle(3) = New Point(cP2.X + 3, cP2.Y + 5)
                triangle(4) = New Point(cP2)
                arrowPath2.AddPolygon(triangle)
                ' Reset so the second rotation does not compound with the first.
                myMatrix.Reset()
                myMatrix.RotateAt(CSng(angle), cP2)
                arrowPath2.Transform(myMatrix)
                arrowPath.AddPath(arrowPath2, False)
                arrowPath2.Dispose()
            End If
            myMatrix.Dispose()
            Return arrowPath
        Catch ex As Exception
            Throw New Exception("Error getting arrow path: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Clears the selection first. While data is shown, every data item's IsSelected flag is
    ''' refreshed and the last hit item wins, wrapped in a fresh EntityItem that belongs to no
    ''' branch. Element hit-testing runs only when no data item was hit.
    ''' </summary>
    Public Overrides Sub SelectObjectAt(x As Integer, y As Integer)
        Try
            SelectedElement = Nothing
            If showData Then
                For Each dat As DataItem In data
                    If dat.mValue.IsAt(x, y) Then
                        dat.mValue.IsSelected = True
                        SelectedElement = New EntityItem(dat.mValue)
                    Else
                        dat.mValue.IsSelected = False
                    End If
                Next
            End If
            If SelectedElement Is Nothing Then
                SelectedElement = elements.SelectObjectAt(x, y)
            End If
        Catch ex As Exception
            Throw New Exception("Error selecting object: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The first element goes to br.X1 in the root, or 40 px further right in a nested branch. Each
    ''' later element follows at previous X1 plus width. Example: head at 20 with width 0, then an
    ''' entity of width 80 at 20, then the next at 100. Constructs pass their X1 to every branch and
    ''' recurse, and br.Head must exist.
    ''' </summary>
    Public Sub AdjustLayoutX(br As Branch)
        ' Sets all elements to be left-justified and flush together in x direction
        ' but only if they use left justification
        Dim ent As EntityItem = br.Head, brORelm As ORConstruct
        Try
            If br Is elements Then
                ent.Value.X1 = br.X1
            Else
                ent.Value.X1 = br.X1 + 40
            End If
            If ent.Value.picElmType = "OR" Then
                brORelm = DirectCast(ent.Value, ORConstruct)
                For i As Integer = 0 To brORelm.br.Length - 1
                    brORelm.br(i).X1 = ent.Value.X1
                    AdjustLayoutX(brORelm.br(i))
                Next
            End If
            ent = ent.NextItem
            While ent IsNot Nothing
                If ent.Value.picElmType = "OR" Then
                    ent.Value.X1 = ent.PrevItem.Value.X1 + ent.PrevItem.Value.width
                    brORelm = DirectCast(ent.Value, ORConstruct)
                    For i As Integer = 0 To brORelm.br.Length - 1
                        brORelm.br(i).X1 = ent.Value.X1
                        AdjustLayoutX(brORelm.br(i))
                    Next
                Else
                    ' Non-construct elements with freeMovement keep their own X1. Elements after
                    ' them are still placed relative to that X1.
                    If ent.Value.freeMovement Then

                    Else
                        ent.Value.X1 = ent.PrevItem.Value.X1 + ent.PrevItem.Value.width
                    End If
                End If
                ent = ent.NextItem
            End While
        Catch ex As Exception
            Throw New Exception("Error adjusting layout: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' coords holds min X, min Y, max X, max Y, and then the largest square twice at indexes 4 and
    ''' 5. The caller must seed it before calling. Zero-width Lines are ignored.
    ''' </summary>
    Public Overrides Sub GetExtremePoints(ByRef coords() As Integer, ByRef br As Branch)

        Dim ent As EntityItem = br.Head, OR_elm As ORConstruct = Nothing
        Dim j As Integer
        Try
            Do Until ent Is Nothing
                If ent.Value.picElmType = "OR" Then
                    OR_elm = DirectCast(ent.Value, ORConstruct)
                    For j = 0 To OR_elm.br.Length - 1
                        GetExtremePoints(coords, OR_elm.br(j))
                    Next
                    ' After a construct's branches are scanned, max X grows by the largest square
                    ' seen so far, leaving room for a closing element.
                    coords(2) += coords(4)
                ElseIf ent.Value.picElmType <> "Line" Or (ent.Value.picElmType = "Line" And ent.Value.width <> 0) Then
                    coords(0) = Math.Min(coords(0), ent.Value.X1)
                    coords(1) = Math.Min(coords(1), ent.Value.Y1)
                    coords(2) = Math.Max(coords(2), ent.Value.X1)
                    coords(3) = Math.Max(coords(3), ent.Value.Y1)
                    coords(4) = Convert.ToInt32(Math.Max(coords(4), ent.Value.square))
                    coords(5) = Convert.ToInt32(Math.Max(coords(5), ent.Value.square))
                End If
                ent = ent.NextItem
            Loop

            ' make sure that all of the data objects are also accounted for
            If showData Then
                For Each dat As DataItem In data
                    coords(0) = Math.Min(coords(0), dat.mValue.X1)
                    coords(1) = Math.Min(coords(1), dat.mValue.Y1)
                    coords(2) = Math.Max(coords(2), dat.mValue.X1)
                    coords(3) = Math.Max(coords(3), dat.mValue.Y1)
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Error getting extreme points: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Subtracts dx, which is the opposite sign convention to Shift. Only top-level elements and
    ''' shown data items move, and nested branches are not visited.
    ''' </summary>
    Public Sub ShiftX(dx As Integer)

        Dim ent As EntityItem = elements.Head
        Try

            While ent IsNot Nothing
                ent.Value.X1 -= dx
                ent = ent.NextItem
            End While

            If showData Then
                For Each dat As DataItem In data
                    dat.Value.X1 -= dx
                Next
            End If

        Catch ex As Exception
            Throw New Exception("Error shifting picture: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the whole element tree by -dy, but the data items stay where they are.
    ''' </summary>
    Public Sub ShiftY(dy As Integer)

        Try
            Shift(-dy, elements)
        Catch ex As Exception
            Throw New Exception("Error shifting picture: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Depth-first search that descends into constructs before checking later siblings. It returns
    ''' the first "Entity" whose nodeTag matches, or Nothing.
    ''' </summary>
    Public Overrides Function GetEntityRecursive(nodetag As Integer, ByRef br As Branch) As PicEntity
        ' Use a recursive approach to finding the entity requested
        Dim ent As EntityItem = br.Head
        Dim ent_found As PicEntity = Nothing
        Try
            Do Until ent Is Nothing
                If ent.Value.picElmType = "OR" Then
                    ' Get an entity from looking into an OR construct
                    With DirectCast(ent.Value, ORConstruct)
                        For i As Integer = 0 To .br.Length - 1
                            ent_found = GetEntityRecursive(nodetag, .br(i))
                            If ent_found IsNot Nothing Then
                                Exit For
                            End If
                        Next
                    End With
                ElseIf ent.Value.picElmType = "Entity" Then
                    If DirectCast(ent.Value, PicEntity).nodeTag = nodetag Then
                        ent_found = DirectCast(ent.Value, PicEntity)
                        Exit Do
                    End If
                End If
                If ent_found IsNot Nothing Then
                    Exit Do
                End If
                ent = ent.NextItem
            Loop
            Return ent_found
        Catch ex As Exception
            Throw New Exception("Error doing recursive Entity search: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Collects every "Entity" in branch order. Each construct's branch contents are spliced in at
    ''' the construct's position, and other element types are skipped.
    ''' </summary>
    Public Overrides Function GetEntityListRecursive(br As Branch) As List(Of EntityItem)
        Dim entList As New List(Of EntityItem), ent As EntityItem = br.Head
        Try
            Do Until ent Is Nothing
                If ent.Value.picElmType = "Entity" Then
                    ' The current element is an Entity. Add it to the list
                    entList.Add(ent)
                ElseIf ent.Value.picElmType = "OR" Then
                    ' Get an entity from looking into an OR construct
                    With DirectCast(ent.Value, ORConstruct)
                        For i As Integer = 0 To .br.Count - 1
                            entList.AddRange(GetEntityListRecursive(.br(i)))
                        Next
                    End With
                End If
                ent = ent.NextItem
            Loop
            Return entList
        Catch ex As Exception
            Throw New Exception("Error doing recursive Entity list search: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' SelectedElement must hold an ORConstruct. The cast sits outside the Try, so a failed cast is
    ''' not rewrapped. Every branch marked selected receives the annotation and is then deselected.
    ''' </summary>
    Public Sub Annotate(annotation As String, x As Integer, y As Integer)
        Dim orElm As ORConstruct = DirectCast(SelectedElement.Value, ORConstruct)
        Try
            For i As Integer = 0 To orElm.br.Length - 1
                If orElm.br(i).IsSelected Then
                    orElm.br(i).annotation = annotation
                    orElm.br(i).IsSelected = False
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Error doing annotation: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' maxNum is ByRef and accumulates across the recursion, and the return values of the inner
    ''' calls are ignored. Only the last dot-separated segment of each number counts. Example: "1.2"
    ''' and "1.5" with maxNum 0 give "6". A non-numeric last segment makes CInt throw.
    ''' </summary>
    Public Overrides Function RecursiveGetNextNumber(ByRef br As Branch, ByRef maxNum As Integer) As String

        Dim ent As EntityItem = br.Head

        Try
            Do Until ent Is Nothing
                If ent.Value.picElmType = "Entity" Then
                    With DirectCast(ent.Value, PicEntity)
                        Dim arr() As String = .number.Split(".")
                        Dim strMaxNum As String = arr(arr.Length - 1)
                        maxNum = Math.Max(maxNum, CInt(strMaxNum))
                    End With
                ElseIf ent.Value.picElmType = "OR" Then
                    With DirectCast(ent.Value, ORConstruct)
                        For i As Integer = 0 To .br.Length - 1
                            RecursiveGetNextNumber(.br(i), maxNum)
                        Next
                    End With
                End If
                ent = ent.NextItem
            Loop

            ' return the next number in the sequence
            Return CStr(maxNum + 1)

        Catch ex As Exception
            Throw New Exception("Error doing recursive getNextNumber: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' GetDiagram writes the stored bytes into a memory stream that starts at 60000 bytes of
    ''' capacity and grows as needed. The stream is rewound and then deserialized through
    ''' DiagramBinder. On any error the user may view the inner exception, and Nothing is returned,
    ''' so callers must handle Nothing.
    ''' </summary>
    Public Shared Function LoadPictureBinary(curObject As BO.Entity, diagramtype As String) As Picture_FFBD
        Dim pic As Picture_FFBD
        Dim streamLen As Long = 60000
        Try
            Dim oStream As New MemoryStream(streamLen)
            Dim oBWriter As New BinaryWriter(oStream)
            ' use an instance of formatter so that we can save the dataset in .net 2.0 format to the database,
            ' and be able to read it in .net 3.5
            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter With {.Binder = New DiagramBinder}
            ' get the picture into the memory stream
            curObject.GetDiagram(oBWriter, diagramtype)
            ' Rewinds the stream, because the formatter would otherwise start reading where the
            ' writer stopped.
            oStream.Seek(0, SeekOrigin.Begin)
            pic = DirectCast(formatter.Deserialize(oStream), Picture_FFBD)
            oStream.Close()
            Return pic
        Catch ex As Exception
            If MessageBox.Show(ex.Message & vbCrLf &
                "Show internal error?", "Save Error", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                = Windows.Forms.DialogResult.Yes Then
                MessageBox.Show(If(ex.InnerException IsNot Nothing, ex.InnerException, ex).ToString, "Internal Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Passes straight to the entity's RemoveDiagram for the given diagram type and does not touch
    ''' this picture.
    ''' </summary>
    Public Sub RemovePictureBinary(ByRef curObject As BO.Entity, diagramType As String)
        curObject.RemoveDiagram(diagramType)
    End Sub

End Class
