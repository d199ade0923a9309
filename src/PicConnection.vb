''' <summary>
''' Draws a connection between two placed elements as a straight line joining the centres of their
''' squares, with the connection's name written along it. The sequence number pushes the line
''' sideways, perpendicular to its direction, so several connections between one pair stay apart. On
''' a normal return, Draw undoes its translate and rotate calls in reverse order, so the next
''' element drawn with the same Graphics sees the transform it had before.
''' </summary>
<Serializable()> Public Class PicConnection
    Inherits PicElm
    Public con As Connection
    Public sequence As Integer = 0 'used for staggering connections between entities 

    ''' <summary>
    ''' Reports zero whatever is assigned, because the setter discards the value.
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
            ' With either endpoint missing nothing is drawn, but the pens and font are still
            ' released in Finally.
            If con.endpoint1 IsNot Nothing And con.endpoint2 IsNot Nothing Then
                Dim point1, point2 As Point
                Dim center As PointF
                Dim angle As Double, radians As Double
                Dim shiftX1 As Integer, shiftY1 As Integer
                Dim shiftX2 As Integer, shiftY2 As Integer
                Const StaggerStep As Integer = 5

                ' Each end is the centre of its endpoint's square; Convert.ToInt32 rounds halves
                ' to even, so a square of 25 gives an offset of 12.
                point1.X = con.endpoint1.X1 + Convert.ToInt32(con.endpoint1.square / 2)
                point1.Y = con.endpoint1.Y1 + Convert.ToInt32(con.endpoint1.square / 2)
                point2.X = con.endpoint2.X1 + Convert.ToInt32(con.endpoint2.square / 2)
                point2.Y = con.endpoint2.Y1 + Convert.ToInt32(con.endpoint2.square / 2)

                ' Line direction in degrees, from -180 to 180, measured in screen coordinates
                ' where Y grows downward.
                angle = Math.Atan2(point2.Y - point1.Y, point2.X - point1.X) * 180.0 / Math.PI

                'get original coords
                Dim p1 As Point, p2 As Point
                p1.X = point1.X
                ' Staggers parallel connections between the same pair of entities. The offset is
                ' (sequence + sequence Mod 2) * StaggerStep with a sign of (-1)^sequence, so sequence 0,
                ' 1, 2, 3, 4 gives 0, -10, +10, -20, +20: pairs of lines step outward on alternate
                ' sides.
                p1.Y = point1.Y + ((Me.sequence + Me.sequence Mod 2) * StaggerStep) * ((-1) ^ Me.sequence)
                p2.X = point2.X
                p2.Y = point2.Y + ((Me.sequence + Me.sequence Mod 2) * StaggerStep) * ((-1) ^ Me.sequence)
                radians = angle * Math.PI / 180.0
                ' The offset was added to Y only, so rotating that vector by the line angle turns
                ' it into a shift perpendicular to the line: an offset of -10 on a vertical line
                ' (angle 90) gives a shift of X +10 and Y 0, moving the line sideways rather than
                ' along itself.
                shiftX1 = (p1.X - point1.X) * Math.Cos(radians) - (p1.Y - point1.Y) * Math.Sin(radians)
                shiftY1 = (p1.X - point1.X) * Math.Sin(radians) + (p1.Y - point1.Y) * Math.Cos(radians)
                shiftX2 = (p2.X - point2.X) * Math.Cos(radians) - (p2.Y - point2.Y) * Math.Sin(radians)
                shiftY2 = (p2.X - point2.X) * Math.Sin(radians) + (p2.Y - point2.Y) * Math.Cos(radians)
                'get new coords
                p1.X = point1.X + shiftX1
                p1.Y = point1.Y + shiftY1
                p2.X = point2.X + shiftX2
                p2.Y = point2.Y + shiftY2

                center = New PointF((p1.X + p2.X) / 2.0F, (p1.Y + p2.Y) / 2.0F)
                ' Interface connections are drawn in blue, and all others in the element's
                ' ForeColor.
                If con.isInterface = True Then
                    g.DrawLine(interfacePen, p1.X, p1.Y, p2.X, p2.Y)
                Else 'Just draw line
                    g.DrawLine(myPen, p1.X, p1.Y, p2.X, p2.Y)
                End If

                ' Rotate to make the label follow the line.
                g.TranslateTransform(center.X, center.Y)
                ' A line pointing left would give upside-down text, so its angle is turned by 180:
                ' a line at 135 degrees rotates the text by 315, which is -45, so it still reads
                ' left to right.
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
