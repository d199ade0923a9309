Imports OCDb.BO

''' <summary>
''' Draws a tree: the root branch holds OR_H groups, and each group keeps one Branch per tree level
''' in its br array. AddHierarchy fills those levels from a TreeNode and lays them out bottom-up so
''' each parent sits over the midpoint of its children, and GetExtremePoints measures a group as a
''' whole. Cut does nothing here, so Delete only re-measures this picture.
''' </summary>
<Serializable()> Public Class Picture_Hierarchy
    Inherits Picture_Base

    ''' <summary>
    ''' The root branch starts at y 0 and x = CInt((width - 50) / 2). Because "/" yields a Double,
    ''' width 650 gives 300, while width 651 gives 300.5, which CInt rounds to the even 300.
    ''' </summary>
    Public Sub New(ByVal _height As Integer, ByVal _width As Integer, ByVal _entityType As String, ByVal _pictureType As String)
        entityType = _entityType
        pictureType = _pictureType
        height = _height
        width = _width
        elements = New Branch(CInt((width - 50) / 2), 0, False)
        elements.branchID = elements.ID
        elements.Head.Value.width = 0
    End Sub

    Public Overrides Sub Cut(ByRef target As EntityItem)
        ' Nothing to do
    End Sub

    ''' <summary>
    ''' Looks only at br's own items and returns br when any of them carries index.branchID,
    ''' otherwise Nothing; the level branches inside an OR_H are not searched.
    ''' </summary>
    Public Overrides Function FindBranch(ByVal index As PicElm, ByVal br As Branch) As Branch
        Dim curElm As EntityItem = br.Head
        Dim mBranch As Branch = Nothing
        Try
            Do While curElm IsNot Nothing
                If curElm.Value.branchID = index.branchID Then mBranch = br
                If mBranch IsNot Nothing Then Exit Do
                curElm = curElm.NextItem
            Loop
            Return mBranch
        Catch ex As Exception
            Throw New Exception("Error finding branch: " & ex.Message)
        End Try
    End Function

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal viewMatrix As System.Drawing.Drawing2D.Matrix)
        Dim curElm As EntityItem = elements.Head

        Try
            '' set the smoothing mode
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality


            '' set the transform matrix for the graphics context.
            g.MultiplyTransform(viewMatrix, Drawing2D.MatrixOrder.Append)

            Do While curElm IsNot Nothing
                If showUID Then curElm.Value.displayUID = True Else curElm.Value.displayUID = False
                curElm.Value.Draw(g)
                curElm = curElm.NextItem
            Loop
        Catch ex As Exception
            Throw New Exception("Error drawing hierarchy picture: " & ex.Message)
        End Try
    End Sub

    Public Overrides Sub SelectObjectAt(ByVal x As Integer, ByVal y As Integer)
        SelectedElement = elements.SelectObjectAt(x, y)
    End Sub

    ''' <summary>
    ''' An OR_H item resets the box to the whole tree: 0, 0 at top-left, bottom at the deepest
    ''' level's row, and right at the largest last-item X1 over all levels. Any other item, except a
    ''' zero-width "Line", widens the box by its origin. Example: three levels with the OR_H's
    ''' square 40 give bottom 80, and levels whose last items sit at 0, 200 and 160 give right 200.
    ''' </summary>
    Public Overrides Sub GetExtremePoints(ByRef coords() As Integer, ByRef br As Branch)
        Dim curElm As EntityItem = br.Head
        Try
            Do While curElm IsNot Nothing
                If curElm.Value.picElmType = "OR_H" Then
                    ' The group read is always the second node of the root branch, whichever br is
                    ' passed.
                    Dim tmpElm As OR_H = CType(elements.Head.NextItem.Value, OR_H)
                    coords(0) = 0
                    coords(1) = 0
                    coords(3) = (tmpElm.br.Length - 1) * curElm.Value.square
                    Dim mx As Integer = 0
                    For i As Integer = 0 To tmpElm.br.Length - 1
                        Dim extend As Integer = 0
                        ' Starts past each level's head node and ends holding the X1 of the
                        ' level's last item.
                        Dim elem As EntityItem = tmpElm.br(i).Head.NextItem
                        Do While elem IsNot Nothing
                            extend = elem.Value.X1
                            elem = elem.NextItem
                        Loop
                        mx = Math.Max(mx, extend)
                    Next
                    coords(2) = mx
                ElseIf curElm.Value.picElmType <> "Line" Or (curElm.Value.picElmType = "Line" And curElm.Value.width <> 0) Then
                    coords(0) = Math.Min(coords(0), curElm.Value.X1)  'Left
                    coords(1) = Math.Min(coords(1), curElm.Value.Y1)  'Top
                    coords(2) = Math.Max(coords(2), curElm.Value.X1)  'Right
                    coords(3) = Math.Max(coords(3), curElm.Value.Y1)  'Bottom
                End If
                curElm = curElm.NextItem
            Loop
        Catch ex As Exception
            Throw New Exception("Error getting extreme points: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one OR_H of numLevels level branches to the root, fills it from node, lays it out, and
    ''' then marks level 0's first entity as root. node must have a Parent, because RecursiveAddNode
    ''' reads node.Parent.Tag; without one, the failure comes back wrapped as an error adding
    ''' hierarchy.
    ''' </summary>
    Public Sub AddHierarchy(ByVal node As TreeNode, ByVal numLevels As Integer)
        Dim curLevels As New OR_H(firstBranch, numLevels)
        Try
            elements.Add(curLevels)
            ' Passing node.Level as firstLevel puts the starting node in br(0), whatever its depth
            ' in its tree.
            RecursiveAddNode(curLevels, node, node.Level, numLevels)
            LayoutHierarchy(curLevels)
            ' Only the starting node is added at level 0, so Head.NextItem of br(0) is that node.
            CType(curLevels.br(0).Head.NextItem.Value, PicEntity_H).root = True
        Catch ex As Exception
            Throw New Exception("Error adding hierarchy: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Depth-first, parent before children: each node is appended to the level branch for its depth
    ''' below firstLevel. A parent's children therefore sit next to each other in their level, which
    ''' FindLastChildX and ShiftChildren rely on. Example: with numLevels 3, a start node at tree
    ''' level 2 has its children placed in br(1) and its grandchildren in br(2), and deeper nodes
    ''' are not visited.
    ''' </summary>
    Private Sub RecursiveAddNode(ByRef levels As OR_H, ByVal node As TreeNode, ByVal firstLevel As Integer, ByVal numLevels As Integer)
        Dim mNode As PicElm
        Try
            mNode = New PicEntity_H(levels.br(node.Level - firstLevel).ID, 0, 0, entityType, node.Text, CStr(node.Tag), CStr(node.Parent.Tag))
            levels.br(node.Level - firstLevel).Add(mNode)

            ' A node on the last level keeps hasChildren False even when it has subnodes, so the
            ' layout treats it as a leaf.
            If node.Level - firstLevel < numLevels - 1 Then
                If node.Nodes.Count > 0 Then
                    CType(mNode, PicEntity_H).hasChildren = True
                    For Each mSubNode As TreeNode In node.Nodes
                        RecursiveAddNode(levels, mSubNode, firstLevel, numLevels)
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Error doing recursive add node: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Packs the bottom level one square apart from x 0, then walks the upper levels from
    ''' second-to-last up to 0. A parent with children is placed midway between its first and last
    ''' child, and a leaf goes right after the previous item. lastnum first counts bottom items and
    ''' is then reused as the level index.
    ''' </summary>
    Private Sub LayoutHierarchy(ByRef levels As OR_H)
        Dim lastnum As Integer = 0
        Dim firstChildX As Integer
        Dim lastChildX As Integer

        ' Do bottom layer
        Dim curElm As EntityItem = levels.br(levels.br.Length - 1).Head

        Try
            Do While curElm IsNot Nothing
                If curElm.Value.picElmType = "Entity_H" Then
                    ' With square 50 and three levels, bottom items get X 0, 50, 100 and Y 100.
                    curElm.Value.X1 = lastnum * curElm.Value.square
                    curElm.Value.Y1 = (levels.br.Length - 1) * curElm.Value.square
                    lastnum += 1
                End If
                curElm = curElm.NextItem
            Loop


            ' Layout upper levels recursively
            For lastnum = levels.br.Length - 2 To 0 Step -1
                curElm = levels.br(lastnum).Head
                Do While curElm IsNot Nothing
                    If curElm.Value.picElmType = "Entity_H" Then
                        ' If the Entity_H has children, we need to center it over its children
                        If CType(curElm.Value, PicEntity_H).hasChildren Then

                            Dim myID As String = CType(curElm.Value, PicEntity_H).nodeTag
                            firstChildX = FindFirstChildX(levels.br(lastnum + 1), myID)
                            lastChildX = FindLastChildX(levels.br(lastnum + 1), myID)
                            ' Children at 0 and 50 put the parent at 25.
                            curElm.Value.X1 = (firstChildX + lastChildX) / 2

                            ' but we must shift everything to the right if the new position overlaps the prior unit
                            If curElm.Value.X1 < curElm.PrevItem.Value.X1 + curElm.PrevItem.Value.width Then
                                Dim shift As Integer = CInt(curElm.Value.square - (curElm.Value.X1 - curElm.PrevItem.Value.X1))
                                curElm.Value.X1 += shift
                                ' The subtree below moves by the same amount, so the parent stays
                                ' over its children.
                                ShiftChildren(levels, lastnum + 1, CType(curElm.Value, PicEntity_H).nodeTag, shift)
                            End If

                        Else
                            ' otherwise, just put it over the prior unit
                            If curElm Is levels.br(lastnum).Head.NextItem Then
                                curElm.Value.X1 = 0
                            Else
                                curElm.Value.X1 = curElm.PrevItem.Value.X1 + curElm.PrevItem.Value.width
                            End If
                        End If
                        curElm.Value.Y1 = lastnum * curElm.Value.square
                    End If
                    curElm = curElm.NextItem
                Loop

            Next
        Catch ex As Exception
            Throw New Exception("Error laying out hierarchy: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the X1 of the first item in childBranch whose parentID matches, or -1 when none
    ''' does. It is declared without a type, so it returns Object, which is converted to Integer
    ''' where LayoutHierarchy assigns it.
    ''' </summary>
    Private Function FindFirstChildX(ByRef childBranch As Branch, ByVal parentID As String)
        Dim firstX As Integer = -1
        Dim curElm As EntityItem = childBranch.Head
        Try
            Do While curElm IsNot Nothing
                If curElm.Value.picElmType = "Entity_H" Then
                    If CType(curElm.Value, PicEntity_H).parentID = parentID Then
                        firstX = curElm.Value.X1
                        If firstX <> -1 Then Exit Do
                    End If
                End If
                curElm = curElm.NextItem
            Loop
            Return firstX
        Catch ex As Exception
            Throw New Exception("Error finding start number: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Finds the first child of parentID, then follows the run of consecutive siblings and returns
    ''' the last one's X1, relying on RecursiveAddNode placing a parent's children together. Every
    ''' item after the head is cast to PicEntity_H. LayoutHierarchy calls this only for parents with
    ''' hasChildren set, so the next level holds at least one child.
    ''' </summary>
    Private Function FindLastChildX(ByRef childBranch As Branch, ByVal parentID As String)
        Dim lastX As Integer = -1
        Dim curElm As EntityItem = childBranch.Head.NextItem
        Try
            Do While curElm IsNot Nothing AndAlso CType(curElm.Value, PicEntity_H).parentID <> parentID : curElm = curElm.NextItem : Loop
            Do While curElm.NextItem IsNot Nothing AndAlso CType(curElm.NextItem.Value, PicEntity_H).parentID = parentID : curElm = curElm.NextItem : Loop
            lastX = curElm.Value.X1
            Return lastX
        Catch ex As Exception
            Throw New Exception("Error finding stop number: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Shifts the first child of parentID and every later item on startLevel by shift, so
    ''' everything to its right moves too and the order is kept. It then recurses into the next
    ''' level from the first of those items that has children. A matching child must exist, which
    ''' the hasChildren test at each call site provides.
    ''' </summary>
    Private Sub ShiftChildren(ByRef levels As OR_H, ByVal startLevel As Integer, ByVal parentID As String, ByVal shift As Integer)
        Dim curElem As EntityItem
        Dim belowShifted As Boolean = False
        Try
            curElem = levels.br(startLevel).Head.NextItem
            Do While CType(curElem.Value, PicEntity_H).parentID <> parentID : curElem = curElem.NextItem : Loop
            Do While curElem IsNot Nothing
                curElem.Value.X1 += shift
                ' The first call shifts all the rest of the level below, so it is made once.
                If CType(curElem.Value, PicEntity_H).hasChildren And Not belowShifted Then
                    ShiftChildren(levels, startLevel + 1, CType(curElem.Value, PicEntity_H).nodeTag, shift)
                    belowShifted = True
                End If
                curElem = curElem.NextItem
            Loop
        Catch ex As Exception
            Throw New Exception("Error shifting children: " & ex.Message)
        End Try
    End Sub
End Class
