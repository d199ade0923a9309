' Draws a data element as a labelled box and looks up its related outputs in the project database.
' The constructor splits its text into number and name and fixes the box at 60 by 40. Draw places
' that box 20 right of and 30 below X1, Y1, and IsAt tests the same rectangle, so the hit area and
' the drawing line up. width always reports square, so a Branch lays out the following node one
' square further along. GetOutputFrom builds an Entity from nodeTag and entityType and asks it for
' its "Output" related items.
Imports OCDb.BO

<Serializable()>
Public Class PicDataItem
    Inherits PicElm
    Public nodeTag As String
    Public trigger As Boolean = False
    Public Overrides Property width() As Integer
        Get
            Return Convert.ToInt32(square)
        End Get
        Set(ByVal Value As Integer)
            'do nothing here.
        End Set
    End Property
    Sub New()
    End Sub
    Public Sub New(ByVal _parentID As System.Guid, ByVal _x1 As Integer, ByVal _y1 As Integer, ByVal _entityType As String, ByVal text As String, ByVal _nodeTag As String, ByVal _trigger As String)
        MyBase.New(_parentID)
        X1 = _x1
        Y1 = _y1
        entityType = _entityType
        FillColor = Color.MediumAquamarine
        ' text must hold a colon: "12:Pump" gives number 12 and name Pump. With no colon, reading
        ' tempText(1) throws, and with more colons only the second piece becomes the name.
        Dim tempText As String() = text.Split(":"c)
        name = tempText(1)
        number = tempText(0)
        picElmType = "DataItem"
        nodeTag = _nodeTag
        If _trigger = "True" Then
            trigger = True
        End If
        Me.rectangleWidth = 60
        Me.rectangleHeight = 40
    End Sub
    Public Overrides Function IsAt(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' With X1 100 and Y1 50, x from 121 to 179 and y from 81 to 119 hit; the edges do not.
        Return x > X1 + 20 And x < X1 + Me.rectangleWidth + 20 And y > Y1 + 30 And y < Y1 + Me.rectangleHeight + 30
    End Function
    Public Function GetOutputFrom() As List(Of String())
        Dim tempLoad As New Dictionary(Of String, Object)
        Dim res As New List(Of String())
        Dim schema As New Schema(Main.frmProjectSelect.projectName.cnString)
        tempLoad.Add("ID", nodeTag)
        tempLoad.Add("entityType", entityType)
        Try
            Dim tempEntity As New Entity(tempLoad, Main.frmProjectSelect.projectName.cnString)
            res = tempEntity.GetRelatedItems("Output")
            Return res
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim p As Pen = New Pen(Me.ForeColor, Me.LineWidth)
        Dim rectangle As Rectangle = New Rectangle(X1 + 20, Y1 + 30, Me.rectangleWidth, Me.rectangleHeight)
        Dim fFamily As FontFamily = New FontFamily("Arial")
        Dim font As Font = New Font(fFamily, 5, FontStyle.Regular)
        Dim format As New StringFormat()
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Center
        ' Each read of fill_brush or text_brush makes a new brush, so one of each is taken here
        ' and disposed with the rest.
        Dim fillBrush As SolidBrush = fill_brush, textBrush As SolidBrush = text_brush
        Try
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.FillRectangle(fillBrush, rectangle)
            g.DrawRectangle(p, rectangle)
            g.DrawLine(p, rectangle.X, rectangle.Y + 10, rectangle.X + Me.rectangleWidth, rectangle.Y + 10)
            g.DrawString(entityType, font, textBrush, rectangle.X, rectangle.Y)
            g.DrawString(name, font, textBrush, rectangle, format)
            g.DrawString(number, font, textBrush, rectangle.X, rectangle.Y + Me.rectangleHeight - 10)
            If IsSelected Then
                Dim bluePen As Pen = New Pen(Color.Blue, Me.LineWidth)
                g.DrawRectangle(bluePen, rectangle)
                g.DrawLine(p, rectangle.X, rectangle.Y + 10, rectangle.X + Me.rectangleWidth, rectangle.Y + 10)
                bluePen.Dispose()
                DrawGrabHandle(g, X1 + 20, Y1 + 30)
                DrawGrabHandle(g, X1 + 20, Y1 + 30 + Me.rectangleHeight)
                DrawGrabHandle(g, X1 + 20 + Me.rectangleWidth, Y1 + 30)
                DrawGrabHandle(g, X1 + 20 + Me.rectangleWidth, Y1 + 30 + Me.rectangleHeight)
            End If
        Catch ex As Exception
            Throw New Exception("Error drawing PicDataItem: " & ex.Message)
        Finally
            font.Dispose()
            p.Dispose()
            fFamily.Dispose()
            format.Dispose()
            fillBrush.Dispose()
            textBrush.Dispose()
        End Try
    End Sub
End Class
