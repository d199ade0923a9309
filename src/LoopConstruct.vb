' Draws a loop construct in a diagram: two circles joined through an upper bar, around a branch of
' items. The constructor inherits the OR construct's two-branch layout and marks the construct
' "OR" with tag "LOOP". Draw measures the highest point of the second branch's items through
' GetBranchTop and GetTopPoint, then places the verticals and the connecting bar at that height.
' After the frame, it draws that branch and each of its items.
Imports System.Math

<Serializable()> Public Class LoopConstruct
    Inherits ORConstruct

    Public Sub New(ByVal _branchID As Guid, ByVal _x1 As Integer, ByVal _y1 As Integer)
        MyBase.New(_branchID, 2, _x1, _y1, "OR")
        X1 = _x1
        Y1 = _y1
        picElmType = "OR"
        tag = "LOOP"

        ' br(0) sits half a square above Y1 and br(1) at Y1. Both carry this construct's ID as
        ' their branchID. Convert.ToInt32 rounds halves to even, so a square of 25 gives an offset
        ' of 12.
        br = New Branch(1) {}
        br(0) = New Branch(X1, Y1 - Convert.ToInt32(square / 2), True)
        br(0).branchID = ID
        br(1) = New Branch(X1, Y1, False)
        br(1).branchID = ID
    End Sub

    ''' <summary>
    ''' The seed 10000 is what an empty branch returns, because no item lowers it.
    ''' </summary>
    Private Function GetBranchTop(ByRef br As Branch) As Integer
        Dim topPoint As Integer
        topPoint = 10000
        topPoint = GetTopPoint(br, topPoint)
        Return topPoint
    End Function

    ''' <summary>
    ''' Returns the smallest Y1 found in the branch, descending into every nested OR branch. For
    ''' example, a box at 120 and a nested OR with an item at 80 give 80.
    ''' </summary>
    Public Function GetTopPoint(ByRef br As Branch, ByVal topPoint As Integer) As Integer
        Dim entity As EntityItem
        entity = br.Head
        Dim orSub As ORConstruct

        Try
            Do Until entity Is Nothing
                ' Loops also report "OR", so nested loops are searched too; entity.Value is
                ' treated as an ORConstruct here.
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
            ' Each recursion level wraps the error again, so a failure in a nested branch carries
            ' the prefix once per level.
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
            ' Only br(1) is measured; br(0)'s items do not affect the bar's height.
            topHeight = GetBranchTop(br(1))

            ' The left circle is 2×radius wide, 10 right of X1, centred on the construct's
            ' mid-line Y1 + square/2.
            thisRect = New Rectangle(New Point(X1 + 10, Y1 + Convert.ToInt32(square / 2) - Convert.ToInt32(radius)), New Size(Convert.ToInt32(radius * 2), Convert.ToInt32(radius * 2)))

            ' When the construct is selected, the pen turns to the highlight colour and a grab
            ' handle is drawn at each of the circle's four extreme points.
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
            ' The same rectangle is reused for the right circle, moved to X1 + width − 30.
            thisRect.X = X1 + width - 30
            'right loop connection
            g.DrawEllipse(thisPen, thisRect)

            'draw line to connect loops
            g.DrawLine(thisPen, CSng(X1 + 10 + radius), topHeight, CSng(X1 + width - 20), topHeight)

            ' The branch draws itself first, then each item is drawn in list order.
            br(1).Draw(g)
            entity = br(1).Head
            Do Until entity Is Nothing
                entity.Value.Draw(g)
                entity = entity.NextItem
            Loop

        Catch ex As Exception
            Throw New Exception("Error drawing Loop: " & ex.Message)
        Finally
            ' These releases sit in Finally, so the GDI objects are freed even when drawing fails.
            thisPen.Dispose()
            thisFont.Dispose()
            thisFontFamily.Dispose()
            thisStringFormat.Dispose()
        End Try
    End Sub
End Class
